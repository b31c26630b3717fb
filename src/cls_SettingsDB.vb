Imports System.Data.SqlServerCe
Imports System.IO
Imports System.Text

Public Class cls_SettingsDB
    ''' <summary>
    ''' Path of the settings database file. ReConnect, the backup and restore routines, and the card
    ''' import and export all reach the same file through it after the connection has been dropped.
    ''' </summary>
    Private strConfigPath As String
    ''' <summary>
    ''' The one connection that every query method uses. The constructor opens it and the methods
    ''' assume it stays open, except backup and restore, which close it and then reopen it through
    ''' ReConnect.
    ''' </summary>
    Private cnSQL As SqlCeConnection
    '##### Settings #####
    Private _PASSWORD As String = ""
    ''' <summary>
    ''' These backing fields keep their initial values until LoadSettings overwrites them from the
    ''' Settings row.
    ''' </summary>
    Private _SAFEMODE As Boolean = True
    ''' <summary>
    ''' Holds an index from 0 to 3 that IDLESECS maps to seconds, not a number of seconds. It is
    ''' stored as-is in the IdleTime column.
    ''' </summary>
    Private _IDLETIME As Integer
    Private _SOUND As Boolean = True
    ''' <summary>
    ''' Only SetLock writes this value to the database. SaveSettings leaves it out, so changing this
    ''' property alone is not persisted.
    ''' </summary>
    Private _UNLOCKTIME As DateTime
    ''' <summary>
    ''' Raw stored path. The DEFAULTSTORAGE getter may substitute a fallback, but SaveSettings
    ''' writes this field, so the stored path is kept even while its folder is missing.
    ''' </summary>
    Private _DEFAULTSTORAGE As String
    Private _FILEOPERATION As Boolean = False
    ''' <summary>
    ''' Persisted in the Mode1 column of the Settings table.
    ''' </summary>
    Private _FONTSIZE As Integer = 0
    ''' <summary>
    ''' Read-only from outside and set only by LoadSettings, which also clears it when the last sync
    ''' is too old. SafeDelete, CardsEditCard and CardsDeleteCard check it to decide whether to log
    ''' removed keys in the Deleted table.
    ''' </summary>
    Private _DESKAVAIL As Boolean = False
    ''' <summary>
    ''' Loaded from the LastSync column. LoadSettings adds 42 days to it to decide whether DESKAVAIL
    ''' has expired.
    ''' </summary>
    Private _DESKLASTSYNC As DateTime
    '--- special lt extensions ---
    Public Property PASSWORD() As String
        Get
            Return _PASSWORD
        End Get
        Set(ByVal value As String)
            _PASSWORD = value
        End Set
    End Property
    Public Property SAFEMODE() As Boolean
        Get
            Return _SAFEMODE
        End Get
        Set(ByVal value As Boolean)
            _SAFEMODE = value
        End Set
    End Property
    Public Property IDLETIME() As Integer
        Get
            Return _IDLETIME
        End Get
        Set(ByVal value As Integer)
            _IDLETIME = value
        End Set
    End Property
    Public Property SOUND() As Boolean
        Get
            Return _SOUND
        End Get
        Set(ByVal value As Boolean)
            _SOUND = value
        End Set
    End Property
    Public Property UNLOCKTIME() As DateTime
        Get
            Return _UNLOCKTIME
        End Get
        Set(ByVal value As DateTime)
            _UNLOCKTIME = value
        End Set
    End Property
    Public Property DEFAULTSTORAGE() As String
        Get
            ' Directory.Exists returns False both for Nothing and for a missing folder. A path
            ' that was never loaded, or whose folder has since been removed, therefore yields "\My
            ' Documents".
            If System.IO.Directory.Exists(_DEFAULTSTORAGE) Then
                Return _DEFAULTSTORAGE
            Else : Return "\My Documents"
            End If
        End Get
        Set(ByVal value As String)
            _DEFAULTSTORAGE = value
        End Set
    End Property
    '--- special lt extensions ---
    Public ReadOnly Property IDLESECS() As Integer
        Get
            ' Maps the stored index to seconds; for example, index 2 gives 1800. Any other index
            ' matches no Case, so the getter ends without a Return and yields the Integer default
            ' of 0.
            Select Case IDLETIME
                Case 0 'Five Minutes
                    Return 300
                Case 1 'Fifteen Minutes
                    Return 900
                Case 2 'Half an Hour
                    Return 1800
                Case 3 'An Hour
                    Return 3600
            End Select
        End Get
    End Property
    Public Property FILEOPERATION As Boolean
        Get
            Return _FILEOPERATION
        End Get
        Set(ByVal value As Boolean)
            ' Pending window messages are processed each time the flag changes, before the new
            ' value is stored. CardImport and CardExport set it True at their start and False in
            ' their Finally blocks.
            Application.DoEvents()
            _FILEOPERATION = value
        End Set
    End Property
    Public Property FONTSIZE As Integer
        Get
            Return _FONTSIZE
        End Get
        Set(ByVal value As Integer)
            _FONTSIZE = value
        End Set
    End Property
    '##### Online Database Stuff #####
    Public ReadOnly Property DESKAVAIL() As Boolean
        Get
            Return _DESKAVAIL
        End Get
    End Property
    Public ReadOnly Property DESKLASTSYNC() As DateTime
        Get
            Return _DESKLASTSYNC
        End Get
    End Property
    '
    Public Sub New(ByVal Config As String)
        ' The connection is opened right away, so a missing file or an unreadable database makes
        ' construction itself throw.
        strConfigPath = Config
        cnSQL = New SqlCeConnection("Data Source=" & strConfigPath & ";password=YOUR_DB_PASSWORD")
        cnSQL.Open()
    End Sub

    Private Sub ReConnect()
        ' Builds a new connection object rather than reopening the old one, because SettingsBackUp
        ' and SettingsRestore dispose cnSQL and set it to Nothing before calling this.
        cnSQL = New SqlCeConnection("Data Source=" & strConfigPath & ";password=YOUR_DB_PASSWORD")
        cnSQL.Open()
    End Sub
    Public Sub ReOpenConnection()
        ' Only reopens the existing connection object. It expects cnSQL still to be assigned, so
        ' it cannot be used after Dispose has cleared it.
        If cnSQL.State = ConnectionState.Closed Then
            cnSQL.Open()
        End If
    End Sub
    Public Sub Dispose()
        ' Closes, disposes and clears the connection only when it is open. A connection that is
        ' already closed stays assigned as it is.
        If cnSQL.State = ConnectionState.Open Then
            cnSQL.Close()
            cnSQL.Dispose()
            cnSQL = Nothing
        End If
    End Sub
    '
    Public Function LoadSettings() As Boolean
        ' Fills every backing field from the Settings row, upgrading the database first when it is
        ' older than the program. Any exception returns False, and fields assigned before the
        ' failure keep their new values.
        Dim cmSQL As SqlCeCommand
        Dim drSQL As SqlCeDataReader
        Try
            cmSQL = New SqlCeCommand
            cmSQL.CommandType = CommandType.Text
            cmSQL.Connection = cnSQL
            ' The Settings table is read as a single row, and only the first row the reader
            ' returns is used.
            cmSQL.CommandText = "SELECT * FROM Settings"
            drSQL = cmSQL.ExecuteReader
            drSQL.Read()
            'Checking for a Database Update
            Dim DBVersion As New System.Version(drSQL("Version").ToString)
            If DBVersion.CompareTo(System.Reflection.Assembly.GetExecutingAssembly().GetName().Version) < 0 Then
                'Database has to be updated!
                Dim DBUpdate As New cls_DBUpdate(cnSQL)
                ' The reader is closed before the upgrade because the upgrade works through the
                ' same connection.
                drSQL.Close()
                If DBUpdate.UpdateSettingsDB(DBVersion) = False Then
                    Return False
                End If
                boolFeatureMessage = True
                ' After a successful upgrade the same SELECT runs again, so the fields below come
                ' from the upgraded row. A failed upgrade returns False with no setting loaded.
                drSQL = cmSQL.ExecuteReader
                drSQL.Read()
            End If
            With drSQL
                ' Each column goes through ToString, CInt, CBool or CDate. A NULL or unconvertible
                ' value throws partway through, and the catch then returns False.
                Me._DEFAULTSTORAGE = .Item("DefaultStorage").ToString
                Me._IDLETIME = CInt(.Item("IdleTime"))
                Me._PASSWORD = .Item("Password").ToString
                Me._SAFEMODE = CBool(.Item("SafeMode"))
                Me._SOUND = CBool(.Item("EnableSound"))
                Me._UNLOCKTIME = CDate(.Item("UnlockTime"))
                Me._FONTSIZE = CInt(.Item("Mode1"))
                Me._DESKAVAIL = CBool(.Item("DeskAvailable"))
                Me._DESKLASTSYNC = CDate(.Item("LastSync"))
                .Close()
            End With
            ' Desk availability lapses 42 days after the last sync. With a LastSync 43 days ago,
            ' LastSync plus 42 days lies in the past, so the flag is cleared both in the table and
            ' in memory. Because the condition uses And, both sides are always evaluated.
            If _DESKAVAIL And DESKLASTSYNC.AddDays(42) < DateTime.Now Then
                cmSQL.CommandText = "UPDATE Settings SET DeskAvailable = 0"
                cmSQL.ExecuteNonQuery()
                Me._DESKAVAIL = False
            End If
            Return True
        Catch eX As Exception
            Return False
        Finally
            ' The reader can still be Nothing if the failure came before ExecuteReader, hence this
            ' check. The command was created first inside the Try.
            If Not drSQL Is Nothing Then drSQL.Dispose()
            drSQL = Nothing
            cmSQL.Dispose()
            cmSQL = Nothing
        End Try
    End Function
    Public Function SaveSettings() As Boolean
        ' Writes the user-editable settings back. The UPDATE has no WHERE, so every row of
        ' Settings receives these values.
        Dim cmSQL As SqlCeCommand
        Try
            cmSQL = New SqlCeCommand
            cmSQL.CommandType = CommandType.Text
            cmSQL.Connection = cnSQL
            ' Text values are quoted with each single quote doubled, so O'Neil becomes 'O''Neil'.
            ' CInt turns True into -1 and False into 0, so SafeMode and EnableSound are stored as
            ' -1 or 0. UnlockTime, DeskAvailable and LastSync are not written here.
            cmSQL.CommandText = "UPDATE Settings SET Password = '" & _PASSWORD.Replace("'", "''") & _
                                "', SafeMode = " & CInt(_SAFEMODE) & _
                                ", IdleTime = " & _IDLETIME.ToString & _
                                ", EnableSound = " & CInt(_SOUND) & _
                                ", DefaultStorage = '" & _DEFAULTSTORAGE.Replace("'", "''") & _
                                "', Mode1 = " & _FONTSIZE.ToString
            cmSQL.ExecuteNonQuery()
            Return True
        Catch eX As Exception
            Return False
        Finally
            cmSQL.Dispose()
            cmSQL = Nothing
        End Try
    End Function
    Public Function SetLock(ByVal LockTime As Integer) As Boolean
        ' Stores a future unlock moment in every Settings row; the in-memory UNLOCKTIME is not
        ' updated.
        Dim cmSQL As SqlCeCommand
        Try
            cmSQL = New SqlCeCommand
            cmSQL.CommandType = CommandType.Text
            cmSQL.Connection = cnSQL
            ' The unlock moment is now plus LockTime minutes, formatted with the sortable "s"
            ' pattern yyyy-MM-ddTHH:mm:ss. For example, LockTime 5 at 10:00:00 stores 10:05:00 of
            ' the same day, and 0 stores the current moment.
            cmSQL.CommandText = "UPDATE Settings SET UnlockTime = '" & Format(DateTime.Now.Add(New TimeSpan(0, LockTime, 0)), "s") & "'"
            cmSQL.ExecuteNonQuery()
            Return True
        Catch eX As Exception
            Return False
        Finally
            cmSQL.Dispose()
            cmSQL = Nothing
        End Try
    End Function
    Public Function SettingsBackUp(ByVal FileName As String) As Boolean
        ' The connection is closed and disposed first so that the database file is not held open
        ' while File.Copy reads it. ReConnect in the Finally block reopens it whether or not the
        ' copy worked.
        cnSQL.Close()
        cnSQL.Dispose()
        cnSQL = Nothing
        Try
            ' File.Copy without the overwrite flag throws when FileName already exists, which is
            ' logged and returns False. The icon archive is then written at FileName followed by
            ' strExtensionZIP.
            File.Copy(strConfigPath, FileName)
            CardExportIcons(FileName)
            Return True
        Catch eX As Exception
            modMain.LogError(eX, Me.ToString & ".SettingsBackUp")
            Return False
        Finally
            ReConnect()
        End Try
    End Function
    Public Function SettingsRestore(ByVal FileName As String) As Boolean
        cnSQL.Close()
        cnSQL.Dispose()
        cnSQL = Nothing
        Try
            ' The current file is first saved as a ".bak" sibling, so a failure while overwriting
            ' it can be undone in the catch. CardImportIcons logs and swallows its own errors, so
            ' only the file operations can trigger that undo.
            File.Copy(strConfigPath, strConfigPath & ".bak", True)
            File.Copy(FileName, strConfigPath, True)
            CardImportIcons(FileName)
            File.Delete(strConfigPath & ".bak")
            Return True
        Catch eX As Exception
            modMain.LogError(eX, Me.ToString & ".SettingsRestore")
            ' Puts the saved copy back after a failed restore. The ".bak" file is left on disk in
            ' this case.
            If File.Exists(strConfigPath & ".bak") Then File.Copy(strConfigPath & ".bak", strConfigPath, True)
            Return False
        Finally
            ReConnect()
        End Try
    End Function
    'Cards
    Private Sub CardImportIcons(ByVal FileName As String)
        Try
            ' The icon archive is looked up at the given path followed by strExtensionZIP. When it
            ' is absent nothing happens, and any error is only logged, so callers never see an
            ' icon failure.
            If File.Exists(FileName & strExtensionZIP) Then
                Dim myZip As New Resco.IO.ZipArchive(FileName & strExtensionZIP, Resco.IO.ZipArchiveMode.Open, FileShare.Read)
                ' Entries from the archive root are extracted into the icons folder under
                ' strAppPath.
                myZip.Extract("\", strAppPath & "\icons\", Nothing)
                myZip.Close()
            End If
        Catch eX As Exception
            modMain.LogError(eX, Me.ToString & ".CardImportIcons")
        End Try
    End Sub
    Private Sub CardExportIcons(ByVal FileName As String)
        Try
            Dim myZip As Resco.IO.ZipArchive
            ' An existing archive at that path is opened and extended, otherwise a new one is
            ' created. In both cases the icons folder under strAppPath is added at the archive
            ' root.
            If File.Exists(FileName & strExtensionZIP) Then
                myZip = New Resco.IO.ZipArchive(FileName & strExtensionZIP, Resco.IO.ZipArchiveMode.Open, FileShare.ReadWrite)
            Else : myZip = New Resco.IO.ZipArchive(FileName & strExtensionZIP, Resco.IO.ZipArchiveMode.Create, FileShare.ReadWrite)
            End If
            myZip.Add(strAppPath & "\icons\", "\", True, Nothing)
            myZip.Close()
        Catch eX As Exception
            modMain.LogError(eX, Me.ToString & ".CardExportIcons")
        End Try
    End Sub
    Public Function CardImport(ByVal File As String) As Boolean
        '<?xml version="1.0" encoding="utf-8" ?> 
        '<myCodesCards>
        ' <Card>
        '     <Name>lblPassport</Name>
        '     <Icon>pass.png</Icon>
        '     <Field00>123|lblText</Field00>
        '     <Field01>lblText</Field01>
        '     <Field02>lblText</Field02>
        '     <Field03>lblText</Field03>
        '     <Field04>lblText</Field04>
        '     <Field05>lblText</Field05>
        '     <Field06>lblText</Field06>
        '     <Field07>lblText</Field07>
        '     <Field08>lblText</Field08>
        '     <Field09>lblText</Field09>
        '     <Field10>lblPassportBorn|lblDate</Field10>
        '     <Field11>lblPassportCountry|lblText</Field11>
        '     <Field12>lblPassportIssue|lblDate</Field12>
        '     <Field13>lblPassportExpiry|lblDate</Field13>
        '     <Field14>lblText</Field14>
        '     <Field15>lblText</Field15>
        '     <Field16>lblText</Field16>
        '     <Field17>lblText</Field17>
        '     <Field18>lblText</Field18>
        '     <Field19>lblText</Field19>
        ' </Card>
        '</myCodesCards>
        Dim myData As New DataSet
        ' Imports cards from the XML layout shown above as new Cards rows, all in one transaction,
        ' then pulls in the matching icon archive.
        Dim cmSQL As SqlCeCommand
        Dim myDataRow As DataRow
        Dim myTran As SqlCeTransaction
        FILEOPERATION = True
        Try
            ' ReadXml infers a table from the file, so Tables(0) holds one row per Card element.
            ' The code below treats columns 0 and 1 as Name and Icon and every column from index 2
            ' on as a field.
            myData.ReadXml(File)
            ' All inserts share this transaction, so one failed card undoes every card already
            ' inserted from the same file.
            myTran = cnSQL.BeginTransaction
            cmSQL = New SqlCeCommand
            cmSQL.CommandType = CommandType.Text
            cmSQL.Connection = cnSQL
            cmSQL.Transaction = myTran
            For Each myDataRow In myData.Tables(0).Rows
                With cmSQL
                    ' The column list always names all twenty FieldNN/TypeNN pairs. The loops
                    ' below must therefore append exactly twenty value pairs before FieldCount.
                    .CommandText = "INSERT INTO Cards (Name, Icon, " & _
                                    "Field00, Type00, Field01, Type01, Field02, Type02, Field03, Type03, Field04, Type04, Field05, Type05, Field06, Type06, Field07, Type07, Field08, Type08, Field09, Type09, " & _
                                    "Field10, Type10, Field11, Type11, Field12, Type12, Field13, Type13, Field14, Type14, Field15, Type15, Field16, Type16, Field17, Type17, Field18, Type18, Field19, Type19, " & _
                                    "FieldCount) VALUES ('" & _
                                    myDataRow.Item("Name").ToString.Replace("'", "''") & "', '" & _
                                    myDataRow.Item("Icon").ToString.Replace("'", "''") & "', "
                    Dim i As Integer = 0
                    ' Each non-empty field is split at '|': part 1 becomes the field text and part
                    ' 0, passed through CInt, its type, so "123|lblText" gives 'lblText', 123. An
                    ' empty field adds '', 0 and is not counted. A value without '|' has no part 1
                    ' and throws, which reaches the outer catch and rolls back the whole import.
                    For y As Integer = 2 To myDataRow.Table.Columns.Count - 1
                        If Not myDataRow(y).ToString = "" Then
                            .CommandText &= "'" & myDataRow.Item(y).ToString.Split("|"c)(1).Replace("'", "''") & "', " & _
                                            CInt(myDataRow.Item(y).ToString.Split("|"c)(0)).ToString & ", "
                            i += 1
                        Else
                            cmSQL.CommandText &= "'', 0, "
                        End If
                    Next y
                    ' Pads the remaining pairs up to Field19. With Name, Icon and Field00 to
                    ' Field09 the table has 12 columns, so the first loop writes pairs 0 to 9 and
                    ' this loop runs z from 10 to 19, making twenty pairs. With all twenty fields
                    ' present, z starts at 20 and the loop does not run.
                    For z As Integer = myDataRow.Table.Columns.Count - 2 To 19
                        cmSQL.CommandText &= "'', 0, "
                    Next z
                    ' FieldCount is the number of non-empty fields, not the position of the last
                    ' one.
                    cmSQL.CommandText &= CStr(i) & ")"
                End With
                Try
                    cmSQL.ExecuteNonQuery()
                Catch SQLError As SqlCeException
                    ' Native error 25016 is ignored, so that card is skipped and the import
                    ' carries on. Any other database error rolls everything back and returns
                    ' False, and the Finally block still runs.
                    Select Case SQLError.NativeError
                        Case 25016
                        Case Else
                            myTran.Rollback()
                            Return False
                    End Select
                End Try
            Next
            myTran.Commit()
            Return True
        Catch eX As Exception
            If Not (myTran Is Nothing) Then myTran.Rollback()
            modMain.LogError(eX, Me.ToString & ".CardImport")
            Return False
        Finally
            myData = Nothing
            If Not (cmSQL Is Nothing) Then
                cmSQL.Dispose()
                cmSQL = Nothing
            End If
            ' The function name holds the value already given to Return, so icons are extracted
            ' only when the import returns True.
            If CardImport Then CardImportIcons(File)
            FILEOPERATION = False
        End Try
    End Function
    Public Function CardExport(ByVal File As String) As Boolean
        ' Schema
        '<?xml version="1.0" encoding="utf-8" ?> 
        '<myCodesCards>
        ' <Card>
        '     <Name>lblPassport</Name>
        '     <Icon>pass.png</Icon>
        '     <Field00>123|lblText</Field00>
        '     <Field01>lblText</Field01>
        '     <Field02>lblText</Field02>
        '     <Field03>lblText</Field03>
        '     <Field04>lblText</Field04>
        '     <Field05>lblText</Field05>
        '     <Field06>lblText</Field06>
        '     <Field07>lblText</Field07>
        '     <Field08>lblText</Field08>
        '     <Field09>lblText</Field09>
        '     <Field10>lblPassportBorn|lblDate</Field10>
        '     <Field11>lblPassportCountry|lblText</Field11>
        '     <Field12>lblPassportIssue|lblDate</Field12>
        '     <Field13>lblPassportExpiry|lblDate</Field13>
        '     <Field14>lblText</Field14>
        '     <Field15>lblText</Field15>
        '     <Field16>lblText</Field16>
        '     <Field17>lblText</Field17>
        '     <Field18>lblText</Field18>
        '     <Field19>lblText</Field19>
        ' </Card>
        '</myCodesCards>
        If System.IO.File.Exists(File) Then System.IO.File.Delete(File)
        Dim xRoot As New System.Text.StringBuilder
        ' The XML is built by hand in a StringBuilder and written to disk in one step only after
        ' every row has been read. A database failure therefore never leaves a half-written
        ' export, and any earlier file at the path has already been deleted.
        Dim cmSQL As SqlCeCommand
        Dim drSQL As SqlCeDataReader
        Dim i As Integer
        Dim xWriter As StreamWriter
        FILEOPERATION = True
        Try
            xRoot.Append("<?xml version=""1.0"" encoding=""utf-8""?>")
            xRoot.Append(vbNewLine)
            xRoot.Append("<myCodesCards>")
            xRoot.Append(vbNewLine)
            cmSQL = New SqlCeCommand
            cmSQL.CommandType = CommandType.Text
            cmSQL.Connection = cnSQL
            ' Rows with Standard equal to 1 are not exported.
            cmSQL.CommandText = "SELECT * FROM Cards WHERE Standard != 1"
            drSQL = cmSQL.ExecuteReader()
            While drSQL.Read
                With drSQL
                    xRoot.Append(" <Card>")
                    xRoot.Append(vbNewLine)
                    xRoot.Append("     <Name>" & modMain.XMLEscape(.Item("Name").ToString) & "</Name>")
                    xRoot.Append(vbNewLine)
                    xRoot.Append("     <Icon>" & modMain.XMLEscape(.Item("Icon").ToString) & "</Icon>")
                    xRoot.Append(vbNewLine)
                    ' Each non-empty FieldNN is written as "type|text", the same order CardImport
                    ' splits back. For example, Type10 = 3 with Field10 = "Born" gives
                    ' <Field10>3|Born</Field10>. Empty fields are omitted, and only Name, Icon and
                    ' the field text go through XMLEscape.
                    For i = 0 To 19
                        If Not .Item("Field" & i.ToString.PadLeft(2, "0"c)).ToString = "" Then
                            xRoot.Append("     <Field" & i.ToString.PadLeft(2, "0"c) & ">" & _
                            .Item("Type" & i.ToString.PadLeft(2, "0"c)).ToString & "|" & modMain.XMLEscape(.Item("Field" & i.ToString.PadLeft(2, "0"c)).ToString) & "</Field" & i.ToString.PadLeft(2, "0"c) & ">")
                            xRoot.Append(vbNewLine)
                        End If
                    Next i
                    xRoot.Append(" </Card>")
                    xRoot.Append(vbNewLine)
                End With
            End While
            drSQL.Close()
            xRoot.Append("</myCodesCards>")
            xWriter = New StreamWriter(File)
            xWriter.Write(xRoot)
            xWriter.Close()
            Return True
        Catch eX As Exception
            ' On failure the partial output is closed and deleted, so no incomplete export remains
            ' at the path.
            If Not xWriter Is Nothing Then xWriter.Close()
            If System.IO.File.Exists(File) Then System.IO.File.Delete(File)
            modMain.LogError(eX, Me.ToString & ".CardExport")
            Return False
        Finally
            If Not (drSQL Is Nothing) Then
                drSQL.Dispose()
                drSQL = Nothing
            End If
            If Not (cmSQL Is Nothing) Then
                cmSQL.Dispose()
                cmSQL = Nothing
            End If
            ' As in CardImport, the function name carries the returned value, so the icon archive
            ' is written beside the export only after a successful export.
            If CardExport Then CardExportIcons(File)
            FILEOPERATION = False
        End Try
    End Function
    'Safes
    Public Function SafeCreate(ByVal Name As String, ByVal File As String, Optional ByVal Safe As Boolean = False, Optional ByVal Password As String = "") As Boolean
        ' The folder is built from path parts 1 and 2. For example, "\Storage\Safes\a.sdf" splits
        ' into "", "Storage", "Safes" and "a.sdf", so "\Storage\Safes" is created if missing. A
        ' path such as "\a.sdf" has no part 2 and throws here, outside any Try, so the exception
        ' reaches the caller.
        If Not Directory.Exists("\" & File.Split("\"c)(1) & "\" & File.Split("\"c)(2)) Then
            Directory.CreateDirectory("\" & File.Split("\"c)(1) & "\" & File.Split("\"c)(2))
        End If
        ' Any file already at the target path is removed before the engine creates a new database
        ' there.
        If System.IO.File.Exists(File) Then System.IO.File.Delete(File)
        ' Creates the safe in three stages: the empty database, then its tables over a local
        ' connection, then its registration in this settings database. A failure after the file
        ' exists deletes the file again.
        Dim myEngine As SqlCeEngine
        Try
            ' With Safe set the database is created encrypted under Password. Otherwise no
            ' password is used and Password is ignored.
            If Safe Then
                myEngine = New SqlCeEngine("data source=" & File & ";password=" & Password & ";encrypt database=TRUE")
            Else : myEngine = New SqlCeEngine("data source=" & File)
            End If
            ' Only a SqlCeException from creation is caught, returning False. The Finally block
            ' disposes the engine in both cases.
            myEngine.CreateDatabase()
        Catch SQLError As SqlCeException
            Return False
        Finally
            If Not myEngine Is Nothing Then
                myEngine.Dispose()
                myEngine = Nothing
            End If
        End Try
        Dim cnLocal As SqlCeConnection
        ' The new file is opened with the same password and encryption options it was created
        ' with, so the tables below are built inside it.
        If Safe Then
            cnLocal = New SqlCeConnection("data source=" & File & ";password=" & Password & ";encrypt database=TRUE")
        Else : cnLocal = New SqlCeConnection("data source=" & File)
        End If
        Dim myCommand As SqlCeCommand
        cnLocal.Open()
        Try
            myCommand = New SqlCeCommand
            myCommand.CommandType = CommandType.Text
            ' Category, Item, FileStore and TANList each key on a GUID filled by NEWID(). Those
            ' four and TANItems also carry TimeStamp and Synced columns, defaulting to the current
            ' time and to 0.
            myCommand.Connection = cnLocal
            'Categories
            myCommand.CommandText = "CREATE TABLE Category ( " & _
                                            "GUID uniqueidentifier NOT NULL ROWGUIDCOL DEFAULT NEWID() PRIMARY KEY, " & _
                                            "Name nvarchar(128) NOT NULL, " & _
                                            "Description nvarchar(255) DEFAULT '', " & _
                                            "CardDefault nvarchar(64) DEFAULT '', " & _
                                            "Active int DEFAULT 0, " & _
                                            "TimeStamp datetime DEFAULT GETDATE(), " & _
                                            "Synced int DEFAULT 0)"
            myCommand.ExecuteNonQuery()
            'Cards
            myCommand.CommandText = "CREATE TABLE Item ( " & _
                                            "GUID uniqueidentifier NOT NULL ROWGUIDCOL DEFAULT NEWID() PRIMARY KEY, " & _
                                            "Category uniqueidentifier NOT NULL, " & _
                                            "Card nvarchar(64) DEFAULT '', " & _
                                            "Field00 nvarchar(255) NOT NULL, " & _
                                            "Field01 ntext DEFAULT '', Field02 ntext DEFAULT '', Field03 ntext DEFAULT '', Field04 ntext DEFAULT '', Field05 ntext DEFAULT '', Field06 ntext DEFAULT '', Field07 ntext DEFAULT '', Field08 ntext DEFAULT '', Field09 ntext DEFAULT '', Field10 ntext DEFAULT '', Field11 ntext DEFAULT '', Field12 ntext DEFAULT '', Field13 ntext DEFAULT '', Field14 ntext DEFAULT '', Field15 ntext DEFAULT '', Field16 ntext DEFAULT '', Field17 ntext DEFAULT '', Field18 ntext DEFAULT '', Field19 ntext DEFAULT '', " & _
                                            "TimeStamp datetime DEFAULT GETDATE(), " & _
                                            "Synced int DEFAULT 0)"
            myCommand.ExecuteNonQuery()
            'FileStore
            myCommand.CommandText = "CREATE TABLE FileStore ( " & _
                                            "GUID uniqueidentifier NOT NULL ROWGUIDCOL DEFAULT NEWID() PRIMARY KEY, " & _
                                            "Name nvarchar(255) NOT NULL, " & _
                                            "Description ntext DEFAULT '', " & _
                                            "Path nvarchar(255) DEFAULT '', " & _
                                            "Type int DEFAULT 0, " & _
                                            "CheckOut int DEFAULT 0, " & _
                                            "TimeStamp datetime DEFAULT GETDATE(), " & _
                                            "FileData image NOT NULL, " & _
                                            "Synced int DEFAULT 0)"
            myCommand.ExecuteNonQuery()
            'TANList 
            myCommand.CommandText = "CREATE TABLE TANList ( " & _
                                            "GUID uniqueidentifier NOT NULL ROWGUIDCOL DEFAULT NEWID() PRIMARY KEY, " & _
                                            "ListName nvarchar(255) NOT NULL, " & _
                                            "ListID nvarchar(64) DEFAULT '', " & _
                                            "Account nvarchar(255) DEFAULT '', " & _
                                            "Type int DEFAULT 0, " & _
                                            "TimeStamp datetime DEFAULT GETDATE(), " & _
                                            "Synced int DEFAULT 0)"
            myCommand.ExecuteNonQuery()
            'TANItems 
            myCommand.CommandText = "CREATE TABLE TANItems ( " & _
                                            "ListID uniqueidentifier NOT NULL, " & _
                                            "TANID int DEFAULT 0, " & _
                                            "TAN nvarchar(16) DEFAULT '', " & _
                                            "UsedFor nvarchar(255) DEFAULT ''," & _
                                            "UsedTime datetime DEFAULT '" & SqlTypes.SqlDateTime.MinValue.ToString & "', " & _
                                            "TimeStamp datetime DEFAULT GETDATE(), " & _
                                            "Synced int DEFAULT 0, " & _
                                            "PRIMARY KEY (ListID, TANID) )"
            ' TANItems is keyed by the pair (ListID, TANID), so the same TANID may repeat across
            ' lists but not within one list. UsedTime defaults to the text of the SQL minimum
            ' datetime.
            myCommand.ExecuteNonQuery()
            'Deleted
            myCommand.CommandText = "CREATE TABLE Deleted ( " & _
                                            "TableName nvarchar(100) NOT NULL, " & _
                                            "FieldName nvarchar(100) NOT NULL, " & _
                                            "KeyValue nvarchar(100) NOT NULL)"
            ' Deleted records, for each removed row, the table name, the key column and the key
            ' value. The settings database's own Deleted table is filled the same way by
            ' SafeDelete and by the card methods.
            myCommand.ExecuteNonQuery()
            'Settings
            myCommand.CommandText = "CREATE TABLE Settings ( Version nvarchar(16) NOT NULL, Mode1 int DEFAULT 0, Mode2 int DEFAULT 0, Mode3 int DEFAULT 0, " & _
                                            "TimeStamp datetime DEFAULT GETDATE(), DeskAvailable int DEFAULT 0, LastSync datetime)"
            myCommand.ExecuteNonQuery()
            ' The single Settings row records the running assembly version and a LastSync of
            ' CStr(DateTime.MinValue). Every other Settings column takes its default.
            myCommand.CommandText = "INSERT INTO Settings ( Version, LastSync ) VALUES ( '" & System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString & _
            "' ,'" & CStr(DateTime.MinValue) & "' )"
            myCommand.ExecuteNonQuery()
            'Save and Close
            myCommand.Dispose()
            cnLocal.Close()
            cnLocal.Dispose()
        Catch ex As Exception
            If Not myCommand Is Nothing Then
                myCommand.Dispose()
                myCommand = Nothing
            End If
            If Not cnSQL Is Nothing Then
                cnLocal.Close()
                cnLocal.Dispose()
            End If
            ' Any failure while building the tables deletes the new file, so a half-built safe is
            ' not left on disk.
            System.IO.File.Delete(File)
            modMain.LogError(ex, Me.ToString & ".SafeCreate")
            Return False
        End Try
        ' Registration happens only after the safe file is complete. Both statements share a
        ' transaction, so the previously active safe is deactivated only if the new row is
        ' inserted, and on failure the new file is deleted again.
        Dim myTran As SqlCeTransaction = cnSQL.BeginTransaction
        Dim cmSQL As SqlCeCommand
        Try
            cmSQL = New SqlCeCommand
            cmSQL.CommandType = CommandType.Text
            cmSQL.Connection = cnSQL
            cmSQL.Transaction = myTran
            cmSQL.CommandText = "UPDATE Safes SET Active = 0"
            cmSQL.ExecuteNonQuery()
            ' The new entry is inserted as Active = 1, with Encrypted stored as CInt(Safe), that
            ' is -1 when encrypted and 0 when not. These are the same values
            ' SafePasswordStateChange writes.
            cmSQL.CommandText = "INSERT INTO Safes (Name, Path, Encrypted, Active, Synced) VALUES ('" & Name.Replace("'", "''") & "', '" & _
                                File.Replace("'", "''") & "', " & CInt(Safe) & ", 1, 0)"
            cmSQL.ExecuteNonQuery()
            myTran.Commit()
            Return True
        Catch eX As Exception
            If Not (myTran Is Nothing) Then myTran.Rollback()
            System.IO.File.Delete(File)
            Return False
        Finally
            If Not (cmSQL Is Nothing) Then
                cmSQL.Dispose()
                cmSQL = Nothing
            End If
        End Try
    End Function
    Public Function SafeAdd(ByVal Name As String, ByVal File As String, Optional ByVal Safe As Boolean = False) As Boolean
        Dim cmSQL As SqlCeCommand
        Try
            cmSQL = New SqlCeCommand
            cmSQL.CommandType = CommandType.Text
            cmSQL.Connection = cnSQL
            ' Registers an existing safe file without opening it and without changing other rows.
            ' The new entry starts inactive and unsynced.
            cmSQL.CommandText = "INSERT INTO Safes (Name, Path, Encrypted, Active, Synced) VALUES ('" & Name.Replace("'", "''") & "', '" & _
                                File.Replace("'", "''") & "', " & CInt(Safe) & ", 0, 0)"
            cmSQL.ExecuteNonQuery()
            Return True
        Catch eX As Exception
            Return False
        Finally
            If Not (cmSQL Is Nothing) Then
                cmSQL.Dispose()
                cmSQL = Nothing
            End If
        End Try
    End Function
    Public Function SafeEdit(ByVal ID As String, ByVal Name As String, ByVal File As String) As Boolean
        ' The row update and the file move share a transaction, so a move that throws rolls back
        ' the Name/Path change.
        Dim myTran As SqlCeTransaction = cnSQL.BeginTransaction
        Dim cmSQL As SqlCeCommand
        Dim cmUpdate As SqlCeCommand
        Dim drSQL As SqlCeDataReader

        cmSQL = New SqlCeCommand
        cmSQL.CommandType = CommandType.Text
        cmSQL.Connection = cnSQL
        cmUpdate = New SqlCeCommand
        cmUpdate.CommandType = CommandType.Text
        cmUpdate.Connection = cnSQL
        cmUpdate.Transaction = myTran
        cmSQL.CommandText = "SELECT * FROM Safes WHERE GUID = '" & ID.Replace("'", "''") & "'"
        Try
            drSQL = cmSQL.ExecuteReader
            Do While drSQL.Read
                ' The row is rewritten only when the name or path differs from what is stored, and
                ' Synced is reset to 0. The old path is taken from the reader row, which still
                ' holds the value from before the update.
                If Not drSQL("Name").ToString = Name Or Not drSQL("Path").ToString = File Then
                    cmUpdate.CommandText = "UPDATE Safes SET Name = '" & Name.Replace("'", "''") & _
                                               "', Path = '" & File.Replace("'", "''") & "', Synced = 0 WHERE GUID = '" & ID.Replace("'", "''") & "'"
                    cmUpdate.ExecuteNonQuery()
                    ' Uses the same two-part folder rule as SafeCreate, so for
                    ' "\Storage\Safes\b.sdf" the folder "\Storage\Safes" is created before the
                    ' move. File.Move throws when the target already exists, which rolls the
                    ' update back.
                    If Not Directory.Exists("\" & File.Split("\"c)(1) & "\" & File.Split("\"c)(2)) Then
                        Directory.CreateDirectory("\" & File.Split("\"c)(1) & "\" & File.Split("\"c)(2))
                    End If
                    System.IO.File.Move(drSQL("Path").ToString, File)
                End If
            Loop
            drSQL.Close()
            myTran.Commit()
            Return True
        Catch SQLError As Exception
            If Not drSQL Is Nothing Then drSQL.Close()
            If Not (myTran Is Nothing) Then myTran.Rollback()
            modMain.LogError(SQLError, Me.ToString & ".SafeEdit")
            Return False
        Finally
            If Not (drSQL Is Nothing) Then
                drSQL.Dispose()
                drSQL = Nothing
            End If
            If Not (cmUpdate Is Nothing) Then
                cmUpdate.Dispose()
                cmUpdate = Nothing
            End If
            If Not (cmSQL Is Nothing) Then
                cmSQL.Dispose()
                cmSQL = Nothing
            End If
        End Try
    End Function
    Public Function SafeDelete(ByVal ID As String, Optional ByVal DeleteFile As Boolean = False, Optional ByVal File As String = "") As Boolean
        Dim myTran As SqlCeTransaction = cnSQL.BeginTransaction
        Dim cmSQL As SqlCeCommand
        cmSQL = New SqlCeCommand
        cmSQL.CommandType = CommandType.Text
        cmSQL.Connection = cnSQL
        cmSQL.Transaction = myTran
        cmSQL.CommandText = "DELETE FROM Safes WHERE GUID = '" & ID.Replace("'", "''") & "'"
        Try
            cmSQL.ExecuteNonQuery()
            ' With desk sync available the removal is logged in Deleted. The key is written with
            ' its quotes, so an ID abc is stored as the text 'abc'.
            If DESKAVAIL Then
                cmSQL.CommandText = "INSERT INTO Deleted (TableName, FieldName, KeyValue) VALUES ('Safes', 'GUID', '''" & _
                                    ID.Replace("'", "''") & "''')"
                cmSQL.ExecuteNonQuery()
            End If
            ' The file is deleted before the commit. If File.Delete throws, the row deletion is
            ' rolled back and the registration stays. When DeleteFile is False the File argument
            ' is not used.
            If DeleteFile Then System.IO.File.Delete(File)
            myTran.Commit()
            Return True
        Catch eX As Exception
            If Not (myTran Is Nothing) Then myTran.Rollback()
            modMain.LogError(eX, Me.ToString & ".SafeDelete")
            Return False
        Finally
            If Not (cmSQL Is Nothing) Then
                cmSQL.Dispose()
                cmSQL = Nothing
            End If
        End Try
    End Function
    Public Function SafeGetList() As DataTable
        ' Returns a detached table of every registered safe, sorted by Name. Fill uses the shared
        ' connection, which is already open and stays open.
        Dim myAdapter As New SqlCeDataAdapter
        Dim ds As DataSet
        Dim dt As DataTable
        ds = New DataSet("Safes")
        myAdapter.SelectCommand = New SqlCeCommand("SELECT * FROM Safes ORDER BY Name", cnSQL)
        myAdapter.Fill(ds)
        myAdapter.Dispose()
        myAdapter = Nothing
        dt = ds.Tables(0)
        Return dt
    End Function
    Public Function SafeSetActive(ByVal ID As String) As Boolean
        ' Clearing every Active flag and then setting one inside a single transaction leaves at
        ' most one active safe. An ID that matches no row leaves none active.
        Dim myTran As SqlCeTransaction = cnSQL.BeginTransaction
        Dim cmSQL As SqlCeCommand
        Try
            cmSQL = New SqlCeCommand
            cmSQL.CommandType = CommandType.Text
            cmSQL.Connection = cnSQL
            cmSQL.Transaction = myTran
            cmSQL.CommandText = "UPDATE Safes SET Active = 0"
            cmSQL.ExecuteNonQuery()
            cmSQL.CommandText = "UPDATE Safes SET Active = 1 WHERE GUID = '" & ID.Replace("'", "''") & "'"
            cmSQL.ExecuteNonQuery()
            myTran.Commit()
            Return True
        Catch eX As Exception
            If Not (myTran Is Nothing) Then myTran.Rollback()
            Return False
        Finally
            If Not (cmSQL Is Nothing) Then
                cmSQL.Dispose()
                cmSQL = Nothing
            End If
        End Try
    End Function
    Public Function SafeGetActive(ByRef Path As String, ByRef Safe As Boolean, Optional ByRef ID As String = "") As String
        Dim myID As String = ""
        Dim cmSQL As New SqlCeCommand
        cmSQL.CommandType = CommandType.Text
        cmSQL.Connection = cnSQL
        cmSQL.CommandText = "SELECT * FROM Safes WHERE Active = 1"
        Dim drSQL As SqlCeDataReader
        Dim myName As String
        Try
            ' If several rows are active, the loop ends with the values of the last one read. The
            ' ByRef Path and Safe are overwritten for each row.
            drSQL = cmSQL.ExecuteReader
            While drSQL.Read
                Path = drSQL.Item("Path").ToString
                Safe = CBool(drSQL.Item("Encrypted"))
                myName = drSQL.Item("Name").ToString
                myID = drSQL.Item("GUID").ToString
            End While
            ' myName is still Nothing when no row was active, and VB string comparison treats
            ' Nothing as equal to "". The first safe by name is then chosen. With no safes at all,
            ' Path and Safe keep the caller's values and the result is Nothing.
            If myName = "" Then
                drSQL.Close()
                cmSQL.CommandText = "SELECT * FROM Safes ORDER BY Name ASC"
                drSQL = cmSQL.ExecuteReader
                If drSQL.Read Then
                    Path = drSQL.Item("Path").ToString
                    Safe = CBool(drSQL.Item("Encrypted"))
                    myName = drSQL.Item("Name").ToString
                    myID = drSQL.Item("GUID").ToString
                End If
            End If
            SafeGetActive = myName
        Catch SQLError As SqlCeException
            Return ""
        Finally
            If Not drSQL Is Nothing Then
                drSQL.Close()
                drSQL.Dispose()
                drSQL = Nothing
            End If
            If Not (cmSQL Is Nothing) Then
                cmSQL.Dispose()
                cmSQL = Nothing
            End If
            ' The chosen safe is marked active again, so a fallback choice becomes the stored
            ' active safe and several active rows are reduced to one. This also runs after a
            ' caught SqlCeException if an ID had been read, and ID receives the GUID, or "" when
            ' none was found.
            If Not myID = "" Then SafeSetActive(myID)
            ID = myID
        End Try
    End Function
    Public Function SafeGetData(ByVal ID As String, Optional ByRef Path As String = "") As String
        Dim drSQL As SqlCeDataReader
        Dim cmSQL As New SqlCeCommand
        cmSQL.CommandType = CommandType.Text
        cmSQL.Connection = cnSQL
        cmSQL.CommandText = "SELECT * FROM Safes WHERE GUID = '" & ID.Replace("'", "''") & "'"
        Try
            drSQL = cmSQL.ExecuteReader
            ' Returns at the first matching row: Path receives the stored path and the result is
            ' "True" or "False" from Encrypted. With no match the loop ends without a Return, the
            ' function yields Nothing, and SafeClean then matches neither of its cases.
            While drSQL.Read
                Path = drSQL.Item("Path").ToString
                Return CBool(drSQL.Item("Encrypted")).ToString
            End While
        Catch SQLError As SqlCeException
            Return ""
        Finally
            If Not drSQL Is Nothing Then
                drSQL.Close()
                drSQL.Dispose()
                drSQL = Nothing
            End If
            If Not (cmSQL Is Nothing) Then
                cmSQL.Dispose()
                cmSQL = Nothing
            End If
        End Try
    End Function
    Public Function SafeClean(ByVal ID As String, Optional ByVal Pass As String = "", Optional ByRef WrongPass As Boolean = False) As Boolean
        'ID,path outputs active save
        Dim ActSave As String
        ' ActSave receives the safe's path through the ByRef argument. An unknown ID gives an
        ' ActEncrypted value that matches neither case, so the function returns False without
        ' touching any file.
        Dim ActEncrypted As String = SafeGetData(ID, ActSave)
        Dim myEngine As SqlCeEngine
        Try
            Select Case ActEncrypted
                Case True.ToString
                    ' Compact writes a copy at the path plus ".tmp", for example
                    ' "\Storage\a.sdf.tmp", using the same password and encryption. The original
                    ' is then deleted and the copy renamed over it, so an error inside Compact
                    ' leaves the original unchanged.
                    myEngine = New SqlCeEngine("Data Source=" & ActSave & ";password=" & Pass & ";encrypt database=TRUE")
                    myEngine.Compact("Data Source=" & ActSave & ".tmp;password=" & Pass & ";encrypt database=TRUE")
                    myEngine.Dispose()
                Case False.ToString
                    myEngine = New SqlCeEngine("Data Source=" & ActSave)
                    myEngine.Compact("Data Source=" & ActSave & ".tmp")
                    myEngine.Dispose()
                Case Else
                    Return False
            End Select
            File.Delete(ActSave)
            File.Move(ActSave & ".tmp", ActSave)
            Return True
        Catch SQLError As SqlCeException
            modMain.LogError(SQLError, Me.ToString & ".SafeClean")
            Select Case SQLError.NativeError
                ' A wrong password sets WrongPass and leaves the catch with no Return, so the
                ' function returns its default False. Other database errors clear WrongPass and
                ' return False. Exceptions of other types, such as those from File.Move, reach the
                ' caller.
                Case 28550 'Wrong Password
                    WrongPass = True
                Case Else
                    WrongPass = False
                    Return False
            End Select
        Finally
            If Not (myEngine Is Nothing) Then
                myEngine.Dispose()
                myEngine = Nothing
            End If
        End Try
    End Function
    Public Function SafePasswordChange(ByVal OldPass As String, ByVal NewPass As String, ByRef WrongPass As Boolean) As Boolean
        ' Works on the safe currently open through clsSafe. It is closed first, compacted into a
        ' ".tmp" copy encrypted with NewPass that replaces the original, then reopened with
        ' NewPass, and the result of that reopen is returned.
        Dim ActSave As String = clsSafe.DBPATH
        Dim myEngine As SqlCeEngine
        Try
            clsSafe.SafeClose()
            myEngine = New SqlCeEngine("Data Source=" & ActSave & ";password=" & OldPass & ";encrypt database=TRUE")
            myEngine.Compact("Data Source=" & ActSave & ".tmp;password=" & NewPass & ";encrypt database=TRUE")
            myEngine.Dispose()
            File.Delete(ActSave)
            File.Move(ActSave & ".tmp", ActSave)
            Return clsSafe.SafeOpen(NewPass)
        Catch SQLError As SqlCeException
            ' When Compact fails, the original file is unchanged and the safe is left closed. A
            ' wrong OldPass sets WrongPass, and the function then returns its default False.
            modMain.LogError(SQLError, Me.ToString & ".SafePasswordChange")
            Select Case SQLError.NativeError
                Case 28550 'Wrong Password
                    WrongPass = True
                Case Else
                    WrongPass = False
                    Return False
            End Select
        Finally
            If Not (myEngine Is Nothing) Then
                myEngine.Dispose()
                myEngine = Nothing
            End If
        End Try
    End Function
    Public Function SafePasswordStateChange(ByVal Pass As String, ByVal Create As Boolean, ByRef WrongPass As Boolean) As Boolean
        Dim myNewPath As String
        Dim ActSave As String = clsSafe.DBPATH
        Dim ActSaveID As String = clsSafe.DBID
        Dim myTran As SqlCeTransaction = cnSQL.BeginTransaction
        Dim myEngine As SqlCeEngine
        Dim cmSQL As SqlCeCommand
        Try
            If Create Then
                ' The new path swaps the extension text: Create turns strExtensionDatabaseUnSafe
                ' into strExtensionDatabaseSafe, and otherwise the reverse. Replace acts on every
                ' occurrence of that text anywhere in the path.
                myNewPath = ActSave.Replace(strExtensionDatabaseUnSafe, strExtensionDatabaseSafe)
            Else : myNewPath = ActSave.Replace(strExtensionDatabaseSafe, strExtensionDatabaseUnSafe)
            End If
            ' Refuses to overwrite an existing file at the new path. This early Return comes
            ' before SafeClose, so the safe stays open.
            If File.Exists(myNewPath) Then Return False
            clsSafe.SafeClose()
            'Basic Data is OK so lets change the Password
            cmSQL = New SqlCeCommand
            cmSQL.CommandType = CommandType.Text
            cmSQL.Connection = cnSQL
            cmSQL.Transaction = myTran
            ' Create compacts the unencrypted file into an encrypted copy under Pass. Otherwise
            ' the encrypted file, opened with Pass, is compacted into an unencrypted copy.
            ' Encrypted is set to -1 or 0, matching CInt of True and False.
            If Create Then
                myEngine = New SqlCeEngine("Data Source=" & ActSave)
                myEngine.Compact("Data Source=" & myNewPath & ";password=" & Pass & ";encrypt database=TRUE")
                myEngine.Dispose()
                cmSQL.CommandText = "UPDATE Safes SET Path = '" & myNewPath.Replace("'", "''") & "', Encrypted = -1, Synced = 0 WHERE GUID = '" & ActSaveID.Replace("'", "''") & "'"
            Else
                myEngine = New SqlCeEngine("Data Source=" & ActSave & ";password=" & Pass & ";encrypt database=TRUE")
                myEngine.Compact("Data Source=" & myNewPath & ";password=;encrypt database=FALSE")
                myEngine.Dispose()
                cmSQL.CommandText = "UPDATE Safes SET Path = '" & myNewPath.Replace("'", "''") & "', Encrypted = 0, Synced = 0 WHERE GUID = '" & ActSaveID.Replace("'", "''") & "'"
            End If
            ' The old file is removed only after the new copy has been written. The row update
            ' then points the registration at the new path and clears Synced.
            File.Delete(ActSave)
            myEngine.Dispose()
            cmSQL.ExecuteNonQuery()
            cmSQL.Dispose()
            myTran.Commit()
            Return True
        Catch SQLError As SqlCeException
            If Not myTran Is Nothing Then myTran.Rollback()
            modMain.LogError(SQLError, Me.ToString & ".SafePasswordStateChange")
            ' Any SqlCeException rolls back the row update and returns False, and WrongPass is set
            ' only for the wrong-password error. Neither path reopens the safe here.
            Select Case SQLError.NativeError
                Case 28550 'Wrong Password
                    WrongPass = True
                Case Else
                    WrongPass = False
            End Select
            Return False
        Finally
            If Not myEngine Is Nothing Then myEngine.Dispose() : myEngine = Nothing
            If Not cmSQL Is Nothing Then cmSQL = Nothing
            ' A transaction still open (the early Return) is rolled back.
            myTran.Dispose()
        End Try
    End Function
    'Cards
    Public Function CardsGetList() As DataTable
        ' Returns a detached table of every card, sorted by Name.
        Dim myAdapter As New SqlCeDataAdapter
        Dim ds As DataSet
        Dim dt As DataTable
        ds = New DataSet("Cards")
        myAdapter.SelectCommand = New SqlCeCommand("SELECT * FROM Cards ORDER BY Name", cnSQL)
        myAdapter.Fill(ds)
        myAdapter.Dispose()
        myAdapter = Nothing
        dt = ds.Tables(0)
        Return dt
    End Function
    Public Function CardsGetCard(ByVal Name As String) As DataRow
        Dim myAdapter As New SqlCeDataAdapter
        Dim ds As DataSet
        Dim dr As DataRow
        ds = New DataSet("Card")
        myAdapter.SelectCommand = New SqlCeCommand("SELECT * FROM Cards WHERE Name = '" & Name.Replace("'", "''") & "'", cnSQL)
        myAdapter.Fill(ds)
        ' An unknown name falls back to the card named by intLT.getMessage("lblStandard"), and the
        ' second Fill adds its rows to the same table. If neither card exists, Rows(0) throws to
        ' the caller.
        If ds.Tables(0).Rows.Count = 0 Then
            myAdapter.SelectCommand = New SqlCeCommand("SELECT * FROM Cards WHERE Name = '" & intLT.getMessage("lblStandard").Replace("'", "''") & "'", cnSQL)
            myAdapter.Fill(ds)
        End If
        myAdapter.Dispose()
        myAdapter = Nothing
        dr = ds.Tables(0).Rows(0)
        Return dr
    End Function
    Public Function CardsGetIcon(ByVal Name As String) As String
        Dim cmSQL As New SqlCeCommand
        cmSQL.CommandType = CommandType.Text
        cmSQL.Connection = cnSQL
        Try
            cmSQL.CommandText = "SELECT Icon FROM Cards WHERE Name = '" & Name.Replace("'", "''") & "'"
            ' ExecuteScalar gives Nothing when no row matches, so the fallback name is tried. If
            ' that also finds nothing, ToString on Nothing throws and the catch returns "".
            If cmSQL.ExecuteScalar Is Nothing Then
                cmSQL.CommandText = "SELECT Icon FROM Cards WHERE Name = '" & intLT.getMessage("lblStandard").Replace("'", "''") & "'"
            End If
            Return cmSQL.ExecuteScalar.ToString
        Catch ex As Exception
            Return ""
        Finally
            If Not (cmSQL Is Nothing) Then
                cmSQL.Dispose()
                cmSQL = Nothing
            End If
        End Try
    End Function
    Public Function CardCopyCard(ByVal Name As String) As Boolean
        Dim cardQuery As DataRow = CardsGetCard(Name)
        ' Only the first FieldCount fields are copied. A FieldCount of 3 sizes both arrays to
        ' indexes 0 to 2 and copies Field00 to Field02 with their types, while a FieldCount of 0
        ' gives empty arrays.
        Dim Names(CInt(cardQuery("FieldCount")) - 1) As String
        Dim Types(CInt(cardQuery("FieldCount")) - 1) As Integer
        For i As Integer = 0 To CInt(cardQuery("FieldCount")) - 1
            Names(i) = cardQuery("Field" & i.ToString.PadLeft(2, "0"c)).ToString
            Types(i) = CInt(cardQuery("Type" & i.ToString.PadLeft(2, "0"c)))
        Next i
        ' The copy's name is the original followed by the localized "lblCopy" text in parentheses.
        ' Inserting through CardsAddCard means its error handling applies to the copy as well.
        Return CardsAddCard(Name & " (" & intLT.getMessage("lblCopy") & ")", CStr(cardQuery("Icon")), Names, Types)
    End Function
    Public Function CardsAddCard(ByVal Name As String, ByVal Icon As String, ByVal Names() As String, ByVal Types() As Integer) As Boolean
        Dim cmSQL As New SqlCeCommand
        cmSQL.CommandType = CommandType.Text
        cmSQL.Connection = cnSQL
        Try
            ' Only as many FieldNN/TypeNN columns are listed as there are names, and the rest take
            ' the table defaults. With two names the statement reads INSERT INTO Cards ( Name,
            ' Icon, FieldCount, Field00, Type00, Field01, Type01 ) VALUES ( 'n', 'i', 2, 'a', 1,
            ' 'b', 0). A Types array shorter than Names throws an exception that the
            ' SqlCeException catch does not handle.
            Dim myFieldCount As Integer = Names.Length
            Dim sqlCommand As String = "INSERT INTO Cards ( Name, Icon, FieldCount"
            For i As Integer = 0 To myFieldCount - 1
                sqlCommand &= ", Field" & i.ToString.PadLeft(2, "0"c) & ", Type" & i.ToString.PadLeft(2, "0"c)
            Next i
            sqlCommand &= " ) VALUES ( '" & Name.Replace("'", "''") & "', '" & Icon.Replace("'", "''") & "', " & CStr(myFieldCount)
            For i As Integer = 0 To myFieldCount - 1
                sqlCommand &= ", '" & Names(i).Replace("'", "''") & "', " & CStr(Types(i))
            Next i
            sqlCommand &= ")"
            cmSQL.CommandText = sqlCommand
            cmSQL.ExecuteNonQuery()
            Return True
        Catch SQLError As SqlCeException
            ' Native error 25016 is treated as success and returns True, even though no row was
            ' inserted. Any other database error returns False.
            If SQLError.NativeError = 25016 Then Return True Else Return False
        Finally
            If Not (cmSQL Is Nothing) Then
                cmSQL.Dispose()
                cmSQL = Nothing
            End If
        End Try
    End Function
    Public Function CardsEditCard(ByVal OldName As String, ByVal OldFieldCount As Integer, ByVal NewName As String, ByVal Icon As String, ByVal Names() As String, ByVal Types() As Integer) As Boolean
        ' The Cards update, the clsSafe rename calls and the Deleted entry all run before the
        ' commit. An exception from any of them rolls back the Cards change.
        Dim myTran As SqlCeTransaction = cnSQL.BeginTransaction
        Dim cmSQL As New SqlCeCommand
        cmSQL.CommandType = CommandType.Text
        cmSQL.Connection = cnSQL
        cmSQL.Transaction = myTran
        Try
            Dim myFieldCount As Integer = Names.Length
            Dim sqlCommand As String = "UPDATE Cards SET Synced = 0, Name = '" & NewName.Replace("'", "''") & "', Icon = '" & Icon.Replace("'", "''") & "', FieldCount = " & CStr(myFieldCount)
            For i As Integer = 0 To myFieldCount - 1
                sqlCommand &= ", Field" & i.ToString.PadLeft(2, "0"c) & " = '" & Names(i).Replace("'", "''") & "', Type" & i.ToString.PadLeft(2, "0"c) & " = " & CStr(Types(i))
            Next i
            ' When the card shrinks, the dropped slots are blanked. With OldFieldCount 5 and three
            ' names, Field03/Type03 and Field04/Type04 become '' and 0. Growing the card needs no
            ' clearing.
            If myFieldCount < OldFieldCount Then
                For i As Integer = myFieldCount To OldFieldCount - 1
                    sqlCommand &= ", Field" & i.ToString.PadLeft(2, "0"c) & " = '', Type" & i.ToString.PadLeft(2, "0"c) & " = 0"
                Next i
            End If
            ' The row is located by its old name, so a rename and the field changes go through in
            ' a single statement.
            sqlCommand &= " WHERE Name = '" & OldName.Replace("'", "''") & "'"
            cmSQL.CommandText = sqlCommand
            cmSQL.ExecuteNonQuery()
            ' A rename is passed on to items and categories through clsSafe. With desk sync
            ' available, the old name is also logged in Deleted, quoted as 'old name'.
            If Not NewName = OldName Then
                'Change this Card in Items
                clsSafe.ItemChangeCardAll(OldName, NewName)
                clsSafe.CategoryChangeCard(OldName, NewName)
                If DESKAVAIL Then
                    cmSQL.CommandText = "INSERT INTO Deleted (TableName, FieldName, KeyValue) VALUES ('Card', 'Name', '''" & _
                                        OldName.Replace("'", "''") & "''')"
                    cmSQL.ExecuteNonQuery()
                End If
            End If
            myTran.Commit()
            Return True
        Catch eX As Exception
            myTran.Rollback()
            Return False
        Finally
            If Not (myTran Is Nothing) Then
                myTran.Dispose()
                myTran = Nothing
            End If
            If Not (cmSQL Is Nothing) Then
                cmSQL.Dispose()
                cmSQL = Nothing
            End If
        End Try
    End Function
    Public Function CardsDeleteCard(ByVal Name As String) As Boolean
        Dim cmSQL As New SqlCeCommand
        cmSQL.CommandType = CommandType.Text
        cmSQL.Connection = cnSQL
        ' Runs without a transaction, so a failing Deleted insert returns False after the card row
        ' has already been deleted.
        cmSQL.CommandText = "DELETE FROM Cards WHERE Name = '" & Name.Replace("'", "''") & "'"
        Try
            cmSQL.ExecuteNonQuery()
            ' With desk sync available, the removed name is logged in Deleted with surrounding
            ' quotes, in the same form SafeDelete uses for GUIDs.
            If DESKAVAIL Then
                cmSQL.CommandText = "INSERT INTO Deleted (TableName, FieldName, KeyValue) VALUES ('Cards', 'Name', '''" & _
                                    Name.Replace("'", "''") & "''')"
                cmSQL.ExecuteNonQuery()
            End If
            Return True
        Catch eX As Exception
            Return False
        Finally
            If Not (cmSQL Is Nothing) Then
                cmSQL.Dispose()
                cmSQL = Nothing
            End If
        End Try
    End Function
End Class
