Imports System.IO
Imports Resco.Controls
Imports myCodes

Public Class CardImExTests

    ' Card export writes the own cards to a .myCc file (refused while there is none but the
    ' standard card); fresh settings import them, and a second import skips the cards it has.
    <Fact>
    Public Sub ExportedCardsImportIntoFreshSettings()
        NewSettings()
        Dim strName As String = "B-Cards" & Process.GetCurrentProcess.Id
        Dim strFile As String = strAppPath & "\" & strName & "." & strExtensionCardFile
        Try
            Assert.Equal({intLT.getMessage("msgInf_NoCardToExport")}, RunCardImEx(1, strName, False))
            Assert.True(clsSettings.CardsAddCard("Wifi", "", {"Network", "Key"}, {0, 4}))
            Assert.Empty(RunCardImEx(1, strName, True))
            Assert.True(File.Exists(strFile))

            NewSettings()
            For i As Integer = 1 To 2
                Assert.Empty(RunCardImEx(0, strName, True))
                Assert.Equal(2, clsSettings.CardsGetList.Rows.Count)
            Next
            Dim card As DataRow = clsSettings.CardsGetCard("Wifi")
            Assert.Equal("Wifi", card("Name"))
            Assert.Equal(2, CInt(card("FieldCount")))
            Assert.Equal("Key", card("Field01"))
            Assert.Equal(4, CInt(card("Type01")))
        Finally
            File.Delete(strFile)
            File.Delete(strFile & strExtensionZIP)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the card import/export window, runs Action (0 import, 1 export) on the file Name in the
    ''' program folder and presses OK; returns the texts of the message boxes shown. Closed tells
    ''' whether the window is to close.
    ''' </summary>
    Private Function RunCardImEx(ByVal Action As Integer, ByVal Name As String, ByVal Closed As Boolean) As List(Of String)
        Dim frm As New frm_CardImEx(TBARTYPE.CANCELOKHELP)
        frm.Show()
        CType(frm.dtvCardImEx.Items("dtvcbxAction"), ItemComboBox).SelectedIndex = Action
        CType(frm.dtvCardImEx.Items("dtvcbxLocation"), ItemComboBox).SelectedIndex = 0
        If Action = 0 Then
            CType(frm.dtvCardImEx.Items("dtvcbxFile"), ItemComboBox).SelectedItem = Name
        Else
            frm.dtvCardImEx.Items("dtvtxtFileName").Text = Name
        End If
        Using d As New Dialogs(Dialogs.Press(DialogResult.OK))
            frm.DialogResult = DialogResult.OK
            frm.Close()
            Assert.Equal(Closed, frm.IsDisposed)
            If Not Closed Then
                frm.DialogResult = DialogResult.Cancel
                frm.Close()
            End If
            Return d.Shown
        End Using
    End Function

End Class
