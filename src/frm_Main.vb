''' <summary>
''' Shows the records of one category of the open safe as an expandable list, with a toolbar, a
''' pop-up menu and buttons that open modal dialogs for categories, records, cards, files and TAN
''' lists. A category is chosen at load or through cmdCategory; LoadData fills ladvMain with one
''' closed header row per record from clsSafe.ItemList, and a tap on a header makes OpenRecord
''' insert value and password rows below it, which CloseRecord removes again. strCategoryID holds
''' the category the list shows, and every edit or delete reloads the list through LoadData with it.
''' advL_MenuSys is one list control reused by three menus; its Text holds the ID of the open menu,
''' or "" when none is open. Idle-timer and lock events are hooked in Load and the lock events
''' unhooked in Disposed, while Closing refuses to close while the safe is locked or SafeClose
''' fails.
''' </summary>
Public Class frm_Main
Inherits System.Windows.Forms.Form

   Public Sub New()
      MyBase.New()

      'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
      InitializeComponent()

      'Fügen Sie eine beliebige Initialisierung nach dem InitializeComponent()-Aufruf hinzu.
   End Sub

#Region "Module Member"
   ''' <summary>
   ''' Toolbar layout handed to FillToolBar in Load; set only by the Friend constructor, so the
   ''' parameterless constructor leaves it at the enum's default value.
   ''' </summary>
   Private ToolBarType As TBARTYPE
   ''' <summary>
   ''' Helper whose LoadIcons fills frmLogIn's icon list during Load.
   ''' </summary>
   Private clsHelper As New int_pW_Helper

   ''' <summary>
   ''' Dialog references reused from call to call: each handler builds a new instance, shows it
   ''' modally and disposes it, so none of them outlives the handler that created it.
   ''' </summary>
   Private frmChoice As frm_Choice
   Private frmInfo As frm_Info
   Private frmCards As frm_Cards
   Private frmCardImEx As frm_CardImEx
   Private frmCategory As frm_Category
   Private frmPassword As frm_Password
   Private frmItem As frm_Item
   Private frmDetails As frm_Details
   Private frmFile As frm_File
   Private frmImEx As frm_ImEx
   Private frmPWGen As frm_PWGen
   Private frmTANList As frm_TANList

   ''' <summary>
   ''' ID of the category the list shows. LoadData sets it and ResetData clears it to ""; cmdRecord
   ''' and the "new record" menu entry send the user to the category chooser while it is empty.
   ''' </summary>
   Private strCategoryID As String
   ''' <summary>
   ''' Safe name shown in the header; it is Public and read in Load, so it must be set before the
   ''' form loads.
   ''' </summary>
   Public strSafeName As String
   ''' <summary>
   ''' Display name of the current category, used only for the header text and as the preselection
   ''' handed to the category chooser.
   ''' </summary>
   Private strCategoryName As String

   ''' <summary>
   ''' Button labels read once by LoadText and used only by the landscape layout in doResize; the
   ''' square and portrait layouts show those three buttons without text.
   ''' </summary>
   Private txtCmdRecord As String
   Private txtCmdFile As String
   Private txtCmdTAN As String

#End Region

   ''' <summary>
   ''' Stores the toolbar layout only after Me.New() has run InitializeComponent, so the controls
   ''' exist before Load reads this value.
   ''' </summary>
   Friend Sub New(ByVal ToolBarType As TBARTYPE)
      Me.New()
      Me.ToolBarType = ToolBarType
   End Sub

   ''' <summary>
   ''' Wires events, applies images, fonts, texts and colours, fills the toolbar, picks the first
   ''' category and builds the header; the cursor stays in wait state until the category's rows are
   ''' loaded.
   ''' </summary>
   Private Sub frm_Main_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

      Cursor.Current = Cursors.WaitCursor

      ' The events are Shared and this window is opened again at each log in: one handler each.
      RemoveHandler cls_IdleTimer.AppTimeout, AddressOf TimeOut
      RemoveHandler cls_IdleTimer.StandBy, AddressOf StandByLeft
      AddHandler cls_IdleTimer.AppTimeout, AddressOf TimeOut
      AddHandler cls_IdleTimer.StandBy, AddressOf StandByLeft

      ' Added without a prior RemoveHandler; frm_Main_Disposed removes these two, so each window
      ' instance holds them only while it exists.
      AddHandler modMain.Locked, AddressOf LockScreen
      AddHandler modMain.UnLocked, AddressOf UnlockScreen

      ' Button images come from the image lists owned by frmLogIn and from this form's limgLarge,
      ' so frmLogIn must have been created and have its lists filled before this form loads.
      cmdCategory.Image = frmLogIn.limgSmall.Images(29)
      cmdRecord.Image = frmLogIn.limgSmall.Images(18)
      cmdFile.Image = limgLarge.Images(12)
      cmdTAN.Image = limgLarge.Images(13)

      ' Templates 0 and 1 (closed and open record headers) take icons in cells 0, 2, 3 and 4;
      ' templates 2 and 3 (value and password rows) only in cell 2, the copy button that the
      ' cell-click handler reacts to.
      CType(ladvMain.Templates(0).CellTemplates(0), Resco.Controls.ImageCell).ImageList = frmLogIn.limgSmall
      CType(ladvMain.Templates(0).CellTemplates(2), Resco.Controls.ImageCell).ImageList = frmLogIn.limgSmall
      CType(ladvMain.Templates(0).CellTemplates(3), Resco.Controls.ImageCell).ImageList = frmLogIn.limgSmall
      CType(ladvMain.Templates(0).CellTemplates(4), Resco.Controls.ImageCell).ImageList = frmLogIn.limgSmall

      CType(ladvMain.Templates(1).CellTemplates(0), Resco.Controls.ImageCell).ImageList = frmLogIn.limgSmall
      CType(ladvMain.Templates(1).CellTemplates(2), Resco.Controls.ImageCell).ImageList = frmLogIn.limgSmall
      CType(ladvMain.Templates(1).CellTemplates(3), Resco.Controls.ImageCell).ImageList = frmLogIn.limgSmall
      CType(ladvMain.Templates(1).CellTemplates(4), Resco.Controls.ImageCell).ImageList = frmLogIn.limgSmall

      CType(ladvMain.Templates(2).CellTemplates(2), Resco.Controls.ImageCell).ImageList = frmLogIn.limgSmall

      CType(ladvMain.Templates(3).CellTemplates(2), Resco.Controls.ImageCell).ImageList = frmLogIn.limgSmall

      ' Each text cell keeps its font name and style but grows by the user's FONTSIZE setting;
      ' with a template font of 8 and FONTSIZE 2 the cell gets a 10-point font. This runs once per
      ' load, so the templates of a new window always start from the size they had before.
      CType(ladvMain.Templates(0).CellTemplates(1), Resco.Controls.TextCell).TextFont = New System.Drawing.Font(CType(ladvMain.Templates(0).CellTemplates(1), Resco.Controls.TextCell).TextFont.Name, CType(ladvMain.Templates(0).CellTemplates(1), Resco.Controls.TextCell).TextFont.Size + modMain.clsSettings.FONTSIZE, CType(ladvMain.Templates(0).CellTemplates(1), Resco.Controls.TextCell).TextFont.Style)
      CType(ladvMain.Templates(1).CellTemplates(1), Resco.Controls.TextCell).TextFont = New System.Drawing.Font(CType(ladvMain.Templates(1).CellTemplates(1), Resco.Controls.TextCell).TextFont.Name, CType(ladvMain.Templates(1).CellTemplates(1), Resco.Controls.TextCell).TextFont.Size + modMain.clsSettings.FONTSIZE, CType(ladvMain.Templates(1).CellTemplates(1), Resco.Controls.TextCell).TextFont.Style)
      CType(ladvMain.Templates(2).CellTemplates(0), Resco.Controls.TextCell).TextFont = New System.Drawing.Font(CType(ladvMain.Templates(2).CellTemplates(0), Resco.Controls.TextCell).TextFont.Name, CType(ladvMain.Templates(2).CellTemplates(0), Resco.Controls.TextCell).TextFont.Size + modMain.clsSettings.FONTSIZE, CType(ladvMain.Templates(2).CellTemplates(0), Resco.Controls.TextCell).TextFont.Style)
      CType(ladvMain.Templates(2).CellTemplates(1), Resco.Controls.TextCell).TextFont = New System.Drawing.Font(CType(ladvMain.Templates(2).CellTemplates(1), Resco.Controls.TextCell).TextFont.Name, CType(ladvMain.Templates(2).CellTemplates(1), Resco.Controls.TextCell).TextFont.Size + modMain.clsSettings.FONTSIZE, CType(ladvMain.Templates(2).CellTemplates(1), Resco.Controls.TextCell).TextFont.Style)
      CType(ladvMain.Templates(3).CellTemplates(0), Resco.Controls.TextCell).TextFont = New System.Drawing.Font(CType(ladvMain.Templates(3).CellTemplates(0), Resco.Controls.TextCell).TextFont.Name, CType(ladvMain.Templates(3).CellTemplates(0), Resco.Controls.TextCell).TextFont.Size + modMain.clsSettings.FONTSIZE, CType(ladvMain.Templates(3).CellTemplates(0), Resco.Controls.TextCell).TextFont.Style)
      CType(ladvMain.Templates(3).CellTemplates(1), Resco.Controls.TextCell).TextFont = New System.Drawing.Font(CType(ladvMain.Templates(3).CellTemplates(1), Resco.Controls.TextCell).TextFont.Name, CType(ladvMain.Templates(3).CellTemplates(1), Resco.Controls.TextCell).TextFont.Size + modMain.clsSettings.FONTSIZE, CType(ladvMain.Templates(3).CellTemplates(1), Resco.Controls.TextCell).TextFont.Style)


      ' LoadText must run before doResize builds the landscape layout, since that layout reads the
      ' button captions cached here.
      LoadText()
      LoadColors()

      ' FillToolBar builds the toolbar buttons from ToolBarType; only after this do the Buttons(0)
      ' and Buttons(2) indexes used below exist.
      modMain.FillToolBar(tbarMain, ToolBarType)

      ' Toolbar button 2 is shown only when clsSafe.SAFE is true, matching the choice every dialog
      ' in this form makes between the LOCK and non-LOCK toolbar variants.
      If modMain.clsSafe.SAFE = True Then
         tbarMain.Buttons(2).Visible = True
      Else
         tbarMain.Buttons(2).Visible = False
      End If

      ' Refreshes frmLogIn's icon list and icon table before any list rows are drawn; image 23 of
      ' limgSmall is passed along to LoadIcons.
      With frmLogIn
         .strarrIcons = clsHelper.LoadIcons(frmLogIn.limgIcons, frmLogIn.limgSmall.Images(23), frmLogIn.htIcons)
      End With
      SoundHint(SOUNDTYPE.UNLOCK)

      ' On the second step of a first run the assistant runs once and the flag is cleared first,
      ' so a later load of this window goes straight to the active category. If the assistant
      ' returns True, the category chooser is opened in place of loading the active category.
      If modMain.boolFirstRunStep2 = True Then
         Dim myAssistent As New cls_Assistent
         boolFirstRunStep2 = False
         If myAssistent.SecondStep(frmLogIn.limgSmall, modMain.clsSafe) = True Then
            cmdCategory.PerformClick()
         Else
            Call LoadData(clsSafe.CategoryGetActive(strCategoryName))
         End If
         myAssistent = Nothing
      Else
         Call LoadData(clsSafe.CategoryGetActive(strCategoryName))
      End If

      ' Default category icon (image 19) drawn against the menu colour; cmdCategory_Click replaces
      ' it with the chosen category's icon and ResetData restores it.
      pbxCategory.Image = FakeTransparency(New Bitmap(frmLogIn.limgSmall.Images(19)), wkMenuColor)

      ' The header reads "safe / category" once a category name is known, otherwise the safe name
      ' alone.
      If strCategoryName <> "" Then
         lblMainHeader.Text = strSafeName & " / " & strCategoryName
      Else
         lblMainHeader.Text = strSafeName
      End If
      ' Headers over 30 characters keep their first 28 and gain "...": a 35-character header
      ' becomes 28 + 3 = 31 characters. The same rule is repeated in cmdCategory_Click and
      ' ResetData.
      If lblMainHeader.Text.Length > 30 Then
         lblMainHeader.Text = lblMainHeader.Text.Substring(0, 28) & "..."
      End If

      ' The new-feature notice is shown once per run; clearing boolFeatureMessage keeps a later
      ' load of this window from showing it again.
      If boolFeatureMessage = True Then
         Cursor.Current = Cursors.WaitCursor
         If modMain.clsSafe.SAFE = True Then
            ShowHelp(Menu, frmLogIn.limgSmall, TBARTYPE.HELPEXITLOCK, "msg_NewFeature", {"Help_NewFeature", "Help_cmdHelp"}, False, False)
         Else
            ShowHelp(Menu, frmLogIn.limgSmall, TBARTYPE.HELPEXIT, "msg_NewFeature", {"Help_NewFeature", "Help_cmdHelp"}, False, False)
         End If
         ' Releases the pushed state of toolbar button 0 once the help window has closed, so the
         ' toolbar doesn't look as if help were still open.
         tbarMain.Buttons(0).Pushed = False
         boolFeatureMessage = False
      End If

      Cursor.Current = Cursors.Default

      ' Switches sipMain off if it was left on; the same check follows the item dialog in
      ' cmdRecord_Click and runs in Closing.
      If sipMain.Enabled = True Then
         sipMain.Enabled = False
      End If

   End Sub

   ''' <summary>
   ''' Handler for modMain.Locked: hides the whole record panel while the safe is locked. Exceptions
   ''' are swallowed, so a failure here never reaches the code that raised the event.
   ''' </summary>
   Private Sub LockScreen()
      Try
         pnlMain.Visible = False
      Catch ex As Exception
      End Try
   End Sub

   ''' <summary>
   ''' Handler for modMain.UnLocked: shows the record panel again; exceptions are swallowed as in
   ''' LockScreen.
   ''' </summary>
   Private Sub UnlockScreen()
      Try
         pnlMain.Visible = True
      Catch ex As Exception
      End Try
   End Sub

   ''' <summary>
   ''' Applies the theme colours held in the shared wk…Color values; called once from Load, so
   ''' colour changes made later only take effect in a new window.
   ''' </summary>
   Private Sub LoadColors()

      ' main
      Me.BackColor = wkBackColor
      pnlMainMenu.BackColor = wkMenuColor
      pnlMainHeader.BackColor = wkMenuColor

      ' table
      pnlMain.BackColor = wkBackColor
      ladvMain.BackColor = wkTableColor
      ladvMain.GridColor = wkTableHeaderColor

      ' Template colours by index: 0 closed header, 1 open header, 2 value row, 3 password row.
      ' Both detail templates share the selected colour, so expanded fields stand apart from the
      ' headers.
      ladvMain.Templates(0).BackColor = wkTableHeaderColor
      ladvMain.Templates(1).BackColor = wkTableColor
      ladvMain.Templates(2).BackColor = wkSelectedColor
      ladvMain.Templates(3).BackColor = wkSelectedColor

      cmdCategory.BackColor = wkButtonColor
      cmdRecord.BackColor = wkButtonColor
      cmdFile.BackColor = wkButtonColor
      cmdTAN.BackColor = wkButtonColor

      ' men_sys
      advL_MenuSys.Templates(0).BackColor = wkMenuColor
      advL_MenuSys.GridColor = wkTableHeaderColor

   End Sub


