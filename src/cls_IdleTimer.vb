Imports System
Imports System.Windows.Forms
Imports OpenNETCF.Windows.Forms
Imports Microsoft.WindowsCE.Forms

' Delegates for Event
''' <summary>
''' Raises shared events: AppTimeout when no input message in the filtered ranges arrives within the
''' interval, and StandBy when the one-second check timer finds a gap of over 30 seconds between its
''' ticks.
''' </summary>
Public Class cls_IdleTimer
    Implements OpenNETCF.Windows.Forms.IMessageFilter

    ' Event related declarations
    Public Delegate Sub StandByDelegate()
    ''' <summary>
    ''' The events are Shared, so handlers attach to the class and every instance raises to the same
    ''' subscribers.
    ''' </summary>
    Public Shared Event StandBy As StandByDelegate
    Public Delegate Sub TimeoutDelegate()
    Public Shared Event AppTimeout As TimeoutDelegate

    ' Class variables
    Private m_timer, m_suspendtimer As New System.Windows.Forms.Timer()
    Private m_baseTime As Date

    Public Sub New(ByVal TimeoutInterval As Integer)
        ' Add the event handler (when timer elapses, call the 
        ' TimerProc function to process the event)
        AddHandler m_timer.Tick, AddressOf TimerProc
        ' The interval is given in seconds, so 300 becomes 300000 ms.
        m_timer.Interval = TimeoutInterval * 1000 ' user supplied
        ' property in seconds -> milliseconds
        m_timer.Enabled = True

        m_baseTime = Date.Now
        AddHandler m_suspendtimer.Tick, AddressOf SuspendProc
        m_suspendtimer.Interval = 1 * 1000 ' 1 *  second -> milliseconds
        m_suspendtimer.Enabled = True
    End Sub

    ' Make sure we clean up
    Public Overloads Sub Dispose()
        m_timer.Enabled = False
        m_suspendtimer.Enabled = False
    End Sub

    ' Exposed user property for setting the
    ' timer interval
    Public Property INTERVAL() As Integer
        Get
            ' The constructor and setter always store whole seconds times 1000, so this division
            ' is exact.
            Return m_timer.Interval / 1000 ' milliseconds -> seconds
        End Get
        Set(ByVal Value As Integer)
            ' First, disable timer if it's active
            m_timer.Enabled = False
            m_timer.Interval = Value * 1000
            ' (seconds -> milliseconds)
            ' Assume user wants timer active once
            ' they've set the interval
            m_timer.Enabled = True
        End Set
    End Property

    ''' <summary>
    ''' Disabling and then enabling the timer restarts its countdown, so a full interval must pass
    ''' again before AppTimeout.
    ''' </summary>
    Public Sub Reset()
        ' Note: by stopping/starting timer, we automatically cause
        ' a 'reset' which state this class can really only
        ' keep track of internally, and *boy* that seems kludgy!
        m_timer.Enabled = False
        m_timer.Enabled = True
    End Sub

    ' If the timer "ticks", this is the proc the underlying 
    ' component framework calls. We basically just want to
    ' throw the notification up to the user so they can
    ' react to it, so let's raise an event!
    Private Shared Sub TimerProc(ByVal myObject As Object, _
      ByVal myEventArgs As EventArgs)
        RaiseEvent AppTimeout()
    End Sub

    ' check for app suspension
    Private Sub SuspendProc(ByVal sender As Object, ByVal e As System.EventArgs)
        ' If the ticks stop for over 30 seconds, the next tick sees the gap. For example, a base
        ' of 10:00:00 and a tick at 10:00:45 raise StandBy.
        If m_baseTime.AddSeconds(30) < Date.Now Then
            ' Both timers stay off while StandBy handlers run, so no AppTimeout or second StandBy
            ' fires meanwhile. The idle timer then restarts with a full interval.
            m_suspendtimer.Enabled = False
            m_timer.Enabled = False
            RaiseEvent StandBy()
            m_suspendtimer.Enabled = True
            m_timer.Enabled = True
        End If
        ' This runs on every tick, so the gap is always measured from the previous tick.
        m_baseTime = Date.Now
    End Sub

    Public Function PreFilterMessage(ByRef m As Microsoft.WindowsCE.Forms.Message) As Boolean Implements OpenNETCF.Windows.Forms.IMessageFilter.PreFilterMessage
        Select Case m.Msg
            ' Messages in these two ranges restart the idle countdown.
            Case &H200 To &H209
                m_timer.Enabled = False
                m_timer.Enabled = True
            Case &H100 To &H108
                m_timer.Enabled = False
                m_timer.Enabled = True
            Case Else
        End Select
        ' Returning False passes every message on to normal dispatch, so the filter only observes.
        Return False
    End Function
End Class
