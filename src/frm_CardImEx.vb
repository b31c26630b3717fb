' A dialog that imports card files from, or exports them to, either the program directory or a
' storage card. Load fills the captions, colours, toolbar, a default export name and the location
' list. ItemChanged then shows the fields for the chosen action and refills the file list through
' FillFileBox. No file work happens until the form closes: the Closing handler builds the full
' path and calls clsSettings.CardImport or CardExport unless the result is Cancel. Any failed
' check or operation cancels the close, so the dialog stays open for another try.
Option Strict On
Option Explicit On 

Imports Resco.Controls

Public Class frm_CardImEx
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Set only by the Friend constructor. When the parameterless constructor is used, it keeps the
    ''' enum's zero value and FillToolBar receives that.
    ''' </summary>
    Dim ToolBarType As TBARTYPE
    ''' <summary>
    ''' Helper instance used both to find the storage cards at load and to list the card files in a
    ''' folder.
    ''' </summary>
    Dim clsHelper As New int_pW_Helper

    ' Toolbar image indexes of FillToolBar
    Private Enum TBAR
        Help = 0
        Lock = 2
        Cancel = 5
        OK = 6
    End Enum

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Chaining to New runs InitializeComponent first, so the controls exist before the toolbar
    ''' type is stored.
    ''' </summary>
    Friend Sub New(ByVal ToolBarType As TBARTYPE)
        Me.New()
        Me.ToolBarType = ToolBarType
    End Sub

    Private Sub frm_CardImEx_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        'Sprachdatei Laden
        If clsSafe IsNot Nothing Then
            ' The lock handlers are attached only when clsSafe exists, so without it the panel is
            ' never hidden by these events.
            AddHandler Locked, AddressOf LockScreen
            AddHandler UnLocked, AddressOf UnlockScreen
        End If
        LoadText()
        LoadColors()

        'Toolbar erstellen
        FillToolBar(tbarMain, ToolBarType)

        'Dateiname default setzen
        dtvCardImEx.Items.Item("dtvtxtFileName").Text = Format(Date.Now, "yyyyMMdd") & "-Cards"

        'Programmverzeichnis eintragen
        CType(dtvCardImEx.Items.Item("dtvcbxLocation"), ItemComboBox).Add(intLT.getMessage("lblProgramDir"))

        'Verzeichnisse auslesen und eintragen
        Dim storageCards() As String = clsHelper.FindStorageCards(True)
        ' The location combo keeps a fixed layout: index 0 is the program directory, and indexes 1
        ' and up are the storage cards in the order the helper returned them. ItemChanged and
        ' Closing both rely on this layout.
        For Each card As String In storageCards
            CType(dtvCardImEx.Items.Item("dtvcbxLocation"), ItemComboBox).Add(card)
        Next

        'Default-Ansicht
        CType(dtvCardImEx.Items.Item("dtvcbxLocation"), ItemComboBox).SelectedIndex = 0
        ' Index 0 means Import because LoadText added Import before Export.
        CType(dtvCardImEx.Items.Item("dtvcbxAction"), ItemComboBox).SelectedIndex = 0

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Any exception from hiding the panel is swallowed, so it never propagates back into the code
    ''' that raised the Locked event.
    ''' </summary>
    Private Sub LockScreen()
        Try
            pnlCardImEx.Visible = False
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors LockScreen and shows the panel again when UnLocked is raised, again swallowing any
    ''' exception.
    ''' </summary>
    Private Sub UnlockScreen()
        Try
            pnlCardImEx.Visible = True
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The colours come from shared values, so every form using wkBackColor and wkMenuColor looks
    ''' the same.
    ''' </summary>
    Private Sub LoadColors()
        Me.BackColor = wkBackColor
        pnlCaption.BackColor = wkMenuColor
        pnlCardImEx.BackColor = wkBackColor
        dtvCardImEx.BackColor = wkBackColor
    End Sub

    ''' <summary>
    ''' Besides setting labels, this fills the action combo. The order of the two Add calls fixes
    ''' the indexes the rest of the form tests: 0 for Import, 1 for Export.
    ''' </summary>
    Private Sub LoadText()
        With intLT
            'Captions
            lblCardImExCaption.Text = .getMessage("lblCardImExCaption")

            'dtvÜbersicht
            dtvCardImEx.Items("dtvcbxAction").Label = .getMessage("dtvCardImExcbxAction")
            ' Load runs this only once per form, so the two action entries are not duplicated.
            CType(dtvCardImEx.Items("dtvcbxAction"), ItemComboBox).Add(.getMessage("dtvCardImExcbxAction_Import"))
            CType(dtvCardImEx.Items("dtvcbxAction"), ItemComboBox).Add(.getMessage("dtvCardImExcbxAction_Export"))
            dtvCardImEx.Items("dtvcbxLocation").Label = .getMessage("dtvCardImExcbxLocation")
            dtvCardImEx.Items("dtvcbxFile").Label = .getMessage("dtvCardImExcbxFile")
            dtvCardImEx.Items("dtvtxtFileName").Label = .getMessage("dtvCardImExtxtFileName")
        End With
    End Sub

    ''' <summary>
    ''' Buttons are told apart by image index through TBAR. Setting DialogResult on a modally shown
    ''' form starts closing it, and the Closing handler then does or refuses the actual work.
    ''' </summary>
    Private Sub tbarMain_ButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbarMain.ButtonClick
        Select Case eventArgs.Button.ImageIndex
            Case TBAR.Cancel
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Case TBAR.OK
                Me.DialogResult = Windows.Forms.DialogResult.OK
            Case TBAR.Help
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                SoundHint(SOUNDTYPE.MENUOPEN)

                'Hilfetext
                If clsSafe Is Nothing Then
                    ShowHelp(Nothing, frmLogIn.limgSmall, TBARTYPE.CANCELOKHELP, "lblHelpCaption", New String() {"Help_CardImEx1", "Help_CardImEx2", "Help_CardImEx3", "Help_CardImEx4", "Help_CardImEx5", "Help_cmdCancel", "Help_cmdOK", "Help_cmdHelp"}, False, False)
                Else
                    ' The help list includes the lock topic only when a safe exists and its SAFE
                    ' flag is set, matching a toolbar that offers the lock button.
                    If clsSafe.SAFE Then
                        'With lock
                        ShowHelp(Nothing, frmLogIn.limgSmall, TBARTYPE.CANCELOKHELPLOCK, "lblHelpCaption", New String() {"Help_CardImEx1", "Help_CardImEx2", "Help_CardImEx3", "Help_CardImEx4", "Help_CardImEx5", "Help_cmdCancel", "Help_cmdOK", "Help_cmdHelp", "Help_cmdLock"}, False, False)
                    Else
                        'without lock
                        ShowHelp(Nothing, frmLogIn.limgSmall, TBARTYPE.CANCELOKHELP, "lblHelpCaption", New String() {"Help_CardImEx1", "Help_CardImEx2", "Help_CardImEx3", "Help_CardImEx4", "Help_CardImEx5", "Help_cmdCancel", "Help_cmdOK", "Help_cmdHelp"}, False, False)
                    End If
                End If

                ' Clears the pushed state of the button at position 2 once the help dialog
                ' returns.
                tbarMain.Buttons(2).Pushed = False
            Case TBAR.Lock
                Lock()
        End Select
    End Sub

    ''' <summary>
    ''' The input panel is enabled whenever any field gets focus. The Closing handler turns it off
    ''' again, and doResize uses this state in landscape.
    ''' </summary>
    Private Sub dtvCardImEx_ItemGotFocus(ByVal sender As System.Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvCardImEx.ItemGotFocus
        'SIP anzeigen
        If sipMain.Enabled = False Then sipMain.Enabled = True
    End Sub

    Private Sub dtvCardImEx_ItemLostFocus(ByVal sender As System.Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvCardImEx.ItemLostFocus
    End Sub

    Private Sub dtvCardImEx_ItemChanged(ByVal sender As System.Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvCardImEx.ItemChanged
        'Unzulässige Zeichen aus Dateiname entfernen
        Select Case e.Name
            ' Only backslashes are removed, so a typed name such as a\b becomes ab. The name can
            ' therefore not add a subfolder when Closing joins it to the path.
            Case "dtvtxtFileName"
                e.item.Text = e.item.Text.Replace("\", "")
            Case "dtvcbxAction"
                Select Case CType(dtvCardImEx.Items("dtvcbxAction"), ItemComboBox).SelectedIndex
                    ' Import hides the name field and forces the location to the program
                    ' directory.
                    Case 0 'Import
                        dtvCardImEx.Items("dtvtxtFileName").Visible = False
                        CType(dtvCardImEx.Items("dtvcbxLocation"), ItemComboBox).SelectedIndex = 0
                        dtvCardImEx.Items("dtvcbxFile").Visible = True
                    Case 1 'Export
                        dtvCardImEx.Items("dtvcbxFile").Visible = False
                        ' Export forces index 1, which is the first storage card found at load,
                        ' and moves focus to the name field.
                        CType(dtvCardImEx.Items("dtvcbxLocation"), ItemComboBox).SelectedIndex = 1
                        dtvCardImEx.Items("dtvtxtFileName").Visible = True
                        dtvCardImEx.Items("dtvtxtFileName").SetFocus()
                End Select
            Case "dtvcbxLocation"
                ' Index 0 stands for strAppPath. Any other entry's text is itself the storage card
                ' path.
                If CType(dtvCardImEx.Items("dtvcbxLocation"), ItemComboBox).SelectedIndex = 0 Then
                    'Programmverzeichnis ausgewählt
                    FillFileBox(strAppPath)
                Else
                    'Storagecard ausgewählt
                    FillFileBox(dtvCardImEx.Items("dtvcbxLocation").Text)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Lists the card files in Path with their extension removed, so the user sees only names.
    ''' Closing appends "." &amp; strExtensionCardFile again to rebuild the full file name. For
    ''' example, a file cards.ext is shown as cards. Replace removes every occurrence of the
    ''' extension text, not just the end.
    ''' </summary>
    Private Sub FillFileBox(ByVal Path As String)
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        'Combobox leeren
        CType(dtvCardImEx.Items("dtvcbxFile"), ItemComboBox).Clear()
        'Dateien befüllen
        Dim AppFiles() As String = clsHelper.FindFilesInFolder(Path, strExtensionCardFile)
        For Each File As String In AppFiles
            CType(dtvCardImEx.Items("dtvcbxFile"), ItemComboBox).Add(File.Replace("." & strExtensionCardFile, ""))
        Next
        'Wenn Dateien vorhanden
        If CType(dtvCardImEx.Items("dtvcbxFile"), ItemComboBox).Items.Length > 0 Then
            dtvCardImEx.Items("dtvcbxFile").Enabled = True
            CType(dtvCardImEx.Items("dtvcbxFile"), ItemComboBox).SelectedIndex = 0
        Else
            dtvCardImEx.Items("dtvcbxFile").Enabled = False
        End If
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub frm_CardImEx_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' The lock events are Shared: a window that is gone lets go of them.
        RemoveHandler Locked, AddressOf LockScreen
        RemoveHandler UnLocked, AddressOf UnlockScreen
    End Sub

    ''' <summary>
    ''' Every path except a completed import or export, a Cancel result or a closing that is not
    ''' refused sets eventArgs.Cancel and leaves early. The input panel is therefore switched off
    ''' only when the form really closes.
    ''' </summary>
    Private Sub frm_CardImEx_Closing(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' While the safe is locked, the form cannot be closed at all, whatever button was pressed.
        If clsSafe IsNot Nothing AndAlso clsSafe.LOCKED Then
            'gesperrt
            SoundHint(SOUNDTYPE.DISABLED)
            eventArgs.Cancel = True
            Exit Sub
        Else
            'Cancel gedrückt?
            If Me.DialogResult = Windows.Forms.DialogResult.Cancel Then
                'Cancel wurde gedrückt, dann nicht weitermachen
            Else
                'Zielpfad bearbeiten
                Dim Path As String
                ' Uses the same index 0 rule as ItemChanged: the program directory maps to
                ' strAppPath, and otherwise the combo text is the base path.
                If CType(dtvCardImEx.Items("dtvcbxLocation"), ItemComboBox).SelectedIndex = 0 Then
                    'Programmverzeichnis
                    Path = strAppPath
                Else
                    'Storagecard
                    Path = dtvCardImEx.Items("dtvcbxLocation").Text
                End If

                Select Case CType(dtvCardImEx.Items("dtvcbxAction"), ItemComboBox).SelectedIndex
                    Case 0 'Import
                        'Prüfen, ob Datei vorhanden (muss sein)
                        If dtvCardImEx.Items("dtvcbxFile").Text = "" Then
                            System.Windows.Forms.MessageBox.Show(intLT.getMessage("msgInf_NoFileSelected"), intLT.getMessage("msgCapt_Notice"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                            eventArgs.Cancel = True
                            Exit Sub
                        Else
                            'restliche Pfadbeschreibung anfügen
                            Path = Path & "\" & dtvCardImEx.Items("dtvcbxFile").Text & "." & strExtensionCardFile

                            'Import starten
                            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                            ' On failure, the cursor is reset before the message box appears and
                            ' the close is cancelled, so the same selection can be retried.
                            If clsSettings.CardImport(Path) = False Then
                                'Fehler, nicht weitermachen 
                                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                                System.Windows.Forms.MessageBox.Show(intLT.getMessage("msgErr_TryAgain"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                eventArgs.Cancel = True
                                Exit Sub
                            Else
                                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                            End If
                        End If
                    ' Export checks, in order, that there is something to export, that a name was
                    ' given and whether overwriting is allowed. Only then does it write the file.
                    Case 1 'Export
                        'Wenn keine Karten vorhanden, dann keinen Export durchführen
                        If clsSettings.CardsGetList.Rows.Count < 2 Then
                            System.Windows.Forms.MessageBox.Show(intLT.getMessage("msgInf_NoCardToExport"), intLT.getMessage("msgCapt_Notice"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                            dtvCardImEx.Items("dtvtxtFileName").SetFocus()
                            eventArgs.Cancel = True
                            Exit Sub
                        End If

                        'Prüfen, ob Dateiname angegeben
                        If dtvCardImEx.Items("dtvtxtFileName").Text = "" Then
                            System.Windows.Forms.MessageBox.Show(intLT.getMessage("msgInf_NoFileName"), intLT.getMessage("msgCapt_Notice"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                            dtvCardImEx.Items("dtvtxtFileName").SetFocus()
                            eventArgs.Cancel = True
                            Exit Sub
                        Else
                            'restliche Pfadbeschreibung anfügen
                            Path = Path & "\" & dtvCardImEx.Items("dtvtxtFileName").Text & "." & strExtensionCardFile

                            ' Answering Yes falls through and CardExport writes to the existing
                            ' path. Answering No keeps the dialog open with focus on the name.
                            If IO.File.Exists(Path) Then
                                'Datei bereits vorhanden
                                If System.Windows.Forms.MessageBox.Show(intLT.getMessage("msgQ_FileExists"), intLT.getMessage("msgCapt_Question"), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.No Then
                                    'in diesem Fall Export abbrechen
                                    eventArgs.Cancel = True
                                    dtvCardImEx.Items("dtvtxtFileName").SetFocus()
                                    Exit Sub
                                End If
                            End If

                            'Export starten
                            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                            ' Failure is handled the same way as a failed import: the cursor is
                            ' reset, an error is shown and the close is cancelled.
                            If clsSettings.CardExport(Path) = False Then
                                'Fehler, nicht weitermachen 
                                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                                System.Windows.Forms.MessageBox.Show(intLT.getMessage("msgErr_TryAgain"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                eventArgs.Cancel = True
                                Exit Sub
                            Else
                                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                            End If
                        End If
                End Select
            End If
        End If

        'Sip verstecken
        If sipMain.Enabled Then sipMain.Enabled = False
    End Sub

    ''' <summary>
    ''' The / operator gives a Double here, so the ratio is not truncated. For example, 240 wide by
    ''' 320 high gives 1.33, which is portrait. 320 wide by 240 high gives exactly 0.75, which fails
    ''' the strict &gt; 0.75 test and becomes landscape. A ratio of exactly 1.0 counts as portrait.
    ''' The screen type is stored in the shared swtScreen before the layout is applied.
    ''' </summary>
    Private Sub frm_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        'Unterscheiden, ob Me.Height oder Me.Width größer ist
        If (Me.Height / Me.Width) > 0.75 And (Me.Height / Me.Width) < 1.0 Then
            'quadratisch (151x160)
            swtScreen = screenTypeEnum.square
            doResize()
        ElseIf (Me.Height / Me.Width) >= 1.0 Then
            'Portrait
            swtScreen = screenTypeEnum.portrait
            doResize()
        Else
            'Landscape
            swtScreen = screenTypeEnum.landscape
            doResize()
        End If
    End Sub

    ''' <summary>
    ''' Applies fixed pixel bounds for each screen type. Square and portrait differ only in the
    ''' panel height: 188 versus 268.
    ''' </summary>
    Sub doResize()
        Select Case swtScreen
            Case screenTypeEnum.square
                pnlCardImEx.Bounds = New System.Drawing.Rectangle(0, 0, 240, 188)
                pnlCaption.Bounds = New System.Drawing.Rectangle(0, 2, 240, 32)
                lblCardImExCaption.Bounds = New System.Drawing.Rectangle(2, 8, 236, 20)
                dtvCardImEx.Bounds = New System.Drawing.Rectangle(0, 36, 240, 152)
            Case screenTypeEnum.portrait
                pnlCardImEx.Bounds = New System.Drawing.Rectangle(0, 0, 240, 268)
                pnlCaption.Bounds = New System.Drawing.Rectangle(0, 2, 240, 32)
                lblCardImExCaption.Bounds = New System.Drawing.Rectangle(2, 8, 236, 20)
                dtvCardImEx.Bounds = New System.Drawing.Rectangle(0, 36, 240, 152)
            Case screenTypeEnum.landscape
                pnlCardImEx.Bounds = New System.Drawing.Rectangle(0, 0, 320, 188)
                pnlCaption.Bounds = New System.Drawing.Rectangle(0, 2, 320, 32)
                lblCardImExCaption.Bounds = New System.Drawing.Rectangle(2, 8, 306, 20)
                ' In landscape, the data view shrinks from 152 to 70 pixels high while the input
                ' panel is enabled, leaving room for it below the fields.
                If sipMain.Enabled Then
                    'Sip eingeblendet
                    dtvCardImEx.Bounds = New System.Drawing.Rectangle(0, 36, 320, 70)
                Else
                    'Sip ausgeblendet
                    dtvCardImEx.Bounds = New System.Drawing.Rectangle(0, 36, 320, 152)
                End If
        End Select
    End Sub

End Class
