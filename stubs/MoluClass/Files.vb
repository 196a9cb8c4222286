' Stand-in for the MoluClass library's file helpers: folders, Explorer, shell icons, the partner
' package and the DES-encrypted id file.
Imports System.IO.Compression
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography

Public Class Ford
    Public Sub BulidFord(path As String)
        If Not Directory.Exists(path) Then Directory.CreateDirectory(path)
    End Sub

    Public Function blnFileExist(path As String) As Boolean
        Return File.Exists(path)
    End Function
End Class

Public Class FordOpen
    ''' <summary>
    ''' Opens Explorer with the file selected.
    ''' </summary>
    Public Sub SelectFile(path As String)
        Process.Start("explorer.exe", "/select,""" & path & """")
    End Sub
End Class

Public Class FileAttributes
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)>
    Private Structure SHFILEINFO
        Public hIcon As IntPtr
        Public iIcon As Integer
        Public dwAttributes As UInteger
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)> Public szDisplayName As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=80)> Public szTypeName As String
    End Structure
    Private Const SHGFI_ICON As UInteger = &H100
    Private Const SHGFI_USEFILEATTRIBUTES As UInteger = &H10
    <DllImport("shell32.dll", CharSet:=CharSet.Unicode)>
    Private Shared Function SHGetFileInfo(pszPath As String, dwFileAttributes As UInteger, ByRef psfi As SHFILEINFO, cbFileInfo As UInteger, uFlags As UInteger) As IntPtr
    End Function
    <DllImport("user32.dll")>
    Private Shared Function DestroyIcon(hIcon As IntPtr) As Boolean
    End Function

    ''' <summary>
    ''' The shell's icon of a file or folder; for a path that is gone, the icon of its type.
    ''' </summary>
    Public Function getIcon(path As String) As System.Drawing.Icon
        Dim info As New SHFILEINFO
        Dim flags As UInteger = SHGFI_ICON
        If Not File.Exists(path) AndAlso Not Directory.Exists(path) Then flags = flags Or SHGFI_USEFILEATTRIBUTES
        SHGetFileInfo(path, &H80, info, CUInt(Marshal.SizeOf(info)), flags)
        Dim icon = CType(System.Drawing.Icon.FromHandle(info.hIcon).Clone(), System.Drawing.Icon)
        DestroyIcon(info.hIcon)
        Return icon
    End Function
End Class

Public Class ZipHelper
    Public Event reAct(r As String)
    Private ReadOnly zipPath As String

    Public Sub New(zipPath As String)
        Me.zipPath = zipPath
    End Sub

    ''' <summary>
    ''' Packs the program's folder into zipPath, leaving out the zip itself and the user's history
    ''' (ClipData.json and the ClipPic folder), then raises reAct("Over").
    ''' </summary>
    Public Sub ZipRun()
        Dim root As String = AppDomain.CurrentDomain.BaseDirectory
        File.Delete(zipPath)
        Using zip As ZipArchive = ZipFile.Open(zipPath, ZipArchiveMode.Create)
            For Each f As String In Directory.GetFiles(root, "*", SearchOption.AllDirectories)
                Dim name As String = f.Substring(root.Length).TrimStart("\"c, "/"c)
                If Path.GetFullPath(f) = Path.GetFullPath(zipPath) OrElse name = "ClipData.json" OrElse
                    name.StartsWith("ClipPic", StringComparison.OrdinalIgnoreCase) Then Continue For
                zip.CreateEntryFromFile(f, name)
            Next
        End Using
        RaiseEvent reAct("Over")
    End Sub
End Class

Public Class MyDes
    Private ReadOnly text As String
    Private ReadOnly path As String
    Private Shared ReadOnly Key As Byte() = System.Text.Encoding.ASCII.GetBytes("MoluClas")

    Public Sub New(text As String, path As String)
        Me.text = text
        Me.path = path
    End Sub

    ''' <summary>
    ''' Writes the text, DES-encrypted, into the file at path.
    ''' </summary>
    Public Sub WriteStr()
        Using des As New DESCryptoServiceProvider With {.Key = Key, .IV = Key}
            Dim data As Byte() = System.Text.Encoding.UTF8.GetBytes(text)
            File.WriteAllBytes(path, des.CreateEncryptor().TransformFinalBlock(data, 0, data.Length))
        End Using
    End Sub
End Class
