Imports System.Data.SqlTypes
Imports Resco.Controls
Imports myCodes

''' <summary>
''' Works TAN lists through a frm_Choice opened on its TAN type, whose add button and list cells
''' open frm_TANList and frm_TANItems modally; each is handled by a Dialogs answer in the order they
''' open. Results are read back from clsSafe: TANGetItems with True returns every TAN of a list and
''' with False only the unused ones, and the TANs helper orders them by TANID for comparison. Each
''' test starts a new safe under its own name, and the last one calls clsSafe directly with no
''' window.
''' </summary>
Public Class TANListTests

    ' The TAN list (frm_Main's TAN button) makes a list whose TANs are entered in
    ' frm_TANItems' edit mode, uses one in its use mode, refuses a second list unregistered and
    ' deletes the list with its TANs.
    <Fact>
    Public Sub TANListIsWrittenUsedLimitedAndDeleted()
        NewSettings()
        NewSafe("D-TAN")
        Dim frm As New frm_Choice(TBARTYPE.BACKADDHELP, frm_Choice.CHOICETYPE.TAN, True)
        frm.Show()
        Using d As New Dialogs(
            Sub(f)
                Dim list As frm_TANList = CType(f, frm_TANList)
                list.dtvTANList.Items("dtvtxtName").Text = "Bank"
                list.dtvTANList.Items("dtvtxtListID").Text = "17"
                TapLinkThenOK(f, list.dtvTANList, "dtvlnkTANs")
            End Sub,
            Sub(f)
                Dim items As frm_TANItems = CType(f, frm_TANItems)
                For Each strTAN As String In {"111111", "222222", "333333"}
                    items.dtvTANItems.Items("dtvtxtTAN").Text = strTAN
                    ' Each Add click takes the TAN box's text as the next TAN; Retry is the result
                    ' that closes frm_TANItems, in edit and use mode alike.
                    Raise(items.dtvTANItems, "ItemClick", New ItemEventArgs(items.dtvTANItems.Items("dtvlnkAdd")))
                Next
                f.DialogResult = DialogResult.Retry
            End Sub)
            Raise(frm.cmdAdd, "Click", EventArgs.Empty)
            Assert.Equal({"frm_TANList", "frm_TANItems"}, d.Shown)
        End Using
        ' The safe had no TAN list before, so row 0 is the one just written.
        Dim strGUID As String = clsSafe.TANListsList.Rows(0)("GUID").ToString

        ' The list's name opens the use mode; TAN 2 is used for the rent, TAN 3 through its row's
        ' use icon, which copies that TAN.
        Dim strShown As String = ""
        Using d As New Dialogs(
            Sub(f)
                Dim items As frm_TANItems = CType(f, frm_TANItems)
                ' Choosing number 2 fills dtvtxtTAN2 with that TAN, read before it is used.
                CType(items.dtvTANItems.Items("dtvcbxTANID"), ItemComboBox).SelectedItem = 2
                strShown = items.dtvTANItems.Items("dtvtxtTAN2").Text
                items.dtvTANItems.Items("dtvtxtTANUse").Text = "Rent"
                Raise(items.cmdTANUse, "Click", EventArgs.Empty)
                ' TAN 3's row is found by its TANID, not its position; column 2 of it uses and
                ' copies that TAN.
                For Each rowX As Row In items.ladvTANItems.DataRows
                    If CInt(rowX("TANID")) = 3 Then
                        Raise(items.ladvTANItems, "CellClick", New CellEventArgs(items.ladvTANItems.DataRows.IndexOf(rowX), 2, rowX))
                        Exit For
                    End If
                Next
                f.DialogResult = DialogResult.Retry
            End Sub)
            ' Column 1 of the list's row opens frm_TANItems in its use mode.
            Raise(frm.ladvChoice, "CellClick", New CellEventArgs(0, 1, frm.ladvChoice.DataRows(0)))
        End Using
        Assert.Equal("222222", strShown)
        Dim used As DataRow = clsSafe.TANGetItems(strGUID, True).Select("TANID = 2")(0)
        Assert.Equal("Rent", used("UsedFor"))
        ' A used TAN's time differs from SqlDateTime.MinValue.
        Assert.NotEqual(SqlDateTime.MinValue.Value, CDate(used("UsedTime")))
        ' With 2 and 3 used, only 111111 is left unused.
        Assert.Equal({"111111"}, TANs(clsSafe.TANGetItems(strGUID, False)))
        Assert.Equal("333333", OpenNETCF.Windows.Forms.Clipboard.GetClipboardText)

        Using d As New Dialogs(Dialogs.Press(DialogResult.OK))
            ' With one list stored, a second add is refused before any list window opens.
            Raise(frm.cmdAdd, "Click", EventArgs.Empty)
            Assert.Equal({intLT.getMessage("msgInf_NotRegistered")}, d.Shown)
        End Using

        Using d As New Dialogs(Dialogs.Press(DialogResult.OK))
            ' Column 3 of the list's row deletes the list once its question is answered with OK.
            Raise(frm.ladvChoice, "CellClick", New CellEventArgs(0, 3, frm.ladvChoice.DataRows(0)))
        End Using
        Assert.Equal(0, clsSafe.TANListsCount)
        Assert.Equal(0, clsSafe.TANGetItems(strGUID, True).Rows.Count)
        frm.Close()
    End Sub

    ' Editing a list writes a changed TAN and a new one as unused and keeps the used TAN's mark.
    <Fact>
    Public Sub EditedListKeepsTheUsedMarkAndTheChangedTANsStayUnused()
        NewSettings()
        NewSafe("D-TANEdit")
        Dim strGUID As String = clsSafe.TANCreateList("Bank", "17", "", False, TANTable("111111", "222222"))
        clsSafe.TANUseTAN(strGUID, 2, "Rent")
        Dim frm As New frm_Choice(TBARTYPE.BACKADDHELP, frm_Choice.CHOICETYPE.TAN, True)
        frm.Show()
        Using d As New Dialogs(
            Sub(f)
                Dim list As frm_TANList = CType(f, frm_TANList)
                list.dtvTANList.Items("dtvtxtAccount").Text = "DE12"
                TapLinkThenOK(f, list.dtvTANList, "dtvlnkTANs")
            End Sub,
            Sub(f)
                Dim items As frm_TANItems = CType(f, frm_TANItems)
                For Each rowX As Row In items.ladvTANItems.DataRows
                    ' Column 2 of TAN 1's row makes the next Add change TAN 1 instead of adding
                    ' one, so the unused TANs end as 111999 and 333333.
                    If CInt(rowX("TANID")) = 1 Then Raise(items.ladvTANItems, "CellClick", New CellEventArgs(items.ladvTANItems.DataRows.IndexOf(rowX), 2, rowX))
                Next
                items.dtvTANItems.Items("dtvtxtTAN").Text = "111999"
                Raise(items.dtvTANItems, "ItemClick", New ItemEventArgs(items.dtvTANItems.Items("dtvlnkAdd")))
                items.dtvTANItems.Items("dtvtxtTAN").Text = "333333"
                Raise(items.dtvTANItems, "ItemClick", New ItemEventArgs(items.dtvTANItems.Items("dtvlnkAdd")))
                f.DialogResult = DialogResult.Retry
            End Sub)
            ' Column 2 of the list's row opens the list window for editing.
            Raise(frm.ladvChoice, "CellClick", New CellEventArgs(0, 2, frm.ladvChoice.DataRows(0)))
            Assert.Equal({"frm_TANList", "frm_TANItems"}, d.Shown)
        End Using
        Assert.Equal("DE12", clsSafe.TANGetList(strGUID)("Account"))
        Assert.Equal({"111999", "333333"}, TANs(clsSafe.TANGetItems(strGUID, False)))
        Assert.Equal("Rent", clsSafe.TANGetItems(strGUID, True).Select("TANID = 2")(0)("UsedFor"))
        frm.Close()
    End Sub

    ' A list whose TANs can't all be written (a number given twice) is not written at all, and an
    ' edit that can't be written leaves the list as it was.
    <Fact>
    Public Sub ListThatFailsToBeWrittenLeavesNothingChanged()
        NewSettings()
        NewSafe("D-TANFail")
        Dim dtb As DataTable = TANTable("111111", "222222")
        ' Both rows now carry TANID 1.
        dtb.Rows(1)("TANID") = 1
        ' A failed create returns an empty GUID and leaves no list row behind.
        Assert.Equal("", clsSafe.TANCreateList("Bank", "17", "", False, dtb))
        Assert.Equal(0, clsSafe.TANListsCount)

        Dim strGUID As String = clsSafe.TANCreateList("Bank", "17", "", False, TANTable("111111"))
        dtb = clsSafe.TANGetItems(strGUID, True)
        ' The added row repeats TANID 1 of the stored TAN, so the edit fails and the name Savings
        ' must not be kept.
        dtb.Rows.Add(1, "333333")
        Assert.False(clsSafe.TANEditList(strGUID, "Savings", "17", "", False, dtb))
        Assert.Equal("Bank", clsSafe.TANGetList(strGUID)("ListName"))
    End Sub

    ''' <summary>
    ''' Returns the TAN texts in TANID order; the empty filter selects every row, so comparisons
    ''' don't hang on the table's stored order.
    ''' </summary>
    Private Shared Function TANs(ByVal dtb As DataTable) As String()
        Dim lst As New List(Of String)
        For Each rowX As DataRow In dtb.Select("", "TANID")
            lst.Add(rowX("TAN").ToString)
        Next
        Return lst.ToArray
    End Function

End Class
