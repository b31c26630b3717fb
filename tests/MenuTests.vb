Imports Resco.Controls
Imports myCodes

Public Class MenuTests

    ' A click on a row of a pop-up menu runs the row under the mouse, also when Mono hands the
    ' click on with the coordinates of the form (a release that came during the menu bar's grab):
    ' Program > Cards of the main window opens the card list.
    <Fact>
    Public Sub MenuRowUnderTheMouseRuns()
        NewSettings()
        NewSafe("C-Menu")
        Dim frm As frm_Main = NewMain("C-Menu")
        Dim ladv As AdvancedList = frm.advL_MenuSys
        Raise(frm.mitProgram, "Click", EventArgs.Empty)
        ' rows are 30 pixels high: the middle of row 1
        Dim pt As New Point(ladv.Width \ 2, 45)
        Cursor.Position = ladv.PointToScreen(pt)
        Using d As New Dialogs()
            Raise(ladv, "MouseClick", New MouseEventArgs(MouseButtons.Left, 1, pt.X + ladv.Left, pt.Y + ladv.Top, 0))
            Assert.Equal({"frm_Choice"}, d.Shown)
        End Using
        frm.Close()
    End Sub

End Class
