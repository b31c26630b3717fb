' A modal list window that, for the CHOICETYPE given to its constructor, shows databases, cards,
' categories, stored files or TAN lists in the ladvChoice grid and lets the user pick, add, edit,
' delete or open entries. The constructor fills the grid through LoadData before the form is
' shown; the Load handler then applies images, texts, colors and the toolbar, and frm_Resize lays
' the controls out for the current screen shape. Each action opens a child form with ShowDialog
' and disposes it afterwards, and an OK result from that form makes LoadData rebuild the grid. A
' pick closes the window with DialogResult.Yes after setting strGUID, strID or imgIcon for the
' caller, while Back or the toolbar cancel closes it with Cancel. Locked and UnLocked events hide
' and show the content panel, and Closing is refused while clsSafe.LOCKED is set.
Imports Microsoft.WindowsCE.Forms

Partial Public Class frm_Choice
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Selects which list LoadData builds and which branch every click handler takes; the
    ''' constructor fixes it for the life of the window.
    ''' </summary>
    Friend Enum CHOICETYPE
        Database
        Card
        Category
        File
        TAN
    End Enum

    ''' <summary>
    ''' Child dialogs are created fresh for each action, shown modally and disposed right after, so
    ''' these fields only ever hold the most recent instance.
    ''' </summary>
    Private frmDB As frm_DB
    Private frmDBAdd As frm_DBAdd

    Private frmCards As frm_Cards
    Private frmCategory As frm_Category
    Private frmFile As frm_File
    Private frmSignature As frm_Signature
    Private frmTANList As frm_TANList
    Private frmTANItems As frm_TANItems

    ''' <summary>
    ''' Created lazily by LoadData in File mode only; the File click branches use it to play type 2
    ''' entries, and Closing stops it.
    ''' </summary>
    Private plrWave As pocketWorks.dev.Audio.Player
    Private clsHelper As New int_pW_Helper

    ''' <summary>
    ''' Set from the constructor's DoSelect argument, which defaults to True. Only the Card branch
    ''' of ladvChoice_CellClick checks it, so a Card list opened with False still allows copy, edit
    ''' and delete but no pick.
    ''' </summary>
    Private bSelect As Boolean

    ''' <summary>
    ''' Passed to FillToolBar in the Load handler to choose the toolbar buttons.
    ''' </summary>
    Private ToolBarType As TBARTYPE
    Private Choice As CHOICETYPE

    ''' <summary>
    ''' Results for the caller, valid after the window closes with DialogResult.Yes. Card and
    ''' Category picks set strID; only a Category pick also sets strGUID and imgIcon, and deleting a
    ''' category clears strID.
    ''' </summary>
    Public strGUID As String
    Public strID As String
    Public imgIcon As Image

    ''' <summary>
    ''' Parameterless constructor for the designer; it only builds the controls.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Builds the controls, records mode and options, and fills the grid at once, so the list is
    ''' ready before the Load event fires.
    ''' </summary>
    Friend Sub New(ByVal ToolBarType As TBARTYPE, ByVal Type As CHOICETYPE, Optional ByVal DoSelect As Boolean = True)
        ' InitializeComponent must run first, because LoadData reads the ladvChoice templates it
        ' creates.
        MyClass.New()

        ' Choice must be set before LoadData runs, since LoadData branches on it.
        Me.ToolBarType = ToolBarType
        Me.Choice = Type
        Me.bSelect = DoSelect

        ' clsSettings.FILEOPERATION is raised only around this first load; the reloads triggered
        ' later by clicks run with it cleared.
        clsSettings.FILEOPERATION = True
        LoadData()
        clsSettings.FILEOPERATION = False

    End Sub

    ''' <summary>
    ''' Prepares the visual side once the data is already loaded: input panel off, lock handlers,
    ''' button images, texts, colors and toolbar.
    ''' </summary>
    Private Sub frm_Choice_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Cursor.Current = Cursors.WaitCursor

        If sipMain.Enabled = True Then
            sipMain.Enabled = False
        End If

        ' --- Locking aktivieren
        If Not clsSafe Is Nothing Then
            ' The handlers are attached only when clsSafe exists; the Disposed handler removes
            ' them again.
            AddHandler Locked, AddressOf LockScreen
            AddHandler UnLocked, AddressOf UnlockScreen
        End If

        ' Images are taken by index from the shared frmLogIn.limgSmall list, so these indexes
        ' depend on the order of that list.
        cmdBack.Image = frmLogIn.limgSmall.Images(3)
        cmdAdd.Image = frmLogIn.limgSmall.Images(18)
        cmdOpen.Image = frmLogIn.limgSmall.Images(21)
        cmdBack.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleLeft
        cmdOpen.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleCenter
        ' Only Database mode has the Open button; the other modes show cmdAdd with its image
        ' left-aligned beside the caption that LoadText sets.
        If Choice = CHOICETYPE.Database Then
            cmdOpen.Visible = True
        Else
            cmdAdd.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleLeft
        End If

        ' These run after the mode-dependent button setup; doResize, driven by Resize, later sets
        ' the final bounds and cmdOpen visibility once more.
        LoadText()
        LoadColors()
        FillToolBar(tbarMain, ToolBarType)
        Cursor.Current = Cursors.Default

    End Sub

#Region " Locking "

    ''' <summary>
    ''' Handler for the Locked event: hides the whole content panel so no list entry can be seen or
    ''' clicked. Any exception is swallowed so whoever raised the event is not interrupted.
    ''' </summary>
    Private Sub LockScreen()
        ' --- kein Zugriff auf Oberfläche
        Try
            pnlChoice.Visible = False
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Handler for UnLocked and the reverse of LockScreen; exceptions are swallowed the same way.
    ''' </summary>
    Private Sub UnlockScreen()
        ' --- Zugriff zulassen
        Try
            pnlChoice.Visible = True
        Catch ex As Exception
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Applies the shared color settings to the form, panels, grid and buttons.
    ''' </summary>
    Private Sub LoadColors()

        Me.BackColor = wkBackColor
        pnlChoice.BackColor = wkBackColor
        pnlChoiceMenu.BackColor = wkMenuColor
        pnlChoiceHeader.BackColor = wkMenuColor
        ladvChoice.BackColor = wkTableColor
        ladvChoice.GridColor = wkTableHeaderColor
        ' Besides the two row templates, cell 5 of template 0 and cell 3 of template 1 get the
        ' table color in their own right.
        ladvChoice.Templates(0).BackColor = wkTableColor
        ladvChoice.Templates(1).BackColor = wkTableColor
        ladvChoice.Templates(0).CellTemplates(5).BackColor = wkTableColor
        ladvChoice.Templates(1).CellTemplates(3).BackColor = wkTableColor
        cmdBack.BackColor = wkButtonColor
        cmdAdd.BackColor = wkButtonColor
        cmdOpen.BackColor = wkButtonColor

    End Sub

    ''' <summary>
    ''' Sets captions from the localized strings in intLT. In Database mode cmdAdd keeps only its
    ''' image, since doResize narrows it to 52 or 90 pixels to fit cmdOpen beside it.
    ''' </summary>
    Private Sub LoadText()
        With intLT
            cmdBack.Text = .getMessage("cmdBack")
            If Choice <> CHOICETYPE.Database Then
                cmdAdd.Text = .getMessage("cmdAdd")
            End If
        End With
    End Sub

    ''' <summary>
    ''' Toolbar dispatch keyed on the clicked button's ImageIndex rather than its position: 3
    ''' cancels the window, 4 adds an entry for the current mode, 0 shows help and 2 calls Lock.
    ''' </summary>
    Private Sub tbarMain_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbarMain.ButtonClick
        Select Case e.Button.ImageIndex
            Case 3
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
            ' Repeats cmdAdd_Click branch for branch, including the registration limits; a change
            ' to one has to be made in the other as well.
            Case 4
                Cursor.Current = Cursors.WaitCursor
                Select Case Choice
                    Case CHOICETYPE.Database
                        ' Without registration the add is refused once SafeGetList holds more than
                        ' one row; with 0 or 1 rows the add form still opens, with 2 or more it
                        ' does not.
                        If Not License.REGISTERED Then
                            If clsSettings.SafeGetList.Rows.Count > 1 Then
                                Cursor.Current = Cursors.Default
                                MessageBox.Show(intLT.getMessage("msgInf_NotRegistered"), intLT.getMessage("msgCapt_NotRegistered"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                                Exit Sub
                            End If
                        End If

                        ' An empty second argument opens frm_DB for a new entry; the edit path in
                        ' ladvChoice_CellClick passes the row's GUID instead.
                        frmDB = New frm_DB(TBARTYPE.CANCELOKHELP, "")
                        ' Only an OK result rebuilds the grid; the dialog is disposed either way.
                        If frmDB.ShowDialog = Windows.Forms.DialogResult.OK Then
                            LoadData()
                        End If
                        frmDB.Dispose()
                    Case CHOICETYPE.Card
                        ' clsSafe.SAFE picks the LOCK toolbar variant for the child form; the same
                        ' pattern repeats for every child form in this class.
                        If clsSafe.SAFE Then
                            frmCards = New frm_Cards(TBARTYPE.CANCELOKHELPLOCK, "")
                        Else
                            frmCards = New frm_Cards(TBARTYPE.CANCELOKHELP, "")
                        End If
                        If frmCards.ShowDialog = Windows.Forms.DialogResult.OK Then
                            LoadData()
                        End If
                        frmCards.Dispose()

                    Case CHOICETYPE.File
                        ' Unregistered: adding a file is refused as soon as any file exists, so
                        ' only the first one can be added.
                        If Not License.REGISTERED Then
                            If clsSafe.FileCount > 0 Then
                                Cursor.Current = Cursors.Default
                                MessageBox.Show(intLT.getMessage("msgInf_NotRegistered"), intLT.getMessage("msgCapt_NotRegistered"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                                Exit Sub
                            End If
                        End If

                        Cursor.Current = Cursors.WaitCursor
                        If clsSafe.SAFE Then
                            frmFile = New frm_File(TBARTYPE.CANCELOKHELPLOCK, False, "")
                        Else
                            frmFile = New frm_File(TBARTYPE.CANCELOKHELP, False, "")
                        End If
                        If frmFile.ShowDialog = Windows.Forms.DialogResult.OK Then
                            LoadData()
                        End If
                        frmFile.Dispose()

                    Case CHOICETYPE.Category
                        If clsSafe.SAFE Then
                            ' False with an empty GUID starts the category form for adding; the
                            ' grid's edit cell passes True and the row's GUID.
                            frmCategory = New frm_Category(TBARTYPE.CANCELOKHELPLOCK, False, "")
                        Else
                            frmCategory = New frm_Category(TBARTYPE.CANCELOKHELP, False, "")
                        End If
                        If frmCategory.ShowDialog = Windows.Forms.DialogResult.OK Then
                            LoadData()
                        End If
                        frmCategory.Dispose()

                    Case CHOICETYPE.TAN
                        ' Same one-item limit as for files, counted by TANListsCount.
                        If Not License.REGISTERED Then
                            If clsSafe.TANListsCount > 0 Then
                                Cursor.Current = Cursors.Default
                                MessageBox.Show(intLT.getMessage("msgInf_NotRegistered"), intLT.getMessage("msgCapt_NotRegistered"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                                Exit Sub
                            End If
                        End If

                        If clsSafe.SAFE Then
                            frmTANList = New frm_TANList(TBARTYPE.CANCELOKHELPLOCK, False, "")
                        Else
                            frmTANList = New frm_TANList(TBARTYPE.CANCELOKHELP, False, "")
                        End If
                        If frmTANList.ShowDialog = Windows.Forms.DialogResult.OK Then
                            LoadData()
                        End If
                        frmTANList.Dispose()
                End Select

            ' Help: the key list depends on the mode and, when clsSafe.SAFE is set, gains
            ' Help_cmdLock as its last entry to match the LOCK toolbar.
            Case 0
                Cursor.Current = Cursors.WaitCursor
                SoundHint(SOUNDTYPE.MENUOPEN)
                ' With no clsSafe only the generic Safe help keys are shown, whatever the mode.
                If Not clsSafe Is Nothing Then
                    Select Case Choice
                        Case CHOICETYPE.Card
                            If clsSafe.SAFE Then
                                ShowHelp(Nothing, frmLogIn.limgSmall, TBARTYPE.CANCELOKHELPLOCK, "lblHelpCaption", New String() {"Help_Choice_Cards1", "Help_Choice_Cards2", "Help_Choice_Cards3", "Help_Choice_Cards4", "Help_cmdEdit", "Help_cmdDel", "Help_cmdBack", "Help_cmdAdd", "Help_cmdHelp", "Help_cmdLock"}, False, False)
                            Else
                                ShowHelp(Nothing, frmLogIn.limgSmall, TBARTYPE.CANCELOKHELP, "lblHelpCaption", New String() {"Help_Choice_Cards1", "Help_Choice_Cards2", "Help_Choice_Cards3", "Help_Choice_Cards4", "Help_cmdEdit", "Help_cmdDel", "Help_cmdBack", "Help_cmdAdd", "Help_cmdHelp"}, False, False)
                            End If
                        Case CHOICETYPE.Category
                            If clsSafe.SAFE Then
                                ShowHelp(Nothing, frmLogIn.limgSmall, TBARTYPE.CANCELOKHELPLOCK, "lblHelpCaption", New String() {"Help_Choice_Category1", "Help_Choice_Category2", "Help_Choice_Category3", "Help_cmdEdit", "Help_cmdDel", "Help_cmdBack", "Help_cmdAdd", "Help_cmdHelp", "Help_cmdLock"}, False, False)
                            Else
                                ShowHelp(Nothing, frmLogIn.limgSmall, TBARTYPE.CANCELOKHELP, "lblHelpCaption", New String() {"Help_Choice_Category1", "Help_Choice_Category2", "Help_Choice_Category3", "Help_cmdEdit", "Help_cmdDel", "Help_cmdBack", "Help_cmdAdd", "Help_cmdHelp"}, False, False)
                            End If

                        Case CHOICETYPE.File
                            If clsSafe.SAFE Then
                                ShowHelp(Nothing, frmLogIn.limgSmall, TBARTYPE.CANCELOKHELPLOCK, "lblHelpCaption", New String() {"Help_Choice_Files1", "Help_Choice_Files2", "Help_Choice_Files3", "Help_Choice_Files4", "Help_Choice_Files5", "Help_Choice_Files6", "Help_Choice_Files7", "Help_Choice_Files8", "Help_cmdEdit", "Help_cmdDel", "Help_cmdBack", "Help_cmdAdd", "Help_cmdHelp", "Help_cmdLock"}, False, False)
                            Else
                                ShowHelp(Nothing, frmLogIn.limgSmall, TBARTYPE.CANCELOKHELP, "lblHelpCaption", New String() {"Help_Choice_Files1", "Help_Choice_Files2", "Help_Choice_Files3", "Help_Choice_Files4", "Help_Choice_Files5", "Help_Choice_Files6", "Help_Choice_Files7", "Help_Choice_Files8", "Help_cmdEdit", "Help_cmdDel", "Help_cmdBack", "Help_cmdAdd", "Help_cmdHelp"}, False, False)
                            End If

                        Case CHOICETYPE.TAN
                            If clsSafe.SAFE Then
                                ShowHelp(Nothing, frmLogIn.limgSmall, TBARTYPE.CANCELOKHELPLOCK, "lblHelpCaption", New String() {"Help_Choice_TAN1", "Help_Choice_TAN2", "Help_cmdEdit", "Help_cmdDel", "Help_cmdBack", "Help_cmdAdd", "Help_cmdHelp", "Help_cmdLock"}, False, False)
                            Else
                                ShowHelp(Nothing, frmLogIn.limgSmall, TBARTYPE.CANCELOKHELP, "lblHelpCaption", New String() {"Help_Choice_TAN1", "Help_Choice_TAN2", "Help_cmdEdit", "Help_cmdDel", "Help_cmdBack", "Help_cmdAdd", "Help_cmdHelp"}, False, False)
                            End If
                    End Select
                Else
                    ShowHelp(Nothing, frmLogIn.limgSmall, TBARTYPE.CANCELOKHELP, "lblHelpCaption", New String() {"Help_Choice_Safe1", "Help_Choice_Safe2", "Help_cmdEdit", "Help_cmdDel", "Help_Choice_Safe3", "Help_cmdBack", "Help_cmdAdd", "Help_cmdHelp"}, False, False)
                End If
                tbarMain.Buttons(2).Pushed = False

            Case 2
                Lock()
        End Select
        ' The cursor is reset here for every toolbar case, including those that ended in a child
        ' dialog.
        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Rebuilds ladvChoice from scratch for the current mode: clears the rows, then adds one grid
    ''' row per source DataRow, storing values in numbered slots that ladvChoice_CellClick later
    ''' reads back through e.DataRow.
    ''' </summary>
    Public Sub LoadData()
        Cursor.Current = Cursors.WaitCursor

        ' Cells 2 and 3 of template 0 draw from limgSmall in every mode; the mode branches below
        ' assign any further image lists they need.
        CType(ladvChoice.Templates(0).CellTemplates(2), Resco.Controls.ImageCell).ImageList = frmLogIn.limgSmall
        CType(ladvChoice.Templates(0).CellTemplates(3), Resco.Controls.ImageCell).ImageList = frmLogIn.limgSmall

        Dim oRow As DataRow
        Dim tRow As Resco.Controls.Row
        Dim oCRow As DataRow
        Dim tCRow As Resco.Controls.Row
        Dim oFRow As DataRow
        Dim tFRow As Resco.Controls.Row
        Dim intIcon As Integer
        Dim oKRow As DataRow
        Dim tKRow As Resco.Controls.Row
        Dim oTRow As DataRow
        Dim tTRow As Resco.Controls.Row

        Select Case Choice
            ' Database rows use template 0 with five slots: 0 GUID, 1 Name, 2 Path, 3 encrypted
            ' flag, 4 Active. Slot 0 feeds SafeSetActive and SafeDelete, and slots 1 to 3 prefill
            ' the edit form.
            Case CHOICETYPE.Database
                lblChoiceHeader.Text = intLT.getMessage("lblChoiceHeader_Database")

                ladvChoice.DataRows.Clear()
                For Each oRow In clsSettings.SafeGetList.Rows
                    tRow = New Resco.Controls.Row(0, 0, 5)
                    tRow(0) = oRow.Item("GUID")
                    tRow(1) = oRow.Item("Name")
                    tRow(2) = oRow.Item("Path")
                    tRow(3) = oRow.Item("Encrypted")
                    tRow(4) = oRow.Item("Active")
                    ' Encrypted is reduced to 1 or 0, so any non-zero stored value, for example -1
                    ' or 2, ends up as 1; the edit form later turns it into a check state.
                    If oRow.Item("Encrypted") <> 0 Then
                        tRow(3) = 1
                    Else
                        tRow(3) = 0
                    End If
                    ladvChoice.DataRows.Add(tRow)
                Next

            ' Card rows: slot 1 holds the card name, which the click handler uses as the card's
            ' key for picking, copying, editing and deleting; slot 0 stays empty.
            Case CHOICETYPE.Card
                lblChoiceHeader.Text = intLT.getMessage("lblChoiceHeader_Cards")

                ladvChoice.DataRows.Clear()
                CType(ladvChoice.Templates(0).CellTemplates(0), Resco.Controls.ImageCell).ImageList = frmLogIn.limgIcons
                CType(ladvChoice.Templates(1).CellTemplates(0), Resco.Controls.ImageCell).ImageList = frmLogIn.limgIcons
                CType(ladvChoice.Templates(0).CellTemplates(5), Resco.Controls.ImageCell).ImageList = frmLogIn.limgSmall

                For Each oCRow In clsSettings.CardsGetList.Rows
                    ' Cards with Standard = 1 get template 1 with four slots; the click handler
                    ' ignores edit and delete clicks on template 1 rows, so these cards can only
                    ' be picked here.
                    If CInt(oCRow.Item("Standard")) = 1 Then
                        tCRow = New Resco.Controls.Row(1, 1, 4)
                    Else
                        ' Other cards use template 0 with five slots, slot 4 holding a fixed image
                        ' index.
                        tCRow = New Resco.Controls.Row(0, 0, 5)
                        tCRow(4) = 9
                    End If
                    ' Slot 3 gets the image index that frmLogIn.htIcons maps from the card's Icon
                    ' text.
                    tCRow(3) = CInt(frmLogIn.htIcons(oCRow.Item("Icon").ToString()))
                    tCRow(1) = oCRow.Item("Name")
                    ' Slot 2 is the localized fields label, a space and FieldCount, so a card with
                    ' four fields shows the label followed by " 4".
                    tCRow(2) = intLT.getMessage("dtvCardscbxFields") & " " & oCRow.Item("FieldCount")
                    ladvChoice.DataRows.Add(tCRow)
                Next

            ' File rows use seven slots: 0 GUID, 1 Name, 2 display text, 3 and 4 image indexes, 5
            ' Type, 6 CheckOut for type 0 only. The click handler branches on slots 5 and 6 and,
            ' for type 0, reads the path back from the first line of slot 2.
            Case CHOICETYPE.File
                lblChoiceHeader.Text = intLT.getMessage("lblChoiceHeader_File")

                ladvChoice.DataRows.Clear()
                CType(ladvChoice.Templates(0).CellTemplates(5), Resco.Controls.ImageCell).ImageList = frmLogIn.limgSmall

                For Each oFRow In clsSafe.FileList.Rows
                    tFRow = New Resco.Controls.Row(0, 0, 7)
                    tFRow(0) = oFRow.Item("GUID")
                    tFRow(1) = oFRow.Item("Name")

                    Select Case oFRow.Item("Type")
                        ' Type 0 entries: slot 2 is Path, a line break, then Description, which is
                        ' why the click handler splits at the line break to get the path back;
                        ' slot 4's image depends on whether CheckOut is 0.
                        Case 0
                            tFRow(2) = oFRow.Item("Path") & vbNewLine & oFRow.Item("Description")
                            tFRow(3) = 2
                            If oFRow.Item("CheckOut") = 0 Then
                                tFRow(4) = 11
                            Else
                                tFRow(4) = 12
                            End If

                            tFRow(6) = oFRow.Item("CheckOut")
                        ' Types 1 and 2 show only the description; they share slot 3's value and
                        ' differ only in slot 4's image.
                        Case 1
                            tFRow(2) = oFRow.Item("Description")
                            tFRow(3) = 3
                            tFRow(4) = 14
                        Case 2
                            tFRow(2) = oFRow.Item("Description")
                            tFRow(3) = 3
                            tFRow(4) = 13
                    End Select
                    ' Type is stored for every row; slot 6 stays empty for types 1 and 2.
                    tFRow(5) = oFRow.Item("Type")

                    ladvChoice.DataRows.Add(tFRow)
                Next

                ' One player for the window, so Stop and Closing reach a sound that is playing.
                If plrWave Is Nothing Then plrWave = New pocketWorks.dev.Audio.Player

            ' Category rows use six slots: 0 GUID, 1 Name, 2 text, 3 image index, 4 CardDefault, 5
            ' the Image object itself, which a pick hands to the caller as imgIcon.
            Case CHOICETYPE.Category
                lblChoiceHeader.Text = intLT.getMessage("lblChoiceHeader_Category")

                ladvChoice.DataRows.Clear()
                CType(ladvChoice.Templates(0).CellTemplates(0), Resco.Controls.ImageCell).ImageList = frmLogIn.limgIcons

                For Each oKRow In clsSafe.CategoryListFull.Rows
                    tKRow = New Resco.Controls.Row(0, 0, 6)

                    ' The icon index is looked up once and used both as the drawn index and to
                    ' fetch the Image from limgIcons.
                    intIcon = frmLogIn.htIcons(oKRow.Item("Icon").ToString())
                    tKRow(3) = intIcon
                    tKRow(5) = frmLogIn.limgIcons.Images(intIcon)

                    tKRow(0) = oKRow.Item("GUID")
                    tKRow(1) = oKRow.Item("Name")
                    tKRow(2) = oKRow.Item("Description")
                    ' An empty description yields only the record line, for example the label
                    ' followed by " 3" for three items; otherwise the record line follows the
                    ' description on a new line. ItemCount is keyed by the row's first column.
                    If tKRow(2) = "" Then
                        tKRow(2) = intLT.getMessage("lblRecords") & " " & clsSafe.ItemCount(oKRow.Item(0))
                    Else
                        tKRow(2) = tKRow(2) & vbNewLine & intLT.getMessage("lblRecords") & " " & clsSafe.ItemCount(oKRow.Item(0))
                    End If
                    tKRow(4) = oKRow.Item("CardDefault")
                    ladvChoice.DataRows.Add(tKRow)
                Next

            ' TAN rows: slot 0 GUID, 1 ListName, 2 two lines with ListID and Account, 3 and 4
            ' fixed image indexes, 5 Type, which is passed on to frm_TANItems.
            Case CHOICETYPE.TAN
                lblChoiceHeader.Text = intLT.getMessage("lblChoiceHeader_TAN")

                ladvChoice.DataRows.Clear()
                CType(ladvChoice.Templates(0).CellTemplates(5), Resco.Controls.ImageCell).ImageList = frmLogIn.limgSmall
                For Each oTRow In clsSafe.TANListsList.Rows
                    tTRow = New Resco.Controls.Row(0, 0, 6)

                    tTRow(0) = oTRow.Item("GUID")
                    tTRow(1) = oTRow.Item("ListName")
                    tTRow(2) = intLT.getMessage("lblListID") & ": " & oTRow.Item("ListID") & vbNewLine & intLT.getMessage("lblAccount") & ": " & oTRow.Item("Account")
                    tTRow(3) = 4
                    tTRow(4) = 32
                    tTRow(5) = oTRow.Item("Type")

                    ladvChoice.DataRows.Add(tTRow)
                Next

        End Select
        Cursor.Current = Cursors.Default

        ' Turns the input panel off after every rebuild, not only after the first load.
        If sipMain.Enabled = True Then
            sipMain.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Back closes the dialog with Cancel, the same result as toolbar ImageIndex 3.
    ''' </summary>
    Private Sub cmdBack_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBack.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Add button for the current mode; the toolbar's ImageIndex 4 branch repeats this logic.
    ''' </summary>
    Private Sub cmdAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
        Cursor.Current = Cursors.WaitCursor

        Select Case Choice
            Case CHOICETYPE.Database
                ' Same registration limits as the toolbar: more than one database, or any existing
                ' file or TAN list, blocks adding when unregistered.
                If Not License.REGISTERED Then
                    If clsSettings.SafeGetList.Rows.Count > 1 Then
                        Cursor.Current = Cursors.Default
                        MessageBox.Show(intLT.getMessage("msgInf_NotRegistered"), intLT.getMessage("msgCapt_NotRegistered"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                        Exit Sub
                    End If
                End If

                frmDB = New frm_DB(TBARTYPE.CANCELOKHELP, "")
                If frmDB.ShowDialog = Windows.Forms.DialogResult.OK Then
                    LoadData()
                End If
                frmDB.Dispose()

            Case CHOICETYPE.Card
                If clsSafe.SAFE Then
                    frmCards = New frm_Cards(TBARTYPE.CANCELOKHELPLOCK, "")
                Else
                    frmCards = New frm_Cards(TBARTYPE.CANCELOKHELP, "")
                End If
                If frmCards.ShowDialog = Windows.Forms.DialogResult.OK Then
                    LoadData()
                End If
                frmCards.Dispose()

            Case CHOICETYPE.File
                If Not License.REGISTERED Then
                    If clsSafe.FileCount > 0 Then
                        Cursor.Current = Cursors.Default
                        MessageBox.Show(intLT.getMessage("msgInf_NotRegistered"), intLT.getMessage("msgCapt_NotRegistered"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                        Exit Sub
                    End If
                End If

                If clsSafe.SAFE Then
                    frmFile = New frm_File(TBARTYPE.CANCELOKHELPLOCK, False, "")
                Else
                    frmFile = New frm_File(TBARTYPE.CANCELOKHELP, False, "")
                End If
                If frmFile.ShowDialog = Windows.Forms.DialogResult.OK Then
                    LoadData()
                End If
                frmFile.Dispose()

            Case CHOICETYPE.Category
                If clsSafe.SAFE Then
                    frmCategory = New frm_Category(TBARTYPE.CANCELOKHELPLOCK, False, "")
                Else
                    frmCategory = New frm_Category(TBARTYPE.CANCELOKHELP, False, "")
                End If
                If frmCategory.ShowDialog = Windows.Forms.DialogResult.OK Then
                    LoadData()
                End If
                frmCategory.Dispose()

            Case CHOICETYPE.TAN
                If Not License.REGISTERED Then
                    If clsSafe.TANListsCount > 0 Then
                        Cursor.Current = Cursors.Default
                        MessageBox.Show(intLT.getMessage("msgInf_NotRegistered"), intLT.getMessage("msgCapt_NotRegistered"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                        Exit Sub
                    End If
                End If

                If clsSafe.SAFE Then
                    frmTANList = New frm_TANList(TBARTYPE.CANCELOKHELPLOCK, False, "")
                Else
                    frmTANList = New frm_TANList(TBARTYPE.CANCELOKHELP, False, "")
                End If
                If frmTANList.ShowDialog = Windows.Forms.DialogResult.OK Then
                    LoadData()
                End If
                frmTANList.Dispose()
        End Select
        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Database mode only: opens frm_DBAdd. Unlike Add, it is refused for every unregistered user,
    ''' whatever the number of databases.
    ''' </summary>
    Private Sub cmdOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOpen.Click
        If Not License.REGISTERED Then
            MessageBox.Show(intLT.getMessage("msgInf_NotRegistered2"), intLT.getMessage("msgCapt_NotRegistered"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Exit Sub
        End If

        Cursor.Current = Cursors.WaitCursor
        frmDBAdd = New frm_DBAdd(TBARTYPE.CANCELOKHELP)
        If frmDBAdd.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' On OK the shared boolFirstRunStep2 flag is cleared before the list is reloaded.
            boolFirstRunStep2 = False
            LoadData()
        End If
        frmDBAdd.Dispose()
    End Sub

    ''' <summary>
    ''' Single handler for all grid clicks: branches first on the mode, then on e.CellIndex, and
    ''' reads the slot values LoadData stored in e.DataRow. Cells 0 and 1 mostly pick, 2 edits and 3
    ''' deletes; Card cell 5 copies and File cell 5 opens the entry.
    ''' </summary>
    Private Sub ladvChoice_CellClick(ByVal sender As Object, ByVal e As Resco.Controls.CellEventArgs) Handles ladvChoice.CellClick
        Select Case Choice
            Case CHOICETYPE.Database
                Select Case e.CellIndex
                    ' Picking a database closes the window only if SafeSetActive reports success;
                    ' otherwise the list stays open unchanged.
                    Case 0, 1
                        If clsSettings.SafeSetActive(e.DataRow(0).ToString) = True Then
                            Me.DialogResult = Windows.Forms.DialogResult.Yes
                        End If
                    Case 2
                        Cursor.Current = Cursors.WaitCursor
                        frmDB = New frm_DB(TBARTYPE.CANCELOKHELP, e.DataRow(0).ToString)
                        ' The edit form is prefilled from the row before it is shown: name,
                        ' encrypted flag and storage root.
                        frmDB.dtvDB.Items("dtvtxtName").Text = e.DataRow(1)
                        ' Negating the Boolean maps True, which is -1 in VB, to 1 and False to 0,
                        ' the integer values of the Checked and Unchecked states.
                        CType(frmDB.dtvDB.Items("dtvchkSafe"), Resco.Controls.ItemCheckBox).CheckState = -CType(e.DataRow(3), Boolean)
                        ' The storage root is the first folder of the stored path: for
                        ' \Data\safe.db the split gives "", "Data" and "safe.db", so \Data is
                        ' selected.
                        CType(frmDB.dtvDB.Items("dtvcbxStorage"), Resco.Controls.ItemComboBox).SelectedItem = "\" & e.DataRow(2).ToString.Split("\")(1)

                        If frmDB.ShowDialog = Windows.Forms.DialogResult.OK Then
                            LoadData()
                        End If
                        frmDB.Dispose()

                    Case 3
                        ' Three-way question with Cancel as the default: Yes calls SafeDelete with
                        ' True and the row's path, No with False and an empty path, Cancel does
                        ' nothing.
                        Select Case MessageBox.Show(intLT.getMessage("msgQ_DeleteDatabaseFile"), intLT.getMessage("msgCapt_Question"), MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button3)
                            Case Windows.Forms.DialogResult.Cancel
                                Exit Sub
                            Case Windows.Forms.DialogResult.Yes
                                Cursor.Current = Cursors.WaitCursor
                                ' A failed delete shows the retry message and leaves the grid as
                                ' it was.
                                If Not clsSettings.SafeDelete(e.DataRow(0).ToString, True, e.DataRow(2)) Then
                                    Cursor.Current = Cursors.Default
                                    MessageBox.Show(intLT.getMessage("msgErr_TryAgain"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                    Exit Sub
                                End If
                                LoadData()
                            Case Windows.Forms.DialogResult.No
                                Cursor.Current = Cursors.WaitCursor
                                If Not clsSettings.SafeDelete(e.DataRow(0).ToString, False, "") Then
                                    Cursor.Current = Cursors.Default
                                    MessageBox.Show(intLT.getMessage("msgErr_TryAgain"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                    Exit Sub
                                End If
                                LoadData()
                        End Select
                        Cursor.Current = Cursors.Default

                End Select
            Case CHOICETYPE.Card

                Select Case e.CellIndex
                    Case 0, 1
                        ' Card picks count only when bSelect is set; strID receives the card name,
                        ' not a GUID.
                        If bSelect Then
                            strID = e.DataRow(1)
                            Me.DialogResult = Windows.Forms.DialogResult.Yes
                        End If

                    ' Copy by name through CardCopyCard; success reloads the list, failure only
                    ' plays the DISABLED sound.
                    Case 5
                        Cursor.Current = Cursors.WaitCursor
                        If clsSettings.CardCopyCard(e.DataRow(1).ToString()) Then
                            LoadData()
                        Else
                            SoundHint(SOUNDTYPE.DISABLED)
                        End If
                        Cursor.Current = Cursors.Default
                    Case 2
                        ' Rows drawn with template 1, the standard cards, cannot be edited or
                        ' deleted from here.
                        If ladvChoice.DataRows.Item(e.RowIndex).TemplateIndex = 1 Then Exit Sub

                        Cursor.Current = Cursors.WaitCursor
                        If clsSafe.SAFE Then
                            frmCards = New frm_Cards(TBARTYPE.CANCELOKHELPLOCK, e.DataRow(1))
                        Else
                            frmCards = New frm_Cards(TBARTYPE.CANCELOKHELP, e.DataRow(1))
                        End If
                        If frmCards.ShowDialog = Windows.Forms.DialogResult.OK Then
                            LoadData()
                        End If
                        frmCards.Dispose()
                    Case 3
                        If ladvChoice.DataRows.Item(e.RowIndex).TemplateIndex = 1 Then Exit Sub

                        ' OK/Cancel question with Cancel as the default button.
                        Select Case MessageBox.Show(intLT.getMessage("msgQ_DeleteCard"), intLT.getMessage("msgCapt_Question"), MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                            Case Windows.Forms.DialogResult.Cancel
                                Exit Sub
                            Case Windows.Forms.DialogResult.OK
                                Cursor.Current = Cursors.WaitCursor
                                If Not clsSettings.CardsDeleteCard(e.DataRow(1)) Then
                                    Cursor.Current = Cursors.Default
                                    MessageBox.Show(intLT.getMessage("msgErr_TryAgain"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                    Exit Sub
                                End If
                                LoadData()
                        End Select
                End Select

            Case CHOICETYPE.Category
                Select Case e.CellIndex
                    Case 0, 1
                        ' A category pick needs CategorySetActive to succeed; then GUID, name and
                        ' the Image stored in slot 5 are set for the caller before the window
                        ' closes with Yes.
                        If clsSafe.CategorySetActive(e.DataRow(0).ToString) Then

                            strGUID = e.DataRow(0).ToString
                            strID = e.DataRow(1)
                            imgIcon = CType(e.DataRow(5), Image)
                            Me.DialogResult = Windows.Forms.DialogResult.Yes
                        End If

                    Case 2
                        If clsSafe.SAFE Then
                            frmCategory = New frm_Category(TBARTYPE.CANCELOKHELPLOCK, True, e.DataRow(0).ToString)
                        Else
                            frmCategory = New frm_Category(TBARTYPE.CANCELOKHELP, True, e.DataRow(0).ToString)
                        End If
                        If frmCategory.ShowDialog = Windows.Forms.DialogResult.OK Then
                            LoadData()
                        End If
                        frmCategory.Dispose()

                    Case 3
                        Select Case MessageBox.Show(intLT.getMessage("msgQ_DeleteCategory"), intLT.getMessage("msgCapt_Question"), MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                            Case Windows.Forms.DialogResult.Cancel
                                Exit Sub
                            Case Windows.Forms.DialogResult.OK
                                Cursor.Current = Cursors.WaitCursor
                                ' Deletes with True and an empty string; on success the list
                                ' reloads and strID is cleared.
                                If Not clsSafe.CategoryDelete(e.DataRow(0).ToString, True, "") Then
                                    Cursor.Current = Cursors.Default
                                    MessageBox.Show(intLT.getMessage("msgErr_TryAgain"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                    Exit Sub
                                End If
                                LoadData()

                                strID = ""
                        End Select
                End Select

            Case CHOICETYPE.File
                Select Case e.CellIndex
                    ' Cell 5 opens the entry according to its Type in slot 5: 0 checks a stored
                    ' file out or back in, 1 shows it in frm_Signature, 2 toggles audio playback.
                    Case 5
                        Select Case e.DataRow(5)
                            Case 0
                                Cursor.Current = Cursors.WaitCursor
                                ' Slot 6 holds CheckOut: 0 leads to writing the file out and
                                ' checking it out, 1 to checking it back in.
                                Select Case e.DataRow(6)
                                    Case 0
                                        ' The stored path is the first line of slot 2, and its
                                        ' folder is that path with the last segment removed and
                                        ' trailing backslashes trimmed, so \My Documents\a.txt
                                        ' gives \My Documents. If a file already sits at the path
                                        ' or the folder is missing, the user must choose a new
                                        ' location; otherwise the file is checked out to its
                                        ' stored path directly.
                                        If IO.File.Exists(e.DataRow(2).ToString.Split(vbNewLine)(0)) = True Or Not IO.Directory.Exists(e.DataRow(2).ToString.Split(vbNewLine)(0).Replace(e.DataRow(2).ToString.Split(vbNewLine)(0).Split("\")(e.DataRow(2).ToString.Split(vbNewLine)(0).Split("\").Length - 1), "").TrimEnd(CType("\", Char))) Then
                                            Cursor.Current = Cursors.Default
                                            MessageBox.Show(intLT.getMessage("msgInf_FileFolder"), intLT.getMessage("msgCapt_Notice"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                                            Dim dlgSave As New SaveFileDialog
                                            dlgSave.FileName = e.DataRow(2).ToString.Split(vbNewLine)(0)
                                            ' The filter is built from the text after the last
                                            ' dot, so a.txt gives txt|*.txt.
                                            dlgSave.Filter = dlgSave.FileName.Split(".")(dlgSave.FileName.Split(".").Length - 1).Replace(".", "") & "|*." & dlgSave.FileName.Split(".")(dlgSave.FileName.Split(".").Length - 1).Replace(".", "")

                                            ' Repeats the save dialog until FileEditPath accepts
                                            ' the chosen path or the user cancels; each rejection
                                            ' plays the DISABLED sound.
                                            Do
                                                If dlgSave.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub
                                                ' Forward slashes become backslashes, and any file
                                                ' already at the target is deleted before the new
                                                ' path is recorded.
                                                dlgSave.FileName = dlgSave.FileName.Replace("/", "\")
                                                If IO.File.Exists(dlgSave.FileName) Then IO.File.Delete(dlgSave.FileName)
                                                If clsSafe.FileEditPath(e.DataRow(0).ToString, dlgSave.FileName) = True Then
                                                    ' The check out runs only after the new path is
                                                    ' stored; on success the user may open the file with
                                                    ' the shell, and the list reloads whatever the
                                                    ' answer.
                                                    If clsSafe.FileCheckOut(e.DataRow(0).ToString) = True Then

                                                        If MessageBox.Show(String.Format(intLT.getMessage("msgInf_FileCheckedOut"), dlgSave.FileName), intLT.getMessage("msgCapt_Notice"), MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                                                            OpenNETCF.Diagnostics.Process.Start(dlgSave.FileName, "")
                                                        End If
                                                        LoadData()
                                                    End If
                                                    ' The loop ends after any accepted path, whether or
                                                    ' not the check out then succeeds.
                                                    Exit Do
                                                Else
                                                    SoundHint(SOUNDTYPE.DISABLED)
                                                End If
                                            Loop
                                        ElseIf clsSafe.FileCheckOut(e.DataRow(0).ToString) = True Then
                                            ' Path is free and its folder exists: check out in
                                            ' place, followed by the same optional open and the
                                            ' reload.
                                            If MessageBox.Show(String.Format(intLT.getMessage("msgInf_FileCheckedOut"), e.DataRow(2).ToString.Split(vbNewLine)(0)), intLT.getMessage("msgCapt_Notice"), MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                                                OpenNETCF.Diagnostics.Process.Start(e.DataRow(2).ToString.Split(vbNewLine)(0), "")
                                            End If
                                            LoadData()
                                        End If
                                    Case 1
                                        ' Check in is tried only while the file is still on disk
                                        ' at the stored path; otherwise only the DISABLED sound
                                        ' plays.
                                        If IO.File.Exists(e.DataRow(2).ToString.Split(vbNewLine)(0)) Then
                                            SoundHint(SOUNDTYPE.MENUOPEN)
                                            If clsSafe.FileCheckIn(e.DataRow(0).ToString) = True Then LoadData()
                                        Else
                                            SoundHint(SOUNDTYPE.DISABLED)
                                        End If
                                End Select
                            Case 1
                                Cursor.Current = Cursors.WaitCursor
                                SoundHint(SOUNDTYPE.MENUOPEN)
                                If clsSafe.SAFE Then
                                    ' The signature viewer gets its bytes written into its stMem
                                    ' stream before ShowDialog, taken from the FileData column
                                    ' that FileLoad returns for the row's GUID.
                                    frmSignature = New frm_Signature(TBARTYPE.BACKHELPLOCK, False, True)
                                Else
                                    frmSignature = New frm_Signature(TBARTYPE.BACKHELP, False, True)
                                End If
                                Dim Data() As Byte
                                Data = CType(clsSafe.FileLoad(e.DataRow(0).ToString)("FileData"), Byte())
                                frmSignature.stMem.Write(Data, 0, Data.Length)
                                frmSignature.ShowDialog()
                                frmSignature.Dispose()
                            Case 2
                                Cursor.Current = Cursors.WaitCursor
                                ' The same cell toggles: with nothing playing, the FileData bytes
                                ' are wrapped in a MemoryStream and played; while playing, a click
                                ' stops playback.
                                If Not plrWave.Playing Then
                                    Dim mStream As IO.Stream
                                    mStream = New IO.MemoryStream(CType(clsSafe.FileLoad(e.DataRow(0).ToString)("FileData"), Byte()))
                                    SoundHint(SOUNDTYPE.RECBEGIN)
                                    plrWave.Play(mStream)
                                Else
                                    plrWave.Stop()
                                    SoundHint(SOUNDTYPE.RECEND)
                                End If
                        End Select
                    ' Editing a file entry stops playback first; an exception from the edit dialog
                    ' is swallowed and the form is still disposed.
                    Case 2
                        Cursor.Current = Cursors.WaitCursor
                        If clsSafe.SAFE Then
                            frmFile = New frm_File(TBARTYPE.CANCELOKHELPLOCK, True, e.DataRow(0).ToString)
                        Else
                            frmFile = New frm_File(TBARTYPE.CANCELOKHELP, True, e.DataRow(0).ToString)
                        End If
                        plrWave.Stop()
                        Try
                            If frmFile.ShowDialog = Windows.Forms.DialogResult.OK Then
                                LoadData()
                            End If
                        Catch ex As Exception

                        End Try
                        frmFile.Dispose()
                    Case 3
                        Select Case e.DataRow(5)
                            Case 0
                                ' Type 0 delete, Yes being the default. Yes first checks the
                                ' stored path: a file there is deleted only if the user agrees,
                                ' otherwise the whole action stops; then FileDeleteFile runs with
                                ' True. No calls FileDeleteFile with False, Cancel does nothing.
                                Select Case MessageBox.Show(intLT.getMessage("msgQ_RestoreFile"), intLT.getMessage("msgCapt_Question"), MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                                    Case Windows.Forms.DialogResult.Yes
                                        If IO.File.Exists(e.DataRow(2).ToString.Split(vbNewLine)(0)) Then
                                            Select Case MessageBox.Show(intLT.getMessage("msgQ_FileExists"), intLT.getMessage("msgCapt_Question"), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                                                Case Windows.Forms.DialogResult.Yes
                                                    Cursor.Current = Cursors.WaitCursor
                                                    IO.File.Delete(e.DataRow(2).ToString.Split(vbNewLine)(0))
                                                Case Windows.Forms.DialogResult.No
                                                    Exit Sub
                                            End Select
                                        End If
                                        Cursor.Current = Cursors.WaitCursor
                                        If clsSafe.FileDeleteFile(e.DataRow(0).ToString, True) = False Then
                                            Cursor.Current = Cursors.Default
                                            MessageBox.Show(intLT.getMessage("msgErr_TryAgain"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                            Exit Sub
                                        Else
                                            LoadData()
                                        End If
                                    Case Windows.Forms.DialogResult.No
                                        Cursor.Current = Cursors.WaitCursor
                                        If clsSafe.FileDeleteFile(e.DataRow(0).ToString, False) = False Then
                                            Cursor.Current = Cursors.Default
                                            MessageBox.Show(intLT.getMessage("msgErr_TryAgain"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                            Exit Sub
                                        Else
                                            LoadData()
                                        End If
                                    Case Windows.Forms.DialogResult.Cancel
                                        Exit Sub
                                End Select

                            ' Types 1 and 2 are removed through FileDeleteNote after an OK/Cancel
                            ' question.
                            Case Else
                                Select Case MessageBox.Show(intLT.getMessage("msgQ_DeleteNote"), intLT.getMessage("msgCapt_Question"), MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                                    Case Windows.Forms.DialogResult.OK
                                        Cursor.Current = Cursors.WaitCursor
                                        If clsSafe.FileDeleteNote(e.DataRow(0).ToString) = False Then
                                            Cursor.Current = Cursors.Default
                                            MessageBox.Show(intLT.getMessage("msgErr_TryAgain"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                            Exit Sub
                                        Else
                                            LoadData()
                                        End If
                                    Case Else
                                        Exit Sub
                                End Select
                        End Select
                End Select

            Case CHOICETYPE.TAN
                Select Case e.CellIndex
                    Case 2
                        Cursor.Current = Cursors.WaitCursor
                        If clsSafe.SAFE Then
                            frmTANList = New frm_TANList(TBARTYPE.CANCELOKHELPLOCK, True, e.DataRow(0).ToString)
                        Else
                            frmTANList = New frm_TANList(TBARTYPE.CANCELOKHELP, True, e.DataRow(0).ToString)
                        End If
                        If frmTANList.ShowDialog = Windows.Forms.DialogResult.OK Then
                            LoadData()
                        End If
                        frmTANList.Dispose()
                    Case 3
                        Select Case MessageBox.Show(intLT.getMessage("msgQ_DeleteTANList"), intLT.getMessage("msgCapt_Question"), MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                            Case Windows.Forms.DialogResult.OK
                                Cursor.Current = Cursors.WaitCursor
                                If Not clsSafe.TANDeleteList(e.DataRow(0).ToString) Then
                                    Cursor.Current = Cursors.Default
                                    MessageBox.Show(intLT.getMessage("msgErr_TryAgain"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                    Exit Sub
                                End If
                                LoadData()
                        End Select
                    ' Cells 0, 1 and 5 open the list's items: TANGetItems loads them for the GUID
                    ' and frm_TANItems shows them with the name and Type from slots 1 and 5; no
                    ' reload follows.
                    Case 0, 1, 5
                        Cursor.Current = Cursors.WaitCursor

                        Dim dtb As DataTable

                        dtb = clsSafe.TANGetItems(e.DataRow(0).ToString, True)
                        If clsSafe.SAFE Then
                            frmTANItems = New frm_TANItems(TBARTYPE.BACKHELPLOCK, e.DataRow(1), dtb, True, e.DataRow(5), e.DataRow(0).ToString)
                        Else
                            frmTANItems = New frm_TANItems(TBARTYPE.BACKHELP, e.DataRow(1), dtb, True, e.DataRow(5), e.DataRow(0).ToString)
                        End If
                        frmTANItems.ShowDialog()
                        frmTANItems.Dispose()

                End Select
        End Select

        ' Restores the default cursor after any branch that did not exit early.
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub frm_Choice_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' The lock events are Shared: a window that is gone lets go of them.
        RemoveHandler Locked, AddressOf LockScreen
        RemoveHandler UnLocked, AddressOf UnlockScreen
    End Sub

    ''' <summary>
    ''' Stops any sound that is playing, then refuses to close while clsSafe.LOCKED is set, playing
    ''' the DISABLED sound instead.
    ''' </summary>
    Private Sub frm_Choice_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        If Not plrWave Is Nothing Then
            If plrWave.Playing = True Then
                plrWave.Stop()
            End If
        End If

        If Not clsSafe Is Nothing Then
            If clsSafe.LOCKED Then
                ' --- Beenden verhindern
                SoundHint(SOUNDTYPE.DISABLED)
                e.Cancel = True
            End If
        End If
    End Sub

#Region " Resize-Funktionen "

    ''' <summary>
    ''' Classifies the shape by Height/Width and stores it in the shared swtScreen before laying
    ''' out: above 0.75 and below 1 is square, 1 or more portrait, anything else landscape. So 240
    ''' wide by 320 high gives 1.33, portrait; 240 by 188 gives 0.78, square; 320 by 240 gives
    ''' exactly 0.75, landscape.
    ''' </summary>
    Private Sub frm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        If Me.Height / Me.Width > 0.75 And Me.Height / Me.Width < 1 Then
            swtScreen = screenTypeEnum.square
            doResize()
        ElseIf Me.Height / Me.Width >= 1 Then
            swtScreen = screenTypeEnum.portrait
            doResize()
        Else
            swtScreen = screenTypeEnum.landscape
            doResize()
        End If
    End Sub

    ''' <summary>
    ''' Fixed pixel layouts per shape. Square and portrait differ only in the heights of pnlChoice
    ''' and ladvChoice; landscape widens everything to 320.
    ''' </summary>
    Public Sub doResize()
        Select Case swtScreen
            Case screenTypeEnum.square
                pnlChoice.Bounds = New Rectangle(0, 0, 240, 188)
                pnlChoiceMenu.Bounds = New Rectangle(0, 2, 240, 32)
                cmdBack.Bounds = New Rectangle(4, 4, 112, 24)
                pnlChoiceHeader.Bounds = New Rectangle(0, 36, 240, 18)
                lblChoiceHeader.Bounds = New Rectangle(0, 2, 240, 18)
                ladvChoice.Bounds = New Rectangle(0, 54, 240, 135)
                ' In Database mode cmdAdd and cmdOpen share the space to the right of cmdBack; in
                ' the other modes cmdAdd takes it alone and cmdOpen is hidden.
                If Choice = CHOICETYPE.Database Then
                    cmdAdd.Bounds = New Rectangle(124, 4, 52, 24)
                    cmdOpen.Bounds = New Rectangle(184, 4, 52, 24)
                    cmdOpen.Visible = True
                Else
                    cmdAdd.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleLeft
                    cmdAdd.Bounds = New Rectangle(124, 4, 112, 24)
                    cmdOpen.Visible = False
                End If

                ' Template 0 cells from the left: 0 icon, 1 name, 4 at 177, 5 at 179, 2 at 195, 3
                ' at 211; these indexes are what ladvChoice_CellClick receives as e.CellIndex.
                ladvChoice.Templates(0).CellTemplates(0).Bounds = New Rectangle(0, 0, 24, 24)
                ladvChoice.Templates(0).CellTemplates(1).Bounds = New Rectangle(24, 0, 157, 24)
                ladvChoice.Templates(0).CellTemplates(2).Bounds = New Rectangle(195, 0, 16, 24)
                ladvChoice.Templates(0).CellTemplates(3).Bounds = New Rectangle(211, 0, 16, 24)
                ladvChoice.Templates(0).CellTemplates(4).Bounds = New Rectangle(177, 0, 4, 24)
                ladvChoice.Templates(0).CellTemplates(5).Bounds = New Rectangle(179, 0, 16, 24)

                ' Template 1 rows have four cells, and cell 3 is 12 pixels wide instead of 16.
                ladvChoice.Templates(1).CellTemplates(0).Bounds = New Rectangle(0, 0, 24, 24)
                ladvChoice.Templates(1).CellTemplates(1).Bounds = New Rectangle(24, 0, 157, 24)
                ladvChoice.Templates(1).CellTemplates(2).Bounds = New Rectangle(177, 0, 4, 24)
                ladvChoice.Templates(1).CellTemplates(3).Bounds = New Rectangle(179, 0, 12, 24)
            Case screenTypeEnum.portrait
                pnlChoice.Bounds = New Rectangle(0, 0, 240, 268)
                pnlChoiceMenu.Bounds = New Rectangle(0, 2, 240, 32)
                cmdBack.Bounds = New Rectangle(4, 4, 112, 24)
                pnlChoiceHeader.Bounds = New Rectangle(0, 36, 240, 18)
                lblChoiceHeader.Bounds = New Rectangle(0, 2, 240, 18)
                ladvChoice.Bounds = New Rectangle(0, 54, 240, 214)
                If Choice = CHOICETYPE.Database Then
                    cmdAdd.Bounds = New Rectangle(124, 4, 52, 24)
                    cmdOpen.Bounds = New Rectangle(184, 4, 52, 24)
                    cmdOpen.Visible = True
                Else
                    cmdAdd.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleLeft
                    cmdAdd.Bounds = New Rectangle(124, 4, 112, 24)
                    cmdOpen.Visible = False
                End If

                ladvChoice.Templates(0).CellTemplates(0).Bounds = New Rectangle(0, 0, 24, 24)
                ladvChoice.Templates(0).CellTemplates(1).Bounds = New Rectangle(24, 0, 157, 24)
                ladvChoice.Templates(0).CellTemplates(2).Bounds = New Rectangle(195, 0, 16, 24)
                ladvChoice.Templates(0).CellTemplates(3).Bounds = New Rectangle(211, 0, 16, 24)
                ladvChoice.Templates(0).CellTemplates(4).Bounds = New Rectangle(177, 0, 4, 24)
                ladvChoice.Templates(0).CellTemplates(5).Bounds = New Rectangle(179, 0, 16, 24)

                ladvChoice.Templates(1).CellTemplates(0).Bounds = New Rectangle(0, 0, 24, 24)
                ladvChoice.Templates(1).CellTemplates(1).Bounds = New Rectangle(24, 0, 157, 24)
                ladvChoice.Templates(1).CellTemplates(2).Bounds = New Rectangle(177, 0, 4, 24)
                ladvChoice.Templates(1).CellTemplates(3).Bounds = New Rectangle(179, 0, 12, 24)
            Case screenTypeEnum.landscape
                pnlChoice.Bounds = New Rectangle(0, 0, 320, 188)
                pnlChoiceMenu.Bounds = New Rectangle(0, 2, 320, 32)
                cmdBack.Bounds = New Rectangle(4, 4, 112, 24)
                pnlChoiceHeader.Bounds = New Rectangle(0, 36, 320, 18)
                lblChoiceHeader.Bounds = New Rectangle(0, 2, 320, 18)
                ladvChoice.Bounds = New Rectangle(0, 54, 320, 135)
                If Choice = CHOICETYPE.Database Then
                    cmdAdd.Bounds = New Rectangle(124, 4, 90, 24)
                    cmdOpen.Bounds = New Rectangle(222, 4, 90, 24)
                    cmdOpen.Visible = True
                Else
                    cmdAdd.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleLeft
                    cmdAdd.Bounds = New Rectangle(124, 4, 112, 24)
                    cmdOpen.Visible = False
                End If

                ' Landscape gives template 0's name cell 237 pixels instead of 157 and shifts the
                ' cells after it 80 pixels to the right.
                ladvChoice.Templates(0).CellTemplates(0).Bounds = New Rectangle(0, 0, 24, 24)
                ladvChoice.Templates(0).CellTemplates(1).Bounds = New Rectangle(24, 0, 237, 24)
                ladvChoice.Templates(0).CellTemplates(2).Bounds = New Rectangle(275, 0, 16, 24)
                ladvChoice.Templates(0).CellTemplates(3).Bounds = New Rectangle(291, 0, 16, 24)
                ladvChoice.Templates(0).CellTemplates(4).Bounds = New Rectangle(257, 0, 4, 24)
                ladvChoice.Templates(0).CellTemplates(5).Bounds = New Rectangle(259, 0, 16, 24)

                ladvChoice.Templates(1).CellTemplates(0).Bounds = New Rectangle(0, 0, 24, 24)
                ' Template 1's name cell keeps 157 pixels, while its cells 2 and 3 move right in
                ' step with template 0.
                ladvChoice.Templates(1).CellTemplates(1).Bounds = New Rectangle(24, 0, 157, 24)
                ladvChoice.Templates(1).CellTemplates(2).Bounds = New Rectangle(257, 0, 4, 24)
                ladvChoice.Templates(1).CellTemplates(3).Bounds = New Rectangle(259, 0, 12, 24)
        End Select

    End Sub
#End Region

End Class
