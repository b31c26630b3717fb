' Provides the dialog for adding a new item or editing an existing one. A category, a card and a
' set of text fields are built from the card's settings, and the result is saved through clsSafe
' when the form closes with OK. Load fills text, colors, toolbar and data in that order. AddFields
' rebuilds the field list whenever the card changes and carries over text by position. Closing
' validates the title field and writes the record, and it can cancel the close so the user can
' correct input. Subscriptions to the shared Locked and UnLocked events are made in Load and
' released in Disposed.
Imports System.ComponentModel
Imports System.Threading

Imports Resco.Controls

Partial Public Class frm_Item

#Region " Start of Code"
    Public Sub New()

        InitializeComponent()

    End Sub

    'Called when the parent form has invoked btnAdd_Click
    Friend Sub New(ByVal ToolBarType As modMain.TBARTYPE, ByVal CategoryID As String, Optional ByVal Edit As Boolean = False, Optional ByVal RecordID As String = "")

        ' Chains to the parameterless constructor so InitializeComponent has created the controls
        ' before the mode fields below are set; Load reads these fields later.
        Me.New()

        Me.ToolBarType = ToolBarType
        bEdit = Edit
        ' RecordID is only read when Edit is True; in add mode it stays unused.
        strEditID = RecordID
        strCatID = CategoryID

    End Sub
#End Region

   
#Region " Declarations "

    ''' <summary>
    ''' Chooses which toolbar layout FillToolBar builds in Load.
    ''' </summary>
    Private ToolBarType As modMain.TBARTYPE

    Private clsHelper As New int_pW_Helper

    'Forms, my caller wants back
    Dim frmChoice As frm_Choice
    ''' <summary>
    ''' Both dialogs are kept in fields but are recreated and disposed on every use, so neither
    ''' outlives the handler that opens it.
    ''' </summary>
    Dim frmPWGen As frm_PWGen

    'What will be edited?
    Dim strEditID As String = ""
    ''' <summary>
    ''' GUID of the category for a new item; edit mode takes the category from the stored record
    ''' instead.
    ''' </summary>
    Dim strCatID As String = ""
    ''' <summary>
    ''' Selects between the add and edit paths in both LoadData and Closing.
    ''' </summary>
    Dim bEdit As Boolean = False

#End Region

#Region " Form "

    Private Sub frm_Item_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Switch cursor
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        'Register locking and unlocking of the program
        AddHandler Locked, AddressOf LockScreen
        ' Paired with the RemoveHandler calls in frm_Item_Disposed, so a closed form stops
        ' reacting to lock changes.
        AddHandler UnLocked, AddressOf UnlockScreen

        'Load Text and icons acording to language and skin
        LoadText()

        'Load colors from settings
        LoadColors()

        'Fill toolbar by calling the toolbar top loader
        'depending on used type
        FillToolBar(Me.tbarMain, ToolBarType)

        'Fill Data
        LoadData()

        'Move focus to first Item textbox - decreasing time for
        'the SIP because it has to be called not earlier than
        'focus is changed:))
        dtvItem.Items("dtvtxtField00").SetFocus()

        'restore OldCursor
        Cursor.Current = System.Windows.Forms.Cursors.Default

    End Sub

    ''' <summary>
    ''' Hides the item panel while the program is locked; UnlockScreen reverses it. Any exception,
    ''' for example from a control already gone, is swallowed.
    ''' </summary>
    Private Sub LockScreen()
        'hide pnlItem by setting is visible to false
        Try
            pnlItem.Visible = False
        Catch ex As Exception

        End Try

    End Sub

    Private Sub UnlockScreen()
        'make pnlItem visible by setting it to true
        Try
            pnlItem.Visible = True
        Catch ex As Exception

        End Try
    End Sub