#Region "Menu - System"

   ''' <summary>
   ''' Reads the localized texts through intLT.getMessage. The three record, file and TAN captions
   ''' are only cached here and placed on the buttons by doResize in landscape.
   ''' </summary>
   Private Sub LoadText()
      With intLT
         mitNew.Text = .getMessage("mitNew")
         mitProgram.Text = .getMessage("mitProgram")
         mitExtras.Text = .getMessage("mitExtras")

         cmdCategory.Text = .getMessage("cmdCategory")
         txtCmdFile = .getMessage("cmdFile")
         txtCmdRecord = .getMessage("cmdRecord")
         txtCmdTAN = .getMessage("cmdTAN")
      End With
   End Sub

   ''' <summary>
   ''' Each menu item opens its own pop-up through setMenuList; 0, 1 and 2 become the menu ID that
   ''' advL_MenuSys_CellClick later reads back from advL_MenuSys.Text.
   ''' </summary>
   Private Sub mitNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mitNew.Click
      setMenuList(0)
   End Sub

   Private Sub mitProgram_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mitProgram.Click
      setMenuList(1)
   End Sub

   Private Sub mitExtras_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mitExtras.Click
      setMenuList(2)
   End Sub

   ''' <summary>
   ''' Fills advL_MenuSys with the rows of one menu, places it just above the toolbar and toggles
   ''' it: calling it again with the menu that is already open closes it. Cell 0 of each row is an
   ''' image index, cell 1 the localized text.
   ''' </summary>
   Private Sub setMenuList(ByVal MenuID As Integer)

      If sipMain.Enabled = True Then
         sipMain.Enabled = False
      End If

      Select Case MenuID
         Case 0
            ' Menu rows are 30 pixels high, so the list is sized to the row count plus a few
            ' pixels. Five rows give 5 × 30 + 4 = 154, and Y = tbarMain.Top - 154 puts the bottom
            ' edge on the toolbar. The same rule gives 184 for six rows and 91 for
            ' three.
            Dim newLoc As New Point(2, tbarMain.Top - 154)
            ' Each menu rebuilds its rows from scratch, since all three menus share the same list
            ' control.
            advL_MenuSys.DataRows.Clear()

            ' Rows are inserted at index 0, so the list ends up in reverse order of the code: in
            ' this menu File is row 0, Card 1, Record 2, Category 3 and TAN 4.
            ' advL_MenuSys_CellClick relies on exactly these row indexes, so adding or moving an
            ' entry means changing both places.
            Dim myRow As New Resco.Controls.Row(0, 0, 2)

            ' TAN
            myRow(0) = 14
            myRow(1) = intLT.getMessage("mitNewTAN")
            advL_MenuSys.DataRows.Insert(0, myRow)

            ' Category
            myRow = New Resco.Controls.Row(0, 0, 2)
            myRow(0) = 3
            myRow(1) = intLT.getMessage("mitNewCategory")
            advL_MenuSys.DataRows.Insert(0, myRow)

            ' Record
            myRow = New Resco.Controls.Row(0, 0, 2)
            myRow(0) = 2
            myRow(1) = intLT.getMessage("mitNewRecord")
            advL_MenuSys.DataRows.Insert(0, myRow)

            ' Card
            myRow = New Resco.Controls.Row(0, 0, 2)
            myRow(0) = 1
            myRow(1) = intLT.getMessage("mitNewCard")
            advL_MenuSys.DataRows.Insert(0, myRow)

            ' File
            myRow = New Resco.Controls.Row(0, 0, 2)
            myRow(0) = 0
            myRow(1) = intLT.getMessage("mitNewFile")
            advL_MenuSys.DataRows.Insert(0, myRow)

            ' Position, height and width are set together; the X offsets 2, 32 and 72 place each
            ' pop-up next to its own menu item.
            advL_MenuSys.Location = newLoc
            advL_MenuSys.Height = 154
            advL_MenuSys.Width = 124

         Case 1
            ' Six rows: after the reverse insertion Password is row 0, Cards 1, Card Export &
            ' Import 2, Export & Import 3, Lock & Exit 4 and Exit 5.
            Dim newLoc As New Point(32, tbarMain.Top - 184)
            advL_MenuSys.DataRows.Clear()

            Dim myRow As New Resco.Controls.Row(0, 0, 2)

            ' Exit
            myRow(0) = 8
            myRow(1) = intLT.getMessage("mitProgramQuit")
            advL_MenuSys.DataRows.Insert(0, myRow)

            ' Lock & Exit
            myRow = New Resco.Controls.Row(0, 0, 2)
            myRow(0) = 7
            myRow(1) = intLT.getMessage("mitProgramExit")
            advL_MenuSys.DataRows.Insert(0, myRow)

            ' Export & Import
            myRow = New Resco.Controls.Row(0, 0, 2)
            myRow(0) = 6
            myRow(1) = intLT.getMessage("mitProgramImEx")
            advL_MenuSys.DataRows.Insert(0, myRow)

            ' Card Export & Import
            myRow = New Resco.Controls.Row(0, 0, 2)
            ' This row reuses image 6, the same icon as Export & Import.
            myRow(0) = 6
            myRow(1) = intLT.getMessage("mitProgramCardImEx")
            advL_MenuSys.DataRows.Insert(0, myRow)

            ' Cards
            myRow = New Resco.Controls.Row(0, 0, 2)
            myRow(0) = 5
            myRow(1) = intLT.getMessage("mitProgramCards")
            advL_MenuSys.DataRows.Insert(0, myRow)

            ' Password
            myRow = New Resco.Controls.Row(0, 0, 2)
            myRow(0) = 4
            myRow(1) = intLT.getMessage("mitProgramPassword")
            advL_MenuSys.DataRows.Insert(0, myRow)

            advL_MenuSys.Location = newLoc
            advL_MenuSys.Height = 184
            advL_MenuSys.Width = 164

         Case 2
            ' Three rows: first steps 0, password generator 1, and info or register 2.
            Dim newLoc As New Point(72, tbarMain.Top - 91)
            advL_MenuSys.DataRows.Clear()
            Dim myRow As New Resco.Controls.Row(0, 0, 2)

            ' info & register
            myRow(0) = 10
            ' The same row shows "info" to registered users and "register" to the rest; both lead
            ' to frm_Info in the click handler, which only changes its toolbar.
            If License.REGISTERED = True Then
               myRow(1) = intLT.getMessage("mitExtrasInfo")
            Else
               myRow(1) = intLT.getMessage("mitExtrasRegister")
            End If
            advL_MenuSys.DataRows.Insert(0, myRow)

            ' password generator
            myRow = New Resco.Controls.Row(0, 0, 2)
            myRow(0) = 4
            myRow(1) = intLT.getMessage("mitExtrasPWGen")
            advL_MenuSys.DataRows.Insert(0, myRow)

            ' first steps
            myRow = New Resco.Controls.Row(0, 0, 2)
            myRow(0) = 9
            myRow(1) = intLT.getMessage("mitExtrasFirstSteps")
            advL_MenuSys.DataRows.Insert(0, myRow)

            advL_MenuSys.Location = newLoc
            advL_MenuSys.Height = 91
            advL_MenuSys.Width = 156

      End Select

      ' Brings the list above the record panel and header, since it sits on top of them.
      advL_MenuSys.BringToFront()

      ' advL_MenuSys.Text marks the open menu: if it already equals this menu's ID the list is
      ' hidden and the mark cleared, otherwise it is shown and the ID stored. Opening menu 1 while
      ' menu 0 is open simply swaps the content.
      If advL_MenuSys.Text = MenuID.ToString Then
         advL_MenuSys.Visible = False
         advL_MenuSys.Text = ""
      Else
         advL_MenuSys.Visible = True
         advL_MenuSys.Text = MenuID
      End If

      ' Focus is needed so that LostFocus can close the menu when the user taps elsewhere; a
      ' hidden list can't take it, so this follows the toggle.
      advL_MenuSys.Focus()

      ' The opening sound plays only when the toggle left the menu visible.
      If advL_MenuSys.Visible = True Then SoundHint(SOUNDTYPE.MENUOPEN)

   End Sub

   ''' <summary>
   ''' Closes the pop-up when it loses focus, as when another control is tapped; the mark in Text is
   ''' cleared as well so the next setMenuList call opens rather than closes.
   ''' </summary>
   Private Sub advL_MenuSys_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles advL_MenuSys.LostFocus
      If Not advL_MenuSys Is Nothing And advL_MenuSys.Visible = True Then
         advL_MenuSys.Visible = False
         advL_MenuSys.Text = ""
      End If

   End Sub

   ''' <summary>
   ''' A tap on the record panel closes an open pop-up.
   ''' </summary>
   Private Sub notOnMenu_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlMain.MouseDown
      If Not advL_MenuSys Is Nothing And advL_MenuSys.Visible = True Then
         advL_MenuSys.Visible = False
         advL_MenuSys.Text = ""
      End If
   End Sub

   ''' <summary>
   ''' A click on the menu bar, header or record list also closes an open pop-up and clears its
   ''' mark.
   ''' </summary>
   Private Sub notOnMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlMainMenu.Click, pnlMainHeader.Click, ladvMain.Click
      If Not advL_MenuSys Is Nothing And advL_MenuSys.Visible = True Then
         advL_MenuSys.Visible = False
         advL_MenuSys.Text = ""
      End If

   End Sub

   ''' <summary>
   ''' Runs the action of a tapped pop-up entry; advL_MenuSys.Text tells which menu was open and
   ''' e.RowIndex which entry, following the reversed insertion order of setMenuList.
   ''' </summary>
   Private Sub advL_MenuSys_CellClick(ByVal sender As Object, ByVal e As Resco.Controls.CellEventArgs) Handles advL_MenuSys.CellClick

      SoundHint(SOUNDTYPE.MENUCLOSE)

      Select Case advL_MenuSys.Text
         Case "0"
            Select Case e.RowIndex
               Case 0 ' mitNewFile
                  ' Unregistered copies may hold one file: with FileCount already above 0 a notice
                  ' is shown and no dialog opens.
                  If License.REGISTERED = False And clsSafe.FileCount > 0 Then
                     MessageBox.Show(intLT.getMessage("msgInf_NotRegistered"), intLT.getMessage("msgCapt_NotRegistered"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                     Exit Sub
                  End If
                  Cursor.Current = Cursors.WaitCursor
                  If clsSafe.SAFE = True Then
                     frmFile = New frm_File(TBARTYPE.CANCELOKHELPLOCK, False, "")
                  Else
                     frmFile = New frm_File(TBARTYPE.CANCELOKHELP, False, "")
                  End If
                  frmFile.ShowDialog()
                  frmFile.Dispose()

               Case 1 ' mitNewCard
                  Cursor.Current = Cursors.WaitCursor
                  If clsSafe.SAFE = True Then
                     frmCards = New frm_Cards(TBARTYPE.CANCELOKHELPLOCK, "")
                  Else
                     frmCards = New frm_Cards(TBARTYPE.CANCELOKHELP, "")
                  End If
                  frmCards.ShowDialog()
                  frmCards.Dispose()

               Case 2  ' mitNewRecord
                  ' A new record needs a category: with none loaded the user is told so and sent
                  ' to the category chooser in its place.
                  If strCategoryID = "" Then
                     MessageBox.Show(intLT.getMessage("msgInf_NoCategory"), intLT.getMessage("msgCapt_Notice"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                     cmdCategory.PerformClick()
                     Exit Sub
                  End If
                  ' Unregistered copies stop once ItemCount exceeds 2, so up to three records can
                  ' be created.
                  If License.REGISTERED = False And clsSafe.ItemCount > 2 Then
                     MessageBox.Show(intLT.getMessage("msgInf_NotRegistered"), intLT.getMessage("msgCapt_NotRegistered"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                     Exit Sub
                  End If
                  Cursor.Current = Cursors.WaitCursor
                  If clsSafe.SAFE = True Then
                     frmItem = New frm_Item(TBARTYPE.CANCELOKHELPLOCK, strCategoryID, False, "")
                  Else
                     frmItem = New frm_Item(TBARTYPE.CANCELOKHELP, strCategoryID, False, "")
                  End If
                  ' The list is reloaded only when the item dialog returns OK, keeping a cancelled
                  ' dialog from clearing opened records.
                  If frmItem.ShowDialog() = DialogResult.OK Then
                     Call LoadData(strCategoryID)
                  End If
                  frmItem.Dispose()

               Case 3  ' mitNewCategory
                  Cursor.Current = Cursors.WaitCursor
                  If clsSafe.SAFE = True Then
                     frmCategory = New frm_Category(TBARTYPE.CANCELOKHELPLOCK, False, "")
                  Else
                     frmCategory = New frm_Category(TBARTYPE.CANCELOKHELP, False, "")
                  End If
                  frmCategory.ShowDialog()
                  frmCategory.Dispose()

               Case 4 ' mitNewTAN
                  ' Unregistered copies may hold one TAN list, the same limit rule as for files.
                  If License.REGISTERED = False And clsSafe.TANListsCount > 0 Then
                     MessageBox.Show(intLT.getMessage("msgInf_NotRegistered"), intLT.getMessage("msgCapt_NotRegistered"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                     Exit Sub
                  End If
                  Cursor.Current = Cursors.WaitCursor
                  If clsSafe.SAFE = True Then
                     frmTANList = New frm_TANList(TBARTYPE.CANCELOKHELPLOCK, False, "")
                  Else
                     frmTANList = New frm_TANList(TBARTYPE.CANCELOKHELP, False, "")
                  End If
                  frmTANList.ShowDialog()
                  frmTANList.Dispose()

            End Select

         Case "1"
            Select Case e.RowIndex
               Case 0 ' mitPassword
                  Cursor.Current = Cursors.WaitCursor

                  If clsSafe.SAFE = True Then
                     frmPassword = New frm_Password(TBARTYPE.CANCELOKHELPLOCK)
                  Else
                     frmPassword = New frm_Password(TBARTYPE.CANCELOKHELP)
                  End If
                  frmPassword.ShowDialog()
                  ' When the password dialog reports a changed state, this form's DialogResult
                  ' becomes Retry; if the form is shown modally this ends it, and the caller can
                  ' tell this outcome from the Lock & Exit one, which sets OK.
                  If frmPassword.bStateChanged = True Then
                     Me.DialogResult = Windows.Forms.DialogResult.Retry
                  End If
                  frmPassword.Dispose()


               Case 1 ' mitProgramCards
                  Cursor.Current = Cursors.WaitCursor
                  If clsSafe.SAFE = True Then
                     frmChoice = New frm_Choice(TBARTYPE.BACKADDHELPLOCK, frm_Choice.CHOICETYPE.Card, False)
                  Else
                     frmChoice = New frm_Choice(TBARTYPE.BACKADDHELP, frm_Choice.CHOICETYPE.Card, False)
                  End If
                  frmChoice.ShowDialog()
                  frmChoice.Dispose()

               Case 2 ' "Card Export & Import"
                  Cursor.Current = Cursors.WaitCursor

                  If clsSafe.SAFE = True Then
                     frmCardImEx = New frm_CardImEx(TBARTYPE.CANCELOKHELPLOCK)
                  Else
                     frmCardImEx = New frm_CardImEx(TBARTYPE.CANCELOKHELP)
                  End If
                  frmCardImEx.ShowDialog()
                  frmCardImEx.Dispose()

               Case 3 ' "Export & Import"
                  Cursor.Current = Cursors.WaitCursor

                  If clsSafe.SAFE = True Then
                     frmImEx = New frm_ImEx(TBARTYPE.CANCELOKHELPLOCK)
                  Else
                     frmImEx = New frm_ImEx(TBARTYPE.CANCELOKHELP)
                  End If
                  frmImEx.ShowDialog()
                  frmImEx.Dispose()

               ' Lock & Exit only sets DialogResult to OK; closing then goes through
               ' frm_Main_Closing, which can still cancel it.
               Case 4 ' mitProgramExit
                  Me.DialogResult = Windows.Forms.DialogResult.OK

               Case 5 ' mitProgramQuit
                  ' Exit ends the application straight away, without first setting a DialogResult.
                  Application.Exit()

            End Select

         Case "2"
            Select Case e.RowIndex

               Case 0 ' first steps
                  Cursor.Current = Cursors.WaitCursor
                  If clsSafe.SAFE Then
                     ShowHelp(Menu, frmLogIn.limgSmall, TBARTYPE.HELPEXITLOCK, "mitExtrasFirstSteps", {"Help_FirstSteps1", "Help_FirstSteps2", "Help_FirstSteps3", "Help_FirstSteps4", "Help_FirstSteps5", "Help_FirstSteps6", "Help_FirstSteps7", "Help_FirstSteps8", "Help_FirstSteps9", "Help_FirstSteps10", "Help_FirstSteps11", "Help_FirstSteps12", "Help_FirstSteps13"}, False, True)
                  Else
                     ShowHelp(Menu, frmLogIn.limgSmall, TBARTYPE.HELPEXIT, "mitExtrasFirstSteps", {"Help_FirstSteps1", "Help_FirstSteps2", "Help_FirstSteps3", "Help_FirstSteps4", "Help_FirstSteps5", "Help_FirstSteps6", "Help_FirstSteps7", "Help_FirstSteps8", "Help_FirstSteps9", "Help_FirstSteps10", "Help_FirstSteps11", "Help_FirstSteps12", "Help_FirstSteps13"}, False, True)
                  End If
                  tbarMain.Buttons(0).Pushed = False

               Case 1 ' password generator
                  Cursor.Current = Cursors.WaitCursor
                  If clsSafe.SAFE = True Then
                     frmPWGen = New frm_PWGen(TBARTYPE.BACKHELPLOCK)
                  Else
                     frmPWGen = New frm_PWGen(TBARTYPE.BACKHELP)
                  End If
                  frmPWGen.ShowDialog()
                  frmPWGen.Dispose()

               Case 2 ' mitExtrasInfo

                  Cursor.Current = Cursors.WaitCursor
                  If clsSafe.SAFE = True Then
                     ' Registered users get frm_Info with the plain BACK toolbar in both branches;
                     ' only unregistered users get the cancel/OK variant that follows the SAFE
                     ' setting.
                     If License.REGISTERED = True Then
                        frmInfo = New frm_Info(TBARTYPE.BACK)
                     Else
                        frmInfo = New frm_Info(TBARTYPE.CANCELOKHELPLOCK)
                     End If
                  Else
                     If License.REGISTERED = True Then
                        frmInfo = New frm_Info(TBARTYPE.BACK)
                     Else
                        frmInfo = New frm_Info(TBARTYPE.CANCELOKHELP)
                     End If
                  End If
                  ' The dialog's result isn't used; the form is disposed whatever it returns.
                  If frmInfo.ShowDialog = Windows.Forms.DialogResult.OK Then
                  End If
                  frmInfo.Dispose()

            End Select
      End Select
      ' The pop-up is hidden after any action, but its mark in Text is left in place, so the next
      ' setMenuList call with the same ID treats the menu as open and hides it.
      advL_MenuSys.Visible = False

      Cursor.Current = Cursors.Default

   End Sub

#End Region


   ''' <summary>
   ''' Toolbar actions are chosen by the button's ImageIndex, not by its position in Buttons, so the
   ''' case values follow the images that FillToolBar assigns.
   ''' </summary>
   Private Sub tbarMain_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbarMain.ButtonClick

      Select Case e.Button.ImageIndex

         Case 0
            Cursor.Current = Cursors.WaitCursor
            SoundHint(SOUNDTYPE.MENUOPEN)

            If clsSafe.SAFE = True Then
               ' The help page list differs between the two branches only by the final
               ' "Help_cmdLock" page, which is shown only when SAFE is on.
               ShowHelp(Menu, frmLogIn.limgSmall, TBARTYPE.HELPEXITLOCK, "lblHelpCaption", {"Help_Main1", "Help_Main2", "Help_Main3", "Help_Main4", "Help_cmdEdit", "Help_cmdDel", "Help_Main5", "Help_Main6", "Help_Main7", "Help_Main8", "Help_Main9", "Help_Main9a", "Help_Main10", "Help_cmdHelp", "Help_Main11", "Help_cmdLock"}, False, False)
            Else
               ShowHelp(Menu, frmLogIn.limgSmall, TBARTYPE.HELPEXIT, "lblHelpCaption", {"Help_Main1", "Help_Main2", "Help_Main3", "Help_Main4", "Help_cmdEdit", "Help_cmdDel", "Help_Main5", "Help_Main6", "Help_Main7", "Help_Main8", "Help_Main9", "Help_Main9a", "Help_Main10", "Help_cmdHelp", "Help_Main11"}, False, False)
            End If
            tbarMain.Buttons(0).Pushed = False

         Case 1
            ' Same outcome as Lock & Exit in the program menu: DialogResult OK, subject to the
            ' checks in Closing.
            Me.DialogResult = Windows.Forms.DialogResult.OK

         Case 2  ' Lock
            ' Lock is called without an object, so it isn't a member of this class; the form's own
            ' reaction comes back through the Locked event and LockScreen.
            Lock()

      End Select
   End Sub

   ''' <summary>
   ''' Runs once the form has been disposed, after any Closing handling, and unhooks the two events
   ''' hooked in Load.
   ''' </summary>
   Private Sub frm_Main_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
      ' The lock events are Shared: a window that is gone lets go of them.
      RemoveHandler modMain.Locked, AddressOf LockScreen
      RemoveHandler modMain.UnLocked, AddressOf UnlockScreen
   End Sub

   ''' <summary>
   ''' Checks run in order: a locked safe always cancels the close with a sound; otherwise SafeClose
   ''' decides, and a False result cancels the close.
   ''' </summary>
   Private Sub frm_Main_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
      If clsSafe.LOCKED = True Then
         SoundHint(SOUNDTYPE.DISABLED)
         e.Cancel = True
         Exit Sub
      End If
      ' When SafeClose fails the close is cancelled, yet the steps below still run, so the
      ' clipboard is emptied and the lock sound plays even though the window stays open.
      If clsSafe.SafeClose() = False Then
         e.Cancel = True
      End If
      ' Empties the clipboard, since copy cells in the record list place field values, passwords
      ' among them, on it.
      OpenNETCF.Windows.Forms.Clipboard.SetClipboardText("")
      SoundHint(SOUNDTYPE.LOCK)

      If sipMain.Enabled = True Then
         sipMain.Enabled = False
      End If

   End Sub

#Region "Category"

   ''' <summary>
   ''' Opens the category chooser preset to the current category; a Yes result switches the list to
   ''' the chosen category.
   ''' </summary>
   Private Sub cmdCategory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCategory.Click
      Cursor.Current = Cursors.WaitCursor

      If clsSafe.SAFE = True Then
         frmChoice = New frm_Choice(TBARTYPE.BACKADDHELPLOCK, frm_Choice.CHOICETYPE.Category, True)
      Else
         frmChoice = New frm_Choice(TBARTYPE.BACKADDHELP, frm_Choice.CHOICETYPE.Category, True)
      End If

      ' strID goes in carrying the current category name and comes back carrying the chosen one,
      ' so the chooser uses the same field both ways.
      frmChoice.strID = strCategoryName

      Select Case frmChoice.ShowDialog
         Case DialogResult.Yes
            ' The chooser returns the name in strID, the icon in imgIcon and the ID in strGUID;
            ' the ID, not the name, is what LoadData receives.
            strCategoryName = frmChoice.strID

            If strCategoryName <> "" Then
               lblMainHeader.Text = strSafeName & " / " & strCategoryName
            Else
               lblMainHeader.Text = strSafeName
            End If
            If lblMainHeader.Text.Length > 30 Then
               lblMainHeader.Text = lblMainHeader.Text.Substring(0, 28) & "..."
            End If

            pbxCategory.Image = FakeTransparency(frmChoice.imgIcon, wkMenuColor)
            Call LoadData(frmChoice.strGUID)

         ' On any other result the list is kept, unless the chooser has left strID empty; then
         ' ResetData clears the list and header so no rows of an unset category remain.
         Case Else
            If frmChoice.strID = "" Then
               Call ResetData()
            End If
      End Select

      frmChoice.Dispose()
   End Sub

#End Region

   ''' <summary>
   ''' Toolbar-button version of the "new record" menu entry, with the same category and licence
   ''' checks.
   ''' </summary>
   Private Sub cmdRecord_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRecord.Click
      If strCategoryID = "" Then
         MessageBox.Show(intLT.getMessage("msgInf_NoCategory"), intLT.getMessage("msgCapt_Notice"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
         cmdCategory.PerformClick()
         Exit Sub
      End If

      If License.REGISTERED = False And clsSafe.ItemCount > 2 Then
         MessageBox.Show(intLT.getMessage("msgInf_NotRegistered"), intLT.getMessage("msgCapt_NotRegistered"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
         Exit Sub
      End If

      Cursor.Current = Cursors.WaitCursor
      If clsSafe.SAFE = True Then
         frmItem = New frm_Item(TBARTYPE.CANCELOKHELPLOCK, strCategoryID, False, "")
      Else
         frmItem = New frm_Item(TBARTYPE.CANCELOKHELP, strCategoryID, False, "")
      End If
      If frmItem.ShowDialog() = DialogResult.OK Then
         Call LoadData(strCategoryID)
      End If
      frmItem.Dispose()

      If sipMain.Enabled = True Then
         sipMain.Enabled = False
      End If

   End Sub

   ''' <summary>
   ''' Opens the file chooser; nothing in this form changes afterwards, since files aren't shown in
   ''' the record list.
   ''' </summary>
   Private Sub cmdFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFile.Click
      Cursor.Current = Cursors.WaitCursor
      If clsSafe.SAFE = True Then
         frmChoice = New frm_Choice(TBARTYPE.BACKADDHELPLOCK, frm_Choice.CHOICETYPE.File, True)
      Else
         frmChoice = New frm_Choice(TBARTYPE.BACKADDHELP, frm_Choice.CHOICETYPE.File, True)
      End If
      frmChoice.ShowDialog()
      frmChoice.Dispose()
   End Sub

   ''' <summary>
   ''' Opens the TAN list chooser; like the file chooser, it leaves the record list untouched.
   ''' </summary>
   Private Sub cmdTAN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTAN.Click
      Cursor.Current = Cursors.WaitCursor
      If clsSafe.SAFE = True Then
         frmChoice = New frm_Choice(TBARTYPE.BACKADDHELPLOCK, frm_Choice.CHOICETYPE.TAN, True)
      Else
         frmChoice = New frm_Choice(TBARTYPE.BACKADDHELP, frm_Choice.CHOICETYPE.TAN, True)
      End If
      frmChoice.ShowDialog()
      frmChoice.Dispose()
   End Sub

#Region "Features"
   ''' <summary>
   ''' Returns the form to the no-category state: empty ID and name, empty list, default button
   ''' caption, default icon and a header showing only the safe name.
   ''' </summary>
   Private Sub ResetData()
      strCategoryID = ""
      ladvMain.DataRows.Clear()
      cmdCategory.Text = intLT.getMessage("cmdCategory")
      strCategoryName = ""
      pbxCategory.Image = FakeTransparency(New Bitmap(frmLogIn.limgSmall.Images(19)), wkMenuColor)
      lblMainHeader.Text = strSafeName
      If lblMainHeader.Text.Length > 30 Then
         lblMainHeader.Text = lblMainHeader.Text.Substring(0, 28) & "..."
      End If
   End Sub

   ''' <summary>
   ''' Rebuilds the record list from clsSafe.ItemList(ID). Every record becomes one closed header
   ''' row whose cell 0 holds the GUID and cell 1 the Field00 text; any open records are closed by
   ''' the rebuild. An empty table leaves the list empty.
   ''' </summary>
   Private Sub LoadData(ByVal ID As String)

      ' The ID is stored before loading, so later edits and deletes reload the same category even
      ' if the table turns out empty.
      strCategoryID = ID
      Cursor.Current = Cursors.WaitCursor

      ladvMain.DataRows.Clear()
      Dim tbl As DataTable = clsSafe.ItemList(ID)

      Dim nRow As Resco.Controls.Row
      For intThis As Integer = 0 To tbl.Rows.Count - 1
         ' A header row holds only the GUID and the first field; OpenRecord loads the other fields
         ' from the safe when the row is opened.
         nRow = New Resco.Controls.Row(0, 0, 2)
         nRow(0) = tbl.Rows(intThis).Item("GUID")
         nRow(1) = tbl.Rows(intThis).Item("Field00")
         ladvMain.DataRows.Add(nRow)
      Next

      Cursor.Current = Cursors.Default

   End Sub

   ''' <summary>
   ''' Routes a cell tap by the tapped row's template name and cell index. Closed and open headers
   ''' share the edit, delete and info cells, while value and password rows only offer copying and,
   ''' for passwords, a show/hide switch.
   ''' </summary>
   Private Sub ladvMain_CellClick(ByVal sender As Object, ByVal e As Resco.Controls.CellEventArgs) Handles ladvMain.CellClick
      Cursor.Current = Cursors.WaitCursor
      Select Case e.DataRow.Template.Name
         Case "HeaderClosed"
            Select Case e.CellIndex
               ' Icon or title of a closed header: the record's fields are inserted below it.
               Case 0, 1
                  Call OpenRecord(e.DataRow(0).ToString, e.RowIndex)
               Case 2 ' edit
                  If clsSafe.SAFE = True Then
                     frmItem = New frm_Item(TBARTYPE.CANCELOKHELPLOCK, strCategoryID, True, e.DataRow(0).ToString)
                  Else
                     frmItem = New frm_Item(TBARTYPE.CANCELOKHELP, strCategoryID, True, e.DataRow(0).ToString)
                  End If
                  Select Case frmItem.ShowDialog()
                     Case DialogResult.OK
                        Call LoadData(strCategoryID)
                  End Select
                  frmItem.Dispose()
               Case 3 ' delete
                  ' Button2, Cancel, is the default of the confirmation, so an accidental confirm
                  ' doesn't delete; the row is removed only if ItemDelete reports success, through
                  ' a full reload.
                  If MessageBox.Show(intLT.getMessage("msgQ_DeleteRecord"), intLT.getMessage("msgCapt_Question"), MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then
                     If clsSafe.ItemDelete(e.DataRow(0).ToString) = True Then
                        Call LoadData(strCategoryID)
                     End If
                  Else
                     Exit Select
                  End If
               Case 4 ' Info
                  Call ShowDetails(e.DataRow(0).ToString)
            End Select

         Case "HeaderOpen"
            Select Case e.CellIndex
               Case 0, 1
                  ' Icon or title of an open header: its detail rows are removed again.
                  CloseRecord(e.RowIndex)
               Case 2 ' edit
                  If clsSafe.SAFE = True Then
                     frmItem = New frm_Item(TBARTYPE.CANCELOKHELPLOCK, strCategoryID, True, e.DataRow(0).ToString)
                  Else
                     frmItem = New frm_Item(TBARTYPE.CANCELOKHELP, strCategoryID, True, e.DataRow(0).ToString)
                  End If
                  Select Case frmItem.ShowDialog()
                     Case DialogResult.OK
                        ' LoadData closes every record, so after the edit the record is looked up
                        ' again by its GUID in the new list and reopened at whatever index it now
                        ' has. If the category has no records, the search is skipped.
                        Call LoadData(strCategoryID) ' refresh table
                        If clsSafe.ItemList(strCategoryID).Rows.Count = 0 Then
                        Else
                           For intLoop As Integer = 0 To ladvMain.DataRows.Count - 1
                              If ladvMain.DataRows(intLoop)(0).ToString = e.DataRow(0).ToString Then
                                 Call OpenRecord(e.DataRow(0).ToString, intLoop)
                                 Exit For
                              End If
                           Next
                        End If
                  End Select
                  frmItem.Dispose()
               Case 3 ' delete
                  If MessageBox.Show(intLT.getMessage("msgQ_DeleteRecord"), intLT.getMessage("msgCapt_Question"), MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then
                     If clsSafe.ItemDelete(e.DataRow(0).ToString) = True Then
                        Call LoadData(strCategoryID)
                     End If
                  Else
                     Exit Select
                  End If
               Case 4 ' Info
                  Call ShowDetails(e.DataRow(0).ToString)
            End Select

         Case "ValueRow"
            Select Case e.CellIndex
               Case 2 ' copy
                  ' Copies the real value (cell 1), never the masked text, to the clipboard;
                  ' Closing empties it again.
                  OpenNETCF.Windows.Forms.Clipboard.SetClipboardText(e.DataRow(1).ToString)
                  SoundHint(SOUNDTYPE.MENUOPEN)
            End Select

         Case "PasswordRow"
            Select Case e.CellIndex
               Case 2 ' copy
                  OpenNETCF.Windows.Forms.Clipboard.SetClipboardText(e.DataRow(1).ToString)
                  SoundHint(SOUNDTYPE.MENUOPEN)
               Case 1 ' change view
                  ' Cell 2 holds the displayed text: if it currently equals the real value it is
                  ' masked, otherwise it is shown. A password "abc12" toggles between "*****" and
                  ' "abc12", the mask always as long as the value.
                  If e.DataRow(2) = e.DataRow(1) Then
                     e.DataRow(2) = "".PadLeft(e.DataRow(1).ToString.Length, "*"c)
                  Else
                     e.DataRow(2) = e.DataRow(1).ToString
                  End If
            End Select
      End Select
      Cursor.Current = Cursors.Default
   End Sub

   ''' <summary>
   ''' Expands one record: reads the item and its card definition, inserts a row for each non-empty
   ''' field of type 2 or 4 right below the header in field order, then marks the header as open
   ''' with template 1.
   ''' </summary>
   Private Sub OpenRecord(ByVal ID As String, ByVal RowIndex As Integer)

      Dim CardData As DataRow
      Dim ItemData As DataRow = clsSafe.ItemLoad(ID)

      ' A record without a card uses the card whose name is the localized "lblStandard" text.
      If Not ItemData("Card") = "" Then
         CardData = clsSettings.CardsGetCard(ItemData("Card"))
      Else
         CardData = clsSettings.CardsGetCard(intLT.getMessage("lblStandard"))
      End If
      ' Insert position relative to the header; it moves on only when a row is actually inserted,
      ' so skipped fields leave no gaps. With the header at row 5 and only fields 0 and 2 filled,
      ' they land at rows 6 and 7.
      Dim intRowAdd As Integer = 1

      ' Field names are built with a two-digit index, so field 3 is read from "Type03" and
      ' "Field03" in the card and "Field03" in the item; FieldCount in the card decides how many
      ' are read.
      For intLoop As Integer = 0 To CType(CardData("FieldCount"), Integer) - 1

         ' Type 2 fields become value rows (template 2) holding the label with a colon and the
         ' value.
         If CardData("Type" & intLoop.ToString.PadLeft(2, "0"c)) = 2 AndAlso ItemData("Field" & intLoop.ToString.PadLeft(2, "0"c)).ToString <> "" Then
            Dim nRow As New Resco.Controls.Row(2, 2, 2)
            nRow(0) = CardData("Field" & intLoop.ToString.PadLeft(2, "0"c)) & ":"
            nRow(1) = ItemData("Field" & intLoop.ToString.PadLeft(2, "0"c)).ToString
            ladvMain.DataRows.Insert(RowIndex + intRowAdd, nRow)
            intRowAdd += 1
         End If

         ' Type 4 fields become password rows (template 3): cell 1 holds the real value, cell 2 a
         ' mask of equal length that the show/hide switch swaps. Other field types are never
         ' listed here.
         If CardData("Type" & intLoop.ToString.PadLeft(2, "0"c)) = 4 AndAlso ItemData("Field" & intLoop.ToString.PadLeft(2, "0"c)).ToString <> "" Then
            Dim nRow As New Resco.Controls.Row(3, 3, 3)
            nRow(0) = CardData("Field" & intLoop.ToString.PadLeft(2, "0"c)) & ":"
            nRow(1) = ItemData("Field" & intLoop.ToString.PadLeft(2, "0"c)).ToString
            nRow(2) = "".PadLeft(nRow(1).ToString.Length, "*"c)
            ladvMain.DataRows.Insert(RowIndex + intRowAdd, nRow)
            intRowAdd += 1
         End If

      Next
      ' The header switches to template 1, whose name "HeaderOpen" makes the next tap close the
      ' record.
      ladvMain.DataRows(RowIndex).SelectedTemplateIndex = 1
      ladvMain.DataRows(RowIndex).Selected = True
   End Sub

   ''' <summary>
   ''' Collapses one record by removing the value and password rows directly below its header, then
   ''' puts the header back on template 0.
   ''' </summary>
   Private Sub CloseRecord(ByVal RowIndex As Integer)
      ' A header in the last row has no detail rows, and reading the row after it would be out of
      ' range, so the loop is skipped.
      If RowIndex < ladvMain.DataRows.Count - 1 Then

         ' Removal stops at the next row that is neither template 2 nor 3, which is the next
         ' record's header, or when the header has become the last row.
         While ladvMain.DataRows(RowIndex + 1).CurrentTemplateIndex = 2 Or ladvMain.DataRows(RowIndex + 1).CurrentTemplateIndex = 3
            ladvMain.DataRows.RemoveAt(RowIndex + 1)
            If RowIndex = ladvMain.DataRows.Count - 1 Then Exit While
         End While
      End If
      ' The header goes back to template 0, named "HeaderClosed", and loses its selection.
      ladvMain.DataRows(RowIndex).SelectedTemplateIndex = 0
      ladvMain.DataRows(RowIndex).Selected = False
   End Sub

   ''' <summary>
   ''' Loads the item and its card, using the same standard-card rule as OpenRecord, and shows them
   ''' in the details dialog; the list itself is left unchanged.
   ''' </summary>
   Private Sub ShowDetails(ByVal ID As String)
      Dim CardData As DataRow
      Dim ItemData As DataRow = clsSafe.ItemLoad(ID)
      If Not ItemData("Card") = "" Then
         CardData = clsSettings.CardsGetCard(ItemData("Card"))
      Else
         CardData = clsSettings.CardsGetCard(intLT.getMessage("lblStandard"))
      End If

      frmDetails = New frm_Details(ItemData, CardData)
      frmDetails.ShowDialog()
      frmDetails.Dispose()
   End Sub

   ''' <summary>
   ''' Closes any open pop-up, since its position depends on the toolbar, then sorts the screen by
   ''' height/width ratio and lays out the controls for that type.
   ''' </summary>
   Private Sub frm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

      If Not advL_MenuSys Is Nothing And advL_MenuSys.Visible = True Then
         advL_MenuSys.Visible = False
         advL_MenuSys.Text = ""
      End If

      ' Ratios above 0.75 and below 1 count as square, 1 and above as portrait, and 0.75 or less
      ' as landscape. A 240×320 (width×height) screen gives 1.33, portrait; 320×240 gives exactly
      ' 0.75, landscape; a 240×240 screen gives 1 and is treated as portrait, not square.
      If Me.Height / Me.Width > 0.75 And Me.Height / Me.Width < 1 Then
         'this is a square screen device
         swtScreen = screenTypeEnum.square
         Call doResize()
      ElseIf Me.Height / Me.Width >= 1 Then
         'this is a portrait screen device
         swtScreen = screenTypeEnum.portrait
         Call doResize()
      Else
         'this is a landscape screen device
         swtScreen = screenTypeEnum.landscape
         Call doResize()
      End If

   End Sub

   ''' <summary>
   ''' Places every control at fixed pixel bounds for the screen type stored in swtScreen. The
   ''' bounds of all four list templates are set here too, so a template change in the designer is
   ''' overwritten on each resize.
   ''' </summary>
   Public Sub doResize()
      Select Case swtScreen
         Case screenTypeEnum.square

            ' Square differs from portrait only in height: panel and list are 80 pixels shorter
            ' (188 and 132 against 268 and 212), widths and cell positions are the same.
            pnlMain.Bounds = New Rectangle(0, 0, 240, 188)

            pnlMainMenu.Bounds = New Rectangle(0, 2, 240, 32)
            pnlMainHeader.Bounds = New Rectangle(0, 36, 240, 18)
            lblMainHeader.Bounds = New Rectangle(16, 2, 224, 18)
            cmdCategory.Bounds = New Rectangle(4, 4, 112, 24)

            cmdCategory.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleLeft
            cmdCategory.TextAlign = OpenNETCF.Drawing.ContentAlignment.MiddleCenter

            ' In square and portrait the record, TAN and file buttons are 32 pixels wide and show
            ' only their icon, so their text is emptied.
            cmdRecord.Bounds = New Rectangle(124, 4, 32, 24)
            cmdRecord.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleCenter
            cmdRecord.Text = ""

            cmdTAN.Bounds = New Rectangle(164, 4, 32, 24)
            cmdTAN.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleCenter
            cmdTAN.Text = ""

            cmdFile.Bounds = New Rectangle(204, 4, 32, 24)
            cmdFile.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleCenter
            cmdFile.Text = ""

            ladvMain.Bounds = New Rectangle(0, 56, 240, 132)

            ladvMain.Templates(0).CellTemplates(0).Bounds = New Rectangle(0, 2, 16, 16)
            ladvMain.Templates(0).CellTemplates(1).Bounds = New Rectangle(16, 2, 160, 18)
            ladvMain.Templates(0).CellTemplates(2).Bounds = New Rectangle(176, 2, 16, 16)
            ladvMain.Templates(0).CellTemplates(3).Bounds = New Rectangle(192, 2, 16, 16)
            ladvMain.Templates(0).CellTemplates(4).Bounds = New Rectangle(208, 2, 16, 16)
            ladvMain.Templates(0).CellTemplates(5).Bounds = New Rectangle(0, 20, 240, 1)

            ladvMain.Templates(1).CellTemplates(0).Bounds = New Rectangle(0, 2, 16, 16)
            ladvMain.Templates(1).CellTemplates(1).Bounds = New Rectangle(16, 2, 160, 18)
            ladvMain.Templates(1).CellTemplates(2).Bounds = New Rectangle(176, 2, 16, 16)
            ladvMain.Templates(1).CellTemplates(3).Bounds = New Rectangle(192, 2, 16, 16)
            ladvMain.Templates(1).CellTemplates(4).Bounds = New Rectangle(208, 2, 16, 16)
            ladvMain.Templates(1).CellTemplates(5).Bounds = New Rectangle(0, 20, 240, 1)

            ladvMain.Templates(2).CellTemplates(0).Bounds = New Rectangle(0, 0, 208, 16)
            ladvMain.Templates(2).CellTemplates(1).Bounds = New Rectangle(6, 16, 200, 24)
            ladvMain.Templates(2).CellTemplates(2).Bounds = New Rectangle(208, 12, -1, 24)
            ladvMain.Templates(2).CellTemplates(3).Bounds = New Rectangle(0, 18, 4, 1)
            ladvMain.Templates(2).CellTemplates(4).Bounds = New Rectangle(4, 18, 1, 22)
            ladvMain.Templates(2).CellTemplates(5).Bounds = New Rectangle(4, 40, 204, 1)

            ladvMain.Templates(3).CellTemplates(0).Bounds = New Rectangle(0, 0, 208, 16)
            ladvMain.Templates(3).CellTemplates(1).Bounds = New Rectangle(6, 16, 200, 24)
            ladvMain.Templates(3).CellTemplates(2).Bounds = New Rectangle(208, 12, -1, 24)
            ladvMain.Templates(3).CellTemplates(3).Bounds = New Rectangle(0, 18, 4, 1)
            ladvMain.Templates(3).CellTemplates(4).Bounds = New Rectangle(4, 18, 1, 22)
            ladvMain.Templates(3).CellTemplates(5).Bounds = New Rectangle(4, 40, 204, 1)

         Case screenTypeEnum.portrait

            pnlMain.Bounds = New Rectangle(0, 0, 240, 268)

            pnlMainMenu.Bounds = New Rectangle(0, 2, 240, 32)
            pnlMainHeader.Bounds = New Rectangle(0, 36, 240, 18)
            lblMainHeader.Bounds = New Rectangle(16, 2, 224, 18)
            cmdCategory.Bounds = New Rectangle(4, 4, 112, 24)

            cmdCategory.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleLeft
            cmdCategory.TextAlign = OpenNETCF.Drawing.ContentAlignment.MiddleCenter

            cmdRecord.Bounds = New Rectangle(124, 4, 32, 24)
            cmdRecord.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleCenter
            cmdRecord.Text = ""

            cmdTAN.Bounds = New Rectangle(164, 4, 32, 24)
            cmdTAN.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleCenter
            cmdTAN.Text = ""

            cmdFile.Bounds = New Rectangle(204, 4, 32, 24)
            cmdFile.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleCenter
            cmdFile.Text = ""

            ladvMain.Bounds = New Rectangle(0, 56, 240, 212)

            ladvMain.Templates(0).CellTemplates(0).Bounds = New Rectangle(0, 2, 16, 16)
            ladvMain.Templates(0).CellTemplates(1).Bounds = New Rectangle(16, 2, 160, 18)
            ladvMain.Templates(0).CellTemplates(2).Bounds = New Rectangle(176, 2, 16, 16)
            ladvMain.Templates(0).CellTemplates(3).Bounds = New Rectangle(192, 2, 16, 16)
            ladvMain.Templates(0).CellTemplates(4).Bounds = New Rectangle(208, 2, 16, 16)
            ladvMain.Templates(0).CellTemplates(5).Bounds = New Rectangle(0, 20, 240, 1)

            ladvMain.Templates(1).CellTemplates(0).Bounds = New Rectangle(0, 2, 16, 16)
            ladvMain.Templates(1).CellTemplates(1).Bounds = New Rectangle(16, 2, 160, 18)
            ladvMain.Templates(1).CellTemplates(2).Bounds = New Rectangle(176, 2, 16, 16)
            ladvMain.Templates(1).CellTemplates(3).Bounds = New Rectangle(192, 2, 16, 16)
            ladvMain.Templates(1).CellTemplates(4).Bounds = New Rectangle(208, 2, 16, 16)
            ladvMain.Templates(1).CellTemplates(5).Bounds = New Rectangle(0, 20, 240, 1)

            ladvMain.Templates(2).CellTemplates(0).Bounds = New Rectangle(0, 0, 208, 16)
            ladvMain.Templates(2).CellTemplates(1).Bounds = New Rectangle(6, 16, 200, 24)
            ladvMain.Templates(2).CellTemplates(2).Bounds = New Rectangle(208, 12, -1, 24)
            ladvMain.Templates(2).CellTemplates(3).Bounds = New Rectangle(0, 18, 4, 1)
            ladvMain.Templates(2).CellTemplates(4).Bounds = New Rectangle(4, 18, 1, 22)
            ladvMain.Templates(2).CellTemplates(5).Bounds = New Rectangle(4, 40, 204, 1)

            ladvMain.Templates(3).CellTemplates(0).Bounds = New Rectangle(0, 0, 208, 16)
            ladvMain.Templates(3).CellTemplates(1).Bounds = New Rectangle(6, 16, 200, 24)
            ladvMain.Templates(3).CellTemplates(2).Bounds = New Rectangle(208, 12, -1, 24)
            ladvMain.Templates(3).CellTemplates(3).Bounds = New Rectangle(0, 18, 4, 1)
            ladvMain.Templates(3).CellTemplates(4).Bounds = New Rectangle(4, 18, 1, 22)
            ladvMain.Templates(3).CellTemplates(5).Bounds = New Rectangle(4, 40, 204, 1)

         Case screenTypeEnum.landscape

            ' Landscape widens everything from 240 to 320 pixels: the extra 80 pixels go to the
            ' title cell of the headers (160 to 240) and to the detail cells, and the icons of
            ' cells 2 to 4 move right by 80.
            pnlMain.Bounds = New Rectangle(0, 0, 320, 188)

            pnlMainMenu.Bounds = New Rectangle(0, 2, 320, 32)
            pnlMainHeader.Bounds = New Rectangle(0, 36, 320, 18)
            lblMainHeader.Bounds = New Rectangle(16, 2, 304, 18)
            cmdCategory.Bounds = New Rectangle(4, 4, 112, 24)

            cmdCategory.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleLeft
            cmdCategory.TextAlign = OpenNETCF.Drawing.ContentAlignment.MiddleCenter

            cmdRecord.Bounds = New Rectangle(124, 4, 62, 24)
            cmdRecord.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleLeft
            ' Here the three buttons grow to 62 pixels and show the caption cached by LoadText,
            ' icon on the left and text on the right; the trailing space keeps the text off the
            ' button edge.
            cmdRecord.Text = txtCmdRecord & " "
            cmdRecord.TextAlign = OpenNETCF.Drawing.ContentAlignment.MiddleRight

            cmdTAN.Bounds = New Rectangle(190, 4, 62, 24)
            cmdTAN.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleLeft
            cmdTAN.Text = txtCmdTAN & " "
            cmdTAN.TextAlign = OpenNETCF.Drawing.ContentAlignment.MiddleRight

            cmdFile.Bounds = New Rectangle(254, 4, 62, 24)
            cmdFile.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleLeft
            cmdFile.Text = txtCmdFile & " "
            cmdFile.TextAlign = OpenNETCF.Drawing.ContentAlignment.MiddleRight

            ladvMain.Bounds = New Rectangle(0, 56, 320, 132)

            ladvMain.Templates(0).CellTemplates(0).Bounds = New Rectangle(0, 2, 16, 16)
            ladvMain.Templates(0).CellTemplates(1).Bounds = New Rectangle(16, 2, 240, 18)
            ladvMain.Templates(0).CellTemplates(2).Bounds = New Rectangle(256, 2, 16, 16)
            ladvMain.Templates(0).CellTemplates(3).Bounds = New Rectangle(272, 2, 16, 16)
            ladvMain.Templates(0).CellTemplates(4).Bounds = New Rectangle(288, 2, 16, 16)
            ladvMain.Templates(0).CellTemplates(5).Bounds = New Rectangle(0, 20, 320, 1)

            ladvMain.Templates(1).CellTemplates(0).Bounds = New Rectangle(0, 2, 16, 16)
            ladvMain.Templates(1).CellTemplates(1).Bounds = New Rectangle(16, 2, 240, 18)
            ladvMain.Templates(1).CellTemplates(2).Bounds = New Rectangle(256, 2, 16, 16)
            ladvMain.Templates(1).CellTemplates(3).Bounds = New Rectangle(272, 2, 16, 16)
            ladvMain.Templates(1).CellTemplates(4).Bounds = New Rectangle(288, 2, 16, 16)
            ladvMain.Templates(1).CellTemplates(5).Bounds = New Rectangle(0, 20, 320, 1)

            ladvMain.Templates(2).CellTemplates(0).Bounds = New Rectangle(0, 0, 288, 16)
            ladvMain.Templates(2).CellTemplates(1).Bounds = New Rectangle(6, 16, 280, 24)
            ladvMain.Templates(2).CellTemplates(2).Bounds = New Rectangle(288, 12, -1, 24)
            ladvMain.Templates(2).CellTemplates(3).Bounds = New Rectangle(0, 18, 4, 1)
            ladvMain.Templates(2).CellTemplates(4).Bounds = New Rectangle(4, 18, 1, 22)
            ladvMain.Templates(2).CellTemplates(5).Bounds = New Rectangle(4, 40, 284, 1)

            ladvMain.Templates(3).CellTemplates(0).Bounds = New Rectangle(0, 0, 288, 16)
            ladvMain.Templates(3).CellTemplates(1).Bounds = New Rectangle(6, 16, 280, 24)
            ladvMain.Templates(3).CellTemplates(2).Bounds = New Rectangle(288, 12, -1, 24)
            ladvMain.Templates(3).CellTemplates(3).Bounds = New Rectangle(0, 18, 4, 1)
            ladvMain.Templates(3).CellTemplates(4).Bounds = New Rectangle(4, 18, 1, 22)
            ladvMain.Templates(3).CellTemplates(5).Bounds = New Rectangle(4, 40, 284, 1)

      End Select

   End Sub
#End Region

End Class
