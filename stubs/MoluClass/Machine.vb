' Stand-in for the MoluClass library's machine helpers: the Run key, the panel's docking state and
' the machine id.
Imports Microsoft.Win32

Public Class Automatic
    Private Const RunKey As String = "Software\Microsoft\Windows\CurrentVersion\Run"

    Public Sub WriteKey(name As String, exePath As String)
        Using key As RegistryKey = Registry.CurrentUser.CreateSubKey(RunKey)
            key.SetValue(name, """" & exePath & """")
        End Using
    End Sub

    Public Sub DeleteKey(name As String)
        Using key As RegistryKey = Registry.CurrentUser.CreateSubKey(RunKey)
            key.DeleteValue(name, False)
        End Using
    End Sub
End Class

''' <summary>
''' The mouse (X, Y, on the screen) and the window (Left, Top, Width, Height); Press while the left
''' button is held on the window, at Px, Py inside it. Run raises ReStatus with the window's state.
''' </summary>
Public Class FormStatus
    Public Event ReStatus(s As String)
    Public Property X As Double
    Public Property Y As Double
    Public Property Width As Double
    Public Property Height As Double
    Public Property Left As Double
    Public Property Top As Double
    Public Property Press As Boolean
    Public Property Px As Double
    Public Property Py As Double

    ''' <summary>
    ''' Raises "FormDrag" while Press is set and the mouse moves. Otherwise, at the screen's right
    ''' or left edge, "ShowRight"/"ShowLeft" while the mouse is over the window and
    ''' "HideRight"/"HideLeft" while it is not, each once when the state changes.
    ''' </summary>
    Public Sub Run()
        Threading.Thread.CurrentThread.IsBackground = True
        Dim last As String = ""
        Dim lastX As Double = X, lastY As Double = Y
        Do
            Threading.Thread.Sleep(50)
            If Press AndAlso (X <> lastX OrElse Y <> lastY) Then
                last = ""
                RaiseEvent ReStatus("FormDrag")
            ElseIf Not Press Then
                Dim over As Boolean = X >= Left AndAlso X <= Left + Width AndAlso Y >= Top AndAlso Y <= Top + Height
                Dim state As String = ""
                If Left + Width >= System.Windows.SystemParameters.PrimaryScreenWidth Then
                    state = If(over, "ShowRight", "HideRight")
                ElseIf Left <= 0 Then
                    state = If(over, "ShowLeft", "HideLeft")
                End If
                If state <> last Then
                    last = state
                    If state <> "" Then RaiseEvent ReStatus(state)
                End If
            End If
            lastX = X
            lastY = Y
        Loop
    End Sub
End Class

Public Class id
    ''' <summary>
    ''' An id of this machine, the same from run to run: a hash of Windows' MachineGuid.
    ''' </summary>
    Public Function GetId() As String
        Dim guid As Object = Nothing
        Using key As RegistryKey = RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, RegistryView.Registry64).OpenSubKey("SOFTWARE\Microsoft\Cryptography")
            If key IsNot Nothing Then guid = key.GetValue("MachineGuid")
        End Using
        If guid Is Nothing Then guid = Environment.MachineName
        Using md5 As Security.Cryptography.MD5 = Security.Cryptography.MD5.Create()
            Dim hash As Byte() = md5.ComputeHash(Text.Encoding.UTF8.GetBytes(guid.ToString()))
            Return BitConverter.ToString(hash, 0, 8).Replace("-", "").ToLower()
        End Using
    End Function
End Class
