Imports Resco.Controls
Imports myCodes
Imports OpenNETCF.Windows.Forms

Public Class QuitTests

    ' The main window's Exit button and Program > Lock & exit close it and clear the
    ' clipboard; Program > Quit of the login window ends the program, which clears it at the end.
    <Fact>
    Public Sub LeavingClearsTheClipboard()
        NewSettings()
        NewSafe("A-Clip")
        CloseSafe()
        Dim texts As New List(Of String)
        ' Two answers, one for each main window the two login clicks open, taken in that order.
        Using d As New Dialogs(
            Sub(f)
                Dim frm As frm_Main = CType(f, frm_Main)
                For Each b As ToolBarButton In frm.tbarMain.Buttons
                    ' Clicks every toolbar button with image index 1; the loop goes on past the
                    ' first match.
                    If b.ImageIndex = 1 Then Raise(frm.tbarMain, "ButtonClick", New ToolBarButtonClickEventArgs(b))
                Next
            End Sub,
            Sub(f)
                Dim frm As frm_Main = CType(f, frm_Main)
                Raise(frm.mitProgram, "Click", EventArgs.Empty)
                Raise(frm.advL_MenuSys, "CellClick", New CellEventArgs(4, 1, frm.advL_MenuSys.DataRows(4)))
            End Sub)
            Assert.True(RunMain(Sub()
                                    For Each strText As String In {"main-exit", "main-lock-exit"}
                                        ' Each click returns only after the main window it opened
                                        ' has been answered and closed, so the clipboard read
                                        ' right after it sees what leaving that window did.
                                        Clipboard.SetClipboardText(strText)
                                        Raise(frmLogIn.cmdLogIn, "Click", EventArgs.Empty)
                                        texts.Add(Clipboard.GetClipboardText())
                                    Next
                                    Clipboard.SetClipboardText("login-quit")
                                    ' Program row 3 ends the program by itself, which is why
                                    ' RunMain has to report True.
                                    MenuRow(1, 3)
                                End Sub))
            Assert.Equal({"frm_Main", "frm_Main"}, d.Shown)
        End Using
        ' Read after RunMain has returned, so it shows the state that the program's end left.
        texts.Add(Clipboard.GetClipboardText())
        Assert.Equal({"", "", ""}, texts)
    End Sub

End Class
