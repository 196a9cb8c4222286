' Stand-in for the GlobalHotKey library: the six default hotkeys and their registration with
' RegisterHotKey (user32).
Imports System.Collections.ObjectModel
Imports System.Runtime.InteropServices

Public Enum EHotKeySetting
    FULL_SCREEN_CAPTURE
    FULL_SCREEN_CAPTURES
    PREVIOUS_CLIP
    NEXT_CLIP
    WINDOW_FRONT
    WINDOW_BACK
End Enum

Public Class HotKeyModel
    Public Property Name As EHotKeySetting
    Public Property IsUsable As Boolean
    ''' <summary>
    ''' MOD_ALT 1, MOD_CONTROL 2, MOD_SHIFT 4, combined.
    ''' </summary>
    Public Property Modifiers As Integer
    ''' <summary>
    ''' The virtual-key code.
    ''' </summary>
    Public Property Key As Integer
End Class

Public Class HotKeySettingsManager
    Public Shared ReadOnly Property Instance As New HotKeySettingsManager
    Public Event RegisterGlobalHotKeyEvent(list As ObservableCollection(Of HotKeyModel))

    ''' <summary>
    ''' Ctrl+Alt with A (capture), O (OCR capture), Up, Down, Page Up (more opaque) and Page Down.
    ''' </summary>
    Public Function LoadDefaultHotKey() As ObservableCollection(Of HotKeyModel)
        Dim keys As Integer() = {&H41, &H4F, &H26, &H28, &H21, &H22}
        Dim list As New ObservableCollection(Of HotKeyModel)
        For i As Integer = 0 To keys.Length - 1
            list.Add(New HotKeyModel With {.Name = CType(i, EHotKeySetting), .IsUsable = True, .Modifiers = 3, .Key = keys(i)})
        Next
        Return list
    End Function
End Class

Public Class HotKeyHelper
    <DllImport("user32.dll")>
    Private Shared Function RegisterHotKey(hWnd As IntPtr, id As Integer, fsModifiers As Integer, vk As Integer) As Boolean
    End Function
    <DllImport("user32.dll")>
    Private Shared Function UnregisterHotKey(hWnd As IntPtr, id As Integer) As Boolean
    End Function

    ''' <summary>
    ''' Releases this helper's hotkeys for hwnd, registers the usable ones and puts the id of every
    ''' setting into settings. Returns the settings that failed, one a line, or "".
    ''' </summary>
    Public Shared Function RegisterGlobalHotKey(list As IEnumerable(Of HotKeyModel), hwnd As IntPtr, settings As Dictionary(Of EHotKeySetting, Integer)) As String
        Dim failed As String = ""
        For Each s As EHotKeySetting In [Enum].GetValues(GetType(EHotKeySetting))
            UnregisterHotKey(hwnd, &H1000 + s)
        Next
        For Each m As HotKeyModel In list
            settings(m.Name) = &H1000 + m.Name
            If m.IsUsable AndAlso Not RegisterHotKey(hwnd, settings(m.Name), m.Modifiers, m.Key) Then
                failed &= m.Name.ToString() & vbCrLf
            End If
        Next
        Return failed
    End Function
End Class
