' Stand-in for the WindowsHookLib library: low-level keyboard and mouse hooks (user32), and an
' empty ClipboardHook.
Imports System.Runtime.InteropServices

Friend Module HookApi
    Friend Delegate Function HookProc(nCode As Integer, wParam As IntPtr, lParam As IntPtr) As IntPtr
    <DllImport("user32.dll", SetLastError:=True)>
    Friend Function SetWindowsHookEx(idHook As Integer, lpfn As HookProc, hMod As IntPtr, dwThreadId As Integer) As IntPtr
    End Function
    <DllImport("user32.dll")>
    Friend Function CallNextHookEx(hhk As IntPtr, nCode As Integer, wParam As IntPtr, lParam As IntPtr) As IntPtr
    End Function
    <DllImport("kernel32.dll")>
    Friend Function GetModuleHandle(lpModuleName As String) As IntPtr
    End Function
End Module

Public Class KeyboardHook
    Private Const WH_KEYBOARD_LL As Integer = 13
    Private ReadOnly proc As HookProc = AddressOf KeyProc
    Private hook As IntPtr

    ''' <summary>
    ''' Whether Ctrl is held now.
    ''' </summary>
    Public ReadOnly Property CtrlKeyDown As Boolean

    Public Sub InstallHook()
        hook = SetWindowsHookEx(WH_KEYBOARD_LL, proc, GetModuleHandle(Nothing), 0)
    End Sub

    Private Function KeyProc(nCode As Integer, wParam As IntPtr, lParam As IntPtr) As IntPtr
        If nCode >= 0 Then
            Dim vk As Integer = Marshal.ReadInt32(lParam)
            ' VK_CONTROL, VK_LCONTROL, VK_RCONTROL; WM_KEYDOWN and WM_SYSKEYDOWN press it.
            If vk = &H11 OrElse vk = &HA2 OrElse vk = &HA3 Then
                _CtrlKeyDown = wParam.ToInt32() = &H100 OrElse wParam.ToInt32() = &H104
            End If
        End If
        Return CallNextHookEx(hook, nCode, wParam, lParam)
    End Function
End Class

Public Class MouseEventArgs
    Inherits EventArgs
    ''' <summary>
    ''' Screen coordinates.
    ''' </summary>
    Public ReadOnly Property X As Integer
    Public ReadOnly Property Y As Integer

    Public Sub New(x As Integer, y As Integer)
        Me.X = x
        Me.Y = y
    End Sub
End Class

Public Class MouseHook
    Private Const WH_MOUSE_LL As Integer = 14
    Public Event MouseMove(sender As Object, e As MouseEventArgs)
    Public Event MouseUp(sender As Object, e As MouseEventArgs)
    Private ReadOnly proc As HookProc = AddressOf MouseProc
    Private hook As IntPtr

    Public Sub InstallHook()
        hook = SetWindowsHookEx(WH_MOUSE_LL, proc, GetModuleHandle(Nothing), 0)
    End Sub

    Private Function MouseProc(nCode As Integer, wParam As IntPtr, lParam As IntPtr) As IntPtr
        If nCode >= 0 Then
            Dim e As New MouseEventArgs(Marshal.ReadInt32(lParam), Marshal.ReadInt32(lParam, 4))
            Select Case wParam.ToInt32()
                Case &H200 ' WM_MOUSEMOVE
                    RaiseEvent MouseMove(Me, e)
                Case &H202, &H205, &H208 ' WM_LBUTTONUP, WM_RBUTTONUP, WM_MBUTTONUP
                    RaiseEvent MouseUp(Me, e)
            End Select
        End If
        Return CallNextHookEx(hook, nCode, wParam, lParam)
    End Function
End Class

''' <summary>
''' The program only creates it: the clipboard is watched by MainWindow's own viewer chain.
''' </summary>
Public Class ClipboardHook
End Class
