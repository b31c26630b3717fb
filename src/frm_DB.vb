' Runs a modal dialog that creates a new database file or renames an existing one, in add mode
' when no record ID is passed and edit mode otherwise. On load it applies texts and colours,
' builds the toolbar, fills the storage combo and pre-fills or hides fields according to the mode.
' Toolbar buttons only set DialogResult, so all validation and file work happens in the Closing
' handler, which cancels the close on any failed check. Resize and input-panel events share
' swtScreen and sipMain.Enabled to choose fixed pixel layouts.
Option Strict On
Option Explicit On

Imports System.IO
Imports Microsoft.WindowsCE.Forms
Imports System.ComponentModel

Partial Public Class frm_DB
    Private ToolBarType As TBARTYPE
    Private clsHelper As New int_pW_Helper 'Backup-Helper
    ''' <summary>
    ''' Empty means add mode; a non-empty value is the ID of the record being edited, and it decides
    ''' the branches in LoadData, the help list and the Closing handler.
    ''' </summary>
    Private strEditID As String = ""
    Public Sub New()
        MyBase.New()

        ' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

    End Sub
    Friend Sub New(ToolBarType As TBARTYPE, Optional RecordID As String = "")
        ' Calling the parameterless constructor first runs InitializeComponent before the mode
        ' fields are stored.
        Me.New()

        Me.ToolBarType = ToolBarType
        strEditID = RecordID

    End Sub
    Private Sub frm_DB_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Cursor.Current = Cursors.WaitCursor

        LoadText()
        LoadColors()
        FillToolBar(tbarMain, ToolBarType)

        ' The combo is filled before LoadData runs, so that in add mode DEFAULTSTORAGE can be
        ' chosen from the cards just added.
        Dim arrStorageCards As String() = clsHelper.FindStorageCards(True)

        For Each i As String In arrStorageCards
            CType(dtvDB.Items("dtvcbxStorage"), Resco.Controls.ItemComboBox).Add(i)
        Next

        LoadData(strEditID)

        dtvDB.Items("dtvtxtName").SetFocus()

        Cursor.Current = Cursors.Default

        ' Enabling the input panel raises sipMain_EnabledChanged, which shrinks the detail view
        ' for the current screen type.
        sipMain.Enabled = True

    End Sub
    Private Sub LoadColors()

        BackColor = wkBackColor

        pnlCaption.BackColor = wkMenuColor
        pnlDB.BackColor = wkBackColor

        dtvDB.BackColor = wkBackColor

    End Sub
    Private Sub LoadText()

        With intLT

            dtvDB.Items("dtvtxtName").Label = .getMessage("dtvDBtxtName")
            dtvDB.Items("dtvcbxStorage").Label = .getMessage("dtvDBcbxStorage")
            dtvDB.Items("dtvchkSafe").Label = .getMessage("dtvDBchkSafe")
            dtvDB.Items("dtvchkSafe").Text = .getMessage("dtvDBchkSafe_Text")
            dtvDB.Items("dtvtxtPass").Label = .getMessage("dtvDBtxtPass")
            dtvDB.Items("dtvtxtPassRep").Label = .getMessage("dtvDBtxtPassRep")

        End With

    End Sub
    Private Sub LoadData(ByVal RecordID As String)

        If RecordID = "" Then

            lblDBCaption.Text = intLT.getMessage("lblDBCaption_Add")

            dtvDB.Items("dtvtxtName").Text = intLT.getMessage("lblNewDatabase")
            CType(dtvDB.Items("dtvcbxStorage"), Resco.Controls.ItemComboBox).SelectedItem = clsSettings.DEFAULTSTORAGE

            ' Selecting the whole default name means the first keystroke replaces it instead of
            ' appending to it.
            CType(dtvDB.Items("dtvtxtName"), Resco.Controls.ItemTextBox).SelectionStart = 0
            CType(dtvDB.Items("dtvtxtName"), Resco.Controls.ItemTextBox).SelectionLength = CType(dtvDB.Items("dtvtxtName"), Resco.Controls.ItemTextBox).Text.Length

        Else

            lblDBCaption.Text = intLT.getMessage("lblDBCaption_Edit")

            ' In edit mode the safe checkbox and both password rows, with their delimiters, are
            ' hidden, so only the name and storage can be changed.
            dtvDB.Items("dtvchkSafe").Visible = False
            dtvDB.Items("Delimiter01").Visible = False
            dtvDB.Items("dtvtxtPass").Visible = False
            dtvDB.Items("Delimiter02").Visible = False
            dtvDB.Items("dtvtxtPassRep").Visible = False

        End If

    End Sub

    Private Sub tbarMain_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbarMain.ButtonClick

        Dim arrHelpItems As String()

        ' Buttons are told apart by image index: 5 and 6 only set DialogResult, which closes the
        ' modal form and hands control to frm_DB_Closing for validation.
        Select Case e.Button.ImageIndex

            Case 5

                DialogResult = System.Windows.Forms.DialogResult.Cancel

            Case 6

                DialogResult = System.Windows.Forms.DialogResult.OK

            Case 0

                Cursor.Current = Cursors.WaitCursor

                SoundHint(SOUNDTYPE.MENUOPEN)

                If strEditID = "" Then
                    With frmLogIn

                        arrHelpItems = New String() {"Help_DB1", "Help_DB2", "Help_DB3", "Help_DB4", "Help_cmdCancel", "Help_cmdOK", "Help_cmdHelp"}

                        ShowHelp(Nothing, .limgSmall, ToolBarType, "lblHelpCaption", arrHelpItems, False, False)

                    End With

                Else

                    With frmLogIn

                        ' The edit-mode list is the add-mode list without "Help_DB3".
                        arrHelpItems = New String() {"Help_DB1", "Help_DB2", "Help_DB4", "Help_cmdCancel", "Help_cmdOK", "Help_cmdHelp"}

                        ShowHelp(Nothing, .limgSmall, ToolBarType, "lblHelpCaption", arrHelpItems, False, False)

                    End With

                End If

                ' Clears the pushed state of the toolbar button at position 2 after ShowHelp has
                ' been called.
                tbarMain.Buttons(2).Pushed = False

        End Select

    End Sub

    Private Sub dtvDB_ItemGotFocus(sender As Object, e As Resco.Controls.ItemEventArgs) Handles dtvDB.ItemGotFocus

        If Not sipMain.Enabled Then
            sipMain.Enabled = True
        End If

    End Sub

    Private Sub dtvDB_ItemLostFocus(sender As Object, e As Resco.Controls.ItemEventArgs) Handles dtvDB.ItemLostFocus


    End Sub

    Private Sub dtvDB_ItemChanged(sender As Object, e As Resco.Controls.ItemEventArgs) Handles dtvDB.ItemChanged

        Select Case e.Name

            Case "dtvtxtName" 'Wenn Länge=1, dann gesamten Text in Großbuchstaben wandeln

                ' This only fires when the text is exactly one character long, so only the first
                ' typed letter is capitalised; later characters, or a paste of several characters
                ' into an empty box, are left as entered.
                If e.item.Text.Length = 1 Then e.item.Text = e.item.Text.ToUpper

            Case "dtvchkSafe"

                ' Any state other than Checked or Unchecked leaves the password rows unchanged.
                Select Case CType(dtvDB.Items("dtvchkSafe"), Resco.Controls.ItemCheckBox).CheckState

                    Case Windows.Forms.CheckState.Checked 'Enable Controls

                        dtvDB.Items("Delimiter01").Visible = True
                        dtvDB.Items("dtvtxtPass").Visible = True
                        dtvDB.Items("Delimiter02").Visible = True
                        dtvDB.Items("dtvtxtPassRep").Visible = True

                    Case Windows.Forms.CheckState.Unchecked 'Disable Controls

                        dtvDB.Items("Delimiter01").Visible = False
                        dtvDB.Items("dtvtxtPass").Visible = False
                        dtvDB.Items("Delimiter02").Visible = False
                        dtvDB.Items("dtvtxtPassRep").Visible = False

                End Select

        End Select

    End Sub

    ''' <summary>
    ''' Every exit path that sets e.Cancel keeps the dialog open with focus on the field to correct.
    ''' Any DialogResult other than Cancel, including OK, is validated here.
    ''' </summary>
    Private Sub frm_DB_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        If DialogResult <> Windows.Forms.DialogResult.Cancel Then

            If dtvDB.Items("dtvtxtName").Text = "" Then

                MessageBox.Show(intLT.getMessage("msgInf_NoDatabaseName"), intLT.getMessage("msgCapt_Notice"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

                dtvDB.Items("dtvtxtName").SetFocus()

                e.Cancel = True

                Exit Sub

            End If

            Dim strDBFile As String

            Select Case strEditID

                Case ""

                    If (CType(dtvDB.Items("dtvchkSafe"), Resco.Controls.ItemCheckBox).CheckState = CheckState.Checked) Then

                        ' The path is built as storage root, then strFolderData, a backslash, the
                        ' name, a dot and the safe extension. The storage text is used as it is,
                        ' so the root and strFolderData must supply their own separators.
                        strDBFile = dtvDB.Items("dtvcbxStorage").Text & strFolderData & "\" & dtvDB.Items("dtvtxtName").Text & "." & strExtensionDatabaseSafe

                        ' Checks run in a fixed order: password supplied, then minimum length,
                        ' then repeat match, then the file must not exist, and only then is the
                        ' file created.
                        If dtvDB.Items("dtvtxtPass").Text <> "" Then

                            ' With SAFEMODE on and, say, intPassLength at 6, a four-character
                            ' password is rejected and both password fields are cleared. VB's And
                            ' evaluates both operands here.
                            If clsSettings.SAFEMODE And dtvDB.Items("dtvtxtPass").Text.Length < intPassLength Then

                                MessageBox.Show(String.Format(intLT.getMessage("msgInf_PasswordTooShort"), intPassLength.ToString), intLT.getMessage("msgCapt_SafeMode"), MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)

                                dtvDB.Items("dtvtxtPass").Text = ""
                                dtvDB.Items("dtvtxtPassRep").Text = ""

                                dtvDB.Items("dtvtxtPass").SetFocus()

                                e.Cancel = True

                                Exit Sub

                            Else

                                ' Only the repeat field is cleared on a mismatch, so the user
                                ' keeps the first entry and retypes the second.
                                If dtvDB.Items("dtvtxtPass").Text = dtvDB.Items("dtvtxtPassRep").Text Then

                                    Cursor.Current = Cursors.WaitCursor

                                    If File.Exists(strDBFile) Then

                                        MessageBox.Show(intLT.getMessage("msgInf_FileExists"), intLT.getMessage("msgCapt_Notice"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

                                        Cursor.Current = Cursors.Default

                                        e.Cancel = True

                                        dtvDB.Items("dtvtxtName").SetFocus()

                                        Exit Sub

                                    Else

                                        ' SafeCreate receives True and the password for an
                                        ' encrypted database. A False return keeps the dialog open
                                        ' with a retry message.
                                        If Not clsSettings.SafeCreate(dtvDB.Items("dtvtxtName").Text, strDBFile, True, dtvDB.Items("dtvtxtPass").Text) Then

                                            Cursor.Current = Cursors.Default

                                            MessageBox.Show(intLT.getMessage("msgErr_TryAgain"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)

                                            e.Cancel = True

                                            Exit Sub

                                        End If

                                    End If

                                Else

                                    MessageBox.Show(intLT.getMessage("msgErr_PasswordsNotIdentical"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)

                                    dtvDB.Items("dtvtxtPassRep").Text = ""
                                    dtvDB.Items("dtvtxtPassRep").SetFocus()

                                    e.Cancel = True

                                    Exit Sub

                                End If

                            End If

                        Else

                            MessageBox.Show(intLT.getMessage("msgInf_PasswordNotSupplied"), intLT.getMessage("msgCapt_Notice"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

                            dtvDB.Items("dtvtxtPass").SetFocus()
                            e.Cancel = True

                            Exit Sub

                        End If

                    Else

                        ' The unencrypted branch ignores the password fields entirely and builds
                        ' the path with the unsafe extension.
                        strDBFile = dtvDB.Items("dtvcbxStorage").Text & strFolderData & "\" & dtvDB.Items("dtvtxtName").Text & "." & strExtensionDatabaseUnSafe

                        Cursor.Current = Cursors.WaitCursor

                        If File.Exists(strDBFile) Then

                            MessageBox.Show(intLT.getMessage("msgInf_FileExists"), intLT.getMessage("msgCapt_Notice"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

                            Cursor.Current = Cursors.Default

                            e.Cancel = True

                            dtvDB.Items("dtvtxtName").SetFocus()

                            Exit Sub

                        Else

                            If Not clsSettings.SafeCreate(dtvDB.Items("dtvtxtName").Text, strDBFile, False, "") Then

                                Cursor.Current = Cursors.Default

                                MessageBox.Show(intLT.getMessage("msgErr_TryAgain"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)

                                e.Cancel = True

                                Exit Sub

                            End If

                            ' Hiding the input panel here is done only on success. In the safe
                            ' branch the panel is turned off by the final check at the end of the
                            ' handler.
                            sipMain.Enabled = False

                        End If

                    End If

                Case Else

                    Cursor.Current = Cursors.WaitCursor

                    ' In edit mode the checkbox is hidden; frm_Choice sets it from the record
                    ' before showing the dialog, so it gives the record's extension here.
                    If (CType(dtvDB.Items("dtvchkSafe"), Resco.Controls.ItemCheckBox).CheckState = CheckState.Checked) Then

                        strDBFile = dtvDB.Items("dtvcbxStorage").Text & strFolderData & "\" & dtvDB.Items("dtvtxtName").Text & "." & strExtensionDatabaseSafe

                    Else

                        strDBFile = dtvDB.Items("dtvcbxStorage").Text & strFolderData & "\" & dtvDB.Items("dtvtxtName").Text & "." & strExtensionDatabaseUnSafe

                    End If

                    ' The new path is checked for existence before SafeEdit is called, so a name
                    ' and storage pair whose file is already present cancels the close.
                    If File.Exists(strDBFile) Then

                        MessageBox.Show(intLT.getMessage("msgInf_FileExists"), intLT.getMessage("msgCapt_Notice"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

                        Cursor.Current = Cursors.Default

                        e.Cancel = True

                        dtvDB.Items("dtvtxtName").SetFocus()

                        Exit Sub

                    Else

                        ' SafeEdit gets the record ID, the new name and the new path; a False
                        ' result keeps the dialog open.
                        If Not clsSettings.SafeEdit(strEditID, dtvDB.Items("dtvtxtName").Text, strDBFile) Then

                            Cursor.Current = Cursors.Default

                            MessageBox.Show(intLT.getMessage("msgErr_TryAgain"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)

                            e.Cancel = True

                            Exit Sub

                        End If

                        sipMain.Enabled = False

                    End If

            End Select

            Cursor.Current = Cursors.Default

        End If

        ' Runs on every path that reaches the end, including Cancel, so the input panel is not
        ' left open after the dialog closes.
        If sipMain.Enabled Then sipMain.Enabled = False

    End Sub

    Private Sub frm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        ' In VB, / on two Integers yields a Double, so the ratio is fractional. A 240×320 form
        ' gives 1.333 (portrait) and 240×240 gives exactly 1.0 (also portrait). A 320×240 form
        ' gives exactly 0.75, which fails the strict greater-than test and falls to landscape.
        ' Only ratios strictly between 0.75 and 1.0 count as square.
        If Me.Height / Me.Width > 0.75 And Me.Height / Me.Width < 1.0 Then
            swtScreen = screenTypeEnum.square
            Call doResize()
        ElseIf Me.Height / Me.Width >= 1.0 Then
            swtScreen = screenTypeEnum.portrait
            Call doResize()
        Else
            swtScreen = screenTypeEnum.landscape
            Call doResize()
        End If

    End Sub

    ''' <summary>
    ''' Layouts are absolute pixel rectangles for 240-wide and 320-wide screens. The caption panel
    ''' always sits at top 2 and the detail view starts at top 36, just below it.
    ''' </summary>
    Public Sub doResize()

        Select Case swtScreen

            Case screenTypeEnum.square

                pnlDB.Bounds = New Rectangle(0, 0, 240, 188)
                pnlCaption.Bounds = New Rectangle(0, 2, 240, 32)
                lblDBCaption.Bounds = New Rectangle(2, 8, 236, 20)

                dtvDB.Bounds = New Rectangle(0, 36, 240, 152)

            Case screenTypeEnum.portrait

                pnlDB.Bounds = New Rectangle(0, 0, 240, 268)
                pnlCaption.Bounds = New Rectangle(0, 2, 240, 32)
                lblDBCaption.Bounds = New Rectangle(2, 8, 236, 20)

                dtvDB.Bounds = New Rectangle(0, 36, 240, 236)

            Case screenTypeEnum.landscape

                pnlDB.Bounds = New Rectangle(0, 0, 320, 188)
                pnlCaption.Bounds = New Rectangle(0, 2, 320, 32)
                lblDBCaption.Bounds = New Rectangle(2, 8, 316, 20)

                ' Only landscape consults the input panel here; square and portrait take their
                ' full heights and rely on sipMain_EnabledChanged to shrink them when the panel is
                ' on.
                If sipMain.Enabled Then

                    dtvDB.Bounds = New Rectangle(0, 36, 316, 70)

                Else

                    dtvDB.Bounds = New Rectangle(0, 36, 316, 156)

                End If

        End Select

    End Sub

    ''' <summary>
    ''' The detail view is resized when the input panel is shown or hidden, keeping the fields above
    ''' the keyboard. In portrait, for example, it goes from 234 to 152 pixels high while the panel
    ''' is enabled. Exceptions raised while setting the bounds are caught and ignored.
    ''' </summary>
    Private Sub sipMain_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles sipMain.EnabledChanged

        Try

            ' swtScreen must already be set by frm_Resize; this handler reuses that value and does
            ' not recompute the aspect ratio.
            Select Case swtScreen

                Case screenTypeEnum.square

                    If sipMain.Enabled Then

                        dtvDB.Bounds = New Rectangle(0, 36, 240, 70)

                    Else

                        dtvDB.Bounds = New Rectangle(0, 36, 240, 152)

                    End If

                Case screenTypeEnum.portrait

                    If sipMain.Enabled Then

                        dtvDB.Bounds = New Rectangle(0, 36, 240, 152)

                    Else

                        dtvDB.Bounds = New Rectangle(0, 36, 240, 234)

                    End If

                Case screenTypeEnum.landscape

                    If sipMain.Enabled Then

                        dtvDB.Bounds = New Rectangle(0, 36, 320, 70)

                    Else

                        dtvDB.Bounds = New Rectangle(0, 36, 320, 152)

                    End If

            End Select

        Catch ex As Exception

        End Try

    End Sub

End Class
