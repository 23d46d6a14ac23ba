' Delays a single-click action for the system double-click time so that a second click can cancel
' it. SpinUp starts a worker thread that arms a one-shot timer, and StopTimer stops it and records
' the stop time. When the timer fires, the handler queues PerformAction on the control unless that
' stop time shows a stop came too late to prevent the firing.
Option Explicit On

Imports System.Threading
Imports System.Timers
Imports System.Windows.Forms


Public Class TimerThread
    Private WithEvents m_Timer As New System.Timers.Timer
    Private _thread As System.Threading.Thread
    Private m_indivTimerInterval As Integer
    Private m_TimeStopped As DateTime
    Private m_Control As Object
    Private m_LocalListView As ListView
    Private ReadOnly m_Lock As New Object
    ''' <summary>
    ''' Set by StopTimer and cleared by SpinUp; StartTimer checks it under the lock, so a stop made
    ''' before the worker thread runs keeps the timer from being armed.
    ''' </summary>
    Private m_StopRequested As Boolean

    Delegate Sub PerformSingleClick()

    Public Sub New()
        MyBase.New()
    End Sub

    Public Property ControlToAction() As Object
        Get
            Return (m_Control)
        End Get
        Set(ByVal value As Object)
            m_Control = value
        End Set
    End Property

    Private Sub StartTimer()
        SyncLock m_Lock
        If m_StopRequested Then Return
        If (m_Timer IsNot Nothing) Then m_Timer.Dispose()
        ' Because m_Timer is declared WithEvents, assigning the new timer moves the Elapsed
        ' handler onto it.
        m_Timer = New Timers.Timer()

        'work out whether we are just timing to see if this is a single or a double click
        'or whether this individual item has been clicked.
        m_indivTimerInterval = SystemInformation.DoubleClickTime

        m_Timer.Interval = m_indivTimerInterval
        m_Timer.AutoReset = False ' only once
        m_Timer.Enabled = True
        m_Timer.Start()
        End SyncLock
    End Sub

    Public Function StopTimer()
        SyncLock m_Lock
        m_StopRequested = True
        If (m_Timer IsNot Nothing) Then
            m_Timer.Stop()
            m_TimeStopped = DateTime.Now()
        End If
        End SyncLock
    End Function

    Public Sub SpinUp()
        SyncLock m_Lock
            m_StopRequested = False
        End SyncLock

        Dim Ts As New ThreadStart(AddressOf StartTimer)
        _thread = New Thread(Ts)
        _thread.Name = "TimerThread"
        _thread.Start()
    End Sub

    Public Sub SpinDown()
        _thread.Join()
        _thread = Nothing


    End Sub

    Private Sub m_Timer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles m_Timer.Elapsed
        m_Timer.Stop()
        ' With a 500 ms interval firing at 500 ms and StopTimer called at 502 ms, m_TimeStopped is
        ' at or after SignalTime, so the action is skipped.
        Dim stoppedAfterSignal As Boolean = (e.SignalTime <= m_TimeStopped)
        m_TimeStopped = DateTime.Now()

        If (Not stoppedAfterSignal) Then
            m_Timer.Dispose()
            Dim PerformActionMethod As New MethodInvoker(AddressOf PerformAction)
            ' m_Control is late-bound, so at run time it must provide BeginInvoke, as a Windows
            ' Forms control does, and PerformSingleClick.
            m_Control.BeginInvoke(PerformActionMethod)
            _thread.Abort()
        End If
    End Sub

    Public Sub PerformAction()
        ' Errors from the late-bound call are ignored and the method simply returns.
        On Error Resume Next

        If m_Control IsNot Nothing Then m_Control.PerformSingleClick()

    End Sub

End Class
