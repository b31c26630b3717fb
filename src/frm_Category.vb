' A dialog form for adding a new category or editing an existing one, with a name, a description
' and a default card. The second constructor stores the toolbar type, the edit flag and the record
' id. Load then fills the labels, colours and toolbar, and either pre-fills a new name or loads
' the stored row through clsSafe.CategoryLoad. The toolbar OK and Cancel buttons only set
' DialogResult; validation and saving happen in Closing, which cancels the close on any failure so
' the user stays in the form. Resize picks a layout into swtScreen, and the input panel's enabled
' state shrinks or grows the item view within that layout.
Imports Resco.Controls
Imports Microsoft.WindowsCE.Forms
Imports System.ComponentModel

Partial Public Class frm_Category

#Region "region: global variables"

    ''' <summary>
    ''' Set by the caller and passed to FillToolBar in Load, so it must be set before the form
    ''' loads.
    ''' </summary>
    Private ToolBarType As TBARTYPE
    Private clsHelper As New int_pW_Helper

    ''' <summary>
    ''' A new picker is created on each click of the card link and disposed right after it closes.
    ''' </summary>
    Private frmChoice As frm_Choice
    ''' <summary>
    ''' Record id of the category being edited; it is empty in add mode and is used again in Closing
    ''' for ItemChangeCard and CategoryEdit.
    ''' </summary>
    Private strEditID As String = ""
    ''' <summary>
    ''' Chooses between the add path and the edit path, both in LoadData and in Closing.
    ''' </summary>
    Private bEdit As Boolean = False
    ''' <summary>
    ''' Card value as loaded in edit mode, compared in Closing to detect a card change; it stays
    ''' Nothing in add mode, where it is never read.
    ''' </summary>
    Private strCardPrevious As String

#End Region

#Region "region: constructor"

    Public Sub New()

        'DIESER AUFRUF IST FÜR DEN DESIGNER ERFORDERLICH.
        InitializeComponent()

    End Sub

    Friend Sub New(ByVal ToolBarType As TBARTYPE, ByVal Edit As Boolean, Optional ByVal RecordID As String = "")
        ' Chaining to the designer constructor makes the controls exist before the fields below
        ' are set and before Load runs.
        Me.New()

        Me.ToolBarType = ToolBarType
        strEditID = RecordID
        bEdit = Edit

    End Sub

#End Region

#Region "region: load and setup data"

    ''' <summary>
    ''' Focus goes to the name item last, after LoadData, so that in add mode the selected default
    ''' name is ready to be typed over.
    ''' </summary>
    Private Sub frm_Category_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Cursor.Current = Cursors.WaitCursor

        ' !!!what to do when a programm lock occurs
        AddHandler Locked, AddressOf LockScreen
        ' These handlers are removed in the Disposed handler, so the two pairs must stay matched.
        AddHandler UnLocked, AddressOf UnlockScreen

        '!!!load text into labels
        Call LoadText()

        ' !!!set area colors
        Call LoadColors()

        '!!!create Toolbar
        Call FillToolBar(tbarMain, ToolBarType)


        '!!!load item values
        LoadData(strEditID)

        ' !!!set focus to title
        Call dtvCategory.Items("dtvtxtName").SetFocus()

        '!!!reset cursor
        Cursor.Current = Cursors.Default

    End Sub


    Private Sub LockScreen()
        Try
            ' Hides the whole content panel while the program is locked; any exception from this
            ' is ignored.
            pnlCategory.Visible = False

        Catch ex As Exception

        End Try
    End Sub

    Private Sub UnlockScreen()
        Try
            ' Shows the content panel again when the lock ends; exceptions are ignored as in
            ' LockScreen.
            pnlCategory.Visible = True

        Catch ex As Exception

        End Try
    End Sub

    Private Sub LoadColors()

        Me.BackColor = wkBackColor
        pnlCaption.BackColor = wkMenuColor
        pnlCategory.BackColor = wkBackColor
        dtvCategory.BackColor = wkBackColor
    End Sub

    Private Sub LoadText()

        With intLT
            ' Labels come from the localized message lookup, keyed by the item name prefixed with
            ' "dtvCategory".
            dtvCategory.Items("dtvtxtName").Label = .getMessage("dtvCategorytxtName")
            dtvCategory.Items("dtvtxtDescription").Label = .getMessage("dtvCategorytxtDescription")
            dtvCategory.Items("dtvlnkCard").Label = .getMessage("dtvCategorylnkCard")
        End With

    End Sub

    Private Sub LoadData(ByVal RecordID As String)

        ' In add mode, the caption and the default name are set and the whole name is selected, so
        ' the first keystroke replaces it; the method returns before any row is read.
        If bEdit = False Then
            lblCategoryCaption.Text = intLT.getMessage("lblCategoryCaption_Add")
            dtvCategory.Items("dtvtxtName").Text = intLT.getMessage("lblNewCategory")
            CType(dtvCategory.Items("dtvtxtName"), ItemTextBox).SelectionStart = 0
            ' The selection covers the full default text, for example 0 to 12 for a 12-character
            ' default name.
            CType(dtvCategory.Items("dtvtxtName"), ItemTextBox).SelectionLength = CType(dtvCategory.Items("dtvtxtName"), ItemTextBox).Text.Length
            Return
        End If

        lblCategoryCaption.Text = intLT.getMessage("lblCategoryCaption_Edit")
        ' In edit mode the row for RecordID supplies the name, the description and the card
        ' default.
        Dim dataCategoryRow As DataRow = clsSafe.CategoryLoad(RecordID)

        With dtvCategory

            .Items("dtvtxtName").Text = CStr(dataCategoryRow.Item("Name"))
            .Items("dtvtxtDescription").Text = CStr(dataCategoryRow.Item("Description"))
            .Items("dtvlnkCard").Text = CStr(dataCategoryRow.Item("CardDefault"))

        End With

        ' Remembered separately because the link text can be changed by the picker before Closing
        ' compares them.
        strCardPrevious = CStr(dataCategoryRow.Item("CardDefault"))

    End Sub

