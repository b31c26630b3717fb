' Stand-in for System.Data.SqlServerCe (SQL Server Compact): command, parameters, data reader and
' data adapter, handed on to Mono.Data.Sqlite. Every execution runs
' the translated SQL (SqlCeSql.vb) on a fresh SqliteCommand, so a command may run again or change
' while a reader it gave is still open.

Imports Mono.Data.Sqlite

Namespace System.Data.SqlServerCe

    ''' <summary>
    ''' Any reader this returns owns its SqliteCommand and stays listed on the connection until it
    ''' is closed. A parameter's SqlDbType is passed on only for Image, which becomes binary; every
    ''' other type leaves the value's own type to SQLite.
    ''' </summary>
    Public Class SqlCeCommand
        Implements IDisposable

        Private ReadOnly colParameters As New SqlCeParameterCollection

        Public Property Connection As SqlCeConnection
        Public Property CommandText As String = ""
        ''' <summary>
        ''' CommandType is stored but never read, so the text always runs as SQL, unlike SQL Server
        ''' Compact, which takes it as a table name under TableDirect.
        ''' </summary>
        Public Property CommandType As CommandType = CommandType.Text
        Public Property Transaction As SqlCeTransaction

        Public Sub New()
        End Sub

        Public Sub New(ByVal CommandText As String, ByVal Connection As SqlCeConnection)
            Me.CommandText = CommandText
            Me.Connection = Connection
        End Sub

        Public ReadOnly Property Parameters() As SqlCeParameterCollection
            Get
                Return colParameters
            End Get
        End Property

        ' Each execution prepares its own SQLite statement.
        Public Sub Prepare()
        End Sub

        Public Function ExecuteNonQuery() As Integer
            Try
                Using cmd As SqliteCommand = NewSqlite()
                    Return cmd.ExecuteNonQuery()
                End Using
            Catch ex As Exception
                Throw SqlCeException.Wrap(ex)
            End Try
        End Function

        ' Nothing when there is no row.
        Public Function ExecuteScalar() As Object
            Try
                Using cmd As SqliteCommand = NewSqlite()
                    Return cmd.ExecuteScalar()
                End Using
            Catch ex As Exception
                Throw SqlCeException.Wrap(ex)
            End Try
        End Function

        Public Function ExecuteReader() As SqlCeDataReader
            Return ExecuteReader(CommandBehavior.Default)
        End Function

        Public Function ExecuteReader(ByVal Behavior As CommandBehavior) As SqlCeDataReader
            Dim cmd As SqliteCommand = Nothing
            Try
                cmd = NewSqlite()
                Return New SqlCeDataReader(cmd, cmd.ExecuteReader(Behavior), Connection)
            Catch ex As Exception
                If cmd IsNot Nothing Then cmd.Dispose()
                Throw SqlCeException.Wrap(ex)
            End Try
        End Function

        ''' <summary>
        ''' Empty in this stub: each execution already disposes its own SqliteCommand, so nothing is
        ''' left to free.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

        Friend Function NewSqlite() As SqliteCommand
            If Connection Is Nothing Then Throw New SqlCeException("The command has no connection.", 0)
            Dim cmd As New SqliteCommand(SqlCeSql.Translate(CommandText), Connection.Sqlite(Transaction))
            For Each p As SqlCeParameter In colParameters.Items
                Dim sp As New SqliteParameter(p.ParameterName, p.Value)
                If p.SqlDbType = SqlDbType.Image Then sp.DbType = DbType.Binary
                cmd.Parameters.Add(sp)
            Next
            Return cmd
        End Function

    End Class

    Public Class SqlCeParameter
        Public Property ParameterName As String
        Public Property Value As Object
        Public Property SqlDbType As SqlDbType = SqlDbType.NVarChar

        Public Sub New(ByVal ParameterName As String, ByVal Value As Object)
            Me.ParameterName = ParameterName
            Me.Value = Value
        End Sub
    End Class

    Public Class SqlCeParameterCollection
        Friend ReadOnly Items As New List(Of SqlCeParameter)

        Public Function Add(ByVal Parameter As SqlCeParameter) As SqlCeParameter
            Items.Add(Parameter)
            Return Parameter
        End Function

        Public Function Add(ByVal ParameterName As String, ByVal Type As SqlDbType) As SqlCeParameter
            Dim p As New SqlCeParameter(ParameterName, Nothing)
            p.SqlDbType = Type
            Return Add(p)
        End Function
    End Class

    Public Class SqlCeDataReader
        Implements IDisposable

        Private cmdSqlite As SqliteCommand
        Private rdrSqlite As SqliteDataReader
        Private ReadOnly cnOwner As SqlCeConnection

        Friend Sub New(ByVal Command As SqliteCommand, ByVal Reader As SqliteDataReader, ByVal Connection As SqlCeConnection)
            cmdSqlite = Command
            rdrSqlite = Reader
            cnOwner = Connection
            cnOwner.Readers.Add(Me)
        End Sub

        Public Function Read() As Boolean
            Try
                Return rdrSqlite.Read()
            Catch ex As Exception
                Throw SqlCeException.Wrap(ex)
            End Try
        End Function

        Default Public ReadOnly Property Item(ByVal Name As String) As Object
            Get
                Try
                    Return rdrSqlite(Name)
                Catch ex As Exception
                    Throw SqlCeException.Wrap(ex)
                End Try
            End Get
        End Property

        Public ReadOnly Property IsClosed() As Boolean
            Get
                Return rdrSqlite Is Nothing
            End Get
        End Property

        Public Sub Close()
            If rdrSqlite Is Nothing Then Return
            rdrSqlite.Close()
            cmdSqlite.Dispose()
            rdrSqlite = Nothing
            cmdSqlite = Nothing
            cnOwner.Readers.Remove(Me)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

    End Class

    Public Class SqlCeDataAdapter
        Implements IDisposable

        Public Property SelectCommand As SqlCeCommand

        ' Fills (or, on a later call, appends to) the DataSet's table "Table".
        Public Function Fill(ByVal DataSet As DataSet) As Integer
            Try
                Using cmd As SqliteCommand = SelectCommand.NewSqlite(), da As New SqliteDataAdapter(cmd)
                    Return da.Fill(DataSet)
                End Using
            Catch ex As Exception
                Throw SqlCeException.Wrap(ex)
            End Try
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Class

End Namespace
