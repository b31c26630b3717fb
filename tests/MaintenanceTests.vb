Imports System.IO
Imports System.Linq
Imports Resco.Controls
Imports myCodes

Public Class MaintenanceTests

    ' Program > Maintenance backs up the settings with the card icons into the program folder;
    ' the restore brings back the settings of that time and, from the icon zip, the icons.
    <Fact>
    Public Sub BackupRestoresSettingsAndIcons()
        NewSettings()
        NewSafe("B-Kept")
        CloseSafe()
        Dim strName As String = "B-Maint" & Process.GetCurrentProcess.Id
        Dim strIcon As String = strAppPath & "\icons\" & strName & ".ico"
        Dim strBackup As String = strAppPath & "\" & strName & "." & strExtensionSettingsBackUp
        File.WriteAllText(strIcon, "icon")
        Try
            Assert.Empty(RunMaintenance(
                Sub(f)
                    Choose(f, "dtvcbxAction", 1)
                    Choose(f, "dtvcbxLocation", 0)
                    f.dtvMaintenance.Items("dtvtxtFileName").Text = strName
                End Sub))
            Assert.True(File.Exists(strBackup))
            Assert.True(File.Exists(strBackup & strExtensionZIP))

            File.Delete(strIcon)
            NewSafe("B-Later")
            CloseSafe()
            Assert.Equal({intLT.getMessage("msgQ_RestoreSettings")}, RunMaintenance(
                Sub(f)
                    Choose(f, "dtvcbxAction", 2)
                    Choose(f, "dtvcbxLocation", 0)
                    CType(f.dtvMaintenance.Items("dtvcbxFile"), ItemComboBox).SelectedItem = strName
                End Sub, Dialogs.Press(DialogResult.OK)))
            Assert.Equal("icon", File.ReadAllText(strIcon))
            Assert.Equal(1, clsSettings.SafeGetList.Rows.Count)
            Assert.Equal("B-Kept", clsSettings.SafeGetList.Rows(0)("Name"))
        Finally
            File.Delete(strIcon)
            File.Delete(strBackup)
            File.Delete(strBackup & strExtensionZIP)
        End Try
    End Sub

    ' Compacting a protected database needs its password: none gives a notice, a wrong one an
    ' error and the window stays open; the right one compacts and keeps the data.
    <Fact>
    Public Sub CompactTakesOnlyTheRightPassword()
        NewSettings()
        NewSafe("B-Compact", "comp12").CategoryAdd("Kept", "", "")
        Dim strPath As String = clsSafe.DBPATH
        CloseSafe()
        Dim frm As New frm_Maintenance(TBARTYPE.CANCELOKHELP)
        frm.Show()
        For Each pass As String In {"", "wrong1", "comp12"}
            frm.dtvMaintenance.Items("dtvtxtPassword").Text = pass
            Using d As New Dialogs(Dialogs.Press(DialogResult.OK))
                frm.DialogResult = DialogResult.OK
                frm.Close()
                Select Case pass
                    Case "" : Assert.Equal({intLT.getMessage("msgInf_PasswordNotSupplied")}, d.Shown)
                    Case "wrong1" : Assert.Equal({intLT.getMessage("msgErr_WrongPassword")}, d.Shown)
                    Case Else : Assert.Empty(d.Shown)
                End Select
            End Using
            Assert.Equal(pass = "comp12", frm.IsDisposed)
        Next
        Dim safe As New cls_SafeDB(strPath, "")
        Assert.False(safe.SafeOpen("wrong1"))
        Assert.True(safe.SafeOpen("comp12"))
        Assert.Equal("Kept", safe.CategoryList.Rows(0)("Name"))
        safe.Dispose()
    End Sub

    Private Sub Choose(ByVal f As frm_Maintenance, ByVal Item As String, ByVal Index As Integer)
        CType(f.dtvMaintenance.Items(Item), ItemComboBox).SelectedIndex = Index
    End Sub

    ''' <summary>
    ''' Opens Program > Maintenance as the login window does, fills it with Fill and presses OK; the
    ''' message boxes then shown get the answers given. Returns their texts.
    ''' </summary>
    Private Function RunMaintenance(ByVal Fill As Action(Of frm_Maintenance), ByVal ParamArray Answers() As Action(Of Form)) As List(Of String)
        Dim all As New List(Of Action(Of Form))
        all.Add(Sub(f)
                    Fill(CType(f, frm_Maintenance))
                    ' OK runs the action in Closing, whose message boxes need the poll to go on
                    f.BeginInvoke(Sub() f.DialogResult = DialogResult.OK)
                End Sub)
        all.AddRange(Answers)
        Using d As New Dialogs(all.ToArray)
            frmLogIn.advL_MenuSys.Text = "1"
            Raise(frmLogIn.advL_MenuSys, "CellClick", New CellEventArgs(1, 1, Nothing))
            Assert.Equal("frm_Maintenance", d.Shown(0))
            Return d.Shown.Skip(1).ToList
        End Using
    End Function

End Class
