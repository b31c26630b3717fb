Imports System.IO
Imports Resco.Controls
Imports myCodes

''' <summary>
''' Tests the file list of a database. Each test opens frm_Choice in file mode over a database made
''' by NewSafe, then raises its Add button or clicks its cells. The windows and messages that follow
''' are answered by handlers given to Dialogs, and their order is checked through d.Shown. Results
''' are read back from clsSafe: the GUID from a FileList row is passed to FileLoad to reach the
''' stored bytes. The entries cover a drawn note, a file taken from disk and checked out and back
''' in, and a voice recording.
''' </summary>
Public Class FileTests

    ' The file list (frm_Main's file button) adds a drawn note through frm_File and
    ' frm_Signature, shows it, refuses a second entry unregistered and deletes the note.
    <Fact>
    Public Sub DrawnNoteIsAddedShownLimitedAndDeleted()
        NewSettings()
        NewSafe("D-Files")
        Dim frm As New frm_Choice(TBARTYPE.BACKADDHELP, frm_Choice.CHOICETYPE.File, True)
        frm.Show()
        Using d As New Dialogs(
            Sub(f)
                Dim file As frm_File = CType(f, frm_File)
                ' Type index 1 gives a note, whose action link opens frm_Signature; the stored
                ' row's type is later checked as NOTE.
                CType(file.dtvFile.Items("dtvcbxType"), ItemComboBox).SelectedIndex = 1
                TapLinkThenOK(f, file.dtvFile, "dtvlnkAction")
            End Sub,
            Sub(f)
                Dim pad As PictureBox = CType(f, frm_Signature).pbxSignature
                ' A stroke from (10,40) to (100,40) inks the pixel at (50,40). That pixel is
                ' checked in the stored bitmap and again in the image shown.
                Raise(pad, "MouseDown", New MouseEventArgs(MouseButtons.Left, 1, 10, 40, 0))
                Raise(pad, "MouseMove", New MouseEventArgs(MouseButtons.Left, 0, 100, 40, 0))
                Raise(pad, "MouseUp", New MouseEventArgs(MouseButtons.Left, 1, 100, 40, 0))
                f.DialogResult = DialogResult.OK
            End Sub)
            Raise(frm.cmdAdd, "Click", EventArgs.Empty)
            Assert.Equal({"frm_File", "frm_Signature"}, d.Shown)
        End Using
        Dim row As DataRow = clsSafe.FileList.Rows(0)
        Assert.Equal(cls_SafeDB.FILETYPE.NOTE, CType(row("Type"), cls_SafeDB.FILETYPE))
        ' FileLoad returns a row whose FileData holds the image bytes, decoded here into a Bitmap.
        Using bmp As New Bitmap(New MemoryStream(CType(clsSafe.FileLoad(row("GUID").ToString)("FileData"), Byte())))
            Assert.Equal(Color.Black.ToArgb, bmp.GetPixel(50, 40).ToArgb)
        End Using

        ' The note's action cell shows it.
        Dim shownInk As Integer
        Using d As New Dialogs(
            Sub(f)
                shownInk = CType(CType(f, frm_Signature).pbxSignature.Image, Bitmap).GetPixel(50, 40).ToArgb
                f.DialogResult = DialogResult.OK
            End Sub)
            ' Column 5 of the first row is the action cell that opens the note in frm_Signature
            ' again.
            Raise(frm.ladvChoice, "CellClick", New CellEventArgs(0, 5, frm.ladvChoice.DataRows(0)))
        End Using
        Assert.Equal(Color.Black.ToArgb, shownInk)

        Using d As New Dialogs(Dialogs.Press(DialogResult.OK))
            ' With one entry stored, a second Add shows the not-registered notice instead of
            ' frm_File.
            Raise(frm.cmdAdd, "Click", EventArgs.Empty)
            Assert.Equal({intLT.getMessage("msgInf_NotRegistered")}, d.Shown)
        End Using

        Using d As New Dialogs(Dialogs.Press(DialogResult.OK))
            ' Column 3 asks to delete the note, and OK confirms. Afterwards the database holds no
            ' files and the list shows no rows.
            Raise(frm.ladvChoice, "CellClick", New CellEventArgs(0, 3, frm.ladvChoice.DataRows(0)))
            Assert.Equal({intLT.getMessage("msgQ_DeleteNote")}, d.Shown)
        End Using
        Assert.Equal(0, clsSafe.FileCount)
        Assert.Equal(0, frm.ladvChoice.DataRows.Count)
        frm.Close()
    End Sub

    ' A file chosen in the file dialog (a "/" path under Mono) is moved in under its last path part;
    ' check-out writes it back to its place at once and check-in reads it in again, with the
    ' changes made meanwhile.
    <Fact>
    Public Sub CheckedOutFileComesBackWithItsChanges()
        NewSettings()
        NewSafe("D-Checkout")
        Dim strPath As String = DataDir & "\d-text.txt"
        File.WriteAllText(strPath, "first")
        Dim frm As New frm_Choice(TBARTYPE.BACKADDHELP, frm_Choice.CHOICETYPE.File, True)
        frm.Show()
        Dim frmFile As frm_File = Nothing
        Using d As New Dialogs(
            Sub(f)
                frmFile = CType(f, frm_File)
                ' Mono's file dialog opens in the folder it last showed; one since deleted stops it with a message.
                frmFile.dlgFile.InitialDirectory = DataDir.Replace("\", "/")
                TapLinkThenOK(f, frmFile.dtvFile, "dtvlnkAction")
            End Sub,
            Sub(f)
                Dim flags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
                ' The name is typed into the dialog's private file-name box and its open button is
                ' pressed, both reached by reflection on FileDialog. This window appears as
                ' DialogForm in d.Shown.
                CType(GetType(FileDialog).GetField("fileNameComboBox", flags).GetValue(frmFile.dlgFile), ComboBox).Text = strPath.Replace("\", "/")
                CType(GetType(FileDialog).GetField("openSaveButton", flags).GetValue(frmFile.dlgFile), Button).PerformClick()
            End Sub,
            Dialogs.Press(DialogResult.Yes))
            Raise(frm.cmdAdd, "Click", EventArgs.Empty)
            ' Answering Yes to deleting the original moves the file in, so it no longer exists at
            ' its path.
            Assert.Equal({"frm_File", "DialogForm", intLT.getMessage("msgQ_DeleteOriginalFile")}, d.Shown)
        End Using
        ' The stored name is the last part of the path, d-text.txt.
        Assert.Equal("d-text.txt", clsSafe.FileList.Rows(0)("Name"))
        Assert.False(File.Exists(strPath))
        Using d As New Dialogs(Dialogs.Press(DialogResult.No))
            ' The first tap on the action cell checks the file out. It is written back to strPath
            ' with its content, and the message names that path.
            Raise(frm.ladvChoice, "CellClick", New CellEventArgs(0, 5, frm.ladvChoice.DataRows(0)))
            Assert.Equal({String.Format(intLT.getMessage("msgInf_FileCheckedOut"), strPath)}, d.Shown)
        End Using
        Assert.Equal("first", File.ReadAllText(strPath))
        ' This change, made while the file is checked out, must come back on check-in.
        File.AppendAllText(strPath, " second")

        ' A second tap checks the file in without any question. The file is read in and removed,
        ' CheckOut is set to 0, and the data holds both parts.
        Raise(frm.ladvChoice, "CellClick", New CellEventArgs(0, 5, frm.ladvChoice.DataRows(0)))
        Assert.False(File.Exists(strPath))
        Dim row As DataRow = clsSafe.FileLoad(clsSafe.FileList.Rows(0)("GUID").ToString)
        Assert.Equal(0, CInt(row("CheckOut")))
        Assert.Equal("first second", Text.Encoding.UTF8.GetString(CType(row("FileData"), Byte())))
        frm.Close()
    End Sub

    ' A voice entry is saved only once the recorder has handed its recording to frm_File.
    <Fact>
    Public Sub VoiceRecordingIsSavedAsWave()
        NewSettings()
        NewSafe("D-Voice")
        Dim frm As New frm_Choice(TBARTYPE.BACKADDHELP, frm_Choice.CHOICETYPE.File, True)
        frm.Show()
        Using d As New Dialogs(
            Sub(f)
                Dim file As frm_File = CType(f, frm_File)
                ' Type index 2 is a voice entry. The action link is tapped twice before OK, so the
                ' recorder has handed over its recording by the time the entry is saved.
                CType(file.dtvFile.Items("dtvcbxType"), ItemComboBox).SelectedIndex = 2
                Raise(file.dtvFile, "ItemClick", New ItemEventArgs(file.dtvFile.Items("dtvlnkAction")))
                Raise(file.dtvFile, "ItemClick", New ItemEventArgs(file.dtvFile.Items("dtvlnkAction")))
                f.DialogResult = DialogResult.OK
            End Sub)
            Raise(frm.cmdAdd, "Click", EventArgs.Empty)
            Assert.Equal({"frm_File"}, d.Shown)
        End Using
        Dim row As DataRow = clsSafe.FileList.Rows(0)
        Assert.Equal(cls_SafeDB.FILETYPE.WAVE, CType(row("Type"), cls_SafeDB.FILETYPE))
        Dim data() As Byte = CType(clsSafe.FileLoad(row("GUID").ToString)("FileData"), Byte())
        ' "RIFF" at offset 0 and "WAVE" at offset 8 are the header marks of a WAVE file.
        Assert.Equal("RIFF", Text.Encoding.ASCII.GetString(data, 0, 4))
        Assert.Equal("WAVE", Text.Encoding.ASCII.GetString(data, 8, 4))
        frm.Close()
    End Sub

End Class
