Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

''' <summary>
''' The panel's bottom bar. Each button raises ReBottomAct with its Tag; the three state buttons
''' turn orange while their state is on.
''' </summary>
Public Class MyBottom
    Public Event ReBottomAct(s As String)
    Private _LockKey As Boolean
    Private _StartLock As Boolean
    Private _UpOk As Boolean

    ''' <summary>
    ''' The hotkeys are locked.
    ''' </summary>
    Public Property LockKey As Boolean
        Get
            Return _LockKey
        End Get
        Set(value As Boolean)
            _LockKey = value
            ShowState(LockBtn, value)
        End Set
    End Property

    ''' <summary>
    ''' The program starts with Windows.
    ''' </summary>
    Public Property StartLock As Boolean
        Get
            Return _StartLock
        End Get
        Set(value As Boolean)
            _StartLock = value
            ShowState(StartBtn, value)
        End Set
    End Property

    ''' <summary>
    ''' A newer version is waiting.
    ''' </summary>
    Public Property UpOk As Boolean
        Get
            Return _UpOk
        End Get
        Set(value As Boolean)
            _UpOk = value
            ShowState(UpBtn, value)
        End Set
    End Property

    Private Sub ShowState(btn As Button, b As Boolean)
        btn.Foreground = If(b, Brushes.DarkOrange, Brushes.Gray)
    End Sub

    Private Sub Btn_Click(sender As Object, e As RoutedEventArgs)
        RaiseEvent ReBottomAct(CType(sender, Button).Tag)
    End Sub
End Class
