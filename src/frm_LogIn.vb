' Drives the start-up login screen: it applies the localized texts, colours and toolbar, runs the
' first-run assistant if needed, then shows the active database and opens it into the main form.
' The three active-database fields are filled by LoadActiveDB and read by cmdLogIn_Click, so a
' login always uses whatever LoadActiveDB last loaded. The single list control advL_MenuSys serves
' as the popup for all three menus. Its Text property records which menu is open ("0", "1", "2" or
' empty), and setMenuList, the hide handlers and advL_MenuSys_CellClick all read or reset that
' marker. Each sub-dialog is created, shown modally, acted on by DialogResult and then disposed
' inside its handler.
Imports Resco.Controls
Public Class frm_LogIn

#Region " Icons "
    Friend limgIcons As New ImageList
    Friend strarrIcons() As String
    Friend htIcons As Hashtable
#End Region
#Region " Forms "
    ''' <summary>
    ''' Each dialog reference is assigned just before ShowDialog and disposed right after in the
    ''' same handler, so outside those handlers these fields may point to disposed forms.
    ''' </summary>
    Private frmMaintenance As frm_Maintenance
    Private frmChoice As frm_Choice
    Private frmDB As frm_DB
    Private frmDBAdd As frm_DBAdd
    Private frmSettings As frm_Settings
    Private frmCardImEx As frm_CardImEx
    Private frmInfo As frm_Info
    Private frmMain As frm_Main
#End Region
#Region " Active DB "
    ''' <summary>
    ''' strPathActiveDB is the file checked and opened on login, bSafeActiveDB decides whether a
    ''' password is required, and strIDActiveDB is passed with the path to cls_SafeDB; no code here
    ''' assigns them except through the SafeGetActive call.
    ''' </summary>
    Private strPathActiveDB As String
    Private bSafeActiveDB As Boolean
    Private strIDActiveDB As String
#End Region

    Public Sub New()
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Order matters: texts, colours and toolbar are applied before the assistant runs, and the
    ''' active database is loaded only after the assistant succeeds, or straight away when it is not
    ''' the first run.
    ''' </summary>
    Private Sub frm_LogIn_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Start
        Cursor.Current = Cursors.WaitCursor
        'Show menu build
        cmdSelectDB.Image = limgSmall.Images(24)
        cmdAddDB.Image = limgSmall.Images(18)
        cmdLogIn.Image = limgSmall.Images(4)
        'Set Language
        LoadText()
        'Set Colors
        LoadColors()
        'Set Menu
        LoadToolBar()
        'Lade Assistent wenn erster lauf
        If boolFirstRun Then
            'Hide LogIn Panel
            pnlLogIn.Visible = False
            'Start Assistent
            Dim clsAssist As New cls_Assistent
            ' The assistant is given the same small image list. Only a True result makes the login
            ' panel visible again.
            If clsAssist.Assistent(limgSmall) Then
                clsAssist = Nothing
                'Show LogIn Panel
                pnlLogIn.Visible = True
            Else
                ' When the assistant returns False, the panel stays hidden and LoadActiveDB is
                ' skipped, so no database is shown on the form.
                Cursor.Current = Cursors.Default
                Exit Sub
            End If
        End If
        'Load Active DB
        LoadActiveDB()
        'Ende
        Cursor.Current = Cursors.Default
    End Sub

#Region " Taskbar "
    ''' <summary>
    ''' The toolbar gets only the help button, and tbarMain_ButtonClick handles it by its image
    ''' index 0.
    ''' </summary>
    Private Sub LoadToolBar()
        FillToolBar(tbarMain, TBARTYPE.HELP)
    End Sub
#End Region

#Region " Color "
    ''' <summary>
    ''' Everything here reads the shared wk colour values, so calling it again after those values
    ''' change recolours the whole form, as the Colors menu entry does.
    ''' </summary>
    Private Sub LoadColors()
        'MainWindow
        Me.BackColor = wkBackColor
        'LogIn Panel
        pnlLogIn.BackColor = wkBackColor
        pnlMenu.BackColor = wkMenuColor
        pnlHeader.BackColor = wkMenuColor
        cmdSelectDB.BackColor = wkButtonColor
        cmdAddDB.BackColor = wkButtonColor
        cmdLogIn.BackColor = wkButtonColor
        dtvLogIn.BackColor = wkBackColor
        'Systemmenü
        advL_MenuSys.Templates.Item(0).BackColor = wkMenuColor
        advL_MenuSys.GridColor = wkTableHeaderColor
    End Sub
