' Stand-in for System.Data.SqlServerCe (SQL Server Compact): connection, transaction, engine and
' errors, handed on to SQLite through Mono.Data.Sqlite.
' The password of a database is kept in the file as a salted SHA-256 hash (table CePassword) and
' checked at Open; a file made without one opens with any password. A command without a
' transaction runs in autocommit; the SQLite transaction begins only when a command that carries
' one executes (a command without one run after that, before Commit/Rollback, joins it).
' Not done: encrypting the file's bytes (the data is stored in plain text),
' the pre-1.3 upgrade DDL, case-insensitive comparison and sorting of text, a tie-break for
' ORDER BY TimeStamp DESC.

Imports System.IO
Imports Mono.Data.Sqlite

Namespace System.Data.SqlServerCe

    Public Class SqlCeConnection
        Implements IDisposable

        Private ReadOnly strConnection As String
        Private Cn As SqliteConnection
        ' The transaction that began the SQLite transaction; Nothing while in autocommit.
        Private Tran As SqlCeTransaction
        Friend ReadOnly Readers As New List(Of SqlCeDataReader)

        Public Event StateChange As StateChangeEventHandler

        Public Sub New(ByVal ConnectionString As String)
            strConnection = ConnectionString
        End Sub

        Public ReadOnly Property State() As ConnectionState
            Get
                Return If(Cn Is Nothing, ConnectionState.Closed, ConnectionState.Open)
            End Get
        End Property

        Public Sub Open()
            If Cn IsNot Nothing Then Throw New SqlCeException("The connection is already open.", 0)
            Cn = SqlCeEngine.OpenFile(strConnection, 25028)
            RaiseEvent StateChange(Me, New StateChangeEventArgs(ConnectionState.Closed, ConnectionState.Open))
        End Sub

        Public Sub Close()
            If Cn Is Nothing Then Return
            For Each r As SqlCeDataReader In Readers.ToArray
                r.Close()
            Next
            Cn.Dispose()
            Cn = Nothing
            Tran = Nothing
            RaiseEvent StateChange(Me, New StateChangeEventArgs(ConnectionState.Open, ConnectionState.Closed))
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

        Public Function BeginTransaction() As SqlCeTransaction
            Return New SqlCeTransaction(Me)
        End Function

        Public Function CreateCommand() As SqlCeCommand
            Dim cmd As New SqlCeCommand
            cmd.Connection = Me
            Return cmd
        End Function

        ' The SQLite connection for a command. A command without a transaction runs in autocommit;
        ' the SQLite transaction begins when the first command that carries one executes.
        Friend Function Sqlite(ByVal Transaction As SqlCeTransaction) As SqliteConnection
            If Cn Is Nothing Then Throw New SqlCeException("The connection is not open.", 0)
            If Transaction IsNot Nothing AndAlso Tran Is Nothing Then
                SqlCeEngine.Exec(Cn, "BEGIN")
                Tran = Transaction
            End If
            Return Cn
        End Function

        ' Commit and Rollback end the pending SQLite transaction; Dispose only the one it began.
        Friend Sub EndTransaction(ByVal Transaction As SqlCeTransaction, ByVal Commit As Boolean, ByVal OnlyOwn As Boolean)
            If Tran Is Nothing OrElse Cn Is Nothing Then Return
            If OnlyOwn AndAlso Transaction IsNot Tran Then Return
            Tran = Nothing
            Try
                SqlCeEngine.Exec(Cn, If(Commit, "COMMIT", "ROLLBACK"))
            Catch ex As Exception
                Throw SqlCeException.Wrap(ex)
            End Try
        End Sub

    End Class

    Public Class SqlCeTransaction
        Implements IDisposable

        Private ReadOnly cnOwner As SqlCeConnection

        Friend Sub New(ByVal Connection As SqlCeConnection)
            cnOwner = Connection
        End Sub

        Public Sub Commit()
            cnOwner.EndTransaction(Me, True, False)
        End Sub

        Public Sub Rollback()
            cnOwner.EndTransaction(Me, False, False)
        End Sub

        ' A transaction still pending is rolled back.
        Public Sub Dispose() Implements IDisposable.Dispose
            cnOwner.EndTransaction(Me, False, True)
        End Sub

    End Class

    Public Class SqlCeEngine
        Implements IDisposable

        Private ReadOnly strConnection As String

        Public Sub New(ByVal ConnectionString As String)
            strConnection = ConnectionString
        End Sub

        ' Makes a new file; a password in the connection string protects it.
        Public Sub CreateDatabase()
            Dim path As String = DataSource(strConnection)
            If File.Exists(path) Then Throw New SqlCeException("The database file already exists: " & path, 0)
            Try
                Using cn As SqliteConnection = Connect(path, False)
                    SetPassword(cn, Value(strConnection, "password"))
                End Using
            Catch ex As Exception
                Throw SqlCeException.Wrap(ex)
            End Try
        End Sub

        ' Copies the database into a new file that takes the destination's password (none if empty).
        Public Sub Compact(ByVal DestinationConnectionString As String)
            Dim dest As String = DataSource(DestinationConnectionString)
            If File.Exists(dest) Then Throw New SqlCeException("The database file already exists: " & dest, 0)
            Try
                Using cn As SqliteConnection = OpenFile(strConnection, 28550)
                    Exec(cn, "VACUUM INTO @0", dest)
                End Using
                Using cn As SqliteConnection = Connect(dest, True)
                    SetPassword(cn, Value(DestinationConnectionString, "password"))
                End Using
            Catch ex As Exception
                Throw SqlCeException.Wrap(ex)
            End Try
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

        ' Opens an existing file and checks its password; a wrong one gives WrongPassword as NativeError.
        Friend Shared Function OpenFile(ByVal ConnectionString As String, ByVal WrongPassword As Integer) As SqliteConnection
            Dim path As String = DataSource(ConnectionString)
            If Not File.Exists(path) Then Throw New SqlCeException("The database file cannot be found: " & path, 0)
            Dim cn As SqliteConnection = Nothing
            Try
                cn = Connect(path, True)
                Dim stored As String = Nothing
                Using cmd As New SqliteCommand("SELECT name FROM sqlite_master WHERE name = 'CePassword'", cn)
                    If cmd.ExecuteScalar() IsNot Nothing Then
                        cmd.CommandText = "SELECT Salt || ' ' || Hash FROM CePassword"
                        stored = CStr(cmd.ExecuteScalar())
                    End If
                End Using
                If stored IsNot Nothing Then
                    Dim pass As String = Value(ConnectionString, "password")
                    If pass Is Nothing OrElse stored <> stored.Split(" "c)(0) & " " & Hash(stored.Split(" "c)(0), pass) Then
                        Throw New SqlCeException("The specified password does not match the database password.", WrongPassword)
                    End If
                End If
                Return cn
            Catch ex As Exception
                If cn IsNot Nothing Then cn.Dispose()
                Throw SqlCeException.Wrap(ex)
            End Try
        End Function

        Friend Shared Sub Exec(ByVal cn As SqliteConnection, ByVal Sql As String, ByVal ParamArray Values() As Object)
            Using cmd As New SqliteCommand(Sql, cn)
                For i As Integer = 0 To Values.Length - 1
                    cmd.Parameters.Add(New SqliteParameter("@" & i, Values(i)))
                Next
                cmd.ExecuteNonQuery()
            End Using
        End Sub

        Private Shared Function Connect(ByVal Path As String, ByVal MustExist As Boolean) As SqliteConnection
            Dim csb As New SqliteConnectionStringBuilder
            csb.DataSource = Path
            csb.FailIfMissing = MustExist
            Dim cn As New SqliteConnection(csb.ConnectionString)
            cn.Open()
            Return cn
        End Function

        Private Shared Sub SetPassword(ByVal cn As SqliteConnection, ByVal Password As String)
            Exec(cn, "DROP TABLE IF EXISTS CePassword")
            If String.IsNullOrEmpty(Password) Then Return
            Dim salt As String = Guid.NewGuid.ToString("N")
            Exec(cn, "CREATE TABLE CePassword (Salt nvarchar(32), Hash nvarchar(64))")
            Exec(cn, "INSERT INTO CePassword (Salt, Hash) VALUES (@0, @1)", salt, Hash(salt, Password))
        End Sub

        Private Shared Function Hash(ByVal Salt As String, ByVal Password As String) As String
            Using sha As Security.Cryptography.SHA256 = Security.Cryptography.SHA256.Create()
                Return Convert.ToBase64String(sha.ComputeHash(Text.Encoding.UTF8.GetBytes(Salt & Password)))
            End Using
        End Function

        ' Data Source with "/" for "\" (SQLite's native code does not see MONO_IOMAP).
        Private Shared Function DataSource(ByVal ConnectionString As String) As String
            Dim path As String = Value(ConnectionString, "data source")
            If String.IsNullOrEmpty(path) Then Throw New SqlCeException("The connection string has no Data Source.", 0)
            Return path.Replace("\"c, "/"c)
        End Function

        ' The value of a key of the connection string, Nothing when the key is missing.
        Private Shared Function Value(ByVal ConnectionString As String, ByVal Key As String) As String
            For Each part As String In ConnectionString.Split(";"c)
                Dim eq As Integer = part.IndexOf("="c)
                If eq > 0 AndAlso String.Equals(part.Substring(0, eq).Trim, Key, StringComparison.OrdinalIgnoreCase) Then
                    Return part.Substring(eq + 1).Trim
                End If
            Next
            Return Nothing
        End Function

    End Class

    Public Class SqlCeException
        Inherits Exception

        Private ReadOnly intNative As Integer
        Private ReadOnly colErrors As New SqlCeErrorCollection

        Friend Sub New(ByVal Message As String, ByVal NativeError As Integer, Optional ByVal Inner As Exception = Nothing)
            MyBase.New(Message, Inner)
            intNative = NativeError
            colErrors.Items.Add(New SqlCeError(Message))
        End Sub

        Public ReadOnly Property NativeError() As Integer
            Get
                Return intNative
            End Get
        End Property

        Public ReadOnly Property Errors() As SqlCeErrorCollection
            Get
                Return colErrors
            End Get
        End Property

        ' Every engine error as a SqlCeException; a unique or primary key violation gives 25016.
        Friend Shared Function Wrap(ByVal ex As Exception) As SqlCeException
            If TypeOf ex Is SqlCeException Then Return CType(ex, SqlCeException)
            Dim native As Integer = 0
            If TypeOf ex Is SqliteException Then
                native = CInt(CType(ex, SqliteException).ErrorCode)
                If native = SQLiteErrorCode.Constraint AndAlso (ex.Message.Contains("UNIQUE") OrElse ex.Message.Contains("PRIMARY KEY")) Then native = 25016
            End If
            Return New SqlCeException(ex.Message, native, ex)
        End Function

    End Class

    Public Class SqlCeErrorCollection
        Friend ReadOnly Items As New List(Of SqlCeError)

        Public ReadOnly Property Count() As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Integer) As SqlCeError
            Get
                Return Items(Index)
            End Get
        End Property
    End Class

    Public Class SqlCeError
        Private ReadOnly strMessage As String

        Friend Sub New(ByVal Message As String)
            strMessage = Message
        End Sub

        Public ReadOnly Property Message() As String
            Get
                Return strMessage
            End Get
        End Property
    End Class

End Namespace
