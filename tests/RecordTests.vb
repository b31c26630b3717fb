Imports System.Linq
Imports Resco.Controls
Imports myCodes

''' <summary>
''' Each test builds fresh settings and a safe, fills a category through WebCategory, opens frm_Main
''' and clicks list cells by row and column. Modal windows are answered by a Dialogs object in the
''' order they appear, and its Shown list is compared with the expected window names and message
''' texts. Row template names show which rows a record opens to, while the clipboard and clsSafe's
''' item table show what a click copied or wrote.
''' </summary>
Public Class RecordTests

    ''' <summary>
    ''' A database with the category "Web" (card Login) active, holding the given records.
    ''' </summary>
    Private Function WebCategory(ByVal ParamArray Records()() As String) As String
        ' NewSettings closes any open safe and empties the data folder, so each call starts from a
        ' new database that NewSafe opens as clsSafe.
        NewSettings()
        NewSafe("C-Rec")
        AddLoginCard()
        clsSafe.CategoryAdd("Web", "", "Login")
        ' A fresh safe has no category, so row 0 is "Web".
        Dim strID As String = clsSafe.CategoryList.Rows(0)("GUID").ToString
        clsSafe.CategorySetActive(strID)
        For Each values As String() In Records
            ' Each array is one record's values in the Login card's field order; with no arrays
            ' the category stays empty.
            clsSafe.ItemAdd(strID, "Login", values)
        Next
        Return strID
    End Function

    ' A record opens in the list with its value and password rows, the password shows on a
    ' click, a value is copied, the record closes; the details view copies the password.
    <Fact>
    Public Sub OpenedRecordShowsItsValuesAndCopiesThem()
        WebCategory({"Mail", "alice", "pw1", "http://mail", "notes"})
        Dim frm As frm_Main = NewMain("C-Rec")
        ClickCell(frm.ladvMain, 0, 1)
        Dim rows As RowCollection = frm.ladvMain.DataRows
        Assert.Equal({"HeaderOpen", "ValueRow", "PasswordRow"}, rows.Select(Function(r) r.Template.Name))
        ' Cell 2 of the password row stays "***" until column 1 of that row is clicked.
        Assert.Equal({"alice", "***"}, {CStr(rows(1)(1)), CStr(rows(2)(2))})
        ClickCell(frm.ladvMain, 2, 1)
        Assert.Equal("pw1", CStr(rows(2)(2)))
        ClickCell(frm.ladvMain, 1, 2)
        Assert.Equal("alice", OpenNETCF.Windows.Forms.Clipboard.GetClipboardText)
        ClickCell(frm.ladvMain, 0, 0)
        Assert.Equal({"HeaderClosed"}, rows.Select(Function(r) r.Template.Name))

        Dim details As String() = Nothing
        Using d As New Dialogs(
            Sub(f)
                Dim lst As AdvancedList = CType(f, frm_Details).ladvDetails
                details = lst.DataRows.Select(Function(r) r.Template.Name).ToArray
                ClickCell(lst, 2, 2)
                f.DialogResult = DialogResult.OK
            End Sub)
            ' Column 4 of a header opens frm_Details; the answer runs while it is shown, so
            ' details is filled when this call returns.
            ClickCell(frm.ladvMain, 0, 4)
            Assert.Equal({"frm_Details"}, d.Shown)
        End Using
        ' The details show all five values, one row per Login field, where the list showed two.
        Assert.Equal({"StandardRow", "ValueRow", "PasswordRow", "URLRow", "MultilineRow"}, details)
        Assert.Equal("pw1", OpenNETCF.Windows.Forms.Clipboard.GetClipboardText)
        frm.Close()
    End Sub

    ' A new record needs its title; an edited record opened in the list opens again where
    ' it now sorts; a record is deleted after OK only.
    <Fact>
    Public Sub RecordIsAddedEditedAndDeleted()
        Dim strID As String = WebCategory({"Beta", "bob"})
        Dim frm As frm_Main = NewMain("C-Rec")
        Using d As New Dialogs(
            (Sub(f)
                      Dim dtv As DetailView = CType(f, frm_Item).dtvItem
                      dtv.Items("dtvtxtField00").Text = ""
                      f.DialogResult = DialogResult.OK
                      dtv.Items("dtvtxtField00").Text = "Zeta"
                      dtv.Items("dtvtxtField01").Text = "zed"
                      f.DialogResult = DialogResult.OK
                  End Sub))
            Raise(frm.cmdRecord, "Click", EventArgs.Empty)
            ' Replace strips every colon of the formatted message, the one of "Title:" included.
            Assert.Equal({"frm_Item", String.Format(intLT.getMessage("msgInf_EnterValueFor"), "Title:").Replace(":", "")}, d.Shown)
        End Using
        Assert.Equal({"Beta", "Zeta"}, frm.ladvMain.DataRows.Select(Function(r) CStr(r(1))))

        ClickCell(frm.ladvMain, 1, 1)
        Using d As New Dialogs(
            Sub(f)
                CType(f, frm_Item).dtvItem.Items("dtvtxtField00").Text = "Alpha"
                f.DialogResult = DialogResult.OK
            End Sub)
            ClickCell(frm.ladvMain, 1, 2)
        End Using
        ' Renamed to Alpha, the record sorts first and is still open: its header, its value "zed",
        ' then Beta.
        Assert.Equal({"Alpha", "zed", "Beta"}, frm.ladvMain.DataRows.Select(Function(r) CStr(r(1))))
        Assert.Equal("HeaderOpen", frm.ladvMain.DataRows(0).Template.Name)

        ' Column 3 of the open header asks the delete question; with Cancel first, a single
        ' removed record shows that the OK alone deleted it.
        For Each answer As DialogResult In {DialogResult.Cancel, DialogResult.OK}
            Using d As New Dialogs(Dialogs.Press(answer))
                ClickCell(frm.ladvMain, 0, 3)
                Assert.Equal({intLT.getMessage("msgQ_DeleteRecord")}, d.Shown)
            End Using
        Next
        Assert.Equal({"Beta"}, clsSafe.ItemList(strID).Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Field00"))))
        Assert.Equal({"Beta"}, frm.ladvMain.DataRows.Select(Function(r) CStr(r(1))))
        frm.Close()
    End Sub

    ' Without a category the chooser opens; unregistered, a fourth record is refused from
    ' the button and from the New menu.
    <Fact>
    Public Sub RecordNeedsACategoryAndStopsAtThreeRecords()
        NewSettings()
        NewSafe("C-Rec")
        Dim frm As frm_Main = NewMain("C-Rec")
        Using d As New Dialogs()
            Raise(frm.cmdRecord, "Click", EventArgs.Empty)
            Assert.Equal({intLT.getMessage("msgInf_NoCategory"), "frm_Choice"}, d.Shown)
        End Using
        frm.Close()

        WebCategory({"One"}, {"Two"}, {"Three"})
        frm = NewMain("C-Rec")
        Using d As New Dialogs()
            Raise(frm.cmdRecord, "Click", EventArgs.Empty)
            Raise(frm.mitNew, "Click", EventArgs.Empty)
            ClickCell(frm.advL_MenuSys, 2, 1)
            Assert.Equal({intLT.getMessage("msgInf_NotRegistered"), intLT.getMessage("msgInf_NotRegistered")}, d.Shown)
        End Using
        Assert.Equal(3, clsSafe.ItemCount)
        frm.Close()
    End Sub

    ' A record without a card (as an import may write it) opens and shows its details with
    ' the standard card.
    <Fact>
    Public Sub RecordWithoutCardUsesTheStandardCard()
        Dim strID As String = WebCategory()
        clsSafe.ItemAdd(strID, "", {"Plain", "x"})
        Dim frm As frm_Main = NewMain("C-Rec")
        ClickCell(frm.ladvMain, 0, 1)
        ' Without a card the opened record gets no value rows in the list.
        Assert.Equal({"HeaderOpen"}, frm.ladvMain.DataRows.Select(Function(r) r.Template.Name))
        Dim intRows As Integer
        Using d As New Dialogs(
            Sub(f)
                intRows = CType(f, frm_Details).ladvDetails.DataRows.Count
                f.DialogResult = DialogResult.OK
            End Sub)
            ClickCell(frm.ladvMain, 0, 4)
            Assert.Equal({"frm_Details"}, d.Shown)
        End Using
        ' The details of this two-value record hold 20 rows, so their rows come from the standard
        ' card and not from the values.
        Assert.Equal(20, intRows)
        frm.Close()
    End Sub

End Class
