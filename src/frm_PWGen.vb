Imports Resco.Controls
Imports Microsoft.WindowsCE.Forms
Imports System.ComponentModel

''' <summary>
''' Password generator (Extras menu of frm_Main, context menu of a record field in frm_Item).
''' The password shown when the form is left is handed back in strGeneratedPassword.
''' </summary>
Partial Public Class frm_PWGen

#Region "region: global variables"

    ''' <summary>
    ''' Chooses which buttons FillToolBar puts on the toolbar, and is passed on to ShowHelp. The
    ''' parameterless constructor leaves it at the enum's zero value.
    ''' </summary>
    Private ToolBarType As TBARTYPE
    ''' <summary>
    ''' The generator that the Generate link calls. Nothing else in this form keeps state in it.
    ''' </summary>
    Private clsHelper As New int_pW_Helper

    ' Shortest and longest length offered in the length box.
    Private Const intMinLength As Integer = 4
    ''' <summary>
    ''' Load adds every length from intMinLength to intMaxLength inclusive, 29 entries in all. The
    ''' entry at index i therefore reads i + intMinLength.
    ''' </summary>
    Private Const intMaxLength As Integer = 32

    ' "" leaves the caller's field unchanged.
    Public strGeneratedPassword As String = ""

#End Region

#Region "region: constructor"

    ''' <summary>
    ''' The designer's constructor. It sets no toolbar type.
    ''' </summary>
    Public Sub New()

        InitializeComponent()

    End Sub

    Friend Sub New(ByVal ToolBarType As TBARTYPE)
        ' Runs InitializeComponent first, so the controls exist before the toolbar type is stored.
        Me.New()

        Me.ToolBarType = ToolBarType

    End Sub

#End Region