#End Region

#Region " Sprache "
    ''' <summary>
    ''' Each caption is looked up by a fixed key in intLT; the two detail-view items are addressed
    ''' by their item names, which the other handlers also use.
    ''' </summary>
    Private Sub LoadText()
        'Menus
        mitDatabase.Text = intLT.getMessage("mitDatabase")
        mitProgram.Text = intLT.getMessage("mitProgram")
        mitExtras.Text = intLT.getMessage("mitExtras")
        Me.lblLogInHeader.Text = intLT.getMessage("lblLogInHeader")
        Me.cmdSelectDB.Text = intLT.getMessage("cmdSelectDB")
        Me.cmdAddDB.Text = intLT.getMessage("cmdAddDB")
        Me.cmdLogIn.Text = intLT.getMessage("cmdLogIn")
        'DetailView
        dtvLogIn.Items("dtvtxtPassword").Label = intLT.getMessage("dtvLogIntxtPassword")
        dtvLogIn.Items("dtvtxtDatabase").Label = intLT.getMessage("dtvLogIntxtDatabase")
    End Sub
#End Region

    ''' <summary>
    ''' The three active-database fields are passed to SafeGetActive and read afterwards, so this
    ''' call is where they get their values; the returned text becomes the database name shown to
    ''' the user.
    ''' </summary>
    Public Sub LoadActiveDB()
        dtvLogIn.Items("dtvtxtDatabase").Text = clsSettings.SafeGetActive(strPathActiveDB, bSafeActiveDB, strIDActiveDB)
        ' An empty name means no active database, so any typed password is discarded and the field
        ' hidden.
        If dtvLogIn.Items("dtvtxtDatabase").Text = "" Then
            'Clear Password
            dtvLogIn.Items("dtvtxtPassword").Text = ""
            dtvLogIn.Items("dtvtxtPassword").Visible = False
        End If
        ' This check runs after the empty-name check and decides visibility on its own: a
        ' protected database shows the password field and focuses it, and an unprotected one hides
        ' it.
        If bSafeActiveDB Then
            dtvLogIn.Items("dtvtxtPassword").Visible = True
            dtvLogIn.Items("dtvtxtPassword").SetFocus()
        Else
            dtvLogIn.Items("dtvtxtPassword").Visible = False
        End If
    End Sub

    ''' <summary>
    ''' clsSafe is normally disposed and cleared at the end of cmdLogIn_Click; this covers the form
    ''' closing while it is still set.
    ''' </summary>
    Private Sub frm_LogIn_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If Not clsSafe Is Nothing Then clsSafe.Dispose()
    End Sub

    ''' <summary>
    ''' The three menu items pass IDs 0, 1 and 2, and advL_MenuSys_CellClick matches those IDs as
    ''' the strings "0", "1" and "2".
    ''' </summary>
    Private Sub mitDatabase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mitDatabase.Click
        setMenuList(0)
    End Sub

    Private Sub mitProgram_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mitProgram.Click
        setMenuList(1)
    End Sub

    Private Sub mitExtras_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mitExtras.Click
        setMenuList(2)
    End Sub

    ''' <summary>
    ''' Rebuilds the shared popup list for the given menu and toggles it: calling it twice with the
    ''' same ID opens and then closes it, because the open menu's ID is kept in advL_MenuSys.Text.
    ''' </summary>
    Private Sub setMenuList(ByVal MenuID As Integer)
        'Sip ausblenden
        If sipMain.Enabled Then sipMain.Enabled = False
        Dim pntLoc As System.Drawing.Point
        'Cleare Menueinträge
        Select Case MenuID
            ' Rows are always inserted at index 0, so they end up in reverse order of insertion:
            ' here row 0 is Select, row 1 Open, row 2 New, which is the order
            ' advL_MenuSys_CellClick expects for RowIndex.
            Case 0
                'Database
                pntLoc = New Drawing.Point(2, tbarMain.Top - 91)
                ' The list is cleared first because every menu reuses the same control.
                advL_MenuSys.DataRows.Clear()
                'Insert Rows
                Dim row As New Resco.Controls.Row(0, 0, 2)
                row(0) = 2 'New
                row(1) = intLT.getMessage("mitDatabaseNew")
                advL_MenuSys.DataRows.Insert(0, row)
                row = New Resco.Controls.Row(0, 0, 2)
                row(0) = 8 'Open
                row(1) = intLT.getMessage("mitDatabaseOpen")
                advL_MenuSys.DataRows.Insert(0, row)
                row = New Resco.Controls.Row(0, 0, 2)
                row(0) = 9 'Select
                row(1) = intLT.getMessage("mitDatabaseSelect")
                advL_MenuSys.DataRows.Insert(0, row)
                'Set Location and Size
                advL_MenuSys.Location = pntLoc
                ' The heights follow the row count: three rows give 91 and four rows give 121, or
                ' 30 per row plus 1. The top is set to tbarMain.Top minus that height, so the
                ' list's bottom edge sits on the toolbar.
                advL_MenuSys.Height = 91
                advL_MenuSys.Width = 164
            Case 1
                'Program
                pntLoc = New Drawing.Point(32, tbarMain.Top - 121)
                advL_MenuSys.DataRows.Clear()
                'Insert Rows
                Dim row As New Resco.Controls.Row(0, 0, 2)
                row(0) = 4 'Quit
                row(1) = intLT.getMessage("mitProgramQuit")
                advL_MenuSys.DataRows.Insert(0, row)
                row = New Resco.Controls.Row(0, 0, 2)
                row(0) = 1 'Import
                row(1) = intLT.getMessage("mitProgramCardImEx")
                advL_MenuSys.DataRows.Insert(0, row)
                row = New Resco.Controls.Row(0, 0, 2)
                row(0) = 0 'Maintenance
                row(1) = intLT.getMessage("mitDatabaseMaintenance")
                advL_MenuSys.DataRows.Insert(0, row)
                row = New Resco.Controls.Row(0, 0, 2)
                row(0) = 3 'Settings
                row(1) = intLT.getMessage("mitProgramSettings")
                advL_MenuSys.DataRows.Insert(0, row)
                'Set Location and Size
                advL_MenuSys.Location = pntLoc
                advL_MenuSys.Height = 121
                advL_MenuSys.Width = 164
            Case 2
                ' The Extras menu opens further right (x 88) and is narrower (width 124) than the
                ' other two, which open at x 2 and 32 with width 164.
                pntLoc = New Drawing.Point(88, tbarMain.Top - 91)
                advL_MenuSys.DataRows.Clear()
                'Insert Rows
                Dim row As New Resco.Controls.Row(0, 0, 2)
                row(0) = 7 'Info
                ' The same row leads to frm_Info either way; only its caption changes with the
                ' registration state.
                If License.REGISTERED Then
                    row(1) = intLT.getMessage("mitExtrasInfo")
                Else
                    row(1) = intLT.getMessage("mitExtrasRegister")
                End If
                advL_MenuSys.DataRows.Insert(0, row)
                row = New Resco.Controls.Row(0, 0, 2)
                row(0) = 6 'Extras
                row(1) = intLT.getMessage("mitExtrasColor")
                advL_MenuSys.DataRows.Insert(0, row)
                row = New Resco.Controls.Row(0, 0, 2)
                row(0) = 5 'First Steps
                row(1) = intLT.getMessage("mitExtrasFirstSteps")
                advL_MenuSys.DataRows.Insert(0, row)
                'Set Location and Size
                advL_MenuSys.Location = pntLoc
                advL_MenuSys.Height = 91
                advL_MenuSys.Width = 124
        End Select
        'BringToFront and Focus
        advL_MenuSys.BringToFront()
        'If .Visible, toggle visibility
        If advL_MenuSys.Text = MenuID.ToString Then
            ' Clearing Text as well as hiding the list makes the next click on the same menu open
            ' it again rather than toggle it shut.
            advL_MenuSys.Visible = False
            advL_MenuSys.Text = ""
        Else
            advL_MenuSys.Visible = True
            advL_MenuSys.Text = MenuID
        End If
        ' The list must have focus so that its LostFocus handler hides it when the user taps
        ' elsewhere; a hidden list can't take it, so this follows the toggle.
        advL_MenuSys.Focus()
        'Sound
        If advL_MenuSys.Visible Then SoundHint(SOUNDTYPE.MENUOPEN)
    End Sub

    Private Sub advL_MenuSys_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles advL_MenuSys.LostFocus
        ' The same hide-and-clear step is used here, in the two notOnMenu handlers and in
        ' frm_Resize, so a hidden list never keeps a stale menu ID.
        If Not advL_MenuSys Is Nothing And advL_MenuSys.Visible Then
            advL_MenuSys.Visible = False
            advL_MenuSys.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' The login panel closes the popup on MouseDown, while the menu panel, detail view and header
    ''' use Click.
    ''' </summary>
    Private Sub notOnMenu_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlLogIn.MouseDown
        If Not advL_MenuSys Is Nothing And advL_MenuSys.Visible Then
            advL_MenuSys.Visible = False
            advL_MenuSys.Text = ""
        End If
    End Sub

    Private Sub notOnMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlMenu.Click, dtvLogIn.Click, pnlHeader.Click
        If Not advL_MenuSys Is Nothing And advL_MenuSys.Visible Then
            advL_MenuSys.Visible = False
            advL_MenuSys.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' The branch is chosen by the menu ID stored in the list's Text and the tapped row index, so
    ''' the row order built in setMenuList must match these cases.
    ''' </summary>
    Private Sub advL_MenuSys_CellClick(ByVal sender As Object, ByVal e As Resco.Controls.CellEventArgs) Handles advL_MenuSys.CellClick
        SoundHint(SOUNDTYPE.MENUCLOSE)
        Select Case advL_MenuSys.Text
            Case "0" 'Type Database
                ' Row 0 is Select and row 2 is New. Row 1 carries the Open caption and opens
                ' frm_DBAdd.
                Select Case e.RowIndex
                    Case 0 'Select
                        Cursor.Current = Cursors.WaitCursor
                        'Neue DB anzeigen
                        frmChoice = New frm_Choice(TBARTYPE.BACKADDHELP, frm_Choice.CHOICETYPE.Database, True)
                        frmChoice.ShowDialog()
                        LoadActiveDB()
                        frmChoice.Dispose()
                    ' Unlike row 2, this entry is refused whenever the program is unregistered,
                    ' regardless of how many databases exist.
                    Case 1
                        If License.REGISTERED = False Then
                            MessageBox.Show(intLT.getMessage("msgInf_NotRegistered2"), intLT.getMessage("msgCapt_NotRegistered"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                            Exit Sub
                        End If
                        Cursor.Current = Cursors.WaitCursor
                        'Neue DB anzeigen
                        frmDBAdd = New frm_DBAdd(TBARTYPE.CANCELOKHELP)
                        If frmDBAdd.ShowDialog() = DialogResult.OK Then
                            ' Only a confirmed frm_DBAdd clears boolFirstRunStep2; the active
                            ' database is not reloaded here.
                            boolFirstRunStep2 = False
                        End If
                        frmDBAdd.Dispose()
                    Case 2
                        'Datenbank Verwaltung öffnen, wenn mindestens eine DB vorhanden
                        If Not License.REGISTERED AndAlso clsSettings.SafeGetList().Rows.Count > 1 Then
                            ' An unregistered user is stopped only when SafeGetList returns more
                            ' than one row; for example, with two rows the message appears and
                            ' frm_DB is not opened.
                            MessageBox.Show(intLT.getMessage("msgInf_NotRegistered"), intLT.getMessage("msgCapt_NotRegistered"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                            Exit Sub
                        End If
                        Cursor.Current = Cursors.WaitCursor
                        'Neue DB anzeigen
                        frmDB = New frm_DB(TBARTYPE.CANCELOKHELP, "")
                        ' frm_DB gets an empty second argument here, and the login view is
                        ' refreshed only when it returns OK.
                        If frmDB.ShowDialog() = DialogResult.OK Then LoadActiveDB()
                        frmDB.Dispose()
                End Select
            Case "1" 'Type Program
                ' Rows follow the reversed insertion order from setMenuList: Settings,
                ' Maintenance, Card Import/Export, Quit.
                Select Case e.RowIndex
                    Case 0 'Settings
                        Cursor.Current = Cursors.WaitCursor
                        frmSettings = New frm_Settings(TBARTYPE.CANCELOKHELP)
                        frmSettings.ShowDialog()
                        ' The idle timer interval is refreshed from the settings whatever result
                        ' the dialog returns.
                        clsIdleTimer.INTERVAL = clsSettings.IDLESECS
                        frmSettings.Dispose()
                    Case 1 'Maintenance
                        Cursor.Current = Cursors.WaitCursor
                        frmMaintenance = New frm_Maintenance(TBARTYPE.CANCELOKHELP)
                        frmMaintenance.ShowDialog()
                        frmMaintenance.Dispose()
                    Case 2 'Card Import/Export
                        Cursor.Current = Cursors.WaitCursor
                        frmCardImEx = New frm_CardImEx(TBARTYPE.CANCELOKHELP)
                        frmCardImEx.ShowDialog()
                        frmCardImEx.Dispose()
                    Case 3 'Quit
                        ' Application.Exit is reached with the menu still visible, so the focus
                        ' and hide steps after the Select do not matter on this path.
                        Application.Exit()
                End Select
            Case "2" 'Type Extras
                Select Case e.RowIndex
                    Case 0 'FirstSteps
                        Cursor.Current = Cursors.WaitCursor
                        ' The thirteen help page keys are passed in order, with the last two
                        ' Boolean arguments set differently from the toolbar help call.
                        ShowHelp(Me.Menu, limgSmall, TBARTYPE.HELP, "mitExtrasFirstSteps", New String() {"Help_FirstSteps1", "Help_FirstSteps2", "Help_FirstSteps3", "Help_FirstSteps4", "Help_FirstSteps5", "Help_FirstSteps6", "Help_FirstSteps7", "Help_FirstSteps8", "Help_FirstSteps9", "Help_FirstSteps10", "Help_FirstSteps11", "Help_FirstSteps12", "Help_FirstSteps13"}, False, True)
                        'Zurück
                        Me.tbarMain.Buttons.Item(0).Pushed = False
                    Case 1 'Colors
                        Cursor.Current = Cursors.WaitCursor
                        ' The colour selector gets the colour path and the current background
                        ' colour as its starting values.
                        Dim pWColorSelector As New pocketWorks.int.ColorSelector.frm_pWColorSelector(strColorPath, wkBackColor)
                        ' On OK, GetColors runs before LoadColors so that the form is recoloured
                        ' with the colours just reloaded.
                        If pWColorSelector.ShowDialog() = DialogResult.OK Then
                            GetColors()
                            LoadColors()
                        End If
                        pWColorSelector.Dispose()
                    Case 2 'Infos
                        Cursor.Current = Cursors.WaitCursor
                        ' The toolbar type handed to frm_Info depends on registration: a Back-only
                        ' bar when registered, otherwise Cancel/OK/Help.
                        If License.REGISTERED Then
                            frmInfo = New frm_Info(TBARTYPE.BACK)
                        Else
                            frmInfo = New frm_Info(TBARTYPE.CANCELOKHELP)
                        End If
                        frmInfo.ShowDialog()
                        frmInfo.Dispose()
                End Select
        End Select
        'Setzen des Focus
        If dtvLogIn.Items("dtvtxtPassword").Visible And Not (advL_MenuSys.Text = "1" And e.RowIndex = 2) Then
            ' Focus returns to the password field only if it is shown, and not after the Card
            ' Import/Export entry (menu "1", row 2).
            dtvLogIn.Items("dtvtxtPassword").SetFocus()
        End If
        'Hide menu
        advL_MenuSys.Visible = False
    End Sub

    Private Sub tbarMain_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbarMain.ButtonClick
        ' Toolbar buttons are told apart by image index; index 0 is the help button set up by
        ' LoadToolBar.
        Select Case e.Button.ImageIndex
            Case 0 'help
                Cursor.Current = Cursors.WaitCursor
                SoundHint(SOUNDTYPE.MENUOPEN)
                ShowHelp(Me.Menu, limgSmall, TBARTYPE.HELP, "lblHelpCaption", New String() {"Help_LogIn1", "Help_LogIn2", "Help_LogIn3", "Help_LogIn4", "Help_LogIn5", "Help_LogIn6", "Help_cmdHelp"}, False, False)
                ' The help button is released by hand after the help view closes, so it does not
                ' stay drawn as pressed.
                Me.tbarMain.Buttons.Item(0).Pushed = False
        End Select
    End Sub

#Region " Top Part "
    ''' <summary>
    ''' Does the same as the Select row of the Database menu: opens the chooser and always reloads
    ''' the active database afterwards, whatever the chooser returned.
    ''' </summary>
    Private Sub cmdSelectDB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelectDB.Click
        Cursor.Current = Cursors.WaitCursor
        'Show ChoicePanel
        frmChoice = New frm_Choice(TBARTYPE.BACKADDHELP, frm_Choice.CHOICETYPE.Database, True)
        frmChoice.ShowDialog()
        LoadActiveDB()
        frmChoice.Dispose()
    End Sub

    ''' <summary>
    ''' The input panel is enabled while a detail-view item has focus and disabled when it loses
    ''' focus; setMenuList also disables it before opening the popup.
    ''' </summary>
    Private Sub dtvLogIn_ItemGotFocus(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvLogIn.ItemGotFocus
        If Not sipMain.Enabled Then sipMain.Enabled = True
    End Sub

    Private Sub dtvLogIn_ItemLostFocus(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvLogIn.ItemLostFocus
        If sipMain.Enabled Then sipMain.Enabled = False
    End Sub

    ''' <summary>
    ''' Uses the same registration limit as the New row of the Database menu (more than one row in
    ''' SafeGetList) and opens the same frm_DB.
    ''' </summary>
    Private Sub cmdAddDB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddDB.Click
        If License.REGISTERED = False AndAlso clsSettings.SafeGetList().Rows.Count > 1 Then
            MessageBox.Show(intLT.getMessage("msgInf_NotRegistered"), intLT.getMessage("msgCapt_NotRegistered"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Exit Sub
        End If
        Cursor.Current = Cursors.WaitCursor
        'Datenbank AddModify
        frmDB = New frm_DB(TBARTYPE.CANCELOKHELP, "")
        ' When the dialog is cancelled, the focus goes back to the password field, but only if
        ' that field is shown.
        If frmDB.ShowDialog() = DialogResult.OK Then
            LoadActiveDB()
        ElseIf dtvLogIn.Items("dtvtxtPassword").Visible Then
            dtvLogIn.Items("dtvtxtPassword").SetFocus()
        End If
        frmDB.Dispose()
    End Sub

    ''' <summary>
    ''' Keeps the password field and the login button usable only while a database name is present,
    ''' so an empty name cannot start a login.
    ''' </summary>
    Private Sub dtvLogIn_ItemChanged(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvLogIn.ItemChanged
        Select Case e.Name
            Case "dtvtxtDatabase"
                If dtvLogIn.Items("dtvtxtDatabase").Text = "" Then
                    dtvLogIn.Items("dtvtxtPassword").Enabled = False
                    Me.cmdLogIn.Enabled = False
                Else
                    dtvLogIn.Items("dtvtxtPassword").Enabled = True
                    Me.cmdLogIn.Enabled = True
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Opens the active database from the three active-database fields. A protected database needs
    ''' the typed password; success opens frm_Main modally. clsSafe is created first and always
    ''' disposed and cleared at the end, whichever branch runs.
    ''' </summary>
    Private Sub cmdLogIn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLogIn.Click
        clsSafe = New cls_SafeDB(strPathActiveDB, strIDActiveDB)
        'Start Cursor
        Cursor.Current = Cursors.WaitCursor
        'Show child depending on safety
        If System.IO.File.Exists(strPathActiveDB) Then
            ' Both branches build frm_Main the same way and reload the active database when it
            ' closes with Retry.
            Select Case bSafeActiveDB
                Case False
                    ' An unprotected database is opened without a password; if that fails only a
                    ' retry message is shown.
                    If clsSafe.SafeOpen Then
                        'Start Cursor
                        Cursor.Current = Cursors.WaitCursor
                        frmMain = New frm_Main(TBARTYPE.HELPEXITLOCK)
                        frmMain.strSafeName = dtvLogIn.Items("dtvtxtDatabase").Text
                        ' Retry from frm_Main makes the login screen load the active database
                        ' again before the form is disposed.
                        If frmMain.ShowDialog = DialogResult.Retry Then
                            'Aktive Datenbank laden
                            LoadActiveDB()
                        End If
                        frmMain.Dispose()
                    Else
                        MessageBox.Show(intLT.getMessage("msgErr_TryAgain"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    End If
                ' Databases that need a password.
                Case True
                    ' An empty password is refused before any open is tried, so it never counts as
                    ' a failed attempt.
                    If dtvLogIn.Items("dtvtxtPassword").Text = "" Then
                        'Message Password not supplied
                        MessageBox.Show(intLT.getMessage("msgInf_PasswordNotSupplied"), intLT.getMessage("msgCapt_Notice"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                        'Set Focus
                        dtvLogIn.Items("dtvtxtPassword").SetFocus()
                    ElseIf clsSafe.SafeOpen(dtvLogIn.Items("dtvtxtPassword").Text) Then
                        'Clear editbox
                        dtvLogIn.Items("dtvtxtPassword").Text = ""
                        'Clear failed login count
                        LockCount(True)
                        ' The password text is cleared before frm_Main opens, so it is no longer
                        ' in the login field while the main form is open.
                        frmMain = New frm_Main(TBARTYPE.HELPEXITLOCK)
                        frmMain.strSafeName = dtvLogIn.Items("dtvtxtDatabase").Text
                        'Reset IdleTimer
                        clsIdleTimer.Reset()
                        ' The idle timer is reset just before the main form is shown, so time
                        ' spent on the login screen is not counted against the session.
                        If frmMain.ShowDialog = DialogResult.Retry Then
                            'Aktive Datenbank laden
                            LoadActiveDB()
                        End If
                        frmMain.Dispose()
                    Else
                        ' LockCount(False) records the failed attempt. When it returns True, none
                        ' of the wrong-password message, clearing or refocusing below happens.
                        If LockCount(False) Then
                        Else
                            MessageBox.Show(intLT.getMessage("msgErr_WrongPassword"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                            'Clear password
                            dtvLogIn.Items("dtvtxtPassword").Text = ""
                            'Set Focus
                            dtvLogIn.Items("dtvtxtPassword").SetFocus()
                        End If
                    End If
            End Select
        Else
            ' The missing path is shown in double quotes (Chr(34)) after the localized text.
            MessageBox.Show(intLT.getMessage("msgErr_FileNotFound") & vbNewLine & Chr(34) & strPathActiveDB & Chr(34), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            ' After a missing file, the database chooser is opened by simulating a click on the
            ' select button.
            Me.cmdSelectDB.PerformClick()
        End If
        'End Cursor
        Cursor.Current = Cursors.Default
        ' Runs on every path, including a failed open and a missing file, so clsSafe is never left
        ' set after this handler.
        If Not clsSafe Is Nothing Then
            clsSafe.Dispose()
            clsSafe = Nothing
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Resizing hides any open popup first, since its position was worked out from the old toolbar
    ''' position when it opened.
    ''' </summary>
    Private Sub frm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' The menu's position was worked out from the toolbar's top when it opened, so it is hidden before
        ' the layout changes.
        If Not advL_MenuSys Is Nothing And advL_MenuSys.Visible Then
            advL_MenuSys.Visible = False
            advL_MenuSys.Text = ""
        End If
        ' Floating-point ratios choose the layout: 240 wide by 188 high gives about 0.78 (square),
        ' 240 by 320 gives about 1.33 (portrait), and 320 by 240 gives exactly 0.75, which fails
        ' the strict test and so is landscape; a ratio of exactly 1 is portrait.
        If Me.Height / Me.Width > 3 / 4 And Me.Height / Me.Width < 1 Then
            'Square
            swtScreen = screenTypeEnum.square
            doResize()
        ElseIf Me.Height / Me.Width >= 1 Then
            'Portrait
            swtScreen = screenTypeEnum.portrait
            doResize()
        Else
            'Landscape
            swtScreen = screenTypeEnum.landscape
            doResize()
        End If
    End Sub

    ''' <summary>
    ''' Uses fixed pixel rectangles for each layout stored in swtScreen; frm_Resize sets swtScreen
    ''' just before calling this.
    ''' </summary>
    Sub doResize()
        'Normale resize
        Select Case swtScreen
            Case screenTypeEnum.square
                ' The square and portrait layouts differ only in the login panel's height, 188
                ' against 268.
                pnlLogIn.Bounds = New Rectangle(0, 0, 240, 188)
                pnlMenu.Bounds = New Rectangle(0, 2, 240, 32)
                pnlHeader.Bounds = New Rectangle(0, 36, 240, 18)
                lblLogInHeader.Bounds = New Rectangle(0, 2, 240, 18)
                cmdSelectDB.Bounds = New Rectangle(4, 4, 112, 24)
                cmdSelectDB.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleLeft
                cmdSelectDB.TextAlign = OpenNETCF.Drawing.ContentAlignment.MiddleCenter
                cmdAddDB.Bounds = New Rectangle(124, 4, 112, 24)
                cmdAddDB.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleLeft
                cmdAddDB.TextAlign = OpenNETCF.Drawing.ContentAlignment.MiddleCenter
                cmdLogIn.Bounds = New Rectangle(124, 112, 112, 24)
                cmdLogIn.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleLeft
                cmdLogIn.TextAlign = OpenNETCF.Drawing.ContentAlignment.MiddleCenter
                dtvLogIn.Bounds = New Rectangle(0, 54, 240, 50)
            Case screenTypeEnum.portrait
                pnlLogIn.Bounds = New Rectangle(0, 0, 240, 268)
                pnlMenu.Bounds = New Rectangle(0, 2, 240, 32)
                pnlHeader.Bounds = New Rectangle(0, 36, 240, 18)
                lblLogInHeader.Bounds = New Rectangle(0, 2, 240, 18)
                cmdSelectDB.Bounds = New Rectangle(4, 4, 112, 24)
                cmdSelectDB.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleLeft
                cmdSelectDB.TextAlign = OpenNETCF.Drawing.ContentAlignment.MiddleCenter
                cmdAddDB.Bounds = New Rectangle(124, 4, 112, 24)
                cmdAddDB.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleLeft
                cmdAddDB.TextAlign = OpenNETCF.Drawing.ContentAlignment.MiddleCenter
                cmdLogIn.Bounds = New Rectangle(124, 112, 112, 24)
                cmdLogIn.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleLeft
                cmdLogIn.TextAlign = OpenNETCF.Drawing.ContentAlignment.MiddleCenter
                dtvLogIn.Bounds = New Rectangle(0, 54, 240, 50)
            Case screenTypeEnum.landscape
                ' The landscape layout widens everything to 320 pixels across.
                pnlLogIn.Bounds = New Rectangle(0, 0, 320, 188)
                pnlMenu.Bounds = New Rectangle(0, 2, 320, 32)
                pnlHeader.Bounds = New Rectangle(0, 36, 320, 18)
                lblLogInHeader.Bounds = New Rectangle(0, 2, 320, 18)
                ' The two top buttons split the width: 4 to 156 and 164 to 316, leaving a 4-pixel
                ' margin on each edge.
                cmdSelectDB.Bounds = New Rectangle(4, 4, 152, 24)
                cmdSelectDB.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleLeft
                cmdSelectDB.TextAlign = OpenNETCF.Drawing.ContentAlignment.MiddleCenter
                cmdAddDB.Bounds = New Rectangle(164, 4, 152, 24)
                cmdAddDB.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleLeft
                cmdAddDB.TextAlign = OpenNETCF.Drawing.ContentAlignment.MiddleCenter
                ' In landscape the login button sits to the right of the detail view (x 220 to
                ' 316, while the view ends at 214) and shows its image above its text.
                cmdLogIn.Bounds = New Rectangle(220, 60, 96, 40)
                cmdLogIn.ImageAlign = OpenNETCF.Drawing.ContentAlignment.TopCenter
                cmdLogIn.TextAlign = OpenNETCF.Drawing.ContentAlignment.BottomCenter
                dtvLogIn.Bounds = New Rectangle(0, 54, 214, 50)
        End Select
    End Sub

    ''' <summary>
    ''' Enter in the detail view starts a login. Marking the key handled keeps the character out of
    ''' the edited item.
    ''' </summary>
    Private Sub dtvLogIn_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles dtvLogIn.KeyPress
        If e.KeyChar = Chr(13) Then
            e.Handled = True
            cmdLogIn.PerformClick()
        End If
    End Sub
End Class
