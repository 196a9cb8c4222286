' Stand-in for the MoluControls library's WebBrowserOverlay: it hosts a Windows Forms WebBrowser
' inside the placement target instead of in a window laid over it.
Imports System.Windows.Forms.Integration

Public Class WebBrowserOverlay
    Private ReadOnly host As New WindowsFormsHost
    Public ReadOnly Property WebBrowser As New System.Windows.Forms.WebBrowser

    Public Sub New(placementTarget As FrameworkElement)
        host.Child = WebBrowser
        CType(placementTarget, Decorator).Child = host
    End Sub

    Public Property Visibility As Visibility
        Get
            Return host.Visibility
        End Get
        Set(value As Visibility)
            host.Visibility = value
        End Set
    End Property
End Class
