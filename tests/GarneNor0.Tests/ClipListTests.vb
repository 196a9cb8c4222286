Imports System.IO
Imports GarneNor._0
Imports Xunit

''' <summary>
''' The history file as MainWindow uses it: ClipList on a file, read back by a new ClipList as at
''' the next start.
''' </summary>
Public Class ClipListTests
    Implements IDisposable
    ''' <summary>
    ''' Path.GetTempFileName creates an empty file on disk; xUnit builds a new class instance for
    ''' each test, so each test gets its own file.
    ''' </summary>
    Private ReadOnly historyFile As String = Path.GetTempFileName()

    Public Sub Dispose() Implements IDisposable.Dispose
        ' File.Delete does not throw when the file is already gone, as after the missing-file
        ' test.
        File.Delete(historyFile)
    End Sub

    ''' <summary>
    ''' Reads the file as at a start: each reData as "id|Type|Content", then Read_json.
    ''' </summary>
    Private Function Restart() As List(Of String)
        Dim events As New List(Of String)
        ' The handlers are attached before ReadJson, so every event raised while reading is
        ' recorded in the order it is raised.
        Dim c As New ClipList(historyFile)
        AddHandler c.reData, Sub(d As ClipData) events.Add(d.id & "|" & d.Type & "|" & d.Content)
        AddHandler c.Read_json, Sub(b As Boolean) events.Add("Read_json " & b)
        c.ReadJson()
        Return events
    End Function

    <Fact>
    Public Sub History_comes_back_after_a_restart()
        Dim c As New ClipList(historyFile)
        ' Quotes, backslashes and percent sequences must come back unchanged, not escaped or
        ' unescaped.
        c.Add(New ClipData("T1", "TXT", "say ""hi"" in C:\temp, 100%20 %22 %u00e9"))
        c.Add(New ClipData("A1", "IMG", "A1.PNG"))
        c.Add(New ClipData("F1", "File", "C:\my files\a.txt"))
        ' CRLF and non-ASCII text check that line breaks and Unicode survive the round trip.
        c.Add(New ClipData("O1", "OCR", "first line" & vbCrLf & "zweite Zeile äöü 中文"))
        c.SaveJson()

        ' The entries return in Add order, and Read_json True follows the last one.
        Assert.Equal({"T1|TXT|say ""hi"" in C:\temp, 100%20 %22 %u00e9", "A1|IMG|A1.PNG", "F1|File|C:\my files\a.txt",
                      "O1|OCR|first line" & vbCrLf & "zweite Zeile äöü 中文", "Read_json True"}, Restart())
    End Sub

    <Fact>
    Public Sub Del_removes_an_entry_and_DelList_a_type_from_the_file()
        Dim c As New ClipList(historyFile)
        c.Add(New ClipData("T1", "TXT", "one"))
        c.Add(New ClipData("A1", "IMG", "A1.PNG"))
        c.Add(New ClipData("T2", "TXT", "two"))
        c.Add(New ClipData("O1", "OCR", "ocr"))

        ' No SaveJson is called here, so Del itself must write the file.
        c.Del("T1")
        Assert.Equal({"A1|IMG|A1.PNG", "T2|TXT|two", "O1|OCR|ocr", "Read_json True"}, Restart())

        ' DelList("TXT") removes every remaining TXT entry, here only T2.
        c.DelList("TXT")
        Assert.Equal({"A1|IMG|A1.PNG", "O1|OCR|ocr", "Read_json True"}, Restart())
    End Sub

    <Fact>
    Public Sub An_edit_saved_with_Up_comes_back_after_a_restart()
        Dim c As New ClipList(historyFile)
        c.Add(New ClipData("T1", "TXT", "old"))
        c.Add(New ClipData("O1", "OCR", "ocr"))
        c.SaveJson()

        ' The restart shows that Up wrote the change without another SaveJson and kept O1 in its
        ' place.
        c.Up("O1", "new ""text"" with C:\path")
        Assert.Equal({"T1|TXT|old", "O1|OCR|new ""text"" with C:\path", "Read_json True"}, Restart())
    End Sub

    <Fact>
    Public Sub A_missing_or_damaged_file_loads_nothing()
        File.Delete(historyFile)
        Assert.Empty(Restart())

        ' For truncated JSON, as for a missing file, the test expects no event at all, not even
        ' Read_json False.
        File.WriteAllText(historyFile, "[{""id"":""T1"",""Type"":")
        Assert.Empty(Restart())
    End Sub
End Class
