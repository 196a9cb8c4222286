Imports System.Windows
Imports System.Windows.Controls

''' <summary>
''' The panel's tab bar: texts, images, OCR texts and files, in that order, each with its count.
''' </summary>
Public Class Nav
    ''' <summary>
    ''' Act is "Txt", "Pic", "Ocr" or "File", the Tag of the tab.
    ''' </summary>
    Public Event BtnClik(Act As String)

    ''' <summary>
    ''' "t,p,o,f", a trailing comma allowed: the counts of the four tabs in order.
    ''' </summary>
    Public WriteOnly Property SetValues As String
        Set(value As String)
            Dim v() As String = value.Split(","c)
            TxtCount.Text = v(0)
            PicCount.Text = v(1)
            OcrCount.Text = v(2)
            FileCount.Text = v(3)
        End Set
    End Property

    ''' <summary>
    ''' 0 texts, 1 images, 2 OCR, 3 files: checks that tab and raises BtnClik as a click would.
    ''' </summary>
    Public WriteOnly Property SetLiId As Integer
        Set(value As Integer)
            Dim tab As RadioButton = Tabs.Children(value)
            tab.IsChecked = True
            RaiseEvent BtnClik(tab.Tag)
        End Set
    End Property

    Private Sub Tab_Click(sender As Object, e As RoutedEventArgs)
        RaiseEvent BtnClik(CType(sender, RadioButton).Tag)
    End Sub
End Class
