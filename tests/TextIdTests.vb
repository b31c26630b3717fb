Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Text.RegularExpressions
Imports myCodes

''' <summary>
''' Scans the program's source files for text IDs and looks each up in the text file or the help
''' file, collecting every lookup that answers with the "***ERR" marker. A bound on the count of
''' distinct IDs catches a scan that found far too few, such as one of a wrong folder.
''' </summary>
Public Class TextIdTests

    ' Every text ID the program's source reads is found: getMessage IDs and help captions in the
    ' text file (intLT), Help_ IDs and the help window's own in the help file as frm_Help reads it.
    <Fact>
    Public Sub EveryTextIdTheCodeReadsIsThere()
        Dim help As New int_pW_LanguageText("myCodes", int_pW_LanguageText.FileType.HELP, strLanguageDefault)
        Dim checked As New HashSet(Of String)
        Dim missing As New List(Of String)
        Dim check As Action(Of String, int_pW_LanguageText, String) =
            Sub(strFile, lt, strID)
                checked.Add(strID)
                If lt.getMessage(strID).StartsWith("***ERR") Then missing.Add(strFile & ": " & strID)
            End Sub
        For Each strPath As String In Directory.GetFiles(SourceFolder(), "*.vb")
            Dim strCode As String = File.ReadAllText(strPath)
            Dim strFile As String = Path.GetFileName(strPath)
            For Each m As Match In Regex.Matches(strCode, "(\w*)\.getMessage\(""(\w+)""\)")
                ' Calls on intl_Help read the help file, and any other receiver reads intLT.
                check(strFile, If(m.Groups(1).Value = "intl_Help", help, intLT), m.Groups(2).Value)
            Next
            For Each m As Match In Regex.Matches(strCode, """(Help_\w+)""")
                check(strFile, help, m.Groups(1).Value)
            Next
            ' Only the first quoted ID after ShowHelp( on the same line is checked.
            For Each m As Match In Regex.Matches(strCode, "ShowHelp\([^""\r\n]*""(\w+)""")
                check(strFile, intLT, m.Groups(1).Value)
            Next
        Next
        Assert.InRange(checked.Count, 400, 1000)
        Assert.Empty(missing)
    End Sub

    Private Function SourceFolder(<CallerFilePath> Optional ByVal strPath As String = "") As String
        ' CallerFilePath gives this file's compile-time path, so the folder is src beside tests.
        Return Path.Combine(Path.GetDirectoryName(strPath), "..", "src")
    End Function

End Class
