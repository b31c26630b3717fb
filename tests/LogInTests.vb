Imports System.IO
Imports Resco.Controls
Imports myCodes

Public Class LogInTests

    ' J2: an unprotected database opens at once; a protected one asks its password.
    <Fact>
    Public Sub ProtectedDatabaseOpensOnlyWithItsPassword()
        NewSettings()
        LockCount(True)
        NewSafe("A-Open")
        CloseSafe()
        frmLogIn.LoadActiveDB()
        Using d As New Dialogs(Dialogs.Press(DialogResult.OK))
            Raise(frmLogIn.cmdLogIn, "Click", EventArgs.Empty)
            Assert.Equal({"frm_Main"}, d.Shown)
        End Using

        NewSafe("A-Prot", "right-pw")
        CloseSafe()
        frmLogIn.LoadActiveDB()
        Dim pw As Item = frmLogIn.dtvLogIn.Items("dtvtxtPassword")
        Assert.True(pw.Visible)
        Using d As New Dialogs()
            For Each p As String In {"", "wrong-pw", "right-pw"}
                pw.Text = p
                Raise(frmLogIn.cmdLogIn, "Click", EventArgs.Empty)
            Next
            Assert.Equal({intLT.getMessage("msgInf_PasswordNotSupplied"), intLT.getMessage("msgErr_WrongPassword"), "frm_Main"}, d.Shown)
        End Using
        Assert.Null(clsSafe)
    End Sub

    ' J2: the password a protected database is made with opens it through cls_SafeDB; no other does.
    <Fact>
    Public Sub ProtectedDatabaseKeepsItsPassword()
        NewSettings()
        Dim strPath As String = DataDir & "\A-Key." & strExtensionDatabaseSafe
        Assert.True(clsSettings.SafeCreate("A-Key", strPath, True, "key-1234"))
        Dim strID As String = ""
        Assert.Equal("A-Key", clsSettings.SafeGetActive(strPath, False, strID))
        Dim safe As New cls_SafeDB(strPath, strID)
        Assert.False(safe.SafeOpen("key-12345"))
        Assert.False(safe.SafeOpen())
        Assert.True(safe.SafeOpen("key-1234"))
        Assert.True(safe.SAFE)
        Assert.Equal(0, safe.CategoryList.Rows.Count)
        safe.Dispose()
    End Sub

    ' J2: in safe mode the third wrong password in a row locks the program for 10 minutes and ends
    ' it; the next start refuses while the lock lasts.
    <Fact>
    Public Sub ThirdWrongPasswordLocksTheProgram()
        NewSettings()
        clsSettings.SAFEMODE = True
        clsSettings.PASSWORD = "settings-pw"
        Assert.True(clsSettings.SaveSettings())
        NewSafe("A-Prot", "right-pw")
        CloseSafe()
        LockCount(True)
        Dim wrong As String = intLT.getMessage("msgErr_WrongPassword")
        Using d As New Dialogs()
            Assert.True(RunMain(Sub()
                                    For Each p As String In {"wrong-1", "right-pw", "wrong-2", "wrong-3", "wrong-4"}
                                        frmLogIn.dtvLogIn.Items("dtvtxtPassword").Text = p
                                        Raise(frmLogIn.cmdLogIn, "Click", EventArgs.Empty)
                                    Next
                                End Sub))
            Assert.Equal({wrong, "frm_Main", wrong, wrong, String.Format(intLT.getMessage("msgSM_Locking"), 10)}, d.Shown)
        End Using
        Dim settings As New cls_SettingsDB(strConfigPath)
        Assert.True(settings.LoadSettings())
        Assert.InRange(settings.UNLOCKTIME, Now.AddMinutes(9), Now.AddMinutes(10))
        settings.Dispose()

        Using d As New Dialogs()
            Assert.True(RunMain(Nothing))
            Assert.Equal({intLT.getMessage("msgSM_Locked")}, d.Shown)
        End Using
    End Sub

    ' The pop-up menus of the login window put their rows in with Insert(0, ...), so the list shows
    ' them reversed; each row, as shown, runs its own action.
    <Fact>
    Public Sub MenuRowsRunTheirOwnAction()
        NewSettings()
        ' Loaded as the program shows it (its Load fills the toolbar the help rows reset).
        frmLogIn.Show()
        Dim shown As New List(Of String)
        Try
            Using d As New Dialogs()
                For Each r In {(0, 0, "mitDatabaseSelect", "frm_Choice"),
                               (0, 1, "mitDatabaseOpen", intLT.getMessage("msgInf_NotRegistered2")),
                               (0, 2, "mitDatabaseNew", "frm_DB"),
                               (1, 0, "mitProgramSettings", "frm_Settings"),
                               (1, 1, "mitDatabaseMaintenance", "frm_Maintenance"),
                               (1, 2, "mitProgramCardImEx", "frm_CardImEx"),
                               (2, 0, "mitExtrasFirstSteps", "frm_Help"),
                               (2, 1, "mitExtrasColor", "frm_pWColorSelector"),
                               (2, 2, "mitExtrasRegister", "frm_Info")}
                    DatabaseTests.MenuRow(r.Item1, r.Item2)
                    Assert.Equal(intLT.getMessage(r.Item3), frmLogIn.advL_MenuSys.DataRows(r.Item2)(1))
                    shown.Add(r.Item4)
                Next
                Assert.Equal(shown, d.Shown)
            End Using
        Finally
            frmLogIn.Close()
            frmLogIn = Nothing
        End Try
    End Sub

End Class

''' <summary>
''' Runs the program as its start does (Sub Main) with the test's state put aside; Login runs once the
''' login window shows. True when the program ended by itself (else it is ended after Login). Sub
''' Main disposes the settings database it opened. FirstStart: without the settings database.
''' </summary>
Friend Module MainRun

    Friend Function RunMain(ByVal Login As Action, Optional ByVal FirstStart As Boolean = False) As Boolean
        Dim blnEnded As Boolean = True
        Dim frmBefore As frm_LogIn = frmLogIn
        Dim clsTimerBefore As cls_IdleTimer = clsIdleTimer
        clsSettings.Dispose()
        clsSettings = Nothing
        If FirstStart Then IO.File.Delete(strConfigPath)
        frmLogIn = Nothing
        Dim tmrDrive As New Timer With {.Interval = 100}
        AddHandler tmrDrive.Tick, Sub()
                                      If Login Is Nothing OrElse frmLogIn Is Nothing OrElse Not frmLogIn.Visible Then Return
                                      tmrDrive.Stop()
                                      Login()
                                      blnEnded = frmLogIn.IsDisposed
                                      If Not blnEnded Then Application.Exit()
                                  End Sub
        tmrDrive.Start()
        Try
            modMain.Main()
        Finally
            ' Takes a quit request that a Run ended early has left (the assistant left while loading).
            Application.DoEvents()
            tmrDrive.Dispose()
            frmLogIn = If(frmBefore.IsDisposed, Nothing, frmBefore)
            clsIdleTimer = clsTimerBefore
            If IO.File.Exists(strConfigPath) Then
                clsSettings = New cls_SettingsDB(strConfigPath)
                clsSettings.LoadSettings()
            End If
        End Try
        Return blnEnded
    End Function

End Module