#Region "region: load and setup data"

    ''' <summary>
    ''' The type box must be filled before its SelectedIndex is set below, so LoadText runs ahead of
    ''' the defaults.
    ''' </summary>
    Private Sub frm_PWGen_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Cursor.Current = Cursors.WaitCursor

        ' The same handlers are removed in the Disposed handler, so a closed form no longer reacts
        ' to locking.
        AddHandler Locked, AddressOf LockScreen
        AddHandler UnLocked, AddressOf UnlockScreen

        ' LoadText fills the type box; its index is the PWGENTYPE value.
        Call LoadText()
        Call LoadColors()
        ' Builds the buttons whose ImageIndex values the ButtonClick handler switches on.
        Call FillToolBar(tbarMain, ToolBarType)

        ' Fills the length box with the strings "4" to "32", so CInt can later read any entry
        ' back.
        For i As Integer = intMinLength To intMaxLength
            CType(dtvPWGen.Items("dtvcbxLength"), ItemComboBox).Add(i.ToString)
        Next
        ' 8 - intMinLength = 4 selects the fifth entry, "8", which makes 8 characters the default
        ' length.
        CType(dtvPWGen.Items("dtvcbxLength"), ItemComboBox).SelectedIndex = 8 - intMinLength
        ' This works because LoadText added the type names in PWGENTYPE order, so the enum value
        ' is also the list index.
        CType(dtvPWGen.Items("dtvcbxType"), ItemComboBox).SelectedIndex = int_pW_Helper.PWGENTYPE.ALPHANUMERICMIXED

        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Hides the whole panel while the application is locked. Any exception is swallowed, so
    ''' raising the lock event still completes.
    ''' </summary>
    Private Sub LockScreen()
        Try
            pnlPWGen.Visible = False
        Catch ex As Exception
        End Try
    End Sub

    Private Sub UnlockScreen()
        Try
            pnlPWGen.Visible = True
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Applies the shared theme colours, including the background of both link items.
    ''' </summary>
    Private Sub LoadColors()

        Me.BackColor = wkBackColor
        pnlCaption.BackColor = wkMenuColor
        pnlPWGen.BackColor = wkBackColor
        dtvPWGen.BackColor = wkBackColor
        dtvPWGen.Items("dtvlnkGenerate").TextBackColor = wkButtonColor
        dtvPWGen.Items("dtvlnkCopy").TextBackColor = wkButtonColor

    End Sub

    ''' <summary>
    ''' Every caption comes from intLT.getMessage by key. The order of the seven Add calls is what
    ''' ties each list index to a generator type.
    ''' </summary>
    Private Sub LoadText()

        With intLT
            lblPWGenCaption.Text = .getMessage("lblPWGenCaption")
            dtvPWGen.Items("dtvcbxType").Label = .getMessage("dtvPWGencbxType")
            ' Same order as int_pW_Helper.PWGENTYPE (0 to 6).
            CType(dtvPWGen.Items("dtvcbxType"), ItemComboBox).Add(.getMessage("dtvPWGencbxType_Numeric"))
            CType(dtvPWGen.Items("dtvcbxType"), ItemComboBox).Add(.getMessage("dtvPWGencbxType_AlphabeticUpper"))
            CType(dtvPWGen.Items("dtvcbxType"), ItemComboBox).Add(.getMessage("dtvPWGencbxType_AlphabeticLower"))
            CType(dtvPWGen.Items("dtvcbxType"), ItemComboBox).Add(.getMessage("dtvPWGencbxType_AlphabeticMixed"))
            CType(dtvPWGen.Items("dtvcbxType"), ItemComboBox).Add(.getMessage("dtvPWGencbxType_AlphanumericUpper"))
            CType(dtvPWGen.Items("dtvcbxType"), ItemComboBox).Add(.getMessage("dtvPWGencbxType_AlphanumericLower"))
            CType(dtvPWGen.Items("dtvcbxType"), ItemComboBox).Add(.getMessage("dtvPWGencbxType_AlphanumericMixed"))
            dtvPWGen.Items("dtvcbxLength").Label = .getMessage("dtvPWGencbxLength")
            dtvPWGen.Items("dtvtxtPassword").Label = .getMessage("dtvPWGentxtPassword")
            dtvPWGen.Items("dtvlnkGenerate").Text = .getMessage("dtvPWGenlnkGenerate")
            dtvPWGen.Items("dtvlnkCopy").Text = .getMessage("dtvPWGenlnkCopy")
        End With

    End Sub

#End Region

#Region "region: toolbar routines"

    ''' <summary>
    ''' Dispatches on the button's ImageIndex, not on its position in the toolbar.
    ''' </summary>
    Private Sub tbarMain_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbarMain.ButtonClick
        Select Case e.Button.ImageIndex
            ' Setting DialogResult closes the modal form and raises Closing, which copies the
            ' password out.
            Case 3
                ' BACK
                Me.DialogResult = Windows.Forms.DialogResult.OK

            Case 0
                ' HELP
                Cursor.Current = Cursors.WaitCursor
                Call SoundHint(SOUNDTYPE.MENUOPEN)

                ' The help text for the lock button is added only when clsSafe.SAFE is True.
                If clsSafe.SAFE = True Then
                    ShowHelp(Nothing, frmLogIn.limgSmall, ToolBarType, "lblHelpCaption", New String() {"Help_PWGen1", "Help_PWGen2", "Help_PWGen3", "Help_cmdBack", "Help_cmdHelp", "Help_cmdLock"}, False, False)
                Else
                    ShowHelp(Nothing, frmLogIn.limgSmall, ToolBarType, "lblHelpCaption", New String() {"Help_PWGen1", "Help_PWGen2", "Help_PWGen3", "Help_cmdBack", "Help_cmdHelp"}, False, False)
                End If

                ' Releases the pushed state of the second toolbar button after help returns.
                tbarMain.Buttons(1).Pushed = False

            ' While locked, Closing refuses to let the form go.
            Case 2
                ' LOCK
                Call Lock()

        End Select
    End Sub

#End Region

