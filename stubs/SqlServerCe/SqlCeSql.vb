' Stand-in for System.Data.SqlServerCe (SQL Server Compact): the SQL rewrite.
' The statements the program writes for SQL CE are turned into SQLite statements at execution
' time; string literals are kept whole and never looked into, except
' that a datetime literal for a datetime column is rewritten to ISO text.
' Not done: case-insensitive comparison and sorting of text, a tie-break for ORDER BY TimeStamp DESC,
' the pre-1.3 upgrade DDL.

Namespace System.Data.SqlServerCe

    Friend Module SqlCeSql

        ' NEWID(): lowercase "D" GUID text; GETDATE(): local time with milliseconds.
        Private Const NewGuidSql As String = "(lower(hex(randomblob(4))||'-'||hex(randomblob(2))||'-'||hex(randomblob(2))||'-'||hex(randomblob(2))||'-'||hex(randomblob(6))))"
        Private Const NowSql As String = "(strftime('%Y-%m-%d %H:%M:%f','now','localtime'))"
        ' The program's datetime columns.
        Private ReadOnly DateColumns As String() = {"UNLOCKTIME", "LASTSYNC", "TIMESTAMP", "USEDTIME"}

        Friend Function Translate(ByVal Sql As String) As String
            Dim t As List(Of String) = Tokenize(Sql)
            ' s holds the indexes of the tokens that are not white space.
            Dim s As New List(Of Integer)
            For i As Integer = 0 To t.Count - 1
                If Not Char.IsWhiteSpace(t(i)(0)) Then s.Add(i)
            Next
            Dim w As New List(Of String)
            For Each i As Integer In s
                w.Add(t(i).ToUpperInvariant)
            Next
            Dim n As Integer = s.Count
            ' INSERT: the datetime literals in VALUES, by the position of their column.
            Dim insertDates As New List(Of Integer)
            If n > 0 AndAlso w(0) = "INSERT" Then
                Dim cols As New List(Of String)
                Dim k As Integer = w.IndexOf("(")
                If k > 0 AndAlso k < w.IndexOf("VALUES") Then
                    Do While k + 1 < n AndAlso w(k + 1) <> ")"
                        k += 1
                        If w(k) <> "," Then cols.Add(w(k))
                    Loop
                    k = w.IndexOf("VALUES")
                    If k > 0 AndAlso k + 1 < n AndAlso w(k + 1) = "(" Then
                        Dim depth As Integer = 0, col As Integer = 0
                        For k = k + 1 To n - 1
                            If w(k) = "(" Then
                                depth += 1
                            ElseIf w(k) = ")" Then
                                depth -= 1
                                If depth = 0 Then Exit For
                            ElseIf w(k) = "," AndAlso depth = 1 Then
                                col += 1
                            ElseIf depth = 1 AndAlso w(k).StartsWith("'") AndAlso col < cols.Count AndAlso Array.IndexOf(DateColumns, cols(col)) >= 0 Then
                                insertDates.Add(k)
                            End If
                        Next
                    End If
                End If
            End If
            For k As Integer = 0 To n - 1
                Select Case w(k)
                    Case "ROWGUIDCOL"
                        ' SQLite has no ROWGUIDCOL.
                        t(s(k)) = ""
                    Case "NEWID", "GETDATE"
                        ' NEWID() and GETDATE(), in a column's DEFAULT or in a statement.
                        If k + 2 < n AndAlso w(k + 1) = "(" AndAlso w(k + 2) = ")" Then
                            t(s(k)) = If(w(k) = "NEWID", NewGuidSql, NowSql)
                            t(s(k + 1)) = ""
                            t(s(k + 2)) = ""
                        End If
                    Case "DELETE"
                        ' SQL CE's DELETE <table> without FROM.
                        If k = 0 AndAlso n > 1 AndAlso w(1) <> "FROM" Then t(s(k)) = "DELETE FROM"
                    Case Else
                        ' Datetime literals to ISO text: DEFAULT of a datetime column, col = '..' of a datetime column, INSERT values.
                        If w(k).StartsWith("'") AndAlso k >= 2 AndAlso _
                            ((w(k - 1) = "DEFAULT" AndAlso w(k - 2) = "DATETIME") OrElse _
                             (w(k - 1) = "=" AndAlso Array.IndexOf(DateColumns, w(k - 2)) >= 0) OrElse _
                             insertDates.Contains(k)) Then
                            t(s(k)) = IsoDate(t(s(k)))
                        End If
                End Select
            Next
            Return String.Concat(t)
        End Function

        ' Splits into string literals, words, runs of white space and single other characters.
        Private Function Tokenize(ByVal Sql As String) As List(Of String)
            Dim t As New List(Of String)
            Dim i As Integer = 0
            Do While i < Sql.Length
                Dim c As Char = Sql(i)
                Dim j As Integer = i + 1
                If c = "'"c Then
                    Do While j < Sql.Length
                        If Sql(j) <> "'"c Then
                            j += 1
                        ElseIf j + 1 < Sql.Length AndAlso Sql(j + 1) = "'"c Then
                            j += 2
                        Else
                            j += 1
                            Exit Do
                        End If
                    Loop
                ElseIf Char.IsWhiteSpace(c) Then
                    Do While j < Sql.Length AndAlso Char.IsWhiteSpace(Sql(j))
                        j += 1
                    Loop
                ElseIf Char.IsLetterOrDigit(c) OrElse c = "_"c OrElse c = "@"c Then
                    Do While j < Sql.Length AndAlso (Char.IsLetterOrDigit(Sql(j)) OrElse Sql(j) = "_"c)
                        j += 1
                    Loop
                End If
                t.Add(Sql.Substring(i, j - i))
                i = j
            Loop
            Return t
        End Function

        ' A date written in the current culture as SQL CE reads it, as ISO text; time only: 1900-01-01.
        Private Function IsoDate(ByVal Literal As String) As String
            Dim d As DateTime
            If Literal.Length < 2 OrElse Not Literal.EndsWith("'") Then Return Literal
            Dim v As String = Literal.Substring(1, Literal.Length - 2).Replace("''", "'")
            If Not DateTime.TryParse(v, Globalization.CultureInfo.CurrentCulture, Globalization.DateTimeStyles.NoCurrentDateDefault, d) Then Return Literal
            If d.Year = 1 Then d = New DateTime(1900, 1, 1).Add(d.TimeOfDay)
            Return "'" & d.ToString(If(d.Millisecond = 0, "yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd HH:mm:ss.fff"), Globalization.CultureInfo.InvariantCulture) & "'"
        End Function

    End Module

End Namespace
