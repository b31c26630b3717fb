Imports myCodes

''' <summary>
''' Checks the register window reached through the login window's menu: one Dialogs answer works
''' frm_Info, and two queued Press(OK) answers close the message boxes its refused OKs raise, in
''' that order.
''' </summary>
Public Class RegisterTests

    ' Extras > Register shows the version and that no owner is registered; OK without a key
    ' and OK with a key are both refused, and the program stays unregistered.
    <Fact>
    Public Sub RegisterRefusesEveryKey()
        NewSettings()
        Dim strVersion As String = "", strOwner As String = ""
        Using d As New Dialogs(
            Sub(f) Later(f, Sub()
                                              Dim frm As frm_Info = CType(f, frm_Info)
                                              strVersion = frm.lblVersNr.Text
                                              strOwner = frm.lblOwnerName.Text
                                              ' Each refused OK shows its message box before the
                                              ' next line runs, so the form stays open for the key
                                              ' and finally closes with Cancel.
                                              f.DialogResult = DialogResult.OK
                                              frm.dtvLicenseKey.Items("dtvtxtLicenseKey").Text = "ABCD-1234-EFGH-5678"
                                              f.DialogResult = DialogResult.OK
                                              f.DialogResult = DialogResult.Cancel
                                          End Sub),
            Dialogs.Press(DialogResult.OK), Dialogs.Press(DialogResult.OK))
            MenuRow(2, 2)
            Assert.Equal({"frm_Info", intLT.getMessage("msgInf_NoLicenseKey"), intLT.getMessage("msgErr_WrongLicense")}, d.Shown)
        End Using
        Assert.Equal(intLT.getMessage("mitExtrasRegister"), frmLogIn.advL_MenuSys.DataRows(2)(1))
        ' The label holds a leading space before "Version=".
        Assert.StartsWith(" Version=" & GetType(frm_Info).Assembly.GetName.Version.ToString, strVersion)
        Assert.Equal(intLT.getMessage("msg_NoOwnerName"), strOwner)
        Assert.False(License.REGISTERED)
    End Sub

End Class
