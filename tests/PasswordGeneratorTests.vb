Imports System.Text.RegularExpressions
Imports myCodes

Public Class PasswordGeneratorTests

    <Fact>
    Public Sub EachTypeGivesItsLengthFromItsCharacterClass()
        Dim helper As New int_pW_Helper
        Dim classes As New Dictionary(Of int_pW_Helper.PWGENTYPE, String) From {
            {int_pW_Helper.PWGENTYPE.NUMERIC, "^[0-9]+$"},
            {int_pW_Helper.PWGENTYPE.ALPHABETICUPPER, "^[A-Z]+$"},
            {int_pW_Helper.PWGENTYPE.ALPHABETICLOWER, "^[a-z]+$"},
            {int_pW_Helper.PWGENTYPE.ALPHABETICMIXED, "^[A-Za-z]+$"},
            {int_pW_Helper.PWGENTYPE.ALPHANUMERICUPPER, "^[0-9A-Z]+$"},
            {int_pW_Helper.PWGENTYPE.ALPHANUMERICLOWER, "^[0-9a-z]+$"},
            {int_pW_Helper.PWGENTYPE.ALPHANUMERICMIXED, "^[0-9A-Za-z]+$"}}
        For Each kv In classes
            Dim pw As String = helper.PWGen(200, kv.Key)
            Assert.Equal(200, pw.Length)
            Assert.Matches(kv.Value, pw)
        Next
        Assert.Equal("", helper.PWGen(0, int_pW_Helper.PWGENTYPE.NUMERIC))
    End Sub

End Class
