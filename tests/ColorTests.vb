Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports Resco.Controls
Imports myCodes

Public Class ColorTests

    ' Extras > Colours on the login window; a colour chosen there is saved to colors.cfg,
    ' read back by GetColors and applied to the window.
    <Fact>
    Public Sub ChosenColourIsSavedAndApplied()
        NewSettings()
        Dim chosen As Color = Color.FromArgb(12, 34, 56)
        Using d As New Dialogs(
            Sub(f)
                Dim lbx As ListBox = f.Controls.OfType(Of ListBox)().First
                Dim buttons As List(Of Button) = f.Controls.OfType(Of Button)().ToList
                lbx.SelectedIndex = 4
                ' Change opens the colour dialog; OK saves and closes the selector.
                f.BeginInvoke(Sub()
                                  buttons.First(Function(b) b.Text = "Change").PerformClick()
                                  buttons.First(Function(b) b.Text = "OK").PerformClick()
                              End Sub)
            End Sub,
            Sub(f)
                ColorDialogOf(f).Color = chosen
                f.DialogResult = DialogResult.OK
            End Sub)
            frmLogIn.advL_MenuSys.Text = "2"
            Raise(frmLogIn.advL_MenuSys, "CellClick", New CellEventArgs(1, 1, Nothing))
            Assert.Equal(2, d.Shown.Count)
        End Using
        Assert.True(File.Exists(strColorPath))
        Assert.Equal(chosen.ToArgb, wkMenuColor.ToArgb)
        Assert.Equal(chosen.ToArgb, frmLogIn.pnlMenu.BackColor.ToArgb)
        ' saved: a fresh read of the file gives the same colour
        wkMenuColor = Color.Empty
        GetColors()
        Assert.Equal(chosen.ToArgb, wkMenuColor.ToArgb)
    End Sub

    ''' <summary>
    ''' The ColorDialog whose window f is (the window keeps its dialog in a field).
    ''' </summary>
    Private Function ColorDialogOf(ByVal f As Form) As ColorDialog
        Dim t As Type = f.GetType
        While t IsNot Nothing
            For Each fi As FieldInfo In t.GetFields(BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance)
                If GetType(CommonDialog).IsAssignableFrom(fi.FieldType) Then Return CType(fi.GetValue(f), ColorDialog)
            Next
            t = t.BaseType
        End While
        Return Nothing
    End Function

End Class
