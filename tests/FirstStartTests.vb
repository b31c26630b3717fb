Imports System.IO
Imports Resco.Controls
Imports myCodes

''' <summary>
''' Covers the first start. With boolFirstRun set, cls_Assistent goes through help, settings and a
''' new database. The first log-in to that database then runs a second step, marked by
''' boolFirstRunStep2. The two flags pass control from the assistant to the log-in that follows, so
''' the tests check them before and after. Sample cards and categories are compared with the XML
''' sample files of the program folder, read by SampleNames.
''' </summary>
Public Class FirstStartTests

    ' On the first start the assistant takes the settings, imports the sample cards and makes the
    ' first database; the first log-in to it adds the sample categories.
    <Fact>
    Public Sub AssistantMakesTheFirstDatabaseWithTheSamples()
        NewSettings()
        ' Puts the program on the assistant path; a completed assistant clears this flag and sets
        ' boolFirstRunStep2.
        boolFirstRun = True
        Directory.CreateDirectory(DataDir & strFolderData)
        Dim blnDone As Boolean
        Using d As New Dialogs(
            Dialogs.Press(DialogResult.OK),
            Sub(f) Later(f, Sub()
                                              ' Idle time index 0 gives the interval of 300
                                              ' checked below.
                                              CType(CType(f, frm_Settings).dtvSettings.Items("dtvcbxIdleTime"), ItemComboBox).SelectedIndex = 0
                                              f.DialogResult = DialogResult.OK
                                          End Sub),
            Sub(f) Later(f, Sub()
                                              Dim dtv As DetailView = NewDB(f, "A-First")
                                              dtv.Items("dtvtxtPass").Text = "first-pw"
                                              dtv.Items("dtvtxtPassRep").Text = "first-pw"
                                              f.DialogResult = DialogResult.OK
                                          End Sub),
            Dialogs.Press(DialogResult.OK))
            ' The handlers answer, in turn, the opening help, frm_Settings, frm_DB and the closing
            ' help.
            blnDone = New cls_Assistent().Assistent(frmLogIn.limgSmall)
            Assert.Equal({"frm_Help", "frm_Settings", "frm_DB", "frm_Help"}, d.Shown)
        End Using
        Assert.True(blnDone)
        Assert.False(boolFirstRun)
        Assert.True(boolFirstRunStep2)
        Assert.Equal(300, clsIdleTimer.INTERVAL)
        Dim cards As New List(Of String)
        For Each row As DataRow In clsSettings.CardsGetList.Rows
            cards.Add(row("Name").ToString)
        Next
        For Each name As String In SampleNames(strSampleCardFile)
            Assert.Contains(name, cards)
        Next

        ' LoadActiveDB brings the new database into the login window before the password is typed.
        frmLogIn.LoadActiveDB()
        frmLogIn.dtvLogIn.Items("dtvtxtPassword").Text = "first-pw"
        ' frm_Main shows while its Load runs the second step: it is answered once it has loaded.
        Using d As New Dialogs(Sub(f) AddHandler f.Shown, Sub() f.DialogResult = DialogResult.OK,
                               Dialogs.Press(DialogResult.OK), Dialogs.Press(DialogResult.Cancel))
            ' frm_Main answers itself once Shown has fired. The help of the second step is
            ' confirmed, and the chooser after it is cancelled.
            Raise(frmLogIn.cmdLogIn, "Click", EventArgs.Empty)
            Assert.Equal({"frm_Main", "frm_Help", "frm_Choice"}, d.Shown)
        End Using
        ' The second step has run and has cleared its flag.
        Assert.False(boolFirstRunStep2)
        Dim strPath As String = DataDir & strFolderData & "\A-First." & strExtensionDatabaseSafe
        Dim strID As String = ""
        ' SafeGetActive returns the name for the path and fills strID, which is needed to open the
        ' database.
        Assert.Equal("A-First", clsSettings.SafeGetActive(strPath, False, strID))
        Dim safe As New cls_SafeDB(strPath, strID)
        Assert.True(safe.SafeOpen("first-pw"))
        Dim categories As New List(Of String)
        For Each row As DataRow In safe.CategoryList.Rows
            categories.Add(row("Name").ToString)
        Next
        safe.Dispose()
        Dim samples As List(Of String) = SampleNames(strSampleCategoryFile)
        ' Both lists are sorted, so only the names are compared and not their order.
        samples.Sort()
        categories.Sort()
        Assert.Equal(samples, categories)
    End Sub

    ' Leaving the assistant removes the settings made so far and ends the program without an
    ' error; the next start begins anew.
    <Fact>
    Public Sub LeavingTheAssistantEndsTheProgramCleanly()
        NewSettings()
        ' The error log's length before the run; the same length afterwards shows that nothing was
        ' logged.
        Dim strErrorLog As String = strAppPath & "\myCodes.err"
        Dim lngErrors As Long = If(File.Exists(strErrorLog), New FileInfo(strErrorLog).Length, 0)
        Try
            Using d As New Dialogs(Dialogs.Press(DialogResult.OK), Dialogs.Press(DialogResult.Cancel), Dialogs.Press(DialogResult.Yes))
                Assert.True(RunMain(Nothing, True))
                Assert.Equal({"frm_Help", "frm_Settings", intLT.getMessage("msgQ_ExitAssistent")}, d.Shown)
            End Using
        Finally
            ' Cleared in Finally, so the flag is off for later tests even if an assertion fails.
            boolFirstRun = False
        End Try
        ' Leaving the assistant removes the settings file, so the next start begins with the
        ' assistant again.
        Assert.False(File.Exists(strConfigPath))
        Assert.Equal(lngErrors, If(File.Exists(strErrorLog), New FileInfo(strErrorLog).Length, 0))
    End Sub

    ' The Name of each entry of a sample file of the program's folder.
    Private Function SampleNames(ByVal FileName As String) As List(Of String)
        Dim ds As New DataSet
        ' "##" in the file name is replaced with the default language, which picks that language's
        ' sample file.
        ds.ReadXml(strAppPath & "\" & FileName.Replace("##", strLanguageDefault))
        Dim names As New List(Of String)
        For Each row As DataRow In ds.Tables(0).Rows
            names.Add(row("Name").ToString)
        Next
        Return names
    End Function

End Class
