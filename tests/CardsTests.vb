Imports System.IO
Imports System.Reflection
Imports Resco.Controls
Imports myCodes

Public Class CardsTests

    ' Program > Cards lists the cards; a card is added with its fields, types and icon, edited,
    ' copied and deleted there. The standard card offers neither edit nor delete.
    <Fact>
    Public Sub CardsAreAddedEditedCopiedAndDeleted()
        NewSettings()
        NewSafe("B-Cards").CategoryAdd("Net", "", "Wifi")
        ' one of the icons shipped in icons\ beside the program
        Dim strIcon As String = "Login"
        Dim frm As New frm_Choice(TBARTYPE.BACKADDHELP, frm_Choice.CHOICETYPE.Card, False)
        frm.Show()
        ' Counted before any card window opens and compared after both windows are closed. A
        ' window that left its handlers on modMain's lock events would make the second count
        ' larger.
        Dim intListeners As Integer = LockListeners()
        Try
            ' add: two fields, the second a password, and the icon from the icon chooser
            Using d As New Dialogs(
                Sub(f)
                    ' The first handler fills the card window. It is given first because Add opens
                    ' frm_Cards before the icon chooser, as the Shown check below expects.
                    Dim c As frm_Cards = CType(f, frm_Cards)
                    c.dtvCards.Items("dtvtxtName").Text = "Wifi"
                    ' Index n of the fields box gives n + 1 fields. Index 1 stores FieldCount 2
                    ' here, and index 2 in the edit stores 3.
                    CType(c.dtvCards.Items("dtvcbxFields"), ItemComboBox).SelectedIndex = 1
                    c.dtvCards.Items("dtvtxtField00").Text = "Network"
                    c.dtvCards.Items("dtvtxtField01").Text = "Key"
                    ' Type index 4 is stored unchanged as Type01 = 4. AddLoginCard gives the same
                    ' type to its "Password" field.
                    CType(c.dtvCards.Items("dtvcbxType01"), ItemComboBox).SelectedIndex = 4
                    ' BeginInvoke runs the icon link click and the OK after this handler has
                    ' returned. The icon chooser is therefore answered by the second handler
                    ' before the card window is confirmed.
                    c.BeginInvoke(Sub()
                                      Raise(c.dtvCards, "ItemClick", New ItemEventArgs(c.dtvCards.Items("dtvlnkIcon")))
                                      c.DialogResult = DialogResult.OK
                                  End Sub)
                End Sub,
                Sub(f)
                    Dim lbx As OpenNETCF.Windows.Forms.ListBoxEx = CType(f, frm_Icons).lbxIcons
                    For i As Integer = 0 To lbx.Items.Count - 1
                        ' The icon is picked by its listed text. If no item matches, the selection
                        ' is left as it is and the Icon check at 503 fails.
                        If lbx.Items(i).ToString = strIcon Then lbx.SelectedIndex = i
                    Next
                    f.DialogResult = DialogResult.OK
                End Sub)
                Raise(frm.cmdAdd, "Click", EventArgs.Empty)
                Assert.Equal({"frm_Cards", "frm_Icons"}, d.Shown)
            End Using
            ' the two windows, closed, no longer listen to the program's lock events
            Assert.Equal(intListeners, LockListeners())
            Dim card As DataRow = clsSettings.CardsGetCard("Wifi")
            Assert.Equal(strIcon, card("Icon"))
            Assert.Equal(2, CInt(card("FieldCount")))
            Assert.Equal("Key", card("Field01"))
            Assert.Equal(4, CInt(card("Type01")))

            ' edit: renamed (the category's default card follows) and a third field
            Using d As New Dialogs(
                Sub(f)
                    Dim c As frm_Cards = CType(f, frm_Cards)
                    c.dtvCards.Items("dtvtxtName").Text = "Wireless"
                    CType(c.dtvCards.Items("dtvcbxFields"), ItemComboBox).SelectedIndex = 2
                    c.DialogResult = DialogResult.OK
                End Sub)
                ' Column 1 of the choice list holds the card name. Cell 2 opens the card window
                ' for editing, cell 3 asks to delete and cell 5 copies.
                ClickCell(frm.ladvChoice, RowOf(frm.ladvChoice, 1, "Wifi"), 2)
                Assert.Equal({"frm_Cards"}, d.Shown)
            End Using
            card = clsSettings.CardsGetCard("Wireless")
            Assert.Equal("Wireless", card("Name"))
            Assert.Equal(3, CInt(card("FieldCount")))
            Assert.Equal("Key", card("Field01"))
            Assert.Equal(strIcon, card("Icon"))
            ' The default card of the category added at the start now carries the new name.
            Assert.Equal("Wireless", clsSafe.CategoryList.Rows(0)("CardDefault"))

            ' copy, then delete the copy
            ClickCell(frm.ladvChoice, RowOf(frm.ladvChoice, 1, "Wireless"), 5)
            Using d As New Dialogs(Dialogs.Press(DialogResult.OK))
                ' The copy is named after its source plus the localized copy label in brackets.
                ' Pressing OK answers the delete question.
                ClickCell(frm.ladvChoice, RowOf(frm.ladvChoice, 1, "Wireless (" & intLT.getMessage("lblCopy") & ")"), 3)
                Assert.Equal({intLT.getMessage("msgQ_DeleteCard")}, d.Shown)
            End Using
            ' After the copy is deleted, only the standard card and "Wireless" remain, in that
            ' order.
            Assert.Equal({intLT.getMessage("lblStandard"), "Wireless"}, Names(frm))

            ' the standard card: edit and delete do nothing
            Using d As New Dialogs()
                ' A Dialogs with no handlers, together with the Assert.Empty below, checks that
                ' neither edit nor delete opens any window or message for the standard card.
                ClickCell(frm.ladvChoice, RowOf(frm.ladvChoice, 1, intLT.getMessage("lblStandard")), 2)
                ClickCell(frm.ladvChoice, RowOf(frm.ladvChoice, 1, intLT.getMessage("lblStandard")), 3)
                Assert.Empty(d.Shown)
            End Using
            Assert.Equal(2, clsSettings.CardsGetList.Rows.Count)
        Finally
            ' In Finally, so the chooser is closed even when an assert above fails.
            frm.Close()
        End Try
    End Sub

    ' The card window refuses an empty name and one that exists already, in any case of letters;
    ' nothing is saved then.
    <Fact>
    Public Sub EmptyOrExistingNameIsRefused()
        NewSettings()
        NewSafe("B-CardNames")
        ' An empty second argument opens the window for a new card.
        Dim frm As New frm_Cards(TBARTYPE.CANCELOKHELP, "")
        frm.Show()
        ' The standard card's name in lower case checks that the existing-name test ignores letter
        ' case.
        For Each name As String In {"", intLT.getMessage("lblStandard").ToLower}
            frm.dtvCards.Items("dtvtxtName").Text = name
            Using d As New Dialogs(Dialogs.Press(DialogResult.OK))
                frm.DialogResult = DialogResult.OK
                frm.Close()
                Assert.Equal({intLT.getMessage(If(name = "", "msgInf_NoCardName", "msgInf_CardExists"))}, d.Shown)
            End Using
            Assert.False(frm.IsDisposed)
        Next
        Assert.Equal(1, clsSettings.CardsGetList.Rows.Count)
        ' Cancel closes the window without the name checks, so the test leaves no open form.
        frm.DialogResult = DialogResult.Cancel
        frm.Close()
    End Sub

    ''' <summary>
    ''' Column 1 of every data row, in list order, gives the card names as the chooser shows them.
    ''' </summary>
    Private Function Names(ByVal frm As frm_Choice) As List(Of String)
        Dim l As New List(Of String)
        For i As Integer = 0 To frm.ladvChoice.DataRows.Count - 1
            l.Add(CStr(frm.ladvChoice.DataRows(i)(1)))
        Next
        Return l
    End Function

    Private Shared Function LockListeners() As Integer
        Dim intCount As Integer = 0
        For Each strEvent As String In {"LockedEvent", "UnLockedEvent"}
            ' A VB event X is held in a hidden private field named XEvent, so this reads the
            ' handlers attached to modMain's Locked and UnLocked events. A field is Nothing when
            ' no handler is attached and then counts 0.
            Dim d As [Delegate] = CType(GetType(modMain).GetField(strEvent, BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing), [Delegate])
            If d IsNot Nothing Then intCount += d.GetInvocationList.Length
        Next
        Return intCount
    End Function

End Class
