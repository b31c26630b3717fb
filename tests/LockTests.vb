Imports System.Reflection
Imports myCodes

Public Class LockTests

    Private Shared Sub Pump(ByVal Milliseconds As Integer)
        Dim dtEnd As Date = Date.Now.AddMilliseconds(Milliseconds)
        While Date.Now < dtEnd
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
    End Sub

    ''' <summary>
    ''' Lets the idle timer's standby check find a gap of 40 seconds at its next tick.
    ''' </summary>
    Private Shared Sub LeaveStandBy()
        GetType(cls_IdleTimer).GetField("m_baseTime", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(clsIdleTimer, Date.Now.AddSeconds(-40))
        Pump(1500)
    End Sub

    Private Shared Function Unlock(ByVal Password As String) As Action(Of Form)
        Return Sub(f)
                   clsIdleTimer.INTERVAL = 600
                   CType(f, frm_Lock).dtvLock.Items("dtvtxtPassword").Text = Password
                   f.DialogResult = DialogResult.OK
               End Sub
    End Function

    Private Shared Sub ClickLock(ByVal frm As frm_Main)
        Raise(frm.tbarMain, "ButtonClick", New ToolBarButtonClickEventArgs(frm.tbarMain.Buttons(2)))
    End Sub

    ' The toolbar lock hides the window behind the lock window; an empty and a wrong
    ' password are refused, the right one opens the database and the window again.
    <Fact>
    Public Sub ToolbarLockOpensAgainWithTheRightPassword()
        NewSettings()
        NewSafe("C-Lock", "pw4")
        Dim frm As frm_Main = NewMain("C-Lock")
        Dim bHidden As Boolean
        Using d As New Dialogs(
            (Sub(f)
                      bHidden = Not frm.pnlMain.Visible
                      f.DialogResult = DialogResult.OK
                      CType(f, frm_Lock).dtvLock.Items("dtvtxtPassword").Text = "wrong"
                      f.DialogResult = DialogResult.OK
                      Unlock("pw4")(f)
                  End Sub))
            ClickLock(frm)
            Assert.Equal({"frm_Lock", intLT.getMessage("msgInf_PasswordNotSupplied"), intLT.getMessage("msgErr_WrongPassword")}, d.Shown)
        End Using
        Assert.True(bHidden)
        Assert.False(clsSafe.LOCKED)
        Assert.True(frm.pnlMain.Visible)
        Assert.True(clsSafe.CategoryAdd("After", "", ""))
        frm.Close()
        clsIdleTimer.INTERVAL = clsSettings.IDLESECS
    End Sub

    ' The idle timeout and the return from standby lock a protected database once each,
    ' also when the main window was opened before; an unprotected one is never locked.
    <Fact>
    Public Sub IdleTimeoutAndStandByLockAProtectedDatabaseOnce()
        NewSettings()
        Try
            NewSafe("C-Open")
            Dim frm As frm_Main = NewMain("C-Open")
            Assert.False(frm.tbarMain.Buttons(2).Visible)
            Using d As New Dialogs()
                clsIdleTimer.INTERVAL = 1
                Pump(2500)
                LeaveStandBy()
                Assert.Empty(d.Shown)
            End Using
            frm.Close()

            NewSafe("C-Lock", "pw4")
            frm = NewMain("C-Lock")
            Using d As New Dialogs(Unlock("pw4"), Unlock("pw4"))
                clsIdleTimer.INTERVAL = 1
                Pump(2500)
                Assert.Equal({"frm_Lock"}, d.Shown)
            End Using
            Using d As New Dialogs(Unlock("pw4"), Unlock("pw4"))
                LeaveStandBy()
                Assert.Equal({"frm_Lock"}, d.Shown)
            End Using
            Assert.False(clsSafe.LOCKED)
            frm.Close()
        Finally
            clsIdleTimer.INTERVAL = clsSettings.IDLESECS
        End Try
    End Sub

    ' Cancel on the assistant's second step (sample categories) at the first log-in leaves
    ' the idle timeout in force.
    <Fact>
    Public Sub IdleTimeoutLocksAfterTheSecondStepIsCancelled()
        NewSettings()
        Try
            NewSafe("C-Lock", "pw4")
            boolFirstRunStep2 = True
            Dim frm As frm_Main
            Using d As New Dialogs(Dialogs.Press(DialogResult.Cancel))
                frm = NewMain("C-Lock")
                Assert.Equal({"frm_Help"}, d.Shown)
            End Using
            Using d As New Dialogs(Unlock("pw4"))
                clsIdleTimer.INTERVAL = 1
                Pump(2500)
                Assert.Equal({"frm_Lock"}, d.Shown)
            End Using
            frm.Close()
        Finally
            boolFirstRunStep2 = False
            clsIdleTimer.INTERVAL = clsSettings.IDLESECS
        End Try
    End Sub

    ' Cancel in the lock window ends the program's message loop, run as Sub Main runs it
    ' (the main window shown modally over the log in window). A loop that does not end stops
    ' the test run with exit code 1.
    <Fact>
    Public Sub CancelInTheLockWindowQuits()
        NewSettings()
        NewSafe("C-Lock", "pw4")
        Dim host As New Form
        Dim frm As New frm_Main(TBARTYPE.HELPEXITLOCK)
        AddHandler host.Shown, Sub() host.BeginInvoke(New MethodInvoker(Sub() frm.ShowDialog()))
        Using guard As New Threading.Timer(Sub()
                                               Console.Error.WriteLine("CancelInTheLockWindowQuits: the message loop did not end")
                                               Environment.Exit(1)
                                           End Sub, Nothing, 30000, Threading.Timeout.Infinite)
            Using d As New Dialogs((Sub(f) ClickLock(frm)), Dialogs.Press(DialogResult.Cancel))
                OpenNETCF.Windows.Forms.ApplicationEx.Run(host)
                Assert.Equal({"frm_Main", "frm_Lock"}, d.Shown)
            End Using
        End Using
        Assert.True(host.IsDisposed)
        Assert.False(frm.Visible)
    End Sub

End Class
