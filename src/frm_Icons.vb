' Lets the user pick one icon from a list of loaded icons, or a leading "none" entry, and hands
' the choice back in strIconName. Load disables the SIP, subscribes to the Shared lock events,
' applies text and colors, builds the toolbar, then fills the ImageList and the list and
' preselects the entry named by strIconName. Tapping an item or the back button sets DialogResult
' to OK. Closing then copies the selection into strIconName, or cancels the close while the screen
' is locked. Resize picks a screen type from the aspect ratio and places the controls at fixed
' bounds for it.
Option Explicit On 

Imports System
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Collections
Imports Microsoft.WindowsCE.Forms

Public Class frm_Icons

    Dim ToolBarType As TBARTYPE

    Public Sub New()
        MyBase.New()

        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Chains to the parameterless constructor so InitializeComponent runs before the toolbar type
    ''' and preselected icon name are stored.
    ''' </summary>
    Friend Sub New(ByVal ToolBarType As TBARTYPE, Optional ByVal Icon As String = "")

        Me.New()

        Me.ToolBarType = ToolBarType

        Me.strIconName = Icon

    End Sub

    Dim clsHelper As New int_pW_Helper

    Dim limgIcons As New ImageList
    ''' <summary>
    ''' Runs parallel to limgIcons: strarrIcons(i) is the name of image i, and the fill loop reads
    ''' one name for each image.
    ''' </summary>
    Dim strarrIcons() As String

    ''' <summary>
    ''' Serves as both input and output: on Load it chooses the preselected entry, and Closing
    ''' overwrites it with the chosen name or with "" for none.
    ''' </summary>
    Friend strIconName As String = ""


    Private Sub frm_Icons_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Cursor.Current = Cursors.WaitCursor


        'ändere den SIP status
        If sipMain.Enabled = True Then
            sipMain.Enabled = False
        End If


        'add the locking handler
        AddHandler modMain.Locked, AddressOf LockScreen
        AddHandler modMain.UnLocked, AddressOf UnlockScreen

        'first load text
        Me.LoadText()

        'load colors
        Me.LoadColors()

        'load toolbar
        FillToolBar(Me.tbarMain, ToolBarType)

        'load icons and fill arraylist
        Dim htHash As Hashtable = Nothing
        strarrIcons = clsHelper.LoadIcons(Me.limgIcons, Nothing, htHash)

        Dim _li As OpenNETCF.Windows.Forms.ListItem

        With Me.lbxIcons

            .ImageList = Me.limgIcons

            'first add the none_of_avail_Icon
            .Items.Add(intLT.getMessage("lblNoneOfAvailableIcons"))

            Dim i As Integer

            ' The list is shifted by one because index 0 holds the none entry, so image i sits at
            ' list index i + 1. For example, the third icon (i = 2) appears at index 3.
            For i = 0 To Me.limgIcons.Images.Count - 1

                'create new listitem
                _li = New OpenNETCF.Windows.Forms.ListItem(strarrIcons(i), i)

                'add the new item
                .Items.Add(_li)

                'is it the selected one?
                If strarrIcons(i) = strIconName Then
                    ' If several names match, the last match stays selected. If none match, the
                    ' selection stays -1 and is then set to the none entry.
                    .SelectedIndex = i + 1
                End If

            Next

            'no selection?
            If .SelectedIndex = -1 Then .SelectedIndex = 0

            ' Scrolls the chosen entry into view, so a preselected icon far down the list is
            ' visible when the form opens.
            .EnsureVisible(.SelectedIndex)

            'set height
            .Height = 233

            'resize the line width
            If .Items.Count > 11 Then
                ' With more than 11 entries (none plus ten icons) the separator line is narrowed
                ' to 228 pixels. Otherwise it spans the full 240.
                Me.pnlLine.Width = 228
            Else
                Me.pnlLine.Width = 240
            End If

            .Visible = True

        End With

        Cursor.Current = Cursors.Default


    End Sub

    ''' <summary>
    ''' Hides the icon panel when modMain raises Locked. Any exception is swallowed so the code
    ''' raising the event is not interrupted.
    ''' </summary>
    Private Sub LockScreen()
        Try
            pnlIcons.Visible = False
        Catch ex As Exception

        End Try
    End Sub

    Private Sub UnlockScreen()
        Try
            pnlIcons.Visible = True
        Catch ex As Exception

        End Try
    End Sub

    Private Sub LoadColors()

        'set color
        Me.BackColor = wkBackColor
        Me.pnlCaption.BackColor = wkMenuColor
        Me.pnlIcons.BackColor = wkBackColor
        Me.pnlLine.BackColor = wkBackColor
        Me.lbxIcons.BackColor = wkBackColor
        Me.lbxIcons.EvenItemColor = wkBackColor

    End Sub

    Private Sub LoadText()

        'set english language text or selected
        Me.lblIconsCaption.Text = intLT.getMessage("lblIconsCaption")
    End Sub

    ''' <summary>
    ''' Buttons are told apart by ImageIndex, not by position: 3 is back, 0 is help and 2 is lock.
    ''' </summary>
    Private Sub tbarMain_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbarMain.ButtonClick
        Select Case e.Button.ImageIndex

            Case 3
                'back button
                Me.DialogResult = System.Windows.Forms.DialogResult.OK

            Case 0
                'Help

                Cursor.Current = Cursors.WaitCursor

                SoundHint(SOUNDTYPE.MENUOPEN)

                ' In safe mode the help view gets a toolbar with a lock button and the extra
                ' Help_cmdLock text to describe it.
                If clsSafe.SAFE = True Then
                    ShowHelp(Nothing, frmLogIn.limgSmall, TBARTYPE.BACKHELPLOCK, "lblHelpCaption", New String() {"Help_Icons1", "Help_Icons2", "Help_cmdBack", "Help_cmdHelp", "Help_cmdLock"}, False, False)
                Else
                    ShowHelp(Nothing, frmLogIn.limgSmall, TBARTYPE.HELP, "lblHelpCaption", New String() {"Help_Icons1", "Help_Icons2", "Help_cmdBack", "Help_cmdHelp"}, False, False)
                End If

                Me.tbarMain.Buttons(1).Pushed = False

            Case 2
                'lock
                Lock()

        End Select
    End Sub

    ''' <summary>
    ''' A single tap accepts the entry; setting DialogResult closes the modal form and runs the
    ''' Closing handler.
    ''' </summary>
    Private Sub lbxIcons_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbxIcons.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub frm_Icons_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' The lock events are Shared: a window that is gone lets go of them.
        RemoveHandler modMain.Locked, AddressOf LockScreen
        RemoveHandler modMain.UnLocked, AddressOf UnlockScreen
    End Sub

    Private Sub frm_Icons_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        ' While locked the close is refused with a sound, and strIconName keeps its previous
        ' value.
        If clsSafe.LOCKED Then
            SoundHint(SOUNDTYPE.DISABLED)
            e.Cancel = True
            Exit Sub
        End If

        With Me.lbxIcons
            'get selected item
            If Not (.SelectedIndex < 1 Or .SelectedIndex > Me.limgIcons.Images.Count) Then
                Me.strIconName = .Items.Item(.SelectedIndex).Text
            Else
                Me.strIconName = ""
            End If
        End With

        Cursor.Current = Cursors.Default

    End Sub

    Private Sub frm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        ' Square applies only for ratios strictly between 0.75 and 1. A 240x320 form (ratio 1.33)
        ' and a 240x240 form (ratio 1) are both portrait, and a 320x240 form (ratio 0.75) is
        ' landscape.
        If Me.Height / Me.Width > 0.75 And Me.Height / Me.Width < 1 Then
            'Square
            swtScreen = screenTypeEnum.square
            Me.doResize()

        ElseIf Me.Height / Me.Width >= 1 Then
            'Portrait
            swtScreen = screenTypeEnum.portrait
            Me.doResize()

        Else
            'Landscape
            swtScreen = screenTypeEnum.landscape
            Me.doResize()
        End If

    End Sub

    ''' <summary>
    ''' Lays out the controls for the current shared swtScreen value. Portrait gives the list 232
    ''' pixels of height, while square and landscape give it 153.
    ''' </summary>
    Public Sub doResize()

        Select Case swtScreen
            Case screenTypeEnum.square

                With Me

                    .pnlIcons.Bounds = New Rectangle(0, 0, 240, 188)

                    With .pnlCaption
                        .Bounds = New Rectangle(0, 2, 240, 32)
                    End With

                    With .lblIconsCaption
                        .Bounds = New Rectangle(2, 8, 236, 20)
                    End With

                    With .pnlLine
                        .Bounds = New Rectangle(0, 36, 240, 1)
                    End With

                    With .lbxIcons
                        .Bounds = New Rectangle(-1, 36, 242, 153)
                    End With

                End With

            Case screenTypeEnum.portrait

                With Me

                    .pnlIcons.Bounds = New Rectangle(0, 0, 240, 268)

                    With .pnlCaption
                        .Bounds = New Rectangle(0, 2, 240, 32)
                    End With

                    With .lblIconsCaption
                        .Bounds = New Rectangle(2, 8, 236, 20)
                    End With

                    With .pnlLine
                        .Bounds = New Rectangle(0, 36, 240, 1)
                    End With

                    With .lbxIcons
                        .Bounds = New Rectangle(-1, 36, 242, 232)
                    End With

                End With

            Case screenTypeEnum.landscape

                With Me

                    .pnlIcons.Bounds = New Rectangle(0, 0, 320, 188)

                    With .pnlCaption
                        .Bounds = New Rectangle(0, 2, 320, 32)
                    End With

                    With .lblIconsCaption
                        .Bounds = New Rectangle(2, 8, 322, 20)
                    End With

                    With .pnlLine
                        .Bounds = New Rectangle(0, 36, 320, 1)
                    End With

                    With .lbxIcons
                        .Bounds = New Rectangle(-1, 36, 322, 153)
                    End With

                End With

        End Select
    End Sub



End Class
