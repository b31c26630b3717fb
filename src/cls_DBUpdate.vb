Imports Microsoft.VisualBasic.ControlChars
Imports System.io
Imports System.Data
Imports System.Data.SqlServerCe

Public Class cls_DBUpdate
    'DB Stuff
    Private cnSQL As SqlCeConnection
    ''' <summary>
    ''' Shared by all statements of one upgrade and created afresh by each function, then disposed
    ''' and cleared in Finally, so the two functions must not run at the same time on one instance.
    ''' </summary>
    Private cmdSQL As SqlCeCommand
    ''' <summary>
    ''' Kept as a field so the catch blocks can close a reader that a failing step left open.
    ''' </summary>
    Private rdrSQL As SqlCeDataReader
    ''' <summary>
    ''' One transaction spans a whole upgrade call, and nothing is permanent until Commit.
    ''' </summary>
    Private trSQL As SqlCeTransaction
    Dim strDDL As String
    ''' <summary>
    ''' Read from the executing assembly, so the version written after an upgrade is the running
    ''' program's, not the CurrentVersion passed in.
    ''' </summary>
    Private ThisVersion As Version = Reflection.Assembly.GetExecutingAssembly().GetName.Version

    ' Class starter
    Public Sub New(ByVal Connection As SqlCeConnection)
        cnSQL = Connection
    End Sub

    ' Upgrades the settings database to the current version
    Public Function UpdateSettingsDB(ByVal CurrentVersion As Version) As Boolean
        Try
            ' Raised for the whole upgrade and lowered in Finally whatever the outcome.
            clsSettings.FILEOPERATION = True

            trSQL = cnSQL.BeginTransaction

            cmdSQL = New SqlCeCommand
            cmdSQL.Connection = cnSQL
            ' A command on a connection with an open transaction must carry that transaction, so
            ' it is attached once here and reused by every step.
            cmdSQL.Transaction = trSQL

            If CurrentVersion.CompareTo(New Version(1, 3, 0, 0)) < 0 Then
                'SettingsTable Update
                strDDL = "ALTER TABLE Settings ADD COLUMN DeskAvailable int DEFAULT 0"
                cmdSQL.CommandText = strDDL
                cmdSQL.ExecuteNonQuery()

                ' Date.MinValue is joined into the DDL as text, so the default's literal is
                ' whatever the current culture makes of that date.
                strDDL = "ALTER TABLE Settings ADD COLUMN LastSync datetime DEFAULT '" & Date.MinValue & "'"
                cmdSQL.CommandText = strDDL
                cmdSQL.ExecuteNonQuery()

                'CardsTable Update
                strDDL = "ALTER TABLE Cards ADD COLUMN Synced int DEFAULT 0"
                cmdSQL.CommandText = strDDL
                cmdSQL.ExecuteNonQuery()

                strDDL = "CREATE TABLE Deleted ( " & _
                    "TableName nvarchar(100) NOT NULL, " & _
                    "FieldName nvarchar(100) NOT NULL, " & _
                    "KeyValue nvarchar(100) NOT NULL)"
                cmdSQL.CommandText = strDDL
                cmdSQL.ExecuteNonQuery()

                ' A primary key constraint must be dropped by name before its column can go, so
                ' its name is looked up in the SQL CE constraint catalog.
                strDDL = "SELECT CONSTRAINT_NAME FROM MSysConstraints " & _
                    "WHERE CONSTRAINT_COLUMN_NAME = 'ID' AND TABLE_NAME = 'Safes'"
                cmdSQL.CommandText = strDDL
                cmdSQL.ExecuteNonQuery()

                ' The string is built before CommandText changes, so ExecuteScalar still runs the
                ' lookup and returns the first column of the first row, which is the constraint
                ' name.
                strDDL = "ALTER TABLE Safes DROP CONSTRAINT " & cmdSQL.ExecuteScalar
                cmdSQL.CommandText = strDDL
                cmdSQL.ExecuteNonQuery()

                ' NEWID() fills the new GUID column for existing rows, so it can become the
                ' primary key at once; Synced starts at 0.
                strDDL = "ALTER TABLE Safes ADD COLUMN GUID uniqueidentifier NOT NULL ROWGUIDCOL DEFAULT NEWID() PRIMARY KEY, " & _
                    "Synced int DEFAULT 0"
                cmdSQL.CommandText = strDDL
                cmdSQL.ExecuteNonQuery()

                ' Possible only now that ID no longer carries the primary key constraint.
                strDDL = "ALTER TABLE Safes DROP COLUMN ID"
                cmdSQL.CommandText = strDDL
                cmdSQL.ExecuteNonQuery()
            End If

            'write new Version to table
            strDDL = "UPDATE Settings SET Version = '" & ThisVersion.ToString & "'"
            cmdSQL.CommandText = strDDL
            cmdSQL.ExecuteNonQuery()

            trSQL.Commit()

            Return True
        Catch ex As Exception
            ' A failure inside a read loop leaves the reader open; it is closed before the
            ' rollback.
            If Not rdrSQL Is Nothing AndAlso Not rdrSQL.IsClosed Then
                rdrSQL.Close()
                rdrSQL = Nothing
            End If

            trSQL.Rollback()

            ' The starting version is logged, and False tells the caller the store was rolled
            ' back.
            LogError(ex, "UpdateSettingsDB - " & CurrentVersion.ToString)
            Return False
        Finally
            If Not cmdSQL Is Nothing Then
                cmdSQL.Dispose()
                cmdSQL = Nothing
            End If

            If Not trSQL Is Nothing Then
                trSQL.Dispose()
                trSQL = Nothing
            End If

            clsSettings.FILEOPERATION = False
        End Try
    End Function

    ' Upgrades a safe database to the current version
    Public Function UpdateSafe(ByVal CurrentVersion As Version) As Boolean
        Try
            clsSettings.FILEOPERATION = True

            trSQL = cnSQL.BeginTransaction

            cmdSQL = New SqlCeCommand
            cmdSQL.Connection = cnSQL
            cmdSQL.Transaction = trSQL

            ' A pre-1.3 safe has every table re-keyed from integer ID to GUID, and gains the TAN,
            ' deletion and settings tables.
            If CurrentVersion.CompareTo(New Version(1, 3, 0, 0)) < 0 Then
                'Create GUIDs and convert ID to GUID, remove ID
                ' Category table
                strDDL = "SELECT CONSTRAINT_NAME FROM MSysConstraints " & _
                    "WHERE CONSTRAINT_COLUMN_NAME = 'ID' AND TABLE_NAME = 'Category'"
                cmdSQL.CommandText = strDDL
                cmdSQL.ExecuteNonQuery()

                strDDL = "ALTER TABLE Category DROP CONSTRAINT " & cmdSQL.ExecuteScalar
                cmdSQL.CommandText = strDDL
                cmdSQL.ExecuteNonQuery()

                ' Category keeps its ID column for now because Item still refers to categories by
                ' that integer; ID is dropped only after the remap below.
                strDDL = "ALTER TABLE Category ADD COLUMN GUID uniqueidentifier NOT NULL ROWGUIDCOL DEFAULT NEWID() PRIMARY KEY, " & _
                    "Synced int DEFAULT 0"
                cmdSQL.CommandText = strDDL
                cmdSQL.ExecuteNonQuery()

                ' Items table
                strDDL = "SELECT CONSTRAINT_NAME FROM MSysConstraints " & _
                    "WHERE CONSTRAINT_COLUMN_NAME = 'ID' AND TABLE_NAME = 'Item'"
                cmdSQL.CommandText = strDDL
                cmdSQL.ExecuteNonQuery()

                strDDL = "ALTER TABLE Item DROP CONSTRAINT " & cmdSQL.ExecuteScalar
                cmdSQL.CommandText = strDDL
                cmdSQL.ExecuteNonQuery()

                ' CatTemp holds each item's new category GUID while the old integer Category
                ' column still exists.
                strDDL = "ALTER TABLE Item ADD COLUMN GUID uniqueidentifier NOT NULL ROWGUIDCOL DEFAULT NEWID() PRIMARY KEY, " & _
                    "CatTemp uniqueidentifier, Synced int DEFAULT 0"
                cmdSQL.CommandText = strDDL
                cmdSQL.ExecuteNonQuery()

                strDDL = "ALTER TABLE Item DROP COLUMN ID"
                cmdSQL.CommandText = strDDL
                cmdSQL.ExecuteNonQuery()

                ' The reader has a command of its own, since cmdSQL runs the updates while it is
                ' open.
                strDDL = "SELECT * FROM Category"
                Dim cmdRead As New SqlCeCommand(strDDL, cnSQL)
                ' The reader must join the same transaction to see the uncommitted GUID column
                ' added above.
                cmdRead.Transaction = trSQL
                rdrSQL = cmdRead.ExecuteReader()

                While rdrSQL.Read
                    ' Maps old IDs to new GUIDs: a category with ID 3 sets CatTemp to its GUID on
                    ' every item whose Category is 3. Items whose Category matches no row keep a
                    ' null CatTemp.
                    strDDL = "UPDATE Item SET CatTemp = '" & rdrSQL("GUID").ToString & "' WHERE Category = " & rdrSQL("ID")
                    cmdSQL.CommandText = strDDL
                    cmdSQL.ExecuteNonQuery()
                End While

                rdrSQL.Close()

                ' The column is dropped and re-added because its type changes from integer to
                ' uniqueidentifier.
                strDDL = "ALTER TABLE Item DROP COLUMN Category"
                cmdSQL.CommandText = strDDL
                cmdSQL.ExecuteNonQuery()

                ' A NOT NULL column added to a table with rows needs a default; NEWID() gives
                ' interim values that the next loop overwrites.
                strDDL = "ALTER TABLE Item ADD COLUMN Category uniqueidentifier DEFAULT NEWID() NOT NULL"
                cmdSQL.CommandText = strDDL
                cmdSQL.ExecuteNonQuery()

                ' Update Category for each item
                strDDL = "SELECT * FROM Item"
                ' The same command is reused; the first reader was closed above, so it can execute
                ' again within the transaction.
                cmdRead.CommandText = strDDL
                rdrSQL = cmdRead.ExecuteReader()

                While rdrSQL.Read
                    ' Copies each item's CatTemp into Category, matched by the item's own GUID.
                    strDDL = "UPDATE Item SET Category = '" & rdrSQL("CatTemp").ToString & "' WHERE GUID = '" & rdrSQL("GUID").ToString & "'"
                    cmdSQL.CommandText = strDDL
                    cmdSQL.ExecuteNonQuery()
                End While

                rdrSQL.Close()
                cmdRead.Dispose()

                ' With the default gone, new items must supply a category themselves.
                strDDL = "ALTER TABLE Item ALTER COLUMN Category DROP DEFAULT"
                cmdSQL.CommandText = strDDL
                cmdSQL.ExecuteNonQuery()

                strDDL = "ALTER TABLE Item DROP COLUMN CatTemp"
                cmdSQL.CommandText = strDDL
                cmdSQL.ExecuteNonQuery()

                ' Category.ID is dropped last, once no remap statement needs it.
                strDDL = "ALTER TABLE Category DROP COLUMN ID"
                cmdSQL.CommandText = strDDL
                cmdSQL.ExecuteNonQuery()

                ' File table
                strDDL = "SELECT CONSTRAINT_NAME FROM MSysConstraints " & _
                    "WHERE CONSTRAINT_COLUMN_NAME = 'ID' AND TABLE_NAME = 'FileStore'"
                cmdSQL.CommandText = strDDL
                cmdSQL.ExecuteNonQuery()

                strDDL = "ALTER TABLE FileStore DROP CONSTRAINT " & cmdSQL.ExecuteScalar
                cmdSQL.CommandText = strDDL
                cmdSQL.ExecuteNonQuery()

                strDDL = "ALTER TABLE FileStore ADD COLUMN GUID uniqueidentifier NOT NULL ROWGUIDCOL DEFAULT NEWID() PRIMARY KEY, " & _
                    "Synced int DEFAULT 0"
                cmdSQL.CommandText = strDDL
                cmdSQL.ExecuteNonQuery()

                strDDL = "ALTER TABLE FileStore DROP COLUMN ID"
                cmdSQL.CommandText = strDDL
                cmdSQL.ExecuteNonQuery()


                'Create new table for TANLists
                strDDL = "CREATE TABLE TANList ( GUID uniqueidentifier NOT NULL " & _
                    "ROWGUIDCOL DEFAULT NEWID() PRIMARY KEY, " & _
                    "ListName nvarchar(255) NOT NULL, " & _
                    "ListID nvarchar(64) DEFAULT '', " & _
                    "Account nvarchar(255) DEFAULT '', " & _
                    "Type int DEFAULT 0, " & _
                    "TimeStamp datetime DEFAULT GETDATE(), " & _
                    "Synced int DEFAULT 0)"
                cmdSQL.CommandText = strDDL
                cmdSQL.ExecuteNonQuery()

                ' The composite key makes each TANID unique within its list; UsedTime defaults to
                ' SqlDateTime.MinValue as text.
                strDDL = "CREATE TABLE TANItems ( ListID uniqueidentifier NOT NULL, " & _
                    "TANID int DEFAULT 0, " & _
                    "TAN nvarchar(16) DEFAULT '', " & _
                    "UsedFor nvarchar(255) DEFAULT ''," & _
                    "UsedTime datetime DEFAULT '" & SqlTypes.SqlDateTime.MinValue.ToString & "', " & _
                    "TimeStamp datetime DEFAULT GETDATE(), " & _
                    "Synced int DEFAULT 0, " & _
                    "PRIMARY KEY (ListID, TANID) )"
                cmdSQL.CommandText = strDDL
                cmdSQL.ExecuteNonQuery()

                ' Create Deletion Table
                strDDL = "CREATE TABLE Deleted ( " & _
                    "TableName nvarchar(100) NOT NULL, " & _
                    "FieldName nvarchar(100) NOT NULL, " & _
                    "KeyValue nvarchar(100) NOT NULL)"
                cmdSQL.CommandText = strDDL
                cmdSQL.ExecuteNonQuery()

                'Create settings Table
                strDDL = "CREATE TABLE Settings ( Version nvarchar(16) NOT NULL, " & _
                    "Mode1 int DEFAULT 0, " & _
                    "Mode2 int DEFAULT 0, " & _
                    "Mode3 int DEFAULT 0, " & _
                    "TimeStamp datetime DEFAULT GETDATE(), " & _
                    "DeskAvailable int DEFAULT 0, LastSync datetime DEFAULT '" & Date.MinValue & "' )"
                cmdSQL.CommandText = strDDL
                cmdSQL.ExecuteNonQuery()
            End If

            'write new Version to table
            ' Settings was made empty above; a safe of 1.3 or later has its row already.
            If CurrentVersion.CompareTo(New Version(1, 3, 0, 0)) < 0 Then
                strDDL = "INSERT INTO Settings ( Version ) VALUES ( '" & ThisVersion.ToString & "' )"
            Else
                strDDL = "UPDATE Settings SET Version = @Version"
                ' Bound as a parameter on cmdSQL; the parameter goes away when the command is
                ' disposed in Finally.
                cmdSQL.Parameters.Add(New SqlCeParameter("@Version", ThisVersion.ToString))
            End If
            cmdSQL.CommandText = strDDL
            cmdSQL.ExecuteNonQuery()

            trSQL.Commit()

            Return True
        Catch ex As Exception
            If Not rdrSQL Is Nothing AndAlso Not rdrSQL.IsClosed Then
                rdrSQL.Close()
                rdrSQL = Nothing
            End If

            trSQL.Rollback()

            LogError(ex, "UpdateSafe - " & CurrentVersion.ToString)
            Return False
        Finally
            If Not cmdSQL Is Nothing Then
                cmdSQL.Dispose()
                cmdSQL = Nothing
            End If

            If Not trSQL Is Nothing Then
                trSQL.Dispose()
                trSQL = Nothing
            End If

            clsSettings.FILEOPERATION = False
        End Try
    End Function

End Class
