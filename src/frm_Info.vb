Partial Public Class frm_Info

    Public Sub New()
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

    End Sub

#Region " class implementation "

    Private ToolBarType As modMain.TBARTYPE

    Friend Sub New(ByVal ToolBarType As modMain.TBARTYPE)
        Me.New()

        ' ToolBarType keeps its default value unless this constructor is used.
        Me.ToolBarType = ToolBarType
    End Sub    '==> End Sub New

    Private Sub frm_Info_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strTemp As String, arrTemp() As String

        Cursor.Current = Cursors.WaitCursor

        'subscribe to events from Safe.vb
        If Not clsSafe Is Nothing Then
            ' The lock events are subscribed only when clsSafe exists; without it the panel is
            ' never hidden.
            AddHandler Locked, AddressOf Me.LockScreen
            AddHandler UnLocked, AddressOf Me.UnlockScreen
        End If

        'load backColor and Menu color
        Me.BackColor = modMain.wkBackColor
        pnlInfo.BackColor = modMain.wkBackColor
        HR_Info.BackColor = modMain.wkMenuColor
        dtvLicenseKey.BackColor = modMain.wkBackColor
        ' This must follow the panel colour assignment above, because the logo is blended against
        ' pnlInfo.BackColor.
        pbxLogo.Image = modMain.FakeTransparency(pbxLogo.Image, pnlInfo.BackColor)

        'Format Form on LicenseState
        If modMain.License.REGISTERED Then
            'Verberge LicenseKey Label und Eingabefeld
            lblOwnerName.Location = New System.Drawing.Point(8, 24)
            ' With the key row hidden, the owner name moves up to 24; the unregistered branch
            ' restores the designer position 59.
            lblLicenseInfo.Text = modMain.intLT.getMessage("lbl_Registered")
            With lblOwnerName
                .ForeColor = Color.Black
                .Text = modMain.License.OWNER_NAME
            End With
            lblLicenseKey.Visible = False
            dtvLicenseKey.Visible = False

        Else
            lblOwnerName.Location = New System.Drawing.Point(8, 59)
            lblLicenseKey.Visible = True
            dtvLicenseKey.Visible = True

            lblLicenseInfo.Text = modMain.intLT.getMessage("lbl_FillLicense")
            ' An empty owner name is shown in red as a message instead of a blank label.
            If modMain.License.OWNER_NAME = "" Then
                With lblOwnerName
                    .ForeColor = Color.Red
                    .Text = modMain.intLT.getMessage("msg_NoOwnerName")
                End With
            Else
                With lblOwnerName
                    .ForeColor = Color.Black
                    .Text = modMain.License.OWNER_NAME
                End With
            End If
            lblLicenseKey.Text = modMain.intLT.getMessage("lbl_LicenseKey")
        End If

        strTemp = System.Reflection.Assembly.GetExecutingAssembly().FullName
        arrTemp = strTemp.Split(CType(",", Char))

        ' FullName has the form "Name, Version=..., Culture=..., PublicKeyToken=...", so element 1
        ' is " Version=..." with its leading space.
        lblVersNr.Text = arrTemp(1) & " " & System.Globalization.CultureInfo.CurrentCulture.ToString
        FillToolBar(Me.tbarMain, ToolBarType)

        Cursor.Current = Cursors.Default
    End Sub    '==> End Frm_Info_Load

#Region " Sicherheit "

    Private Sub LockScreen()
        Try
            ' Hiding the panel hides the licence key entry along with everything else while the
            ' program is locked.
            pnlInfo.Visible = False
        Catch exp As Exception
        End Try    '==> End Try
    End Sub

    Private Sub UnlockScreen()
        Try
            pnlInfo.Visible = True
        Catch exp As Exception
        End Try    '==> End Try
    End Sub

#End Region

