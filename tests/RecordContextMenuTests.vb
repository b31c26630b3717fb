Imports Resco.Controls
Imports myCodes

Public Class RecordContextMenuTests

    ''' <summary>
    ''' Every test starts from new settings and a new database holding one category, opens an item
    ''' window for it and fills field 00 with title and field 01 with alice, which the expected
    ''' texts below build on.
    ''' </summary>
    Private Shared Function NewItem() As frm_Item
        NewSettings()
        NewSafe("C-Ctx").CategoryAdd("Web", "", "")
        Dim frm As New frm_Item(TBARTYPE.CANCELOKHELP, clsSafe.CategoryList.Rows(0)("GUID").ToString)
        frm.Show()
        frm.dtvItem.Items("dtvtxtField00").Text = "title"
        frm.dtvItem.Items("dtvtxtField01").Text = "alice"
        Return frm
    End Function

    Private Shared Function Box(ByVal frm As frm_Item, ByVal Name As String) As ItemTextBox
        ' The menu and the Ctrl keys act on the detail view's selected item, so the item is
        ' selected before its box is returned.
        frm.dtvItem.SelectedItem = frm.dtvItem.Items(Name)
        Return CType(frm.dtvItem.Items(Name), ItemTextBox)
    End Function

    Private Shared Function Enabled(ByVal frm As frm_Item) As Boolean()
        ' Popup is raised first so the enabled states follow the current selection and clipboard;
        ' the array order is Copy, Cut, Paste, Select all.
        Raise(frm.mnuCtx, "Popup", EventArgs.Empty)
        Return {frm.mitCopy.Enabled, frm.mitCut.Enabled, frm.mitPaste.Enabled, frm.mitSelectAll.Enabled}
    End Function

    ' Select all, copy and cut a field through the context menu and paste it into another;
    ' the menu offers only what applies.
    <Fact>
    Public Sub ContextMenuCopiesCutsAndPastesAField()
        Dim frm As frm_Item = NewItem()
        ' An empty clipboard keeps Paste disabled until something is copied.
        OpenNETCF.Windows.Forms.Clipboard.SetClipboardText("")
        frm.dtvItem.SelectedItem = Nothing
        Assert.Equal({False, False, False, False}, Enabled(frm))

        Dim txtUser As ItemTextBox = Box(frm, "dtvtxtField01")
        txtUser.SelectionLength = 0
        ' A text field with nothing selected and an empty clipboard leaves only Select all.
        Assert.Equal({False, False, False, True}, Enabled(frm))
        Raise(frm.mitSelectAll, "Click", EventArgs.Empty)
        Assert.Equal({True, True, False, True}, Enabled(frm))
        Raise(frm.mitCopy, "Click", EventArgs.Empty)
        Assert.Equal("alice", OpenNETCF.Windows.Forms.Clipboard.GetClipboardText)

        Dim txtTitle As ItemTextBox = Box(frm, "dtvtxtField00")
        txtTitle.SelectionLength = 0
        Assert.True(Enabled(frm)(2))
        ' Nothing is selected, so alice goes in at the caret, which the expected titlealice shows
        ' to be at the end.
        Raise(frm.mitPaste, "Click", EventArgs.Empty)
        Assert.Equal("titlealice", txtTitle.Text)

        txtTitle.SelectionStart = 0
        txtTitle.SelectionLength = 5
        ' Cutting characters 0 to 4 of titlealice leaves alice and puts title on the clipboard.
        Raise(frm.mitCut, "Click", EventArgs.Empty)
        Assert.Equal("alice", txtTitle.Text)
        Assert.Equal("title", OpenNETCF.Windows.Forms.Clipboard.GetClipboardText)
        frm.DialogResult = DialogResult.Cancel
        frm.Close()
    End Sub

    ' Paste takes the place of the selection, or goes in at the caret; with a link (category,
    ' card) selected the menu offers nothing.
    <Fact>
    Public Sub PasteGoesInAtTheCaretAndALinkOffersNothing()
        Dim frm As frm_Item = NewItem()
        OpenNETCF.Windows.Forms.Clipboard.SetClipboardText("bob")
        Dim txtUser As ItemTextBox = Box(frm, "dtvtxtField01")
        txtUser.SelectionStart = 1
        txtUser.SelectionLength = 3
        Raise(frm.mitPaste, "Click", EventArgs.Empty)
        ' Worked: selection 1 to 3 of alice is lic, so a + bob + e gives abobe.
        Assert.Equal("abobe", txtUser.Text)
        txtUser.SelectionStart = 1
        txtUser.SelectionLength = 0
        Raise(frm.mitPaste, "Click", EventArgs.Empty)
        ' With length 0 at position 1 nothing is replaced: a + bob + bobe gives abobbobe.
        Assert.Equal("abobbobe", txtUser.Text)

        frm.dtvItem.SelectedItem = frm.dtvItem.Items("dtvlnkCard")
        ' With a link selected every entry is disabled, whatever the clipboard holds.
        Assert.Equal({False, False, False, False}, Enabled(frm))
        frm.DialogResult = DialogResult.Cancel
        frm.Close()
    End Sub

    ' Ctrl+A, Ctrl+C, Ctrl+X and Ctrl+V in a field do the same.
    <Fact>
    Public Sub CtrlKeysCopyCutAndPaste()
        Dim frm As frm_Item = NewItem()
        Dim txtUser As ItemTextBox = Box(frm, "dtvtxtField01")
        For Each k As Keys In {Keys.A, Keys.C, Keys.X}
            Dim e As New KeyEventArgs(Keys.Control Or k)
            Raise(frm.dtvItem, "KeyDown", e)
            ' Ctrl+A selects alice, Ctrl+C copies it and Ctrl+X cuts it, and each key must be
            ' marked handled.
            Assert.True(e.Handled)
        Next
        Assert.Equal("", txtUser.Text)
        Assert.Equal("alice", OpenNETCF.Windows.Forms.Clipboard.GetClipboardText)

        Dim txtTitle As ItemTextBox = Box(frm, "dtvtxtField00")
        txtTitle.SelectionLength = 0
        Raise(frm.dtvItem, "KeyDown", New KeyEventArgs(Keys.Control Or Keys.V))
        Assert.Equal("titlealice", txtTitle.Text)
        frm.DialogResult = DialogResult.Cancel
        frm.Close()
    End Sub

End Class
