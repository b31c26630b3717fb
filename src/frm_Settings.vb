' Edits the application settings held in clsSettings through a detail view and writes them back
' when the form closes with any result other than Cancel. Load fills each item from clsSettings,
' turning stored numbers into combo indices. When safe mode is on, load hides the settings view
' and shows a password view instead. The Closing handler then either checks that password and
' reveals the settings, or validates and saves them. frm_Resize sorts the form's aspect ratio into
' swtScreen, and doResize and the safe-mode bounds on load both lay controls out from that value.
Imports OpenNETCF.Windows.Forms
Imports Resco.Controls

Public Class frm_Settings
    Inherits System.Windows.Forms.Form
#Region " Windows Form Designer generated code "
    ''' <summary>
    ''' Set by the Friend constructor and passed to FillToolBar and ShowHelp, so the toolbar and
    ''' help show the caller's toolbar layout.
    ''' </summary>
    Private ToolBarType As TBARTYPE
    Private clsHelper As New int_pW_Helper
    Friend Sub New(ByVal ToolBarType As TBARTYPE)
        ' The parameterless designer constructor must run first so the controls exist before the
        ' form is used.
        Me.New()
        Me.ToolBarType = ToolBarType
    End Sub
#End Region

    Private Sub frm_Settings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Text and colours are applied before values are loaded, so each item already has its
        ' localized label when its value is set.
        Cursor.Current = Cursors.WaitCursor
        Call LoadText()
        Call LoadColors()
        Call FillToolBar(Me.tbarMain, ToolBarType)
        With clsSettings
            CType(dtvSettings.Items("dtvchkSafeMode"), ItemCheckBox).Checked = .SAFEMODE
            ' With safe mode on, the settings stay hidden until the password view below has been
            ' passed in the Closing handler.
            If .SAFEMODE = True Then
                dtvSettings.Visible = False
            End If
            ' Both fields are filled with the stored password so that saving unchanged settings
            ' passes the match check in the Closing handler.
            dtvSettings.Items("dtvtxtPass").Text = .PASSWORD
            dtvSettings.Items("dtvtxtPassRep").Text = .PASSWORD
            ' IDLETIME is stored as an index into these four entries, not as minutes: IDLETIME 2
            ' selects "30" minutes. The Closing handler saves SelectedIndex back the same way.
            CType(dtvSettings.Items("dtvcbxIdleTime"), ItemComboBox).Add(5 & " " & intLT.getMessage("lblMinutes"))
            CType(dtvSettings.Items("dtvcbxIdleTime"), ItemComboBox).Add(15 & " " & intLT.getMessage("lblMinutes"))
            CType(dtvSettings.Items("dtvcbxIdleTime"), ItemComboBox).Add(30 & " " & intLT.getMessage("lblMinutes"))
            CType(dtvSettings.Items("dtvcbxIdleTime"), ItemComboBox).Add(60 & " " & intLT.getMessage("lblMinutes"))
            CType(dtvSettings.Items("dtvcbxIdleTime"), ItemComboBox).SelectedIndex = .IDLETIME
            CType(dtvSettings.Items("dtvcbxFontsize"), ItemComboBox).Add(intLT.getMessage("dtvSettingscbxFontsize_Tiny"))
            CType(dtvSettings.Items("dtvcbxFontsize"), ItemComboBox).Add(intLT.getMessage("dtvSettingscbxFontsize_Small"))
            CType(dtvSettings.Items("dtvcbxFontsize"), ItemComboBox).Add(intLT.getMessage("dtvSettingscbxFontsize_Normal"))
            CType(dtvSettings.Items("dtvcbxFontsize"), ItemComboBox).Add(intLT.getMessage("dtvSettingscbxFontsize_Large"))
            ' FONTSIZE is stored offset by two, so -2..1 maps to the four entries 0..3. For
            ' example, FONTSIZE 0 selects index 2, Normal, and the Closing handler subtracts 2
            ' again.
            CType(dtvSettings.Items("dtvcbxFontsize"), ItemComboBox).SelectedIndex = .FONTSIZE + 2
            ' Storage locations come from the helper, and the saved default is then selected by
            ' its text among them.
            Dim flCards() As String = clsHelper.FindStorageCards(True)
            Dim flCard As String
            For Each flCard In flCards
                CType(dtvSettings.Items("dtvcbxDefaultStorage"), ItemComboBox).Add(flCard)
            Next
            CType(dtvSettings.Items("dtvcbxDefaultStorage"), ItemComboBox).SelectedItem = .DEFAULTSTORAGE
            CType(dtvSettings.Items("dtvchkEnableSound"), ItemCheckBox).Checked = .SOUND
            If .SAFEMODE = True Then
                ' The password view is sized from swtScreen, which frm_Resize sets from the form's
                ' aspect ratio.
                Select Case swtScreen
                    Case screenTypeEnum.square, screenTypeEnum.portrait
                        dtvSafeMode.Bounds = New System.Drawing.Rectangle(0, 36, 240, 236)
                    Case screenTypeEnum.landscape
                        dtvSafeMode.Bounds = New System.Drawing.Rectangle(0, 36, 320, 156)
                End Select
                dtvSafeMode.Visible = True
                ' Focus goes to the password field so the user can type at once.
                dtvSafeMode.Items("dtvtxtPass").SetFocus()
            End If
        End With
        Cursor.Current = Cursors.Default
    End Sub
    ''' <summary>
    ''' Colours come from the shared wkBackColor and wkMenuColor values rather than from designer
    ''' settings.
    ''' </summary>
    Private Sub LoadColors()
        Me.BackColor = wkBackColor
        pnlCaption.BackColor = wkMenuColor
        pnlSettings.BackColor = wkBackColor
        dtvSettings.BackColor = wkBackColor
        dtvSafeMode.BackColor = wkBackColor
    End Sub
    ''' <summary>
    ''' Every visible label and checkbox text is looked up by key through intLT.
    ''' </summary>
    Private Sub LoadText()
        With intLT
            'Captions:
            lblSettingsCaption.Text = .getMessage("lblSettingsCaption")
            'detailView:
            dtvSettings.Items("dtvchkSafeMode").Label = .getMessage("dtvSettingschkSafeMode")
            dtvSettings.Items("dtvchkSafeMode").Text = .getMessage("dtvSettingschkSafeMode_Text")
            dtvSettings.Items("dtvtxtPass").Label = .getMessage("dtvSettingstxtPass")
            dtvSettings.Items("dtvtxtPassRep").Label = .getMessage("dtvSettingstxtPassRep")
            dtvSettings.Items("dtvcbxIdleTime").Label = .getMessage("dtvSettingscbxIdleTime")
            dtvSettings.Items("dtvcbxDefaultStorage").Label = .getMessage("dtvSettingscbxDefaultStorage")
            dtvSettings.Items("dtvchkEnableSound").Label = .getMessage("dtvSettingschkEnableSound")
            dtvSettings.Items("dtvchkEnableSound").Text = .getMessage("dtvSettingschkEnableSound_Text")
            dtvSettings.Items("dtvcbxFontsize").Label = .getMessage("dtvSettingscbxFontsize")
            dtvSafeMode.Items("dtvlblSafeMode").Label = .getMessage("dtvSettingslblSafeMode")
            dtvSafeMode.Items("dtvtxtPass").Label = .getMessage("dtvSettingstxtPass")
        End With
    End Sub
    Private Sub tbarMain_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbarMain.ButtonClick
        ' Buttons are told apart by ImageIndex, not by position. Setting DialogResult closes the
        ' form and runs frm_Settings_Closing, which skips saving only for Cancel.
        Select Case e.Button.ImageIndex
            Case 5  'Cancel
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Case 6  'Save
                Me.DialogResult = Windows.Forms.DialogResult.OK
            Case 0  'Help
                Cursor.Current = Cursors.WaitCursor
                Call SoundHint(SOUNDTYPE.MENUOPEN)
                Call ShowHelp(Nothing, frmLogIn.limgSmall, ToolBarType, "lblHelpCaption", New String() {"Help_Settings1", "Help_Settings2", "Help_Settings3", "Help_Settings4", "Help_Settings5", "Help_Settings6", "Help_Settings7", "Help_cmdCancel", "Help_cmdOK", "Help_cmdHelp"}, False, False)
                ' Resets the pushed state of the button at collection position 2 once help has
                ' been shown.
                tbarMain.Buttons(2).Pushed = False
        End Select
    End Sub
    Private Sub dtvSettings_ItemGotFocus(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvSettings.ItemGotFocus, dtvSafeMode.ItemGotFocus
        ' The input panel is switched on while any item of either view has focus and off again
        ' when it loses focus.
        If (Me.sipMain.Enabled = False) Then Me.sipMain.Enabled = True
    End Sub
    Private Sub dtvSettings_ItemLostFocus(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvSettings.ItemLostFocus, dtvSafeMode.ItemLostFocus
        If (Me.sipMain.Enabled = True) Then Me.sipMain.Enabled = False
    End Sub
    Private Sub dtvSettings_ItemChanged(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvSettings.ItemChanged
        Select Case e.Name
            Case "dtvchkSafeMode"
                ' Checking safe mode shows the password rows and their delimiters and focuses the
                ' first one. Unchecking hides them, but the text stays until the Closing handler
                ' clears it.
                Select Case CType(dtvSettings.Items("dtvchkSafeMode"), ItemCheckBox).CheckState
                    Case CheckState.Checked
                        dtvSettings.Items("Delimiter01").Visible = True
                        dtvSettings.Items("dtvtxtPass").Visible = True
                        dtvSettings.Items("Delimiter02").Visible = True
                        dtvSettings.Items("dtvtxtPassRep").Visible = True
                        dtvSettings.Items("dtvtxtPass").SetFocus()
                    Case CheckState.Unchecked
                        dtvSettings.Items("Delimiter01").Visible = False
                        dtvSettings.Items("dtvtxtPass").Visible = False
                        dtvSettings.Items("Delimiter02").Visible = False
                        dtvSettings.Items("dtvtxtPassRep").Visible = False
                End Select
        End Select
    End Sub
    Private Sub frm_Settings_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Cancel skips all checks, so nothing edited on the form is saved.
        If Me.DialogResult <> Windows.Forms.DialogResult.Cancel Then
            With clsSettings
                ' A visible password view means the user has not unlocked the settings yet, so
                ' closing is always cancelled in this branch.
                If dtvSafeMode.Visible = True Then
                    ' A correct password calls LockCount(True) and moves the password view to
                    ' x=240, off the 240-wide portrait area. It then shows the settings and
                    ' cancels the close so they can be edited and saved by a second OK.
                    If dtvSafeMode.Items("dtvtxtPass").Text = .PASSWORD Then
                        Call LockCount(True)
                        dtvSafeMode.Visible = False
                        dtvSafeMode.Location = New System.Drawing.Point(240, 36)
                        dtvSettings.Visible = True
                        e.Cancel = True
                    ElseIf dtvSafeMode.Items("dtvtxtPass").Text = "" Then
                        MessageBox.Show(intLT.getMessage("msgInf_PasswordNotSupplied"), intLT.getMessage("msgCapt_Notice"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                        dtvSafeMode.Items("dtvtxtPass").SetFocus()
                        e.Cancel = True
                    Else
                        ' A wrong entry goes to LockCount(False), and the error is shown and the
                        ' field cleared only when that call returns False. The close is cancelled
                        ' in both cases.
                        If LockCount(False) = False Then
                            MessageBox.Show(intLT.getMessage("msgErr_WrongPassword"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                            dtvSafeMode.Items("dtvtxtPass").Text = ""
                            dtvSafeMode.Items("dtvtxtPass").SetFocus()
                        End If
                        e.Cancel = True
                    End If
                Else
                    'Safemode Active or not:
                    If CType(dtvSettings.Items("dtvchkSafeMode"), ItemCheckBox).Checked = True Then
                        If dtvSettings.Items("dtvtxtPass").Text <> "" Then
                            If dtvSettings.Items("dtvtxtPass").Text = dtvSettings.Items("dtvtxtPassRep").Text Then
                                .SAFEMODE = True
                                .PASSWORD = dtvSettings.Items("dtvtxtPass").Text
                            Else
                                MessageBox.Show(intLT.getMessage("msgErr_PasswordsNotIdentical"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                dtvSettings.Items("dtvtxtPassRep").Text = ""
                                dtvSettings.Items("dtvtxtPassRep").SetFocus()
                                e.Cancel = True
                                Exit Sub
                            End If
                        Else
                            MessageBox.Show(intLT.getMessage("msgInf_PasswordNotSupplied"), intLT.getMessage("msgCapt_Notice"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                            dtvSettings.Items("dtvtxtPass").SetFocus()
                            e.Cancel = True
                            Exit Sub
                        End If
                    Else
                        ' Turning safe mode off also clears the stored password.
                        .SAFEMODE = False
                        .PASSWORD = ""
                    End If
                    ' Values are copied back with the reverse of the load mappings, then
                    ' SaveSettings persists them.
                    .IDLETIME = CType(dtvSettings.Items("dtvcbxIdleTime"), ItemComboBox).SelectedIndex
                    .DEFAULTSTORAGE = CType(dtvSettings.Items("dtvcbxDefaultStorage"), ItemComboBox).SelectedItem.ToString()
                    .SOUND = CType(dtvSettings.Items("dtvchkEnableSound"), ItemCheckBox).Checked
                    .FONTSIZE = CType(dtvSettings.Items("dtvcbxFontsize"), ItemComboBox).SelectedIndex - 2
                    .SaveSettings()
                End If
            End With
        End If
    End Sub

    Private Sub frm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' The ratio is height divided by width, as a floating-point value. A 240x188 form gives
        ' 0.78, above 3/4 and below 1, so it is square. A 240x268 form gives 1.12, so it is
        ' portrait. A 320x188 form gives 0.59, so it is landscape.
        If Me.Height / Me.Width > 3 / 4 And Me.Height / Me.Width < 1 Then
            swtScreen = screenTypeEnum.square
            Call doResize()
        ElseIf Me.Height / Me.Width >= 1 Then
            swtScreen = screenTypeEnum.portrait
            Call doResize()
        Else
            swtScreen = screenTypeEnum.landscape
            Call doResize()
        End If

    End Sub
    Public Sub doResize()
        ' Each screen type uses fixed pixel rectangles. The caption strip stays 32 high at the
        ' top, and the detail view starts at y=36 below it in each layout.
        Select Case swtScreen
            Case screenTypeEnum.square
                pnlSettings.Bounds = New System.Drawing.Rectangle(0, 0, 240, 188)
                pnlCaption.Bounds = New System.Drawing.Rectangle(0, 2, 240, 32)
                lblSettingsCaption.Bounds = New System.Drawing.Rectangle(2, 8, 236, 20)
                dtvSettings.Bounds = New System.Drawing.Rectangle(0, 36, 240, 156)
            Case screenTypeEnum.portrait
                pnlSettings.Bounds = New System.Drawing.Rectangle(0, 0, 240, 270)
                pnlCaption.Bounds = New System.Drawing.Rectangle(0, 2, 240, 32)
                lblSettingsCaption.Bounds = New System.Drawing.Rectangle(2, 8, 236, 20)
                dtvSettings.Bounds = New System.Drawing.Rectangle(0, 36, 240, 236)
            Case screenTypeEnum.landscape
                pnlSettings.Bounds = New System.Drawing.Rectangle(0, 0, 320, 188)
                pnlCaption.Bounds = New System.Drawing.Rectangle(0, 2, 320, 32)
                lblSettingsCaption.Bounds = New System.Drawing.Rectangle(2, 8, 320, 20)
                dtvSettings.Bounds = New System.Drawing.Rectangle(0, 36, 320, 156)
        End Select
    End Sub
End Class
