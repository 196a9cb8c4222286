' Shows one OCR result as a selectable item. While its text is empty, it displays an OcrLoad
' loading placeholder. Setting Text flattens the text into the radio button, removes the
' placeholder and shows the button. Hovering reveals edit and delete buttons. Clicks raise
' ReAction with an action code and the item's Id.
Imports System.Media
Imports MoluControls
Imports System.Windows.Threading
Imports System.Windows
Imports System.Windows.Controls

'当选中模式，确实找一个容器加一个铺满的Button
'''<summary>
'''操作人员需要在选择区域上操作   与选择模式相对应的控件
'''</summary>
Partial Public Class OcrLi
    Inherits UserControl
    ''' <summary>
    '''事件 ID
    ''' </summary>
    Public Property Id As String = ""
    ''' <summary>
    ''' Carries the action code, the Id, and either the full text (Edit, vOCR) or an empty string.
    ''' </summary>
    Public Event ReAction(Act As String, id As String, con As String)
    Dim Scan As New OcrLoad
    Public Property Text As String              '控件内容
        Set(value As String)
            _Text = value
            ' The button shows single-line text while _Text keeps the original line breaks.
            Me.radioButton.Content = GetConTent(value)
            ' Replacing the placeholder with the button ends the loading state.
            Me.GridBox.Children.Remove(Scan)
            Me.radioButton.Visibility = Windows.Visibility.Visible
        End Set
        Get
            Return _Text
        End Get
    End Property
    Public Property IsCheck As Boolean          '选中状态
        Set(value As Boolean)
            Me.radioButton.IsChecked = value
        End Set
        Get
            Return Me.radioButton.IsChecked.Value
        End Get
    End Property
    Dim _Text As String = ""                  '选择内容
    Dim _Ischeck As Boolean
    Private Function GetConTent(ByVal T As String) As String
        ' Each CR and LF becomes a space before trimming, so "ab\r\ncd " becomes "ab  cd".
        Return T.Replace(vbCr, " ").Replace(vbLf, " ").Trim()
    End Function
    Private Sub Grid_MouseEnter(sender As Object, e As Input.MouseEventArgs)
        ' The buttons follow the control's own visibility.
        Edit_Act.Visibility = Me.Visibility
        Del_Act.Visibility = Visibility
        ' The tooltip shows the unflattened text.
        Me.MyToolTip.Text = Me.Text
    End Sub
    Private Sub Grid_MouseLeave(sender As Object, e As Input.MouseEventArgs)

        Edit_Act.Visibility = Windows.Visibility.Hidden
        Del_Act.Visibility = Windows.Visibility.Hidden
    End Sub
    '大小被改变
    Private Sub UserControl_SizeChanged(sender As Object, e As SizeChangedEventArgs)
        Try
            GridBox.Width = Me.Width
        Catch ex As Exception
        End Try
    End Sub
    '转换为编辑模式
    Private Sub Edit_Act_Click(sender As Object, e As RoutedEventArgs)
        RaiseEvent ReAction("Edit", _Id, _Text)
    End Sub
    Private Sub Del_Act_Click(sender As Object, e As RoutedEventArgs)
        RaiseEvent ReAction("oDel", Id, "")
    End Sub
    Private Sub GridBox_Loaded(sender As Object, e As RoutedEventArgs)
        ' The placeholder is added only when no text has arrived yet.
        If _Text = "" Then GridBox.Children.Add(Scan)
    End Sub
    '事件 单击 OK CHECK
    Private Sub radioButton_Click(sender As Object, e As RoutedEventArgs)
        RaiseEvent ReAction("oCheck", Id, "")
    End Sub
    '双击触发 vOCR
    Private Sub radioButton_MouseDoubleClick(sender As Object, e As Input.MouseButtonEventArgs)
        RaiseEvent ReAction("vOCR", Id, _Text)
    End Sub


End Class
