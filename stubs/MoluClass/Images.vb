' Stand-in for the MoluClass library's image helpers: System.Drawing icons and images as WPF images.
Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Media.Imaging

Public Class IconUtilities
    Public Shared Function ToImageSource(icon As System.Drawing.Icon) As ImageSource
        Return Interop.Imaging.CreateBitmapSourceFromHIcon(icon.Handle, Int32Rect.Empty, BitmapSizeOptions.FromEmptyOptions())
    End Function
End Class

Public Class BitMapUtilities
    Public Shared Function ToImageSource(image As System.Drawing.Image) As BitmapSource
        Using ms As New MemoryStream
            image.Save(ms, System.Drawing.Imaging.ImageFormat.Png)
            ms.Position = 0
            Dim bmp As New BitmapImage
            bmp.BeginInit()
            bmp.CacheOption = BitmapCacheOption.OnLoad
            bmp.StreamSource = ms
            bmp.EndInit()
            bmp.Freeze()
            Return bmp
        End Using
    End Function
End Class
