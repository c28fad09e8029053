' Watches for user inactivity. A resettable countdown raises the shared AppTimeout event after the
' given number of seconds pass without mouse or keyboard input. A one-second watchdog raises
' StandBy when its ticks come more than ten seconds apart, a gap showing the program did not run
' in between. As a message filter, every mouse or key message restarts the countdown.
Imports OpenNETCF.Windows.Forms
Imports Microsoft.WindowsCE.Forms

Public Class cls_IdleTimer
    Implements IMessageFilter

#Region "Vars"

    Private m_timer As New System.Windows.Forms.Timer
    Private m_suspendtimer As New System.Windows.Forms.Timer
    Private m_baseTime As DateTime

#End Region

#Region "Methods"

    Public Sub New(ByVal TimoutInterval As Integer)
        AddHandler m_timer.Tick, AddressOf TimerProc
        m_timer.Interval = (TimoutInterval * 1000)
        m_timer.Enabled = True
        m_baseTime = DateTime.Now()

        AddHandler m_suspendtimer.Tick, AddressOf SuspendProc
        m_suspendtimer.Interval = 1000
        m_suspendtimer.Enabled = True
    End Sub

    Public Sub Dispose()
        m_timer.Enabled = False
        m_suspendtimer.Enabled = False
    End Sub

    Public Property INTERVAL() As Int32
        Get
            Return CInt(m_timer.Interval / 1000)
        End Get
        Set(ByVal Value As Int32)
            m_timer.Enabled = False
            m_timer.Interval = (Value * 1000)
            m_timer.Enabled = True
        End Set
    End Property

    Public Sub Reset()
        m_timer.Enabled = False
        m_timer.Enabled = True
    End Sub

    ''' <summary>
    ''' Shared so it can raise the Shared events; the Forms timer keeps firing every interval, so
    ''' AppTimeout repeats until the countdown is reset.
    ''' </summary>
    Private Shared Sub TimerProc(ByVal myObject As Object, ByVal myEventArgs As EventArgs)
        RaiseEvent AppTimeout()
    End Sub

    Private Sub SuspendProc(ByVal sender As Object, ByVal e As EventArgs)
        ' Example: ticks at 12:00:01 and 12:00:15 are 14 seconds apart, more than 10, so StandBy
        ' is raised with both timers stopped; both are then restarted, which also restarts the
        ' idle countdown.
        If (m_baseTime.AddSeconds(10) < DateTime.Now()) Then
            m_suspendtimer.Enabled = False
            m_timer.Enabled = False

            RaiseEvent StandBy()

            m_suspendtimer.Enabled = True
            m_timer.Enabled = True
        End If
        m_baseTime = DateTime.Now()
    End Sub

    Public Function PreFilterMessage(ByRef m As Microsoft.WindowsCE.Forms.Message) As Boolean Implements OpenNETCF.Windows.Forms.IMessageFilter.PreFilterMessage

        ' are we interested ?
        Select Case m.Msg
            ' The mouse messages WM_MOUSEMOVE to WM_MBUTTONDBLCLK and the keyboard messages
            ' WM_KEYDOWN to WM_KEYLAST restart the countdown; the function always returns False,
            ' so no message is swallowed.
            Case &H200 To &H209
            Case &H100 To &H108
            Case Else
                Exit Function
        End Select

        ' reset the idle counter if the message is one of those above 
        m_timer.Enabled = False
        m_timer.Enabled = True

    End Function

    Public Delegate Sub StandByDelegate()
    Public Delegate Sub TimeoutDelegate()

    Public Shared Event StandBy As StandByDelegate
    Public Shared Event AppTimeout As TimeoutDelegate

#End Region

End Class
