Imports Resco.Controls

Partial Public Class frm_Cards

#Region "region: global variables"

    ''' <summary>
    ''' Toolbar set passed to FillToolBar when the form loads. The help branch picks its own set
    ''' from clsSafe.SAFE and does not read this value.
    ''' </summary>
    Private ToolBarType As TBARTYPE
    ''' <summary>
    ''' Name the card had when the form opened. LoadData uses it to fetch the row, Closing passes it
    ''' to CardsEditCard as the key, and it is compared ignoring case so that a rename that only
    ''' changes case skips the duplicate check.
    ''' </summary>
    Private strCardName As String = ""
    ''' <summary>
    ''' Set once in the constructor. It chooses the caption, how LoadData fills the arrays, whether
    ''' the duplicate check always runs, and whether Closing calls CardsAddCard or CardsEditCard.
    ''' </summary>
    Private bEdit As Boolean = False
    ''' <summary>
    ''' True only while LoadData sets the count combo. This stops dtvCards_ItemChanged from calling
    ''' AddFields there, because LoadData calls AddFields itself right afterwards with the same
    ''' count.
    ''' </summary>
    Private bLoading As Boolean = False

    ''' <summary>
    ''' A new dialog is built on each tap of the icon link and disposed as soon as ShowDialog
    ''' returns.
    ''' </summary>
    Private frmIcons As frm_Icons
    ''' <summary>
    ''' An empty string means the card has no icon. ShowCardIcon then shows the localized none text
    ''' instead, and the value is saved as it is.
    ''' </summary>
    Private strIcon As String = ""
    ''' <summary>
    ''' Field count stored on the card when the form opened, or 1 for a new card. It is clamped to
    ''' 1..20 to preselect the count combo and is handed to CardsEditCard next to the new arrays,
    ''' whose length is the new count.
    ''' </summary>
    Private intOldFieldCount As Integer = 0

    ' Labels and types of all 20 fields. Fields beyond the chosen count keep their values, so
    ' lowering and raising the count again gives them back.
    Private strFieldNames(19) As String
    ''' <summary>
    ''' Each entry is an index into the type combo, 0 to 4. ReadFields stores at least 0, so a combo
    ''' with no selection is kept as type 0.
    ''' </summary>
    Private intFieldTypes(19) As Integer

    ' Name, icon, field count and a spacer come first; then a text box and a type combo per field.
    Private Const intFixedItems As Integer = 4

#End Region

#Region "region: constructor"

    ''' <summary>
    ''' Parameterless constructor. It only builds the designer controls, and the other constructor
    ''' chains to it.
    ''' </summary>
    Public Sub New()

        InitializeComponent()

    End Sub

    ''' <summary>
    ''' CardName "" makes a new card; a name edits that card.
    ''' </summary>
    Friend Sub New(ByVal ToolBarType As TBARTYPE, ByVal CardName As String)
        ' Chaining runs InitializeComponent, so the items that LoadText and LoadData look up by
        ' name exist before Load.
        Me.New()

        Me.ToolBarType = ToolBarType
        strCardName = CardName
        ' For example, CardName "" gives bEdit False (a new card), and CardName "Bank" gives True.
        bEdit = (CardName <> "")

    End Sub

#End Region

