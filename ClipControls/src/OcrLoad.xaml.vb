Imports System.Windows.Controls

'这是一个特殊的UserControl 读取中的状态标识
Partial Public Class OcrLoad
    Inherits UserControl

End Class
