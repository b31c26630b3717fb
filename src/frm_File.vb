' Shows a modal form for adding or editing one stored item of three kinds: a file picked from
' disk, a drawn note, or a recorded voice clip, chosen by the type combo index 0, 1 or 2. On load
' it wires the lock events, fills captions and colors, and builds the toolbar. In edit mode it
' then fills the fields from the row that clsSafe.FileLoad returns. Drawn or recorded content
' lives in the single MemoryStream stMem, which the signature form, the recorder, the player and
' the save calls all read or replace, while the Tag "1" on the action link marks that content
' already exists. Nothing is stored until the form closes, when the Closing handler checks the
' fields and calls the matching clsSafe add or edit method, cancelling the close on any failure.
Imports pocketWorks.dev.Audio
Imports Resco.Controls

Public Class frm_File

    ''' <summary>
    ''' Toolbar layout passed to modMain.FillToolBar on load; only the parameterized constructor
    ''' sets it, so a form built with the default constructor keeps the enum's default value.
    ''' </summary>
    Private ToolBarType As TBARTYPE

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Edit False opens the form for a new item; Edit True opens the stored item whose key is ID.
    ''' ID is read only in edit mode, by FileLoad and the FileEdit calls, so the empty default suits
    ''' new items. Me.New runs first so the designer controls exist before the fields are set.
    ''' </summary>
    Friend Sub New(ByVal ToolBarType As TBARTYPE, ByVal Edit As Boolean, Optional ByVal ID As String = "")
      Me.New()

      'Add any initialization after the InitializeComponent() call.
      Me.ToolBarType = ToolBarType
      bEdit = Edit
      strEditID = ID

    End Sub

    ''' <summary>
    ''' Created anew on each click of the note link and disposed once its dialog returns.
    ''' </summary>
    Private frmSignature As frm_Signature
    ''' <summary>
    ''' True when editing a stored item: it locks the type, swaps the link texts from create wording
    ''' to edit or play wording, and sends saving to the FileEdit methods instead of the add
    ''' methods.
    ''' </summary>
    Private bEdit As Boolean = False
    Private strEditID As String

    ''' <summary>
    ''' Order matters here: LoadText adds the three combo entries before LoadData sets
    ''' SelectedIndex, which needs them present. The recorder and player callbacks are attached
    ''' last.
    ''' </summary>
    Private Sub frm_File_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Cursor.Current = Cursors.WaitCursor

        ' The matching RemoveHandler calls run in the Disposed handler.
        AddHandler Locked, AddressOf LockScreen
        AddHandler UnLocked, AddressOf UnlockScreen

        LoadText()
        LoadColors()

        ' The file dialog filter comes from the shared strFileFilter setting.
        Me.dlgFile.Filter = strFileFilter

        modMain.FillToolBar(Me.tbarMain, Me.ToolBarType)
        LoadData()

        AddHandler recWave.DoneRecording, AddressOf RecorderStop_Handler
        AddHandler plrWave.DonePlaying, AddressOf PlayerStop_Handler
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Hides the whole input panel while the application is locked; any exception is swallowed.
    ''' UnlockScreen shows it again the same way.
    ''' </summary>
    Private Sub LockScreen()
        Try
            Me.pnlFile.Visible = False
        Catch oExcept As Exception

        End Try
    End Sub

    Private Sub UnlockScreen()
        Try
            Me.pnlFile.Visible = True
        Catch oExcept As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Applies the shared theme colors; the record progress bar gets a gradient running from the
    ''' menu color to the background color.
    ''' </summary>
    Private Sub LoadColors()
        Me.BackColor = wkBackColor
        Me.pnlCaption.BackColor = wkMenuColor
        Me.pnlFile.BackColor = wkBackColor
        Me.dtvFile.BackColor = wkBackColor
        Me.pgbRecord.BackColor = wkBackColor
        Me.pgbRecord.BarColor = wkMenuColor
        Me.pgbRecord.BarGradientColor = wkBackColor
    End Sub

    ''' <summary>
    ''' The entries are added in the order file, note, voice, so their indexes 0, 1 and 2 line up
    ''' with the Type column in LoadData, the cases in ItemChanged and ItemClick, and the save
    ''' branches in Closing.
    ''' </summary>
    Private Sub LoadText()
        With intLT
            Me.dtvFile.Items.Item("dtvcbxType").Label = .getMessage("dtvFilecbxType")
            Me.dtvFile.Items.Item("dtvtxtName").Label = .getMessage("dtvFiletxtName")
            Me.dtvFile.Items.Item("dtvtxtDescription").Label = .getMessage("dtvFiletxtDescription")

            CType(Me.dtvFile.Items.Item("dtvcbxType"), ItemComboBox).Add(.getMessage("dtvFilecbxType_File"))
            CType(Me.dtvFile.Items.Item("dtvcbxType"), ItemComboBox).Add(.getMessage("dtvFilecbxType_Signature"))
            CType(Me.dtvFile.Items.Item("dtvcbxType"), ItemComboBox).Add(.getMessage("dtvFilecbxType_Voice"))
        End With
    End Sub

    ''' <summary>
    ''' In edit mode the stored row decides the type, and the type combo is disabled and hidden. For
    ''' notes and voice clips the stored bytes are copied into stMem so the signature form or the
    ''' player can work on them; the stream position then sits at the end of the data. New items
    ''' start on index 0, the file type.
    ''' </summary>
    Private Sub LoadData()
        Dim rowTmp As DataRow
        Dim bArr(), bArr2() As Byte

        If bEdit Then
            Me.lblFileCaption.Text = intLT.getMessage("lblFileCaption_Edit")

            ' Tag "1" tells ItemClick and Closing that content exists, so a stored note opens for
            ' editing and a stored clip plays instead of recording.
            Me.dtvFile.Items.Item("dtvlnkAction").Tag = "1"
            Me.dtvFile.Items.Item("dtvcbxType").Enabled = False

            rowTmp = clsSafe.FileLoad(strEditID)
            Me.dtvFile.Items.Item("dtvtxtName").Text = CType(rowTmp.Item("Name"), String)
            Me.dtvFile.Items.Item("dtvtxtDescription").Text = CType(rowTmp.Item("Description"), String)

            ' The Type column is cast to Integer and used directly as the combo index; a stored 2,
            ' for example, selects the voice entry.
            CType(Me.dtvFile.Items.Item("dtvcbxType"), ItemComboBox).SelectedIndex = CType(rowTmp.Item("Type"), Integer)
            Me.dtvFile.Items.Item("dtvcbxType").Visible = False
            Me.dtvFile.Items.Item("Delimiter00").Visible = False

            ' For a stored file, the path is kept only as link text, and the link and its
            ' delimiter are hidden and disabled; saving then changes just name and description.
            Select Case rowTmp.Item("Type")
                Case 0
                    '! File
                    Me.dtvFile.Items.Item("dtvlnkAction").Text = CType(rowTmp.Item("Path"), String)
                    Me.dtvFile.Items.Item("dtvlnkAction").Visible = False
                    Me.dtvFile.Items.Item("Delimiter01").Visible = False
                    Me.dtvFile.Items.Item("dtvlnkAction").Enabled = False
                Case 1
                    '! Signature
                    bArr = CType(rowTmp.Item("FileData"), Byte())
                    stMem.Write(bArr, 0, bArr.Length)
                Case 2
                    '! Voice
                    Me.dtvFile.Items.Item("dtvlnkAction").TextForeColor = Color.Green
                    bArr2 = CType(rowTmp.Item("FileData"), Byte())
                    stMem.Write(bArr2, 0, bArr2.Length)
            End Select
            Me.dtvFile.Items.Item("dtvtxtName").SetFocus()
        Else
            Me.lblFileCaption.Text = intLT.getMessage("lblFileCaption_New")
            CType(Me.dtvFile.Items.Item("dtvcbxType"), ItemComboBox).SelectedIndex = 0
        End If
    End Sub

#Region "Toolbar"
    ''' <summary>
    ''' Buttons are told apart by image index: 5 cancels, 6 confirms, 0 shows help, 2 locks. Setting
    ''' DialogResult on this modal form closes it and runs the Closing handler, where any result
    ''' other than Cancel triggers the checks and the save.
    ''' </summary>
    Private Sub tbarMain_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbarMain.ButtonClick
        Select Case e.Button.ImageIndex
            Case 5
                Me.DialogResult = DialogResult.Cancel
            Case 6
                Me.DialogResult = DialogResult.OK
            Case 0
                Cursor.Current = Cursors.WaitCursor
                modMain.SoundHint(SOUNDTYPE.MENUOPEN)

                ' With clsSafe.SAFE set, the help form gets the toolbar with the lock button plus
                ' the extra key Help_cmdLock.
                If clsSafe.SAFE Then
                    modMain.ShowHelp(Nothing, frmLogIn.limgSmall, TBARTYPE.CANCELOKHELPLOCK, _
                                     "lblHelpCaption", _
                                        New String() {"Help_File1", "Help_File2", _
                                    "Help_File3", "Help_File4", "Help_File5", _
                                    "Help_File6", "Help_File7", "Help_cmdCancel", _
                                     "Help_cmdOK", "Help_cmdHelp", "Help_cmdLock"}, False, False)
                Else
                    modMain.ShowHelp(Nothing, frmLogIn.limgSmall, TBARTYPE.CANCELOKHELP, _
                                     "lblHelpCaption", _
                                        New String() {"Help_File1", "Help_File2", _
                                    "Help_File3", "Help_File4", "Help_File5", _
                                    "Help_File6", "Help_File7", "Help_cmdCancel", _
                                     "Help_cmdOK", "Help_cmdHelp"}, False, False)
                End If


                ' Resets the pushed state of the toolbar button at position 2 once the help call
                ' returns.
                Me.tbarMain.Buttons(2).Pushed = False
            Case 2
                modMain.Lock()
        End Select
    End Sub
