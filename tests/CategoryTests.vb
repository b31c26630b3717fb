Imports Resco.Controls
Imports myCodes

''' <summary>
''' Small helpers of the category, record and lock tests.
''' </summary>
Friend Module ListHelpers

    ''' <summary>
    ''' A click on a cell of a row of the list, raised as the list raises it.
    ''' </summary>
    Public Sub ClickCell(ByVal List As AdvancedList, ByVal Row As Integer, ByVal Cell As Integer)
        ' Builds the event arguments from the row, the cell and that row's data, so the list's own
        ' CellClick handlers run as they would for a tap.
        Raise(List, "CellClick", New CellEventArgs(Row, Cell, List.DataRows(Row)))
    End Sub

    ''' <summary>
    ''' The index of the first row whose column holds the text; the test fails when there is none.
    ''' </summary>
    Public Function RowOf(ByVal List As AdvancedList, ByVal Column As Integer, ByVal Text As String) As Integer
        For i As Integer = 0 To List.DataRows.Count - 1
            If CStr(List.DataRows(i)(Column)) = Text Then Return i
        Next
        ' Assert.Fail throws, so the Return below is never reached.
        Assert.Fail(Text & " is not listed")
        Return -1
    End Function

    ''' <summary>
    ''' The sample card "Login": title, user name (value), password, web address, notes.
    ''' </summary>
    Public Sub AddLoginCard()
        ' The types array matches the field names position by position: five fields, with
        ' "Password" at type 4.
        Assert.True(clsSettings.CardsAddCard("Login", "", {"Title", "User name", "Password", "Web address", "Notes"}, {0, 2, 4, 3, 1}))
    End Sub

    Public Function NewMain(ByVal Name As String) As frm_Main
        Dim frm As New frm_Main(TBARTYPE.HELPEXITLOCK)
        ' Set before Show, so anything the window does when it first shows already sees the safe's
        ' name.
        frm.strSafeName = Name
        frm.Show()
        Return frm
    End Function

End Module

