' Lookless control whose shared constructor makes WPF use a theme style keyed to imgAction.
Imports System.Windows
Imports System.Windows.Controls

Public Class imgAction
    Inherits Control

    Shared Sub New()
        DefaultStyleKeyProperty.OverrideMetadata(
             GetType(imgAction),
             New FrameworkPropertyMetadata(GetType(imgAction)))
    End Sub
End Class
