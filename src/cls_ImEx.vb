' Moves categories and items between the SQL Server Compact database reached through the
' constructor's connection and external files. The three imports (an encrypted myCodes lite
' export, a plain XML file and a semicolon-separated text file) each write their rows inside one
' transaction on that shared connection. On any exception they roll back, log and return False.
' The exports read the Category/Item or TANList/TANItems tables, build the whole output in a
' StringBuilder and write the file only at the end, deleting it if anything fails. Item values
' live in the columns Field00 to Field19, and the item's card decides how many of them are
' exported.
Option Explicit On

Public Class cls_ImEx


    ''' <summary>
    ''' Shared by every import and export. The class never opens or closes it, so it must be open
    ''' before any method here runs.
    ''' </summary>
    Private cnSQL As System.Data.SqlServerCe.SqlCeConnection

    ''' <summary>
    ''' Keeps the caller's connection object itself; nothing here reassigns the caller's variable,
    ''' so ByRef has no effect.
    ''' </summary>
    Public Sub New(ByRef Connection As System.Data.SqlServerCe.SqlCeConnection)
        cnSQL = Connection
    End Sub

#Region "Import"

#Region "Import myCodes lite"

    ''' <summary>
    ''' Returns True only after decryption and every insert have succeeded and the transaction is
    ''' committed. Reading or decrypting the file happens outside the Try, so exceptions from it are
    ''' not caught here and reach the caller.
    ''' </summary>
    Public Function Import_myCodes_lite(ByVal File As String, ByVal Password As String) As Boolean
        Dim CryptClass As New cls_Import_myCodes_lite

        If CryptClass.DecryptDataSet(File, Password) = True Then
            ' The card is created once the file is decrypted. Lite_Card_Created is True only when
            ' this call added it, so the failure path removes only a card this call made.
            Dim Lite_Card_Created As Boolean = clsSettings.CardsAddCard("myCodes lite", "", New String() {intLT.getMessage("lblName"), intLT.getMessage("lblDescription"), intLT.getMessage("lblValue")}, New Integer() {0, 1, 4})
            Dim dsetData As DataSet = CryptClass.dsetData

            ' The transaction starts after the card is created, so the card is not covered by the
            ' rollback and has to be removed separately in the Catch.
            Dim MySQLITrans As System.Data.SqlServerCe.SqlCeTransaction = cnSQL.BeginTransaction
            Dim cmd1 As System.Data.SqlServerCe.SqlCeCommand
            Dim cmd2 As System.Data.SqlServerCe.SqlCeCommand

            Try

#Region "add Categories and Items"

                cmd1 = New System.Data.SqlServerCe.SqlCeCommand
                cmd1.CommandType = CommandType.Text
                cmd1.Connection = cnSQL
                cmd1.Transaction = MySQLITrans
                cmd2 = New System.Data.SqlServerCe.SqlCeCommand
                cmd2.CommandType = CommandType.Text
                cmd2.Connection = cnSQL
                cmd2.Transaction = MySQLITrans

                ' Every category in the export is inserted as a new row, without checking existing
                ' names, so importing the same file twice gives duplicate categories. The appended
                ' "(myCodes lite)" line in the description and CardDefault set to the new card
                ' mark where it came from.
                For Each row1 As DataRow In dsetData.Tables("tblCategory").Rows
                    cmd1.CommandText = "INSERT INTO Category (Name, Description, CardDefault) VALUES ('" & row1("Name").ToString.Replace("'", "''") & "', '" & row1("Description").ToString.Replace("'", "''") & (vbNewLine & "(myCodes lite)") & "', '" & "myCodes lite" & "')"
                    cmd1.ExecuteNonQuery()
                    ' Takes the category with the latest TimeStamp as the one just inserted. This
                    ' GUID is the only link between the new category and the items inserted for
                    ' it.
                    cmd2.CommandText = "SELECT GUID FROM Category ORDER BY TimeStamp DESC"
                    Dim GUID As String = cmd2.ExecuteScalar.ToString

                    Dim dvConts As New DataView(dsetData.Tables("tblContent"))
                    ' Items in the export point to their category by its ID, not by name; for a
                    ' category with ID 3 the filter becomes "Category = '3'".
                    dvConts.RowFilter = "Category = '" & row1("ID") & "'"

                    For Cont As Integer = 0 To dvConts.Count - 1
                        ' A lite item has exactly three values; Name, Description and Value go to
                        ' Field00, Field01 and Field02, matching the card's label order.
                        cmd1.CommandText = "INSERT INTO Item (Category, Card, Field00, Field01, Field02) VALUES ('" & GUID & "', '" & "myCodes lite" & "', '" & dvConts(Cont)("Name").ToString.Replace("'", "''") & "', '" & dvConts(Cont)("Description").ToString.Replace("'", "''") & "', '" & dvConts(Cont)("Value").ToString.Replace("'", "''") & "')"
                        cmd1.ExecuteNonQuery()
                    Next

                    dvConts.Dispose()
                Next

#End Region

                MySQLITrans.Commit()

                Return True
            Catch Ex As Exception
                ' Undoes every category and item inserted so far, so a failed import leaves no
                ' partial data.
                If MySQLITrans IsNot Nothing Then MySQLITrans.Rollback()
                If Lite_Card_Created = True Then clsSettings.CardsDeleteCard("myCodes lite")
                LogError(Ex, Me.ToString & ".Import_myCodes_lite")
                Return False
            Finally

#Region "clean up"

                If Not cmd2 Is Nothing Then
                    cmd2.Dispose()
                    cmd2 = Nothing
                End If
                If Not cmd1 Is Nothing Then
                    cmd1.Dispose()
                    cmd1 = Nothing
                End If

                ' The Finally also runs after Return True and Return False, so the commands are
                ' disposed on every path out of the Try.
                dsetData = Nothing
                CryptClass = Nothing

#End Region

            End Try

        End If

        ' Reached only when DecryptDataSet returns False; no transaction or card exists at this
        ' point.
        CryptClass = Nothing

        Return False
    End Function

    ''' <summary>
    ''' Uses its own decryptor instance, so it shares no state with an import and may be called
    ''' before it.
    ''' </summary>
    Public Function CheckPassword_myCodes_lite(ByVal File As String, ByVal Password As String) As Boolean
        Dim CryptClass As New cls_Import_myCodes_lite
        Return CryptClass.CheckPassword(File, Password)
    End Function


    ''' <summary>
    ''' Reads the myCodes lite XML export and produces dsetData, a copy of its tables in which the
    ''' encrypted columns have been replaced by their decrypted text. Table 0 holds items and table
    ''' 1 categories.
    ''' </summary>
    Public Class cls_Import_myCodes_lite
        ''' <summary>
        ''' Nothing until DecryptDataSet has run; Import_myCodes_lite reads it directly afterwards.
        ''' </summary>
        Friend dsetData As DataSet
        ''' <summary>
        ''' Raw file contents, kept only while DecryptDataSet copies them and then released.
        ''' </summary>
        Private dsetDataExtern As DataSet
        Private clsCrypt As clsCrypto

        'decrypts myCodes lite XML-Export 
        Enum DRowType
            ''' <summary>
            ''' CAT decrypts a category row of table 1, DATA an item row of table 0.
            ''' </summary>
            CAT
            DATA
        End Enum

        Public Function DecryptDataSet(ByVal Path As String, ByVal Password As String) As Boolean
            dsetDataExtern = New DataSet("myCodes")
            dsetDataExtern.ReadXml(Path)

            ' Clone copies the schema without rows. It must run before the loops, because
            ' DecryptDataRow creates its rows from dsetData's tables.
            dsetData = dsetDataExtern.Clone

            For Each row1 As DataRow In dsetDataExtern.Tables(0).Rows
                ' The returned row is detached, so its values are added as a new row of the same
                ' table.
                dsetData.Tables(0).Rows.Add(DecryptDataRow(row1, DRowType.DATA, Password).ItemArray)
            Next
            For Each row2 As DataRow In dsetDataExtern.Tables(1).Rows
                dsetData.Tables(1).Rows.Add(DecryptDataRow(row2, DRowType.CAT, Password).ItemArray)
            Next

            ' Marks all added rows as unchanged, so the DataSet holds no pending changes.
            dsetData.AcceptChanges()
            dsetDataExtern = Nothing

            ' Never returns False; a wrong file or password ends in an exception instead.
            Return True
        End Function

        ''' <summary>
        ''' Copies every value of the source row into a new detached row of dsetData, then
        ''' overwrites only the encrypted columns: 1 and 2 for categories, 2, 3 and 4 for items. All
        ''' other columns are copied unchanged.
        ''' </summary>
        Public Function DecryptDataRow(ByVal drow As DataRow, ByVal Type As DRowType, ByVal Password As String) As DataRow
            Dim drowExt As DataRow
            Dim bytOutput As Byte()

            Select Case Type
                Case DRowType.CAT
                    drowExt = dsetData.Tables(1).NewRow
                    drowExt.ItemArray = drow.ItemArray
                    With drowExt
                        ' The stored text is turned into bytes with the system default code page,
                        ' decrypted, and decoded with the same code page, so both directions use
                        ' the same encoding.
                        bytOutput = clsCrypto.Decrypt(Password, System.Text.Encoding.Default.GetBytes(CStr(.Item(1))))
                        .Item(1) = System.Text.Encoding.Default.GetString(bytOutput, 0, bytOutput.Length)
                        bytOutput = clsCrypto.Decrypt(Password, System.Text.Encoding.Default.GetBytes(CStr(.Item(2))))
                        .Item(2) = System.Text.Encoding.Default.GetString(bytOutput, 0, bytOutput.Length)
                    End With
                Case DRowType.DATA
                    drowExt = dsetData.Tables(0).NewRow
                    drowExt.ItemArray = drow.ItemArray
                    With drowExt
                        bytOutput = clsCrypto.Decrypt(Password, System.Text.Encoding.Default.GetBytes(CStr(.Item(2))))
                        .Item(2) = System.Text.Encoding.Default.GetString(bytOutput, 0, bytOutput.Length)
                        bytOutput = clsCrypto.Decrypt(Password, System.Text.Encoding.Default.GetBytes(CStr(.Item(3))))
                        .Item(3) = System.Text.Encoding.Default.GetString(bytOutput, 0, bytOutput.Length)
                        bytOutput = clsCrypto.Decrypt(Password, System.Text.Encoding.Default.GetBytes(CStr(.Item(4))))
                        .Item(4) = System.Text.Encoding.Default.GetString(bytOutput, 0, bytOutput.Length)
                    End With
            End Select

            Return drowExt
        End Function

        ''' <summary>
        ''' Reads the whole file but decrypts only column 1 of the first row of table 1. The result
        ''' is True whenever that call does not throw. An empty category table makes Rows(0) throw
        ''' and gives False. ReadXml is outside the Try, so a missing or malformed file reaches the
        ''' caller.
        ''' </summary>
        Public Function CheckPassword(ByVal Path As String, ByVal Password As String) As Boolean
            ' This local DataSet hides the class field, so checking a password never changes
            ' dsetData.
            Dim dsetData As New DataSet

            dsetData.ReadXml(Path)

            Try
                Dim TestByte As Byte() = System.Text.Encoding.Default.GetBytes(CType(dsetData.Tables(1).Rows(0)(1), String).ToCharArray)
                ' The decrypted bytes are discarded; only whether Decrypt throws decides the
                ' result.
                clsCrypto.Decrypt(Password, TestByte)
                dsetData = Nothing
                Return True
            Catch ex As Exception
                dsetData = Nothing
                Return False
            End Try
        End Function
    End Class

#End Region

    ''' <summary>
    ''' Reads a file in the element layout Export_XML writes. Categories are added only when no
    ''' category of that name exists. Items are then attached to the category with the matching
    ''' name, so names, not GUIDs, link the two tables. The Export header element is not read.
    ''' </summary>
    Public Function ImportFromXML(ByVal File As String) As Boolean
        Dim dsetData As New DataSet

        dsetData.ReadXml(File)

        Dim MySQLITrans As System.Data.SqlServerCe.SqlCeTransaction = cnSQL.BeginTransaction
        Dim CategoryGUID As String
        Dim cmd1 As System.Data.SqlServerCe.SqlCeCommand
        Dim cmd2 As System.Data.SqlServerCe.SqlCeCommand

        Try
            cmd1 = New System.Data.SqlServerCe.SqlCeCommand
            cmd1.CommandType = CommandType.Text
            cmd1.Connection = cnSQL
            cmd1.Transaction = MySQLITrans
            cmd2 = New System.Data.SqlServerCe.SqlCeCommand
            cmd2.CommandType = CommandType.Text
            cmd2.Connection = cnSQL
            cmd2.Transaction = MySQLITrans

            For Each row1 As DataRow In dsetData.Tables("Categories").Rows
                ' ExecuteScalar gives Nothing when no row matches, which is what triggers the
                ' insert.
                cmd1.CommandText = "SELECT GUID FROM Category WHERE Name = '" & row1("Name").ToString.Replace("'", "''") & "'"

                If cmd1.ExecuteScalar Is Nothing Then
                    cmd1.CommandText = "INSERT INTO Category (Name, Description, CardDefault) VALUES ('" & row1("Name").ToString.Replace("'", "''") & "', '" & row1("Description").ToString.Replace("'", "''") & "', '" & row1("CardDefault").ToString.Replace("'", "''") & "')"
                    cmd1.ExecuteNonQuery()
                End If

            Next

            For Each row1 As DataRow In dsetData.Tables("Items").Rows
                cmd2.CommandText = "SELECT GUID FROM Category WHERE Name = '" & row1("Category").ToString.Replace("'", "''") & "'"
                ' An item whose category name is in neither the database nor the file makes
                ' ExecuteScalar return Nothing, so ToString throws and the whole import rolls
                ' back.
                CategoryGUID = cmd2.ExecuteScalar.ToString

                ' Card is taken from the file, so imported items keep the card they were exported
                ' with.
                Dim CMDComplete As String = "INSERT INTO Item (Category, Card, Field00, Field01, Field02, Field03, Field04, Field05, Field06, Field07, Field08, Field09, Field10, Field11, Field12, Field13, Field14, Field15, Field16, Field17, Field18, Field19) VALUES (" & "'" & CategoryGUID & "', '" & row1("Card").ToString.Replace("'", "''") & "'"


                Dim Count As Integer = 0
                ' Values are assigned in the order the Field columns appear in the table, not by
                ' their names. ReadXml gives items that lacked a column DBNull there, which
                ' ToString turns into an empty value.
                For Each Col As System.Data.DataColumn In row1.Table.Columns
                    If Col.ColumnName.StartsWith("Field") = True Then
                        CMDComplete &= ", '" & row1(Col.ColumnName).ToString.Replace("'", "''") & "'"
                        Count += 1
                    End If
                Next
                ' The insert names 20 field columns, so the values are padded to 20. For example,
                ' columns Field00 to Field04 give Count 5 and add 15 empty values.
                While Count <> 20
                    CMDComplete &= ", ''"
                    Count += 1
                End While

                cmd1.CommandText = CMDComplete & ")"
                cmd1.ExecuteNonQuery()
            Next


            MySQLITrans.Commit()

            Return True
        Catch ex As Exception
            If MySQLITrans IsNot Nothing Then MySQLITrans.Rollback()
            LogError(ex, Me.ToString & ".Import_XML")
            Return False
        Finally
            If Not cmd2 Is Nothing Then
                cmd2.Dispose()
                cmd2 = Nothing
            End If
            If Not cmd1 Is Nothing Then
                cmd1.Dispose()
                cmd1 = Nothing
            End If

            dsetData = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Each line is one item: the first value is the category name and the remaining values are its
    ''' fields. Categories are created the first time their name is seen. Every line is imported,
    ''' including a first line of headings or an empty line.
    ''' </summary>
    Public Function ImportFromCSV(ByVal File As String) As Boolean

        ' The file is opened first, so a missing file leaves no transaction open.
        Dim sr As New System.IO.StreamReader(File)
        Dim MySQLITrans As System.Data.SqlServerCe.SqlCeTransaction = cnSQL.BeginTransaction
        Dim i As Integer
        Dim Container() As String
        Dim InsertSQL As String
        Dim intMax As Integer
        Dim CategoryGUID As String
        Dim strtemp As String
        Dim Counter As Integer
        Dim Cmd1 As System.Data.SqlServerCe.SqlCeCommand
        Dim Cmd2 As System.Data.SqlServerCe.SqlCeCommand

        Try
            Cmd1 = New System.Data.SqlServerCe.SqlCeCommand
            Cmd1.CommandType = CommandType.Text
            Cmd1.Connection = cnSQL
            Cmd1.Transaction = MySQLITrans
            Cmd2 = New System.Data.SqlServerCe.SqlCeCommand
            Cmd2.CommandType = CommandType.Text
            Cmd2.Connection = cnSQL
            Cmd2.Transaction = MySQLITrans

            Do While sr.Peek >= 0
                strtemp = sr.ReadLine
                ' Replacing the quoted separator first and then every remaining semicolon means
                ' any semicolon, quoted or not, splits values. A value therefore cannot contain a
                ' semicolon or a pipe.
                strtemp = strtemp.Replace(Chr(34) & ";" & Chr(34), "|")
                strtemp = strtemp.Replace(";", "|")
                Container = strtemp.Split("|"c)
                Counter += 1

                ' Only single quotes are trimmed from the category name; the field values keep
                ' theirs and have them doubled for SQL.
                strtemp = Container(0).Trim("'"c)

                intMax = Container.GetUpperBound(0)
                Cmd1.CommandText = "SELECT GUID FROM Category WHERE Name = '" & strtemp.Replace("'", "''") & "'"
                If Cmd1.ExecuteScalar Is Nothing = True Then
                    ' New categories get the description "(Imported)" and the localized standard
                    ' label as CardDefault, the same text used as the card of every item inserted
                    ' below.
                    Cmd1.CommandText = "INSERT INTO Category (Name, Description, CardDefault) VALUES ('" & strtemp.Replace("'", "''") & "', " & "'" & "(Imported)" & "', '" & intLT.getMessage("lblStandard") & "')"
                    Cmd1.ExecuteNonQuery()
                    ' As in the lite import, the newest TimeStamp identifies the category just
                    ' inserted.
                    Cmd2.CommandText = "SELECT GUID FROM Category ORDER BY TimeStamp DESC"
                    CategoryGUID = Cmd2.ExecuteScalar.ToString
                Else
                    ' The same lookup runs a second time to read the existing GUID.
                    CategoryGUID = Cmd1.ExecuteScalar.ToString
                End If

                InsertSQL = "INSERT INTO Item (Category, Card, Field00, Field01, Field02, Field03, Field04, Field05, Field06, Field07, Field08, Field09, Field10, Field11, Field12, Field13, Field14, Field15, Field16, Field17, Field18, Field19) VALUES (" & "'" & CategoryGUID & "', '" & intLT.getMessage("lblStandard") & "'"
                ' For example, "Bank;PIN;1234" gives intMax 2. Container(1) and Container(2) fill
                ' Field00 and Field01, the loop leaves i at 3, and the padding adds 18 empty
                ' values for Field02 to Field19. Container(1) to Container(20) map to Field00 to
                ' Field19; a line with more values gives an insert that fails, and nothing is
                ' imported.
                For i = 1 To intMax
                    InsertSQL &= ", '" & Container(i).Replace("'", "''") & "'"
                Next
                While i < 21
                    InsertSQL &= ", ''"
                    i = i + 1
                End While

                Cmd1.CommandText = InsertSQL & ")"
                Cmd1.ExecuteNonQuery()

            Loop


            ' Committed only after the last line, so one bad line discards every line before it.
            MySQLITrans.Commit()

            Return True

        Catch ex As Exception
            If MySQLITrans IsNot Nothing Then MySQLITrans.Rollback()
            LogError(ex, Me.ToString & ".Import_CSV")
            Return False
        Finally
            If Not Cmd2 Is Nothing Then
                Cmd2.Dispose()
                Cmd2 = Nothing
            End If
            If Not Cmd1 Is Nothing Then
                Cmd1.Dispose()
                Cmd1 = Nothing
            End If

            ' The reader is closed on every path, after the commit or rollback.
            sr.Close()
        End Try

    End Function

#End Region

#Region "Export"

    ''' <summary>
    ''' Any existing file is deleted before export starts, so a failed export leaves no file at that
    ''' path, old or new.
    ''' </summary>
    Public Function Export_XML(ByVal File As String) As Boolean
        If System.IO.File.Exists(File) = True Then System.IO.File.Delete(File)

        Dim cmd1 As System.Data.SqlServerCe.SqlCeCommand
        Dim cmd2 As System.Data.SqlServerCe.SqlCeCommand

        Dim srdr1 As System.Data.SqlServerCe.SqlCeDataReader
        Dim srdr2 As System.Data.SqlServerCe.SqlCeDataReader
        Dim sr As System.IO.StreamWriter

        Dim sb As New System.Text.StringBuilder

        Try
            Dim x As Integer
            ' Each value is passed through XMLEscape. The Date and Time in the Export element use
            ' the local long formats and are for reading only.
            sb.Append("<?xml version=" & Chr(34) & "1.0" & Chr(34) & " encoding=" & Chr(34) & "utf-8" & Chr(34) & "?>")
            sb.Append(vbNewLine)
            sb.Append("<myCodesExport>")
            sb.Append(vbNewLine)
            sb.Append(" <Export>")
            sb.Append(vbNewLine)
            ' Writes the active safe's name only as information; ImportFromXML does not read it
            ' back.
            sb.Append("     <Safe>" & XMLEscape(clsSettings.SafeGetActive(Nothing, False, "")) & "</Safe>")
            sb.Append(vbNewLine)
            sb.Append("     <Date>" & Date.Now.ToLongDateString & "</Date>")
            sb.Append(vbNewLine)
            sb.Append("     <Time>" & Date.Now.ToLongTimeString & "</Time>")
            sb.Append(vbNewLine)
            sb.Append(" </Export>")
            sb.Append(vbNewLine)

            cmd1 = New System.Data.SqlServerCe.SqlCeCommand
            cmd1.CommandType = CommandType.Text
            cmd1.Connection = cnSQL
            cmd2 = New System.Data.SqlServerCe.SqlCeCommand
            cmd2.CommandType = CommandType.Text
            cmd2.Connection = cnSQL

            ' Runs without a transaction and only reads.
            cmd1.CommandText = "SELECT * FROM Category"
            srdr1 = cmd1.ExecuteReader

            'Kategorien
            While srdr1.Read
                ' Each category becomes its own Categories element directly under the root.
                ' ReadXml turns these repeated elements back into the Categories table that
                ' ImportFromXML reads. GUIDs are not written.
                sb.Append("<Categories>")
                sb.Append(vbNewLine)
                sb.Append("     <Name>" & XMLEscape(srdr1("Name").ToString) & "</Name>")
                sb.Append(vbNewLine)
                sb.Append("     <Description>" & XMLEscape(srdr1("Description").ToString) & "</Description>")
                sb.Append(vbNewLine)
                sb.Append("     <CardDefault>" & XMLEscape(srdr1("CardDefault").ToString) & "</CardDefault>")
                sb.Append(vbNewLine)
                sb.Append("</Categories>")
                sb.Append(vbNewLine)
            End While
            ' srdr1 is closed here because cmd1 and srdr1 are reused in the item loop to look up
            ' each item's category name.
            srdr1.Close()
            cmd2.CommandText = "SELECT * FROM Item"
            srdr2 = cmd2.ExecuteReader
            'Daten
            While srdr2.Read
                ' Each item's category GUID is resolved to the category name, because the file
                ' links items to categories by name.
                cmd1.CommandText = "SELECT * FROM Category WHERE GUID = '" & srdr2("Category").ToString & "'"
                srdr1 = cmd1.ExecuteReader
                srdr1.Read()
                sb.Append("<Items>")
                sb.Append(vbNewLine)
                sb.Append("     <Category>" & XMLEscape(srdr1("Name").ToString) & "</Category>")
                sb.Append(vbNewLine)
                sb.Append("     <Card>" & XMLEscape(srdr2("Card").ToString) & "</Card>")
                sb.Append(vbNewLine)
                srdr1.Close()
                ' The item's card decides how many fields are written: FieldCount 3 writes
                ' Field00, Field01 and Field02, and PadLeft turns 7 into "07". Columns beyond
                ' FieldCount are not exported.
                For x = 0 To CType(clsSettings.CardsGetCard(srdr2("Card").ToString)("FieldCount"), Integer) - 1
                    sb.Append("     <Field" & x.ToString.PadLeft(2, "0"c) & ">" & XMLEscape(srdr2("Field" & x.ToString.PadLeft(2, "0"c)).ToString) & "</Field" & x.ToString.PadLeft(2, "0"c) & ">")
                    sb.Append(vbNewLine)
                Next
                sb.Append("</Items>")
                sb.Append(vbNewLine)
            End While
            srdr2.Close()

            sb.Append("</myCodesExport>")

            ' The file is created only after the whole text is built. StreamWriter writes UTF-8 by
            ' default, which matches the declared encoding.
            sr = New System.IO.StreamWriter(File)
            sr.Write(sb)
            sr.Close()
            Return True
        Catch ex As Exception
            ' sr is set only if the failure happened after the file was opened.
            If Not sr Is Nothing Then sr.Close()
            ' Removes a partly written file, so a failed export leaves none behind.
            If System.IO.File.Exists(File) = True Then System.IO.File.Delete(File)
            LogError(ex, Me.ToString & ".Export_XML")
            Return False
        Finally
            ' Readers are disposed before the commands that created them.
            If Not srdr2 Is Nothing Then
                srdr2.Dispose()
                srdr2 = Nothing
            End If
            If Not cmd2 Is Nothing Then
                cmd2.Dispose()
                cmd2 = Nothing
            End If
            If Not srdr1 Is Nothing Then
                srdr1.Dispose()
                srdr1 = Nothing
            End If
            If Not cmd1 Is Nothing Then
                cmd1.Dispose()
                cmd1 = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Writes a readable listing rather than a file for re-import. Categories are sorted by name,
    ''' and each category's items are sorted by Field00. Each value is labelled with its card's name
    ''' for that field.
    ''' </summary>
    Public Function Export_Text(ByVal File As String) As Boolean
        If System.IO.File.Exists(File) = True Then System.IO.File.Delete(File)

        Dim cmd1 As System.Data.SqlServerCe.SqlCeCommand
        Dim cmd2 As System.Data.SqlServerCe.SqlCeCommand

        Dim srdr1 As System.Data.SqlServerCe.SqlCeDataReader
        Dim srdr2 As System.Data.SqlServerCe.SqlCeDataReader
        Dim sr As System.IO.StreamWriter

        Dim sb As New System.Text.StringBuilder

        Dim drow As DataRow
        Try
            sb.Append(intLT.getMessage("lblDatabase") & ":" & vbTab & clsSettings.SafeGetActive(Nothing, False, ""))
            sb.Append(vbNewLine)
            sb.Append(intLT.getMessage("lblExportDate") & ":" & vbTab & Date.Now.ToLongDateString)
            sb.Append(vbNewLine)
            sb.Append(intLT.getMessage("lblExportTime") & ":" & vbTab & Date.Now.ToLongTimeString)
            sb.Append(vbNewLine)

            Dim x As Integer

            cmd1 = New System.Data.SqlServerCe.SqlCeCommand
            cmd1.CommandType = CommandType.Text
            cmd1.Connection = cnSQL
            cmd2 = New System.Data.SqlServerCe.SqlCeCommand
            cmd2.CommandType = CommandType.Text
            cmd2.Connection = cnSQL

            cmd1.CommandText = "SELECT * FROM Category ORDER BY Name"
            srdr1 = cmd1.ExecuteReader
            'Kategorien
            While srdr1.Read
                sb.Append("################################")
                sb.Append(vbNewLine)
                sb.Append(intLT.getMessage("lblName") & ":" & vbTab & srdr1("Name").ToString)
                sb.Append(vbNewLine)
                sb.Append(intLT.getMessage("lblDescription") & ":" & vbTab & srdr1("Description").ToString)
                sb.Append(vbNewLine)
                sb.Append("_________________________________")
                sb.Append(vbNewLine)
                ' The inner reader runs on cmd2 while srdr1 is still open on cmd1, so the two
                ' commands must stay separate.
                cmd2.CommandText = "SELECT * FROM Item WHERE Category = '" & srdr1("GUID").ToString & "' ORDER BY Field00"
                srdr2 = cmd2.ExecuteReader
                'Daten
                While srdr2.Read
                    ' The card is looked up per item, because items of one category may use
                    ' different cards.
                    drow = clsSettings.CardsGetCard(srdr2("Card").ToString)
                    For x = 0 To CType(drow("FieldCount"), Integer) - 1
                        ' The label comes from the card row's FieldNN column and the value from
                        ' the item's column with the same name.
                        sb.Append(drow("Field" & x.ToString.PadLeft(2, "0"c)).ToString & ":" & vbTab & srdr2("Field" & x.ToString.PadLeft(2, "0"c)).ToString)
                        sb.Append(vbNewLine)
                    Next
                    sb.Append("---------------------------------")
                    sb.Append(vbNewLine)
                    drow = Nothing
                End While
                ' Closed before the next category opens a new reader on cmd2.
                srdr2.Close()
            End While
            srdr1.Close()

            sr = New System.IO.StreamWriter(File)
            sr.Write(sb)
            sr.Close()
            Return True
        Catch ex As Exception
            If Not sr Is Nothing Then sr.Close()
            If System.IO.File.Exists(File) = True Then System.IO.File.Delete(File)
            LogError(ex, Me.ToString & ".Export_Text")
            Return False
        Finally
            If Not srdr2 Is Nothing Then
                srdr2.Dispose()
                srdr2 = Nothing
            End If
            If Not cmd2 Is Nothing Then
                cmd2.Dispose()
                cmd2 = Nothing
            End If
            If Not srdr1 Is Nothing Then
                srdr1.Dispose()
                srdr1 = Nothing
            End If
            If Not cmd1 Is Nothing Then
                cmd1.Dispose()
                cmd1 = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Same layout as Export_Text for TAN lists. Lists are sorted by ListName, and each list's TANs
    ''' by TANID, matched through the list's GUID.
    ''' </summary>
    Public Function Export_TextTAN(ByVal File As String) As Boolean
        If System.IO.File.Exists(File) = True Then System.IO.File.Delete(File)

        Dim cmd1 As System.Data.SqlServerCe.SqlCeCommand
        Dim cmd2 As System.Data.SqlServerCe.SqlCeCommand

        Dim srdr1 As System.Data.SqlServerCe.SqlCeDataReader
        Dim srdr2 As System.Data.SqlServerCe.SqlCeDataReader
        Dim sr As System.IO.StreamWriter

        Dim sb As New System.Text.StringBuilder

        Try
            sb.Append(intLT.getMessage("lblTANLists") & ":" & vbTab & clsSettings.SafeGetActive(Nothing, False, ""))
            sb.Append(vbNewLine)
            sb.Append(intLT.getMessage("lblExportDate") & ":" & vbTab & Date.Now.ToLongDateString)
            sb.Append(vbNewLine)
            sb.Append(intLT.getMessage("lblExportTime") & ":" & vbTab & Date.Now.ToLongTimeString)
            sb.Append(vbNewLine)

            cmd1 = New System.Data.SqlServerCe.SqlCeCommand
            cmd1.CommandType = CommandType.Text
            cmd1.Connection = cnSQL
            cmd2 = New System.Data.SqlServerCe.SqlCeCommand
            cmd2.CommandType = CommandType.Text
            cmd2.Connection = cnSQL

            cmd1.CommandText = "SELECT * FROM TANList ORDER BY ListName"
            srdr1 = cmd1.ExecuteReader
            'Kategorien
            While srdr1.Read
                sb.Append("################################")
                sb.Append(vbNewLine)
                sb.Append(intLT.getMessage("lblName") & ":" & vbTab & srdr1("ListName").ToString)
                sb.Append(vbNewLine)
                sb.Append(intLT.getMessage("lblListID") & ":" & vbTab & srdr1("ListID").ToString)
                sb.Append(vbNewLine)
                sb.Append(intLT.getMessage("lblAccount") & ":" & vbTab & srdr1("Account").ToString)
                sb.Append(vbNewLine)
                sb.Append("_________________________________")
                sb.Append(vbNewLine)
                cmd2.CommandText = "SELECT * FROM TANItems WHERE ListID = '" & srdr1("GUID").ToString & "' ORDER BY TANID"
                srdr2 = cmd2.ExecuteReader
                'Daten
                While srdr2.Read
                    sb.Append(intLT.getMessage("lblTANID") & ":" & vbTab & srdr2("TANID").ToString)
                    sb.Append(vbNewLine)
                    sb.Append(intLT.getMessage("lblTAN") & ":" & vbTab & srdr2("TAN").ToString)
                    sb.Append(vbNewLine)
                    ' A UsedTime equal to SqlDateTime.MinValue marks a TAN as unused. The used
                    ' date and purpose are printed only when it differs.
                    If CType(srdr2("UsedTime"), Date) <> System.Data.SqlTypes.SqlDateTime.MinValue.Value Then
                        sb.Append(intLT.getMessage("lblTANUsedDate") & ":" & vbTab & srdr2("UsedTime").ToString)
                        sb.Append(vbNewLine)
                        sb.Append(intLT.getMessage("lblTANUsedFor") & ":" & vbTab & srdr2("UsedFor").ToString)
                        sb.Append(vbNewLine)
                    End If
                    sb.Append("---------------------------------")
                    sb.Append(vbNewLine)
                End While
                srdr2.Close()
            End While
            srdr1.Close()

            ' As in the other exports, the file is created only after all lists have been read.
            sr = New System.IO.StreamWriter(File)
            sr.Write(sb)
            sr.Close()
            Return True
        Catch ex As Exception
            If Not sr Is Nothing Then sr.Close()
            If System.IO.File.Exists(File) = True Then System.IO.File.Delete(File)
            LogError(ex, Me.ToString & ".Export_Text")
            Return False
        Finally
            If Not srdr2 Is Nothing Then
                srdr2.Dispose()
                srdr2 = Nothing
            End If
            If Not cmd2 Is Nothing Then
                cmd2.Dispose()
                cmd2 = Nothing
            End If
            If Not srdr1 Is Nothing Then
                srdr1.Dispose()
                srdr1 = Nothing
            End If
            If Not cmd1 Is Nothing Then
                cmd1.Dispose()
                cmd1 = Nothing
            End If
        End Try
    End Function

#End Region

End Class
