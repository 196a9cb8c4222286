' Code-behind for a window whose load handler sets the icon characters of its two buttons.
Imports System.Windows
Imports MoluControls
Imports ClipControls
Partial Public Class Window1
    Private Sub TxtLi_Loaded(sender As Object, e As RoutedEventArgs)

    End Sub

    Private Sub Window1_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Button0.MIcon = ChrW(&HF240)
        Button1.FIcon = ChrW(&HE603)
    End Sub
End Class
