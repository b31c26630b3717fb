' Shows a modal help dialog that lists translated help texts in a list control, with an optional
' overview row. The constructor stores the help keys, image list and flags, builds the toolbar and
' copies the caller's menu captions. The Load handler then fills the list, applies the shared
' colours, disables the copied menu items and usually leaves only one toolbar button usable. The
' dialog closes through toolbar buttons or the shared Locked event, and its layout follows the
' window's aspect ratio.
Option Strict On
Option Explicit On 

Imports Resco.Controls

Partial Public Class frm_Help

#Region " MyVars "

    ''' <summary>
    ''' Keys looked up in the help language file; each key becomes one list row in GetHelp.
    ''' </summary>
    Dim strarrHelpTexts() As String
    ''' <summary>
    ''' The constructor replaces this with the caller's list, which is then assigned to the image
    ''' cells of both row templates.
    ''' </summary>
    Dim limgSmall As New ImageList
    Dim bEnableButtons As Boolean = False
    ''' <summary>
    ''' When true, GetHelp inserts an overview row directly after the first help row.
    ''' </summary>
    Dim bShowOverview As Boolean = False

#End Region

#Region " Constructors "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Only the menu captions are copied into new items, so the caller's handlers are not carried
    ''' over, and Load disables these copies anyway.
    ''' </summary>
    Friend Sub New(ByVal Texts() As String, _
                   ByRef Images As ImageList, _
                   ByRef Menu As Menu, _
                   ByVal Caption As String, _
                   ByVal ToolBarType As TBARTYPE, _
                   Optional ByVal EnableButtons As Boolean = False, _
                   Optional ByVal Overview As Boolean = False)

        Me.New()

        'Init Vars
        strarrHelpTexts = Texts
        limgSmall = Images
        bEnableButtons = EnableButtons
        bShowOverview = Overview

        'Init Methods
        FillToolBar(Me.tbarMain, ToolBarType)
        ' Clears the designer's menu items so only the copied captions remain.
        Me.Menu.MenuItems.Clear()
        If Not Menu Is Nothing Then
            For i As Integer = 0 To Menu.MenuItems.Count - 1
                Dim mnuTmp As New MenuItem
                mnuTmp.Text = Menu.MenuItems(i).Text
                Me.Menu.MenuItems.Add(mnuTmp)
            Next
        End If

        'Init Controls
        Me.lblHelpCaption.Text = intLT.getMessage(Caption)

    End Sub

#End Region

