Imports System.Data.SqlServerCe
Imports System.IO
Imports System.Reflection
Imports Resco.Controls
Imports myCodes

''' <summary>
''' Drives the login window's database handling: the select, add and open commands, the Database
''' menu rows, and the chooser and editor windows. Each test starts with NewSettings. The handlers
''' passed to Dialogs answer the windows and messages in the order they appear, and d.Shown is
''' compared with the expected sequence. Entries are then read back through the Safe* methods of
''' clsSettings and checked on disk. The sync test reads the non-public connection field of the
''' settings and database objects to switch desktop sync on and to count Deleted rows directly with
''' SQL.
''' </summary>
Public Class DatabaseTests

    ' The Select button and Database > Select list the databases; a tap on a name makes it the
    ' active one; the entry can be renamed (frm_DB) or removed with its file.
    <Fact>
    Public Sub SelectRenameAndDeleteDatabases()
        NewSettings()
        ' frm_DB takes the storage from the first folder of the path: the databases lie in the
        ' default storage, under names of this process.
        Dim strName As String = "A-" & Process.GetCurrentProcess.Id & "-"
        ' The path has no drive. frm_DB takes the storage from its first folder, which the later
        ' check of strStorage confirms as "\My Documents".
        Dim strFolder As String = "\My Documents" & strFolderData & "\"
        Try
            ' Two is unprotected and One is protected with a password. After both calls,
            ' LoadActiveDB shows One as the active database.
            Assert.True(clsSettings.SafeCreate(strName & "Two", strFolder & strName & "Two." & strExtensionDatabaseUnSafe))
            Assert.True(clsSettings.SafeCreate(strName & "One", strFolder & strName & "One." & strExtensionDatabaseSafe, True, "one-pw"))
            frmLogIn.LoadActiveDB()
            Dim dtvDatabase As Item = frmLogIn.dtvLogIn.Items("dtvtxtDatabase")
            Assert.Equal(strName & "One", dtvDatabase.Text)
            ' The chooser's handler taps column 1 of Two's row, which selects it. Afterwards the
            ' login field shows Two, and the password field is hidden because Two is unprotected.
            Using d As New Dialogs(Sub(f) ClickCell(CType(f, frm_Choice).ladvChoice, RowOf(CType(f, frm_Choice).ladvChoice, 1, strName & "Two"), 1))
                Raise(frmLogIn.cmdSelectDB, "Click", EventArgs.Empty)
                Assert.Equal({"frm_Choice"}, d.Shown)
            End Using
            Assert.Equal(strName & "Two", dtvDatabase.Text)
            Assert.False(frmLogIn.dtvLogIn.Items("dtvtxtPassword").Visible)

            ' Set inside the frm_DB handler so the storage that window derived from the path can
            ' be checked after the dialogs close.
            Dim strStorage As String = ""
            Using d As New Dialogs(
                Sub(f) Later(f, Sub()
                                    ' Column 2 of Two's row opens frm_DB for the rename. Column 3
                                    ' of One's row asks to delete it, and the third handler
                                    ' answers Yes. This order of taps gives the order of d.Shown
                                    ' below.
                                    ClickCell(CType(f, frm_Choice).ladvChoice, RowOf(CType(f, frm_Choice).ladvChoice, 1, strName & "Two"), 2)
                                    ClickCell(CType(f, frm_Choice).ladvChoice, RowOf(CType(f, frm_Choice).ladvChoice, 1, strName & "One"), 3)
                                    f.DialogResult = DialogResult.Cancel
                                End Sub),
                Sub(f) Later(f, Sub()
                                    strStorage = CType(f, frm_DB).dtvDB.Items("dtvcbxStorage").Text
                                    CType(f, frm_DB).dtvDB.Items("dtvtxtName").Text = strName & "Uno"
                                    f.DialogResult = DialogResult.OK
                                End Sub),
                Dialogs.Press(DialogResult.Yes))
                ' Opens the chooser from the Database menu; the three handlers run in turn as the
                ' nested windows appear.
                MenuRow(0, 0)
                Assert.Equal({"frm_Choice", "frm_DB", intLT.getMessage("msgQ_DeleteDatabaseFile")}, d.Shown)
            End Using
            Assert.Equal("\My Documents", strStorage)
            Dim list As DataTable = clsSettings.SafeGetList
            ' Only Uno is left. Two was renamed to Uno with its file moved (Two's file is gone and
            ' Uno's exists), and One was removed together with its file.
            Assert.Equal(1, list.Rows.Count)
            Assert.Equal(strName & "Uno", list.Rows(0)("Name"))
            Assert.Equal(strFolder & strName & "Uno." & strExtensionDatabaseUnSafe, list.Rows(0)("Path"))
            Assert.True(File.Exists(strFolder & strName & "Uno." & strExtensionDatabaseUnSafe))
            Assert.False(File.Exists(strFolder & strName & "Two." & strExtensionDatabaseUnSafe))
            Assert.False(File.Exists(strFolder & strName & "One." & strExtensionDatabaseSafe))
        Finally
            ' Cleanup by the process prefix runs even when an assertion fails, so no database file
            ' of this run stays in the default storage.
            For Each strFile As String In Directory.GetFiles(strFolder, strName & "*")
                File.Delete(strFile)
            Next
        End Try
    End Sub

    ' The New button makes a protected database in the storage chosen and Database > New an
    ' unprotected one; with two databases listed, both and the chooser's Add refuse with the notice.
    <Fact>
    Public Sub NewDatabasesUpToTheUnregisteredLimit()
        NewSettings()
        ' Created first so the databases can be written into DataDir & strFolderData, where the
        ' list checks expect their paths.
        Directory.CreateDirectory(DataDir & strFolderData)
        Dim notice As String = intLT.getMessage("msgInf_NotRegistered")
        Using d As New Dialogs(
            Sub(f) Later(f, Sub()
                                ' The first frm_DB gets passwords that differ, so the first OK
                                ' shows the not-identical message, answered by the next handler.
                                ' After the repeat field is corrected, the second OK saves A-Prot.
                                Dim dtv As DetailView = NewDB(f, "A-Prot")
                                dtv.Items("dtvtxtPass").Text = "prot-pw"
                                dtv.Items("dtvtxtPassRep").Text = "prot-px"
                                f.DialogResult = DialogResult.OK
                                dtv.Items("dtvtxtPassRep").Text = "prot-pw"
                                f.DialogResult = DialogResult.OK
                            End Sub),
            Dialogs.Press(DialogResult.OK),
            Sub(f) Later(f, Sub()
                                ' Unchecking dtvchkSafe makes A-Plain unprotected; its list row
                                ' later shows Encrypted 0.
                                CType(NewDB(f, "A-Plain").Items("dtvchkSafe"), ItemCheckBox).Checked = False
                                f.DialogResult = DialogResult.OK
                            End Sub),
            Dialogs.Press(DialogResult.OK), Dialogs.Press(DialogResult.OK),
            Sub(f) Later(f, Sub()
                                Raise(CType(f, frm_Choice).cmdAdd, "Click", EventArgs.Empty)
                                f.DialogResult = DialogResult.Cancel
                            End Sub))
            ' Add makes A-Prot and the menu's New makes A-Plain. With two databases listed, the
            ' second Add and the second New each show the notice, and the chooser's Add shows it a
            ' third time.
            Raise(frmLogIn.cmdAddDB, "Click", EventArgs.Empty)
            MenuRow(0, 2)
            Raise(frmLogIn.cmdAddDB, "Click", EventArgs.Empty)
            MenuRow(0, 2)
            Raise(frmLogIn.cmdSelectDB, "Click", EventArgs.Empty)
            Assert.Equal({"frm_DB", intLT.getMessage("msgErr_PasswordsNotIdentical"), "frm_DB", notice, notice, "frm_Choice", notice}, d.Shown)
        End Using
        ' A-Plain, the database made last, is the active one.
        Assert.Equal("A-Plain", frmLogIn.dtvLogIn.Items("dtvtxtDatabase").Text)
        Dim list As DataTable = clsSettings.SafeGetList
        Assert.Equal(2, list.Rows.Count)
        ' A-Plain is the first row of the list and A-Prot the second; Encrypted 0 marks the
        ' unprotected one.
        Assert.Equal(DataDir & strFolderData & "\A-Plain." & strExtensionDatabaseUnSafe, list.Rows(0)("Path"))
        Assert.Equal(0, CInt(list.Rows(0)("Encrypted")))
        Dim strPath As String = DataDir & strFolderData & "\A-Prot." & strExtensionDatabaseSafe
        Assert.Equal(strPath, list.Rows(1)("Path"))
        ' Opening A-Prot with its GUID and the corrected password shows that the password saved is
        ' the one given before the second OK.
        Dim safe As New cls_SafeDB(strPath, list.Rows(1)("GUID").ToString)
        Assert.True(safe.SafeOpen("prot-pw"))
        safe.Dispose()
    End Sub

    ' A database whose file is gone (a storage card taken out) can't be renamed: the entry stays.
    <Fact>
    Public Sub EntryOfAMissingFileKeepsItsNameWhenTheRenameFails()
        NewSettings()
        Assert.True(clsSettings.SafeCreate("A-Gone", DataDir & "\A-Gone." & strExtensionDatabaseUnSafe))
        ' Deleting the file leaves the entry pointing at a path that no longer exists, as when a
        ' storage card is taken out.
        File.Delete(DataDir & "\A-Gone." & strExtensionDatabaseUnSafe)
        Dim strID As String = clsSettings.SafeGetList.Rows(0)("GUID").ToString
        ' SafeEdit returns False and the name stays A-Gone, so a failed rename leaves the entry as
        ' it was.
        Assert.False(clsSettings.SafeEdit(strID, "A-Moved", DataDir & "\A-Moved." & strExtensionDatabaseUnSafe))
        Assert.Equal("A-Gone", clsSettings.SafeGetList.Rows(0)("Name"))
    End Sub

    ' With desktop sync on (set by the desktop program) each deletion is logged for it: a
    ' category, a note, a card and a database are deleted, each with its Deleted row.
    <Fact>
    Public Sub DeletionsAreLoggedForDesktopSync()
        NewSettings()
        NewSafe("A-Sync")
        ' Sync is switched on directly in the database's Settings table. After closing and
        ' reopening, the new object reports DESKAVAIL as true.
        SyncOn(clsSafe)
        Dim strPath As String = clsSafe.DBPATH, strID As String = clsSafe.DBID
        CloseSafe()
        clsSafe = New cls_SafeDB(strPath, strID)
        Assert.True(clsSafe.SafeOpen())
        Assert.True(clsSafe.DESKAVAIL)
        clsSafe.CategoryAdd("Web", "", "")
        Assert.True(clsSafe.CategoryDelete(clsSafe.CategoryList.Rows(0)("GUID").ToString))
        clsSafe.FileAddNote("Memo", "", cls_SafeDB.FILETYPE.NOTE, New MemoryStream(New Byte() {1}))
        Assert.True(clsSafe.FileDeleteNote(clsSafe.FileList.Rows(0)("GUID").ToString))
        ' These two deletions leave three rows in the database's Deleted table.
        Assert.Equal(3, Deleted(clsSafe))

        SyncOn(clsSettings)
        ' LoadSettings is called after SyncOn and before the deletions that are expected to be
        ' logged.
        Assert.True(clsSettings.LoadSettings())
        Assert.True(clsSettings.CardsAddCard("Sync", "", {"Name"}, {0}))
        Assert.True(clsSettings.CardsDeleteCard("Sync"))
        Assert.True(clsSettings.SafeDelete(strID))
        ' The card deletion and the database deletion leave two Deleted rows in the settings
        ' store.
        Assert.Equal(2, Deleted(clsSettings))
    End Sub

    ''' <summary>
    ''' Both cls_SafeDB and clsSettings are reached through a non-public instance field named cnSQL,
    ''' which GetField looks up on the owner's own type.
    ''' </summary>
    Private Shared Function Connection(ByVal Owner As Object) As SqlCeConnection
        Return CType(Owner.GetType.GetField("cnSQL", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Owner), SqlCeConnection)
    End Function

    Private Shared Sub SyncOn(ByVal Owner As Object)
        ' Marks desktop sync as available and sets LastSync to the current time, passed through
        ' the @Now parameter.
        Dim cmd As New SqlCeCommand("UPDATE Settings SET DeskAvailable = 1, LastSync = @Now", Connection(Owner))
        cmd.Parameters.Add(New SqlCeParameter("@Now", Now))
        cmd.ExecuteNonQuery()
    End Sub

    Private Shared Function Deleted(ByVal Owner As Object) As Integer
        ' Counts every row of the Deleted table on that connection.
        Return CInt(New SqlCeCommand("SELECT COUNT(*) FROM Deleted", Connection(Owner)).ExecuteScalar)
    End Function

    ' Database > Open and the chooser's Open stop at the licence check with its notice; behind
    ' it frm_DBAdd lists the database files of a storage not yet listed and adds the one chosen.
    <Fact>
    Public Sub OpenDatabaseStopsAtTheLicenceCheck()
        NewSettings()
        Dim strPath As String = DataDir & strFolderData & "\A-Lost." & strExtensionDatabaseSafe
        Directory.CreateDirectory(DataDir & strFolderData)
        ' A-Lost is created, and then only its list entry is deleted, using the GUID that
        ' SafeGetActive fills for its path. Its file stays on disk, so frm_DBAdd can offer it
        ' later.
        Assert.True(clsSettings.SafeCreate("A-Lost", strPath, True, "lost-pw"))
        Dim strID As String = ""
        clsSettings.SafeGetActive(strPath, False, strID)
        Assert.True(clsSettings.SafeDelete(strID))
        Assert.True(clsSettings.SafeCreate("A-Kept", DataDir & strFolderData & "\A-Kept." & strExtensionDatabaseUnSafe))
        ' The Open paths stop at this second not-registered notice.
        Dim notice As String = intLT.getMessage("msgInf_NotRegistered2")
        Using d As New Dialogs(Dialogs.Press(DialogResult.OK),
            Sub(f) Later(f, Sub()
                                Raise(CType(f, frm_Choice).cmdOpen, "Click", EventArgs.Empty)
                                f.DialogResult = DialogResult.Cancel
                            End Sub),
            Dialogs.Press(DialogResult.OK))
            ' Menu row (0,1) and then the chooser's Open each show the notice. The handlers answer
            ' notice, chooser and notice in that order.
            MenuRow(0, 1)
            Raise(frmLogIn.cmdSelectDB, "Click", EventArgs.Empty)
            Assert.Equal({notice, "frm_Choice", notice}, d.Shown)
        End Using

        Dim files As Object() = Nothing
        Using d As New Dialogs(
            Sub(f) Later(f, Sub()
                                Dim dtv As DetailView = CType(f, frm_DBAdd).dtvDBAdd
                                Dim cbxLocation As ItemComboBox = CType(dtv.Items("dtvcbxLocation"), ItemComboBox)
                                ' The empty folder is chosen first, so the first OK shows the
                                ' no-file message, which the second handler answers. Switching to
                                ' DataDir fills dtvcbxFile, which is captured before the second OK
                                ' adds the file.
                                cbxLocation.Add(DataDir & "\none")
                                cbxLocation.Add(DataDir)
                                cbxLocation.SelectedItem = DataDir & "\none"
                                f.DialogResult = DialogResult.OK
                                cbxLocation.SelectedItem = DataDir
                                files = CType(dtv.Items("dtvcbxFile"), ItemComboBox).Items
                                f.DialogResult = DialogResult.OK
                            End Sub),
            Dialogs.Press(DialogResult.OK))
            ' frm_DBAdd is opened directly, outside the menu path that stops at the licence check.
            Dim frm As New frm_DBAdd(TBARTYPE.CANCELOKHELP)
            Assert.Equal(DialogResult.OK, frm.ShowDialog())
            frm.Dispose()
            Assert.Equal({"frm_DBAdd", intLT.getMessage("msgInf_NoFileSelected")}, d.Shown)
        End Using
        ' Only A-Lost's file is offered: its entry was removed, while A-Kept is still listed.
        Assert.Equal({"A-Lost." & strExtensionDatabaseSafe}, files)
        Dim list As DataTable = clsSettings.SafeGetList
        ' The row filter picks A-Lost out of the list; it is back with its original path and
        ' marked as encrypted.
        list.DefaultView.RowFilter = "Name = 'A-Lost'"
        Assert.Equal(1, list.DefaultView.Count)
        Assert.Equal(strPath, list.DefaultView(0)("Path"))
        Assert.NotEqual(0, CInt(list.DefaultView(0)("Encrypted")))
    End Sub

End Class