#Region " dtvLicenseKey "

    Private Sub dtvLicenseKey_ItemGotFocus(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvLicenseKey.ItemGotFocus
        ' The input panel is switched on here and switched off only on a successful registration
        ' or on Cancel.
        If Not sipMain.Enabled Then
            sipMain.Enabled = True
        End If    '==> End If Not sipMain.Enabled Then
    End Sub    '==> End dtvLicenseKey_ItemGotFocus

#End Region

    Private Sub frm_Info_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' The lock events are Shared: a window that is gone lets go of them.
        RemoveHandler Locked, AddressOf Me.LockScreen
        RemoveHandler UnLocked, AddressOf Me.UnlockScreen
    End Sub

    Private Sub frm_Info_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        'Verlasse Formular
        'Frage nach Registriersprache erst, wenn Programm
        '(im Gegensatz zu Form) gesperrt ist.
        If Not clsSafe Is Nothing AndAlso clsSafe.LOCKED Then
            ' While the program is locked the dialog cannot be closed by any route; closing is
            ' refused with a sound.
            SoundHint(SOUNDTYPE.DISABLED)
            e.Cancel = True

        ElseIf DialogResult <> Windows.Forms.DialogResult.Cancel Then
            ' Any result other than Cancel comes here, including a close with no toolbar button
            ' pressed, so the key is checked then too.
            Cursor.Current = Cursors.WaitCursor

            'Wurde ein LicenseKey eingegeben, teste auf Gültigkeit
            'und beende Formular, wenn dieser gültig ist.
            If dtvLicenseKey.Items.Item("dtvtxtLicenseKey").Text <> "" Then
                '1. Falls die Software registriert war und ein vorheriger Registrierschlüssel
                '   existiert, lösche diesen, bevor der neue getestet wird. Nur so kann auch
                '   das Überschreiben mit demselben LizenzKey überprüft werden.
                Call modMain.License.UnRegister()

                '2. Setze nun den Lizenzkey anhand der EditBox
                If Not modMain.License.Register(dtvLicenseKey.Items.Item("dtvtxtLicenseKey").Text) Then
                    MessageBox.Show(modMain.intLT.getMessage("msgErr_WrongLicense"), modMain.intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    e.Cancel = True
                    dtvLicenseKey.Items.Item("dtvtxtLicenseKey").SetFocus()
                    ' Selecting the whole entry lets the user overwrite the rejected key by
                    ' typing, without clearing it first.
                    CType(dtvLicenseKey.Items.Item("dtvtxtLicenseKey"), Resco.Controls.ItemTextBox).SelectionStart = 0
                    CType(dtvLicenseKey.Items.Item("dtvtxtLicenseKey"), Resco.Controls.ItemTextBox).SelectionLength = dtvLicenseKey.Items.Item("dtvtxtLicenseKey").Text.Length
                Else
                    If sipMain.Enabled Then
                        sipMain.Enabled = False
                    End If    '==> End If sipMain.Enabled Then
                End If    '==> End If Not modMain.License.Register(...) Then

            ElseIf Not modMain.License.REGISTERED Then
                'Wurde nicht registriert, dann soll auch Registrierkey beschafft werden
                MessageBox.Show(modMain.intLT.getMessage("msgInf_NoLicenseKey"), modMain.intLT.getMessage("msgCapt_Notice"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                ' An unregistered program with an empty key field can only leave this dialog
                ' through Cancel.
                e.Cancel = True
                dtvLicenseKey.Items.Item("dtvtxtLicenseKey").SetFocus()
            End If    '==> End If dtvLicenseKey.Items.Item("dtvtxtLicenseKey").Text <> "" Then

            Cursor.Current = Cursors.Default
        Else
            If sipMain.Enabled Then
                sipMain.Enabled = False
            End If    '==> End If sipMain.Enabled Then
        End If    '==> End If Not clsSafe.LOCKED Then
    End Sub    '==> End frm_Info_Closing

#Region " Form Resize "

    Private Sub frm_Info_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' The ratio uses the whole form size. 240x320 gives 1.33, portrait; 240x240 gives exactly
        ' 1, also portrait; 320x240 gives exactly 0.75, landscape. Square is only the open range
        ' between 0.75 and 1.
        If (Me.Height / Me.Width > 0.75 And Me.Height / Me.Width < 1) Then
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
        Select Case swtScreen
            Case screenTypeEnum.square
                ' At 188 high there is no room for the 104-high logo, so it is hidden and the
                ' version label moves from 248 to 148.
                pnlInfo.Size = New Size(240, 188)
                pnlInfo.Location = New Point(0, 0)
                pbxLogo.Visible = False

                Me.lblVersNr.Location = New Point(16, 148)

            Case screenTypeEnum.portrait
                pnlInfo.Size = New Size(240, 270)
                pnlInfo.Location = New Point(0, 0)
                pbxLogo.Visible = True

                Me.lblVersNr.Location = New Point(16, 248)

            Case screenTypeEnum.landscape
                ' The landscape panel is 320 wide and starts at x = 20.
                pnlInfo.Size = New Size(320, 188)
                pnlInfo.Location = New Point(20, 0)
                pbxLogo.Visible = False

                Me.lblVersNr.Location = New Point(16, 148)

        End Select

    End Sub

#End Region '==> End Form Resize

    Private Sub tbarMain_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbarMain.ButtonClick

        ' Buttons are identified by image index, not by position: 6 confirms, 3 and 5 cancel, 0
        ' opens help, 2 locks. Setting DialogResult closes the form and runs the Closing checks.
        Select Case e.Button.ImageIndex
            Case 6
                DialogResult = Windows.Forms.DialogResult.OK
            Case 3, 5
                DialogResult = Windows.Forms.DialogResult.Cancel
            Case 0
                Cursor.Current = Cursors.WaitCursor
                SoundHint(SOUNDTYPE.MENUOPEN)
                If Not clsSafe Is Nothing Then
                    ' Only when clsSafe.SAFE is set do the help texts include the lock command,
                    ' with toolbar type CANCELOKHELPLOCK instead of CANCELOKHELP.
                    If clsSafe.SAFE Then
                        modMain.ShowHelp(Nothing, modMain.frmLogIn.limgSmall, modMain.TBARTYPE.CANCELOKHELPLOCK, "lblHelpCaption", New String() {"Help_Info1", "Help_Info2", "Help_Info3", "Help_cmdCancel", "Help_cmdHelp", "Help_cmdLock"}, False, False)
                    Else
                        modMain.ShowHelp(Nothing, modMain.frmLogIn.limgSmall, modMain.TBARTYPE.CANCELOKHELP, "lblHelpCaption", New String() {"Help_Info1", "Help_Info2", "Help_Info3", "Help_cmdCancel", "Help_cmdHelp"}, False, False)
                    End If
                Else
                    modMain.ShowHelp(Nothing, modMain.frmLogIn.limgSmall, modMain.TBARTYPE.CANCELOKHELP, "lblHelpCaption", New String() {"Help_Info1", "Help_Info2", "Help_Info3", "Help_cmdCancel", "Help_cmdHelp"}, False, False)
                End If
                tbarMain.Buttons(2).Pushed = False
            Case 2
                Call modMain.Lock()
        End Select    '==> End Select e.Button.ImageIndex

    End Sub

#End Region

End Class    '==> End Class frm_Info
