' Edits the text of one entry identified by Id. Saving raises ReSave with the id and the edited
' text, arguments that match ClipList.Up, and then closes the window.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Controls.Primitives
Imports MoluControls

Partial Public Class WindowText
    Public Event ReSave(id As String, con As String)
    Private _Id As String
    Public Property ConText As String
        Set(value As String)
            EditText.Text = value
        End Set
        Get
            Return EditText.Text
        End Get
    End Property
    Public Property Id As String
        Set(value As String)
            _Id = value
        End Set
        Get
            Return _Id
        End Get
    End Property
    Private Sub fButton_Click(sender As Object, e As RoutedEventArgs)
        ' Text that is empty or only spaces raises nothing and leaves the window open.
        If Trim(ConText) <> "" Then
            Trace.Write(ConText)
            RaiseEvent ReSave(_Id, ConText)
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Reads the whole document, from its start to its end, as plain text without formatting.
    ''' </summary>
    Private Shared Function getRich(ByVal richTextBox As RichTextBox) As String
        Dim textRange As TextRange
        textRange = New TextRange(richTextBox.Document.ContentStart, richTextBox.Document.ContentEnd)
        Return textRange.Text
    End Function

End Class