#End Region

#Region "DetailView"
    ''' <summary>
    ''' A text box gaining focus raises the soft input panel, and sipMain_EnabledChanged then
    ''' shrinks the detail view.
    ''' </summary>
    Private Sub dtvFile_ItemGotFocus(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvFile.ItemGotFocus
        If TypeOf e.item Is Resco.Controls.ItemTextBox Then
            If Not Me.sipMain.Enabled Then Me.sipMain.Enabled = True
        End If

    End Sub

    Private Sub dtvFile_ItemLostFocus(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvFile.ItemLostFocus
    End Sub

    ''' <summary>
    ''' Runs for every item change. A text box holding exactly one character gets it upper-cased, so
    ''' the first letter typed into an empty field is capitalized and later characters are left
    ''' alone.
    ''' </summary>
    Private Sub dtvFile_ItemChanged(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvFile.ItemChanged
        If TypeOf e.item Is Resco.Controls.ItemTextBox Then
            If e.item.Text.Length = 1 Then e.item.Text = e.item.Text.ToUpper
        End If
        ' A type change rewrites the action link and, for new items, proposes a name; the view
        ' stays hidden during the rewrite and is shown again afterwards.
        Select Case e.Name
            Case "dtvcbxType"
                Me.dtvFile.Visible = False
                Select Case CType(e.item, Resco.Controls.ItemComboBox).SelectedIndex
                    Case 0
                        '! File
                        Me.dtvFile.Items.Item("dtvlnkAction").Label = intLT.getMessage("dtvFilelnkAction_File")
                        If Not bEdit Then
                            Me.dtvFile.Items.Item("dtvlnkAction").Text = intLT.getMessage("dtvFilelnkAction_File_Choose")
                            Me.dtvFile.Items.Item("dtvtxtName").Text = intLT.getMessage("dtvFiletxtName_Text_File")
                            ' Selecting the whole proposed name lets the first keystroke replace
                            ' it.
                            CType(Me.dtvFile.Items.Item("dtvtxtName"), ItemTextBox).SelectionStart = 0
                            CType(Me.dtvFile.Items.Item("dtvtxtName"), ItemTextBox).SelectionLength = CType(Me.dtvFile.Items.Item("dtvtxtName"), ItemTextBox).Text.Length
                        End If
                    Case 1
                        '! Signature
                        Me.dtvFile.Items.Item("dtvlnkAction").Label = intLT.getMessage("dtvFilelnkAction_Note")
                        If Not bEdit Then
                            ' The default note name is the localized word, " - ", then the current
                            ' time as two-digit year, month and day, a dash, and 24-hour hours,
                            ' minutes and seconds, so names from separate saves differ down to the
                            ' second.
                            Me.dtvFile.Items.Item("dtvtxtName").Text = intLT.getMessage("dtvFiletxtName_Text_Note") & _
                                        " - " & Format(Date.Now, "yyMMdd-HHmmss")
                            Me.dtvFile.Items.Item("dtvlnkAction").Text = intLT.getMessage("dtvFilelnkAction_Note_Enter")
                            CType(Me.dtvFile.Items.Item("dtvtxtName"), ItemTextBox).SelectionStart = 0
                            CType(Me.dtvFile.Items.Item("dtvtxtName"), ItemTextBox).SelectionLength = CType(Me.dtvFile.Items.Item("dtvtxtName"), ItemTextBox).Text.Length
                        Else
                            Me.dtvFile.Items.Item("dtvlnkAction").Text = intLT.getMessage("dtvFilelnkAction_Note_Edit")
                        End If
                    Case 2
                        '! Voice
                        Me.dtvFile.Items.Item("dtvlnkAction").Label = intLT.getMessage("dtvFilelnkAction_Note")

                        ' The voice link defaults to the record prompt; in edit mode it is
                        ' overwritten with the play prompt because a stored clip exists.
                        Me.dtvFile.Items.Item("dtvlnkAction").Text = intLT.getMessage("dtvFilelnkAction_Note_Record")
                        If Not bEdit Then
                            Me.dtvFile.Items.Item("dtvtxtName").Text = intLT.getMessage("dtvFiletxtName_Text_Wave") & _
                                        " - " & Format(Date.Now, "yyMMdd-HHmmss")
                            CType(Me.dtvFile.Items.Item("dtvtxtName"), ItemTextBox).SelectionStart = 0
                            CType(Me.dtvFile.Items.Item("dtvtxtName"), ItemTextBox).SelectionLength = CType(Me.dtvFile.Items.Item("dtvtxtName"), ItemTextBox).Text.Length
                        Else
                            Me.dtvFile.Items.Item("dtvlnkAction").Text = intLT.getMessage("dtvFilelnkAction_Note_Play")
                        End If
                End Select
                Me.dtvFile.Visible = True
        End Select
    End Sub

    ''' <summary>
    ''' The action link does a different job per type: for a file it picks a path, for a note it
    ''' opens the signature form, and for voice it toggles recording or playback.
    ''' </summary>
    Private Sub dtvFile_ItemClick(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvFile.ItemClick
        Select Case e.Name
            Case "dtvlnkAction"
                Select Case CType(Me.dtvFile.Items.Item("dtvcbxType"), Resco.Controls.ItemComboBox).SelectedIndex
                    Case 0
                        '! File
                        '..File Dialog
                        If Me.dlgFile.ShowDialog = DialogResult.OK Then
                            ' Forward slashes become backslashes first so the split below finds
                            ' the last path part; a path ending in \Docs\plan.txt, for example,
                            ' yields the name plan.txt. Once a file is picked, the type is locked.
                            Me.dlgFile.FileName = Me.dlgFile.FileName.Replace("/", "\")
                            Me.dtvFile.Items.Item("dtvlnkAction").Text = Me.dlgFile.FileName
                            Dim strTmp() As String = Me.dlgFile.FileName.Split("\"c)
                            Me.dtvFile.Items.Item("dtvtxtName").Text = strTmp(strTmp.Length - 1)
                            Me.dtvFile.Items.Item("dtvcbxType").Enabled = False

                        End If
                    Case 1
                        '! Signature
                        '..Signature
                        If Me.dtvFile.Items.Item("dtvlnkAction").Tag = "1" Then
                            If clsSafe.SAFE Then
                                Me.frmSignature = New frm_Signature(TBARTYPE.CANCELOKHELPLOCK, True, False)
                            Else
                                Me.frmSignature = New frm_Signature(TBARTYPE.CANCELOKHELP, True, False)
                            End If
                            Me.frmSignature.stMem = stMem
                        Else
                            If clsSafe.SAFE Then
                                Me.frmSignature = New frm_Signature(TBARTYPE.CANCELOKHELPLOCK, False, False)
                            Else
                                Me.frmSignature = New frm_Signature(TBARTYPE.CANCELOKHELP, False, False)
                            End If
                        End If

                        ' Only on OK is stMem replaced by the form's stream and the note marked as
                        ' existing. A cancelled drawing leaves stMem and Tag as they were, and the
                        ' form is disposed either way.
                        If Me.frmSignature.ShowDialog = DialogResult.OK Then
                            stMem = Me.frmSignature.stMem
                            Me.dtvFile.Items.Item("dtvlnkAction").Tag = "1"
                            Me.dtvFile.Items.Item("dtvlnkAction").Text = intLT.getMessage("dtvFilelnkAction_Note_Edit")
                            Me.dtvFile.Items.Item("dtvcbxType").Enabled = False
                        End If
                        Me.frmSignature.Dispose()
                    Case 2
                        '! Voice
                        '..Record
                        Me.dtvFile.Items.Item("dtvcbxType").Enabled = False

                        ' With a clip present, the link toggles playback. A click during playback
                        ' stops it; otherwise the link turns red with the stop text and stMem is
                        ' played. DoEvents gives the wait cursor a chance to appear before
                        ' playback starts.
                        If Me.dtvFile.Items.Item("dtvlnkAction").Tag = "1" Then
                            If plrWave.Playing Then
                                plrWave.Stop()
                            Else
                                Cursor.Current = Cursors.WaitCursor
                                Application.DoEvents()
                                Me.dtvFile.Items.Item("dtvlnkAction").Text = intLT.getMessage("dtvFilelnkAction_Note_Stop")
                                Me.dtvFile.Items.Item("dtvlnkAction").TextForeColor = Color.Red
                                plrWave.PlayMem(stMem)
                                Cursor.Current = Cursors.Default
                            End If
                        Else
                            ' Without a clip, the link toggles recording. Starting plays a sound
                            ' hint and grows Delimiter01 to 20 to make room for the progress bar.
                            ' It then starts a one-second timer and lets RecordFor write into
                            ' stMem with 60 as its length argument. A second click calls Stop.
                            If Not recWave.Recording Then
                                modMain.SoundHint(SOUNDTYPE.RECBEGIN)
                                Me.dtvFile.Items.Item("dtvlnkAction").Text = intLT.getMessage("dtvFilelnkAction_Note_Stop")
                                Me.dtvFile.Items.Item("dtvlnkAction").TextForeColor = Color.Red
                                Me.dtvFile.Items.Item("Delimiter01").LabelHeight = 20
                                Me.pgbRecord.Visible = True
                                tmrProgress.Interval = 1000
                                AddHandler tmrProgress.Tick, AddressOf Progress_Handler

                                tmrProgress.Enabled = True

                                recWave.RecordFor(stMem, 60, pocketWorks.dev.Audio.SoundFormats.PCM8_W08_K08)
                            Else
                                recWave.Stop()
                            End If
                        End If
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Advances the recording progress bar one step per timer tick, once a second while tmrProgress
    ''' runs.
    ''' </summary>
    Private Sub Progress_Handler(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.pgbRecord.Value += 1
    End Sub

    ''' <summary>
    ''' Called when the recorder reports it is done. It restores the green play text, shrinks
    ''' Delimiter01 back to 8, stops the timer and hides the bar. It also sets Tag "1", so later
    ''' clicks play the clip and Closing accepts the voice item.
    ''' </summary>
    Private Sub RecorderStop_Handler()
        modMain.SoundHint(SOUNDTYPE.RECEND)
        Me.dtvFile.Items.Item("dtvlnkAction").Text = intLT.getMessage("dtvFilelnkAction_Note_Play")
        Me.dtvFile.Items.Item("dtvlnkAction").TextForeColor = Color.Green
        Me.dtvFile.Items.Item("Delimiter01").LabelHeight = 8
        Me.tmrProgress.Enabled = False
        Me.pgbRecord.Visible = False
        Me.dtvFile.Items.Item("dtvlnkAction").Tag = "1"
    End Sub

    ''' <summary>
    ''' Only resets the link text and color; the parameter list matches the player's DonePlaying
    ''' event.
    ''' </summary>
    Private Sub PlayerStop_Handler(ByVal sender As Object, ByVal wParam As IntPtr, ByVal lParam As IntPtr)
        Me.dtvFile.Items.Item("dtvlnkAction").Text = intLT.getMessage("dtvFilelnkAction_Note_Play")
        Me.dtvFile.Items.Item("dtvlnkAction").TextForeColor = Color.Green
    End Sub
#End Region

    ''' <summary>
    ''' The recorder and player both work on stMem; the timer only drives pgbRecord.
    ''' </summary>
    Private recWave As New Recorder
    Private plrWave As New Player
    Private tmrProgress As New System.Windows.Forms.Timer
    ''' <summary>
    ''' Holds the note or voice data for the whole life of the form: filled by LoadData, replaced by
    ''' the signature form, written by the recorder, read by the player and rewound before saving.
    ''' </summary>
    Private stMem As New System.IO.MemoryStream

#Region "Form"
    Private Sub frm_File_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' The lock events are Shared: a window that is gone lets go of them.
        RemoveHandler Locked, AddressOf LockScreen
        RemoveHandler UnLocked, AddressOf UnlockScreen
    End Sub

    ''' <summary>
    ''' Steps run in a fixed order. Playback is stopped silently. An active recording is stopped and
    ''' the close refused, so the user must close again. A locked application refuses any close with
    ''' a sound. Only then, and unless the result is Cancel, are the fields checked and the item
    ''' saved; each failure shows a message and sets e.Cancel so the form stays open with its input.
    ''' </summary>
    Private Sub frm_File_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If plrWave.Playing Then plrWave.Stop()

        If recWave.Recording Then
            recWave.Stop()
            e.Cancel = True
            Exit Sub
        End If

        If clsSafe.LOCKED Then
            modMain.SoundHint(SOUNDTYPE.DISABLED)
            e.Cancel = True
        Else
            If Me.DialogResult <> Windows.Forms.DialogResult.Cancel Then
                '! File Name fehlt
                If Me.dtvFile.Items.Item("dtvtxtName").Text = "" Then
                    MessageBox.Show(intLT.getMessage("msgInf_NoItemName"), intLT.getMessage("msgCapt_Notice"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    Me.dtvFile.Items.Item("dtvtxtName").SetFocus()
                    e.Cancel = True
                    Exit Sub
                End If

                Select Case CType(Me.dtvFile.Items.Item("dtvcbxType"), ItemComboBox).SelectedIndex
                    Case 0
                        '! File
                        If bEdit Then
                            Cursor.Current = Cursors.WaitCursor
                            If Not clsSafe.FileEditFile(strEditID, Me.dtvFile.Items.Item("dtvtxtName").Text, Me.dtvFile.Items.Item("dtvtxtDescription").Text) Then
                                Cursor.Current = Cursors.Default
                                MessageBox.Show(intLT.getMessage("msgErr_TryAgain"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                e.Cancel = True
                            End If
                            Exit Sub
                        Else
                            ' With no path picked there is nothing to add.
                            If Me.dlgFile.FileName = "" Then
                                MessageBox.Show(intLT.getMessage("msgInf_NoFileSelected"), intLT.getMessage("msgCapt_Notice"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                                Me.dtvFile.Items.Item("dtvlnkAction").SetFocus()
                                e.Cancel = True
                                Exit Sub
                            End If

                            '..Check Filesize
                            Dim fiFile As New System.IO.FileInfo(Me.dlgFile.FileName)
                            ' This only warns, and saving continues. With 64 MB of free physical
                            ' memory, for example, any file over 32 MB draws the notice.
                            If fiFile.Length > (OpenNETCF.Win32.Core.GlobalMemoryStatus().AvailablePhysical / 2) Then
                                MessageBox.Show(intLT.getMessage("msgInf_LargeFile"), intLT.getMessage("msgCapt_Notice"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                            End If
                            fiFile = Nothing

                            ' Yes passes True as the last FileAddFile argument and No passes
                            ' False; Cancel keeps the form open. Yes hands over the dialog's path
                            ' and No hands over the link text, which ItemClick set to that same
                            ' path.
                            Select Case MessageBox.Show(intLT.getMessage("msgQ_DeleteOriginalFile"), intLT.getMessage("msgCapt_Question"), MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                                Case Windows.Forms.DialogResult.Cancel
                                    '..Cancel
                                    e.Cancel = True
                                    Exit Sub
                                Case Windows.Forms.DialogResult.Yes
                                    '..Move
                                    Cursor.Current = Cursors.WaitCursor
                                    If Not clsSafe.FileAddFile(Me.dtvFile.Items.Item("dtvtxtName").Text, Me.dtvFile.Items.Item("dtvtxtDescription").Text, Me.dlgFile.FileName, True) Then
                                        Cursor.Current = Cursors.Default
                                        MessageBox.Show(intLT.getMessage("msgErr_TryAgain"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                        e.Cancel = True
                                        Exit Sub
                                    End If
                                Case Windows.Forms.DialogResult.No
                                    '..Copy
                                    Cursor.Current = Cursors.WaitCursor
                                    If Not clsSafe.FileAddFile(Me.dtvFile.Items.Item("dtvtxtName").Text, Me.dtvFile.Items.Item("dtvtxtDescription").Text, Me.dtvFile.Items.Item("dtvlnkAction").Text, False) Then
                                        Cursor.Current = Cursors.Default
                                        MessageBox.Show(intLT.getMessage("msgErr_TryAgain"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                        e.Cancel = True
                                        Exit Sub
                                    End If
                            End Select
                        End If
                    Case 1
                        '! Note

                        stMem.Position = 0
                        ' An edited note is saved with FileEditNote even when unchanged, since
                        ' stMem then still holds the loaded bytes.
                        If bEdit Then
                            Cursor.Current = Cursors.WaitCursor

                            If Not clsSafe.FileEditNote(strEditID, Me.dtvFile.Items.Item("dtvtxtName").Text, Me.dtvFile.Items.Item("dtvtxtDescription").Text, stMem) Then
                                Cursor.Current = Cursors.Default
                                MessageBox.Show(intLT.getMessage("msgErr_TryAgain"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                e.Cancel = True
                            End If
                            Exit Sub
                        Else
                            ' A new note needs Tag "1", which only an OK from the signature form
                            ' sets.
                            If Not Me.dtvFile.Items.Item("dtvlnkAction").Tag = "1" Then
                                MessageBox.Show(intLT.getMessage("msgInf_NoNoteTaken"), intLT.getMessage("msgCapt_Notice"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                                Me.dtvFile.Items.Item("dtvlnkAction").SetFocus()
                                e.Cancel = True
                                Exit Sub
                            End If

                            Cursor.Current = Cursors.WaitCursor
                            If Not clsSafe.FileAddNote(Me.dtvFile.Items.Item("dtvtxtName").Text, _
                                                        Me.dtvFile.Items.Item("dtvtxtDescription").Text, cls_SafeDB.FILETYPE.NOTE, stMem) Then
                                Cursor.Current = Cursors.Default
                                MessageBox.Show(intLT.getMessage("msgErr_TryAgain"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                e.Cancel = True
                                Exit Sub
                            End If

                        End If



                    Case 2
                        '! Wave

                        stMem.Position = 0
                        If bEdit Then
                            Cursor.Current = Cursors.WaitCursor

                            If Not clsSafe.FileEditNote(strEditID, Me.dtvFile.Items.Item("dtvtxtName").Text, Me.dtvFile.Items.Item("dtvtxtDescription").Text, stMem) Then
                                Cursor.Current = Cursors.Default
                                MessageBox.Show(intLT.getMessage("msgErr_TryAgain"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                e.Cancel = True
                            End If
                            Exit Sub
                        Else

                            If Not Me.dtvFile.Items.Item("dtvlnkAction").Tag = "1" Then
                                MessageBox.Show(intLT.getMessage("msgInf_NothingRecorded"), intLT.getMessage("msgCapt_Notice"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                                Me.dtvFile.Items.Item("dtvlnkAction").SetFocus()
                                e.Cancel = True
                                Exit Sub
                            End If

                            Cursor.Current = Cursors.WaitCursor
                            If Not clsSafe.FileAddNote(Me.dtvFile.Items.Item("dtvtxtName").Text, _
                                                        Me.dtvFile.Items.Item("dtvtxtDescription").Text, cls_SafeDB.FILETYPE.WAVE, stMem) Then
                                Cursor.Current = Cursors.Default
                                MessageBox.Show(intLT.getMessage("msgErr_TryAgain"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                e.Cancel = True
                                Exit Sub
                            End If

                        End If
                End Select
                Cursor.Current = Cursors.Default
            End If
            ' Reached for Cancel and for new items saved without error; the edit branches return
            ' earlier.
            If Me.sipMain.Enabled Then Me.sipMain.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Classifies the shape by height over width. A ratio strictly between 0.75 and 1 is square, 1
    ''' or more is portrait, and 0.75 or less is landscape. For example, 240 wide by 320 high gives
    ''' 1.33, portrait; 320 by 240 gives exactly 0.75, landscape; 240 wide by 200 high gives 0.83,
    ''' square.
    ''' </summary>
    Private Sub frm_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Resize
        If (Me.Height / Me.Width > 0.75) And (Me.Height / Me.Width < 1) Then
            swtScreen = screenTypeEnum.square
            doResize()
        ElseIf (Me.Height / Me.Width >= 1) Then
            swtScreen = screenTypeEnum.portrait
            doResize()
        Else
            swtScreen = screenTypeEnum.landscape
            doResize()
        End If
    End Sub

    ''' <summary>
    ''' Applies fixed pixel layouts per shape. Square and landscape also pick the detail view height
    ''' from the soft input panel state, as sipMain_EnabledChanged does, while portrait always uses
    ''' 152 here.
    ''' </summary>
    Public Sub doResize()
        Select Case swtScreen
            Case screenTypeEnum.square
                Me.pnlFile.Bounds = New Rectangle(0, 0, 240, 188)
                Me.pnlCaption.Bounds = New Rectangle(0, 2, 240, 32)
                Me.lblFileCaption.Bounds = New Rectangle(2, 8, 236, 20)
                Me.dtvFile.Bounds = New Rectangle(0, 36, 240, 152)
                Me.pgbRecord.Bounds = New Rectangle(7, 78, 226, 18)

                If Me.sipMain.Enabled Then
                    Me.dtvFile.Bounds = New Rectangle(0, 36, 240, 70)
                Else
                    Me.dtvFile.Bounds = New Rectangle(0, 36, 240, 152)
                End If
            Case screenTypeEnum.portrait
                Me.pnlFile.Bounds = New Rectangle(0, 0, 240, 268)
                Me.pnlCaption.Bounds = New Rectangle(0, 2, 240, 32)
                Me.lblFileCaption.Bounds = New Rectangle(2, 8, 236, 20)
                Me.dtvFile.Bounds = New Rectangle(0, 36, 240, 152)
                Me.pgbRecord.Bounds = New Rectangle(7, 78, 226, 18)

            Case screenTypeEnum.landscape
                Me.pnlFile.Bounds = New Rectangle(0, 0, 320, 188)
                Me.pnlCaption.Bounds = New Rectangle(0, 2, 320, 32)
                Me.lblFileCaption.Bounds = New Rectangle(2, 8, 320, 20)

                Me.dtvFile.Bounds = New Rectangle(0, 36, 320, 70)
                Me.pgbRecord.Bounds = New Rectangle(7, 78, 306, 18)

                If Me.sipMain.Enabled Then
                    Me.dtvFile.Bounds = New Rectangle(0, 36, 320, 70)
                Else
                    Me.dtvFile.Bounds = New Rectangle(0, 36, 320, 152)
                End If
        End Select
    End Sub

#End Region

#Region "SIP"
    ''' <summary>
    ''' Resizes only the detail view when the soft input panel shows or hides. Shown and hidden
    ''' heights are 70 and 152 for square and landscape, and 152 and 234 for portrait. Exceptions
    ''' are ignored.
    ''' </summary>
    Private Sub sipMain_EnabledChanged(ByVal sender As Object, ByVal e As EventArgs) Handles sipMain.EnabledChanged
        Try
            Select Case swtScreen
                Case screenTypeEnum.square
                    If Me.sipMain.Enabled Then
                        Me.dtvFile.Bounds = New Rectangle(0, 36, 240, 70)
                    Else
                        Me.dtvFile.Bounds = New Rectangle(0, 36, 240, 152)
                    End If

                Case screenTypeEnum.portrait
                    If Me.sipMain.Enabled Then
                        Me.dtvFile.Bounds = New Rectangle(0, 36, 240, 152)
                    Else
                        Me.dtvFile.Bounds = New Rectangle(0, 36, 240, 234)
                    End If

                Case screenTypeEnum.landscape
                    If Me.sipMain.Enabled Then
                        Me.dtvFile.Bounds = New Rectangle(0, 36, 320, 70)
                    Else
                        Me.dtvFile.Bounds = New Rectangle(0, 36, 320, 152)
                    End If
            End Select
        Catch oExcept As Exception

        End Try
    End Sub
#End Region

End Class
