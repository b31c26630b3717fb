Imports Resco.Controls
Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Threading
Imports System.Runtime.InteropServices
Imports System.Data.SqlServerCe
Imports System.Windows.Forms
Imports Microsoft.WindowsCE.Forms

Public Class frm_Password

    ''' <summary>
    ''' Set only by the Friend constructor and passed to FillToolBar in Load; the parameterless
    ''' constructor leaves it at the enum's default value.
    ''' </summary>
    Private ToolBarType As TBARTYPE              'Determines the toolbar type

    ' Toolbar image indexes of FillToolBar
    Private Enum TBarButton
        Help = 0
        LockProgram = 2
        Cancel = 5
        Done = 6
    End Enum

    'True: a result of this window will be, 
    'that the password state has changed
    Public bStateChanged As Boolean = False 'false by default

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Chains to Me.New so that InitializeComponent has run before the toolbar type is stored for
    ''' Load to use.
    ''' </summary>
    Friend Sub New(ByVal ToolBarType As TBARTYPE)
        Me.New()

        Me.ToolBarType = ToolBarType

    End Sub

    Private Sub frm_Password_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Cursor.Current = Cursors.WaitCursor
        ' Locked and UnLocked hide and show pnlPassword, so the entry fields cannot be seen while
        ' the program is locked; Disposed removes both handlers.
        AddHandler modMain.Locked, AddressOf LockScreen
        AddHandler modMain.UnLocked, AddressOf UnlockScreen
        Call LoadText()
        Call LoadColors()
        ' Runs after LoadText and LoadColors and before LoadData, so the toolbar exists before any
        ' field gets focus.
        Call FillToolBar(tbarMain, ToolBarType)
        Call LoadData()
        Cursor.Current = Cursors.Default

    End Sub

    Private Sub LockScreen()
        'make the controls invisible
        Try
            pnlPassword.Visible = False
        Catch ex As Exception
        End Try
    End Sub

    Private Sub UnlockScreen()
        'make the controls visible
        Try
            pnlPassword.Visible = True
        Catch ex As Exception
        End Try
    End Sub

    Private Sub LoadColors()

        Me.BackColor = wkBackColor
        pnlCaption.BackColor = wkMenuColor
        pnlPassword.BackColor = wkBackColor
        dtvPassword.BackColor = wkBackColor

    End Sub

    Private Sub LoadText()
        ' Only the labels of the three password items are localised here; the caption label is set
        ' in LoadData because its text depends on clsSafe.SAFE.
        With intLT

            dtvPassword.Items("dtvtxtOld").Label = .getMessage("dtvPasswordtxtOld")
            dtvPassword.Items("dtvtxtNew").Label = .getMessage("dtvPasswordtxtNew")
            dtvPassword.Items("dtvtxtNew2").Label = .getMessage("dtvPasswordtxtNew2")

        End With
    End Sub

    Private Sub LoadData()

        ' With SAFE set, all three fields stay visible and typing starts in the old-password
        ' field. Otherwise the old-password item and Delimiter00 are hidden and typing starts in
        ' the new-password field, so the Closing handler never reads the old field in that mode.
        If clsSafe.SAFE Then
            'new or change password
            lblPasswordCaption.Text = intLT.getMessage("lblPasswordCaption_Change")
            dtvPassword.Items("dtvtxtOld").SetFocus()

        Else
            'new password
            lblPasswordCaption.Text = intLT.getMessage("lblPasswordCaption_New")

            dtvPassword.Items("dtvtxtOld").Visible = False
            dtvPassword.Items("Delimiter00").Visible = False
            dtvPassword.Items("dtvtxtNew").SetFocus()

        End If

    End Sub

    Private Sub tbarMain_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbarMain.ButtonClick

        ' Setting DialogResult to Cancel or OK starts the close, and frm_Password_Closing then
        ' decides whether the close goes ahead.
        Select Case e.Button.ImageIndex

            Case TBarButton.Cancel
                'close the window
                Me.DialogResult = Windows.Forms.DialogResult.Cancel

            Case TBarButton.Done
                'close the window
                Me.DialogResult = Windows.Forms.DialogResult.OK

            Case TBarButton.Help
                'show help
                Cursor.Current = Cursors.WaitCursor
                SoundHint(SOUNDTYPE.MENUOPEN)

                ' The help screen mirrors this dialog's own mode: with SAFE set it gets the
                ' toolbar type that includes the lock button and one more topic, Help_cmdLock.
                If clsSafe.SAFE Then
                    ShowHelp(Nothing, frmLogIn.limgSmall, TBARTYPE.CANCELOKHELPLOCK, "lblHelpCaption", _
                             New String() {"Help_Password1", "Help_Password2", "Help_Password3", _
                                           "Help_cmdCancel", "Help_cmdOK", "Help_cmdHelp", "Help_cmdLock"}, False, False)

                Else
                    ShowHelp(Nothing, frmLogIn.limgSmall, TBARTYPE.CANCELOKHELP, "lblHelpCaption", _
                             New String() {"Help_Password1", "Help_Password2", "Help_Password3", _
                                           "Help_cmdCancel", "Help_cmdOK", "Help_cmdHelp"}, False, False)

                End If

                ' Clears the pushed state of the button at position 2 after the help screen
                ' returns.
                tbarMain.Buttons(2).Pushed = False

            Case TBarButton.LockProgram
                'lock button is clicked
                Lock()
        End Select

    End Sub

    Private Sub dtvPassword_ItemGotFocus(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvPassword.ItemGotFocus
        ' The soft input panel is turned on while a password item has focus and turned off when an
        ' item loses focus; the equality checks avoid setting Enabled when it already has that
        ' value.
        If sipMain.Enabled = False Then sipMain.Enabled = True
    End Sub

    Private Sub dtvPassword_ItemLostFocus(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvPassword.ItemLostFocus
        If sipMain.Enabled = True Then sipMain.Enabled = False
    End Sub

    Private Sub frm_Password_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' The lock events are Shared: a window that is gone lets go of them.
        RemoveHandler modMain.Locked, AddressOf LockScreen
        RemoveHandler modMain.UnLocked, AddressOf UnlockScreen
    End Sub

    Private Sub frm_Password_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        Dim blnTryAgain As Boolean

        ' While the program is locked, every close is refused, including Cancel, so the dialog
        ' stays open under the lock.
        If clsSafe.LOCKED Then
            'program is locked
            SoundHint(modMain.SOUNDTYPE.DISABLED)
            e.Cancel = True
            Exit Sub
        End If

        ' Cancelling skips all checks and leaves the password as it was.
        If Me.DialogResult = Windows.Forms.DialogResult.Cancel Then
            'cancel
            Exit Sub
        End If

        ' In SAFE mode the old password is required. An empty new field then means "remove the
        ' password"; a non-empty one means "change it".
        If clsSafe.SAFE Then
            'change password
            If dtvPassword.Items("dtvtxtOld").Text = "" Then
                'first textbox
                'no password given
                MessageBox.Show(intLT.getMessage("msgInf_PasswordNotSupplied"), _
                                intLT.getMessage("msgCapt_Notice"), _
                                MessageBoxButtons.OK, _
                                MessageBoxIcon.Information, _
                                MessageBoxDefaultButton.Button1)

                dtvPassword.Items("dtvtxtOld").SetFocus()
                e.Cancel = True
                Exit Sub
            End If

            ' The confirmation's default button is Button2 (Cancel), so removal only goes ahead on
            ' an explicit OK. Choosing Cancel returns focus to the new-password field and keeps
            ' the dialog open.
            If dtvPassword.Items("dtvtxtNew").Text = "" Then
                'second textbox
                'the password should be removed
                If MessageBox.Show(intLT.getMessage("msgQ_RemovePassword"), intLT.getMessage("msgCapt_Question"), MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then

                    'yes
                    Cursor.Current = Cursors.WaitCursor
                    ' The old password is passed with False. On success the close goes ahead with
                    ' bStateChanged True.
                    If clsSettings.SafePasswordStateChange(dtvPassword.Items("dtvtxtOld").Text, False, blnTryAgain) Then

                        'the action succseeded
                        bStateChanged = True
                    Else
                        'the action failed, the password was wrong
                        Cursor.Current = Cursors.Default
                        ' blnTryAgain, read after the failed call, picks the message. True gives
                        ' the log-out message and clears the old password; False asks the user to
                        ' try again. Either way the dialog stays open with bStateChanged set.
                        If blnTryAgain Then
                            'tell the user the program will log out
                            MessageBox.Show(intLT.getMessage("msgErr_WrongPassLogOut"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                            dtvPassword.Items("dtvtxtOld").Text = ""
                        Else
                            'can try again
                            MessageBox.Show(intLT.getMessage("msgErr_TryAgain"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                        End If

                        dtvPassword.Items("dtvtxtOld").SetFocus()

                        bStateChanged = True
                        e.Cancel = True
                    End If
                Else
                    'no
                    dtvPassword.Items("dtvtxtNew").SetFocus()
                    e.Cancel = True
                    Exit Sub
                End If
            Else

                'the new password is given
                'check if the new password is long enough
                If clsSettings.SAFEMODE = True And dtvPassword.Items("dtvtxtNew").Text.Length < intPassLength Then
                    'no
                    'the safe password lenght is too short
                    MessageBox.Show(String.Format(intLT.getMessage("msgInf_PasswordTooShort"), intPassLength.ToString), intLT.getMessage("msgCapt_SafeMode"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    dtvPassword.Items("dtvtxtNew").Text = ""
                    dtvPassword.Items("dtvtxtNew2").Text = ""
                    dtvPassword.Items("dtvtxtNew").SetFocus()
                    e.Cancel = True
                    Exit Sub
                End If

                'new password is ok, check if new passwords are identical
                If dtvPassword.Items("dtvtxtNew").Text = dtvPassword.Items("dtvtxtNew2").Text Then
                    'yes
                    'change password
                    Cursor.Current = Cursors.WaitCursor
                    ' The old password and the confirmed new one are passed. A successful change
                    ' sets bStateChanged to False and lets the dialog close with OK.
                    If clsSettings.SafePasswordChange(dtvPassword.Items("dtvtxtOld").Text, dtvPassword.Items("dtvtxtNew2").Text, blnTryAgain) Then

                        'the action succseeded
                        bStateChanged = False

                    Else
                        'the action failed, the password was wrong
                        Cursor.Current = Cursors.Default
                        ' With blnTryAgain True, the old password is cleared and refocused and
                        ' bStateChanged is set. Otherwise focus goes to the new-password field so
                        ' the user can retype; either way the close is cancelled.
                        If blnTryAgain Then
                            'tell the user the program will log out
                            MessageBox.Show(intLT.getMessage("msgErr_WrongPassLogOut"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                            dtvPassword.Items("dtvtxtOld").Text = ""
                            dtvPassword.Items("dtvtxtOld").SetFocus()
                            bStateChanged = True
                        Else
                            'can try again
                            MessageBox.Show(intLT.getMessage("msgErr_TryAgain"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                            dtvPassword.Items("dtvtxtNew").SetFocus()
                        End If
                        e.Cancel = True
                    End If
                Else
                    'new passwords are not identical
                    'try again
                    MessageBox.Show(intLT.getMessage("msgErr_PasswordsNotIdentical"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    ' Only the confirmation field is cleared, so the user retypes just the second
                    ' entry.
                    dtvPassword.Items("dtvtxtNew2").Text = ""
                    dtvPassword.Items("dtvtxtNew2").SetFocus()
                    e.Cancel = True
                    Exit Sub
                End If

            End If
        Else
            'no safe, new password
            If dtvPassword.Items("dtvtxtNew").Text = "" Then
                'no password given
                MessageBox.Show(intLT.getMessage("msgInf_PasswordNotSupplied"), intLT.getMessage("msgCapt_Notice"), _
                                MessageBoxButtons.OK, _
                                MessageBoxIcon.Information, _
                                MessageBoxDefaultButton.Button1)
                dtvPassword.Items("dtvtxtNew").SetFocus()

                e.Cancel = True
                Exit Sub
            End If

            'password given, check if the new password is long enough
            If clsSettings.SAFEMODE = True And dtvPassword.Items("dtvtxtNew").Text.Length < intPassLength Then
                'no
                'the safe password lenght is too short
                MessageBox.Show(String.Format(intLT.getMessage("msgInf_PasswordTooShort"), intPassLength.ToString), intLT.getMessage("msgCapt_SafeMode"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                dtvPassword.Items("dtvtxtNew").Text = ""
                dtvPassword.Items("dtvtxtNew2").Text = ""
                dtvPassword.Items("dtvtxtNew").SetFocus()
                e.Cancel = True
                Exit Sub
            End If

            'new password is ok, check if new passwords are identical
            If dtvPassword.Items("dtvtxtNew").Text = dtvPassword.Items("dtvtxtNew2").Text Then
                'yes
                'password may be saved
                Cursor.Current = Cursors.WaitCursor
                ' The new password is passed with True. On success the user is told the password
                ' was created, and bStateChanged is set before the close goes ahead.
                If clsSettings.SafePasswordStateChange(dtvPassword.Items("dtvtxtNew2").Text, True, blnTryAgain) Then

                    'the action succseeded
                    MessageBox.Show(intLT.getMessage("msgInf_PasswordCreated"), _
                                    intLT.getMessage("msgCapt_Notice"), _
                                    MessageBoxButtons.OK, _
                                    MessageBoxIcon.Information, _
                                    MessageBoxDefaultButton.Button1)
                    bStateChanged = True
                Else
                    'the action failed
                    Cursor.Current = Cursors.Default
                    ' The failure message is always "try again" here; blnTryAgain is not read on
                    ' this path.
                    MessageBox.Show(intLT.getMessage("msgErr_TryAgain"), intLT.getMessage("msgCapt_Error"), _
                                    MessageBoxButtons.OK, _
                                    MessageBoxIcon.Exclamation, _
                                    MessageBoxDefaultButton.Button1)
                    e.Cancel = True
                    dtvPassword.Items("dtvtxtNew").SetFocus()
                    bStateChanged = True
                    Exit Sub
                End If
            Else
                'new passwords are not identical
                'try again
                MessageBox.Show(intLT.getMessage("msgErr_PasswordsNotIdentical"), intLT.getMessage("msgCapt_Error"), _
                                MessageBoxButtons.OK, _
                                MessageBoxIcon.Exclamation, _
                                MessageBoxDefaultButton.Button1)
                dtvPassword.Items("dtvtxtNew2").Text = ""
                dtvPassword.Items("dtvtxtNew2").SetFocus()
                e.Cancel = True
                Exit Sub
            End If
        End If

        ' Reached only on paths that let the close go ahead, to reset the wait cursor set before
        ' the successful password call. Failure paths reset it earlier, before their message
        ' boxes.
        Cursor.Current = Cursors.Default

    End Sub

    Private Sub frm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        ' "/" is floating-point division, so the ratio is exact. A height of 320 on a width of 240
        ' gives 1.33, which is portrait; 240 by 240 gives exactly 1, also portrait; 240 on 320
        ' gives 0.75, which is not above 0.75, so it is landscape; 240 on 300 gives 0.8, which is
        ' square.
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
    ''' swtScreen, set by frm_Resize, picks one of three fixed layouts. Square and portrait share a
    ''' 240-pixel width, landscape uses 320, and the caption label is always inset by 2 pixels on
    ''' each side.
    ''' </summary>
    Public Sub doResize()

        Select Case swtScreen
            Case screenTypeEnum.square
                pnlPassword.Bounds = New Rectangle(0, 0, 240, 188)
                pnlCaption.Bounds = New Rectangle(0, 2, 240, 32)
                lblPasswordCaption.Bounds = New Rectangle(2, 8, 236, 20)
                dtvPassword.Bounds = New Rectangle(0, 36, 240, 152)

            Case screenTypeEnum.portrait
                ' Portrait differs from square only in the panel height: 270 instead of 188. The
                ' data view keeps its 152-pixel height.
                pnlPassword.Bounds = New Rectangle(0, 0, 240, 270)
                pnlCaption.Bounds = New Rectangle(0, 2, 240, 32)
                lblPasswordCaption.Bounds = New Rectangle(2, 8, 236, 20)
                dtvPassword.Bounds = New Rectangle(0, 36, 240, 152)

            Case screenTypeEnum.landscape
                pnlPassword.Bounds = New Rectangle(0, 0, 320, 188)
                pnlCaption.Bounds = New Rectangle(0, 2, 320, 32)
                lblPasswordCaption.Bounds = New Rectangle(2, 8, 316, 20)
                ' Both branches give the data view the same 320 by 152 bounds, so the input
                ' panel's state does not change this layout.
                If sipMain.Enabled Then
                    dtvPassword.Bounds = New Rectangle(0, 36, 320, 152)
                Else
                    dtvPassword.Bounds = New Rectangle(0, 36, 320, 152)
                End If
        End Select

    End Sub

End Class
