' Runs an import into, or an export out of, the safe's data through a dialog whose detail view
' holds the action, type, location, file, file-name and password fields. Load localizes the
' labels, lists the storage cards as locations and starts on Export. After that, ItemChanged
' cascades: choosing an action refills the type list, choosing a type shows or hides the password
' and resets the location, and choosing a location refills the file list. The import or export
' itself runs in Closing once OK sets DialogResult, and any failed check cancels the close so the
' user can correct the input. Resize and input-panel changes lay out the controls with fixed pixel
' bounds for square, portrait or landscape screens.
Imports System.ComponentModel
Imports System.IO
Public Class frm_ImEx
    ''' <summary>
    ''' Set only by the Friend constructor. A form built with the parameterless constructor passes
    ''' this field's default enum value to FillToolBar.
    ''' </summary>
    Private ToolBarType As TBARTYPE
    Private clsHelper As New int_pW_Helper

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Chains to the parameterless constructor so InitializeComponent has run before the toolbar
    ''' type is stored for Load to use.
    ''' </summary>
    Friend Sub New(ByVal ToolBarType As TBARTYPE)
        Me.New()
        Me.ToolBarType = ToolBarType
    End Sub

    Private Sub frm_ImEx_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        ' Pairs with the RemoveHandler calls in Disposed, so these subscriptions last only as long
        ' as the form.
        AddHandler Locked, AddressOf Me.LockScreen
        AddHandler UnLocked, AddressOf Me.UnlockScreen
        ' LoadText must come before the SelectedIndex = 1 below, because it adds the two action
        ' entries (0 Import, 1 Export) that the index refers to.
        Call LoadText()
        Call LoadColors()
        Call FillToolBar(Me.tbarMain, Me.ToolBarType)


        Dim szStorageCard As String
        ' Default export name is the date as yyyyMMdd, a hyphen, then the active name with spaces
        ' turned into underscores. For example, an active name "My Safe" gives
        ' "<yyyyMMdd>-My_Safe". The extension is added in Closing.
        dtvImEx.Items("dtvtxtFileName").Text = Format(Date.Now, "yyyyMMdd") & "-" & clsSettings.SafeGetActive(Nothing, False, "").Replace(" ", "_")
        ' Each storage card found becomes a location entry. The cascade later selects index 0, so
        ' the first card returned is the default location.
        Dim szStorageCards() As String = clsHelper.FindStorageCards(True)
        For Each szStorageCard In szStorageCards
            DirectCast(dtvImEx.Items("dtvcbxLocation"), Resco.Controls.ItemComboBox).Add(szStorageCard)
        Next
        ' Starts on Export. The dtvcbxAction branch of ItemChanged is what fills the type list and
        ' decides which fields are shown for an action.
        DirectCast(dtvImEx.Items("dtvcbxAction"), Resco.Controls.ItemComboBox).SelectedIndex = 1
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub
    ''' <summary>
    ''' Hides the whole panel while the app is locked. Any exception is swallowed so a lock event
    ''' can never break the caller.
    ''' </summary>
    Private Sub LockScreen()
        Try
            Me.pnlImEx.Visible = False
        Catch ex As Exception
        End Try
    End Sub
    Private Sub UnlockScreen()
        Try
            Me.pnlImEx.Visible = True
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Uses the app-wide color values so this form matches the others.
    ''' </summary>
    Private Sub LoadColors()
        Me.BackColor = wkBackColor
        Me.pnlCaption.BackColor = wkMenuColor
        Me.pnlImEx.BackColor = wkBackColor
        dtvImEx.BackColor = wkBackColor
    End Sub

    ''' <summary>
    ''' The order of the two Add calls fixes the action indexes that ItemChanged and Closing test: 0
    ''' is Import, 1 is Export.
    ''' </summary>
    Private Sub LoadText()
        With intLT
            lblImExCaption.Text = .getMessage("lblImExCaption")
            dtvImEx.Items("dtvcbxAction").Label = .getMessage("dtvImExcbxAction")
            DirectCast(dtvImEx.Items("dtvcbxAction"), Resco.Controls.ItemComboBox).Add(.getMessage("dtvImExcbxAction_Import"))
            DirectCast(dtvImEx.Items("dtvcbxAction"), Resco.Controls.ItemComboBox).Add(.getMessage("dtvImExcbxAction_Export"))

            dtvImEx.Items("dtvcbxLocation").Label = .getMessage("dtvImExcbxLocation")
            dtvImEx.Items("dtvcbxFile").Label = .getMessage("dtvImExcbxFile")
            dtvImEx.Items("dtvtxtFileName").Label = .getMessage("dtvImExtxtFileName")
            dtvImEx.Items("dtvtxtPassword").Label = .getMessage("dtvImExtxtPassword")

        End With
    End Sub

    ''' <summary>
    ''' Buttons are told apart by ImageIndex, not by position: 5 Cancel, 6 OK, 0 Help, 2 Lock.
    ''' Setting DialogResult on the modal form closes it and raises Closing, where the real work
    ''' happens.
    ''' </summary>
    Private Sub tbarMain_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbarMain.ButtonClick
        Select Case e.Button.ImageIndex
            Case 5
                Me.DialogResult = System.Windows.Forms.DialogResult.Cancel

            Case 6
                Me.DialogResult = System.Windows.Forms.DialogResult.OK

            Case 0
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                SoundHint(SOUNDTYPE.MENUOPEN)
                ' When SAFE is set, the help page includes the lock button and its text, matching
                ' a toolbar that has a lock button.
                If clsSafe.SAFE Then
                    ShowHelp(Nothing, frmLogIn.limgSmall, TBARTYPE.CANCELOKHELPLOCK, "lblHelpCaption", _
                    New String() {"Help_ImEx1", "Help_ImEx2", "Help_ImEx3", "Help_ImEx4", "Help_ImEx5", "Help_ImEx6", _
                    "Help_cmdCancel", "Help_cmdOK", "Help_cmdHelp", "Help_cmdLock"}, False, False)
                Else
                    ShowHelp(Nothing, frmLogIn.limgSmall, TBARTYPE.CANCELOKHELP, "lblHelpCaption", _
                    New String() {"Help_ImEx1", "Help_ImEx2", "Help_ImEx3", "Help_ImEx4", "Help_ImEx5", "Help_ImEx6", _
                    "Help_cmdCancel", "Help_cmdOK", "Help_cmdHelp"}, False, False)
                End If
                ' Resets the pushed state of the button at position 2 after help has been shown.
                Me.tbarMain.Buttons(2).Pushed = False
            Case 2
                Lock()
        End Select
    End Sub

    ''' <summary>
    ''' Focusing any item turns on the input panel. sipMain_EnabledChanged then shrinks the detail
    ''' view so the panel does not cover it.
    ''' </summary>
    Private Sub dtvImEx_ItemGotFocus(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvImEx.ItemGotFocus
        If Not Me.sipMain.Enabled Then Me.sipMain.Enabled = True
    End Sub
    Private Sub dtvImEx_ItemLostFocus(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvImEx.ItemLostFocus
    End Sub
    Private Sub dtvImEx_ItemChanged(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvImEx.ItemChanged
        Select Case e.Name
            Case "dtvtxtFileName"
                ' Strips backslashes so the name cannot add folder levels. Closing builds the path
                ' as location + "\" + name.
                e.item.Text = e.item.Text.Replace("\", "")
            Case "dtvcbxAction"
                ' Clears the old types and hides the password before the list is refilled for the
                ' new action.
                DirectCast(dtvImEx.Items("dtvcbxType"), Resco.Controls.ItemComboBox).Clear()
                dtvImEx.Items("dtvtxtPassword").Visible = False
                ' For Import (0), types come from saImportTypes and the existing-file picker is
                ' shown. For Export (1), types come from saExportType and the free-text file name
                ' is shown.
                Select Case DirectCast(dtvImEx.Items("dtvcbxAction"), Resco.Controls.ItemComboBox).SelectedIndex
                    Case 0
                        dtvImEx.Items("dtvcbxType").Label = intLT.getMessage("dtvImExcbxType_Source")
                        Dim sImportType As String
                        For Each sImportType In saImportTypes
                            DirectCast(dtvImEx.Items("dtvcbxType"), Resco.Controls.ItemComboBox).Add(sImportType)
                        Next
                        dtvImEx.Items("dtvtxtFileName").Visible = False
                        dtvImEx.Items("dtvcbxFile").Visible = True
                    Case 1
                        dtvImEx.Items("dtvcbxType").Label = intLT.getMessage("dtvImExcbxType_Dest")
                        Dim sExportType As String
                        For Each sExportType In saExportType
                            DirectCast(dtvImEx.Items("dtvcbxType"), Resco.Controls.ItemComboBox).Add(sExportType)
                        Next
                        dtvImEx.Items("dtvcbxFile").Visible = False
                        dtvImEx.Items("dtvtxtFileName").Visible = True
                        dtvImEx.Items("dtvtxtFileName").SetFocus()
                End Select
                ' Passing through -1 makes the move to 0 a real change even when the index was
                ' already 0. That way the dtvcbxType branch runs again against the refilled list.
                DirectCast(dtvImEx.Items("dtvcbxType"), Resco.Controls.ItemComboBox).SelectedIndex = -1
                DirectCast(dtvImEx.Items("dtvcbxType"), Resco.Controls.ItemComboBox).SelectedIndex = 0
            Case "dtvcbxType"
                ' Skips the password logic during the -1 step above. The location reset below
                ' still runs.
                If DirectCast(dtvImEx.Items("dtvcbxType"), Resco.Controls.ItemComboBox).SelectedIndex <> -1 Then
                    If DirectCast(dtvImEx.Items("dtvcbxAction"), Resco.Controls.ItemComboBox).SelectedIndex = 0 Then
                        ' iaImportNP runs parallel to the import type list: 0 means no password
                        ' and 1 means a password is needed. Any other value leaves the password's
                        ' visibility unchanged.
                        Select Case iaImportNP(DirectCast(dtvImEx.Items("dtvcbxType"), Resco.Controls.ItemComboBox).SelectedIndex)
                            Case 0
                                dtvImEx.Items("dtvtxtPassword").Visible = False
                            Case 1
                                dtvImEx.Items("dtvtxtPassword").Visible = True
                                dtvImEx.Items("dtvtxtPassword").SetFocus()
                        End Select
                    Else
                        dtvImEx.Items("dtvtxtPassword").Visible = False
                    End If
                End If
                ' Same -1 then 0 step, so the dtvcbxLocation branch runs and refills the file list
                ' for the current type's extension.
                DirectCast(dtvImEx.Items("dtvcbxLocation"), Resco.Controls.ItemComboBox).SelectedIndex = -1
                DirectCast(dtvImEx.Items("dtvcbxLocation"), Resco.Controls.ItemComboBox).SelectedIndex = 0
            Case "dtvcbxLocation"
                ' Both indexes are needed, because the extension is looked up by type index in
                ' saImportExt or saExportExt.
                If DirectCast(dtvImEx.Items("dtvcbxLocation"), Resco.Controls.ItemComboBox).SelectedIndex <> -1 AndAlso _
                DirectCast(dtvImEx.Items("dtvcbxType"), Resco.Controls.ItemComboBox).SelectedIndex <> -1 Then
                    If DirectCast(dtvImEx.Items("dtvcbxAction"), Resco.Controls.ItemComboBox).SelectedIndex = 0 Then '-- Import
                        FillFileBox(dtvImEx.Items("dtvcbxLocation").Text, saImportExt(DirectCast(dtvImEx.Items("dtvcbxType"), Resco.Controls.ItemComboBox).SelectedIndex))
                    Else  '-- Export
                        ' During Export the file combo is hidden, but it is still refilled here
                        ' with files that have the export extension.
                        FillFileBox(dtvImEx.Items("dtvcbxLocation").Text, saExportExt(DirectCast(dtvImEx.Items("dtvcbxType"), Resco.Controls.ItemComboBox).SelectedIndex))
                    End If
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Rebuilds the file list from FindFilesInFolder for the folder and extension. The first file
    ''' is selected when any exist. When none exist the combo is disabled, and the import check in
    ''' Closing then relies on its text.
    ''' </summary>
    Private Sub FillFileBox(ByVal Path As String, ByVal Extension As String)
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        DirectCast(dtvImEx.Items("dtvcbxFile"), Resco.Controls.ItemComboBox).Clear()
        Dim sFiles() As String = clsHelper.FindFilesInFolder(Path, Extension)
        Dim sFile As String
        For Each sFile In sFiles
            DirectCast(dtvImEx.Items("dtvcbxFile"), Resco.Controls.ItemComboBox).Add(sFile)
        Next
        If DirectCast(dtvImEx.Items("dtvcbxFile"), Resco.Controls.ItemComboBox).Items.Length > 0 Then
            dtvImEx.Items("dtvcbxFile").Enabled = True
            DirectCast(dtvImEx.Items("dtvcbxFile"), Resco.Controls.ItemComboBox).SelectedIndex = 0
        Else
            dtvImEx.Items("dtvcbxFile").Enabled = False
        End If
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub
    Private Sub frm_ImEx_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' The lock events are Shared: a window that is gone lets go of them.
        RemoveHandler Locked, AddressOf Me.LockScreen
        RemoveHandler UnLocked, AddressOf Me.UnlockScreen
    End Sub

    ''' <summary>
    ''' Refuses to close while locked. Skips all work when the result is Cancel. Otherwise it
    ''' validates and runs the chosen action, and every failure sets e.Cancel and exits so the
    ''' dialog stays open with the user's input.
    ''' </summary>
    Private Sub frm_ImEx_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If clsSafe.LOCKED Then
            SoundHint(SOUNDTYPE.DISABLED)
            e.Cancel = True
        Else
            If Me.DialogResult <> System.Windows.Forms.DialogResult.Cancel Then

                ' Starts as the location folder. A "\" and the file name are appended below.
                Dim sDestination As String = dtvImEx.Items("dtvcbxLocation").Text
                Select Case CType(dtvImEx.Items("dtvcbxAction"), Resco.Controls.ItemComboBox).SelectedIndex
                    Case 0 'Import
                        ' Import is allowed only when License.REGISTERED is set. Export has no
                        ' such check.
                        If Not License.REGISTERED Then
                            MessageBox.Show(intLT.getMessage("msgInf_NotRegistered2"), _
                                      intLT.getMessage("msgCapt_NotRegistered"), _
                                      System.Windows.Forms.MessageBoxButtons.OK, _
                                      System.Windows.Forms.MessageBoxIcon.Information, _
                                      System.Windows.Forms.MessageBoxDefaultButton.Button1)
                            e.Cancel = True
                            Exit Sub
                        End If
                        If dtvImEx.Items("dtvcbxFile").Text = "" Then
                            MessageBox.Show(intLT.getMessage("msgInf_NoFileSelected"), intLT.getMessage("msgCapt_Notice"), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information, System.Windows.Forms.MessageBoxDefaultButton.Button1)
                            e.Cancel = True
                            Exit Sub
                        Else
                            ' Location "\Storage Card" with file "data.x" gives "\Storage
                            ' Card\data.x".
                            sDestination = sDestination & "\" & dtvImEx.Items("dtvcbxFile").Text

                            ' A password is checked only for types whose iaImportNP flag is
                            ' nonzero. A visible but empty password stops here; otherwise
                            ' DataCheckPassword tests it against the file before any import
                            ' starts.
                            If iaImportNP(DirectCast(dtvImEx.Items("dtvcbxType"), Resco.Controls.ItemComboBox).SelectedIndex) <> 0 Then

                                If dtvImEx.Items("dtvtxtPassword").Visible And dtvImEx.Items("dtvtxtPassword").Text = "" Then

                                    MessageBox.Show(intLT.getMessage("msgInf_PasswordNotSupplied"), intLT.getMessage("msgCapt_Notice"), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information, System.Windows.Forms.MessageBoxDefaultButton.Button1)
                                    dtvImEx.Items("dtvtxtPassword").SetFocus()
                                    e.Cancel = True
                                    Exit Sub
                                Else
                                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                                    If Not clsSafe.DataCheckPassword(cls_SafeDB.IMPORTTYPE.MYCODESLITE, sDestination, dtvImEx.Items("dtvtxtPassword").Text) Then
                                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                                        MessageBox.Show(intLT.getMessage("msgErr_WrongPassword"), intLT.getMessage("msgCapt_Error"), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation, System.Windows.Forms.MessageBoxDefaultButton.Button1)
                                        ' Clears the wrong password and returns focus so the user
                                        ' can type it again.
                                        dtvImEx.Items("dtvtxtPassword").Text = ""
                                        dtvImEx.Items("dtvtxtPassword").SetFocus()
                                        e.Cancel = True
                                        Exit Sub
                                    End If
                                End If

                            End If
                            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                            ' The selected type index is passed straight through as the import
                            ' type. A false result keeps the dialog open and clears the password.
                            If Not clsSafe.DataImport(CType(dtvImEx.Items("dtvcbxType"), Resco.Controls.ItemComboBox).SelectedIndex, sDestination, dtvImEx.Items("dtvtxtPassword").Text) Then
                                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                                dtvImEx.Items("dtvtxtPassword").Text = ""
                                MessageBox.Show(intLT.getMessage("msgErr_TryAgain"), intLT.getMessage("msgCapt_Error"), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation, System.Windows.Forms.MessageBoxDefaultButton.Button1)
                                e.Cancel = True
                                Exit Sub
                            End If
                            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                        End If
                    Case 1 'Export
                        ' Export needs a file name; an empty one keeps the dialog open with focus
                        ' on the name field.
                        If dtvImEx.Items("dtvtxtFileName").Text = "" Then
                            MessageBox.Show(intLT.getMessage("msgInf_NoFileName"), intLT.getMessage("msgCapt_Notice"), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information, System.Windows.Forms.MessageBoxDefaultButton.Button1)
                            dtvImEx.Items("dtvtxtFileName").SetFocus()
                            e.Cancel = True
                            Exit Sub
                        End If
                        ' Location "\Storage Card", name "N" and export extension "E" give
                        ' "\Storage Card\N.E".
                        sDestination = sDestination & "\" & dtvImEx.Items("dtvtxtFileName").Text & "." & saExportExt(CType(dtvImEx.Items("dtvcbxType"), Resco.Controls.ItemComboBox).SelectedIndex)

                        ' An existing file is overwritten only after the user answers Yes.
                        ' Answering No keeps the dialog open on the name field.
                        If File.Exists(sDestination) Then

                            If MessageBox.Show(intLT.getMessage("msgQ_FileExists"), intLT.getMessage("msgCapt_Question"), System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question, System.Windows.Forms.MessageBoxDefaultButton.Button1) = System.Windows.Forms.DialogResult.No Then
                                e.Cancel = True
                                dtvImEx.Items("dtvtxtFileName").SetFocus()

                                Exit Sub
                            End If

                        End If
                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                        ' The type index selects the export format. A false result keeps the
                        ' dialog open.
                        If Not clsSafe.DataExport(DirectCast(dtvImEx.Items("dtvcbxType"), Resco.Controls.ItemComboBox).SelectedIndex, sDestination) Then
                            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                            MessageBox.Show(intLT.getMessage("msgErr_TryAgain"), intLT.getMessage("msgCapt_Error"), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation, System.Windows.Forms.MessageBoxDefaultButton.Button1)
                            e.Cancel = True
                            Exit Sub
                        End If
                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                End Select
            End If
            ' Reached after a successful action or a Cancel. Turning the input panel off here
            ' keeps it from staying up after the dialog closes.
            If Me.sipMain.Enabled Then Me.sipMain.Enabled = False
        End If
    End Sub


    ''' <summary>
    ''' Classifies the screen by height/width. Strictly between 0.75 and 1 is square, 1 or more is
    ''' portrait, and anything else is landscape. For example, 240x320 gives 1.33 (portrait),
    ''' 240x240 gives 1 (portrait), and 320x240 gives exactly 0.75 (landscape).
    ''' </summary>
    Private Sub frm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        If Me.Height / Me.Width > 0.75 And Me.Height / Me.Width < 1 Then
            'Quadratisch
            swtScreen = screenTypeEnum.square
            Call doResize()
        ElseIf Me.Height / Me.Width >= 1 Then
            'Hochformat
            swtScreen = screenTypeEnum.portrait
            Call doResize()
        Else
            'Querformat
            swtScreen = screenTypeEnum.landscape
            Call doResize()
        End If
    End Sub
    ''' <summary>
    ''' Sets fixed pixel bounds for the stored screen type. In the square case the second dtvImEx
    ''' assignment replaces the first, picking a height of 70 or 156 by input-panel state. The
    ''' portrait case ignores the input panel.
    ''' </summary>
    Public Sub doResize()
        Select Case swtScreen
            Case screenTypeEnum.square
                Me.pnlImEx.Bounds = New Rectangle(0, 0, 240, 188)
                Me.pnlCaption.Bounds = New Rectangle(0, 2, 240, 32)
                Me.lblImExCaption.Bounds = New Rectangle(2, 8, 236, 20)

                Me.dtvImEx.Bounds = New Rectangle(0, 36, 240, 152)
                If Me.sipMain.Enabled Then
                    Me.dtvImEx.Bounds = New Rectangle(0, 36, 240, 70)
                Else
                    Me.dtvImEx.Bounds = New Rectangle(0, 36, 240, 156)
                End If
            Case screenTypeEnum.portrait
                Me.pnlImEx.Bounds = New Rectangle(0, 0, 240, 270)
                Me.pnlCaption.Bounds = New Rectangle(0, 2, 240, 32)
                Me.lblImExCaption.Bounds = New Rectangle(2, 8, 236, 20)

                Me.dtvImEx.Bounds = New Rectangle(0, 36, 240, 236)
            Case screenTypeEnum.landscape
                Me.pnlImEx.Bounds = New Rectangle(0, 0, 320, 188)
                Me.pnlCaption.Bounds = New Rectangle(0, 2, 320, 32)
                Me.lblImExCaption.Bounds = New Rectangle(2, 8, 316, 20)

                If Me.sipMain.Enabled Then
                    Me.dtvImEx.Bounds = New Rectangle(0, 36, 320, 70)
                Else
                    Me.dtvImEx.Bounds = New Rectangle(0, 36, 320, 156)
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Resizes only the detail view when the input panel is toggled. The height shrinks while the
    ''' panel is on (for example 234 to 152 in portrait) so items stay above it. Exceptions are
    ''' swallowed.
    ''' </summary>
    Private Sub sipMain_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles sipMain.EnabledChanged
        Try
            Select Case swtScreen
                Case screenTypeEnum.square
                    If Me.sipMain.Enabled Then
                        Me.dtvImEx.Bounds = New Rectangle(0, 36, 240, 70)
                    Else
                        Me.dtvImEx.Bounds = New Rectangle(0, 36, 240, 156)
                    End If
                Case screenTypeEnum.portrait
                    If Me.sipMain.Enabled Then
                        Me.dtvImEx.Bounds = New Rectangle(0, 36, 240, 152)
                    Else
                        Me.dtvImEx.Bounds = New Rectangle(0, 36, 240, 234)
                    End If
                Case screenTypeEnum.landscape
                    If Me.sipMain.Enabled Then
                        Me.dtvImEx.Bounds = New Rectangle(0, 36, 320, 70)
                    Else
                        Me.dtvImEx.Bounds = New Rectangle(0, 36, 320, 156)
                    End If
            End Select
        Catch ex As Exception

        End Try
    End Sub

End Class
