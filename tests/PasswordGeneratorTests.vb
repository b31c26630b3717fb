Imports System.Text.RegularExpressions
Imports Resco.Controls
Imports myCodes

Public Class PasswordGeneratorTests

    <Fact>
    Public Sub EachTypeGivesItsLengthFromItsCharacterClass()
        Dim helper As New int_pW_Helper
        ' Each pattern is anchored at both ends, so a single character outside the type's class
        ' fails the match; this checks that no other class slips in, not that every class of a
        ' mixed type shows up.
        Dim classes As New Dictionary(Of int_pW_Helper.PWGENTYPE, String) From {
            {int_pW_Helper.PWGENTYPE.NUMERIC, "^[0-9]+$"},
            {int_pW_Helper.PWGENTYPE.ALPHABETICUPPER, "^[A-Z]+$"},
            {int_pW_Helper.PWGENTYPE.ALPHABETICLOWER, "^[a-z]+$"},
            {int_pW_Helper.PWGENTYPE.ALPHABETICMIXED, "^[A-Za-z]+$"},
            {int_pW_Helper.PWGENTYPE.ALPHANUMERICUPPER, "^[0-9A-Z]+$"},
            {int_pW_Helper.PWGENTYPE.ALPHANUMERICLOWER, "^[0-9a-z]+$"},
            {int_pW_Helper.PWGENTYPE.ALPHANUMERICMIXED, "^[0-9A-Za-z]+$"}}
        For Each kv In classes
            ' A length of 200 gives each character many chances to stray from its class, and the
            ' length is checked apart from the pattern.
            Dim pw As String = helper.PWGen(200, kv.Key)
            Assert.Equal(200, pw.Length)
            Assert.Matches(kv.Value, pw)
        Next
        ' Zero length yields the empty string, which the patterns cannot test because each needs
        ' at least one character.
        Assert.Equal("", helper.PWGen(0, int_pW_Helper.PWGENTYPE.NUMERIC))
    End Sub

    ' A record field's context menu opens the generator; the password made there fills the field.
    <Fact>
    Public Sub GeneratedPasswordFillsTheRecordField()
        NewSettings()
        NewSafe("Gen").CategoryAdd("Web", "", "")
        Dim frm As New frm_Item(TBARTYPE.CANCELOKHELP, clsSafe.CategoryList.Rows(0)("GUID").ToString)
        frm.Show()
        frm.dtvItem.SelectedItem = frm.dtvItem.Items("dtvtxtField00")
        Using d As New Dialogs(
            Sub(g)
                Dim gen As frm_PWGen = CType(g, frm_PWGen)
                ' The type box's index is set to the enum value, so this holds only while the box
                ' lists the types in enum order.
                CType(gen.dtvPWGen.Items("dtvcbxType"), ItemComboBox).SelectedIndex = int_pW_Helper.PWGENTYPE.NUMERIC
                ' Index 8 stands for length 12 when the length list starts at 4 in steps of one,
                ' which the twelve-digit pattern below then confirms.
                CType(gen.dtvPWGen.Items("dtvcbxLength"), ItemComboBox).SelectedIndex = 12 - 4
                Raise(gen.dtvPWGen, "ItemClick", New ItemEventArgs(gen.dtvPWGen.Items("dtvlnkGenerate")))
                gen.DialogResult = DialogResult.OK
            End Sub)
            Raise(frm.mitPWGen, "Click", EventArgs.Empty)
            Assert.Equal({"frm_PWGen"}, d.Shown)
        End Using
        Assert.Matches("^[0-9]{12}$", frm.dtvItem.Items("dtvtxtField00").Text)
        frm.DialogResult = DialogResult.Cancel
        frm.Close()
    End Sub

End Class
