Imports Resco.Controls
Imports Microsoft.WindowsCE.Forms
Imports System.ComponentModel
Imports System.IO

''' <summary>
''' Program > Maintenance on the login window: compact a database file, back up the settings
''' (with the card icons) or restore them. The work runs in Closing, as in frm_CardImEx.
''' </summary>
Partial Public Class frm_Maintenance

#Region "region: global variables"

    ''' <summary>
    ''' Passed to FillToolBar on load and reused as the toolbar set of the help window.
    ''' </summary>
    Private ToolBarType As TBARTYPE
    ''' <summary>
    ''' Supplies the storage folders for the location box and the backup files listed in the file
    ''' box.
    ''' </summary>
    Private clsHelper As New int_pW_Helper

    ' Index of the action box, in the order LoadText adds the entries.
    Private Enum ACTION
        ''' <summary>
        ''' Compared directly with the action combo's SelectedIndex in ShowItems and Closing, so the
        ''' values must match the order in which LoadText adds the entries.
        ''' </summary>
        Clean = 0
        BackUp = 1
        Restore = 2
    End Enum

    ' Rows of SafeGetList, in the order of the database box.
    Private dtblSafes As DataTable


#End Region

#Region "region: constructor"

    ''' <summary>
    ''' Builds only the designer controls. The other constructor chains to it.
    ''' </summary>
    Public Sub New()

        InitializeComponent()

    End Sub

    ''' <summary>
    ''' The toolbar set is stored here and used on load and for help.
    ''' </summary>
    Friend Sub New(ByVal ToolBarType As TBARTYPE)
        Me.New()

        Me.ToolBarType = ToolBarType

    End Sub

#End Region

#Region "region: load and setup data"

    ''' <summary>
    ''' LoadText, the database list, the location list and the default file name are all set up
    ''' before ShowItems decides which items are visible.
    ''' </summary>
    Private Sub frm_Maintenance_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Cursor.Current = Cursors.WaitCursor

        ' Called from the login window, where no safe is open.
        If clsSafe IsNot Nothing Then
            ' The lock handlers are attached only when a safe object exists. Closing guards its
            ' lock check the same way.
            AddHandler Locked, AddressOf LockScreen
            AddHandler UnLocked, AddressOf UnlockScreen
        End If

        ' LoadText adds the action entries, so it runs before the action is selected.
        Call LoadText()
        Call LoadColors()
        Call FillToolBar(tbarMain, ToolBarType)

        ' databases
        dtblSafes = clsSettings.SafeGetList()
        ' Adds the names in row order, so a combo index is also a row index into dtblSafes.
        ' ShowItems and Closing rely on this.
        For Each rowSafe As DataRow In dtblSafes.Rows
            CType(dtvMaintenance.Items("dtvcbxDatabase"), ItemComboBox).Add(rowSafe.Item("Name").ToString)
        Next
        If dtblSafes.Rows.Count > 0 Then
            CType(dtvMaintenance.Items("dtvcbxDatabase"), ItemComboBox).SelectedIndex = 0
        Else
            ' With no databases the combo stays disabled with no selection. A Clean then stops in
            ' Closing with the no-database message.
            dtvMaintenance.Items("dtvcbxDatabase").Enabled = False
        End If

        ' locations: index 0 is the program folder, then the storage folders
        CType(dtvMaintenance.Items("dtvcbxLocation"), ItemComboBox).Add(intLT.getMessage("lblProgramDir"))
        ' Storage folders are added after the program-folder entry, so their combo indices start
        ' at 1.
        For Each card As String In clsHelper.FindStorageCards(True)
            CType(dtvMaintenance.Items("dtvcbxLocation"), ItemComboBox).Add(card)
        Next
        ' The first storage folder is preferred when one exists. Otherwise the program folder is
        ' selected.
        If CType(dtvMaintenance.Items("dtvcbxLocation"), ItemComboBox).Items.Length > 1 Then
            CType(dtvMaintenance.Items("dtvcbxLocation"), ItemComboBox).SelectedIndex = 1
        Else
            CType(dtvMaintenance.Items("dtvcbxLocation"), ItemComboBox).SelectedIndex = 0
        End If

        ' The default name is today's date as eight digits followed by "-Backup". Closing adds the
        ' folder and the extension.
        dtvMaintenance.Items("dtvtxtFileName").Text = Format(Date.Now, "yyyyMMdd") & "-Backup"

        CType(dtvMaintenance.Items("dtvcbxAction"), ItemComboBox).SelectedIndex = ACTION.Clean
        ' ShowItems is called explicitly after Clean is selected, so the first layout does not
        ' depend on a change event.
        Call ShowItems()

        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Hides the panel while locked. Any exception is ignored.
    ''' </summary>
    Private Sub LockScreen()
        Try
            pnlMaintenance.Visible = False
        Catch ex As Exception
        End Try
    End Sub

    Private Sub UnlockScreen()
        Try
            pnlMaintenance.Visible = True
        Catch ex As Exception
        End Try
    End Sub

    Private Sub LoadColors()

        Me.BackColor = wkBackColor
        pnlCaption.BackColor = wkMenuColor
        pnlMaintenance.BackColor = wkBackColor
        dtvMaintenance.BackColor = wkBackColor

    End Sub

    ''' <summary>
    ''' Besides the labels, this adds the three action entries in the order the ACTION values
    ''' expect.
    ''' </summary>
    Private Sub LoadText()

        With intLT
            lblMaintenanceCaption.Text = .getMessage("lblMaintenanceCaption")
            dtvMaintenance.Items("dtvcbxAction").Label = .getMessage("dtvMaintenancecbxAction")
            CType(dtvMaintenance.Items("dtvcbxAction"), ItemComboBox).Add(.getMessage("dtvMaintenancecbxAction_Clean"))
            CType(dtvMaintenance.Items("dtvcbxAction"), ItemComboBox).Add(.getMessage("dtvMaintenancecbxAction_BackUp"))
            CType(dtvMaintenance.Items("dtvcbxAction"), ItemComboBox).Add(.getMessage("dtvMaintenancecbxAction_Restore"))
            dtvMaintenance.Items("dtvcbxDatabase").Label = .getMessage("dtvMaintenancecbxDatabase")
            dtvMaintenance.Items("dtvtxtPassword").Label = .getMessage("dtvMaintenancetxtPassword")
            dtvMaintenance.Items("dtvcbxLocation").Label = .getMessage("dtvMaintenancecbxLocation")
            dtvMaintenance.Items("dtvcbxFile").Label = .getMessage("dtvMaintenancecbxFile")
            dtvMaintenance.Items("dtvtxtFileName").Label = .getMessage("dtvMaintenancetxtFileName")
        End With

    End Sub

    ''' <summary>
    ''' Shows the items the chosen action needs.
    ''' </summary>
    Private Sub ShowItems()

        ' Reads both combos on each call, so a change to either refreshes the layout.
        Dim iAction As Integer = CType(dtvMaintenance.Items("dtvcbxAction"), ItemComboBox).SelectedIndex
        Dim iSafe As Integer = CType(dtvMaintenance.Items("dtvcbxDatabase"), ItemComboBox).SelectedIndex
        Dim bEncrypted As Boolean = False
        ' With no database selected (-1) the password item is treated as not needed.
        If iSafe >= 0 Then bEncrypted = CBool(dtblSafes.Rows(iSafe).Item("Encrypted"))

        With dtvMaintenance
            ' Clean shows the database box, plus the password when that database is encrypted.
            ' Backup shows the location and the file name. Restore shows the location and the file
            ' box.
            .Items("dtvcbxDatabase").Visible = iAction = ACTION.Clean
            .Items("dtvtxtPassword").Visible = iAction = ACTION.Clean And bEncrypted
            .Items("dtvcbxLocation").Visible = iAction <> ACTION.Clean
            .Items("dtvcbxFile").Visible = iAction = ACTION.Restore
            .Items("dtvtxtFileName").Visible = iAction = ACTION.BackUp
        End With

    End Sub

    ''' <summary>
    ''' Rebuilds the file box from the backup files in the current location. It is called whenever
    ''' the location changes.
    ''' </summary>
    Private Sub FillFileBox()
        Cursor.Current = Cursors.WaitCursor
        CType(dtvMaintenance.Items("dtvcbxFile"), ItemComboBox).Clear()
        ' Each listed name has "." plus the backup extension removed. Closing rebuilds the path as
        ' folder, "\", name, "." and the extension.
        For Each strFile As String In clsHelper.FindFilesInFolder(GetLocation(), strExtensionSettingsBackUp)
            ' shown without extension; Closing adds it again
            CType(dtvMaintenance.Items("dtvcbxFile"), ItemComboBox).Add(strFile.Replace("." & strExtensionSettingsBackUp, ""))
        Next
        ' The box is enabled with the first file selected only when files were found. With none,
        ' Restore stops in Closing with the no-file message.
        If CType(dtvMaintenance.Items("dtvcbxFile"), ItemComboBox).Items.Length > 0 Then
            dtvMaintenance.Items("dtvcbxFile").Enabled = True
            CType(dtvMaintenance.Items("dtvcbxFile"), ItemComboBox).SelectedIndex = 0
        Else
            dtvMaintenance.Items("dtvcbxFile").Enabled = False
        End If
        Cursor.Current = Cursors.Default
    End Sub

    ' Index 0 is the program folder; the other entries are the folder paths themselves.
    Private Function GetLocation() As String
        ' Index 0 and no selection (-1) both mean the program folder.
        If CType(dtvMaintenance.Items("dtvcbxLocation"), ItemComboBox).SelectedIndex <= 0 Then
            Return strAppPath
        Else
            ' For the other entries the combo text is the folder path itself.
            Return dtvMaintenance.Items("dtvcbxLocation").Text
        End If
    End Function

#End Region

#Region "region: toolbar routines"

    ''' <summary>
    ''' Setting DialogResult closes the modal form, and Closing runs the chosen action unless the
    ''' result is Cancel.
    ''' </summary>
    Private Sub tbarMain_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbarMain.ButtonClick
        Select Case e.Button.ImageIndex
            Case 5
                ' CANCEL
                Me.DialogResult = Windows.Forms.DialogResult.Cancel

            Case 6
                ' OK: the action runs in Closing
                Me.DialogResult = Windows.Forms.DialogResult.OK

            Case 0
                ' HELP
                Cursor.Current = Cursors.WaitCursor
                Call SoundHint(SOUNDTYPE.MENUOPEN)
                ' Help opens with the same toolbar set as this form.
                ShowHelp(Nothing, frmLogIn.limgSmall, ToolBarType, "lblHelpCaption", New String() {"Help_Maintenance1", "Help_Maintenance2", "Help_Maintenance3", "Help_cmdCancel", "Help_cmdOK", "Help_cmdHelp"}, False, False)
                tbarMain.Buttons(2).Pushed = False

        End Select
    End Sub

#End Region

#Region "region: itemview functions"

    ''' <summary>
    ''' Any item that gets focus turns the input panel on. Closing turns it off.
    ''' </summary>
    Private Sub dtvMaintenance_ItemGotFocus(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvMaintenance.ItemGotFocus
        If sipMain.Enabled = False Then
            sipMain.Enabled = True
        End If
    End Sub

    Private Sub dtvMaintenance_ItemChanged(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvMaintenance.ItemChanged
        Select Case e.Name
            Case "dtvtxtFileName"
                ' the name must not reach into a subfolder
                e.item.Text = e.item.Text.Replace("\", "")
            Case "dtvcbxAction", "dtvcbxDatabase"
                ' A change of database matters too, because it decides whether the password item
                ' is shown.
                Call ShowItems()
            Case "dtvcbxLocation"
                ' A new location needs its own list of backup files.
                Call FillFileBox()
        End Select
    End Sub

#End Region

#Region "region: run the action"

    Private Sub frm_Maintenance_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' The lock events are Shared: a window that is gone lets go of them.
        RemoveHandler Locked, AddressOf LockScreen
        RemoveHandler UnLocked, AddressOf UnlockScreen
    End Sub

    ''' <summary>
    ''' Each action that fails sets e.Cancel and shows a message, so the form stays open for another
    ''' try. A close that is not cancelled always switches the input panel off.
    ''' </summary>
    Private Sub frm_Maintenance_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        ' The check is skipped when no safe object exists, as when the form is opened from the
        ' login window.
        If clsSafe IsNot Nothing AndAlso clsSafe.LOCKED Then
            SoundHint(SOUNDTYPE.DISABLED)
            e.Cancel = True
            Return
        End If

        If Me.DialogResult <> Windows.Forms.DialogResult.Cancel Then

            Dim strPath As String

            Select Case CType(dtvMaintenance.Items("dtvcbxAction"), ItemComboBox).SelectedIndex

                Case ACTION.Clean
                    ' The combo index picks the row in dtblSafes, whose GUID column identifies the
                    ' database for SafeClean.
                    Dim iSafe As Integer = CType(dtvMaintenance.Items("dtvcbxDatabase"), ItemComboBox).SelectedIndex
                    If iSafe < 0 Then
                        MessageBox.Show(intLT.getMessage("msgInf_NoDatabaseSelected"), intLT.getMessage("msgCapt_Notice"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                        e.Cancel = True
                        Return
                    End If
                    ' A password is required only while its item is visible, that is, for an
                    ' encrypted database.
                    If dtvMaintenance.Items("dtvtxtPassword").Visible And dtvMaintenance.Items("dtvtxtPassword").Text = "" Then
                        MessageBox.Show(intLT.getMessage("msgInf_PasswordNotSupplied"), intLT.getMessage("msgCapt_Notice"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                        dtvMaintenance.Items("dtvtxtPassword").SetFocus()
                        e.Cancel = True
                        Return
                    End If

                    Dim bWrongPass As Boolean = False
                    Cursor.Current = Cursors.WaitCursor
                    ' bWrongPass, read after the call, tells a wrong password apart from other
                    ' failures. Only the wrong-password case clears and refocuses the password.
                    If clsSettings.SafeClean(dtblSafes.Rows(iSafe).Item("GUID").ToString, dtvMaintenance.Items("dtvtxtPassword").Text, bWrongPass) = False Then
                        Cursor.Current = Cursors.Default
                        If bWrongPass = True Then
                            MessageBox.Show(intLT.getMessage("msgErr_WrongPassword"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                            dtvMaintenance.Items("dtvtxtPassword").Text = ""
                            dtvMaintenance.Items("dtvtxtPassword").SetFocus()
                        Else
                            MessageBox.Show(intLT.getMessage("msgErr_TryAgain"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                        End If
                        e.Cancel = True
                        Return
                    End If
                    Cursor.Current = Cursors.Default

                Case ACTION.BackUp
                    If dtvMaintenance.Items("dtvtxtFileName").Text = "" Then
                        MessageBox.Show(intLT.getMessage("msgInf_NoFileName"), intLT.getMessage("msgCapt_Notice"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                        dtvMaintenance.Items("dtvtxtFileName").SetFocus()
                        e.Cancel = True
                        Return
                    End If
                    ' For example, location "\Storage Card" and name "X" give "\Storage Card\X."
                    ' followed by the backup extension.
                    strPath = GetLocation() & "\" & dtvMaintenance.Items("dtvtxtFileName").Text & "." & strExtensionSettingsBackUp

                    ' SettingsBackUp does not overwrite, so an old backup and its icon zip go first.
                    If File.Exists(strPath) Then
                        ' Answering No keeps the form open with the name focused for editing.
                        If MessageBox.Show(intLT.getMessage("msgQ_FileExists"), intLT.getMessage("msgCapt_Question"), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.No Then
                            dtvMaintenance.Items("dtvtxtFileName").SetFocus()
                            e.Cancel = True
                            Return
                        End If
                        ' A failed delete is logged, and the backup is still attempted.
                        Try
                            File.Delete(strPath)
                            ' The icon archive is named by appending strExtensionZIP to the full
                            ' backup path.
                            If File.Exists(strPath & strExtensionZIP) Then File.Delete(strPath & strExtensionZIP)
                        Catch ex As Exception
                            LogError(ex, Me.ToString & ".Closing")
                        End Try
                    End If

                    Cursor.Current = Cursors.WaitCursor
                    ' A failed backup keeps the form open so it can be retried.
                    If clsSettings.SettingsBackUp(strPath) = False Then
                        Cursor.Current = Cursors.Default
                        MessageBox.Show(intLT.getMessage("msgErr_TryAgain"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                        e.Cancel = True
                        Return
                    End If
                    Cursor.Current = Cursors.Default

                Case ACTION.Restore
                    ' The text is empty when the chosen location held no backup files.
                    If dtvMaintenance.Items("dtvcbxFile").Text = "" Then
                        MessageBox.Show(intLT.getMessage("msgInf_NoFileSelected"), intLT.getMessage("msgCapt_Notice"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                        e.Cancel = True
                        Return
                    End If
                    strPath = GetLocation() & "\" & dtvMaintenance.Items("dtvcbxFile").Text & "." & strExtensionSettingsBackUp

                    ' The default button is Cancel (Button2), so a restore needs an explicit OK.
                    If MessageBox.Show(intLT.getMessage("msgQ_RestoreSettings"), intLT.getMessage("msgCapt_Question"), MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) <> Windows.Forms.DialogResult.OK Then
                        e.Cancel = True
                        Return
                    End If

                    Cursor.Current = Cursors.WaitCursor
                    ' A failed restore keeps the form open, and nothing below runs.
                    If clsSettings.SettingsRestore(strPath) = False Then
                        Cursor.Current = Cursors.Default
                        MessageBox.Show(intLT.getMessage("msgErr_TryAgain"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                        e.Cancel = True
                        Return
                    End If

                    ' The settings in memory and the database list of the login window are stale now.
                    clsSettings.LoadSettings()
                    ' The idle timer takes the idle time from the restored settings.
                    clsIdleTimer.INTERVAL = clsSettings.IDLESECS
                    ' The login window's database list is reloaded to reflect the restored
                    ' settings.
                    frmLogIn.LoadActiveDB()
                    Cursor.Current = Cursors.Default

            End Select

        End If

        '!!!hide sip
        If sipMain.Enabled = True Then
            ' Reached by every close that was not cancelled, including Cancel.
            sipMain.Enabled = False
        End If

    End Sub

#End Region

#Region "region: variables for sizing and moving inputbox"

    ''' <summary>
    ''' Same ratio rule as the other forms: above 0.75 and below 1 is square, 1 or more is portrait,
    ''' and anything else is landscape.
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
    ''' Unlike frm_Cards, the landscape list here keeps the full 152 height.
    ''' </summary>
    Sub doResize()

        Select Case swtScreen
            Case screenTypeEnum.square
                pnlMaintenance.Bounds = New Rectangle(0, 0, 240, 188)
                pnlCaption.Bounds = New Rectangle(0, 2, 240, 32)
                lblMaintenanceCaption.Bounds = New Rectangle(2, 8, 236, 20)
                dtvMaintenance.Bounds = New Rectangle(0, 36, 240, 152)

            Case screenTypeEnum.portrait
                pnlMaintenance.Bounds = New Rectangle(0, 0, 240, 268)
                pnlCaption.Bounds = New Rectangle(0, 2, 240, 32)
                lblMaintenanceCaption.Bounds = New Rectangle(2, 8, 236, 20)
                dtvMaintenance.Bounds = New Rectangle(0, 36, 240, 152)

            Case screenTypeEnum.landscape
                pnlMaintenance.Bounds = New Rectangle(0, 0, 320, 188)
                pnlCaption.Bounds = New Rectangle(0, 2, 320, 32)
                lblMaintenanceCaption.Bounds = New Rectangle(2, 8, 316, 20)
                dtvMaintenance.Bounds = New Rectangle(0, 36, 320, 152)

        End Select

    End Sub

#End Region

End Class
