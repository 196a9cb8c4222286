' Stand-in for the framework's Microsoft.JScript (missing on Mono): escape and unescape by
' JScript's rules.
Imports System.Text

Public Class GlobalObject
    Private Const Plain As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789@*_+-./"

    ''' <summary>
    ''' Letters, digits and @*_+-./ stay; other characters below 256 become %XX, the rest %uXXXX.
    ''' </summary>
    Public Shared Function escape(s As String) As String
        Dim sb As New StringBuilder
        For Each c As Char In s
            If Plain.IndexOf(c) >= 0 Then
                sb.Append(c)
            ElseIf AscW(c) < 256 Then
                sb.Append("%" & AscW(c).ToString("X2"))
            Else
                sb.Append("%u" & AscW(c).ToString("X4"))
            End If
        Next
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Reverses escape; a % that starts no %XX or %uXXXX stays as it is.
    ''' </summary>
    Public Shared Function unescape(s As String) As String
        Dim sb As New StringBuilder
        Dim i As Integer = 0
        Dim code As Integer
        Do While i < s.Length
            If s(i) = "%"c AndAlso i + 6 <= s.Length AndAlso s(i + 1) = "u"c AndAlso
                Integer.TryParse(s.Substring(i + 2, 4), Globalization.NumberStyles.AllowHexSpecifier, Nothing, code) Then
                sb.Append(ChrW(code))
                i += 6
            ElseIf s(i) = "%"c AndAlso i + 3 <= s.Length AndAlso
                Integer.TryParse(s.Substring(i + 1, 2), Globalization.NumberStyles.AllowHexSpecifier, Nothing, code) Then
                sb.Append(ChrW(code))
                i += 3
            Else
                sb.Append(s(i))
                i += 1
            End If
        Loop
        Return sb.ToString()
    End Function
End Class