#Region " Form Loading "

    ''' <summary>
    ''' Applies the shared working colors; the caption panel uses the menu color, everything else
    ''' the background color.
    ''' </summary>
    Private Sub LoadColors()

        '-------- Load colors from settings
        BackColor = wkBackColor
        pnlCaption.BackColor = wkMenuColor
        pnlItem.BackColor = wkBackColor
        dtvItem.BackColor = wkBackColor

    End Sub

    Private Sub LoadText()

        ' Each caption is looked up by a fixed message key, so renaming a key here requires the
        ' same key in the language data.
        Dim intLp As int_pW_LanguageText = intLT
        With dtvItem
            .Items("dtvlnkCategory").Label = intLp.getMessage("dtvItemlnkCategory")
            .Items("dtvlnkCard").Label = intLp.getMessage("dtvItemlnkCard")
        End With
        mitCopy.Text = intLp.getMessage("mitCopy")
        mitCut.Text = intLp.getMessage("mitCut")
        mitPaste.Text = intLp.getMessage("mitPaste")
        mitSelectAll.Text = intLp.getMessage("mitSelectAll")
        mitPWGen.Text = intLp.getMessage("mitPWGen")
        intLp = Nothing

    End Sub

#End Region

#Region " Loading Item Data "

    ''' <summary>
    ''' Rebuilds the card fields in dtvItem and returns the card's FieldCount. Items 0 to 2 are
    ''' fixed and never touched; from index 3 on, the existing texts are saved, the items are
    ''' removed, and new text boxes are added according to the card row. Saved text is reassigned by
    ''' position, so the value in old field 2 lands in new field 2 even if its type or label
    ''' changed. strFormerText has 20 slots, indices 0 to 19.
    ''' </summary>
    Private Function AddFields(ByVal Card As String) As Integer

        '-------- Add textbox & clean up formerly added textboxes
        'Keep the text of the previously loaded fields
        Dim strFormerText(19) As String

        'Get viewsource of available xml data
        Dim dv_cards As New DataView(clsSettings.CardsGetList())

        'Select by given cardname, fall back to the standard card
        dv_cards.RowFilter = "Name = '" & Card.Replace("'", "''") & "'"
        ' Apostrophes are doubled so the filter stays a valid expression, e.g. O'Neil becomes
        ' 'O''Neil'. If no card has that name, the localized standard card is used; the code below
        ' reads row 0 and so requires one of the two filters to match.
        If dv_cards.Count = 0 Then dv_cards.RowFilter = "Name = '" & intLT.getMessage("lblStandard").Replace("'", "''") & "'"

        With Me.dtvItem

            'Hide while the fields are rebuilt
            .Visible = False

            'Get Datafrom textboxes. we have 3 to N
            'We start at 3 to avoid the effort of translating categories
            For i As Integer = 3 To .Items.Count - 1
                ' Example: with 8 items, indices 3 to 7 are copied into strFormerText(0) to (4).
                strFormerText(i - 3) = .Items(i).Text
            Next

            'remove old textboxes
            For i As Integer = 3 To .Items.Count - 1
                ' Always removing the last item avoids index shifting; the loop runs once per
                ' field item, so only the three fixed items remain.
                .Items.RemoveAt(.Items.Count - 1)
            Next

            'Add fields acording to the settings of choosen card
            For i As Integer = 0 To CInt(dv_cards.Item(0).Item("FieldCount")) - 1
                ' Column names are built with a two-digit suffix: i = 7 reads Type07 and Field07
                ' and names the box dtvtxtField07. A type value other than 0 to 4 adds no box for
                ' that index.
                Select Case dv_cards.Item(0).Item("Type" & i.ToString.PadLeft(2, "0"c))

                    Case 0
                        'Text, Single line
                        Dim itmSingleLine As New ItemTextBox
                        With itmSingleLine
                            .Height = 16
                            .MaxLength = 255
                            .LabelAlignment = HorizontalAlignment.Left
                            .LabelFont = New Font("Tahoma", 9, FontStyle.Regular)
                            .TextFont = New Font("Tahoma", 9, FontStyle.Regular)
                            .Name = "dtvtxtField" & i.ToString.PadLeft(2, "0"c)
                            .Label = CStr(dv_cards.Item(0).Item("Field" & i.ToString.PadLeft(2, "0"c)) & ":")
                            ' The label gets a trailing colon; Closing strips colons again when it
                            ' quotes the label in a message.
                            .Text = strFormerText(i)
                        End With
                        .Items.Add(itmSingleLine)

                    Case 1
                        '1 = Text, multi line
                        Dim itmMultiLine As New ItemTextBox
                        With itmMultiLine
                            .Height = 48
                            .MaxLength = 512
                            .ScrollBars = ScrollBars.Vertical
                            .LabelAlignment = HorizontalAlignment.Left
                            .LabelFont = New Font("Tahoma", 9, FontStyle.Regular)
                            .TextFont = New Font("Tahoma", 9, FontStyle.Regular)
                            .WordWrap = True
                            .MultiLine = True
                            .Name = "dtvtxtField" & i.ToString.PadLeft(2, "0"c)
                            .Label = CStr(dv_cards.Item(0).Item("Field" & i.ToString.PadLeft(2, "0"c)) & ":")
                            .Text = strFormerText(i)
                        End With
                        .Items.Add(itmMultiLine)

                    Case 2
                        'Passowrd
                        Dim itmPassword As New ItemTextBox
                        With itmPassword
                            .Height = 16
                            .MaxLength = 512
                            .LabelAlignment = HorizontalAlignment.Left
                            ' Password fields differ from single-line fields only in the italic
                            ' label font and the larger MaxLength.
                            .LabelFont = New Font("Tahoma", 9, FontStyle.Italic)
                            .TextFont = New Font("Tahoma", 9, FontStyle.Regular)
                            .Name = "dtvtxtField" & i.ToString.PadLeft(2, "0"c)
                            .Label = CStr(dv_cards.Item(0).Item("Field" & i.ToString.PadLeft(2, "0"c)) & ":")
                            .Text = strFormerText(i)
                        End With
                        .Items.Add(itmPassword)

                    Case 3
                        ' URL
                        Dim itmURL As New ItemTextBox
                        With itmURL
                            .Height = 16
                            .MaxLength = 512
                            .LabelAlignment = HorizontalAlignment.Left
                            .LabelFont = New Font("Tahoma", 9, FontStyle.Underline)
                            .TextFont = New Font("Tahoma", 9, FontStyle.Regular)
                            .Name = "dtvtxtField" & i.ToString.PadLeft(2, "0"c)
                            .Label = CStr(dv_cards.Item(0).Item("Field" & i.ToString.PadLeft(2, "0"c)) & ":")
                            ' An empty URL field is pre-filled with the scheme; text carried over
                            ' from the previous card is kept unchanged.
                            If strFormerText(i) = "" Then
                                'We want "http" "falbeled" as default, because CE acyually
                                'dont know, what to do with a missing protokoll part
                                .Text = "http://"
                            Else
                                .Text = strFormerText(i)
                            End If
                        End With
                        .Items.Add(itmURL)

                    Case 4
                        'E-Mail
                        Dim itmMail As New ItemTextBox
                        With itmMail
                            .Height = 16
                            .MaxLength = 512
                            .LabelAlignment = HorizontalAlignment.Left
                            ' E-mail fields are marked only by a bold label; the text is not
                            ' validated.
                            .LabelFont = New Font("Tahoma", 9, FontStyle.Bold)
                            .TextFont = New Font("Tahoma", 9, FontStyle.Regular)
                            .Name = "dtvtxtField" & i.ToString.PadLeft(2, "0"c)
                            .Label = CStr(dv_cards.Item(0).Item("Field" & i.ToString.PadLeft(2, "0"c)) & ":")
                            .Text = strFormerText(i)
                        End With
                        .Items.Add(itmMail)
                End Select
            Next

            'Return the count of fields
            AddFields = CInt(dv_cards.Item(0).Item("FieldCount"))

            'Dispose dataview
            dv_cards.Dispose()

            'Show dtvItem to see clean changes
            .Visible = True

        End With

    End Function

    ''' <summary>
    ''' Populates the form for either mode. For a new item, the category link gets strCatID and its
    ''' name, and the card is the category's default. For an edit, the category, card and field
    ''' texts come from the stored record.
    ''' </summary>
    Private Sub LoadData()

        If bEdit = False Then

            'Loading Adding Item
            'Add caption
            lblItemCaption.Text = intLT.getMessage("lblItemCaption_New")

            'Load Category & Card
            'We get the category name and its default card
            dtvItem.Items("dtvlnkCategory").Tag = strCatID
            ' The card link's Text is passed ByRef to a property, so VB writes the category's
            ' default card back into it after the call; AddFields below then reads that card name.
            dtvItem.Items("dtvlnkCategory").Text = GetCategory(strCatID, dtvItem.Items("dtvlnkCard").Text)

            '-------- Add textbox
            'Add cardlayout 
            AddFields(dtvItem.Items("dtvlnkCard").Text)

            'Set "New Item" title to txtFeild00
            dtvItem.Items("dtvtxtField00").Text = intLT.getMessage("lblNewItem")
            ' Selecting the whole default title lets the first keystroke replace it, since Load
            ' focuses this box.
            Dim ttxtField00 As ItemTextBox = dtvItem.Items("dtvtxtField00")
            ttxtField00.SelectionStart = 0
            ttxtField00.SelectionLength = ttxtField00.Text.Length

        Else

            'Edit
            lblItemCaption.Text = intLT.getMessage("lblItemCaption_Edit")

            '-------- Load item by open datarow
            Dim drwItem As DataRow = clsSafe.ItemLoad(strEditID)

            '-------- Load category by getting id from item dataset
            dtvItem.Items("dtvlnkCategory").Tag = drwItem.Item("Category").ToString
            ' Passing Nothing discards the default card; in edit mode the card stored with the
            ' record is used instead.
            dtvItem.Items("dtvlnkCategory").Text = GetCategory(drwItem.Item("Category").ToString(), Nothing)

            '-------- Load data into textboxes
            'Get the card name and get the card settings
            dtvItem.Items("dtvlnkCard").Text = drwItem.Item("Card").ToString

            'Add the items to textboxes
            For i As Integer = 0 To AddFields(CType(drwItem.Item("Card"), String)) - 1
                ' AddFields returns the field count, so each created box dtvtxtFieldNN is filled
                ' from the record column FieldNN with the same number.
                dtvItem.Items("dtvtxtField" & (i).ToString.PadLeft(2, "0"c)).Text = drwItem.Item("Field" & (i).ToString.PadLeft(2, "0"c)).ToString

            Next

        End If

    End Sub
