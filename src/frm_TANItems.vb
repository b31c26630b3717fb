' A dialog that shows a table of TANs handed in by the caller and works in one of two modes,
' chosen by the UseTAN argument. In list mode the user can add a new TAN under a running TANID
' counter or edit an existing one, and rows already used are drawn as selected. In use mode the
' user picks an unused TAN, either by ID in a combo box or from a list cell. Its text goes to the
' clipboard, clsSafe.TANUseTAN records the use, and the table is fetched again through
' clsSafe.TANGetItems before LoadData rebuilds the list. Load sets texts, colours, the toolbar and
' which items are visible before it calls LoadData, and frm_Resize picks a screen shape that
' doResize then lays out.
Option Strict Off
Option Explicit On
Imports System.Data.SqlTypes

Partial Public Class frm_TANItems

    ''' <summary>
    ''' Toolbar kind passed to FillToolBar during Load; it decides which buttons
    ''' tbarMain_ButtonClick can receive.
    ''' </summary>
    Private ToolBarType As TBARTYPE
    ''' <summary>
    ''' Caption text, shown in lblTANItemsCaption by LoadText.
    ''' </summary>
    Dim strTANList As String
    ''' <summary>
    ''' The TAN table shown in the list. LoadData makes TANID its primary key so Rows.Find works. In
    ''' list mode rows are added and edited directly in it. After a use in use mode it is replaced
    ''' by the table that clsSafe.TANGetItems returns.
    ''' </summary>
    Friend dtblTANs As DataTable
    ''' <summary>
    ''' Set by clicking the edit cell of a template 0 row. While True, the next add updates the row
    ''' whose TANID is in the counter box instead of inserting a new one.
    ''' </summary>
    Dim bTANEdit As Boolean
    ''' <summary>
    ''' Mode flag from the constructor: True selects use mode, False selects list and edit mode.
    ''' </summary>
    Dim bTANUse As Boolean
    ''' <summary>
    ''' Only matters in use mode: True shows the ID combo box and gives the detail view the taller
    ''' layout in doResize.
    ''' </summary>
    Dim biTAN As Boolean
    ''' <summary>
    ''' List key passed to clsSafe.TANUseTAN and clsSafe.TANGetItems.
    ''' </summary>
    Dim strListID As String
    '_______________________________________________________
    '
    '	Setup
    '_______________________________________________________

    Public Sub New()
        ' Parameterless constructor that builds the designer controls; the other constructor
        ' chains to it.
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Runs InitializeComponent through MyClass.New so the controls exist, then only stores the
    ''' arguments; all UI work waits until Load. Data is a reference type, so dtblTANs is the
    ''' caller's table until a use replaces it.
    ''' </summary>
    Friend Sub New(ByVal ToolBarType As TBARTYPE, ByVal ListName As String, ByRef Data As DataTable, Optional ByVal UseTAN As Boolean = False, Optional ByVal iTAN As Boolean = False, Optional ByVal ListID As String = "")
        MyClass.New()

        'get the startup values
        Me.ToolBarType = ToolBarType
        strTANList = ListName
        dtblTANs = Data
        bTANUse = UseTAN
        biTAN = iTAN
        strListID = ListID
    End Sub

    ''' <summary>
    ''' Steps run in a fixed order: the lock handlers, the image lists, texts, colours, toolbar and
    ''' mode-specific visibility all come first. LoadData runs last because it fills the counter and
    ''' the combo box, which the earlier steps have already made visible.
    ''' </summary>
    Private Sub frm_TANItems_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'show the hourglass cursor..
        Cursor.Current = Cursors.WaitCursor

        'hook up the lock / unlock procedures
        AddHandler Locked, AddressOf LockScreen
        ' Paired with the RemoveHandler calls in frm_TANItems_Disposed.
        AddHandler UnLocked, AddressOf UnlockScreen

        'set the small images to the datasheet-kind-command
        CType(ladvTANItems.Templates(0).CellTemplates(2), Resco.Controls.ImageCell).ImageList = frmLogIn.limgSmall
        ' Cell 2 of templates 0 and 2 is the image cell that ladvTANItems_CellClick treats as
        ' "edit" in template 0 and "use" in template 2.
        CType(ladvTANItems.Templates(2).CellTemplates(2), Resco.Controls.ImageCell).ImageList = frmLogIn.limgSmall

        ' Shares the small image list loaded by frmLogIn.
        cmdTANUse.Image = frmLogIn.limgSmall.Images(11)

        'load the language texts
        LoadText()

        'load the colors
        LoadColors()

        'get the tool bar
        FillToolBar(tbarMain, ToolBarType)

        ' In use mode the counter and the TAN entry box are hidden, and the read-only TAN2 and
        ' usage boxes are shown instead. Rows use templates 2 and 3 rather than 0 and 1.
        If bTANUse Then
            'we have to use a TAN
            If biTAN Then
                ' The ID combo box appears only when biTAN is True; otherwise a TAN can only be
                ' picked from the list.
                dtvTANItems.Items("dtvcbxTANID").Visible = True
            Else
                dtvTANItems.Items("dtvcbxTANID").Visible = False
            End If
            dtvTANItems.Items("dtvtxtTAN2").Visible = True
            dtvTANItems.Items("dtvtxtTANUse").Visible = True
            dtvTANItems.Items("dtvtxtCounter").Visible = False
            dtvTANItems.Items("dtvtxtTAN").Visible = False
            'set the show templates
            ladvTANItems.TemplateIndex = 2
            ' Rows that LoadData marks Selected (used TANs) draw with the selected template, 3
            ' here or 1 in list mode. Because CellClick acts only on templates 0 and 2, clicks on
            ' used rows do nothing.
            ladvTANItems.SelectedTemplateIndex = 3
            ' Stays disabled until dtvTANItems_ItemChanged sees text in dtvtxtTAN2.
            dtvTANItems.Items("dtvtxtTANUse").Enabled = False
        Else
            'we have to show all TANs
            dtvTANItems.Items("dtvcbxTANID").Visible = False
            dtvTANItems.Items("dtvtxtTAN2").Visible = False
            dtvTANItems.Items("dtvtxtTANUse").Visible = False
            dtvTANItems.Items("dtvtxtCounter").Visible = True
            dtvTANItems.Items("dtvtxtTAN").Visible = True
            ' In list mode the add link is always shown; in use mode doResize decides between the
            ' link and cmdTANUse.
            dtvTANItems.Items("dtvlnkAdd").Visible = True

            'set the show templates
            ladvTANItems.TemplateIndex = 0
            ladvTANItems.SelectedTemplateIndex = 1

            ' The cursor starts in the TAN box so the user can type and press Enter (see
            ' dtvTANItems_KeyUp) right away.
            dtvTANItems.Items("dtvtxtTAN").SetFocus()
        End If

        'show the detailview
        dtvTANItems.Visible = True

        LoadData()

        'set the normal cursor..
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Hides the whole panel while the application is locked; any exception is discarded so the
    ''' lock event never fails in this handler.
    ''' </summary>
    Private Sub LockScreen()
        Try
            Me.pnlTANItems.Visible = False
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Counterpart of LockScreen: shows the panel again on unlock, also discarding any exception.
    ''' </summary>
    Private Sub UnlockScreen()
        Try
            Me.pnlTANItems.Visible = True
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Template 0 and 2 are the normal row templates, and each also gets its image cell coloured.
    ''' Templates 1 and 3 are the selected (used) rows, and template 4 is the header row whose cell
    ''' texts LoadText fills.
    ''' </summary>
    Private Sub LoadColors()
        'all the colors
        Me.BackColor = wkBackColor
        Me.ladvTANItems.BackColor = wkBackColor
        Me.ladvTANItems.GridColor = wkTableHeaderColor

        Me.ladvTANItems.Templates.Item(0).BackColor = wkSelectedColor
        Me.ladvTANItems.Templates.Item(0).CellTemplates.Item(2).BackColor = wkSelectedColor

        Me.ladvTANItems.Templates.Item(1).BackColor = wkTableColor

        Me.ladvTANItems.Templates.Item(2).BackColor = wkSelectedColor
        Me.ladvTANItems.Templates.Item(2).CellTemplates.Item(2).BackColor = wkSelectedColor

        Me.ladvTANItems.Templates.Item(3).BackColor = wkTableColor
        Me.ladvTANItems.Templates.Item(4).BackColor = wkTableHeaderColor

        Me.pnlCaption.BackColor = wkMenuColor
        Me.pnlTANItems.BackColor = wkBackColor
        Me.dtvTANItems.BackColor = wkBackColor
        Me.dtvTANItems.Items.Item("dtvlnkAdd").TextBackColor = wkButtonColor

        cmdTANUse.BackColor = wkButtonColor
    End Sub

    ''' <summary>
    ''' Every label comes from the language table by key. The add link gets a different text in each
    ''' mode.
    ''' </summary>
    Private Sub LoadText()
        Dim intLT As int_pW_LanguageText = modMain.intLT

        Me.lblTANItemsCaption.Text = strTANList

        Me.dtvTANItems.Items.Item("dtvtxtCounter").Label = intLT.getMessage("dtvTANItemstxtCounter")
        Me.dtvTANItems.Items.Item("dtvtxtTAN").Label = intLT.getMessage("dtvTANItemstxtTAN")
        If bTANUse = False Then
            Me.dtvTANItems.Items.Item("dtvlnkAdd").Text = intLT.getMessage("dtvTANItemslnkAdd")
        Else
            Me.dtvTANItems.Items.Item("dtvlnkAdd").Text = intLT.getMessage("dtvTANItemslnkAdd_Use")
        End If

        Me.dtvTANItems.Items.Item("dtvcbxTANID").Label = intLT.getMessage("dtvTANUsecbxID")
        Me.dtvTANItems.Items.Item("dtvtxtTAN2").Label = intLT.getMessage("dtvTANUsetxtTAN")
        Me.dtvTANItems.Items.Item("dtvtxtTANUse").Label = intLT.getMessage("dtvTANUsetxtUsage")

        Me.ladvTANItems.Templates.Item(4).CellTemplates.Item(0).CellSource.ConstantData = intLT.getMessage("ladvTANHeader_ID")
        Me.ladvTANItems.Templates.Item(4).CellTemplates.Item(1).CellSource.ConstantData = intLT.getMessage("ladvTANHeader_TAN")
        ' The third header cell is labelled only in use mode.
        If bTANUse Then
            Me.ladvTANItems.Templates.Item(4).CellTemplates.Item(2).CellSource.ConstantData = intLT.getMessage("ladvTANHeader_Used")
        End If
        intLT = Nothing
    End Sub

    ''' <summary>
    ''' Binds the list and marks used rows, then prepares the counter (list mode) or the ID combo
    ''' box (use mode). It runs again after each use against a freshly fetched table, which is why
    ''' the primary key is set on every call.
    ''' </summary>
    Private Sub LoadData()
        Dim colTANs(0) As DataColumn
        Dim dtviewTANs As DataView

        colTANs(0) = dtblTANs.Columns.Item("TANID")
        ' Rows.Find in ItemChanged and dtvlnkTANAdd_Click depends on this key; setting it fails if
        ' the table holds duplicate TANIDs.
        dtblTANs.PrimaryKey = colTANs

        If bTANUse = False Then
            'load the data sorted by id
            dtviewTANs = New DataView(dtblTANs)
            ' Highest ID first, so newly added TANs appear at the top.
            dtviewTANs.Sort = "TANID DESC"
            ladvTANItems.DataSource = dtviewTANs
        Else
            'load the unsorted data
            ladvTANItems.DataSource = dtblTANs
        End If

        If bTANUse = False Then
            'show all tans, used ones selected
            Dim rowX As Resco.Controls.Row
            ' A TAN counts as used only when UsedTime is neither DBNull nor SqlDateTime.MinValue.
            ' Used rows are set Selected so they draw with the selected template.
            For Each rowX In ladvTANItems.DataRows
                If Not rowX.Item("UsedTime") Is DBNull.Value Then
                    If CDate(rowX.Item("UsedTime")) = SqlDateTime.MinValue.Value Then
                        rowX.Selected = False
                    Else
                        rowX.Selected = True
                    End If
                Else
                    rowX.Selected = False
                End If
            Next

            ' A nonzero row count is True. The counter becomes the highest TANID plus 1, for
            ' example IDs 1, 2 and 5 give 6, and an empty table starts at 1.
            If dtblTANs.Rows.Count Then
                'get the next id and set it as the counter
                Dim dtviewCounter As DataView
                dtviewCounter = New DataView(dtblTANs)
                dtviewCounter.Sort = "TANID DESC"
                dtvTANItems.Items.Item("dtvtxtCounter").Text = (CInt(dtviewCounter(0).Item("TANID")) + 1).ToString
            Else
                dtvTANItems.Items.Item("dtvtxtCounter").Text = "1"
            End If
        Else
            'set the selected, if it has been used
            Dim rowX As Resco.Controls.Row
            ' Unused TANs get their ID added to the combo box, so it only offers TANs that can
            ' still be used. LoadData is called again after each use, and the callers clear the
            ' combo box first so IDs are not added twice.
            For Each rowX In ladvTANItems.DataRows
                If CDate(rowX.Item("UsedTime")) = SqlDateTime.MinValue.Value Then
                    rowX.Selected = False
                    CType(dtvTANItems.Items.Item("dtvcbxTANID"), Resco.Controls.ItemComboBox).Add(rowX.Item("TANID"))
                Else
                    rowX.Selected = True
                End If
            Next

            'disable the dropdown if the list is empty
            If CType(dtvTANItems.Items.Item("dtvcbxTANID"), Resco.Controls.ItemComboBox).Items.Length = 0 Then
                dtvTANItems.Items.Item("dtvcbxTANID").Enabled = False
            End If
        End If
    End Sub

    '_______________________________________________________
    '
    '	Toolbar and Menu
    '_______________________________________________________

    Private Sub tbarMain_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbarMain.ButtonClick
        ' Buttons are told apart by ImageIndex. 5, 6 and 3 set DialogResult, which ends a modal
        ' ShowDialog with Cancel, OK or Retry; 0 opens help and 2 locks.
        Select Case e.Button.ImageIndex
            Case 5
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Case 6
                Me.DialogResult = Windows.Forms.DialogResult.OK
            Case 3
                Me.DialogResult = Windows.Forms.DialogResult.Retry
            Case 0
                Cursor.Current = Cursors.WaitCursor

                SoundHint(SOUNDTYPE.MENUOPEN)

                Dim strHelp() As String

                ' The help page keys depend on the mode. When clsSafe.SAFE is True, a lock entry
                ' is appended and the help toolbar includes the lock button. ReDim gives an upper
                ' bound, so ReDim strHelp(8) holds nine keys.
                If bTANUse = True Then
                    'TAN use
                    If clsSafe.SAFE Then
                        ReDim strHelp(8)
                        strHelp(0) = "Help_TANItems_Use1"
                        strHelp(1) = "Help_TANItems_Use2"
                        strHelp(2) = "Help_TANItems_Use3"
                        strHelp(3) = "Help_TANItems_Use4"
                        strHelp(4) = "Help_TANItems_Use5"
                        strHelp(5) = "Help_TANItems_Use6"
                        strHelp(6) = "Help_cmdBack"
                        strHelp(7) = "Help_cmdHelp"
                        strHelp(8) = "Help_cmdLock"
                        ShowHelp(Nothing, frmLogIn.limgSmall, TBARTYPE.BACKHELPLOCK, "lblHelpCaption", strHelp, False, False)
                    Else
                        ReDim strHelp(7)
                        strHelp(0) = "Help_TANItems_Use1"
                        strHelp(1) = "Help_TANItems_Use2"
                        strHelp(2) = "Help_TANItems_Use3"
                        strHelp(3) = "Help_TANItems_Use4"
                        strHelp(4) = "Help_TANItems_Use5"
                        strHelp(5) = "Help_TANItems_Use6"
                        strHelp(6) = "Help_cmdBack"
                        strHelp(7) = "Help_cmdHelp"
                        ShowHelp(Nothing, frmLogIn.limgSmall, TBARTYPE.BACKHELP, "lblHelpCaption", strHelp, False, False)
                    End If
                Else
                    'TAN show
                    If clsSafe.SAFE Then
                        ReDim strHelp(7)
                        strHelp(0) = "Help_TANItems_Edit1"
                        strHelp(1) = "Help_TANItems_Edit2"
                        strHelp(2) = "Help_TANItems_Edit3"
                        strHelp(3) = "Help_TANItems_Edit4"
                        strHelp(4) = "Help_cmdEdit"
                        strHelp(5) = "Help_cmdBack"
                        strHelp(6) = "Help_cmdHelp"
                        strHelp(7) = "Help_cmdLock"
                        ShowHelp(Nothing, frmLogIn.limgSmall, TBARTYPE.BACKHELPLOCK, "lblHelpCaption", strHelp, False, False)
                    Else
                        ReDim strHelp(6)
                        strHelp(0) = "Help_TANItems_Edit1"
                        strHelp(1) = "Help_TANItems_Edit2"
                        strHelp(2) = "Help_TANItems_Edit3"
                        strHelp(3) = "Help_TANItems_Edit4"
                        strHelp(4) = "Help_cmdEdit"
                        strHelp(5) = "Help_cmdBack"
                        strHelp(6) = "Help_cmdHelp"
                        ShowHelp(Nothing, frmLogIn.limgSmall, TBARTYPE.BACKHELP, "lblHelpCaption", strHelp, False, False)
                    End If
                End If

                ' Releases the pushed state of button 1 once help has closed.
                tbarMain.Buttons(1).Pushed = False
            Case 2
                Lock()
        End Select
    End Sub

    '_______________________________________________________
    '
    '	Control events
    '_______________________________________________________

    Private Sub dtvTANItems_ItemGotFocus(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvTANItems.ItemGotFocus
        ' sipMain is enabled only while an item of the detail view has focus; ItemLostFocus turns
        ' it off again.
        If sipMain.Enabled = False Then
            sipMain.Enabled = True
        End If
    End Sub

    Private Sub dtvTANItems_ItemLostFocus(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvTANItems.ItemLostFocus
        If sipMain.Enabled = True Then
            sipMain.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' When the user picks an ID in the combo box, the row is found by its TANID key. Its TAN is
    ''' copied into dtvtxtTAN2 and the usage box is cleared and focused for fresh input.
    ''' </summary>
    Private Sub dtvTANItems_ItemChanged(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvTANItems.ItemChanged
        If TypeOf e.item Is Resco.Controls.ItemComboBox Then
            Dim cbxID As Resco.Controls.ItemComboBox
            cbxID = e.item
            If cbxID.SelectedIndex > -1 Then
                Dim rowTAN As DataRow
                rowTAN = dtblTANs.Rows.Find(CInt(cbxID.SelectedItem))
                dtvTANItems.Items.Item("dtvtxtTAN2").Text = rowTAN.Item("TAN")
                dtvTANItems.Items.Item("dtvtxtTANUse").Text = ""
                dtvTANItems.Items.Item("dtvtxtTANUse").SetFocus()
            End If
        End If

        ' Filling dtvtxtTAN2 enables the usage box, and clearing it disables the box again. When
        ' the usage text has exactly one character, that character is upper-cased, so only the
        ' first letter typed is changed.
        Select Case e.Name
            Case "dtvtxtTAN2"
                If e.item.Text = "" Then
                    dtvTANItems.Items.Item("dtvtxtTANUse").Enabled = False
                Else
                    dtvTANItems.Items.Item("dtvtxtTANUse").Enabled = True
                End If
            Case "dtvtxtTANUse"
                If e.item.Text.Length = 1 Then
                    e.item.Text = e.item.Text.ToUpper
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Enter in the TAN box acts as a click on the add link. Any exception is discarded so a key
    ''' press never fails here.
    ''' </summary>
    Private Sub dtvTANItems_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dtvTANItems.KeyUp
        Try
            If CType(sender, Resco.Controls.DetailView).SelectedItem Is dtvTANItems.Items.Item("dtvtxtTAN") Then
                If e.KeyCode = Keys.Enter Then
                    'do a click
                    e.Handled = True
                    dtvlnkTANAdd_Click()
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The add link runs the same routine as Enter in the TAN box.
    ''' </summary>
    Private Sub dtvTANItems_ItemClick(ByVal sender As System.Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvTANItems.ItemClick
        If e.Name = "dtvlnkAdd" Then
            'go to the normal add sub
            dtvlnkTANAdd_Click()
        End If
    End Sub

    ''' <summary>
    ''' In list mode it inserts or updates a TAN from the entry boxes; in use mode it hands off to
    ''' cmdTANUse. In both cases it re-marks the used rows afterwards, so they keep their selected
    ''' template after the table has changed.
    ''' </summary>
    Private Sub dtvlnkTANAdd_Click()
        Dim rowTAN As DataRow
        Dim dtviewID As DataView

        If bTANUse = False Then
            'safe a normal tan
            If dtvTANItems.Items.Item("dtvtxtTAN").Text <> "" Then
                'show the waiting cursor
                Cursor.Current = Cursors.WaitCursor

                If bTANEdit = False Then
                    'ID unknown -> normal insert
                    rowTAN = dtblTANs.NewRow
                    ' The new row takes its ID from the counter box. If that ID already exists,
                    ' Rows.Add fails on the primary key. Example: counter 6 adds row 6 and then
                    ' shows 7.
                    rowTAN.Item("TANID") = CInt(dtvTANItems.Items.Item("dtvtxtCounter").Text)
                    rowTAN.Item("TAN") = dtvTANItems.Items.Item("dtvtxtTAN").Text
                    dtblTANs.Rows.Add(rowTAN)

                    'increase the counter by one and set it into the text
                    dtvTANItems.Items.Item("dtvtxtCounter").Text = (CInt(dtvTANItems.Items.Item("dtvtxtCounter").Text) + 1).ToString

                    'clear the tan box and set the focus
                    dtvTANItems.Items.Item("dtvtxtTAN").Text = ""
                    dtvTANItems.Items.Item("dtvtxtTAN").SetFocus()
                Else
                    'edit mode -> set the old and get the right next id
                    rowTAN = dtblTANs.Rows.Find(CInt(dtvTANItems.Items.Item("dtvtxtCounter").Text))
                    rowTAN.Item("TAN") = dtvTANItems.Items.Item("dtvtxtTAN").Text

                    'clear the tan box and set the focus
                    dtvTANItems.Items.Item("dtvtxtTAN").Text = ""
                    dtvTANItems.Items.Item("dtvtxtTAN").SetFocus()

                    'get the next free id (by sorting for the highest and +1) and set it into the text
                    dtviewID = New DataView(dtblTANs)
                    dtviewID.Sort = "TANID DESC"
                    ' The counter was overwritten by the edited ID, so it is recomputed as the
                    ' highest ID plus 1. Example: while editing ID 3 with a highest ID of 7, the
                    ' counter shows 3 and becomes 8 after saving.
                    dtvTANItems.Items.Item("dtvtxtCounter").Text = (CInt(dtviewID(0).Item("TANID")) + 1).ToString

                    'back into add mode
                    bTANEdit = False
                    ' Restores the add-link text that CellClick replaced with the edit text.
                    dtvTANItems.Items.Item("dtvlnkAdd").Text = intLT.getMessage("dtvTANItemslnkAdd")
                End If

                Cursor.Current = Cursors.Default
            Else
                ' An empty TAN box saves nothing and only plays the disabled sound.
                SoundHint(SOUNDTYPE.DISABLED)
            End If
        Else
            'notify...
            cmdTANUse.PerformClick()
        End If

        'set the used tans back to normal
        Dim rowX As Resco.Controls.Row
        For Each rowX In ladvTANItems.DataRows
            If Not rowX.Item("UsedTime") Is DBNull.Value Then
                If CDate(rowX.Item("UsedTime")) = SqlDateTime.MinValue.Value Then
                    rowX.Selected = False
                Else
                    rowX.Selected = True
                End If
            Else
                rowX.Selected = False
            End If
        Next
    End Sub

    ''' <summary>
    ''' Only unselected (unused) rows react, through templates 0 and 2. Template 0, cell 2 loads the
    ''' row into the entry boxes and switches to edit mode. Template 2, cells 0 and 1 select the
    ''' row's ID in the combo box, and cell 2 uses the TAN at once with empty usage text.
    ''' </summary>
    Private Sub ladvTANItems_CellClick(ByVal sender As Object, ByVal e As Resco.Controls.CellEventArgs) Handles ladvTANItems.CellClick
        Select Case e.DataRow.CurrentTemplateIndex
            Case 0
                Select Case e.CellIndex
                    Case 2
                        'edit this tan
                        dtvTANItems.Items.Item("dtvlnkAdd").Text = intLT.getMessage("dtvTANItemslnkAdd_Edit")
                        ' The counter box now holds the ID being edited, which is the ID
                        ' dtvlnkTANAdd_Click looks up.
                        dtvTANItems.Items.Item("dtvtxtCounter").Text = e.DataRow.Item("TANID")
                        dtvTANItems.Items.Item("dtvtxtTAN").Text = e.DataRow.Item("TAN")
                        bTANEdit = True
                End Select
            Case 2
                Select Case e.CellIndex
                    Case 0, 1
                        'select the right id into the combobox
                        CType(dtvTANItems.Items.Item("dtvcbxTANID"), Resco.Controls.ItemComboBox).SelectedItem = e.DataRow.Item("TANID")
                    Case 2
                        'use the tan
                        OpenNETCF.Windows.Forms.Clipboard.SetClipboardText(e.DataRow.Item("TAN").ToString)
                        SoundHint(SOUNDTYPE.MENUOPEN)
                        ' TANUseTAN reports success as a Boolean. On failure the message is shown
                        ' and the boxes are left as they are so the user can try again.
                        If clsSafe.TANUseTAN(strListID, e.DataRow.Item("TANID"), "") = False Then
                            MessageBox.Show(intLT.getMessage("msgErr_TryAgain"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                            Exit Sub
                        End If

                        dtvTANItems.Items.Item("dtvtxtTAN2").Text = ""
                        dtvTANItems.Items.Item("dtvtxtTANUse").Text = ""
                        ' The combo box is reset and emptied before the reload because LoadData
                        ' adds the IDs of unused TANs again.
                        CType(dtvTANItems.Items("dtvcbxTANID"), Resco.Controls.ItemComboBox).SelectedIndex = -1
                        CType(dtvTANItems.Items("dtvcbxTANID"), Resco.Controls.ItemComboBox).Text = ""
                        CType(dtvTANItems.Items("dtvcbxTANID"), Resco.Controls.ItemComboBox).Clear()

                        ' dtblTANs now refers to the table returned by TANGetItems, and LoadData
                        ' rebuilds the list, the selection and the combo box from it.
                        dtblTANs = clsSafe.TANGetItems(strListID, True)
                        LoadData()
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Uses the TAN shown in dtvtxtTAN2 together with the ID selected in the combo box and the
    ''' typed usage text. An empty TAN2 only plays the disabled sound.
    ''' </summary>
    Private Sub cmdTANUse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdTANUse.Click
        If dtvTANItems.Items.Item("dtvtxtTAN2").Text = "" Then
            SoundHint(SOUNDTYPE.DISABLED)
        Else
            'use, if the tan is not empty
            OpenNETCF.Windows.Forms.Clipboard.SetClipboardText(dtvTANItems.Items.Item("dtvtxtTAN2").Text)
            SoundHint(SOUNDTYPE.MENUOPEN)
            If clsSafe.TANUseTAN(strListID, CType(CType(dtvTANItems.Items("dtvcbxTANID"), Resco.Controls.ItemComboBox).SelectedItem, Integer), dtvTANItems.Items.Item("dtvtxtTANUse").Text) = False Then
                MessageBox.Show(intLT.getMessage("msgErr_TryAgain"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                ' After a failed use, focus returns to the usage box so the text can be corrected
                ' and sent again.
                dtvTANItems.Items.Item("dtvtxtTANUse").SetFocus()
            Else
                dtvTANItems.Items.Item("dtvtxtTAN2").Text = ""
                dtvTANItems.Items.Item("dtvtxtTANUse").Text = ""
                CType(dtvTANItems.Items("dtvcbxTANID"), Resco.Controls.ItemComboBox).SelectedIndex = -1
                CType(dtvTANItems.Items("dtvcbxTANID"), Resco.Controls.ItemComboBox).Text = ""
                ' Same reset and reload as in the list's use cell, so the used TAN drops out of
                ' the combo box.
                CType(dtvTANItems.Items("dtvcbxTANID"), Resco.Controls.ItemComboBox).Clear()

                dtblTANs = clsSafe.TANGetItems(strListID, True)
                LoadData()
            End If
        End If
    End Sub

    Private Sub frm_TANItems_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' The lock events are Shared: a window that is gone lets go of them.
        RemoveHandler Locked, AddressOf LockScreen
        RemoveHandler UnLocked, AddressOf UnlockScreen
    End Sub

    ''' <summary>
    ''' While clsSafe.LOCKED is True the close is cancelled with the disabled sound. Otherwise the
    ''' input panel is turned off before the form goes away.
    ''' </summary>
    Private Sub frm_TANItems_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If clsSafe.LOCKED Then
            SoundHint(SOUNDTYPE.DISABLED)
            e.Cancel = True
        Else
            If sipMain.Enabled = True Then
                sipMain.Enabled = False
            End If
        End If
    End Sub

    Private Sub frm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' The layout is chosen by the height-to-width ratio. A ratio strictly between 0.75 and 1
        ' counts as square, for example 200 high by 240 wide gives 0.83. A ratio of 1 or more
        ' counts as portrait, for example 320 by 240 gives 1.33. Anything else, including exactly
        ' 0.75 such as 240 by 320, counts as landscape.
        If ((Me.Height / Me.Width) > 0.75 And (Me.Height / Me.Width) < 1) Then
            'square
            swtScreen = screenTypeEnum.square
            doResize()
        ElseIf ((Me.Height / Me.Width) >= 1) Then
            'portrait
            swtScreen = screenTypeEnum.portrait
            doResize()
        Else
            'landscape
            swtScreen = screenTypeEnum.landscape
            doResize()
        End If
    End Sub

    ''' <summary>
    ''' Sets fixed pixel bounds for the layout in swtScreen, which frm_Resize sets just before
    ''' calling. In square and landscape the list header is hidden, and in use mode cmdTANUse
    ''' replaces the add link. Portrait shows the header and the link. In list mode the visibility
    ''' of cmdTANUse is not changed here.
    ''' </summary>
    Public Sub doResize()
        Select Case swtScreen
            Case screenTypeEnum.square
                Me.pnlTANItems.Bounds = New System.Drawing.Rectangle(0, 0, 240, 188)
                Me.pnlCaption.Bounds = New Rectangle(0, 2, 240, 32)
                Me.lblTANItemsCaption.Bounds = New System.Drawing.Rectangle(2, 8, 236, 20)
                Me.ladvTANItems.ShowHeader = False

                If bTANUse = True Then
                    If biTAN = True Then
                        Me.dtvTANItems.Bounds = New System.Drawing.Rectangle(0, 36, 200, 72)
                        Me.ladvTANItems.Bounds = New System.Drawing.Rectangle(0, 108, 240, 82)
                        Me.cmdTANUse.Bounds = New Rectangle(200, 80, 36, 24)
                    Else
                        Me.dtvTANItems.Bounds = New System.Drawing.Rectangle(0, 36, 200, 54)
                        Me.ladvTANItems.Bounds = New System.Drawing.Rectangle(0, 90, 240, 100)
                        Me.cmdTANUse.Bounds = New Rectangle(200, 62, 36, 24)
                    End If
                    dtvTANItems.Items.Item("dtvlnkAdd").Visible = False
                    cmdTANUse.Visible = True
                Else
                    Me.dtvTANItems.Bounds = New System.Drawing.Rectangle(0, 36, 240, 64)
                    Me.ladvTANItems.Bounds = New System.Drawing.Rectangle(0, 100, 240, 90)
                End If

                ' The image cell sits at the right edge of a 240-wide row (208 plus 16 = 224). The
                ' TAN cell fills the 168 pixels between the ID cell and the image cell.
                Me.ladvTANItems.Templates(0).CellTemplates(2).Bounds = New Rectangle(208, 0, 16, 16)
                Me.ladvTANItems.Templates(0).CellTemplates(1).Bounds = New Rectangle(40, 0, 168, 16)

                Me.ladvTANItems.Templates(2).CellTemplates(2).Bounds = New Rectangle(208, 0, 16, 16)
                Me.ladvTANItems.Templates(2).CellTemplates(1).Bounds = New Rectangle(40, 0, 168, 16)
            Case screenTypeEnum.portrait
                Me.pnlTANItems.Bounds = New System.Drawing.Rectangle(0, 0, 240, 268)
                Me.pnlCaption.Bounds = New Rectangle(0, 2, 240, 32)
                Me.lblTANItemsCaption.Bounds = New System.Drawing.Rectangle(2, 8, 236, 20)
                Me.ladvTANItems.ShowHeader = True

                If bTANUse = True Then
                    If biTAN = True Then
                        Me.dtvTANItems.Bounds = New System.Drawing.Rectangle(0, 36, 240, 98)
                        Me.ladvTANItems.Bounds = New System.Drawing.Rectangle(0, 134, 240, 136)
                    Else
                        Me.dtvTANItems.Bounds = New System.Drawing.Rectangle(0, 36, 240, 80)
                        Me.ladvTANItems.Bounds = New System.Drawing.Rectangle(0, 116, 240, 154)
                    End If
                    dtvTANItems.Items.Item("dtvlnkAdd").Visible = True
                    cmdTANUse.Visible = False
                Else
                    Me.dtvTANItems.Bounds = New System.Drawing.Rectangle(0, 36, 240, 68)
                    Me.ladvTANItems.Bounds = New System.Drawing.Rectangle(0, 104, 240, 166)
                End If

                Me.ladvTANItems.Templates(0).CellTemplates(2).Bounds = New Rectangle(208, 0, 16, 16)
                Me.ladvTANItems.Templates(0).CellTemplates(1).Bounds = New Rectangle(40, 0, 168, 16)

                Me.ladvTANItems.Templates(2).CellTemplates(2).Bounds = New Rectangle(208, 0, 16, 16)
                Me.ladvTANItems.Templates(2).CellTemplates(1).Bounds = New Rectangle(40, 0, 168, 16)
            Case screenTypeEnum.landscape
                Me.pnlTANItems.Bounds = New System.Drawing.Rectangle(0, 0, 320, 188)
                Me.pnlCaption.Bounds = New Rectangle(0, 2, 320, 32)
                Me.lblTANItemsCaption.Bounds = New System.Drawing.Rectangle(2, 8, 306, 20)
                Me.ladvTANItems.ShowHeader = False

                If bTANUse = True Then
                    If biTAN = True Then
                        Me.dtvTANItems.Bounds = New System.Drawing.Rectangle(0, 36, 272, 72)
                        Me.ladvTANItems.Bounds = New System.Drawing.Rectangle(0, 108, 320, 82)
                        Me.cmdTANUse.Bounds = New Rectangle(276, 80, 36, 24)
                    Else
                        Me.dtvTANItems.Bounds = New System.Drawing.Rectangle(0, 36, 272, 54)
                        Me.ladvTANItems.Bounds = New System.Drawing.Rectangle(0, 90, 320, 100)
                        Me.cmdTANUse.Bounds = New Rectangle(276, 62, 36, 24)
                    End If
                    dtvTANItems.Items.Item("dtvlnkAdd").Visible = False
                    cmdTANUse.Visible = True
                Else
                    Me.dtvTANItems.Bounds = New System.Drawing.Rectangle(0, 36, 320, 64)
                    Me.ladvTANItems.Bounds = New System.Drawing.Rectangle(0, 100, 320, 90)
                End If

                ' The same row layout stretched for a 320-wide screen: the image cell at 288 and a
                ' 248-wide TAN cell.
                Me.ladvTANItems.Templates(0).CellTemplates(2).Bounds = New Rectangle(288, 0, 16, 16)
                Me.ladvTANItems.Templates(0).CellTemplates(1).Bounds = New Rectangle(40, 0, 248, 16)

                Me.ladvTANItems.Templates(2).CellTemplates(2).Bounds = New Rectangle(288, 0, 16, 16)
                Me.ladvTANItems.Templates(2).CellTemplates(1).Bounds = New Rectangle(40, 0, 248, 16)
        End Select
    End Sub
End Class
