Imports Resco.Controls
Imports Microsoft.WindowsCE.Forms
Imports System.ComponentModel

''' <summary>
''' Shown by modMain.Lock while the safe is closed. It ends only with OK after the safe was
''' opened again with its password, or with Cancel, which quits the program.
''' </summary>
Partial Public Class frm_Lock

#Region "region: global variables"

    ' True while the password is checked. LockCount may call Application.Exit then, and the
    ' Closing it raises must go ahead.
    Private bChecking As Boolean = False

#End Region

#Region "region: constructor"

    Public Sub New()

        InitializeComponent()

    End Sub

#End Region

#Region "region: load and setup data"

    Private Sub frm_Lock_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Cursor.Current = Cursors.WaitCursor

        ' No Locked/UnLocked handlers: this form is the lock itself.
        Call LoadText()
        Call LoadColors()

        ' Cancel quits, OK unlocks. No lock button and no help here.
        Call FillToolBar(tbarMain, TBARTYPE.CANCELOK)

        ' Only the name of the locked safe is shown, no safe data.
        dtvLock.Items("dtvtxtDatabase").Text = frmLogIn.dtvLogIn.Items("dtvtxtDatabase").Text

        Call SoundHint(SOUNDTYPE.LOCK)
        dtvLock.Items("dtvtxtPassword").SetFocus()

        Cursor.Current = Cursors.Default

    End Sub

    Private Sub LoadColors()

        Me.BackColor = wkBackColor
        pnlCaption.BackColor = wkMenuColor
        pnlLock.BackColor = wkBackColor
        dtvLock.BackColor = wkBackColor

    End Sub

    Private Sub LoadText()

        With intLT
            lblLockCaption.Text = .getMessage("lblLockCaption")
            dtvLock.Items("dtvtxtDatabase").Label = .getMessage("dtvLocktxtDatabase")
            dtvLock.Items("dtvtxtPassword").Label = .getMessage("dtvLocktxtPassword")
        End With

    End Sub

#End Region

#Region "region: toolbar routines"

    Private Sub tbarMain_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbarMain.ButtonClick
        Select Case e.Button.ImageIndex
            Case 5
                ' CANCEL: modMain.Lock quits the program
                Me.DialogResult = Windows.Forms.DialogResult.Cancel

            Case 6
                ' OK: the password is checked in Closing
                Me.DialogResult = Windows.Forms.DialogResult.OK

        End Select
    End Sub

#End Region

#Region "region: itemview functions"

    Private Sub dtvLock_ItemGotFocus(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvLock.ItemGotFocus
        If sipMain.Enabled = False Then
            sipMain.Enabled = True
        End If
    End Sub

    Private Sub dtvLock_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles dtvLock.KeyPress
        ' Enter in the password field works like OK.
        If e.KeyChar = Chr(13) Then
            e.Handled = True
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub

#End Region

#Region "region: unlock"

    Private Sub frm_Lock_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        If bChecking = True Then Return

        Select Case Me.DialogResult

            Case Windows.Forms.DialogResult.Cancel
                ' quit: nothing to check

            Case Windows.Forms.DialogResult.OK

                If dtvLock.Items("dtvtxtPassword").Text = "" Then
                    MessageBox.Show(intLT.getMessage("msgInf_PasswordNotSupplied"), intLT.getMessage("msgCapt_Notice"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    dtvLock.Items("dtvtxtPassword").SetFocus()
                    e.Cancel = True
                    Return
                End If

                Cursor.Current = Cursors.WaitCursor
                bChecking = True

                If clsSafe.SafeUnLock(dtvLock.Items("dtvtxtPassword").Text) Then
                    ' The safe is open again; modMain.Lock reopens the settings and raises UnLocked.
                    Call LockCount(True)
                    Call SoundHint(SOUNDTYPE.UNLOCK)
                    Cursor.Current = Cursors.Default
                Else
                    Cursor.Current = Cursors.Default
                    If LockCount(False) Then
                        ' Safe mode lockout: LockCount told the user and called Application.Exit.
                        ' Cancel makes modMain.Lock quit as well instead of unlocking.
                        Me.DialogResult = Windows.Forms.DialogResult.Cancel
                    Else
                        bChecking = False
                        MessageBox.Show(intLT.getMessage("msgErr_WrongPassword"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                        dtvLock.Items("dtvtxtPassword").Text = ""
                        dtvLock.Items("dtvtxtPassword").SetFocus()
                        e.Cancel = True
                        Return
                    End If
                End If

            Case Else
                ' Any other close (title bar) would leave the program locked with no way back.
                e.Cancel = True
                Return

        End Select

        '!!!hide sip
        If sipMain.Enabled = True Then
            sipMain.Enabled = False
        End If

    End Sub

#End Region

#Region "region: variables for sizing and moving inputbox"

    Private Sub frm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        If (Me.Height / Me.Width > 0.75 And Me.Height / Me.Width < 1) Then
            swtScreen = screenTypeEnum.square
            Call doResize()
        ElseIf (Me.Height / Me.Width >= 1) Then
            swtScreen = screenTypeEnum.portrait
            Call doResize()
        Else
            swtScreen = screenTypeEnum.landscape
            Call doResize()
        End If

    End Sub

    Sub doResize()

        Select Case swtScreen
            Case screenTypeEnum.square
                pnlLock.Bounds = New Rectangle(0, 0, 240, 188)
                pnlCaption.Bounds = New Rectangle(0, 2, 240, 32)
                lblLockCaption.Bounds = New Rectangle(2, 8, 236, 20)
                dtvLock.Bounds = New Rectangle(0, 36, 240, 152)

            Case screenTypeEnum.portrait
                pnlLock.Bounds = New Rectangle(0, 0, 240, 268)
                pnlCaption.Bounds = New Rectangle(0, 2, 240, 32)
                lblLockCaption.Bounds = New Rectangle(2, 8, 236, 20)
                dtvLock.Bounds = New Rectangle(0, 36, 240, 152)

            Case screenTypeEnum.landscape
                pnlLock.Bounds = New Rectangle(0, 0, 320, 188)
                pnlCaption.Bounds = New Rectangle(0, 2, 320, 32)
                lblLockCaption.Bounds = New Rectangle(2, 8, 316, 20)
                dtvLock.Bounds = New Rectangle(0, 36, 320, 152)

        End Select

    End Sub

#End Region

End Class
