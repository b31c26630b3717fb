' A dialog for adding a database file: the user picks a storage location, then a database file
' stored in that location's data folder, and the choice is registered through clsSettings.SafeAdd
' when the form closes with any result other than Cancel. Load fills the location combo and
' selects the default storage. A location change refills the file combo with files of either
' database extension that SafeGetList does not already list. Closing checks the choice and commits
' it, and on any problem sets e.Cancel so the form stays open. Resize picks one of three fixed
' layouts from the form's aspect ratio.
Imports Microsoft.WindowsCE.Forms
Imports System.IO

Partial Public Class frm_DBAdd
    Inherits System.Windows.Forms.Form

#Region " Variables "
    ''' <summary>
    ''' Toolbar layout passed to FillToolBar on load and to ShowHelp; set only by the Friend
    ''' constructor.
    ''' </summary>
    Dim ToolBarType As TBARTYPE

    ''' <summary>
    ''' Supplies the storage card list for the location combo and the file searches in FillFileBox.
    ''' </summary>
    Private clsHelper As New int_pW_Helper
#End Region

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    ''' <summary>
    ''' MyClass.New runs the parameterless constructor, so InitializeComponent has run before the
    ''' toolbar type is stored.
    ''' </summary>
    Friend Sub New(ByVal ToolBarType As TBARTYPE)
        MyClass.New()
        Me.ToolBarType = ToolBarType
    End Sub

#Region " Eventhandling "
    Private Sub frm_DBAdd_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Windows.Forms.Cursor.Current = Cursors.WaitCursor

        'Alle Texte laden
        LoadText()
        'Alle Farben laden
        LoadColors()
        'Icons einlesen und Toolbar bestücken
        FillToolBar(tbarMain, ToolBarType)

        Dim strStorage As String
        ' Each path returned by FindStorageCards becomes one entry of the location combo.
        For Each strStorage In clsHelper.FindStorageCards(True)
            CType(dtvDBAdd.Items.Item("dtvcbxLocation"), Resco.Controls.ItemComboBox).Add(strStorage)
        Next
        ' The file combo is filled only from ItemChanged on the location, so the file list depends
        ' on which location ends up selected.
        CType(dtvDBAdd.Items.Item("dtvcbxLocation"), Resco.Controls.ItemComboBox).SelectedItem = clsSettings.DEFAULTSTORAGE

        Cursor.Current = Cursors.Default
    End Sub

    Private Sub frm_DBAdd_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Cancel closes without any check or save; every other result goes through validation and
        ' commit.
        If Me.DialogResult <> Windows.Forms.DialogResult.Cancel Then

            If dtvDBAdd.Items.Item("dtvcbxFile").Text = "" Then
                MessageBox.Show(intLT.getMessage("msgInf_NoFileSelected"), intLT.getMessage("msgCapt_Notice"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                ' Setting e.Cancel keeps the dialog open so the user can pick a file.
                e.Cancel = True
                Exit Sub
            Else
                'Commit data
                Cursor.Current = Cursors.WaitCursor

                Dim blnSafeStatus As Boolean

                Dim strFilename As String

                ' The name's own extension decides, so a name that holds the other extension text
                ' (e.g. "myCsNotes.myCu") keeps its type.
                If dtvDBAdd.Items.Item("dtvcbxFile").Text.EndsWith("." & strExtensionDatabaseSafe) Then
                    'The database to add is a safed one
                    strFilename = dtvDBAdd.Items.Item("dtvcbxFile").Text.Replace("." & strExtensionDatabaseSafe, "")
                    ' The name passed to SafeAdd is the file text with the extension removed, e.g.
                    ' "Notes." plus the safe extension gives "Notes".
                    blnSafeStatus = True
                ElseIf dtvDBAdd.Items.Item("dtvcbxFile").Text.EndsWith("." & strExtensionDatabaseUnSafe) Then
                    'The database to add is a unsafed one
                    strFilename = dtvDBAdd.Items.Item("dtvcbxFile").Text.Replace("." & strExtensionDatabaseUnSafe, "")
                    blnSafeStatus = False
                Else
                    'The database to add is neither safed nor unsafed...
                    Cursor.Current = Cursors.Default
                    MessageBox.Show(intLT.getMessage("msgInf_NoDatabaseSelected"), intLT.getMessage("msgCapt_Notice"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    ' A file with neither database extension is refused and the form stays open.
                    e.Cancel = True
                    Exit Sub
                End If

                ' Built as location & strFolderData & "\" & file, the same form FillFileBox
                ' filters on, so a file added here is left out of the file list the next time that
                ' list is filled.
                Dim strFilePath As String = dtvDBAdd.Items.Item("dtvcbxLocation").Text & strFolderData & "\" & dtvDBAdd.Items.Item("dtvcbxFile").Text

                ' A False return and an exception are treated alike: error message, cursor reset,
                ' and the form stays open.
                Try
                    If clsSettings.SafeAdd(strFilename, strFilePath, blnSafeStatus) = False Then
                        Cursor.Current = Cursors.Default
                        MessageBox.Show(intLT.getMessage("msgErr_TryAgain"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                        e.Cancel = True
                        Exit Sub
                    End If
                Catch ex As Exception
                    Cursor.Current = Cursors.Default
                    MessageBox.Show(intLT.getMessage("msgErr_TryAgain"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    e.Cancel = True
                    Exit Sub
                End Try

            End If
        End If

        Windows.Forms.Cursor.Current = Cursors.Default
        ' The input panel is switched off only on a successful close; the Exit Sub paths leave it
        ' as it is.
        If sipMain.Enabled = True Then sipMain.Enabled = False
    End Sub

    Private Sub frm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Height/width ratio selects the layout: 188/240 ≈ 0.78 is square, 320/240 ≈ 1.33 is
        ' portrait, and 240/320 = 0.75 is not above 0.75, so it is landscape.
        If Me.Height / Me.Width > 0.75 And Me.Height / Me.Width < 1 Then
            swtScreen = screenTypeEnum.square
            doResize()
        ElseIf Me.Height / Me.Width >= 1 Then
            swtScreen = screenTypeEnum.portrait
            doResize()
        Else
            swtScreen = screenTypeEnum.landscape
            doResize()
        End If
    End Sub

    ''' <summary>
    ''' Uses fixed pixel bounds per layout; the caption and data view widths follow the panel width
    ''' of 240 or 320.
    ''' </summary>
    Public Sub doResize()
        Select Case swtScreen
            Case screenTypeEnum.square
                pnlDBAdd.Bounds = New Rectangle(0, 0, 240, 188)

                pnlCaption.Bounds = New Rectangle(0, 2, 240, 32)
                lblDBAddCaption.Bounds = New Rectangle(2, 8, 236, 20)

                dtvDBAdd.Bounds = New Rectangle(0, 36, 236, 156)
            Case screenTypeEnum.portrait
                pnlDBAdd.Bounds = New Rectangle(0, 0, 240, 270)

                pnlCaption.Bounds = New Rectangle(0, 2, 240, 32)
                lblDBAddCaption.Bounds = New Rectangle(2, 8, 236, 20)

                dtvDBAdd.Bounds = New Rectangle(0, 36, 240, 236)

            Case screenTypeEnum.landscape
                pnlDBAdd.Bounds = New Rectangle(0, 0, 320, 188)

                pnlCaption.Bounds = New Rectangle(0, 2, 320, 32)
                lblDBAddCaption.Bounds = New Rectangle(2, 8, 316, 20)

                dtvDBAdd.Bounds = New Rectangle(0, 36, 316, 156)
        End Select
    End Sub

#Region " Toolbar "
    Private Sub tbarMain_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbarMain.ButtonClick
        ' Buttons are told apart by ImageIndex, not by position; setting DialogResult closes the
        ' form, which runs the Closing checks.
        Select Case e.Button.ImageIndex
            Case 5 'Cancel
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Case 6 'OK
                Me.DialogResult = Windows.Forms.DialogResult.OK
            Case 0 'Help
                Windows.Forms.Cursor.Current = Cursors.WaitCursor
                SoundHint(SOUNDTYPE.MENUOPEN)
                'Aufruf des Hilfeassistenten
                ShowHelp(Nothing, frmLogIn.limgSmall, ToolBarType, "lblHelpCaption", New String() {"Help_DBAdd1", "Help_DBAdd2", "Help_cmdCancel", "Help_cmdOK", "Help_cmdHelp"}, False, False)
                ' Clears the pushed state of the button at position 2 in the toolbar.
                tbarMain.Buttons.Item(2).Pushed = False
        End Select
    End Sub
#End Region

    Private Sub dtvDBAdd_ItemGotFocus(ByVal sender As System.Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvDBAdd.ItemGotFocus
        ' Any item gaining focus turns on the input panel; the successful close turns it off
        ' again.
        If sipMain.Enabled = False Then sipMain.Enabled = True
    End Sub

    Private Sub dtvDBAdd_ItemLostFocus(ByVal sender As System.Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvDBAdd.ItemLostFocus

    End Sub

    Private Sub dtvDBAdd_ItemChanged(ByVal sender As System.Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvDBAdd.ItemChanged
        Select Case e.Name
            Case "dtvcbxLocation"
                ' Only a location change triggers a refill of the file list.
                FillFileBox(dtvDBAdd.Items.Item("dtvcbxLocation").Text & strFolderData)
        End Select
    End Sub

    ''' <summary>
    ''' Clears the file combo, then adds files with the safe extension followed by files with the
    ''' unsafe extension, skipping any path already in the registered list.
    ''' </summary>
    Private Sub FillFileBox(ByVal Path As String)
        Cursor.Current = Cursors.WaitCursor

        CType(dtvDBAdd.Items.Item("dtvcbxFile"), Resco.Controls.ItemComboBox).Clear()
        ' One view over the registered list is reused, with its filter changed for each file
        ' found.
        Dim dtvPwL As New DataView(clsSettings.SafeGetList)

        Dim strFilesSafe() As String = clsHelper.FindFilesInFolder(Path, strExtensionDatabaseSafe)
        Dim strFile As String

        For Each strFile In strFilesSafe
            ' Single quotes are doubled for the filter literal, e.g. "O'Neil" becomes "O''Neil",
            ' so the expression stays valid.
            dtvPwL.RowFilter = "Path = '" & Path.Replace("'", "''") & "\" & strFile.Replace("'", "''") & "'"

            ' A file is offered only when no registered row has exactly this path.
            If dtvPwL.Count <= 0 Then CType(dtvDBAdd.Items.Item("dtvcbxFile"), Resco.Controls.ItemComboBox).Add(strFile)
        Next

        Dim strFilesUnsafe() As String = clsHelper.FindFilesInFolder(Path, strExtensionDatabaseUnSafe)
        Dim strFileUnsafe As String

        For Each strFileUnsafe In strFilesUnsafe
            ' Same path filter as the safe loop, for files with the unsafe extension.
            dtvPwL.RowFilter = "Path = '" & Path.Replace("'", "''") & "\" & strFileUnsafe.Replace("'", "''") & "'"

            If dtvPwL.Count <= 0 Then CType(dtvDBAdd.Items.Item("dtvcbxFile"), Resco.Controls.ItemComboBox).Add(strFileUnsafe)
        Next

        dtvPwL.Dispose()
        dtvPwL = Nothing

        If CType(dtvDBAdd.Items.Item("dtvcbxFile"), Resco.Controls.ItemComboBox).Items.Length > 0 Then
            dtvDBAdd.Items.Item("dtvcbxFile").Enabled = True
            ' Resetting to -1 first means index 0 is assigned as a change even when 0 was already
            ' selected.
            CType(dtvDBAdd.Items.Item("dtvcbxFile"), Resco.Controls.ItemComboBox).SelectedIndex = -1

            CType(dtvDBAdd.Items.Item("dtvcbxFile"), Resco.Controls.ItemComboBox).SelectedIndex = 0
        Else
            ' With no files the combo is disabled, its text stays empty and Closing shows the
            ' no-file notice.
            dtvDBAdd.Items.Item("dtvcbxFile").Enabled = False
        End If

        Cursor.Current = Cursors.Default
    End Sub

    Private Sub sipMain_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles sipMain.EnabledChanged

    End Sub
#End Region

#Region " LoadText, LoadColors "
    Private Sub LoadColors()
        ' Colors come from the shared wkBackColor and wkMenuColor values.
        Me.BackColor = wkBackColor

        pnlCaption.BackColor = wkMenuColor
        pnlDBAdd.BackColor = wkBackColor

        dtvDBAdd.BackColor = wkBackColor
    End Sub

    Private Sub LoadText()
        ' Caption and item labels are looked up by key through intLT.getMessage.
        With intLT
            lblDBAddCaption.Text = .getMessage("lblDBAddCaption")
            dtvDBAdd.Items.Item("dtvcbxLocation").Label = .getMessage("dtvDBAddcbxLocation")
            dtvDBAdd.Items.Item("dtvcbxFile").Label = .getMessage("dtvDBAddcbxFile")
        End With
    End Sub
#End Region

End Class
