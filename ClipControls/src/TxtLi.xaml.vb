' Shows one text entry as a radio button and reports user actions to its owner through ReAction.
' The full text is kept in _Text, while the button shows a single-line form of it. The action
' codes are "Edit" and "vTXT", which carry the text, plus "tDel" and "tCheck", which carry an
' empty string. ScrollBox reads and sets IsCheck to move the selection.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports MoluControls
Public Class TxtLi
    Public Property Id As String = ""
    Public Delegate Sub ReActionEventHandler(ByVal Act As String, ByVal id As String, ByVal con As String) '如Act=Check   id=txt0001022 ,con=null。  用Cact说明操作。id说明操作的对象 con说明附加的信息
    Public Event ReAction As ReActionEventHandler
    Private _Text As String = ""
    Public Property Text As String
        Set(value As String)
            _Text = value
            ' Each CR and LF becomes a space before trimming, so "  hi" & vbCrLf & "there " shows
            ' as "hi  there" with two spaces.
            radioButton.Content = GetConTent(value)
        End Set
        Get
            Return _Text
        End Get
    End Property
    Public Property IsCheck As Boolean
        Set(value As Boolean)
            radioButton.IsChecked = value
        End Set
        Get
            Return radioButton.IsChecked.Value
        End Get
    End Property

    Private Function GetConTent(ByVal T As String) As String
        Return T.Replace(vbCr, " ").Replace(vbLf, " ").Trim
    End Function

    Private Sub Grid_MouseEnter(sender As Object, e As MouseEventArgs)
        ' The buttons copy the control's own visibility, and the tooltip shows the full,
        ' unflattened text.
        Edit_Act.Visibility = Me.Visibility
        Del_Act.Visibility = Me.Visibility
        MyToolTip.Text = Text
    End Sub

    Private Sub Grid_MouseLeave(sender As Object, e As MouseEventArgs)
        Edit_Act.Visibility = Visibility.Hidden
        Del_Act.Visibility = Visibility.Hidden
    End Sub

    Private Sub UserControl_SizeChanged(sender As Object, e As SizeChangedEventArgs)
        Try
            GridBox.Width = Me.Width
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Edit_Act_Click(sender As Object, e As RoutedEventArgs)
        RaiseEvent ReAction("Edit", _Id, _Text)
    End Sub

    Private Sub Del_Act_Click(sender As Object, e As RoutedEventArgs)
        RaiseEvent ReAction("tDel", Id, "")
    End Sub

    Private Sub radioButton_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        RaiseEvent ReAction("tCheck", Id, "")
    End Sub

    Private Sub radioButton_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs)
        RaiseEvent ReAction("vTXT", Id, _Text)
    End Sub

    Private Sub label_Loaded(sender As Object, e As RoutedEventArgs)

    End Sub

End Class
