Imports System.IO
Imports Resco.Controls
Imports myCodes

Public Class ImportExportTests

    ' Program > Import/Export writes the database as XML, text and TAN text into the chosen
    ' folder; an import stops at the licence check with its notice and leaves the window open.
    <Fact>
    Public Sub ExportWindowWritesEachFormatAndImportStopsAtTheLicence()
        NewSettings()
        NewSafe("D-Export")
        clsSafe.CategoryAdd("Web", "Sites", "Login")
        clsSafe.ItemAdd(clsSafe.CategoryList.Rows(0)("GUID").ToString, "Login", {"Shop & Co", "me", "secret", "", ""})
        clsSafe.TANUseTAN(clsSafe.TANCreateList("Bank", "17", "", False, TANTable("111111")), 1, "Rent")
        For intType As Integer = 0 To 2
            Using d As New Dialogs(
                Sub(f)
                    With CType(f, frm_ImEx).dtvImEx
                        CType(.Items("dtvcbxType"), ItemComboBox).SelectedIndex = intType
                        ' The test folder stands for a storage card.
                        CType(.Items("dtvcbxLocation"), ItemComboBox).Add(DataDir)
                        CType(.Items("dtvcbxLocation"), ItemComboBox).SelectedItem = DataDir
                        .Items("dtvtxtFileName").Text = "D-Export"
                    End With
                    f.DialogResult = DialogResult.OK
                End Sub)
                Assert.Equal(DialogResult.OK, New frm_ImEx(TBARTYPE.CANCELOKHELP).ShowDialog())
                Assert.Equal({"frm_ImEx"}, d.Shown)
            End Using
        Next
        Assert.Contains("<Field00>Shop &amp; Co</Field00>", File.ReadAllText(DataDir & "\D-Export.xml"))
        Assert.Contains("secret", File.ReadAllText(DataDir & "\D-Export.txt"))
        Assert.Contains("Rent", File.ReadAllText(DataDir & "\D-Export.TAN.txt"))

        Dim frm As New frm_ImEx(TBARTYPE.CANCELOKHELP)
        frm.Show()
        CType(frm.dtvImEx.Items("dtvcbxAction"), ItemComboBox).SelectedIndex = 0
        frm.DialogResult = DialogResult.OK
        Using d As New Dialogs(Dialogs.Press(DialogResult.OK))
            frm.Close()
            Assert.Equal({intLT.getMessage("msgInf_NotRegistered2")}, d.Shown)
        End Using
        Assert.True(frm.Visible)
        frm.DialogResult = DialogResult.Cancel
        frm.Close()
    End Sub

    ' The code behind the licence check: an XML export gives its categories and records back in a
    ' fresh database; CSV lines go to the standard card, into a category of the line's first value.
    <Fact>
    Public Sub XmlExportImportsIntoAFreshDatabaseAndCsvLinesGoToTheStandardCard()
        NewSettings()
        NewSafe("D-Source")
        clsSafe.CategoryAdd("Web", "Sites", "Login")
        Dim strWeb As String = clsSafe.CategoryList.Rows(0)("GUID").ToString
        clsSafe.ItemAdd(strWeb, "Login", {"Shop", "me", "p'w", "http://shop", ""})
        clsSafe.ItemAdd(strWeb, "Login", {"Mail", "you", "<pw>", "", ""})
        Dim strXml As String = DataDir & "\D-Source.xml"
        Assert.True(clsSafe.DataExport(cls_SafeDB.EXPORTTYPE.XML, strXml))

        NewSafe("D-Target")
        Assert.True(clsSafe.DataImport(cls_SafeDB.IMPORTTYPE.XMLIMPORT, strXml))
        Dim cat As DataRow = clsSafe.CategoryList.Rows(0)
        Assert.Equal({"Web", "Sites", "Login"}, {cat("Name"), cat("Description"), cat("CardDefault")})
        Dim items As DataTable = clsSafe.ItemList(cat("GUID").ToString)
        Assert.Equal({"Mail", "you", "<pw>"}, {items.Rows(0)("Field00"), items.Rows(0)("Field01"), items.Rows(0)("Field02")})
        Assert.Equal({"Shop", "p'w", "http://shop"}, {items.Rows(1)("Field00"), items.Rows(1)("Field02"), items.Rows(1)("Field03")})

        Dim strCsv As String = DataDir & "\D-Source.csv"
        File.WriteAllLines(strCsv, {"Web;Forum;nick", "Bank;PIN;1234"})
        Assert.True(clsSafe.DataImport(cls_SafeDB.IMPORTTYPE.CSVIMPORT, strCsv))
        Dim cats As DataTable = clsSafe.CategoryList
        Assert.Equal({"Bank", "Web"}, {cats.Rows(0)("Name"), cats.Rows(1)("Name")})
        Assert.Equal({"(Imported)", intLT.getMessage("lblStandard")}, {cats.Rows(0)("Description"), cats.Rows(0)("CardDefault")})
        Dim bank As DataRow = clsSafe.ItemList(cats.Rows(0)("GUID").ToString).Rows(0)
        Assert.Equal({intLT.getMessage("lblStandard"), "PIN", "1234", ""}, {bank("Card"), bank("Field00"), bank("Field01"), bank("Field02")})
        Assert.Equal(3, clsSafe.ItemList(cats.Rows(1)("GUID").ToString).Rows.Count)

        ' A line of more than 20 values can't be written, and then nothing of the file is.
        File.WriteAllLines(strCsv, {"Shop;a", "Misc" & New String(";"c, 21) & "x"})
        Assert.False(clsSafe.DataImport(cls_SafeDB.IMPORTTYPE.CSVIMPORT, strCsv))
        Assert.Equal(2, clsSafe.CategoryList.Rows.Count)
    End Sub

    ' The "lite" import can't decrypt without the handheld's CryptoAPI (coredll mapped to "not
    ' there"): its password check fails, which the window shows as a wrong password, and the
    ' import itself returns False and adds nothing.
    <Fact>
    Public Sub LiteImportFailsCleanlyWithoutTheCryptoApi()
        NewSettings()
        NewSafe("D-Lite")
        Dim strPath As String = DataDir & "\D-Lite.myC"
        File.WriteAllText(strPath, "<myCodes><tblContent><ID>1</ID><Category>1</Category><Name>a1</Name>" &
                          "<Description>b2</Description><Value>c3</Value></tblContent><tblCategory><ID>1</ID>" &
                          "<Name>d4</Name><Description>e5</Description></tblCategory></myCodes>")
        Dim ex As Exception = Assert.Throws(Of SystemException)(Function() clsCrypto.Decrypt("secret", {1, 2, 3, 4, 5, 6, 7, 8}))
        Assert.StartsWith("CryptAcquireContext failed.", ex.Message)
        Assert.False(clsSafe.DataCheckPassword(cls_SafeDB.IMPORTTYPE.MYCODESLITE, strPath, "secret"))
        Assert.False(clsSafe.DataImport(cls_SafeDB.IMPORTTYPE.MYCODESLITE, strPath, "secret"))
        Assert.Equal(0, clsSafe.CategoryList.Rows.Count)
    End Sub

End Class
