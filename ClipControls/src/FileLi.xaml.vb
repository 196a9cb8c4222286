' Represents one file entry in a list: the icon, the file name, a radio button for selection, and
' view and delete buttons that appear only on hover. Setting FilePath stores the full path and
' shows only its last segment. Every user action goes to the host through ReAction as an action
' code and the item's Id. Only the view ("FileS") and double-click ("vFile") actions also pass the
' full path.
Imports System.Windows
Imports System.Windows.Media

Public Class FileLi
    Public Event ReAction(ByVal Act As String, ByVal id As String, ByVal con As String)
    Public Event RePath(ByVal path As String)

    Private _Id As String = ""
    Private _FilePath As String = ""
    Private _Ischeck As Boolean

    Public Property Id As String
        Get
            Return _Id
        End Get
        Set(ByVal value As String)
            _Id = value
        End Set
    End Property

    Public Property Image As ImageSource
        Get
            Return Me.icoImage.Source
        End Get
        Set(value As ImageSource)
            Me.icoImage.Source = value
        End Set
    End Property

    Public Property FilePath As String
        Get
            Return _FilePath
        End Get
        Set(value As String)
            _FilePath = value
            ' The label shows only the name part of the path, while _FilePath keeps the full path
            ' for the tooltip and the events.
            Me.label.Text = GetFile(value)
        End Set
    End Property

    Public Property IsCheck As Boolean
        Get
            Return Me.radioButton.IsChecked.Value
        End Get
        Set(value As Boolean)
            Me.radioButton.IsChecked = value
        End Set
    End Property

    ''' <summary>
    ''' Trims any trailing backslashes, then takes the text after the last one, so "C:\a\b\" becomes
    ''' "C:\a\b" and then "b". A path with no backslash comes back whole, because InStrRev returns
    ''' 0.
    ''' </summary>
    Private Function GetFile(ByVal path As String) As String
        Dim st As String = path
        Do While Right(st, 1) = "\"
            st = Left(st, Len(st) - 1)
        Loop
        Return Right(st, Len(st) - InStrRev(st, "\"))
    End Function

    Private Sub Grid_MouseEnter(sender As Object, e As Input.MouseEventArgs)
        ' The buttons copy the control's own Visibility rather than being forced to Visible.
        Me.See_Act.Visibility = Me.Visibility
        Me.Del_Act.Visibility = Me.Visibility
        Me.MyToolTip.Text = _FilePath
    End Sub

    Private Sub Grid_MouseLeave(sender As Object, e As Input.MouseEventArgs)
        ' Hidden, unlike Collapsed, keeps the buttons' layout space, so hovering does not shift
        ' the row.
        Me.See_Act.Visibility = Windows.Visibility.Hidden
        Me.Del_Act.Visibility = Windows.Visibility.Hidden
    End Sub

    Private Sub RadioButton_Click(sender As Object, e As RoutedEventArgs)
        RaiseEvent ReAction("fCheck", Me.Id, "")
    End Sub

    Private Sub UserControl_SizeChanged(sender As Object, e As SizeChangedEventArgs)
        Try
            Me.GridBox.Width = Me.Width
        Catch ex As Exception
        End Try
    End Sub

    Private Sub See_Act_Click(sender As Object, e As RoutedEventArgs)
        RaiseEvent ReAction("FileS", _Id, FilePath)
    End Sub

    Private Sub Del_Act_Click(sender As Object, e As RoutedEventArgs)
        RaiseEvent ReAction("fDel", Me.Id, "")
    End Sub

    Private Sub radioButton_MouseDoubleClick(sender As Object, e As Input.MouseButtonEventArgs)
        RaiseEvent ReAction("vFile", Me.Id, _FilePath)
    End Sub
End Class
