Imports Resco.Controls

Partial Public Class frm_TANList

#Region "region: global variables"

    ''' <summary>
    ''' Chooses the form's toolbar buttons. ShowHelp gets a fixed type instead.
    ''' </summary>
    Private ToolBarType As TBARTYPE
    ''' <summary>
    ''' False creates a new list in Closing, and True updates the list whose ID is in strEditID.
    ''' </summary>
    Private bEdit As Boolean = False
    ''' <summary>
    ''' The GUID of the list being edited. For a new list it stays "", and it is passed on unchanged
    ''' to frm_TANItems.
    ''' </summary>
    Private strEditID As String = ""

    ' The TANs of the list. Their RowStates (Added, Modified) tell TANEditList what to write,
    ' so AcceptChanges is never called on this table.
    Private dtblTANs As DataTable
    ''' <summary>
    ''' Only set while the TAN entry dialog is open. It is disposed right after its result is read.
    ''' </summary>
    Private frmTANItems As frm_TANItems

#End Region

#Region "region: constructor"

    ''' <summary>
    ''' The designer's constructor.
    ''' </summary>
    Public Sub New()

        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Edit False with "" makes a new list; Edit True edits the list with this GUID.
    ''' </summary>
    Friend Sub New(ByVal ToolBarType As TBARTYPE, ByVal Edit As Boolean, ByVal ListGUID As String)
        ' Runs InitializeComponent first, so the controls exist before the fields are set.
        Me.New()

        Me.ToolBarType = ToolBarType
        bEdit = Edit
        strEditID = ListGUID

    End Sub

#End Region

#Region "region: load and setup data"

    ''' <summary>
    ''' LoadData reads bEdit and strEditID and builds dtblTANs, which every later step needs. It
    ''' must run before anything counts or edits the TANs.
    ''' </summary>
    Private Sub frm_TANList_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Cursor.Current = Cursors.WaitCursor

        AddHandler Locked, AddressOf LockScreen
        AddHandler UnLocked, AddressOf UnlockScreen

        Call LoadText()
        Call LoadColors()
        Call FillToolBar(tbarMain, ToolBarType)
        Call LoadData()

        ' Focusing the name field together with the selection made in LoadData means typing
        ' replaces the default name.
        Call dtvTANList.Items("dtvtxtName").SetFocus()

        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Hides the whole panel while locked. Any exception is swallowed.
    ''' </summary>
    Private Sub LockScreen()
        Try
            pnlTANList.Visible = False
        Catch ex As Exception

        End Try
    End Sub

    Private Sub UnlockScreen()
        Try
            pnlTANList.Visible = True
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Applies the shared theme colours.
    ''' </summary>
    Private Sub LoadColors()
        Me.BackColor = wkBackColor
        pnlCaption.BackColor = wkMenuColor
        pnlTANList.BackColor = wkBackColor
        dtvTANList.BackColor = wkBackColor
    End Sub

    ''' <summary>
    ''' The check box gets both a label and its own text. The TAN link gets only a label here,
    ''' because ShowTANCount writes its text.
    ''' </summary>
    Private Sub LoadText()
        With intLT
            dtvTANList.Items("dtvtxtName").Label = .getMessage("dtvTANListtxtName")
            dtvTANList.Items("dtvtxtListID").Label = .getMessage("dtvTANListtxtListID")
            dtvTANList.Items("dtvtxtAccount").Label = .getMessage("dtvTANListtxtAccount")
            dtvTANList.Items("dtvchkiTAN").Label = .getMessage("dtvTANListchkiTAN")
            dtvTANList.Items("dtvchkiTAN").Text = .getMessage("dtvTANListchkiTAN_Text")
            dtvTANList.Items("dtvlnkTANs").Label = .getMessage("dtvTANListlnkTANs")
        End With
    End Sub

    Private Sub LoadData()

        ' A new list gets a default name and an empty TAN table. An existing list is read through
        ' clsSafe.
        If bEdit = False Then
            lblTANListCaption.Text = intLT.getMessage("lblTANListCaption_New")
            dtvTANList.Items("dtvtxtName").Text = intLT.getMessage("lblNewTANList")
            CType(dtvTANList.Items("dtvtxtName"), ItemTextBox).SelectionStart = 0
            ' Selects the whole default name, so the first keystroke replaces it.
            CType(dtvTANList.Items("dtvtxtName"), ItemTextBox).SelectionLength = dtvTANList.Items("dtvtxtName").Text.Length

            ' An empty table of the shape frm_TANItems and TANCreateList read. DBNull in
            ' UsedTime counts as unused.
            dtblTANs = New DataTable("TANItems")
            ' The column names and types must match what frm_TANItems and TANCreateList read.
            dtblTANs.Columns.Add("TANID", GetType(Integer))
            dtblTANs.Columns.Add("TAN", GetType(String))
            dtblTANs.Columns.Add("UsedFor", GetType(String))
            dtblTANs.Columns.Add("UsedTime", GetType(Date))
        Else
            lblTANListCaption.Text = intLT.getMessage("lblTANListCaption_Edit")

            ' Fetches the list's row by GUID. Its ListName, ListID, Account and Type columns fill
            ' the fields.
            Dim rowList As DataRow = clsSafe.TANGetList(strEditID)
            dtvTANList.Items("dtvtxtName").Text = rowList.Item("ListName").ToString
            dtvTANList.Items("dtvtxtListID").Text = rowList.Item("ListID").ToString
            dtvTANList.Items("dtvtxtAccount").Text = rowList.Item("Account").ToString
            ' Type holds CInt(iTAN): -1 for an iTAN list, 0 otherwise.
            CType(dtvTANList.Items("dtvchkiTAN"), ItemCheckBox).Checked = (Val(rowList.Item("Type").ToString) <> 0)

            ' Loads the list's TANs into the table that frm_TANItems edits and TANEditList writes
            ' back.
            dtblTANs = clsSafe.TANGetItems(strEditID, True)
        End If

        Call ShowTANCount()

    End Sub

    ''' <summary>
    ''' Shows Rows.Count followed by a localised word, for example "25 ...". Rows.Count counts every
    ''' row in the collection whatever its RowState.
    ''' </summary>
    Private Sub ShowTANCount()
        dtvTANList.Items("dtvlnkTANs").Text = dtblTANs.Rows.Count.ToString & " " & intLT.getMessage("dtvTANListlnkTANs_Edit")
    End Sub

#End Region

#Region "region: toolbar routines"

    Private Sub tbarMain_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbarMain.ButtonClick
        Select Case e.Button.ImageIndex
            ' Cancel: Closing writes nothing.
            Case 5
                ' CANCEL
                Me.DialogResult = Windows.Forms.DialogResult.Cancel

            ' OK: Closing validates and saves.
            Case 6
                ' OK
                Me.DialogResult = Windows.Forms.DialogResult.OK

            ' The help toolbar type is chosen from clsSafe.SAFE here, not taken from ToolBarType,
            ' and the lock button's help is added only when SAFE is True.
            Case 0
                ' HELP
                Cursor.Current = Cursors.WaitCursor
                Call SoundHint(SOUNDTYPE.MENUOPEN)

                If clsSafe.SAFE = True Then
                    ShowHelp(Nothing, frmLogIn.limgSmall, TBARTYPE.CANCELOKHELPLOCK, "lblHelpCaption", New String() {"Help_TANList1", "Help_TANList2", "Help_TANList3", "Help_cmdCancel", "Help_cmdOK", "Help_cmdHelp", "Help_cmdLock"}, False, False)
                Else
                    ShowHelp(Nothing, frmLogIn.limgSmall, TBARTYPE.CANCELOKHELP, "lblHelpCaption", New String() {"Help_TANList1", "Help_TANList2", "Help_TANList3", "Help_cmdCancel", "Help_cmdOK", "Help_cmdHelp"}, False, False)
                End If

                ' Releases the pushed state of the third toolbar button after help returns.
                tbarMain.Buttons(2).Pushed = False

            ' While locked, Closing refuses to close the form.
            Case 2
                ' LOCK
                Call Lock()

        End Select
    End Sub

#End Region

#Region "region: itemview functions"

    Private Sub dtvTANList_ItemGotFocus(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvTANList.ItemGotFocus
        ' Only text items bring up the input panel. Focusing the iTAN check box does not.
        If TypeOf e.item Is ItemTextBox Then
            If sipMain.Enabled = False Then
                sipMain.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs on every change of any text item.
    ''' </summary>
    Private Sub dtvTANList_ItemChanged(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvTANList.ItemChanged
        If TypeOf e.item Is ItemTextBox Then
            ' The first character typed is capitalised.
            If e.item.Text.Length = 1 Then
                e.item.Text = e.item.Text.ToUpper
            End If
        End If
    End Sub

    ''' <summary>
    ''' The TANs are entered in frm_TANItems' edit mode on a copy of the table, so Cancel there
    ''' leaves them as they were. Back (Retry) and OK keep the changes.
    ''' </summary>
    Private Sub dtvTANList_ItemClick(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvTANList.ItemClick
        ' Only the TAN link opens the entry dialog. Other items are ignored here.
        If e.Name = "dtvlnkTANs" Then

            Cursor.Current = Cursors.WaitCursor

            ' DataTable.Copy duplicates the rows with their RowStates. The dialog works on the
            ' copy, and dtblTANs stays untouched unless its result is accepted.
            Dim dtblWork As DataTable = dtblTANs.Copy
            ' The current, possibly unsaved, state of the check box is passed on, not the stored
            ' Type.
            Dim biTAN As Boolean = CType(dtvTANList.Items("dtvchkiTAN"), ItemCheckBox).Checked

            If clsSafe.SAFE = True Then
                ' The list name as currently typed is passed in, along with strEditID, which is ""
                ' for a new list.
                frmTANItems = New frm_TANItems(TBARTYPE.BACKHELPLOCK, dtvTANList.Items("dtvtxtName").Text, dtblWork, False, biTAN, strEditID)
            Else
                frmTANItems = New frm_TANItems(TBARTYPE.BACKHELP, dtvTANList.Items("dtvtxtName").Text, dtblWork, False, biTAN, strEditID)
            End If

            Select Case frmTANItems.ShowDialog
                Case Windows.Forms.DialogResult.OK, Windows.Forms.DialogResult.Retry
                    ' Takes the dialog's table, which keeps its RowStates for TANEditList. It is
                    ' read before the dialog is disposed.
                    dtblTANs = frmTANItems.dtblTANs
            End Select
            frmTANItems.Dispose()

            ' The count is refreshed even after Cancel, when it shows the unchanged table again.
            Call ShowTANCount()
        End If
    End Sub

#End Region

#Region "region: save list"

    ''' <summary>
    ''' Runs on disposal, so the lock handlers stay attached while the form is shown.
    ''' </summary>
    Private Sub frm_TANList_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' The lock events are Shared: a window that is gone lets go of them.
        RemoveHandler Locked, AddressOf LockScreen
        RemoveHandler UnLocked, AddressOf UnlockScreen
    End Sub

    Private Sub frm_TANList_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' A locked safe keeps the form open with a warning sound, and nothing is saved.
        If clsSafe.LOCKED = True Then
            SoundHint(SOUNDTYPE.DISABLED)
            e.Cancel = True
            Return
        End If

        ' Saves on any result other than Cancel, not only on OK.
        If Me.DialogResult <> Windows.Forms.DialogResult.Cancel Then

            ' An empty name refuses closing and puts focus back on the name field.
            If dtvTANList.Items("dtvtxtName").Text = "" Then
                MessageBox.Show(intLT.getMessage("msgInf_NoTANListName"), intLT.getMessage("msgCapt_Notice"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                e.Cancel = True
                dtvTANList.Items("dtvtxtName").SetFocus()
                Return
            End If

            Cursor.Current = Cursors.WaitCursor

            Dim bSaved As Boolean
            With dtvTANList
                If bEdit = False Then
                    ' TANCreateList returns a string, and any non-empty value counts as saved.
                    bSaved = (clsSafe.TANCreateList(.Items("dtvtxtName").Text, .Items("dtvtxtListID").Text, .Items("dtvtxtAccount").Text, CType(.Items("dtvchkiTAN"), ItemCheckBox).Checked, dtblTANs) <> "")
                Else
                    ' TANEditList reports success as a Boolean and writes rows according to their
                    ' RowState.
                    bSaved = clsSafe.TANEditList(strEditID, .Items("dtvtxtName").Text, .Items("dtvtxtListID").Text, .Items("dtvtxtAccount").Text, CType(.Items("dtvchkiTAN"), ItemCheckBox).Checked, dtblTANs)
                End If
            End With

            Cursor.Current = Cursors.Default

            ' A failed save keeps the form open with all entries still in place, so OK can be
            ' pressed again.
            If bSaved = False Then
                MessageBox.Show(intLT.getMessage("msgErr_TryAgain"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                e.Cancel = True
                dtvTANList.Items("dtvtxtName").SetFocus()
                Return
            End If

        End If

        ' Hides the input panel before returning to the caller. For a text item this also fires
        ' sipMain_EnabledChanged.
        If sipMain.Enabled = True Then
            sipMain.Enabled = False
        End If

    End Sub

#End Region

#Region "region: sizing and the input panel"

    ''' <summary>
    ''' 320x240 gives a ratio of exactly 0.75, which is landscape. A ratio of 1 or more is portrait.
    ''' </summary>
    Private Sub frm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        If (Me.Height / Me.Width > 0.75 And Me.Height / Me.Width < 1) Then
            swtScreen = screenTypeEnum.square
        ElseIf (Me.Height / Me.Width >= 1) Then
            swtScreen = screenTypeEnum.portrait
        Else
            swtScreen = screenTypeEnum.landscape
        End If
        Call doResize()
    End Sub

    ''' <summary>
    ''' The landscape item view starts at the 70-pixel height that sipMain_EnabledChanged uses while
    ''' the input panel is shown.
    ''' </summary>
    Sub doResize()

        Select Case swtScreen
            Case screenTypeEnum.square
                pnlTANList.Bounds = New Rectangle(0, 0, 240, 188)
                pnlCaption.Bounds = New Rectangle(0, 2, 240, 32)
                lblTANListCaption.Bounds = New Rectangle(2, 8, 236, 20)
                ' In the square layout the full 152-pixel height is kept here, and
                ' sipMain_EnabledChanged shrinks it when the panel appears.
                dtvTANList.Bounds = New Rectangle(0, 36, 240, 152)

            Case screenTypeEnum.portrait
                pnlTANList.Bounds = New Rectangle(0, 0, 240, 268)
                pnlCaption.Bounds = New Rectangle(0, 2, 240, 32)
                lblTANListCaption.Bounds = New Rectangle(2, 8, 236, 20)
                dtvTANList.Bounds = New Rectangle(0, 36, 240, 152)

            Case screenTypeEnum.landscape
                pnlTANList.Bounds = New Rectangle(0, 0, 320, 188)
                pnlCaption.Bounds = New Rectangle(0, 2, 320, 32)
                lblTANListCaption.Bounds = New Rectangle(2, 8, 306, 20)
                dtvTANList.Bounds = New Rectangle(0, 36, 320, 70)

        End Select

    End Sub

    ''' <summary>
    ''' Resizes the item view whenever the input panel is switched on or off, so the fields stay
    ''' above the keyboard. Square shrinks from 152 to 70, portrait from 234 to 152, and landscape
    ''' from 152 to 70. Any exception is swallowed.
    ''' </summary>
    Private Sub sipMain_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles sipMain.EnabledChanged
        Try
            Select Case swtScreen
                Case screenTypeEnum.square
                    If sipMain.Enabled = True Then
                        dtvTANList.Bounds = New Rectangle(0, 36, 240, 70)
                    Else
                        dtvTANList.Bounds = New Rectangle(0, 36, 240, 152)
                    End If

                Case screenTypeEnum.portrait
                    If sipMain.Enabled = True Then
                        dtvTANList.Bounds = New Rectangle(0, 36, 240, 152)
                    Else
                        dtvTANList.Bounds = New Rectangle(0, 36, 240, 234)
                    End If

                Case screenTypeEnum.landscape
                    If sipMain.Enabled = True Then
                        dtvTANList.Bounds = New Rectangle(0, 36, 320, 70)
                    Else
                        dtvTANList.Bounds = New Rectangle(0, 36, 320, 152)
                    End If

            End Select
        Catch ex As Exception

        End Try
    End Sub

#End Region

End Class
