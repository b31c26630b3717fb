Imports System.IO
Imports myCodes

Public Class MasterPasswordTests

    ' Program > Password changes a database's password: a wrong old password is refused (the
    ' window stays, the user is to be logged out); the right one compacts the database with the new
    ' password, which keeps the data, and only the new password opens it.
    <Fact>
    Public Sub ChangeKeepsDataAndOnlyNewPasswordOpens()
        NewSettings()
        NewSafe("B-Master", "old123").CategoryAdd("Kept", "", "")
        Dim strPath As String = clsSafe.DBPATH
        Dim frm As New frm_Password(TBARTYPE.CANCELOKHELP)
        frm.Show()
        Assert.Equal({intLT.getMessage("msgErr_WrongPassLogOut")}, Press(frm, "wrong1", "new456"))
        Assert.False(frm.IsDisposed)
        Assert.True(frm.bStateChanged)
        Dim safe As New cls_SafeDB(strPath, "")
        Assert.True(safe.SafeOpen("old123"))
        safe.Dispose()

        Assert.Empty(Press(frm, "old123", "new456"))
        Assert.True(frm.IsDisposed)
        Assert.False(frm.bStateChanged)
        Assert.Equal("Kept", clsSafe.CategoryList.Rows(0)("Name"))
        CloseSafe()
        safe = New cls_SafeDB(strPath, "")
        Assert.False(safe.SafeOpen("old123"))
        Assert.True(safe.SafeOpen("new456"))
        Assert.Equal("Kept", safe.CategoryList.Rows(0)("Name"))
        safe.Dispose()
    End Sub

    ' Setting a password makes an unprotected database a protected file in the list; removing it
    ' with the old password makes it unprotected again. Both log the user out.
    <Fact>
    Public Sub SetAndRemoveMoveTheDatabaseFile()
        NewSettings()
        NewSafe("B-SetPw").CategoryAdd("Kept", "", "")
        Dim frm As New frm_Password(TBARTYPE.CANCELOKHELP)
        frm.Show()
        Assert.Equal({intLT.getMessage("msgInf_PasswordCreated")}, Press(frm, "", "set789"))
        Assert.True(frm.bStateChanged)
        Dim row As DataRow = clsSettings.SafeGetList.Rows(0)
        Dim strPath As String = CStr(row("Path"))
        Assert.EndsWith("." & strExtensionDatabaseSafe, strPath)
        Assert.True(CBool(row("Encrypted")))
        Assert.False(File.Exists(strPath.Replace(strExtensionDatabaseSafe, strExtensionDatabaseUnSafe).Replace("\", "/")))
        CloseSafe()
        clsSafe = New cls_SafeDB(strPath, row("GUID").ToString)
        Assert.False(clsSafe.SafeOpen("wrong1"))
        Assert.True(clsSafe.SafeOpen("set789"))

        frm = New frm_Password(TBARTYPE.CANCELOKHELP)
        frm.Show()
        Assert.Equal({intLT.getMessage("msgQ_RemovePassword")}, Press(frm, "set789", ""))
        Assert.True(frm.bStateChanged)
        row = clsSettings.SafeGetList.Rows(0)
        Assert.EndsWith("." & strExtensionDatabaseUnSafe, CStr(row("Path")))
        Assert.False(CBool(row("Encrypted")))
        CloseSafe()
        clsSafe = New cls_SafeDB(CStr(row("Path")), row("GUID").ToString)
        Assert.True(clsSafe.SafeOpen())
        Assert.Equal("Kept", clsSafe.CategoryList.Rows(0)("Name"))
    End Sub

    ''' <summary>
    ''' Fills the password window (old password, new one twice) and presses OK; message boxes are
    ''' answered with OK. Returns their texts.
    ''' </summary>
    Private Function Press(ByVal frm As frm_Password, ByVal OldPass As String, ByVal NewPass As String) As List(Of String)
        frm.dtvPassword.Items("dtvtxtOld").Text = OldPass
        frm.dtvPassword.Items("dtvtxtNew").Text = NewPass
        frm.dtvPassword.Items("dtvtxtNew2").Text = NewPass
        Using d As New Dialogs(Dialogs.Press(DialogResult.OK), Dialogs.Press(DialogResult.OK))
            frm.DialogResult = DialogResult.OK
            frm.Close()
            Return d.Shown
        End Using
    End Function

End Class