#Region "region: itemview functions"

    ''' <summary>
    ''' Any item taking focus brings up the input panel, because the password field can be typed
    ''' into.
    ''' </summary>
    Private Sub dtvPWGen_ItemGotFocus(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvPWGen.ItemGotFocus
        If sipMain.Enabled = False Then
            sipMain.Enabled = True
        End If
    End Sub

    Private Sub dtvPWGen_ItemClick(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvPWGen.ItemClick
        Select Case e.Name
            Case "dtvlnkGenerate"
                ' CInt cannot fail on the length text, because the box holds only the numbers
                ' added in Load. The type index is cast straight to PWGENTYPE, so index 6 becomes
                ' the seventh generator type. The result overwrites whatever the field held, and
                ' the user may still edit it afterwards.
                dtvPWGen.Items("dtvtxtPassword").Text = clsHelper.PWGen(CInt(dtvPWGen.Items("dtvcbxLength").Text), CType(CType(dtvPWGen.Items("dtvcbxType"), ItemComboBox).SelectedIndex, int_pW_Helper.PWGENTYPE))

            Case "dtvlnkCopy"
                ' frm_Main clears the clipboard when it closes.
                If dtvPWGen.Items("dtvtxtPassword").Text <> "" Then
                    ' An empty field leaves the clipboard untouched.
                    OpenNETCF.Windows.Forms.Clipboard.SetClipboardText(dtvPWGen.Items("dtvtxtPassword").Text)
                End If

        End Select
    End Sub

#End Region

#Region "region: hand back the password"

    ''' <summary>
    ''' Runs when the form is disposed, not when it closes, so the handlers stay attached for the
    ''' whole time the form is on screen.
    ''' </summary>
    Private Sub frm_PWGen_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' The lock events are Shared: a window that is gone lets go of them.
        RemoveHandler Locked, AddressOf LockScreen
        RemoveHandler UnLocked, AddressOf UnlockScreen
    End Sub

    Private Sub frm_PWGen_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' A locked safe keeps the form open with a warning sound. strGeneratedPassword is then not
        ' updated.
        If clsSafe.LOCKED = True Then
            SoundHint(SOUNDTYPE.DISABLED)
            e.Cancel = True
            Return
        End If

        ' The password shown (generated or typed) goes back to the caller; none leaves "".
        strGeneratedPassword = dtvPWGen.Items("dtvtxtPassword").Text

        '!!!hide sip
        If sipMain.Enabled = True Then
            ' Hides the input panel so it does not stay up over the caller's window.
            sipMain.Enabled = False
        End If

    End Sub

#End Region

#Region "region: variables for sizing and moving inputbox"

    ''' <summary>
    ''' Height / Width is floating-point division. At 240x320 the ratio is 1.33, which gives
    ''' portrait. At 320x240 it is exactly 0.75, which is not above 0.75, so landscape. At 240x188
    ''' it is about 0.78, which gives square. A height equal to the width counts as portrait.
    ''' </summary>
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

    ''' <summary>
    ''' Places the controls at fixed pixel bounds for the layout that frm_Resize last stored in
    ''' swtScreen.
    ''' </summary>
    Sub doResize()

        Select Case swtScreen
            Case screenTypeEnum.square
                ' The square layout uses the 240-pixel width with a 188-pixel panel.
                pnlPWGen.Bounds = New Rectangle(0, 0, 240, 188)
                pnlCaption.Bounds = New Rectangle(0, 2, 240, 32)
                lblPWGenCaption.Bounds = New Rectangle(2, 8, 236, 20)
                dtvPWGen.Bounds = New Rectangle(0, 36, 240, 152)

            Case screenTypeEnum.portrait
                ' The portrait layout only makes the panel taller. The item view keeps the same
                ' 152-pixel height as in the square layout.
                pnlPWGen.Bounds = New Rectangle(0, 0, 240, 268)
                pnlCaption.Bounds = New Rectangle(0, 2, 240, 32)
                lblPWGenCaption.Bounds = New Rectangle(2, 8, 236, 20)
                dtvPWGen.Bounds = New Rectangle(0, 36, 240, 152)

            Case screenTypeEnum.landscape
                ' The landscape layout widens everything to 320 pixels.
                pnlPWGen.Bounds = New Rectangle(0, 0, 320, 188)
                pnlCaption.Bounds = New Rectangle(0, 2, 320, 32)
                lblPWGenCaption.Bounds = New Rectangle(2, 8, 316, 20)
                dtvPWGen.Bounds = New Rectangle(0, 36, 320, 152)

        End Select

    End Sub

#End Region

End Class
