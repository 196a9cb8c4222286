''' <summary>
''' BtnAction.xaml 的交互逻辑
''' </summary>
Partial Public Class BtnAction

End Class
