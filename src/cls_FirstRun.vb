' Creates a new encrypted SQL Server CE configuration database at a given path on first start,
' then fills it with its tables and starting rows. FirstRun runs the steps in a fixed order:
' CreateDatabase makes the file through SqlCeEngine, a connection is opened, CreateTables defines
' Settings, Safes, Deleted and Cards, and CreateStandards inserts one Settings row and one
' standard card. The two later steps share the connection field, so they rely on FirstRun having
' opened it first. A step that returns False ends the chain, and FirstRun returns False.
Imports System
Imports System.Data
Imports System.Data.SqlServerCe

Public Class cls_FirstRun
    'DB Stuff
    Private strConfigPath As String

    ''' <summary>
    ''' Opened only by FirstRun once the file exists; CreateTables and CreateStandards use it as
    ''' they find it.
    ''' </summary>
    Private cnSQL As SqlCeConnection

    ' Class starter
    Public Sub New(ByVal Config As String)
        ' Path of the database file, used in both the engine and connection strings.
        strConfigPath = Config
    End Sub

    ' Class disposer
    Public Overloads Sub Dispose()
        ' Acts only on an open connection; FirstRun closes it before returning, so after a normal
        ' run this does nothing.
        If Not cnSQL Is Nothing AndAlso (cnSQL.State = System.Data.ConnectionState.Open) Then
            cnSQL.Close()
            cnSQL.Dispose()
            cnSQL = Nothing
        End If
    End Sub

    ' This creates the DB when the app runs first time
    ' It actually does nothing but call the necessary table/Data
    ' creation sequence
    Public Function FirstRun() As Boolean
        ' Starts False and becomes True only when all three steps succeed.
        Dim blnResult As Boolean

        If CreateDatabase() = True Then
            'DB Creation Successful
            cnSQL = New SqlCeConnection("Data Source=" + strConfigPath + ";password=YOUR_DB_PASSWORD")
            ' Open sits outside any Try, so a failure here goes straight to the caller.
            cnSQL.Open()

            If CreateTables() = True Then
                'Table Creation Successful
                If CreateStandards() = True Then
                    'Data Creation Successful
                    blnResult = True
                Else
                    'BaseData Creation failed
                    blnResult = False
                End If
            Else
                'Table Creation failed
                blnResult = False
            End If
        Else
            'DB Creation failed
            blnResult = False
        End If

        ' cnSQL stays Nothing on a fresh instance when CreateDatabase fails, hence the guard.
        If Not cnSQL Is Nothing Then
            cnSQL.Close()
        End If
        Return blnResult
    End Function

    ' Creates the Database
    Private Function CreateDatabase() As Boolean
        Dim dbSQL As SqlCeEngine

        Try
            ' encrypt database=TRUE encrypts the file under the given password, so the connection
            ' string in FirstRun must carry the same password.
            dbSQL = New SqlCeEngine("data source=" + strConfigPath + _
                ";password=YOUR_DB_PASSWORD;encrypt database=TRUE")
            ' CreateDatabase throws SqlCeException if the file already exists; that case returns
            ' False.
            dbSQL.CreateDatabase()
            Return True
        Catch cSQLEx As SqlCeException
            Return False
        Finally
            If Not dbSQL Is Nothing Then
                dbSQL.Dispose()
                dbSQL = Nothing
            End If
        End Try
    End Function

    ' Creates the tables.
    Private Function CreateTables() As Boolean
        Dim strSQL As String

        Dim cmdSQL As New SqlCeCommand
        cmdSQL.Connection = cnSQL

        Try

            ' =========================================================================
            ' CREATION SECTION
            ' =========================================================================

            strSQL = "CREATE TABLE Settings ( Password nvarchar(16) DEFAULT '', " & _
                "SafeMode int DEFAULT 0, " & _
                "IdleTime int DEFAULT 15, " & _
                "EnableSound int DEFAULT 1, " & _
                "UnlockTime datetime DEFAULT GETDATE(), " & _
                "DefaultStorage nvarchar(255) DEFAULT '\My Documents', " & _
                "Version nvarchar(16) DEFAULT '', " & _
                "Mode1 int DEFAULT 0, " & _
                "Mode2 int DEFAULT 0, " & _
                "Mode3 int DEFAULT 0, " & _
                "DeskAvailable int DEFAULT 0, " & _
                "LastSync datetime)"

            ' Settings holds the app preferences row; defaults such as IdleTime 15 apply only to
            ' columns an insert leaves out.
            cmdSQL.CommandText = strSQL
            cmdSQL.ExecuteNonQuery()


            ' Safes rows are keyed by a GUID generated for each row.
            strSQL = "CREATE TABLE Safes ( GUID uniqueidentifier NOT NULL " & _
                "ROWGUIDCOL DEFAULT NEWID() PRIMARY KEY, " & _
                "Name nvarchar(64) NOT NULL, " & _
                "Path nvarchar(255) NOT NULL, " & _
                "Encrypted int DEFAULT 1, " & _
                "Active int DEFAULT 0, " & _
                "Synced int DEFAULT 0)"

            cmdSQL.CommandText = strSQL
            cmdSQL.ExecuteNonQuery()

            strSQL = "CREATE TABLE Deleted ( " & _
                "TableName nvarchar(100) NOT NULL, " & _
                "FieldName nvarchar(100) NOT NULL, " & _
                "KeyValue nvarchar(100) NOT NULL)"

            cmdSQL.CommandText = strSQL
            cmdSQL.ExecuteNonQuery()


            ' =============================================================================================
            ' MASTER FIELD TEMPLATE !!!!!
            ' =============================================================================================

            strSQL = "CREATE TABLE Cards ( Name nvarchar(64) PRIMARY KEY, " & _
                "Icon nvarchar(255) DEFAULT '', " & _
                "FieldCount int DEFAULT 20, " & _
                "Field00 nvarchar(64) DEFAULT '', Type00 int DEFAULT 0, " & _
                "Field01 nvarchar(64) DEFAULT '', Type01 int DEFAULT 0, " & _
                "Field02 nvarchar(64) DEFAULT '', Type02 int DEFAULT 0, " & _
                "Field03 nvarchar(64) DEFAULT '', Type03 int DEFAULT 0, " & _
                "Field04 nvarchar(64) DEFAULT '', Type04 int DEFAULT 0, " & _
                "Field05 nvarchar(64) DEFAULT '', Type05 int DEFAULT 0, " & _
                "Field06 nvarchar(64) DEFAULT '', Type06 int DEFAULT 0, " & _
                "Field07 nvarchar(64) DEFAULT '', Type07 int DEFAULT 0, " & _
                "Field08 nvarchar(64) DEFAULT '', Type08 int DEFAULT 0, " & _
                "Field09 nvarchar(64) DEFAULT '', Type09 int DEFAULT 0, " & _
                "Field10 nvarchar(64) DEFAULT '', Type10 int DEFAULT 0, " & _
                "Field11 nvarchar(64) DEFAULT '', Type11 int DEFAULT 0, " & _
                "Field12 nvarchar(64) DEFAULT '', Type12 int DEFAULT 0, " & _
                "Field13 nvarchar(64) DEFAULT '', Type13 int DEFAULT 0, " & _
                "Field14 nvarchar(64) DEFAULT '', Type14 int DEFAULT 0, " & _
                "Field15 nvarchar(64) DEFAULT '', Type15 int DEFAULT 0, " & _
                "Field16 nvarchar(64) DEFAULT '', Type16 int DEFAULT 0, " & _
                "Field17 nvarchar(64) DEFAULT '', Type17 int DEFAULT 0, " & _
                "Field18 nvarchar(64) DEFAULT '', Type18 int DEFAULT 0, " & _
                "Field19 nvarchar(64) DEFAULT '', Type19 int DEFAULT 0, " & _
                "Standard int DEFAULT 0, " & _
                "Synced int DEFAULT 0)" ' DIS IS DA FIELD TEMPLATE!

            ' Name is the key of Cards. FieldCount 20 matches the twenty pairs Field00 through
            ' Field19 and Type00 through Type19, which give each field a text label and an integer
            ' type.
            cmdSQL.CommandText = strSQL
            cmdSQL.ExecuteNonQuery()

            Return True
        Catch cSQLEx As SqlCeException
            ' Only SqlCeException is caught; it is shown to the user and reported as False.
            MessageBox.Show(cSQLEx.Message)
            Return False
        Finally
            If Not cmdSQL Is Nothing Then
                cmdSQL.Dispose()
            End If
            cmdSQL = Nothing
        End Try
    End Function

    ' Inserts the BaseData into the DB
    Private Function CreateStandards() As Boolean
        Dim strSQL As String
        Dim cnt As Integer

        '  INITIATES SQL Command
        Dim cmdSQL As New SqlCeCommand
        cmdSQL.Connection = cnSQL

        Try

            '=====================================================
            ' PREFERENCES SECTION
            '=====================================================

            strSQL = "INSERT INTO Settings (Password, SafeMode, IdleTime, EnableSound, " & _
                "UnlockTime, DefaultStorage, Version, LastSync ) VALUES ('', 0, 1, 1, " & _
                "GETDATE(), '\My Documents', '" & Reflection.Assembly.GetExecutingAssembly().GetName.Version.ToString & "', '" & _
                Date.MinValue & "')"

            ' IdleTime is inserted as 1, not the column default 15, and Version comes from the
            ' same assembly version that cls_DBUpdate writes after an upgrade.
            cmdSQL.CommandText = strSQL
            cmdSQL.ExecuteNonQuery()

            ' Create Standard Card
            strSQL = "INSERT INTO Cards (Name, Icon, Standard, "
            ' PadLeft gives two digits, producing Field00 through Field19 to match the column
            ' names.
            For cnt = 0 To 19
                strSQL = strSQL & "Field" & cnt.ToString.PadLeft(2, "0"c) & ", "
            Next
            ' Removes the trailing comma and space the loop leaves.
            strSQL = strSQL.Remove(strSQL.Length - 2, 2)
            strSQL = strSQL & " ) VALUES (@Name, '', 1,"
            ' The card name and field labels are bound as parameters, so their text needs no
            ' quoting.
            cmdSQL.Parameters.Add(New SqlCeParameter("@Name", intLT.getMessage("lblStandard")))
            For cnt = 0 To 19
                ' Parameter names are unpadded, so column Field00 gets @Field0. Each label ends
                ' with a number one higher than its index, so Field00 gets the lblField text
                ' followed by " 1".
                strSQL = strSQL & "@Field" & cnt.ToString & ", "
                cmdSQL.Parameters.Add(New SqlCeParameter("@Field" & cnt.ToString, intLT.getMessage("lblField") & " " & (cnt + 1).ToString))
            Next
            ' Drops the last comma and space before the list is closed.
            strSQL = strSQL.Remove(strSQL.Length - 2, 2)
            strSQL = strSQL & " )"

            cmdSQL.CommandText = strSQL
            cmdSQL.ExecuteNonQuery()

            Return True
        Catch cSQLEx As SqlCeException
            MessageBox.Show(cSQLEx.Message)
            Return False
        Finally
            If Not cmdSQL Is Nothing Then
                cmdSQL.Dispose()
            End If
            cmdSQL = Nothing
        End Try
    End Function

End Class
