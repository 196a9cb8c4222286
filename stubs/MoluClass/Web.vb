' Stand-in for the MoluClass library's web helpers: a form post (the partner server) and the update
' check (the update website).
Imports System.Collections.Specialized
Imports System.Net

Public Class Chat
    Public Event ReGet(s As String)
    Private ReadOnly url As String
    Private ReadOnly fields As List(Of KeyValuePair(Of String, String))

    Public Sub New(url As String, fields As List(Of KeyValuePair(Of String, String)))
        Me.url = url
        Me.fields = fields
    End Sub

    ''' <summary>
    ''' Posts the fields as a form to url and raises ReGet with the reply; raises nothing when the
    ''' server can't be reached.
    ''' </summary>
    Public Sub sendMsg()
        Dim form As New NameValueCollection
        For Each f In fields
            form.Add(f.Key, f.Value)
        Next
        Try
            Using client As New WebClient
                RaiseEvent ReGet(Text.Encoding.UTF8.GetString(client.UploadValues(url, form)))
            End Using
        Catch ex As WebException
        End Try
    End Sub
End Class

Public Class update
    Public Event ReVersion(b As Boolean)
    Private ReadOnly website As String
    Private ReadOnly softName As String
    Private ReadOnly version As Integer

    Public Sub New(website As String, softMain As String, softName As String, version As Integer)
        Me.website = website
        Me.softName = softName
        Me.version = version
    End Sub

    ''' <summary>
    ''' Asks the website for the newest version number: ReVersion(True) when it is greater than
    ''' version, else, or when the site can't be reached, ReVersion(False).
    ''' </summary>
    Public Sub GetNewVersion()
        Dim newest As Integer = 0
        Try
            Using client As New WebClient
                Integer.TryParse(client.DownloadString("http://" & website & "/version.aspx?soft=" & softName).Trim(), newest)
            End Using
        Catch ex As WebException
        End Try
        RaiseEvent ReVersion(newest > version)
    End Sub
End Class
