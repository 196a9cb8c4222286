' Shows one image in a topmost window. ShowImg hands its source to a private Image and to
' ScrollBox, and when the grid loads, that Image is added to ScrollBox and NoData is hidden.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports MoluControls
Imports ClipControls
Partial Public Class Window2

    Private newImg As Image = New Image()
    Public Property ShowImg As ImageSource
        Set(value As ImageSource)
            newImg.Source = value
            ScrollBox.Set_Image(value)
        End Set
        Get
            Return newImg.Source
        End Get
    End Property
    Private Sub Grid_Loaded(sender As Object, e As RoutedEventArgs)
        ScrollBox.NoData = Visibility.Hidden
        ScrollBox.Add_image(newImg)
        Me.Topmost = True
    End Sub
End Class