#Region " Form "

    Private Sub frm_Help_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Cursor.Current = Cursors.WaitCursor
        ' The handler is attached only when clsSafe exists, and the Disposed handler detaches it
        ' again.
        If Not clsSafe Is Nothing Then AddHandler Locked, AddressOf LockScreen

        'Set Images
        CType(Me.ladvHelp.Templates(0)(0), ImageCell).ImageList = limgSmall

        'Load Help 
        Call GetHelp(Me.strarrHelpTexts)

        'Load Colors
        Call LoadColors()

        'Disable MenuItems
        For i As Integer = 0 To Me.Menu.MenuItems.Count - 1
            Me.Menu.MenuItems(i).Enabled = False
        Next

        ' Without EnableButtons, only buttons with image index 0 stay usable and are shown pushed;
        ' ButtonClick maps that index to OK.
        If Not bEnableButtons Then
            For i As Integer = 0 To Me.tbarMain.Buttons.Count - 1
                If Me.tbarMain.Buttons(i).ImageIndex = 0 Then
                    Me.tbarMain.Buttons(i).Enabled = True
                    Me.tbarMain.Buttons(i).Pushed = True
                Else
                    Me.tbarMain.Buttons(i).Enabled = False
                End If
            Next
        End If

        Cursor.Current = Cursors.Default

    End Sub

    Private Sub LockScreen()
        Try
            ' Setting DialogResult closes the modal dialog when a lock is raised; any exception is
            ' ignored.
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Catch ex As Exception
        End Try
    End Sub

    Private Sub LoadColors()
        Me.BackColor = wkBackColor
        Me.pnlCaption.BackColor = wkMenuColor
        Me.pnlHelp.BackColor = wkBackColor
        Me.ladvHelp.BackColor = wkTableColor
        ' Template 0 styles the help rows and template 1 styles the overview row.
        Me.ladvHelp.Templates(0).BackColor = wkTableColor
        Me.ladvHelp.Templates(1).BackColor = wkTableColor
    End Sub

    Private Sub GetHelp(ByVal strHelpTexts() As String)

        Dim intl_Help As New int_pW_LanguageText("myCodes", int_pW_LanguageText.FileType.HELP, strLanguageDefault)
        Dim intZaehler As Integer
        Dim intZaehlerLoop As Integer

        Me.ladvHelp.DataRows.Clear()

        intZaehler = 0

        For Each sHelpText As String In strHelpTexts

            ' intZaehler counts the rows already added for help texts. For texts A, B and C, the
            ' list becomes A, Overview, B, C; with only one text, no overview row appears.
            If bShowOverview = True And intZaehler = 1 Then

                ' Cells 1 to 13 of the overview template are image cells, so they need the same
                ' image list.
                CType(Me.ladvHelp.Templates(1)(1), ImageCell).ImageList = limgSmall
                CType(Me.ladvHelp.Templates(1)(3), ImageCell).ImageList = limgSmall
                CType(Me.ladvHelp.Templates(1)(5), ImageCell).ImageList = limgSmall
                CType(Me.ladvHelp.Templates(1)(7), ImageCell).ImageList = limgSmall
                CType(Me.ladvHelp.Templates(1)(9), ImageCell).ImageList = limgSmall
                CType(Me.ladvHelp.Templates(1)(11), ImageCell).ImageList = limgSmall
                CType(Me.ladvHelp.Templates(1)(13), ImageCell).ImageList = limgSmall

                ' Each "|"-separated piece of the Overview message fills the next cell of the
                ' overview row.
                Dim strarrHelps() As String = intl_Help.getMessage("Overview").Split("|"c)
                Dim rowOverview As Row = New Row(1, 1, 8)
                For intZaehlerLoop = 0 To strarrHelps.Length - 1
                    rowOverview(intZaehlerLoop) = strarrHelps(intZaehlerLoop)
                Next
                Me.ladvHelp.DataRows.Add(rowOverview)

            End If

            Dim arrHelps() As String
            Dim rowHelp As Row
            rowHelp = New Row(0, 0, 2)
            ' The part before the first "|" goes to cell 0 and the next part to cell 1. If a text
            ' has no "|", index 1 throws, and the empty Catch leaves cell 1 blank. Any parts after
            ' a second "|" are dropped.
            arrHelps = intl_Help.getMessage(sHelpText).Split("|"c)
            rowHelp(0) = arrHelps(0)
            Try
                rowHelp(1) = arrHelps(1)
            Catch ex As Exception
            End Try
            Me.ladvHelp.DataRows.Add(rowHelp)
            intZaehler += 1

        Next

    End Sub

    Private Sub tbarMain_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbarMain.ButtonClick
        ' Image indexes 0 and 6 close with OK and 5 closes with Cancel; other buttons do nothing.
        Select Case e.Button.ImageIndex
            Case 0
                Me.DialogResult = Windows.Forms.DialogResult.OK
            Case 5
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Case 6
                Me.DialogResult = Windows.Forms.DialogResult.OK
        End Select
    End Sub

    Private Sub frm_Help_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' The lock events are Shared: a window that is gone lets go of them.
        RemoveHandler Locked, AddressOf LockScreen
    End Sub

    Private Sub frm_Help_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        SoundHint(SOUNDTYPE.MENUCLOSE)
    End Sub

    Private Sub frm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' The division yields a Double. At 240x320 the ratio is 1.33, which is portrait; at
        ' 240x188 it is 0.78, which is square; at 320x240 it is exactly 0.75, which is not above
        ' 0.75 and so is landscape.
        If Me.Height / Me.Width > 0.75 And Me.Height / Me.Width < 1 Then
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

    ''' <summary>
    ''' Uses fixed pixel bounds for each layout, with the caption panel on top and the list below
    ''' it, both inside pnlHelp.
    ''' </summary>
    Public Sub doResize()
        'correct sizes if form is resized
        Select Case swtScreen
            Case screenTypeEnum.square
                Me.pnlHelp.Bounds = New Rectangle(0, 0, 240, 188)
                Me.pnlCaption.Bounds = New Rectangle(0, 0, 240, 32)
                Me.lblHelpCaption.Bounds = New Rectangle(2, 8, 236, 20)
                Me.ladvHelp.Bounds = New Rectangle(0, 33, 240, 155)
            Case screenTypeEnum.portrait
                Me.pnlHelp.Bounds = New Rectangle(0, 0, 240, 268)
                Me.pnlCaption.Bounds = New Rectangle(0, 0, 240, 32)
                Me.lblHelpCaption.Bounds = New Rectangle(2, 8, 236, 20)
                Me.ladvHelp.Bounds = New Rectangle(0, 36, 240, 232)
            Case screenTypeEnum.landscape
                Me.pnlHelp.Bounds = New Rectangle(0, 0, 320, 188)
                Me.pnlCaption.Bounds = New Rectangle(0, 0, 320, 32)
                Me.lblHelpCaption.Bounds = New Rectangle(2, 8, 320, 20)
                Me.ladvHelp.Bounds = New Rectangle(0, 36, 320, 156)
        End Select
    End Sub

#End Region

End Class
