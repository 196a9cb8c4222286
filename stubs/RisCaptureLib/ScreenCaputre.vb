' Stand-in for the RisCaptureLib library: shows the frozen screen over the whole screen and lets
' the user drag the rectangle to capture.
Imports System.Windows.Shapes
Imports System.Windows.Threading

Public Class ScreenCaputredEventArgs
    Inherits EventArgs
    Public ReadOnly Property Bmp As BitmapSource

    Public Sub New(bmp As BitmapSource)
        Me.Bmp = bmp
    End Sub
End Class

Public Class ScreenCaputre
    Public Event ScreenCaputred As EventHandler(Of ScreenCaputredEventArgs)
    Public Event ScreenCaputreCancelled As EventHandler

    ''' <summary>
    ''' Raises ScreenCaputred with the dragged area, or ScreenCaputreCancelled on Esc, a right click
    ''' or after timeOutSeconds. previousSize is the caller's last capture size.
    ''' </summary>
    Public Sub StartCaputre(timeOutSeconds As Integer, previousSize As Size?)
        Dim screen As BitmapSource = GrabScreen()
        Dim sel As New Rectangle With {.Stroke = Brushes.Red, .StrokeThickness = 1, .Fill = New SolidColorBrush(Color.FromArgb(40, 255, 255, 255))}
        Dim board As New Canvas With {.Background = New ImageBrush(screen)}
        board.Children.Add(sel)
        Dim win As New Window With {
            .WindowStyle = WindowStyle.None, .ResizeMode = ResizeMode.NoResize, .Topmost = True, .ShowInTaskbar = False,
            .Left = SystemParameters.VirtualScreenLeft, .Top = SystemParameters.VirtualScreenTop,
            .Width = SystemParameters.VirtualScreenWidth, .Height = SystemParameters.VirtualScreenHeight,
            .Content = board, .Cursor = Cursors.Cross}
        Dim timer As New DispatcherTimer With {.Interval = TimeSpan.FromSeconds(timeOutSeconds)}
        Dim start As Point? = Nothing
        Dim done As Boolean = False
        Dim finish = Sub(bmp As BitmapSource)
                         If done Then Return
                         done = True
                         timer.Stop()
                         win.Close()
                         If bmp Is Nothing Then
                             RaiseEvent ScreenCaputreCancelled(Me, EventArgs.Empty)
                         Else
                             RaiseEvent ScreenCaputred(Me, New ScreenCaputredEventArgs(bmp))
                         End If
                     End Sub
        AddHandler timer.Tick, Sub() finish(Nothing)
        AddHandler win.KeyDown, Sub(s As Object, e As KeyEventArgs) If e.Key = Key.Escape Then finish(Nothing)
        AddHandler win.MouseRightButtonUp, Sub() finish(Nothing)
        AddHandler win.MouseLeftButtonDown, Sub(s As Object, e As MouseButtonEventArgs)
                                                start = e.GetPosition(board)
                                                win.CaptureMouse()
                                            End Sub
        AddHandler win.MouseMove, Sub(s As Object, e As MouseEventArgs)
                                      If start Is Nothing Then Return
                                      Dim r As New Rect(start.Value, e.GetPosition(board))
                                      Canvas.SetLeft(sel, r.X)
                                      Canvas.SetTop(sel, r.Y)
                                      sel.Width = r.Width
                                      sel.Height = r.Height
                                  End Sub
        AddHandler win.MouseLeftButtonUp, Sub(s As Object, e As MouseButtonEventArgs)
                                              If start Is Nothing Then Return
                                              win.ReleaseMouseCapture()
                                              ' The window is in device-independent units, the screenshot in pixels.
                                              Dim k As Double = screen.PixelWidth / board.ActualWidth
                                              Dim r As New Rect(start.Value, e.GetPosition(board))
                                              start = Nothing
                                              Dim area As New Int32Rect(CInt(r.X * k), CInt(r.Y * k), CInt(r.Width * k), CInt(r.Height * k))
                                              If area.Width > 0 AndAlso area.Height > 0 Then finish(New CroppedBitmap(screen, area))
                                          End Sub
        win.Show()
        win.Activate()
        timer.Start()
    End Sub

    Private Function GrabScreen() As BitmapSource
        Dim b = System.Windows.Forms.SystemInformation.VirtualScreen
        Using bmp As New System.Drawing.Bitmap(b.Width, b.Height)
            Using g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(bmp)
                g.CopyFromScreen(b.Left, b.Top, 0, 0, b.Size)
            End Using
            Using ms As New IO.MemoryStream
                bmp.Save(ms, System.Drawing.Imaging.ImageFormat.Png)
                Return BitmapFrame.Create(ms, BitmapCreateOptions.None, BitmapCacheOption.OnLoad)
            End Using
        End Using
    End Function
End Class
