' Keeps clipboard history entries in memory and mirrors them to a JSON file. ClipData is one entry
' of id, type and content. ClipList holds the list: Del, DelList and Up change it and then rewrite
' the whole file through SaveJson, while Add changes only memory. ReadJson loads the file back,
' raising reData for each entry as it is appended and Read_json once all of them are in.
Imports System.ComponentModel
Imports System.IO
Imports System.Threading
Imports Microsoft.JScript.GlobalObject
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Public Class ClipData
    Private _id As String = ""
    Private _Type As String = ""
    Private _Content As String = ""
    Public Sub New()

    End Sub
    Public Sub New(i As String, t As String, c As String)
        Me.id = i
        Me.Type = t
        Me.Content = c
    End Sub
    Public Property id As String
        Set(value As String)
            _id = value
        End Set
        Get
            Return _id
        End Get
    End Property
    Public Property Type As String
        Set(value As String)
            _Type = value
        End Set
        Get
            Return _Type
        End Get
    End Property
    Public Property Content As String
        Set(value As String)
            _Content = value
        End Set
        Get
            Return _Content
        End Get
    End Property

End Class
Public Class ListsTemp
    Dim ListS As List(Of ClipData)
    Public Property List As List(Of ClipData)
        Set(value As List(Of ClipData))
            ListS = value
        End Set
        Get
            Return ListS
        End Get
    End Property
End Class
Public Class ClipList
    Public Event reData(d As ClipData)
    Public Event Read_json(b As Boolean)
    Dim AllData As New List(Of ClipData)()
    Dim _PATH As String
    ReadOnly Property Data As List(Of ClipData)
        Get
            Return AllData
        End Get
    End Property
    Sub New()

    End Sub
    Sub New(P As String)
        _PATH = P
    End Sub
    ''' <summary>
    ''' Does not save, so the entry reaches the file only on the next SaveJson or on a later Del,
    ''' DelList or Up call.
    ''' </summary>
    Public Sub Add(d As ClipData)
        AllData.Add(d)
    End Sub
    ''' <summary>
    ''' Removes only the first entry with a matching id, and the file is rewritten even when no
    ''' entry matched.
    ''' </summary>
    Public Sub Del(id As String)
        For ii = 0 To AllData.Count - 1
            If AllData.Item(ii).id = id Then
                AllData.RemoveAt(ii)
                Exit For
            End If
        Next
        SaveJson()
    End Sub
    Public Sub DelList(T As String)
        ' Walks backwards so a removal does not shift entries not yet visited. For types [A, B, A]
        ' it checks index 2, then 1, then 0, and removes both A entries.
        For ii = AllData.Count - 1 To 0 Step -1
            If AllData.Item(ii).Type = T Then
                AllData.RemoveAt(ii)
            End If
        Next
        SaveJson()
    End Sub
    ''' <summary>
    ''' Changes only the content of the first entry with the given id and leaves its type as it was.
    ''' </summary>
    Public Sub Up(id As String, Con As String)
        For ii = 0 To AllData.Count - 1
            If AllData.Item(ii).id = id Then
                AllData.Item(ii).Content = Con
                Exit For
            End If
        Next
        SaveJson()
    End Sub
    Public Sub SaveJson()
        Dim s = JsonConvert.SerializeObject(AllData)
        ' Mode 2 opens with FileMode.Create, truncating the file so it holds only the current
        ' list. The file holds the JSON escaped; GetTxt unescapes it before parsing. A failed
        ' write is shown, since the entries are then only in memory.
        If writeNewtext(_PATH, 2, escape(s)) = "Fail" Then MsgBox("The history could not be saved to " & _PATH)
    End Sub
    ''' <summary>
    ''' Appends the file's entries to whatever is already held rather than replacing it. If the file
    ''' is missing, empty or not valid JSON, the exception is swallowed, nothing is added and
    ''' Read_json is not raised.
    ''' </summary>
    Public Sub ReadJson()
        Try
            Dim entries = JsonConvert.DeserializeObject(Of List(Of ClipData))(GetTxt())
            For ii = 0 To entries.Count - 1
                AllData.Add(entries.Item(ii))
                RaiseEvent reData(entries.Item(ii))
                ' Pauses 100 ms after each reData, so loading n entries blocks the calling thread
                ' for at least n times 100 ms.
                Thread.Sleep(100)
            Next
            RaiseEvent Read_json(True)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Mode 1 appends, 3 opens an existing file, and 2 or any other value creates or truncates the
    ''' file. It returns "OK" or "Fail" instead of throwing, and an empty path gives "Fail".
    ''' </summary>
    Private Function writeNewtext(path As String, opi As Integer, msg As String) As String
        Try

            If path = "" Then
                Return "Fail"
            End If
            Dim FileM As FileMode
            Select Case opi
                Case 1
                    FileM = FileMode.Append
                Case 2
                    FileM = FileMode.Create
                Case 3
                    FileM = FileMode.Open
                Case Else
                    FileM = FileMode.Create
            End Select
            Dim sFile As New System.IO.FileStream(path, FileM)
            Dim wriP As System.IO.StreamWriter
            wriP = New System.IO.StreamWriter(sFile)
            wriP.WriteLine(msg)
            wriP.Close()
            sFile.Close()
            sFile = Nothing


            Return "OK"
        Catch ex As Exception
            Return "Fail"
        End Try
    End Function
    Private Function GetTxt() As String
        Dim s = ""
        Try
            s = System.IO.File.ReadAllText(_PATH)
            s = unescape(s)
        Catch ex As Exception
            s = ""
        End Try
        Return s
    End Function
End Class
