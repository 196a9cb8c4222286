' Holds the program's shared globals: Win32 entry points for sending messages, showing and
' focusing windows, reading window titles and joining the clipboard viewer chain, plus fixed paths
' under the program's base directory, the single ClipList that holds the stored history, and
' version and status settings. Every member is public or friend at module level, so any part of
' the program reads and changes them directly.
Imports System.Runtime.InteropServices

Module ImportDll

    ''' <summary>
    ''' Sends a window message synchronously and returns the result that the target window's
    ''' procedure gives back.
    ''' </summary>
    <DllImport("user32", EntryPoint:="SendMessage")>
    Public Function SendMessage(ByVal hwnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As Integer
    End Function
    <DllImport("user32.dll", EntryPoint:="ShowWindow", CharSet:=CharSet.Auto)>
    Public Function ShowWindow(ByVal hWnd As IntPtr, ByVal nCmdShow As Integer) As Integer
    End Function
    <DllImport("user32.dll", EntryPoint:="SetForegroundWindow")>
    Public Function SetForegroundWindow(ByVal hWnd As IntPtr) As Boolean
    End Function
    Public Const WM_HOTKEY As Integer = &H312 '热键消息
#Region "API"
    'API用到的函数声明
    Public Declare Function GetNextWindow Lib "user32" Alias "GetWindow" (ByVal hwnd As Long, ByVal wFlag As Long) As Long
    Public Declare Function GetWindowText Lib "user32" Alias "GetWindowTextA" (ByVal hwnd As Long, ByVal lpString As String, ByVal cch As Long) As Long
    Public Declare Function FindWindowa Lib "user32" Alias "FindWindowA" (ByVal lpClassName As String, ByVal lpWindowName As String) As Long
    Public Declare Function GetForegroundWindow Lib "user32" () As Long
    Public Declare Function GetActiveWindow Lib "user32" () As Long
    Public Declare Function GetWindowThreadProcessId Lib "user32" (ByVal hwnd As Long, ByVal lpdwProcessId As Long) As Long
    Public Declare Function GetWindowTextLength Lib "user32" Alias "GetWindowTextLengthA" (ByVal hwnd As Long) As Long

    ''' <summary>
    ''' A window that joins the viewer chain through SetClipboardViewer keeps the returned
    ''' next-viewer handle and passes it to ChangeClipboardChain when it leaves the chain.
    ''' </summary>
    Friend Declare Function SetClipboardViewer Lib "user32.dll" (ByVal hWndNewViewer As IntPtr) As IntPtr
    Friend Declare Function ChangeClipboardChain Lib "user32.dll" (ByVal hWndRemove As IntPtr, ByVal hWndNewNext As IntPtr) As Boolean

#End Region
#Region "公共变量"
    Public ClipPicPath As String = AppDomain.CurrentDomain.BaseDirectory & "\ClipPic"
    Public UnionFile As String = AppDomain.CurrentDomain.BaseDirectory & "\ClipId.dll"
    Public UnionZip As String = AppDomain.CurrentDomain.BaseDirectory & "\CyvaLin.zip"
    ''' <summary>
    ''' Built with only its file path, so the history stays empty until ReadJson is called on it.
    ''' </summary>
    Public ClipS As ClipList = New ClipList(AppDomain.CurrentDomain.BaseDirectory & "\ClipData.json")
#End Region
#Region "系统设置"
    '//////////////初始化系统设置///////////
    Public version As Integer = 17082900
    Public Website As String = "www.sample-software.example"

    Public SoftMain As String = "CyvaLin.exe"
    Public SoftName As String = "CyvaLin"
    Public Isvip As Boolean = False
    Public IsUnion As Boolean = False
    Public CashSent As Boolean = False
#End Region
End Module