#End Region

#Region "region: toolbar routines"

    Private Sub tbarMain_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbarMain.ButtonClick
        ' Buttons are told apart by ImageIndex, not by position: 5 is cancel, 6 is OK, 0 is help
        ' and 2 is lock.
        Select Case e.Button.ImageIndex
            Case 5
                ' CANCEL
                Me.DialogResult = Windows.Forms.DialogResult.Cancel

            Case 6
                ' OK
                Me.DialogResult = Windows.Forms.DialogResult.OK


            Case 0
                ' HELP
                Cursor.Current = Cursors.WaitCursor
                Call SoundHint(SOUNDTYPE.MENUOPEN)

                ' In safe mode the help list adds the lock-button entry and uses the toolbar type
                ' that includes lock.
                If clsSafe.SAFE = True Then
                    ShowHelp(Nothing, frmLogIn.limgSmall, TBARTYPE.CANCELOKHELPLOCK, "lblHelpCaption", New String() {"Help_Category1", "Help_Category2", "Help_Category3", "Help_cmdCancel", "Help_cmdOK", "Help_cmdHelp", "Help_cmdLock"}, False, False)
                Else
                    ShowHelp(Nothing, frmLogIn.limgSmall, TBARTYPE.CANCELOKHELP, "lblHelpCaption", New String() {"Help_Category1", "Help_Category2", "Help_Category3", "Help_cmdCancel", "Help_cmdOK", "Help_cmdHelp"}, False, False)
                End If


                ' Clears Pushed on the button at collection position 2 once help returns; this
                ' index is a position in Buttons, not an ImageIndex.
                tbarMain.Buttons(2).Pushed = False

            Case 2
                ' LOCK
                Call Lock()

        End Select
    End Sub

#End Region

