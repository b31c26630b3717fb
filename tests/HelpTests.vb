Imports Resco.Controls
Imports myCodes

Public Class HelpTests

    ' The help button of the login window, of the main window and of the card import window
    ' show their texts; Extras > First steps shows the overview after the first text.
    <Fact>
    Public Sub HelpButtonsAndFirstStepsShowTheirTexts()
        NewSettings()
        frmLogIn.Show()
        Assert.Equal(7, HelpRows(Sub() PressHelp(frmLogIn.tbarMain)).Count)
        Dim rows As List(Of Row) = HelpRows(
            Sub()
                frmLogIn.advL_MenuSys.Text = "2"
                Raise(frmLogIn.advL_MenuSys, "CellClick", New CellEventArgs(0, 1, Nothing))
            End Sub)
        Assert.Equal(14, rows.Count)
        Assert.Equal(1, rows(1).TemplateIndex)
        Assert.Equal("Database", rows(1)(1))
        frmLogIn.Hide()

        Dim imex As New frm_CardImEx(TBARTYPE.CANCELOKHELP)
        imex.Show()
        Assert.Equal(8, HelpRows(Sub() PressHelp(imex.tbarMain)).Count)
        imex.DialogResult = DialogResult.Cancel
        imex.Close()

        NewSafe("B-Help", "help12")
        Dim main As New frm_Main(TBARTYPE.HELPEXITLOCK)
        main.Show()
        Assert.Equal(16, HelpRows(Sub() PressHelp(main.tbarMain)).Count)
        main.Dispose()
    End Sub

    Private Sub PressHelp(ByVal tbar As ToolBar)
        For Each b As ToolBarButton In tbar.Buttons
            If b.ImageIndex = 0 Then Raise(tbar, "ButtonClick", New ToolBarButtonClickEventArgs(b))
        Next
    End Sub

    ''' <summary>
    ''' The rows of the help window that Open shows; each help row has its text, none a missing one.
    ''' </summary>
    Private Function HelpRows(ByVal Open As Action) As List(Of Row)
        Dim rows As New List(Of Row)
        Using d As New Dialogs(
            Sub(f)
                For Each r As Row In CType(f, frm_Help).ladvHelp.DataRows
                    rows.Add(r)
                Next
                f.DialogResult = DialogResult.OK
            End Sub)
            Open()
            Assert.Equal({"frm_Help"}, d.Shown)
        End Using
        For Each r As Row In rows
            Assert.DoesNotContain("***ERR", CStr(r(1)) & " ")
            If r.TemplateIndex = 0 Then Assert.NotEqual("", CStr(r(1)))
        Next
        Return rows
    End Function

End Class
