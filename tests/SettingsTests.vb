Imports Resco.Controls
Imports myCodes

''' <summary>
''' Drives frm_Settings twice from the login window's menu, each time with one answer that works the
''' form and a Press(OK) for the error box its first OK raises. The first pass is checked in the
''' running idle timer and in the config file reread by a second cls_SettingsDB. The second pass
''' starts in safe mode, so it needs the first pass to have saved it.
''' </summary>
Public Class SettingsTests

    ' Program > Settings saves the settings given (passwords that differ are refused) and the
    ' idle timer takes the new time; with safe mode on the window first asks the settings password.
    <Fact>
    Public Sub SettingsAreSavedAndApplied()
        NewSettings()
        LockCount(True)
        Using d As New Dialogs(
            Sub(f) Later(f, Sub()
                                              Dim dtv As DetailView = CType(f, frm_Settings).dtvSettings
                                              CType(dtv.Items("dtvchkSafeMode"), ItemCheckBox).Checked = True
                                              dtv.Items("dtvtxtPass").Text = "set-pw1"
                                              dtv.Items("dtvtxtPassRep").Text = "set-pw2"
                                              ' The differing passwords refuse this OK with an
                                              ' error box, and the form stays open for the
                                              ' corrected values.
                                              f.DialogResult = DialogResult.OK
                                              dtv.Items("dtvtxtPassRep").Text = "set-pw1"
                                              CType(dtv.Items("dtvcbxIdleTime"), ItemComboBox).SelectedIndex = 3
                                              CType(dtv.Items("dtvchkEnableSound"), ItemCheckBox).Checked = False
                                              CType(dtv.Items("dtvcbxFontsize"), ItemComboBox).SelectedIndex = 3
                                              f.DialogResult = DialogResult.OK
                                          End Sub),
            Dialogs.Press(DialogResult.OK))
            MenuRow(1, 0)
            Assert.Equal({"frm_Settings", intLT.getMessage("msgErr_PasswordsNotIdentical")}, d.Shown)
        End Using
        ' Idle-time index 3 gives 3600 seconds, applied to the running timer at once.
        Assert.Equal(3600, clsIdleTimer.INTERVAL)
        ' A second reader of the config file shows what was written, not what clsSettings holds in
        ' memory.
        Dim saved As New cls_SettingsDB(strConfigPath)
        Assert.True(saved.LoadSettings())
        Assert.True(saved.SAFEMODE)
        Assert.Equal("set-pw1", saved.PASSWORD)
        Assert.Equal(3600, saved.IDLESECS)
        Assert.False(saved.SOUND)
        ' Font-size index 3 is stored as 1.
        Assert.Equal(1, saved.FONTSIZE)
        saved.Dispose()

        Dim blnHidden, blnShown As Boolean
        Using d As New Dialogs(
            Sub(f) Later(f, Sub()
                                              Dim frm As frm_Settings = CType(f, frm_Settings)
                                              ' In safe mode the settings view starts hidden and
                                              ' shows only after the right password.
                                              blnHidden = Not frm.dtvSettings.Visible
                                              frm.dtvSafeMode.Items("dtvtxtPass").Text = "set-pw2"
                                              f.DialogResult = DialogResult.OK
                                              frm.dtvSafeMode.Items("dtvtxtPass").Text = "set-pw1"
                                              f.DialogResult = DialogResult.OK
                                              blnShown = frm.dtvSettings.Visible
                                              CType(frm.dtvSettings.Items("dtvchkSafeMode"), ItemCheckBox).Checked = False
                                              CType(frm.dtvSettings.Items("dtvcbxIdleTime"), ItemComboBox).SelectedIndex = 0
                                              f.DialogResult = DialogResult.OK
                                          End Sub),
            Dialogs.Press(DialogResult.OK))
            MenuRow(1, 0)
            Assert.Equal({"frm_Settings", intLT.getMessage("msgErr_WrongPassword")}, d.Shown)
        End Using
        Assert.True(blnHidden)
        Assert.True(blnShown)
        ' Turning safe mode off clears the stored password, and idle index 0 gives 300 seconds.
        Assert.False(clsSettings.SAFEMODE)
        Assert.Equal("", clsSettings.PASSWORD)
        Assert.Equal(300, clsIdleTimer.INTERVAL)
    End Sub

End Class