Public Class CategoryTests

    ' The Category button opens the chooser; a category added there (name, description,
    ' default card from the card chooser) is chosen and takes a record of its card.
    <Fact>
    Public Sub AddedCategoryIsChosenAndKeepsARecord()
        NewSettings()
        NewSafe("C-Cat")
        AddLoginCard()
        Dim frm As frm_Main = NewMain("C-Cat")
        ' The handlers follow the order in which the windows appear: the chooser, the category
        ' window opened by its Add, then the card chooser opened from the category window's card
        ' link. The third handler runs inside the second one's link click, so "Login" is set
        ' before that window's OK.
        Using d As New Dialogs(
            (Sub(f)
                      Dim ch As frm_Choice = CType(f, frm_Choice)
                      Raise(ch.cmdAdd, "Click", EventArgs.Empty)
                      ' Runs after Add has returned and the new category is listed. Clicking cell
                      ' 1 of its row chooses it and closes the chooser.
                      ClickCell(ch.ladvChoice, RowOf(ch.ladvChoice, 1, "Travel"), 1)
                  End Sub),
            (Sub(f)
                      Dim dtv As DetailView = CType(f, frm_Category).dtvCategory
                      dtv.Items("dtvtxtName").Text = "Travel"
                      dtv.Items("dtvtxtDescription").Text = "Trips"
                      Raise(dtv, "ItemClick", New ItemEventArgs(dtv.Items("dtvlnkCard")))
                      f.DialogResult = DialogResult.OK
                  End Sub),
            Sub(f) ClickCell(CType(f, frm_Choice).ladvChoice, RowOf(CType(f, frm_Choice).ladvChoice, 1, "Login"), 1))
            Raise(frm.cmdCategory, "Click", EventArgs.Empty)
            Assert.Equal({"frm_Choice", "frm_Category", "frm_Choice"}, d.Shown)
        End Using
        ' The header shows the safe's name and the chosen category, separated by " / ".
        Assert.Equal("C-Cat / Travel", frm.lblMainHeader.Text)

        Dim strCard As String = ""
        Using d As New Dialogs(
            Sub(f)
                Dim dtv As DetailView = CType(f, frm_Item).dtvItem
                ' The record window's card link is read before OK. It must show the category's
                ' default card, as checked at 670.
                strCard = dtv.Items("dtvlnkCard").Text
                dtv.Items("dtvtxtField00").Text = "Flight"
                dtv.Items("dtvtxtField01").Text = "me"
                f.DialogResult = DialogResult.OK
            End Sub)
            Raise(frm.cmdRecord, "Click", EventArgs.Empty)
            Assert.Equal({"frm_Item"}, d.Shown)
        End Using
        Assert.Equal("Login", strCard)
        ' Column 1 of the first listed record shows its first field.
        Assert.Equal("Flight", CStr(frm.ladvMain.DataRows(0)(1)))

        Dim strName As String = ""
        Dim strID As String = clsSafe.CategoryGetActive(strName)
        Dim cat As DataRow = clsSafe.CategoryLoad(strID)
        ' The category row stores the name, the description and the default card chosen through
        ' the card chooser.
        Assert.Equal({"Travel", "Trips", "Login"}, {CStr(cat("Name")), CStr(cat("Description")), CStr(cat("CardDefault"))})
        Dim item As DataRow = clsSafe.ItemList(strID).Rows(0)
        Assert.Equal({"Flight", "me", "Login"}, {CStr(item("Field00")), CStr(item("Field01")), CStr(item("Card"))})
        frm.Close()
    End Sub

    ' An empty name is refused; without a card OK stores the standard card, Cancel keeps
    ' the window open.
    <Fact>
    Public Sub NameIsNeededAndNoCardMeansTheStandardCard()
        NewSettings()
        NewSafe("C-Cat")
        Dim frm As New frm_Category(TBARTYPE.CANCELOKHELP, False, "")
        frm.Show()
        ' DialogResult is set once, and each Close below runs the window's checks again.
        frm.DialogResult = DialogResult.OK
        Using d As New Dialogs(Dialogs.Press(DialogResult.OK), Dialogs.Press(DialogResult.Cancel), Dialogs.Press(DialogResult.OK))
            frm.dtvCategory.Items("dtvtxtName").Text = ""
            frm.Close()
            Assert.True(frm.Visible)
            frm.dtvCategory.Items("dtvtxtName").Text = "Pets"
            frm.Close()
            Assert.True(frm.Visible)
            Assert.Equal(0, clsSafe.CategoryList.Rows.Count)
            frm.Close()
            Assert.Equal({intLT.getMessage("msgInf_NoCategoryName"), intLT.getMessage("msgInf_NoCardSelected"), intLT.getMessage("msgInf_NoCardSelected")}, d.Shown)
        End Using
        Dim cat As DataRow = clsSafe.CategoryList.Rows(0)
        ' The description was never filled, so it is stored as "", and the default card becomes
        ' the standard card.
        Assert.Equal({"Pets", "", intLT.getMessage("lblStandard")}, {CStr(cat("Name")), CStr(cat("Description")), CStr(cat("CardDefault"))})
    End Sub

    ' A new default card is given to the category's records on Yes, not on No.
    <Fact>
    Public Sub EditedDefaultCardGoesToTheRecordsOnYesOnly()
        NewSettings()
        NewSafe("C-Cat")
        AddLoginCard()
        clsSafe.CategoryAdd("Mail", "", "Login")
        Dim strID As String = clsSafe.CategoryList.Rows(0)("GUID").ToString
        ' One record on the "Login" card, so a change of the default card has a record to reach.
        clsSafe.ItemAdd(strID, "Login", {"Box"})
        Dim ch As New frm_Choice(TBARTYPE.BACKADDHELP, frm_Choice.CHOICETYPE.Category, True)
        ch.Show()
        For Each answer As DialogResult In {DialogResult.Yes, DialogResult.No}
            Using d As New Dialogs(
                (Sub(f)
                          Dim dtv As DetailView = CType(f, frm_Category).dtvCategory
                          dtv.Items("dtvtxtName").Text = "Mail " & answer.ToString
                          dtv.Items("dtvlnkCard").Text = If(answer = DialogResult.Yes, "E-mail", "Login")
                          f.DialogResult = DialogResult.OK
                      End Sub),
                Dialogs.Press(answer))
                ' Cell 2 of the only row opens that category for editing.
                ClickCell(ch.ladvChoice, 0, 2)
                Assert.Equal({"frm_Category", intLT.getMessage("MsgQ_ChangeCards")}, d.Shown)
            End Using
        Next
        Assert.Equal("Mail No", CStr(ch.ladvChoice.DataRows(0)(1)))
        Assert.Equal({"Mail No", "Login"}, {CStr(clsSafe.CategoryLoad(strID)("Name")), CStr(clsSafe.CategoryLoad(strID)("CardDefault"))})
        Assert.Equal("E-mail", CStr(clsSafe.ItemList(strID).Rows(0)("Card")))
        ch.Close()
    End Sub

    ' The chooser deletes a category with its records after OK (Cancel keeps it); the code
    ' can also move the records to another category.
    <Fact>
    Public Sub DeletedCategoryTakesItsRecordsOrHandsThemOn()
        NewSettings()
        NewSafe("C-Cat")
        For Each name As String In {"Alpha", "Beta", "Gamma"}
            clsSafe.CategoryAdd(name, "", "")
            clsSafe.ItemAdd(clsSafe.CategoryList.Select("Name = '" & name & "'")(0)("GUID").ToString, "", {name & " record"})
        Next
        Dim ch As New frm_Choice(TBARTYPE.BACKADDHELP, frm_Choice.CHOICETYPE.Category, True)
        ch.Show()
        ' Column 0 of the list holds the category's GUID, taken before "Alpha", the first row, is
        ' deleted.
        Dim strAlpha As String = ch.ladvChoice.DataRows(0)(0).ToString
        ' The delete question appears both times. Cancel keeps "Alpha" and OK deletes it with its
        ' one record, which leaves two categories and two records.
        For Each answer As DialogResult In {DialogResult.Cancel, DialogResult.OK}
            Using d As New Dialogs(Dialogs.Press(answer))
                ClickCell(ch.ladvChoice, 0, 3)
                Assert.Equal({intLT.getMessage("msgQ_DeleteCategory")}, d.Shown)
            End Using
        Next
        Assert.Equal(2, ch.ladvChoice.DataRows.Count)
        Assert.Equal(0, clsSafe.ItemCount(strAlpha))
        Assert.Equal(2, clsSafe.ItemCount)
        ch.Close()

        Dim strBeta As String = clsSafe.CategoryList.Rows(0)("GUID").ToString
        Dim strGamma As String = clsSafe.CategoryList.Rows(1)("GUID").ToString
        ' Called with False and Gamma's ID, Beta's deletion moves its record to Gamma, so Gamma
        ' then counts two records.
        Assert.True(clsSafe.CategoryDelete(strBeta, False, strGamma))
        Assert.Equal(1, clsSafe.CategoryList.Rows.Count)
        Assert.Equal(2, clsSafe.ItemCount(strGamma))
    End Sub

End Class
