' Shows a window that builds a WebBrowserOverlay over a placement element and navigates it to a
' fixed page while the window is constructed. Closing the window only hides it and the overlay, so
' the same instance stays alive and can be shown again.
Imports MoluControls
Imports System.ComponentModel
Imports System.Windows

Public Class myWebBox
    Inherits WindowBase

    Public Enum OverlayStyle
        WPF
        WinForms
    End Enum
    Dim wbo As WebBrowserOverlay
    Sub New(style As OverlayStyle)
        ' This call is required by the designer.
        InitializeComponent()

        ' Must come after InitializeComponent, which creates _webBrowserPlacementTarget.
        wbo = New WebBrowserOverlay(_webBrowserPlacementTarget)
        ' Add any initialization after the InitializeComponent() call.
        wbo.WebBrowser.Navigate(New Uri("http://vlogsite.example/vlogs.aspx"))
    End Sub
    Public Sub New()
        Me.New(OverlayStyle.WinForms)
    End Sub
    Protected Overrides Sub OnMouseMove(e As Input.MouseEventArgs)
        MyBase.OnMouseMove(e)
    End Sub
    Private _url As String = ""
    Public Property Url As String
        Get
            Return _url
        End Get
        Set(value As String)
            _url = value

            ' A string that is not a valid absolute URI makes this throw after _url has already
            ' been stored.
            Dim result As New Uri(value)
        End Set
    End Property
    Private _hide As Boolean = False
    Public Property hider As Boolean
        Get
            Return _hide
        End Get
        Set(value As Boolean)
            _hide = value
        End Set
    End Property
    Private Sub mButton1_Click(sender As Object, e As RoutedEventArgs)
        ' Launches the updater, then End stops this whole process.
        Process.Start("update.exe")
        End

    End Sub


    ''' <summary>
    ''' Cancelling the close keeps the window and overlay alive; both are hidden instead.
    ''' </summary>
    Private Sub myWebBox_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        Hide()
        wbo.Visibility = Visibility.Hidden
        e.Cancel = True
    End Sub
End Class