#End Region

   
#Region " Loading AutoSuggest items "

    ''' <summary>
    ''' Looks up the category by GUID and returns its name, and it also returns the category's
    ''' default card name through DefaultCard. It expects a matching row and reads row 0 of the
    ''' filtered view.
    ''' </summary>
    Private Function GetCategory(ByVal ID As String, ByRef DefaultCard As String) As String

        Dim dv_categories As New DataView(clsSafe.CategoryList())

        'Gets the category string,
        'Return defaultcard for new item and setup item data
        Dim dv_cards As New DataView(clsSettings.CardsGetList())

        '-------- Get Category
        'Select by ID
        dv_categories.RowFilter = "GUID = '" & ID & "'"

        'Get Card
        DefaultCard = CType(dv_categories.Item(0).Item("CardDefault"), String)
        dv_cards.RowFilter = "Name = '" & DefaultCard.Replace("'", "''") & "'"

        'Return category
        GetCategory = CType(dv_categories.Item(0).Item("Name"), String)

        'Dispose dataview
        dv_cards.Dispose()
        dv_categories.Dispose()

    End Function

#End Region

#End Region

#Region " ToolBar "

    Private Sub tbarMain_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbarMain.ButtonClick

        ' Buttons are told apart by image index, so changing the toolbar images changes which
        ' action a button triggers.
        Select Case e.Button.ImageIndex
            Case 5
                '-------- Cancel & return
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Case 6
                '-------- Save & return
                Me.DialogResult = Windows.Forms.DialogResult.OK
            Case 0
                '-------- Show Help
                'Show hint and change cursor
                Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                SoundHint(SOUNDTYPE.MENUOPEN)
                If clsSafe.SAFE Then
                    ' When clsSafe.SAFE is set, help is shown with the lock toolbar and the extra
                    ' lock help entry.
                    ShowHelp(Nothing, frmLogIn.limgSmall, TBARTYPE.BACKADDHELPLOCK, "lblHelpCaption", New String() {"Help_Item1", "Help_Item2", "Help_Item3", "Help_Item4", "Help_Item5", "Help_cmdCancel", "Help_cmdOK", "Help_cmdHelp", "Help_cmdLock"}, False, False)
                Else
                    ShowHelp(Nothing, frmLogIn.limgSmall, TBARTYPE.BACKADDHELP, "lblHelpCaption", New String() {"Help_Item1", "Help_Item2", "Help_Item3", "Help_Item4", "Help_Item5", "Help_cmdCancel", "Help_cmdOK", "Help_cmdHelp"}, False, False)
                End If

                ' Clears the pushed state of the third toolbar button once the help dialog
                ' returns.
                tbarMain.Buttons(2).Pushed = False

            Case 2
                '-------- Lock Config
                Lock()

        End Select

    End Sub

#End Region

#Region " DetailView "

    '-------- Switch to showSIP
    Private Sub dtvItem_ItemGotFocus(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvItem.ItemGotFocus
        ' Enabling the input panel raises sipMain.EnabledChanged, which shrinks dtvItem so the
        ' focused field stays above the panel.
        If sipMain.Enabled = False Then
            sipMain.Enabled = True
        End If
    End Sub

    Private Sub dtvItem_ItemLostFocus(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvItem.ItemLostFocus

    End Sub

    '-------- Change Category
    Private Sub dtvItem_ItemClick(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvItem.ItemClick

        ' Only the two link items react to clicks; clicks on field text boxes fall through.
        Select Case e.Name
            Case "dtvlnkCategory"
                '-------- Show choices in category list
                Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

                If clsSafe.SAFE = True Then
                    ' When clsSafe.SAFE is set, the chooser also gets a lock button.
                    frmChoice = New frm_Choice(TBARTYPE.BACKADDHELPLOCK, frm_Choice.CHOICETYPE.Category, True)
                Else
                    frmChoice = New frm_Choice(TBARTYPE.BACKADDHELP, frm_Choice.CHOICETYPE.Category, True)
                End If

                ' Only a Yes result applies the choice; any other result leaves the category
                ' unchanged.
                If frmChoice.ShowDialog() = Windows.Forms.DialogResult.Yes Then

                    '-------- Get the new category
                    dtvItem.Items("dtvlnkCategory").Text = frmChoice.strID
                    ' The visible text takes the chosen name, and Tag takes the GUID that Closing
                    ' passes to ItemAdd or ItemEdit.
                    dtvItem.Items("dtvlnkCategory").Tag = frmChoice.strGUID

                    'Set scus to first fiel or else....
                    dtvItem.Items("dtvtxtField00").SetFocus()

                End If

                'Dispose Frm_CH1
                frmChoice.Dispose()

            Case "dtvlnkCard"
                '-------- Show choices in card list
                Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

                If clsSafe.SAFE = True Then
                    frmChoice = New frm_Choice(TBARTYPE.BACKADDHELPLOCK, frm_Choice.CHOICETYPE.Card, True)
                Else
                    frmChoice = New frm_Choice(TBARTYPE.BACKADDHELP, frm_Choice.CHOICETYPE.Card, True)
                End If

                ' A new card rebuilds the fields through AddFields, and text typed so far moves to
                ' the new fields by position.
                If frmChoice.ShowDialog() = Windows.Forms.DialogResult.Yes Then

                    '-------- Get the new card
                    dtvItem.Items("dtvlnkCard").Text = frmChoice.strID

                    '-------- Change Item Card
                    AddFields(dtvItem.Items("dtvlnkCard").Text)

                    'Set scus to first fiel or else....
                    dtvItem.Items("dtvtxtField00").SetFocus()


                End If

                'Dispose Frm_CH1
                frmChoice.Dispose()

        End Select

    End Sub

    '-------- Lock #2 - Codes
    Private Sub frm_Item_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' The lock events are Shared: a window that is gone lets go of them.
        RemoveHandler Locked, AddressOf LockScreen
        RemoveHandler UnLocked, AddressOf UnlockScreen
    End Sub

    Private Sub frm_Item_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        'Cancel if user wants to return to previous form
        'Allow return only is fields are filed corectly
        'Cancel is something is wrong with assigned items

        'Cancel closing from this form, ff Currently locked
        If clsSafe.LOCKED = True Then
            SoundHint(SOUNDTYPE.DISABLED)
            e.Cancel = True
            Exit Sub
        End If

        'Add action only when the Form not canceled
        If Me.DialogResult = Windows.Forms.DialogResult.Cancel Then

        ElseIf dtvItem.Items("dtvtxtField00").Text = "" Then
            'Notify user amd cancel return if feild00( title) is empty
            MessageBox.Show(String.Format(intLT.getMessage("msgInf_EnterValueFor"), dtvItem.Items("dtvtxtField00").Label).Replace(":", ""), intLT.getMessage("msgCapt_Notice"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            ' Keeping the form open with the focus on the title lets the user fill it in and press
            ' OK again.
            e.Cancel = True
            dtvItem.Items("dtvtxtField00").SetFocus()
            Exit Sub
        Else

            Dim strItemArray() As String
            Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            
            '-------- Set strItem()
            ReDim strItemArray((dtvItem.Items.Count - 3) - 1)
            For i As Integer = 0 To (strItemArray.Length - 1)
                strItemArray(i) = dtvItem.Items("dtvtxtField" & i.ToString.PadLeft(2, "0"c)).Text
            Next

            'Handle Eintrag bearbeiten and hinzufügen
            Select Case bEdit
                Case False
                    'Add record at the selected category
                    'call saveAdd
                    If clsSafe.ItemAdd(dtvItem.Items("dtvlnkCategory").Tag.ToString(), dtvItem.Items("dtvlnkCard").Text, strItemArray) = False Then
                        MessageBox.Show(intLT.getMessage("msgErr_TryAgain"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                        e.Cancel = True
                        dtvItem.Items("dtvtxtField00").SetFocus()
                    End If

                Case True
                    'Record a changeed item Edit record at editID
                    'call clsSafe.Edit

                    If clsSafe.ItemEdit(strEditID, dtvItem.Items("dtvlnkCategory").Tag.ToString, dtvItem.Items("dtvlnkCard").Text, strItemArray) = False Then
                        MessageBox.Show(intLT.getMessage("msgErr_TryAgain"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                        e.Cancel = True
                        dtvItem.Items("dtvtxtField00").SetFocus()
                    End If
   
            End Select

            'Restore Oldcursor
            Cursor.Current = System.Windows.Forms.Cursors.Default
        End If

        'Always hide SIP on return
        If sipMain.Enabled = True Then
            sipMain.Enabled = False
        End If
    End Sub

#End Region

#Region " ContextMenu "

    Private Sub mitCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mitCopy.Click

        ' The cast assumes a text box is selected; mnuCtx_Popup disables this entry otherwise.
        Dim txt As ItemTextBox = dtvItem.SelectedItem
        OpenNETCF.Windows.Forms.Clipboard.SetClipboardText(txt.SelectedText)

    End Sub

    Private Sub mitCut_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mitCut.Click

        Dim txt As ItemTextBox = dtvItem.SelectedItem
        OpenNETCF.Windows.Forms.Clipboard.SetClipboardText(txt.SelectedText)
        txt.SelectedText = ""

    End Sub

    Private Sub mitPaste_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mitPaste.Click

        Dim txt As ItemTextBox = dtvItem.SelectedItem
        ' The text goes in at the caret, in place of the selection.
        If txt.SelectionLength > 0 Then
            ' Replaces the selection with the clipboard text, e.g. abcdef with start 2, length 2
            ' and clipboard XY: Remove gives abef, and Insert at 2 gives abXYef.
            dtvItem.SelectedItem.Text = dtvItem.SelectedItem.Text.Remove(txt.SelectionStart, txt.SelectionLength).Insert(txt.SelectionStart, OpenNETCF.Windows.Forms.Clipboard.GetClipboardText)
        Else
            ' With no selection, the text is inserted at the caret position.
            dtvItem.SelectedItem.Text = dtvItem.SelectedItem.Text.Insert(txt.SelectionStart, OpenNETCF.Windows.Forms.Clipboard.GetClipboardText)
        End If


    End Sub

    Private Sub mitSelectAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mitSelectAll.Click
        'Sets the selectionStart and length to complete text

        Dim txt As ItemTextBox = dtvItem.SelectedItem
        txt.SelectionStart = 0
        txt.SelectionLength = txt.Text.Length

    End Sub

    Private Sub mnuCtx_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCtx.Popup

        ' Copy, cut, paste and select all cast the selected item to ItemTextBox; with nothing
        ' selected, or a link (category, card) selected, every entry is disabled.
        If dtvItem.SelectedItem Is Nothing OrElse Not TypeOf dtvItem.SelectedItem Is ItemTextBox Then
            mitCopy.Enabled = False
            mitCut.Enabled = False
            mitPaste.Enabled = False
            mitSelectAll.Enabled = False
            mitPWGen.Enabled = False

            Exit Sub
        End If

        ' Copy and cut need selected text; select all is also enabled in this branch.
        If CType(dtvItem.SelectedItem, ItemTextBox).SelectedText <> Nothing Then
            mitCopy.Enabled = True
            mitCut.Enabled = True
            mitSelectAll.Enabled = True
        Else
            mitCopy.Enabled = False
            mitCut.Enabled = False

            ' Without a selection, select all is enabled only when the box holds some text.
            If CType(dtvItem.SelectedItem, ItemTextBox).Text <> "" Then
                mitSelectAll.Enabled = True
            Else
                mitSelectAll.Enabled = False
            End If
        End If

        Try
            ' Paste is enabled only when the clipboard holds non-empty text; if reading the
            ' clipboard throws, paste stays disabled.
            If OpenNETCF.Windows.Forms.Clipboard.GetClipboardText <> "" Then
                mitPaste.Enabled = True
            Else
                mitPaste.Enabled = False
            End If
        Catch ex As Exception
            mitPaste.Enabled = False
        End Try
        ' The generator entry is available for any selected text box, whatever its field type.
        mitPWGen.Enabled = True

    End Sub

    ''' <summary>
    ''' Opens the password generator modally and writes a non-empty result into the text box that
    ''' was selected when the menu was used.
    ''' </summary>
    Private Sub mitPWGen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mitPWGen.Click

        'Load Password Generator
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        If clsSafe.SAFE = True Then
            frmPWGen = New frm_PWGen(TBARTYPE.BACKHELPLOCK)
        Else
            frmPWGen = New frm_PWGen(TBARTYPE.BACKHELP)
        End If

        ' The selection is saved before the dialog and restored afterwards, so the password goes
        ' into the field the menu was opened on.
        Dim itmSelect As Resco.Controls.Item = dtvItem.SelectedItem
        frmPWGen.ShowDialog()
        dtvItem.SelectedItem = itmSelect

        ' An empty generated password leaves the field text unchanged.
        If frmPWGen.strGeneratedPassword <> "" Then dtvItem.SelectedItem.Text = frmPWGen.strGeneratedPassword

        'Destroy password generator
        frmPWGen.Dispose()

    End Sub

    ''' <summary>
    ''' Ctrl shortcuts for select all, copy, cut and paste on the selected item, which is cast to a
    ''' text box. Copy and cut act only when text is selected, and they mark the key as handled only
    ''' then.
    ''' </summary>
    Private Sub dtvItem_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dtvItem.KeyDown

        If dtvItem.SelectedItem Is Nothing Then Exit Sub

        If e.Control = True Then
            Select Case e.KeyCode
                Case Keys.A
                    CType(dtvItem.SelectedItem, ItemTextBox).SelectionStart = 0
                    CType(dtvItem.SelectedItem, ItemTextBox).SelectionLength = CType(dtvItem.SelectedItem, ItemTextBox).Text.Length
                    e.Handled = True
                Case Keys.C
                    If CType(dtvItem.SelectedItem, ItemTextBox).SelectedText <> Nothing Then
                        OpenNETCF.Windows.Forms.Clipboard.SetClipboardText(CType(dtvItem.SelectedItem, ItemTextBox).SelectedText)
                        e.Handled = True
                    End If
                Case Keys.X
                    If CType(dtvItem.SelectedItem, ItemTextBox).SelectedText <> Nothing Then
                        OpenNETCF.Windows.Forms.Clipboard.SetClipboardText(CType(dtvItem.SelectedItem, ItemTextBox).SelectedText)
                        CType(dtvItem.SelectedItem, ItemTextBox).SelectedText = ""
                        e.Handled = True
                    End If
                Case Keys.V

                    Try
                        If OpenNETCF.Windows.Forms.Clipboard.GetClipboardText <> "" Then
                            ' With a selection, the clipboard text is inserted at the selection
                            ' start. Without one, it is appended at the end of the text.
                            If CType(dtvItem.SelectedItem, ItemTextBox).SelectionLength > 0 Then
                                dtvItem.SelectedItem.Text = dtvItem.SelectedItem.Text.Insert(CType(dtvItem.SelectedItem, ItemTextBox).SelectionStart, OpenNETCF.Windows.Forms.Clipboard.GetClipboardText)
                            Else
                                dtvItem.SelectedItem.Text += OpenNETCF.Windows.Forms.Clipboard.GetClipboardText
                            End If
                        End If
                    Catch ex As Exception
                    End Try

                    ' Ctrl+V is marked as handled whether or not anything was pasted.
                    e.Handled = True

            End Select
        End If
    End Sub

