Imports System.IO
Imports Resco.Controls
Imports myCodes

Public Class LogInTests

    ' An unprotected database opens at once; a protected one asks its password.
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

    ' The password a protected database is made with opens it through cls_SafeDB; no other does.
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

    ' In safe mode the third wrong password in a row locks the program for 10 minutes and ends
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
                    MenuRow(r.Item1, r.Item2)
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
''' Steps the job tests share. RunMain runs the program as its start does (Sub Main) with the test's
''' state put aside; Login runs once the login window shows. True when the program ended by itself (else it is ended after Login). Sub
''' Main disposes the settings database it opened. FirstStart: without the settings database.
''' </summary>
Friend Module JobSteps

    Friend Function RunMain(ByVal Login As Action, Optional ByVal FirstStart As Boolean = False) As Boolean
        Dim blnEnded As Boolean = True
        Dim frmBefore As frm_LogIn = frmLogIn
        Dim clsTimerBefore As cls_IdleTimer = clsIdleTimer
        clsSettings.Dispose()
        clsSettings = Nothing
        If FirstStart Then File.Delete(strConfigPath)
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
            If File.Exists(strConfigPath) Then
                clsSettings = New cls_SettingsDB(strConfigPath)
                clsSettings.LoadSettings()
            End If
        End Try
        Return blnEnded
    End Function

    ' frm_DB filled with a name and the test's storage folder.
    Friend Function NewDB(ByVal f As Form, ByVal Name As String) As DetailView
        Dim dtv As DetailView = CType(f, frm_DB).dtvDB
        dtv.Items("dtvtxtName").Text = Name
        CType(dtv.Items("dtvcbxStorage"), ItemComboBox).Add(DataDir)
        CType(dtv.Items("dtvcbxStorage"), ItemComboBox).SelectedItem = DataDir
        Return dtv
    End Function

    ' Runs an answer once Dialogs' poll has returned, so that Dialogs can answer the windows it opens
    ' too. An answer that fails closes its window with Cancel (the test then fails on what it finds).
    Friend Sub Later(ByVal f As Form, ByVal Answer As Action)
        f.BeginInvoke(New Action(Sub()
                                     Try
                                         Answer()
                                     Catch ex As Exception
                                         Console.WriteLine(ex)
                                         f.DialogResult = DialogResult.Cancel
                                         f.Hide()
                                     End Try
                                 End Sub))
    End Sub

    ' Taps a link of the window's detail view once Dialogs' poll has returned, then closes the window with OK.
    Friend Sub TapLinkThenOK(ByVal f As Form, ByVal dtv As DetailView, ByVal Link As String)
        Later(f, Sub()
                     Raise(dtv, "ItemClick", New ItemEventArgs(dtv.Items(Link)))
                     f.DialogResult = DialogResult.OK
                 End Sub)
    End Sub

    ' A row of a pop-up menu of the login window: 0 Database, 1 Program, 2 Extras.
    Friend Sub MenuRow(ByVal Menu As Integer, ByVal Row As Integer)
        Dim ladv As AdvancedList = frmLogIn.advL_MenuSys
        Dim mit As MenuItem = {frmLogIn.mitDatabase, frmLogIn.mitProgram, frmLogIn.mitExtras}(Menu)
        Raise(mit, "Click", EventArgs.Empty)
        ' A second click on the same menu hides its list (the list loses no focus here).
        If ladv.Text <> Menu.ToString Then Raise(mit, "Click", EventArgs.Empty)
        Raise(ladv, "CellClick", New CellEventArgs(Row, 1, ladv.DataRows(Row)))
    End Sub

End Module