#Region "region: load and setup data"

    ''' <summary>
    ''' The order matters. LoadText fills the count combo with 1..20 before LoadData sets its
    ''' SelectedIndex, and LoadData builds the field items before the name item gets focus.
    ''' </summary>
    Private Sub frm_Cards_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Cursor.Current = Cursors.WaitCursor

        ' While the program is locked these handlers hide the card panel and show it again
        ' afterwards. Disposed removes them.
        AddHandler Locked, AddressOf LockScreen
        AddHandler UnLocked, AddressOf UnlockScreen

        Call LoadText()
        Call LoadColors()
        Call FillToolBar(tbarMain, ToolBarType)
        Call LoadData()

        ' For a new card LoadData has selected the whole default name, so the first key typed
        ' replaces it.
        Call dtvCards.Items("dtvtxtName").SetFocus()

        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Any exception while hiding the panel is caught and ignored.
    ''' </summary>
    Private Sub LockScreen()
        Try
            pnlCards.Visible = False
        Catch ex As Exception

        End Try
    End Sub

    Private Sub UnlockScreen()
        Try
            pnlCards.Visible = True
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Colors come from the program-wide wk values, so this form matches the others.
    ''' </summary>
    Private Sub LoadColors()
        Me.BackColor = wkBackColor
        pnlCaption.BackColor = wkMenuColor
        pnlCards.BackColor = wkBackColor
        dtvCards.BackColor = wkBackColor
    End Sub

    Private Sub LoadText()
        With intLT
            dtvCards.Items("dtvtxtName").Label = .getMessage("dtvCardstxtName")
            dtvCards.Items("dtvlnkIcon").Label = .getMessage("dtvCardslnkIcon")
            dtvCards.Items("dtvcbxFields").Label = .getMessage("dtvCardscbxFields")
        End With

        ' The entries are "1" to "20", so an entry's index is the field count minus one. For
        ' example, index 4 means 5 fields.
        For i As Integer = 1 To 20
            CType(dtvCards.Items("dtvcbxFields"), ItemComboBox).Add(i.ToString)
        Next
    End Sub

    ''' <summary>
    ''' Fills strFieldNames, intFieldTypes and intOldFieldCount, either with defaults for a new card
    ''' or from the stored row, then builds the field items to match.
    ''' </summary>
    Private Sub LoadData()

        If bEdit = False Then
            lblCardsCaption.Text = intLT.getMessage("lblCardsCaption_New")
            dtvCards.Items("dtvtxtName").Text = intLT.getMessage("lblNewCard")
            ' The whole default name is selected so that typing overwrites it.
            CType(dtvCards.Items("dtvtxtName"), ItemTextBox).SelectionStart = 0
            CType(dtvCards.Items("dtvtxtName"), ItemTextBox).SelectionLength = dtvCards.Items("dtvtxtName").Text.Length
            intOldFieldCount = 1
        Else
            lblCardsCaption.Text = intLT.getMessage("lblCardsCaption_Edit")
            ' The row has one column per field label and per type, named with a two-digit index.
            Dim rowCard As DataRow = clsSettings.CardsGetCard(strCardName)
            dtvCards.Items("dtvtxtName").Text = rowCard.Item("Name").ToString
            strIcon = rowCard.Item("Icon").ToString
            intOldFieldCount = CInt(rowCard.Item("FieldCount"))
            For i As Integer = 0 To 19
                ' The column name is padded to two digits, so i = 7 reads "Field07" and i = 12
                ' reads "Field12".
                strFieldNames(i) = rowCard.Item("Field" & i.ToString.PadLeft(2, "0"c)).ToString
                ' Val returns 0 for empty or non-numeric text, so a blank type column loads as 0
                ' (text). AddFields clamps any larger number to 4.
                intFieldTypes(i) = CInt(Val(rowCard.Item("Type" & i.ToString.PadLeft(2, "0"c)).ToString))
            Next
        End If

        ' Unused fields start with the same labels as the standard card.
        For i As Integer = 0 To 19
            ' Only empty labels get the default, so a stored label always wins. For example, an
            ' empty slot i = 2 gets the lblField text followed by " 3".
            If strFieldNames(i) = "" Then strFieldNames(i) = intLT.getMessage("lblField") & " " & (i + 1).ToString
        Next

        Call ShowCardIcon()

        bLoading = True
        ' The count is clamped to 1..20 and turned into an index. A stored 0 selects index 0 (one
        ' field), and a stored 25 selects index 19.
        CType(dtvCards.Items("dtvcbxFields"), ItemComboBox).SelectedIndex = Math.Min(Math.Max(intOldFieldCount, 1), 20) - 1
        bLoading = False
        ' This is the first rebuild, and only the fixed items exist yet. The ReadFields call
        ' inside AddFields therefore copies nothing and leaves the freshly loaded arrays intact.
        Call AddFields(Math.Min(Math.Max(intOldFieldCount, 1), 20))

    End Sub

    ''' <summary>
    ''' Shows either the icon name or the localized none text on the link item.
    ''' </summary>
    Private Sub ShowCardIcon()
        If strIcon = "" Then
            dtvCards.Items("dtvlnkIcon").Text = intLT.getMessage("lblNoneOfAvailableIcons")
        Else
            dtvCards.Items("dtvlnkIcon").Text = strIcon
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the field items after the fixed ones: per field a text box dtvtxtFieldNN for its
    ''' label and a combo dtvcbxTypeNN whose index is the stored type (0 text, 1 note, 2 value,
    ''' 3 URL, 4 password).
    ''' </summary>
    Private Sub AddFields(ByVal Count As Integer)

        ' Saves what the user typed into the arrays before the items are removed. When the count
        ' drops from 5 to 3, labels 4 and 5 stay in the arrays and come back if the count returns
        ' to 5.
        Call ReadFields()

        With dtvCards

            ' The view stays hidden while items are removed and re-added, and is shown again when
            ' the loop ends.
            .Visible = False

            ' Removes items from the end until only intFixedItems remain. The name, icon, count
            ' and spacer items are never removed.
            While .Items.Count > intFixedItems
                .Items.RemoveAt(.Items.Count - 1)
            End While

            ' Items are appended in pairs, so field i has its text box at index 4 + 2i and its
            ' combo at 5 + 2i. For example, field 2 sits at 8 and 9. ReadFields depends on this
            ' layout.
            For i As Integer = 0 To Count - 1

                Dim itmName As New ItemTextBox
                With itmName
                    .MaxLength = 64
                    .LabelAlignment = HorizontalAlignment.Left
                    .LabelFont = New Font("Tahoma", 9, FontStyle.Bold)
                    .TextFont = New Font("Tahoma", 9, FontStyle.Regular)
                    ' Closing uses this two-digit name (dtvtxtField00 to dtvtxtField19) to focus a
                    ' field whose label is empty.
                    .Name = "dtvtxtField" & i.ToString.PadLeft(2, "0"c)
                    ' The visible label counts from 1, while the item name counts from 00.
                    .Label = intLT.getMessage("lblField") & " " & (i + 1).ToString
                    .Text = strFieldNames(i)
                End With
                .Items.Add(itmName)

                Dim itmType As New ItemComboBox
                With itmType
                    .DropDownStyle = RescoComboBoxStyle.DropDownList
                    .LabelAlignment = HorizontalAlignment.Left
                    .LabelFont = New Font("Tahoma", 9, FontStyle.Regular)
                    .TextFont = New Font("Tahoma", 9, FontStyle.Regular)
                    .Name = "dtvcbxType" & i.ToString.PadLeft(2, "0"c)
                    .Label = intLT.getMessage("dtvCardscbxType")
                    ' The order of these five entries is the stored type number, so it must stay
                    ' in step with saved cards.
                    .Add(intLT.getMessage("dtvCardscbxType_Text"))
                    .Add(intLT.getMessage("dtvCardscbxType_Note"))
                    .Add(intLT.getMessage("dtvCardscbxType_Value"))
                    .Add(intLT.getMessage("dtvCardscbxType_URL"))
                    .Add(intLT.getMessage("dtvCardscbxType_Password"))
                    ' An out-of-range stored type is clamped. For example, -1 selects index 0 and
                    ' 9 selects index 4.
                    .SelectedIndex = Math.Min(Math.Max(intFieldTypes(i), 0), 4)
                End With
                .Items.Add(itmType)

            Next

            .Visible = True

        End With

    End Sub

    ''' <summary>
    ''' Copies the labels and types shown in the view back into the arrays.
    ''' </summary>
    Private Sub ReadFields()
        ' Walks the field pairs only. With 3 fields the view has 10 items, so i takes 4, 6 and 8,
        ' which map to fields 0, 1 and 2. Array slots beyond the shown count are left as they are.
        For i As Integer = intFixedItems To dtvCards.Items.Count - 2 Step 2
            Dim intField As Integer = (i - intFixedItems) \ 2
            strFieldNames(intField) = dtvCards.Items(i).Text
            ' A combo with no selection returns -1, which is stored as 0.
            intFieldTypes(intField) = Math.Max(CType(dtvCards.Items(i + 1), ItemComboBox).SelectedIndex, 0)
        Next
    End Sub

#End Region

#Region "region: toolbar routines"

    ''' <summary>
    ''' Buttons are told apart by ImageIndex. Setting DialogResult closes the modal form, and
    ''' Closing then saves unless the result is Cancel.
    ''' </summary>
    Private Sub tbarMain_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbarMain.ButtonClick
        Select Case e.Button.ImageIndex
            Case 5
                ' CANCEL
                Me.DialogResult = Windows.Forms.DialogResult.Cancel

            Case 6
                ' OK
                Me.DialogResult = Windows.Forms.DialogResult.OK

            Case 0
                ' HELP
                Cursor.Current = Cursors.WaitCursor
                Call SoundHint(SOUNDTYPE.MENUOPEN)

                ' The help toolbar includes the lock button only when clsSafe.SAFE is set.
                If clsSafe.SAFE = True Then
                    ShowHelp(Nothing, frmLogIn.limgSmall, TBARTYPE.CANCELOKHELPLOCK, "lblHelpCaption", New String() {"Help_Cards1", "Help_Cards2", "Help_Cards3", "Help_cmdCancel", "Help_cmdOK", "Help_cmdHelp", "Help_cmdLock"}, False, False)
                Else
                    ShowHelp(Nothing, frmLogIn.limgSmall, TBARTYPE.CANCELOKHELP, "lblHelpCaption", New String() {"Help_Cards1", "Help_Cards2", "Help_Cards3", "Help_cmdCancel", "Help_cmdOK", "Help_cmdHelp"}, False, False)
                End If

                ' After ShowHelp returns, the button at toolbar position 2 is set back to not
                ' pushed.
                tbarMain.Buttons(2).Pushed = False

            ' Lock raises the lock that hides this panel through LockScreen. Closing refuses to
            ' close while clsSafe.LOCKED is set.
            Case 2
                ' LOCK
                Call Lock()

        End Select
    End Sub

#End Region

#Region "region: itemview functions"

    ''' <summary>
    ''' The input panel is switched on for text items only. Closing switches it off again.
    ''' </summary>
    Private Sub dtvCards_ItemGotFocus(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvCards.ItemGotFocus
        If TypeOf e.item Is ItemTextBox Then
            If sipMain.Enabled = False Then
                sipMain.Enabled = True
            End If
        End If
    End Sub

    Private Sub dtvCards_ItemChanged(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvCards.ItemChanged
        If TypeOf e.item Is ItemTextBox Then
            ' The first character typed is capitalised.
            If e.item.Text.Length = 1 Then
                ' The check is on the whole text length, so deleting a longer text down to one
                ' character capitalises that character too.
                e.item.Text = e.item.Text.ToUpper
            End If
        End If

        ' Changing the count rebuilds the field items with the new selection's index + 1. A
        ' selection of -1 is ignored.
        If e.Name = "dtvcbxFields" And bLoading = False Then
            If CType(e.item, ItemComboBox).SelectedIndex > -1 Then
                Call AddFields(CType(e.item, ItemComboBox).SelectedIndex + 1)
            End If
        End If
    End Sub

    Private Sub dtvCards_ItemClick(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvCards.ItemClick
        If e.Name = "dtvlnkIcon" Then

            Cursor.Current = Cursors.WaitCursor

            If clsSafe.SAFE = True Then
                ' The icon dialog gets the current icon, plus a lock button on its toolbar when
                ' clsSafe.SAFE is set.
                frmIcons = New frm_Icons(TBARTYPE.BACKHELPLOCK, strIcon)
            Else
                frmIcons = New frm_Icons(TBARTYPE.BACKHELP, strIcon)
            End If

            ' frm_Icons closes with OK on every tap and on Back; strIconName is "" for none.
            If frmIcons.ShowDialog = Windows.Forms.DialogResult.OK Then
                strIcon = frmIcons.strIconName
            End If
            ' The dialog is released right away. The next tap creates a fresh one.
            frmIcons.Dispose()

            ' Refreshes the link text whether or not the icon changed.
            Call ShowCardIcon()
        End If
    End Sub

#End Region

#Region "region: save card"

    Private Sub frm_Cards_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' The lock events are Shared: a window that is gone lets go of them.
        RemoveHandler Locked, AddressOf LockScreen
        RemoveHandler UnLocked, AddressOf UnlockScreen
    End Sub

    ''' <summary>
    ''' Each check that fails sets e.Cancel, shows a message and focuses the item to correct, so the
    ''' form stays open. The checks run in order: locked, empty name, duplicate name, empty field
    ''' label, then the save itself.
    ''' </summary>
    Private Sub frm_Cards_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' While the program is locked even Cancel is refused, so the form cannot close at all.
        If clsSafe.LOCKED = True Then
            SoundHint(SOUNDTYPE.DISABLED)
            e.Cancel = True
            Return
        End If

        ' Any result other than Cancel saves the card, not only OK.
        If Me.DialogResult <> Windows.Forms.DialogResult.Cancel Then

            Dim strName As String = dtvCards.Items("dtvtxtName").Text

            If strName = "" Then
                MessageBox.Show(intLT.getMessage("msgInf_NoCardName"), intLT.getMessage("msgCapt_Notice"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                e.Cancel = True
                dtvCards.Items("dtvtxtName").SetFocus()
                Return
            End If

            ' CardsAddCard reports a duplicate name as success without saving, and CardsGetCard
            ' falls back to the standard card, so the name is looked up in the list.
            If bEdit = False OrElse String.Compare(strName, strCardName, True) <> 0 Then
                ' Builds a view over the card list, filtered by the new name. The lookup runs for
                ' every new card, and for an edit only when the name changed other than in case.
                Dim dvCards As New DataView(clsSettings.CardsGetList())
                ' Single quotes are doubled so the filter expression stays valid. For example,
                ' O'Neil becomes 'O''Neil'.
                dvCards.RowFilter = "Name = '" & strName.Replace("'", "''") & "'"
                If dvCards.Count > 0 Then
                    ' The view is disposed on both the duplicate path and the normal path.
                    dvCards.Dispose()
                    MessageBox.Show(intLT.getMessage("msgInf_CardExists"), intLT.getMessage("msgCapt_Notice"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    e.Cancel = True
                    dtvCards.Items("dtvtxtName").SetFocus()
                    Return
                End If
                dvCards.Dispose()
            End If

            ' Makes the arrays hold what the view currently shows before they are copied.
            Call ReadFields()
            ' The combo index gives the count. For example, index 2 means 3 fields, so the arrays
            ' below have indices 0 to 2.
            Dim intCount As Integer = CType(dtvCards.Items("dtvcbxFields"), ItemComboBox).SelectedIndex + 1
            ' The arrays are sized exactly to the count, so labels kept in slots beyond it are not
            ' saved.
            Dim strNames(intCount - 1) As String
            Dim intTypes(intCount - 1) As Integer
            For i As Integer = 0 To intCount - 1
                ' The first field with an empty label stops the save, and its text box is found by
                ' its two-digit name.
                If strFieldNames(i) = "" Then
                    MessageBox.Show(intLT.getMessage("msgInf_NoFieldName"), intLT.getMessage("msgCapt_Notice"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    e.Cancel = True
                    dtvCards.Items("dtvtxtField" & i.ToString.PadLeft(2, "0"c)).SetFocus()
                    Return
                End If
                strNames(i) = strFieldNames(i)
                intTypes(i) = intFieldTypes(i)
            Next

            Cursor.Current = Cursors.WaitCursor

            Dim bSaved As Boolean
            If bEdit = False Then
                bSaved = clsSettings.CardsAddCard(strName, strIcon, strNames, intTypes)
            Else
                ' An edit passes the old name and old field count, along with the possibly new
                ' name, icon and fields.
                bSaved = clsSettings.CardsEditCard(strCardName, intOldFieldCount, strName, strIcon, strNames, intTypes)
            End If

            Cursor.Current = Cursors.Default

            If bSaved = False Then
                MessageBox.Show(intLT.getMessage("msgErr_TryAgain"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                e.Cancel = True
                dtvCards.Items("dtvtxtName").SetFocus()
                Return
            End If

        End If

        ' Reached by every close that was not cancelled, including Cancel, so the input panel
        ' never stays on after the form closes.
        If sipMain.Enabled = True Then
            sipMain.Enabled = False
        End If

    End Sub

#End Region

#Region "region: sizing and the input panel"

    ''' <summary>
    ''' Classifies by the height-to-width ratio. For example, 240x320 gives 1.33 (portrait), 240x240
    ''' gives 1 (portrait), 188 high by 240 wide gives 0.78 (square), and 240 high by 320 wide gives
    ''' exactly 0.75 (landscape).
    ''' </summary>
    Private Sub frm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        If (Me.Height / Me.Width > 0.75 And Me.Height / Me.Width < 1) Then
            swtScreen = screenTypeEnum.square
        ElseIf (Me.Height / Me.Width >= 1) Then
            swtScreen = screenTypeEnum.portrait
        Else
            swtScreen = screenTypeEnum.landscape
        End If
        Call doResize()
    End Sub

    ''' <summary>
    ''' Applies the fixed layout for the class stored in swtScreen. sipMain_EnabledChanged later
    ''' resizes only the list.
    ''' </summary>
    Sub doResize()

        Select Case swtScreen
            Case screenTypeEnum.square
                pnlCards.Bounds = New Rectangle(0, 0, 240, 188)
                pnlCaption.Bounds = New Rectangle(0, 2, 240, 32)
                lblCardsCaption.Bounds = New Rectangle(2, 8, 236, 20)
                dtvCards.Bounds = New Rectangle(0, 36, 240, 152)

            Case screenTypeEnum.portrait
                pnlCards.Bounds = New Rectangle(0, 0, 240, 268)
                pnlCaption.Bounds = New Rectangle(0, 2, 240, 32)
                lblCardsCaption.Bounds = New Rectangle(2, 8, 236, 20)
                dtvCards.Bounds = New Rectangle(0, 36, 240, 152)

            Case screenTypeEnum.landscape
                pnlCards.Bounds = New Rectangle(0, 0, 320, 188)
                pnlCaption.Bounds = New Rectangle(0, 2, 320, 32)
                lblCardsCaption.Bounds = New Rectangle(2, 8, 306, 20)
                dtvCards.Bounds = New Rectangle(0, 36, 320, 70)

        End Select

    End Sub

    ''' <summary>
    ''' Shrinks the list while the input panel is on and gives the space back when it goes off. In
    ''' portrait, for example, the list is 152 high with the panel and 234 without. Any exception is
    ''' ignored.
    ''' </summary>
    Private Sub sipMain_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles sipMain.EnabledChanged
        Try
            Select Case swtScreen
                Case screenTypeEnum.square
                    If sipMain.Enabled = True Then
                        dtvCards.Bounds = New Rectangle(0, 36, 240, 70)
                    Else
                        dtvCards.Bounds = New Rectangle(0, 36, 240, 152)
                    End If

                Case screenTypeEnum.portrait
                    If sipMain.Enabled = True Then
                        dtvCards.Bounds = New Rectangle(0, 36, 240, 152)
                    Else
                        dtvCards.Bounds = New Rectangle(0, 36, 240, 234)
                    End If

                Case screenTypeEnum.landscape
                    If sipMain.Enabled = True Then
                        dtvCards.Bounds = New Rectangle(0, 36, 320, 70)
                    Else
                        dtvCards.Bounds = New Rectangle(0, 36, 320, 152)
                    End If

            End Select
        Catch ex As Exception

        End Try
    End Sub

#End Region

End Class