#End Region

#Region " Resize Handling "

    Private Sub frm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        ' The ratio Height / Width picks the layout: 240 x 320 (portrait) gives 1.33 → portrait,
        ' 320 x 240 gives exactly 0.75 → landscape, and 240 wide by 188 high gives 0.78 → square.
        If Me.Height / Me.Width > 0.75 And Me.Height / Me.Width < 1.0 Then
            'Aspect verhältniss is 3:4
            swtScreen = screenTypeEnum.square
            doResize()
        ElseIf Me.Height / Me.Width >= 1.0 Then
            'screen is PORTRAIT
            swtScreen = screenTypeEnum.portrait
            doResize()
        Else
            'screen is LANDSCAPE
            swtScreen = screenTypeEnum.landscape
            doResize()
        End If

    End Sub

    ''' <summary>
    ''' Lays out the panels for the current swtScreen with fixed pixel sizes. In the square and
    ''' landscape layouts, dtvItem is shortened from 152 to 72 pixels while the input panel is up.
    ''' </summary>
    Public Sub doResize()

        Select Case swtScreen
            Case screenTypeEnum.square
                pnlItem.Bounds = New Drawing.Rectangle(0, 0, 240, 188)
                pnlCaption.Bounds = New Drawing.Rectangle(0, 2, 240, 32)
                lblItemCaption.Bounds = New Drawing.Rectangle(2, 8, 236, 20)
                dtvItem.Bounds = New Drawing.Rectangle(0, 36, 240, 152)

                If sipMain.Enabled Then
                    dtvItem.Bounds = New Drawing.Rectangle(0, 36, 240, 72)
                Else
                    dtvItem.Bounds = New Drawing.Rectangle(0, 36, 240, 152)
                End If

            Case screenTypeEnum.portrait
                pnlItem.Bounds = New Drawing.Rectangle(0, 0, 240, 270)
                pnlCaption.Bounds = New Drawing.Rectangle(0, 2, 240, 32)
                lblItemCaption.Bounds = New Drawing.Rectangle(2, 8, 236, 20)
                ' The portrait height here is the same with or without the input panel;
                ' sipMain_EnabledChanged sets 152 or 234 when the panel changes.
                dtvItem.Bounds = New Drawing.Rectangle(0, 36, 240, 152)

            Case screenTypeEnum.landscape
                'Resize tabheading and detailviews
                pnlItem.Bounds = New Drawing.Rectangle(0, 0, 320, 188)
                pnlCaption.Bounds = New Drawing.Rectangle(0, 2, 320, 32)
                lblItemCaption.Bounds = New Drawing.Rectangle(2, 8, 316, 20)

                If sipMain.Enabled Then
                    dtvItem.Bounds = New Drawing.Rectangle(0, 36, 320, 72)
                Else
                    dtvItem.Bounds = New Drawing.Rectangle(0, 36, 320, 152)
                End If

        End Select

    End Sub
 
    ''' <summary>
    ''' Adjusts only the height of dtvItem when the input panel appears or disappears, using the
    ''' layout last chosen in frm_Resize. Errors while setting the bounds are ignored.
    ''' </summary>
    Private Sub sipMain_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles sipMain.EnabledChanged

        '-------- Retrieval of  workingarea follows better with PINVOKE
        Try
            Select Case swtScreen
                Case screenTypeEnum.square
                    If sipMain.Enabled Then
                        dtvItem.Bounds = New Drawing.Rectangle(0, 36, 240, 72)
                    Else
                        dtvItem.Bounds = New Drawing.Rectangle(0, 36, 240, 152)
                    End If

                Case screenTypeEnum.portrait
                    If sipMain.Enabled Then
                        ' In portrait the list shrinks from 234 to 152 pixels when the panel is
                        ' shown; the other layouts shrink it from 152 to 72.
                        dtvItem.Bounds = New Drawing.Rectangle(0, 36, 240, 152)
                    Else
                        dtvItem.Bounds = New Drawing.Rectangle(0, 36, 240, 234)
                    End If

                Case screenTypeEnum.landscape
                    If sipMain.Enabled Then
                        dtvItem.Bounds = New Drawing.Rectangle(0, 36, 320, 72)
                    Else
                        dtvItem.Bounds = New Drawing.Rectangle(0, 36, 320, 152)
                    End If

            End Select
        Catch ex As Exception
        End Try

    End Sub

#End Region 'Resize Handling 

End Class
