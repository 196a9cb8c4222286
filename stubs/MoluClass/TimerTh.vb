' Stand-in for the MoluClass library's TimerTh: Sleep waits the given time on the calling thread,
' then raises StopSleep.
Public Class TimerTh
    Public Event StopSleep(o As Object)
    Private ReadOnly milliseconds As Integer

    Public Sub New(milliseconds As Integer)
        Me.milliseconds = milliseconds
    End Sub

    Public Sub Sleep()
        Threading.Thread.Sleep(milliseconds)
        RaiseEvent StopSleep(Me)
    End Sub
End Class