#Region "region: itemview functions"

    Private Sub dtvCategory_ItemGotFocus(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvCategory.ItemGotFocus
        ' Any item getting focus enables the input panel, and its EnabledChanged handler then
        ' shrinks the item view.
        If sipMain.Enabled = False Then
            sipMain.Enabled = True
        End If
    End Sub


    Private Sub dtvCategory_ItemLostFocus(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvCategory.ItemLostFocus

    End Sub


    Private Sub dtvCategory_ItemChanged(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvCategory.ItemChanged
        ' When a text item holds exactly one character it is uppercased, so typing "a" into an
        ' empty name gives "A". Longer text is left unchanged, but deleting down to one character
        ' uppercases it again.
        If TypeOf (e.item) Is ItemTextBox Then
            If e.item.Text.Length = 1 Then
                e.item.Text = e.item.Text.ToUpper
            End If
        End If
    End Sub

    Private Sub dtvCategory_ItemClick(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvCategory.ItemClick
        ' Only the card link opens the picker; a Yes result copies the picked strID into the link,
        ' and any other result leaves it as it was.
        If e.Name = "dtvlnkCard" Then

            Cursor.Current = Cursors.WaitCursor

            If clsSafe.SAFE = True Then
                frmChoice = New frm_Choice(TBARTYPE.BACKADDHELPLOCK, frm_Choice.CHOICETYPE.Card, True)
            Else
                frmChoice = New frm_Choice(TBARTYPE.BACKADDHELP, frm_Choice.CHOICETYPE.Card, True)
            End If

            If frmChoice.ShowDialog = Windows.Forms.DialogResult.Yes Then
                dtvCategory.Items("dtvlnkCard").Text = frmChoice.strID
            End If
            frmChoice.Dispose()
        End If
    End Sub
#End Region

#Region "region: save record and restore text"

    Private Sub frm_Category_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' The lock events are Shared: a window that is gone lets go of them.
        RemoveHandler Locked, AddressOf LockScreen
        RemoveHandler UnLocked, AddressOf UnlockScreen
    End Sub

    Private Sub frm_Category_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' While the program is locked the form refuses to close at all, before any validation.
        If clsSafe.LOCKED = True Then
            SoundHint(SOUNDTYPE.DISABLED)
            e.Cancel = True
            Return
        End If

        ' The Cancel result skips validation and saving, but still reaches the input-panel hide at
        ' the end.
        If Me.DialogResult <> Windows.Forms.DialogResult.Cancel Then

            ' !!!checking not passed
            If dtvCategory.Items("dtvtxtName").Text = "" Then

                MessageBox.Show(intLT.getMessage("msgInf_NoCategoryName"), intLT.getMessage("msgCapt_Notice"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                e.Cancel = True
                dtvCategory.Items("dtvtxtName").SetFocus()
                Return
            End If

            ' An empty card asks for confirmation: OK fills in the localized standard card text,
            ' and Cancel keeps the form open.
            If dtvCategory.Items("dtvlnkCard").Text = "" Then
                Select Case MessageBox.Show(intLT.getMessage("msgInf_NoCardSelected"), intLT.getMessage("msgCapt_Question"), MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)

                    Case Windows.Forms.DialogResult.Cancel
                        e.Cancel = True
                        dtvCategory.Items("dtvtxtName").SetFocus()
                        Return

                    Case Else
                        dtvCategory.Items("dtvlnkCard").Text = intLT.getMessage("lblStandard")

                End Select

            End If

            ' !!!everything ok...add record
            Cursor.Current = Cursors.WaitCursor

            ' Add path: a failed CategoryAdd keeps the form open, and execution still falls
            ' through to the cursor reset and the panel hide below.
            If bEdit = False Then

                If clsSafe.CategoryAdd(dtvCategory.Items("dtvtxtName").Text, dtvCategory.Items("dtvtxtDescription").Text, dtvCategory.Items("dtvlnkCard").Text) = False Then
                    MessageBox.Show(intLT.getMessage("msgErr_TryAgain"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    e.Cancel = True
                    dtvCategory.Items("dtvtxtName").SetFocus()
                End If

            Else

                ' Edit path with a changed card. Yes first moves the items to the new card through
                ' ItemChangeCard and then saves the category. No saves the category without moving
                ' items. Cancel aborts without saving. The Exit Sub branches also skip the
                ' input-panel hide below.
                If dtvCategory.Items("dtvlnkCard").Text <> strCardPrevious Then

                    Select Case MessageBox.Show(intLT.getMessage("MsgQ_ChangeCards"), intLT.getMessage("MsgCapt_Question"), MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)

                        Case Windows.Forms.DialogResult.Yes
                            If clsSafe.ItemChangeCard(strEditID, dtvCategory.Items("dtvlnkCard").Text) = False Then
                                Cursor.Current = Cursors.Default
                                MessageBox.Show(intLT.getMessage("msgErr_TryAgain"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                e.Cancel = True
                                Exit Sub
                            End If
                        Case Windows.Forms.DialogResult.No
                            ' just proceed

                        Case Windows.Forms.DialogResult.Cancel
                            Cursor.Current = Cursors.Default
                            e.Cancel = True

                            Exit Sub
                    End Select

                End If

                ' Runs for an unchanged card and after Yes or No; on failure the form stays open
                ' with focus on the name.
                If clsSafe.CategoryEdit(strEditID, dtvCategory.Items("dtvtxtName").Text, dtvCategory.Items("dtvtxtDescription").Text, dtvCategory.Items("dtvlnkCard").Text) = False Then
                    MessageBox.Show(intLT.getMessage("msgErr_TryAgain"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    e.Cancel = True
                    dtvCategory.Items("dtvtxtName").SetFocus()
                End If

            End If

            Cursor.Current = Cursors.Default

        End If

        '!!!hide sip
        If sipMain.Enabled = True Then
            ' Reached by every path except the early returns and Exit Subs above, including failed
            ' saves whose close was cancelled.
            sipMain.Enabled = False
        End If

    End Sub
#End Region

#Region "region: variables for sizing and moving inputbox"
    Private Sub frm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        ' The height-to-width ratio chooses the layout: 320/240 = 1.33 gives portrait, 240/240 = 1
        ' gives portrait, and 240/320 = 0.75 gives landscape because square needs strictly more
        ' than 0.75.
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
    ''' Fixed pixel bounds for each layout, with the item view starting at 36 just below the caption
    ''' panel (2 to 34). The height of the item at index 1 is 48 in square and portrait and 32 in
    ''' landscape. The input panel's state is not checked here, so the view height stays until the
    ''' next EnabledChanged.
    ''' </summary>
    Sub doResize()

        Select Case swtScreen
            Case screenTypeEnum.square
                pnlCategory.Bounds = New Rectangle(0, 0, 240, 188)
                pnlCaption.Bounds = New Rectangle(0, 2, 240, 32)
                lblCategoryCaption.Bounds = New Rectangle(2, 8, 236, 20)
                dtvCategory.Bounds = New Rectangle(0, 36, 240, 152)
                dtvCategory.Items(1).Height = 48

            Case screenTypeEnum.portrait
                pnlCategory.Bounds = New Rectangle(0, 0, 240, 268)
                pnlCaption.Bounds = New Rectangle(0, 2, 240, 32)
                lblCategoryCaption.Bounds = New Rectangle(2, 8, 236, 20)
                dtvCategory.Bounds = New Rectangle(0, 36, 240, 152)
                dtvCategory.Items(1).Height = 48

            Case screenTypeEnum.landscape
                pnlCategory.Bounds = New Rectangle(0, 0, 320, 188)
                pnlCaption.Bounds = New Rectangle(0, 2, 320, 32)
                lblCategoryCaption.Bounds = New Rectangle(2, 8, 306, 20)
                dtvCategory.Bounds = New Rectangle(0, 36, 320, 70)
                dtvCategory.Items(1).Height = 32

        End Select

    End Sub

#End Region

#Region "region: moving inputbox away"
    Private Sub sipMain_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles sipMain.EnabledChanged

        Try

            ' View heights with the input panel on and off are: square 70 and 152, portrait 152
            ' and 234, landscape 70 and 152. Exceptions while resizing are ignored.
            Select Case swtScreen

                Case screenTypeEnum.square
                    If sipMain.Enabled = True Then
                        dtvCategory.Bounds = New Rectangle(0, 36, 240, 70)
                    Else
                        dtvCategory.Bounds = New Rectangle(0, 36, 240, 152)
                    End If

                Case screenTypeEnum.portrait
                    If sipMain.Enabled = True Then
                        dtvCategory.Bounds = New Rectangle(0, 36, 240, 152)
                    Else
                        dtvCategory.Bounds = New Rectangle(0, 36, 240, 234)
                    End If

                Case screenTypeEnum.landscape
                    If sipMain.Enabled = True Then
                        dtvCategory.Bounds = New Rectangle(0, 36, 320, 70)
                    Else
                        dtvCategory.Bounds = New Rectangle(0, 36, 320, 152)
                    End If

            End Select
        Catch ex As Exception

        End Try

    End Sub
#End Region

End Class
