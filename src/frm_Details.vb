' Shows one record as a list of labelled rows and lets the user copy values, open links and reveal
' passwords. The constructor takes two rows: drowCard describes the fields (count, type code and
' label per field) and drowData holds the values under the same column names. Load first styles
' the list templates (image lists, larger fonts, colours) and only then fills the rows with
' LoadData, because the rows are drawn with those templates. Clicks on a row's icon cell act on
' that row's value cell, and footer clicks close the form, show help or lock. Resize sorts the
' form's aspect ratio into swtScreen, which doResize reads to place panel, list and cells at fixed
' pixel sizes.
Option Explicit On

Imports OpenNETCF
Imports OpenNETCF.Windows.Forms
Imports Resco.Controls


''' <summary>
''' Every exit path (back button, lock event) ends the form by setting DialogResult rather than
''' calling Close.
''' </summary>
Public Class frm_Details
    '-------------------------------------------------------------------------------
    '   Classes
    '-------------------------------------------------------------------------------
    Private clsFS As clsFullScreen

    ''' <summary>
    ''' Used only to start the browser for a URL row's value.
    ''' </summary>
    Private clsHelper As New int_pW_Helper

    '-------------------------------------------------------------------------------
    '   Variablen
    '-------------------------------------------------------------------------------
    Private drowData As DataRow
    ''' <summary>
    ''' drowCard is read as a schema with the columns FieldCount, TypeNN and FieldNN (the label),
    ''' while drowData supplies the value under the same FieldNN name; NN is the two-digit field
    ''' index.
    ''' </summary>
    Private drowCard As DataRow

    '-------------------------------------------------------------------------------
    '   Konstruktor
    '-------------------------------------------------------------------------------
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Chains to New() so that InitializeComponent has built ladvDetails before the rows are
    ''' stored; both rows must be set before Load runs, since LoadData reads them without a null
    ''' check.
    ''' </summary>
    Friend Sub New(ByVal Data As DataRow, ByVal Card As DataRow)
        Me.New()
        drowData = Data
        drowCard = Card
    End Sub

#Region " Eigene Methoden "

    ''' <summary>
    ''' The order matters: templates are changed before LoadData adds rows, and the Locked handler
    ''' is attached here and detached again in the Disposed handler.
    ''' </summary>
    Private Sub frm_Details_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '-------------------------------------------------------------------------------
        '  @@@   CONSTRUCTOR   @@@
        '  Classen initieren
        '  04.02.05                                                            zw.03.30
        '-------------------------------------------------------------------------------
        '  --->>  EREIGNISPROGRAMMIERUNG
        '  OEFFNET das Form

        clsFS = New clsFullScreen(Me)

        '------- Kramen
        AddHandler modMain.Locked, AddressOf LockScreen

        '------- Bildlisten setzen
        CType(ladvDetails.Templates(0).CellTemplates(0), ImageCell).ImageList = frmLogIn.limgSmall
        ' Cell 2 of templates 1 to 5 is the small icon that CellClick treats as the action button
        ' (copy or open link).
        CType(ladvDetails.Templates(0).CellTemplates(1), ImageCell).ImageList = frmLogIn.limgSmall
        CType(ladvDetails.Templates(0).CellTemplates(2), ImageCell).ImageList = frmLogIn.limgSmall
        CType(ladvDetails.Templates(1).CellTemplates(2), ImageCell).ImageList = frmLogIn.limgSmall
        CType(ladvDetails.Templates(2).CellTemplates(2), ImageCell).ImageList = frmLogIn.limgSmall
        CType(ladvDetails.Templates(3).CellTemplates(2), ImageCell).ImageList = frmLogIn.limgSmall
        CType(ladvDetails.Templates(4).CellTemplates(2), ImageCell).ImageList = frmLogIn.limgSmall
        CType(ladvDetails.Templates(5).CellTemplates(2), ImageCell).ImageList = frmLogIn.limgSmall

        '------- Fonts vergroessern
        CType(ladvDetails.Templates(1).CellTemplates(0), TextCell).TextFont = New Font(CType(ladvDetails.Templates(1).CellTemplates(0), TextCell).TextFont.Name, CType(ladvDetails.Templates(1).CellTemplates(0), TextCell).TextFont.Size + clsSettings.FONTSIZE, CType(ladvDetails.Templates(1).CellTemplates(0), TextCell).TextFont.Style)
        ' Each text cell's font is rebuilt with the same name and style but a size larger by
        ' clsSettings.FONTSIZE; with an 8 point font and FONTSIZE 2 the cell gets 10 points. Only
        ' text cells 0 and 1 of templates 1 to 5 are changed.
        CType(ladvDetails.Templates(1).CellTemplates(1), TextCell).TextFont = New Font(CType(ladvDetails.Templates(1).CellTemplates(1), TextCell).TextFont.Name, CType(ladvDetails.Templates(1).CellTemplates(1), TextCell).TextFont.Size + clsSettings.FONTSIZE, CType(ladvDetails.Templates(1).CellTemplates(1), TextCell).TextFont.Style)
        CType(ladvDetails.Templates(2).CellTemplates(0), TextCell).TextFont = New Font(CType(ladvDetails.Templates(2).CellTemplates(0), TextCell).TextFont.Name, CType(ladvDetails.Templates(2).CellTemplates(0), TextCell).TextFont.Size + clsSettings.FONTSIZE, CType(ladvDetails.Templates(2).CellTemplates(0), TextCell).TextFont.Style)
        CType(ladvDetails.Templates(2).CellTemplates(1), TextCell).TextFont = New Font(CType(ladvDetails.Templates(2).CellTemplates(1), TextCell).TextFont.Name, CType(ladvDetails.Templates(2).CellTemplates(1), TextCell).TextFont.Size + clsSettings.FONTSIZE, CType(ladvDetails.Templates(2).CellTemplates(1), TextCell).TextFont.Style)
        CType(ladvDetails.Templates(3).CellTemplates(0), TextCell).TextFont = New Font(CType(ladvDetails.Templates(3).CellTemplates(0), TextCell).TextFont.Name, CType(ladvDetails.Templates(3).CellTemplates(0), TextCell).TextFont.Size + clsSettings.FONTSIZE, CType(ladvDetails.Templates(3).CellTemplates(0), TextCell).TextFont.Style)
        CType(ladvDetails.Templates(3).CellTemplates(1), TextCell).TextFont = New Font(CType(ladvDetails.Templates(3).CellTemplates(1), TextCell).TextFont.Name, CType(ladvDetails.Templates(3).CellTemplates(1), TextCell).TextFont.Size + clsSettings.FONTSIZE, CType(ladvDetails.Templates(3).CellTemplates(1), TextCell).TextFont.Style)
        CType(ladvDetails.Templates(4).CellTemplates(0), TextCell).TextFont = New Font(CType(ladvDetails.Templates(4).CellTemplates(0), TextCell).TextFont.Name, CType(ladvDetails.Templates(4).CellTemplates(0), TextCell).TextFont.Size + clsSettings.FONTSIZE, CType(ladvDetails.Templates(4).CellTemplates(0), TextCell).TextFont.Style)
        CType(ladvDetails.Templates(4).CellTemplates(1), TextCell).TextFont = New Font(CType(ladvDetails.Templates(4).CellTemplates(1), TextCell).TextFont.Name, CType(ladvDetails.Templates(4).CellTemplates(1), TextCell).TextFont.Size + clsSettings.FONTSIZE, CType(ladvDetails.Templates(4).CellTemplates(1), TextCell).TextFont.Style)
        CType(ladvDetails.Templates(5).CellTemplates(0), TextCell).TextFont = New Font(CType(ladvDetails.Templates(5).CellTemplates(0), TextCell).TextFont.Name, CType(ladvDetails.Templates(5).CellTemplates(0), TextCell).TextFont.Size + clsSettings.FONTSIZE, CType(ladvDetails.Templates(5).CellTemplates(0), TextCell).TextFont.Style)
        CType(ladvDetails.Templates(5).CellTemplates(1), TextCell).TextFont = New Font(CType(ladvDetails.Templates(5).CellTemplates(1), TextCell).TextFont.Name, CType(ladvDetails.Templates(5).CellTemplates(1), TextCell).TextFont.Size + clsSettings.FONTSIZE, CType(ladvDetails.Templates(5).CellTemplates(1), TextCell).TextFont.Style)

        '------- Farben zuweisen
        Call LoadColors()

        ' When clsSafe.SAFE is False, template 0 loses its third image cell; the Lock case in
        ' FooterClick likewise acts only when SAFE is True.
        If clsSafe.SAFE = False Then
            ladvDetails.Templates(0).CellTemplates.Remove(ladvDetails.Templates(0).CellTemplates(2))
        End If

        ' Runs after the template setup so new rows pick up the final fonts, colours and cell set.
        Call LoadData()

        '------- Den Cursor auf  default setzen
        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Without this, the Shared Locked event would keep a reference to a disposed form and still
    ''' call its LockScreen.
    ''' </summary>
    Private Sub frm_Details_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' The lock events are Shared: a window that is gone lets go of them.
        RemoveHandler modMain.Locked, AddressOf LockScreen
    End Sub

    ''' <summary>
    ''' Restores the window, hides the list so no values stay on screen, and ends the form with
    ''' DialogResult OK; any exception is swallowed, so a lock never fails because of this form.
    ''' </summary>
    Private Sub LockScreen()
        Try
            Me.WindowState = FormWindowState.Normal
            Me.ladvDetails.Visible = False
            Me.DialogResult = DialogResult.OK
        Catch ee As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Template 0 keeps its designer colour; only the form, panel, list and row templates 1 to 5
    ''' are recoloured.
    ''' </summary>
    Private Sub LoadColors()

        Me.BackColor = wkBackColor
        Me.pnlDetails.BackColor = wkBackColor

        Me.ladvDetails.BackColor = wkSelectedColor
        Me.ladvDetails.Templates(1).BackColor = wkSelectedColor
        Me.ladvDetails.Templates(2).BackColor = wkSelectedColor
        Me.ladvDetails.Templates(3).BackColor = wkSelectedColor
        Me.ladvDetails.Templates(4).BackColor = wkSelectedColor
        Me.ladvDetails.Templates(5).BackColor = wkSelectedColor

    End Sub

    ''' <summary>
    ''' Rebuilds the list from scratch: for each field index the type code picks the row template,
    ''' the label gets a trailing colon, and the value is copied from drowData.
    ''' </summary>
    Private Sub LoadData()
        Dim lint As Integer
        Dim lvalType As Object
        Dim lrowNew As Row

        ladvDetails.DataRows.Clear()

        ' FieldCount is converted with CInt; a count of 0 runs the loop no times and leaves the
        ' list empty. The index is padded to two digits, so lint 3 reads Type03 and Field03.
        For lint = 0 To CInt(drowCard.Item("FieldCount")) - 1
            lvalType = drowCard.Item("Type" & lint.ToString.PadLeft(2, "0"c))
            ' lvalType is an Object, so each comparison with a number is late bound; type code n
            ' selects template n + 1 (0 is text through 4 is password).
            If lvalType = 0 Then                    '-----Text
                lrowNew = New Row(1, 1, 2)
                lrowNew(0) = drowCard.Item("Field" & lint.ToString.PadLeft(2, "0"c)) & ":"
                lrowNew(1) = drowData.Item("Field" & lint.ToString.PadLeft(2, "0"c))
            ElseIf lvalType = 1 Then                '-----Note
                lrowNew = New Row(2, 2, 2)
                lrowNew(0) = drowCard.Item("Field" & lint.ToString.PadLeft(2, "0"c)) & ":"
                lrowNew(1) = drowData.Item("Field" & lint.ToString.PadLeft(2, "0"c))
            ElseIf lvalType = 2 Then                '-----Multiline
                lrowNew = New Row(3, 3, 2)
                lrowNew(0) = drowCard.Item("Field" & lint.ToString.PadLeft(2, "0"c)) & ":"
                lrowNew(1) = drowData.Item("Field" & lint.ToString.PadLeft(2, "0"c))
            ElseIf lvalType = 3 Then               '-----Url/eMail
                lrowNew = New Row(4, 4, 2)
                lrowNew(0) = drowCard.Item("Field" & lint.ToString.PadLeft(2, "0"c)) & ":"
                lrowNew(1) = drowData.Item("Field" & lint.ToString.PadLeft(2, "0"c))
            ElseIf lvalType = 4 Then               '-----Password
                ' Password rows carry a third value, the text actually shown, so the real value in
                ' cell 1 can stay hidden.
                lrowNew = New Row(5, 5, 3)
                lrowNew(0) = drowCard.Item("Field" & lint.ToString.PadLeft(2, "0"c)) & ":"
                lrowNew(1) = drowData.Item("Field" & lint.ToString.PadLeft(2, "0"c))
                ' Masks the value with one asterisk per character, so "abc" is first shown as
                ' "***".
                lrowNew(2) = "".PadLeft(lrowNew(1).ToString.Length, "*"c)
            End If
            ladvDetails.DataRows.Add(lrowNew)
        Next

    End Sub

    ''' <summary>
    ''' Dispatch goes by template name, not index, so renaming a template in the designer silently
    ''' disables its clicks. Cell 2 is the action icon in every row type.
    ''' </summary>
    Private Sub ladvDetails_CellClick(ByVal sender As Object, ByVal e As Resco.Controls.CellEventArgs) Handles ladvDetails.CellClick
        Select Case e.DataRow.Template.Name
            Case "StandardRow", "MultilineRow", "ValueRow"
                Select Case e.CellIndex
                    Case 2
                        ' An empty value gives only the disabled sound; nothing reaches the
                        ' clipboard.
                        If e.DataRow(1).ToString <> "" Then
                            OpenNETCF.Windows.Forms.Clipboard.SetClipboardText(e.DataRow(1).ToString)
                            SoundHint(SOUNDTYPE.MENUOPEN)
                        Else
                            SoundHint(SOUNDTYPE.DISABLED)
                        End If
                End Select
            Case "URLRow"
                Select Case e.CellIndex
                    Case 2
                        If e.DataRow(1).ToString <> "" Then
                            ' The value is passed as the command-line argument to iexplore.exe
                            ' through the helper, so both web addresses and mail links go to the
                            ' browser.
                            Call clsHelper.Execute("iexplore.exe", e.DataRow(1).ToString)
                        Else
                            SoundHint(SOUNDTYPE.DISABLED)
                        End If
                End Select
            Case "PasswordRow"
                Select Case e.CellIndex
                    Case 2
                        If e.DataRow(1).ToString <> "" Then
                            ' Copies the real value from cell 1, not the masked text in cell 2, so
                            ' copying works while the password is hidden.
                            OpenNETCF.Windows.Forms.Clipboard.SetClipboardText(e.DataRow(1).ToString)
                            SoundHint(SOUNDTYPE.MENUOPEN)
                        Else
                            SoundHint(SOUNDTYPE.DISABLED)
                        End If
                    ' Clicking the value toggles the shown text: if cell 2 holds the plain value
                    ' it is masked again, otherwise it is revealed. For "abc" successive clicks
                    ' give "abc", then "***", then "abc".
                    Case 1
                        If e.DataRow(2).ToString = e.DataRow(1).ToString Then
                            e.DataRow(2) = "".PadLeft(e.DataRow(1).ToString.Length, "*"c)
                        Else
                            e.DataRow(2) = e.DataRow(1).ToString
                        End If
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Footer clicks arrive with RowIndex -2; cell 0 is Back, cell 1 Help and cell 2 Lock.
    ''' </summary>
    Private Sub ladvDetails_FooterClick(ByVal sender As Object, ByVal e As Resco.Controls.CellEventArgs) Handles ladvDetails.FooterClick
        Select Case e.RowIndex
            Case -2
                Select Case e.CellIndex
                    Case 0
                        DialogResult = DialogResult.OK
                    Case 1 ' HELP
                        '------- Den Cursor ummodeln
                        Cursor.Current = Cursors.WaitCursor
                        ' The wait cursor is set before ShowHelp, and the form leaves full screen
                        ' while help is up and is maximized again after it returns.
                        SoundHint(SOUNDTYPE.MENUOPEN)
                        '------- Damit man auch mal den ganzen Screen sieht
                        Me.WindowState = FormWindowState.Normal

                        ' With SAFE on, the help toolbar gets a lock button and the help text list
                        ' gets the extra Help_cmdLock entry, keeping text entries and toolbar
                        ' buttons matched.
                        If clsSafe.SAFE Then
                            ShowHelp(Nothing, frmLogIn.limgSmall, TBARTYPE.BACKHELPLOCK, "lblHelpCaption", New String() {"Help_Details1", _
                            "Help_Details2", "Help_Details3", "Help_Details4", "Help_cmdBack", "Help_cmdHelp", "Help_cmdLock"}, False, False)
                        Else
                            ShowHelp(Nothing, frmLogIn.limgSmall, TBARTYPE.BACKHELP, "lblHelpCaption", New String() {"Help_Details1", "Help_Details2", "Help_Details3", "Help_Details4", "Help_cmdBack", "Help_cmdHelp"}, False, False)
                        End If
                        Me.WindowState = FormWindowState.Maximized
                    Case 2 ' Lock
                        ' Lock is ignored when SAFE is off, matching the cell that Load removes in
                        ' that case.
                        If clsSafe.SAFE Then
                            Lock()
                        End If
                End Select
        End Select

    End Sub

    ''' <summary>
    ''' The height to width ratio chooses the layout: 240 by 320 (ratio 1.33) and 240 by 240 (ratio
    ''' 1.0) both give portrait, 320 by 240 (ratio 0.75) gives landscape because the square test is
    ''' strict, and only ratios strictly between 0.75 and 1, such as 240 high by 300 wide, give
    ''' square.
    ''' </summary>
    Private Sub frm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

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
    ''' Uses fixed pixel sizes, not the form's actual size. Square and portrait differ only in the
    ''' panel and list height (240 against 320); landscape widens the text cells by 80 and moves the
    ''' icon from x 208 to x 288.
    ''' </summary>
    Public Sub doResize()
        Select Case swtScreen
            Case screenTypeEnum.square
                ' Panel
                pnlDetails.Bounds = New Rectangle(0, 0, 240, 240)
                ' Table
                ladvDetails.Bounds = New Rectangle(0, 0, 240, 240)
                ' Standardzeilen
                ladvDetails.Templates(1).CellTemplates(0).Bounds = New Rectangle(0, 0, 202, 16)
                ' The icon sits at x 208, just right of the 202-wide label, and 12 pixels down so
                ' it is centred beside the label and value lines.
                ladvDetails.Templates(1).CellTemplates(2).Bounds = New Rectangle(208, 12, 16, 16)
                ' MultiLineRow
                ladvDetails.Templates(2).CellTemplates(1).Bounds = New Rectangle(6, 16, 202, 32)
                ladvDetails.Templates(2).CellTemplates(2).Bounds = New Rectangle(208, 12, 16, 16)
                ' ValueRow
                ladvDetails.Templates(3).CellTemplates(0).Bounds = New Rectangle(0, 0, 208, 16)
                ladvDetails.Templates(3).CellTemplates(1).Bounds = New Rectangle(6, 16, 202, 24)
                ladvDetails.Templates(3).CellTemplates(2).Bounds = New Rectangle(208, 12, 16, 16)
                ' URL
                ladvDetails.Templates(4).CellTemplates(0).Bounds = New Rectangle(0, 0, 208, 16)
                ladvDetails.Templates(4).CellTemplates(1).Bounds = New Rectangle(6, 16, 202, 18)
                ' The URL row's value cell is only 18 high, so its icon is raised to y 8 to stay
                ' centred.
                ladvDetails.Templates(4).CellTemplates(2).Bounds = New Rectangle(208, 8, 16, 16)
                ' password
                ladvDetails.Templates(5).CellTemplates(0).Bounds = New Rectangle(0, 0, 208, 16)
                ladvDetails.Templates(5).CellTemplates(1).Bounds = New Rectangle(6, 16, 202, 24)
                ladvDetails.Templates(5).CellTemplates(2).Bounds = New Rectangle(208, 12, 16, 16)

            Case screenTypeEnum.portrait
                ' Panel
                pnlDetails.Bounds = New Rectangle(0, 0, 240, 320)
                ' Table
                ladvDetails.Bounds = New Rectangle(0, 0, 240, 320)
                ' Standardzeilen
                ladvDetails.Templates(1).CellTemplates(0).Bounds = New Rectangle(0, 0, 202, 16)
                ladvDetails.Templates(1).CellTemplates(2).Bounds = New Rectangle(208, 12, 16, 16)
                ' MultiLineRow
                ladvDetails.Templates(2).CellTemplates(1).Bounds = New Rectangle(6, 16, 202, 32)
                ladvDetails.Templates(2).CellTemplates(2).Bounds = New Rectangle(208, 12, 16, 16)
                ' ValueRow
                ladvDetails.Templates(3).CellTemplates(0).Bounds = New Rectangle(0, 0, 208, 16)
                ladvDetails.Templates(3).CellTemplates(1).Bounds = New Rectangle(6, 16, 202, 24)
                ladvDetails.Templates(3).CellTemplates(2).Bounds = New Rectangle(208, 12, 16, 16)
                ' URL
                ladvDetails.Templates(4).CellTemplates(0).Bounds = New Rectangle(0, 0, 208, 16)
                ladvDetails.Templates(4).CellTemplates(1).Bounds = New Rectangle(6, 16, 202, 18)
                ladvDetails.Templates(4).CellTemplates(2).Bounds = New Rectangle(208, 8, 16, 16)
                ' password
                ladvDetails.Templates(5).CellTemplates(0).Bounds = New Rectangle(0, 0, 208, 16)
                ladvDetails.Templates(5).CellTemplates(1).Bounds = New Rectangle(6, 16, 202, 24)
                ladvDetails.Templates(5).CellTemplates(2).Bounds = New Rectangle(208, 12, 16, 16)

            Case screenTypeEnum.landscape
                ' Panel
                pnlDetails.Bounds = New Rectangle(0, 0, 320, 240)
                ' Table
                ladvDetails.Bounds = New Rectangle(0, 0, 320, 240)
                ' Standardzeilen
                ladvDetails.Templates(1).CellTemplates(0).Bounds = New Rectangle(0, 0, 282, 16)
                ' Same layout as portrait, shifted right by 80 pixels for the wider screen.
                ladvDetails.Templates(1).CellTemplates(2).Bounds = New Rectangle(288, 12, 16, 16)
                ' MultiLineRow
                ladvDetails.Templates(2).CellTemplates(1).Bounds = New Rectangle(6, 16, 282, 32)
                ladvDetails.Templates(2).CellTemplates(2).Bounds = New Rectangle(288, 12, 16, 16)
                ' ValueRow
                ladvDetails.Templates(3).CellTemplates(0).Bounds = New Rectangle(0, 0, 288, 16)
                ladvDetails.Templates(3).CellTemplates(1).Bounds = New Rectangle(6, 16, 282, 24)
                ladvDetails.Templates(3).CellTemplates(2).Bounds = New Rectangle(288, 12, 16, 16)
                ' URL
                ladvDetails.Templates(4).CellTemplates(0).Bounds = New Rectangle(0, 0, 288, 16)
                ladvDetails.Templates(4).CellTemplates(1).Bounds = New Rectangle(6, 16, 282, 18)
                ladvDetails.Templates(4).CellTemplates(2).Bounds = New Rectangle(288, 8, 16, 16)
                ' password
                ladvDetails.Templates(5).CellTemplates(0).Bounds = New Rectangle(0, 0, 288, 16)
                ladvDetails.Templates(5).CellTemplates(1).Bounds = New Rectangle(6, 16, 282, 24)
                ladvDetails.Templates(5).CellTemplates(2).Bounds = New Rectangle(288, 12, 16, 16)
        End Select
    End Sub

#End Region

End Class
