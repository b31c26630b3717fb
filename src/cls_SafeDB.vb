' Wraps one SQL Server Compact database file behind a single shared connection and offers create,
' read, update and delete operations for categories, items, TAN lists, stored files and notes,
' plus import and export through cls_ImEx. A caller constructs it with a path, then opens it with
' SafeOpen (plain) or SafeOpen(Password) (encrypted). Both overloads run CheckForUpdate and then
' LoadSettings before returning True. Every data method works through the cnSQL field, so they
' depend on a prior successful open and cannot run after SafeClose or Dispose until the next open.
' Most update statements reset Synced to 0, and when the DeskAvailable setting is on, each delete
' method also writes a row into the Deleted table.
Imports System.Data.SqlServerCe
Imports System.IO
Public Class cls_SafeDB

    ''' <summary>
    ''' The one connection all methods share. Each SafeOpen call replaces it, and SafeClose and
    ''' Dispose set it to Nothing, after which CONNECTIONSTATUS and the data methods cannot run
    ''' until the next SafeOpen.
    ''' </summary>
    Private cnSQL As SqlCeConnection
    Private _DBID As String
    Private _DBPATH As String = ""
    ''' <summary>
    ''' Records which SafeOpen overload ran last: the plain one leaves it False and the password one
    ''' leaves it True. Each sets it in its Finally block, so even a failed open changes it.
    ''' ConStateChanged reopens only while it is False.
    ''' </summary>
    Private _SAFE As Boolean = False
    ''' <summary>
    ''' Set True only by a successful SafeLock and cleared only by a successful SafeUnLock; starts
    ''' False.
    ''' </summary>
    Private _LOCKED As Boolean = False
    ''' <summary>
    ''' Read through the private CLOSED property; ConStateChanged acts only while this is False.
    ''' </summary>
    Private _CLOSED As Boolean = True
    ''' <summary>
    ''' Filled from the Settings row by LoadSettings. DESKAVAIL decides whether the delete methods
    ''' record tombstone rows in the Deleted table.
    ''' </summary>
    Private _DESKAVAIL As Boolean = False
    Private _DESKLASTSYNC As Date


#Region "Enums"
    ''' <summary>
    ''' DataExport maps each value to one cls_ImEx exporter: XML to Export_XML, TEXT to Export_Text,
    ''' TAN to Export_TextTAN.
    ''' </summary>
    Public Enum EXPORTTYPE As Integer
        XML = 0
        TEXT = 1
        TAN = 2
    End Enum
    ''' <summary>
    ''' DataImport maps each value to one cls_ImEx importer. Only MYCODESLITE receives the password,
    ''' and it is the only type DataCheckPassword accepts.
    ''' </summary>
    Public Enum IMPORTTYPE As Integer
        XMLIMPORT = 0
        CSVIMPORT = 1
        MYCODESLITE = 2
    End Enum
    ''' <summary>
    ''' FileAddNote writes the numeric value into FileStore.Type, so WAVE is stored as 2.
    ''' </summary>
    Public Enum FILETYPE As Integer
        NOTE = 1
        WAVE = 2
    End Enum
#End Region

#Region "Constructors / Initialization"

    ''' <summary>
    ''' Only stores the path and ID; no connection exists until SafeOpen or SafeOpen(Password) runs.
    ''' </summary>
    Sub New(ByVal DataBasePath As String, ByVal ID As String)
        _DBPATH = DataBasePath
        _DBID = ID
    End Sub

    ''' <summary>
    ''' Closes the connection if it is open, detaches the StateChange handler, disposes it and
    ''' clears the field. A second call finds cnSQL Nothing and does nothing.
    ''' </summary>
    Public Sub Dispose()
        If Not cnSQL Is Nothing Then
            If cnSQL.State = ConnectionState.Open Then cnSQL.Close()
            RemoveHandler cnSQL.StateChange, AddressOf ConStateChanged
            cnSQL.Dispose()
            cnSQL = Nothing
        End If
    End Sub

    Private Function CheckForUpdate() As Boolean
        'Check if Updates are necessary and update if required
        Dim Update As Boolean
        Dim DBVersion As Version
        Dim cmCheckForUpdate As New SqlCeCommand
        Dim bgCheckForUpdate As Boolean
        cmCheckForUpdate.CommandType = CommandType.Text
        cmCheckForUpdate.Connection = cnSQL

        'Check Version of DB
        cmCheckForUpdate.CommandText = "SELECT Version FROM Settings"
        Try
            ' Fails if the query throws, returns null, or returns text that Version cannot parse.
            ' Any of these lands in the Catch below.
            DBVersion = New Version(cmCheckForUpdate.ExecuteScalar.ToString)
            If DBVersion.CompareTo(System.Reflection.Assembly.GetExecutingAssembly().GetName.Version) < 0 Then Update = True
        Catch ex As Exception
            Update = True
            If DBVersion Is Nothing Then DBVersion = New Version(1, 0, 0, 0)
        Finally
            ' The command is disposed before any update runs, whether or not the version read
            ' worked.
            If Not cmCheckForUpdate Is Nothing Then cmCheckForUpdate.Dispose() : cmCheckForUpdate = Nothing
        End Try

        If Update Then
            Dim clsDBUpd As New cls_DBUpdate(cnSQL)
            bgCheckForUpdate = clsDBUpd.UpdateSafe(DBVersion)
        Else
            bgCheckForUpdate = True
        End If
        Return bgCheckForUpdate
    End Function

    ''' <summary>
    ''' Runs in one transaction. It reads DeskAvailable and LastSync from the Settings row, then
    ''' asks the user about sync data when desktop sync is on and the last sync is more than 42 days
    ''' old. For example, a LastSync 50 days ago plus 42 days is still 8 days in the past, so the
    ''' question appears.
    ''' </summary>
    Private Sub LoadSettings()
        ' Load relevant settings from DB once it is opened
        Dim Cmd As SqlCeCommand
        Dim Data As SqlCeDataReader
        Dim Trans As SqlCeTransaction
        Try
            Trans = cnSQL.BeginTransaction()
            Cmd = New SqlCeCommand
            Cmd.CommandType = CommandType.Text
            Cmd.Connection = cnSQL
            Cmd.Transaction = Trans
            Cmd.CommandText = "SELECT DeskAvailable, LastSync FROM Settings"
            Data = Cmd.ExecuteReader
            ' The result of Read is not checked. With an empty Settings table, the Item access
            ' below throws, and the Catch rolls back and leaves both fields at their defaults.
            Data.Read()
            ' The column values are converted implicitly, so a DBNull in either column throws and
            ' ends in the Catch.
            _DESKAVAIL = Data.Item("DeskAvailable")
            _DESKLASTSYNC = Data.Item("LastSync")
            Data.Close()

            ' No keeps the data and moves LastSync to now, postponing the question another 42
            ' days. Yes empties Deleted and turns DeskAvailable off, so later deletes stop writing
            ' tombstones. Cancel changes nothing, so the question returns on the next open.
            If _DESKAVAIL And _DESKLASTSYNC.AddDays(42) < Now Then
                Select Case MessageBox.Show(intLT.getMessage("msgQ_DeleteSyncData"), intLT.getMessage("msgCapt_Question"), MessageBoxButtons.YesNoCancel, _
                    MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                    Case Windows.Forms.DialogResult.No
                        ' The "s" format gives sortable ISO-style text. _DESKLASTSYNC is updated
                        ' in memory too, so DESKLASTSYNC matches the stored value without a
                        ' reload.
                        Cmd.CommandText = "UPDATE Settings SET LastSync = '" & Format(Now, "s") & "', TimeStamp = GETDATE()"
                        Cmd.ExecuteNonQuery()
                        _DESKLASTSYNC = Now
                    Case Windows.Forms.DialogResult.Yes
                        Cmd.CommandText = "DELETE Deleted"
                        Cmd.ExecuteNonQuery()
                        ' CInt(False) is 0 in Visual Basic, so this stores DeskAvailable = 0.
                        Cmd.CommandText = "UPDATE Settings SET TimeStamp = GETDATE(), DeskAvailable = " & CInt(False)
                        Cmd.ExecuteNonQuery()
                        _DESKAVAIL = False
                End Select
            End If
            ' Also commits when the user cancels or no prompt was needed; in those cases the
            ' transaction holds only the read.
            Trans.Commit()
        Catch ex As Exception
            If Not Data Is Nothing Then Data.Close() : Data = Nothing
            ' Errors are swallowed here. The fields keep whatever was assigned before the failure,
            ' and SafeOpen still returns True afterwards.
            Trans.Rollback()
        Finally
            If Not Cmd Is Nothing Then Cmd.Dispose() : Cmd = Nothing
            If Not Trans Is Nothing Then Trans.Dispose() : Trans = Nothing
        End Try
    End Sub
#End Region

#Region "Properties"
    ReadOnly Property DBID() As String
        Get
            Return _DBID
        End Get
    End Property
    ''' <summary>
    ''' A new path is read only at the next SafeOpen call; the connection that is already open keeps
    ''' its file.
    ''' </summary>
    Public Property DBPATH() As String
        Get
            Return _DBPATH
        End Get
        Set(ByVal Value As String)
            _DBPATH = Value
        End Set
    End Property

    ''' <summary>
    ''' Changing this alters whether ConStateChanged reopens, but the next SafeOpen call of either
    ''' overload overwrites it in its Finally.
    ''' </summary>
    Public Property SAFE() As Boolean
        Get
            Return _SAFE
        End Get
        Set(ByVal Value As Boolean)
            _SAFE = Value
        End Set
    End Property

    ''' <summary>
    ''' Reads cnSQL.State directly, so after SafeClose or Dispose, when cnSQL is Nothing, this
    ''' throws a NullReferenceException.
    ''' </summary>
    ReadOnly Property CONNECTIONSTATUS() As ConnectionState
        Get
            CONNECTIONSTATUS = cnSQL.State
        End Get
    End Property

    Public ReadOnly Property LOCKED() As Boolean
        Get
            Return _LOCKED
        End Get
    End Property

    Private ReadOnly Property CLOSED() As Boolean
        Get
            Return _CLOSED
        End Get
    End Property

    Public ReadOnly Property DESKAVAIL() As Boolean
        Get
            Return _DESKAVAIL
        End Get
    End Property

    Public ReadOnly Property DESKLASTSYNC() As Date
        Get
            Return _DESKLASTSYNC
        End Get
    End Property
#End Region

#Region "Functions for open/closing DB"

    ''' <summary>
    ''' Opens without a password. It discards the previous connection, opens a new one, attaches the
    ''' handler, runs the update check and loads settings. Only SqlCeException is caught (logged,
    ''' returns False); other exceptions reach the caller. Finally sets _SAFE to False on every
    ''' exit, including the early return after a failed update.
    ''' </summary>
    Public Function SafeOpen() As Boolean
        Try
            ' A connection of an earlier open is let go first.
            If Not cnSQL Is Nothing Then RemoveHandler cnSQL.StateChange, AddressOf ConStateChanged : cnSQL.Dispose()
            cnSQL = New SqlCeConnection("Data Source=" & DBPATH)
            cnSQL.Open()
            ' The handler is attached after Open, so this open's own transition does not reach it;
            ' only later state changes do.
            AddHandler cnSQL.StateChange, AddressOf ConStateChanged
            'Check for updates
            If Not CheckForUpdate() Then Return False
            LoadSettings()
            Return True
        Catch ex As SqlCeException
            LogError(ex, ToString() & ".SafeOpen")
            Return False
        Finally
            _SAFE = False
        End Try
    End Function

    ''' <summary>
    ''' Reopening always uses the password-less overload.
    ''' </summary>
    Public Sub SafeReOpen()
        ' Acts only on the Closed state; any other state, Broken included, is left alone. The
        ' Boolean result of SafeOpen is discarded.
        If CONNECTIONSTATUS = ConnectionState.Closed Then
            SafeOpen()
        End If
    End Sub

    ''' <summary>
    ''' Reopens through the plain SafeOpen only when SAFE and CLOSED are both False and the
    ''' connection has just changed to Closed. Errors are logged instead of rethrown, because this
    ''' handler runs inside whatever call closed the connection.
    ''' </summary>
    Private Sub ConStateChanged(ByVal sender As Object, ByVal args As StateChangeEventArgs)
        If Not SAFE And Not CLOSED Then
            If args.CurrentState = ConnectionState.Closed Then
                Try
                    SafeOpen()
                Catch ex As Exception
                    LogError(ex, ToString & ".ConStateChanged")
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens an encrypted database by adding the password and "encrypt database=TRUE" to the
    ''' connection string, then runs the same update check and settings load as the plain overload.
    ''' No StateChange handler is attached here. A SqlCeException with NativeError 25028 returns
    ''' False without a log entry; other SqlCe errors are logged. Finally sets _SAFE to True on
    ''' every exit.
    ''' </summary>
    Public Function SafeOpen(ByVal Password As String) As Boolean
        'Open a  Protected DB

        Try
            ' The previous connection object is disposed and replaced.
            If Not cnSQL Is Nothing Then cnSQL.Dispose()
            cnSQL = New SqlCeConnection("Data Source=" & DBPATH & _
                        ";password=" & Password & _
                        ";encrypt database=TRUE")
            cnSQL.Open()

            'Check for updates
            If Not CheckForUpdate() Then Return False
            LoadSettings()
            Return True

        Catch ex As SqlCeException
            If ex.NativeError <> 25028 Then LogError(ex, ToString & ".SafeOpen_Safe")
            Return False
        Finally
            _SAFE = True
        End Try
    End Function

    ''' <summary>
    ''' The handler is removed before Close so that this deliberate close does not trigger a reopen
    ''' in ConStateChanged. Returns True even when nothing was open. Returns False only on a
    ''' SqlCeException, which leaves cnSQL in place.
    ''' </summary>
    Public Function SafeClose() As Boolean
        Try
            If Not cnSQL Is Nothing Then
                RemoveHandler cnSQL.StateChange, AddressOf ConStateChanged
                cnSQL.Close()
                cnSQL.Dispose()
                cnSQL = Nothing
            End If
            Return True
        Catch ex As SqlCeException
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns True only when this call closed the connection. If the database is already locked,
    ''' or SafeClose returns False, execution falls off the end, the function returns its default
    ''' False, and _LOCKED is unchanged.
    ''' </summary>
    Public Function SafeLock() As Boolean
        ' Lock (close) the database
        If Not _LOCKED = True Then
            If SafeClose() Then
                _LOCKED = True
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' Always attempts the password open, even when not locked. _LOCKED is cleared only on success;
    ''' a failed open falls through to the default False.
    ''' </summary>
    Public Function SafeUnLock(ByVal Password As String) As Boolean
        ' UnLock (open) the database
        If SafeOpen(Password) Then
            _LOCKED = False
            Return True
        End If
    End Function

    ''' <summary>
    ''' Reopens the existing connection object, keeping its connection string. Unlike SafeOpen, it
    ''' runs no update check or settings reload. Open errors are logged, not thrown.
    ''' </summary>
    Private Sub ConReOpen()
        If cnSQL.State <> ConnectionState.Open Then
            Try
                cnSQL.Open()
            Catch ex As Exception
                LogError(ex, ToString & ".ConReOpen")
            End Try
        End If
    End Sub
#End Region

#Region "TAN Lists Functions"

    ''' <summary>
    ''' Fills a DataSet and returns its only table, holding every TANList column sorted by ListName.
    ''' The table has no rows when no lists exist.
    ''' </summary>
    Public Function TANListsList() As DataTable
        Dim DataAdapter As New SqlCeDataAdapter
        Dim DataBlock As New DataSet("TANLists")
        DataAdapter.SelectCommand = New SqlCeCommand("SELECT * FROM TANList ORDER BY ListName", cnSQL)
        DataAdapter.Fill(DataBlock)
        DataAdapter.Dispose()
        DataAdapter = Nothing
        Return DataBlock.Tables(0)
    End Function

    ''' <summary>
    ''' Any error yields 0, so a result of 0 does not tell an empty table apart from a failed query.
    ''' </summary>
    Public Function TANListsCount() As Integer
        'DO NOT USE WITHIN A TRANSACTION CONTEXT !
        Dim Cmd As New SqlCeCommand

        Cmd.Connection = cnSQL
        Cmd.CommandText = "SELECT COUNT(*) FROM TANList"

        Try
            Return CType(Cmd.ExecuteScalar(), Integer)
        Catch ex As Exception
            Return 0
        Finally
            If Not Cmd Is Nothing Then Cmd.Dispose() : Cmd = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Quotes in the ID are doubled before being placed in the literal. Rows(0) throws when no list
    ''' has this GUID, so callers must pass an existing one.
    ''' </summary>
    Public Function TANGetList(ByVal ListID As String) As DataRow
        Dim DataAdapter As New SqlCeDataAdapter
        Dim DataBlock As New DataSet("TANList")
        DataAdapter.SelectCommand = New SqlCeCommand("SELECT * FROM TANList WHERE GUID = '" & Replace(ListID, "'", "''") & "'", cnSQL)
        DataAdapter.Fill(DataBlock)
        DataAdapter.Dispose()
        DataAdapter = Nothing
        Return DataBlock.Tables(0).Rows(0)
    End Function

    ''' <summary>
    ''' With IncludeUsed False, only TANs whose UsedTime equals SqlDateTime.MinValue (formatted with
    ''' "s") are returned; this value is treated as not yet used. TANUseTAN replaces it with
    ''' GETDATE(). Sorting by UsedTime puts these minimum-value rows first.
    ''' </summary>
    Public Function TANGetItems(ByVal ListID As String, Optional ByVal IncludeUsed As Boolean = True) As DataTable
        Dim DataAdapter As New SqlCeDataAdapter
        Dim DataBlock As New DataSet("TANItems")
        'Adjust Select Command
        If IncludeUsed Then
            DataAdapter.SelectCommand = New SqlCeCommand("SELECT TANID, TAN, UsedFor, UsedTime FROM TANItems WHERE ListID = '" & Replace(ListID, "'", "''") & _
                "' ORDER BY UsedTime, TANID", cnSQL)
        Else
            DataAdapter.SelectCommand = New SqlCeCommand("SELECT TANID, TAN, UsedFor, UsedTime FROM TANItems WHERE ListID = '" & Replace(ListID, "'", "''") & _
                "' AND UsedTime = '" & Format(System.Data.SqlTypes.SqlDateTime.MinValue.Value, "s") & _
                "' ORDER BY UsedTime, TANID", cnSQL)
        End If
        DataAdapter.Fill(DataBlock)
        DataAdapter.Dispose()
        DataAdapter = Nothing
        Return DataBlock.Tables(0)
    End Function

    ''' <summary>
    ''' Inserts the list header and all its items in one transaction. It returns the new list's
    ''' GUID, or "" after a rollback on any error. Type stores CInt(iTAN), which in Visual Basic is
    ''' -1 for True and 0 for False.
    ''' </summary>
    Public Function TANCreateList(ByVal Name As String, ByVal ListID As String, ByVal Account As String, _
        ByVal iTAN As Boolean, ByVal Data As DataTable) As String

        Dim Cmd As New SqlCeCommand
        Dim TN As String
        Dim Trans As SqlCeTransaction = cnSQL.BeginTransaction
        Cmd.Connection = cnSQL
        Cmd.Transaction = Trans

        Try

            Cmd.CommandText = "INSERT INTO TANList (ListName, ListID, Account, Type) VALUES ('" & _
                Name.Replace("'", "''") & "', '" & ListID.Replace("'", "''") & "', '" & _
                Account.Replace("'", "''") & "', " & CInt(iTAN) & ")"
            Cmd.ExecuteNonQuery()

            ' The INSERT does not return the generated GUID, so it is read back as the row with
            ' the latest TimeStamp. This relies on the new row having the newest TimeStamp.
            Cmd.CommandText = "SELECT GUID FROM TANList ORDER BY TimeStamp DESC"
            TN = Cmd.ExecuteScalar.ToString()

            Dim Row As DataRow
            For Each Row In Data.Rows
                ' Each source row becomes one TANItems row, linked to the list through the GUID
                ' read above and taking TANID and TAN from the columns of the same names.
                Cmd.CommandText = "INSERT INTO TANItems (ListID, TANID, TAN) VALUES ('" & TN & "', '" & Row("TANID") & "', '" & _
                    Replace(Row("TAN").ToString, "'", "''") & "')"
                Cmd.ExecuteNonQuery()
            Next

            Trans.Commit()

            Return TN
        Catch ex As Exception
            Trans.Rollback() '----------------------------> RollBack

            Return ""
        Finally
            If Not Trans Is Nothing Then Trans.Dispose() : Trans = Nothing
            If Not Cmd Is Nothing Then Cmd.Dispose() : Cmd = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Updates the header, then writes only changed rows: Added rows become inserts, and Modified
    ''' rows become updates of TAN, UsedFor and UsedTime. Unchanged and Deleted rows produce no SQL,
    ''' so removing an item from Data does not remove it from the database. Calling AcceptChanges on
    ''' Data before this call leaves every row Unchanged, so no items are written. Any error rolls
    ''' back and returns False.
    ''' </summary>
    Public Function TANEditList(ByVal GUID As String, ByVal Name As String, ByVal ListID As String, ByVal Account As String, _
        ByVal iTAN As Boolean, ByVal Data As DataTable) As Boolean

        Dim Cmd As New SqlCeCommand
        Dim Trans As SqlCeTransaction = cnSQL.BeginTransaction
        Cmd.Connection = cnSQL
        Cmd.Transaction = Trans

        Try

            Cmd.CommandText = "UPDATE TANList SET Synced = 0, TimeStamp = GETDATE(), ListName = '" & _
                    Name.Replace("'", "''") & "', ListID = '" & ListID.Replace("'", "''") & "', Account = '" & _
                    Account.Replace("'", "''") & "', Type = " & CInt(iTAN) & " WHERE GUID = '" & Replace(GUID, "'", "''") & "'"
            Cmd.ExecuteNonQuery()

            Dim Row As DataRow

            For Each Row In Data.Rows
                Select Case Row.RowState
                    Case DataRowState.Added
                        Cmd.CommandText = "INSERT INTO TANItems (ListID, TANID, TAN) VALUES ('" & Replace(GUID, "'", "''") & "', " & _
                            Row("TANID").ToString & ", '" & _
                            Replace(Row("TAN").ToString, "'", "''") & "')"
                        Cmd.ExecuteNonQuery()
                    Case DataRowState.Modified
                        ' The row is matched by list GUID plus TANID; UsedTime is converted to
                        ' text by string concatenation.
                        Cmd.CommandText = "UPDATE TANItems SET Synced = 0, TimeStamp = GETDATE(), TAN =  '" & _
                                Replace(Row("TAN").ToString, "'", "''") & "', UsedFor = '" & _
                                Replace(Row("UsedFor").ToString, "'", "''") & "', UsedTime = '" & _
                                Row("UsedTime") & "' WHERE  ListID = '" & _
                                Replace(GUID, "'", "''") & "' AND TANID = " & _
                                Row("TANID").ToString
                        Cmd.ExecuteNonQuery()
                End Select
            Next

            Trans.Commit()

            Return True
        Catch ex As Exception
            Trans.Rollback() '------------------------> RollBack

            Return False
        Finally
            If Not Trans Is Nothing Then Trans.Dispose() : Trans = Nothing
            If Not Cmd Is Nothing Then Cmd.Dispose() : Cmd = Nothing
        End Try
    End Function

    ''' <summary>
    ''' A single auto-committed update that stamps UsedTime with the server's GETDATE(). It returns
    ''' True even when no row matched, because the affected-row count is not checked.
    ''' </summary>
    Public Function TANUseTAN(ByVal ListID As String, ByVal TANID As Integer, ByVal UsedFor As String) As Boolean

        Dim Cmd As New SqlCeCommand
        Cmd.Connection = cnSQL

        Try

            'mark a given TAN as used and store when it has been used
            Cmd.CommandText = "UPDATE TANItems SET Synced = 0, TimeStamp = GETDATE(), UsedFor = '" & _
                    UsedFor.Replace("'", "''") & "', UsedTime = GETDATE() WHERE " & _
                    " ListID = '" & Replace(ListID, "'", "''") & "' AND TANID = " & TANID.ToString
            Cmd.ExecuteNonQuery()

            Return True
        Catch ex As Exception
            Return False
        Finally
            If Not Cmd Is Nothing Then Cmd.Dispose() : Cmd = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Deletes the list and its items in one transaction. When DESKAVAIL is on, it also writes two
    ''' tombstones: one keyed on TANItems.ListID and one on TANList.GUID.
    ''' </summary>
    Public Function TANDeleteList(ByVal GUID As String) As Boolean

        Dim Cmd As New SqlCeCommand
        Dim Trans As SqlCeTransaction
        Try

            Trans = cnSQL.BeginTransaction
            Cmd.Connection = cnSQL
            Cmd.Transaction = Trans

            Cmd.CommandText = "DELETE FROM TANList WHERE GUID = '" & Replace(GUID, "'", "''") & "'"
            Cmd.ExecuteNonQuery()

            Cmd.CommandText = "DELETE FROM TANItems WHERE ListID = '" & Replace(GUID, "'", "''") & "'"
            Cmd.ExecuteNonQuery()

            If DESKAVAIL Then
                ' Tripled quotes store the key with quotes around it: for the GUID abc, KeyValue
                ' becomes 'abc', including both quote characters.
                Cmd.CommandText = "INSERT INTO Deleted (TableName, FieldName, KeyValue) VALUES ('TANItems', 'ListID', '''" & _
                    Replace(GUID, "'", "''") & "''')"
                Cmd.ExecuteNonQuery()

                Cmd.CommandText = "INSERT INTO Deleted (TableName, FieldName, KeyValue) VALUES ('TANList', 'GUID', '''" & _
                    Replace(GUID, "'", "''") & "''')"
                Cmd.ExecuteNonQuery()
            End If

            Trans.Commit()
            Return True

        Catch ex As Exception
            Trans.Rollback() '-----------------------------> RollBack
            Return False
        Finally
            If Not Trans Is Nothing Then Trans.Dispose() : Trans = Nothing
            If Not Cmd Is Nothing Then Cmd.Dispose() : Cmd = Nothing
        End Try
    End Function
#End Region

#Region "Category Functions"

    ''' <summary>
    ''' Inserts only Name, Description and CardDefault, leaving every other column to the table.
    ''' Returns False on any error.
    ''' </summary>
    Public Function CategoryAdd(ByVal Name As String, ByVal Description As String, ByVal DefaultCard As String) As Boolean
        Dim Cmd As New SqlCeCommand

        Cmd.CommandType = CommandType.Text
        Cmd.Connection = cnSQL

        Try
            Cmd.CommandText = "INSERT INTO Category ( Name, Description, CardDefault ) VALUES ( '" & _
                                Name.Replace("'", "''") & "', '" & _
                                Description.Replace("'", "''") & "', '" & _
                                DefaultCard.Replace("'", "''") & _
                                "' )"
            Cmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            Return False
        Finally
            If Not Cmd Is Nothing Then Cmd.Dispose() : Cmd = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Matches by GUID, resets Synced to 0 and refreshes TimeStamp. Returns True even if no row
    ''' matched.
    ''' </summary>
    Public Function CategoryEdit(ByVal ID As String, ByVal Name As String, ByVal Description As String, ByVal DefaultCard As String) As Boolean
        Dim Cmd As New SqlCeCommand

        Cmd.CommandType = CommandType.Text
        Cmd.Connection = cnSQL

        Try
            Cmd.CommandText = "UPDATE Category SET Synced = 0, TimeStamp = GETDATE(), Name = '" & Name.Replace("'", "''") & _
                "', Description = '" & Description.Replace("'", "''") & _
                "', CardDefault = '" & DefaultCard.Replace("'", "''") & _
                "' WHERE GUID = '" & Replace(ID, "'", "''") & "'"
            Cmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            Return False
        Finally
            If Not Cmd Is Nothing Then Cmd.Dispose() : Cmd = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns all Category columns sorted by Name, as one table filled through a DataSet.
    ''' </summary>
    Public Function CategoryList() As DataTable
        Dim DataAdapter As New SqlCeDataAdapter
        Dim DataBlock As New DataSet("Category")

        DataAdapter.SelectCommand = New SqlCeCommand("SELECT * FROM Category ORDER BY Name", cnSQL)
        DataAdapter.Fill(DataBlock)
        DataAdapter.Dispose()
        DataAdapter = Nothing
        Return DataBlock.Tables(0)
    End Function

    ''' <summary>
    ''' Builds a table with five columns that DataColumnCollection.Add(name) creates as String. It
    ''' copies four columns from Category and fills Icon from clsSettings.CardsGetIcon using
    ''' CardDefault. On an error it returns the rows read so far instead of throwing.
    ''' </summary>
    Public Function CategoryListFull() As DataTable

        Dim Cmd As New SqlCeCommand
        Dim Data As SqlCeDataReader
        Cmd.CommandType = CommandType.Text
        Cmd.Connection = cnSQL
        Dim DT As New DataTable("Categories")
        Dim DR As DataRow

        'Add Columns
        With DT.Columns
            .Add("GUID")
            .Add("Name")
            .Add("Description")
            .Add("CardDefault")
            .Add("Icon")
        End With

        Try
            'Read Items
            Cmd.CommandText = "SELECT * FROM Category ORDER BY Name"
            Data = Cmd.ExecuteReader
            While Data.Read

                DR = DT.NewRow()

                DR.Item("GUID") = Data.Item("GUID")
                DR.Item("Name") = Data.Item("Name")
                DR.Item("Description") = Data.Item("Description")
                DR.Item("CardDefault") = Data.Item("CardDefault")
                DR.Item("Icon") = clsSettings.CardsGetIcon(Data.Item("CardDefault"))

                DT.Rows.Add(DR)

            End While

            CategoryListFull = DT

        Catch ex As Exception
            CategoryListFull = DT
        Finally
            If Not Data Is Nothing Then Data.Dispose() : Data = Nothing
            If Not Cmd Is Nothing Then Cmd.Dispose() : Cmd = Nothing
        End Try


    End Function

    ''' <summary>
    ''' Rows(0) throws when no category has this GUID.
    ''' </summary>
    Public Function CategoryLoad(ByVal ID As String) As DataRow
        Dim DataAdapter As New SqlCeDataAdapter
        Dim DataBlock As New DataSet("Category")
        DataAdapter.SelectCommand = New SqlCeCommand("SELECT * FROM Category WHERE GUID = '" & Replace(ID, "'", "''") & "'", cnSQL)
        DataAdapter.Fill(DataBlock)
        DataAdapter.Dispose()
        DataAdapter = Nothing
        Return DataBlock.Tables(0).Rows(0)
    End Function

    ''' <summary>
    ''' Clears Active on every category, then sets it on one, inside one transaction, so after a
    ''' commit at most the matched row is active. An unknown ID leaves none active. Errors roll back
    ''' and return False.
    ''' </summary>
    Public Function CategorySetActive(ByVal ID As String) As Boolean
        Dim Cmd As SqlCeCommand
        Dim Trans As SqlCeTransaction = cnSQL.BeginTransaction
        Try
            Cmd = New SqlCeCommand()
            Cmd.CommandType = CommandType.Text
            Cmd.Connection = cnSQL
            Cmd.Transaction = Trans

            cmd.CommandText = "UPDATE Category SET Active = 0"
            cmd.ExecuteNonQuery()

            Cmd.CommandText = "UPDATE Category SET Active = 1 WHERE GUID = '" & Replace(ID, "'", "''") & "'"
            Cmd.ExecuteNonQuery()

            Trans.Commit()
            Return True
        Catch ex As Exception
            If Not Trans Is Nothing Then Trans.Rollback()
            Return False
        Finally
            If Not cmd Is Nothing Then cmd.Dispose() : cmd = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the GUID of the first row read with Active = 1 and passes its name back through
    ''' Name. When none is active, it returns "" and leaves Name untouched. Only SqlCeException is
    ''' caught; other errors reach the caller.
    ''' </summary>
    Public Function CategoryGetActive(ByRef Name As String) As String
        Dim cmd As SqlCeCommand
        Dim Data As SqlCeDataReader
        cmd = New SqlCeCommand()
        cmd.CommandType = CommandType.Text
        cmd.Connection = cnSQL

        cmd.CommandText = "SELECT * FROM Category WHERE Active = 1"
        Try

            Data = cmd.ExecuteReader
            If Data.Read Then
                Name = Data.Item("Name").ToString
                Return Data.Item("GUID").ToString
            Else
                Return ""
            End If
        Catch ex As SqlCeException
            Return ""
        Finally
            If Not Data Is Nothing Then Data.Dispose() : Data = Nothing
            If Not cmd Is Nothing Then cmd.Dispose() : cmd = Nothing
        End Try


    End Function

    ''' <summary>
    ''' Runs in one transaction in one of two modes. With DeleteItems True, it writes one tombstone
    ''' keyed on Item.Category and deletes the items. With False, it moves the items to NewCategory
    ''' and marks them unsynced; the default "" moves them to an empty category value. It then
    ''' deletes the category and tombstones its GUID. Any error rolls back and returns False.
    ''' </summary>
    Public Function CategoryDelete(ByVal ID As String, Optional ByVal DeleteItems As Boolean = True, Optional ByVal NewCategory As String = "") As Boolean
        Dim cmd As SqlCeCommand
        Dim Trans As SqlCeTransaction = cnSQL.BeginTransaction
        Try
            cmd = New SqlCeCommand()
            cmd.CommandType = CommandType.Text
            cmd.Connection = cnSQL
            cmd.Transaction = Trans

            If DeleteItems Then
                ' Delete Items
                If DESKAVAIL Then
                    cmd.CommandText = "INSERT INTO Deleted (TableName, FieldName, KeyValue) VALUES ('Item', 'Category', '''" & _
                        Replace(ID, "'", "''") & "''')"
                    cmd.ExecuteNonQuery()
                End If
                cmd.CommandText = "DELETE FROM Item WHERE Category = '" & Replace(ID, "'", "''") & "'"
                cmd.ExecuteNonQuery()
            Else
                cmd.CommandText = "UPDATE Item SET Synced = 0, Category = '" & Replace(NewCategory, "'", "''") & "' WHERE Category = '" & Replace(ID, "'", "''") & "'"
                cmd.ExecuteNonQuery()
            End If

            ' Delete Category
            cmd.CommandText = "DELETE FROM Category WHERE GUID = '" & Replace(ID, "'", "''") & "'"
            cmd.ExecuteNonQuery()

            If DESKAVAIL Then
                cmd.CommandText = "INSERT INTO Deleted (TableName, FieldName, KeyValue) VALUES ('Category', 'GUID', '''" & _
                    Replace(ID, "'", "''") & "''')"
                cmd.ExecuteNonQuery()
            End If

            Trans.Commit()
            Return True
        Catch ex As Exception
            If Not Trans Is Nothing Then Trans.Rollback()
            Return False
        Finally
            If Not cmd Is Nothing Then cmd.Dispose() : cmd = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Replaces CardDefault on every category that uses OldCard and resets Synced, but leaves
    ''' TimeStamp unchanged, unlike CategoryEdit.
    ''' </summary>
    Public Function CategoryChangeCard(ByVal OldCard As String, ByVal NewCard As String) As Boolean
        Dim Cmd As New SqlCeCommand

        Cmd.CommandType = CommandType.Text
        Cmd.Connection = cnSQL


        Try
            Cmd.CommandText = "UPDATE Category SET Synced = 0, CardDefault = '" & _
                NewCard.Replace("'", "''") & _
                "' WHERE CardDefault = '" & OldCard.Replace("'", "''") & "'"
            Cmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            Return False
        Finally
            If Not Cmd Is Nothing Then Cmd.Dispose() : Cmd = Nothing
        End Try
    End Function

#End Region

#Region "Item Functions"

    Public Function ItemAdd(ByVal Category As String, ByVal Card As String, ByVal Values() As String) As Boolean
        Dim Cmd As New SqlCeCommand
        Cmd.CommandType = CommandType.Text
        Cmd.Connection = cnSQL

        Try
            Dim SQL As String
            Dim I As Integer
            SQL = "INSERT INTO Item ( Category, Card"

            For I = 0 To values.Length - 1
                SQL &= ", Field" & I.ToString.PadLeft(2, "0"c)
            Next
            SQL &= " ) VALUES ( '" & Replace(Category, "'", "''") & "', '" & Card.Replace("'", "''") & "'"
            For I = 0 To values.Length - 1
                ' Replaces Nothing entries with "" in the caller's own array, since a ByVal array
                ' parameter still refers to the same array object. In Visual Basic, comparing ""
                ' to Nothing is also True, which is harmless here.
                If values(I) = Nothing Then values(I) = ""
                SQL &= ", '" & values(I).Replace("'", "''") & "'"
            Next
            SQL &= " )"

            Cmd.CommandText = SQL

            Cmd.ExecuteNonQuery()

            Return True
        Catch ex As Exception
            Return False
        Finally
            If Not Cmd Is Nothing Then Cmd.Dispose() : Cmd = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Uses the same FieldNN numbering as ItemAdd. Only the first Values.Length fields are written;
    ''' higher-numbered fields keep their stored values. Synced is reset and TimeStamp refreshed.
    ''' </summary>
    Public Function ItemEdit(ByVal ID As String, ByVal Category As String, ByVal Card As String, ByVal Values() As String) As Boolean
        Dim Cmd As New SqlCeCommand
        Cmd.CommandType = CommandType.Text
        Cmd.Connection = cnSQL

        Try
            Dim SQL As String
            Dim I As Integer
            SQL = "UPDATE Item SET Synced = 0, TimeStamp = GETDATE(), Category = '" & Replace(Category, "'", "''") & "', Card = '" & Card.Replace("'", "''") & "' "
            For I = 0 To values.Length - 1
                If values(I) = Nothing Then values(I) = ""
                SQL &= ", Field" & I.ToString.PadLeft(2, "0"c) & " = '" & values(I).Replace("'", "''") & "' "
            Next
            SQL &= " WHERE GUID = '" & Replace(ID, "'", "''") & "'"

            Cmd.CommandText = SQL

            Cmd.ExecuteNonQuery()

            Return True
        Catch ex As Exception
            Return False
        Finally
            If Not Cmd Is Nothing Then Cmd.Dispose() : Cmd = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Sets the Card of every item in one category, marking each unsynced with a new TimeStamp.
    ''' </summary>
    Public Function ItemChangeCard(ByVal Category As String, ByVal Card As String) As Boolean
        Dim Cmd As New SqlCeCommand
        Cmd.CommandType = CommandType.Text
        Cmd.Connection = cnSQL

        Try

            Cmd.CommandText = "UPDATE Item SET Synced = 0, TimeStamp = GETDATE(), Card = '" & _
                Card.Replace("'", "''") & _
                "' WHERE Category = '" & Replace(Category, "'", "''") & "'"

            Cmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            Return False
        Finally
            If Not Cmd Is Nothing Then Cmd.Dispose() : Cmd = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Changes the Card across all categories wherever it equals OldCard; TimeStamp is not
    ''' refreshed here.
    ''' </summary>
    Public Function ItemChangeCardAll(ByVal OldCard As String, ByVal NewCard As String) As Boolean
        Dim Cmd As New SqlCeCommand

        Cmd.CommandType = CommandType.Text
        Cmd.Connection = cnSQL


        Try
            Cmd.CommandText = "UPDATE Item SET Synced = 0, Card = '" & _
                NewCard.Replace("'", "''") & _
                "' WHERE Card = '" & OldCard.Replace("'", "''") & "'"
            Cmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            Return False
        Finally
            If Not Cmd Is Nothing Then Cmd.Dispose() : Cmd = Nothing
        End Try
    End Function

    ''' <summary>
    ''' An empty category is looked up as the Guid.Empty string instead of "". Results are sorted by
    ''' Field00.
    ''' </summary>
    Public Function ItemList(ByVal Category As String) As DataTable
        Dim DataAdapter As New SqlCeDataAdapter
        Dim DataBlock As New DataSet("Items")
        If (Category = "") Then
            Category = Guid.Empty.ToString
        End If

        DataAdapter.SelectCommand = New SqlCeCommand("SELECT * FROM Item WHERE Category = '" & Replace(Category, "'", "''") & "' ORDER BY Field00", cnSQL)
        DataAdapter.Fill(DataBlock)
        DataAdapter.Dispose()
        DataAdapter = Nothing
        Return DataBlock.Tables(0)
    End Function

    ''' <summary>
    ''' COUNT(*) for one category; any error gives 0.
    ''' </summary>
    Public Function ItemCount(ByVal Category As String) As Integer
        Dim Cmd As New SqlCeCommand
        Cmd.CommandType = CommandType.Text
        Cmd.Connection = cnSQL

        Cmd.CommandText = "SELECT COUNT(*) FROM Item WHERE Category = '" & Replace(category, "'", "''") & "'"

        Try
            Return CType(Cmd.ExecuteScalar(), Integer)
        Catch ex As Exception
            Return 0
        Finally
            If Not Cmd Is Nothing Then Cmd.Dispose() : Cmd = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Counts by loading every Item row into memory, so the cost grows with the whole table, unlike
    ''' the COUNT(*) overload.
    ''' </summary>
    Public Function ItemCount() As Integer
        Dim DataAdapter As New SqlCeDataAdapter
        Dim DataBlock As New DataSet("Items")

        DataAdapter.SelectCommand = New SqlCeCommand("SELECT * FROM Item", cnSQL)
        DataAdapter.Fill(DataBlock)
        DataAdapter.Dispose()
        DataAdapter = Nothing
        Return DataBlock.Tables(0).Rows.Count
    End Function


    ''' <summary>
    ''' Rows(0) throws when no item has this GUID.
    ''' </summary>
    Public Function ItemLoad(ByVal ID As String) As DataRow
        Dim DataAdapter As New SqlCeDataAdapter
        Dim DataBlock As New DataSet("Item")
        DataAdapter.SelectCommand = New SqlCeCommand("SELECT * FROM Item WHERE GUID = '" & Replace(ID, "'", "''") & "'", cnSQL)
        DataAdapter.Fill(DataBlock)
        DataAdapter.Dispose()
        DataAdapter = Nothing
        Return DataBlock.Tables(0).Rows(0)
    End Function

    ''' <summary>
    ''' No transaction is used. The item is deleted first, so if the tombstone insert then fails,
    ''' the item stays deleted while the method returns False.
    ''' </summary>
    Public Function ItemDelete(ByVal ID As String) As Boolean
        Dim Cmd As SqlCeCommand
        Try
            Cmd = New SqlCeCommand()
            Cmd.CommandType = CommandType.Text
            Cmd.Connection = cnSQL

            cmd.CommandText = "DELETE FROM Item WHERE GUID = '" & Replace(ID, "'", "''") & "'"
            cmd.ExecuteNonQuery()

            If DESKAVAIL Then
                cmd.CommandText = "INSERT INTO Deleted (TableName, FieldName, KeyValue) VALUES ('Item', 'GUID', '''" & _
                    Replace(ID, "'", "''") & "''')"
                cmd.ExecuteNonQuery()
            End If

            Return True
        Catch ex As Exception
            Return False
        Finally
            If Not cmd Is Nothing Then cmd.Dispose() : cmd = Nothing
        End Try
    End Function

#End Region

#Region "File Functions"
    ''' <summary>
    ''' Counts by loading every FileStore row, including its FileData blob.
    ''' </summary>
    Public Function FileCount() As Integer

        Dim DataAdapter As New SqlCeDataAdapter
        Dim DataBlock As New DataSet("Files")

        DataAdapter.SelectCommand = New SqlCeCommand("SELECT * FROM FileStore", cnSQL)
        DataAdapter.Fill(DataBlock)
        DataAdapter.Dispose()
        DataAdapter = Nothing
        Return DataBlock.Tables(0).Rows.Count

    End Function

    ''' <summary>
    ''' The explicit column list leaves out FileData, so listing does not load the stored blobs.
    ''' </summary>
    Public Function FileList() As DataTable
        Dim DataAdapter As New SqlCeDataAdapter
        Dim DataBlock As New DataSet("FileStore")

        DataAdapter.SelectCommand = New SqlCeCommand("SELECT GUID, Name, Description, Path, Type, CheckOut FROM FileStore ORDER BY Name", cnSQL)
        DataAdapter.Fill(DataBlock)
        DataAdapter.Dispose()
        DataAdapter = Nothing
        Return DataBlock.Tables(0)
    End Function

    Public Function FileLoad(ByVal ID As String) As DataRow
        Dim DataAdapter As New SqlCeDataAdapter
        Dim DataBlock As New DataSet("File")

        DataAdapter.SelectCommand = New SqlCeCommand("SELECT * FROM FileStore WHERE GUID = '" & Replace(ID, "'", "''") & "'", cnSQL)
        DataAdapter.Fill(DataBlock)
        DataAdapter.Dispose()
        DataAdapter = Nothing
        Return DataBlock.Tables(0).Rows(0)
    End Function

    ''' <summary>
    ''' Reads the whole file at Path into a byte array and stores it along with Path, which
    ''' FileCheckOut later writes back to. The source file is deleted only after a successful insert
    ''' and only when Delete is True. A file longer than Int32.MaxValue makes CInt throw; this is
    ''' logged and returns False. clsSettings.FILEOPERATION is True while the method runs and reset
    ''' in Finally.
    ''' </summary>
    Public Function FileAddFile(ByVal Name As String, ByVal Description As String, ByVal Path As String, ByVal Delete As Boolean) As Boolean
        Dim Cmd As SqlCeCommand
        Dim Result As Boolean
        Dim br As BinaryReader
        Dim fs As FileStream
        clsSettings.FILEOPERATION = True
        Try
            'Read the Object
            fs = New FileStream(Path, System.IO.FileMode.Open)
            br = New BinaryReader(fs)

            Cmd = cnSQL.CreateCommand()
            Cmd.CommandText = "INSERT INTO FileStore ( Name, Description, Path, FileData ) VALUES ( '" & _
            Name.Replace("'", "''") & "', '" & _
            Description.Replace("'", "''") & "', '" & _
            Path.Replace("'", "''") & "', ? )"

            ' The single ? placeholder in the statement is filled from this one parameter, which
            ' carries the blob.
            Cmd.Parameters.Add("@0", SqlDbType.Image).Value = br.ReadBytes(CInt(fs.Length))
            Cmd.Prepare()
            Cmd.ExecuteNonQuery()
            Result = True
        Catch ex As Exception
            LogError(ex, Me.ToString & ".FileAddFile")
            Result = False
        Finally
            If Not Cmd Is Nothing Then Cmd.Dispose() : Cmd = Nothing
            If Not br Is Nothing Then br.Close()
            If Not fs Is Nothing Then fs.Close()

            ' The deletion runs after the reader and stream are closed above, so the file is no
            ' longer held open.
            If Result Then
                If Delete Then
                    File.Delete(Path)
                End If
            End If
            clsSettings.FILEOPERATION = False
        End Try
        Return Result
    End Function

    Public Function FileEditFile(ByVal ID As String, ByVal Name As String, ByVal Description As String) As Boolean
        Dim Cmd As SqlCeCommand = cnSQL.CreateCommand()
        Try

            Cmd.CommandText = "UPDATE FileStore SET Synced = 0, TimeStamp = GETDATE(), Name = '" & _
            Name.Replace("'", "''") & "', Description = '" & _
            Description.Replace("'", "''") & _
            "' WHERE GUID = '" & Replace(ID, "'", "''") & "'"
            Cmd.ExecuteNonQuery()

            Return True
        Catch ex As Exception
            Return False
        Finally
            If Not Cmd Is Nothing Then Cmd.Dispose() : Cmd = Nothing
        End Try
    End Function

    Public Function FileEditPath(ByVal ID As String, ByVal NewPath As String) As Boolean
        Dim Cmd As SqlCeCommand = cnSQL.CreateCommand()
        Try

            Cmd.CommandText = "UPDATE FileStore SET Synced = 0, TimeStamp = GETDATE(), Path = '" & _
            NewPath.Replace("'", "''") & _
            "' WHERE GUID = '" & Replace(ID, "'", "''") & "'"
            Cmd.ExecuteNonQuery()

            Return True
        Catch ex As Exception
            Return False
        Finally
            If Not Cmd Is Nothing Then Cmd.Dispose() : Cmd = Nothing
        End Try
    End Function


    ''' <summary>
    ''' Stores an in-memory note with no Path. CStr(Type) writes the enum's number, so NOTE is
    ''' stored as 1. The caller's stream is closed in Finally whether or not the insert worked, so
    ''' it cannot be reused afterwards.
    ''' </summary>
    Public Function FileAddNote(ByVal Name As String, ByVal Description As String, ByVal Type As cls_SafeDB.FILETYPE, ByVal Data As MemoryStream) As Boolean
        Dim Cmd As SqlCeCommand
        clsSettings.FILEOPERATION = True
        Try

            Cmd = cnSQL.CreateCommand()
            Cmd.CommandText = "INSERT INTO FileStore ( Name, Description, Type, FileData ) VALUES ( '" & _
                Name.Replace("'", "''") & "', '" & _
                Description.Replace("'", "''") & "', " & _
                CStr(Type) & ", ? )"

            Cmd.Parameters.Add("@0", SqlDbType.Image).Value = Data.ToArray
            Cmd.Prepare()
            Cmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            LogError(ex, Me.ToString & ".FileAddNote")
            Return False
        Finally
            If Not Data Is Nothing Then Data.Close()
            If Not Cmd Is Nothing Then Cmd.Dispose() : Cmd = Nothing
            clsSettings.FILEOPERATION = False
        End Try
    End Function


    ''' <summary>
    ''' Replaces the blob, name and description of one row, resets Synced and TimeStamp, and closes
    ''' the caller's stream in Finally.
    ''' </summary>
    Public Function FileEditNote(ByVal ID As String, ByVal Name As String, ByVal Description As String, ByVal Data As MemoryStream) As Boolean
        Dim Cmd As SqlCeCommand
        clsSettings.FILEOPERATION = True
        Try
            Cmd = cnSQL.CreateCommand()
            Cmd.CommandText = "UPDATE FileStore SET Synced = 0, TimeStamp = GETDATE(), Name = '" & _
            Name.Replace("'", "''") & "', Description = '" & _
            Description.Replace("'", "''") & _
            "', FileData = ? WHERE GUID = '" & Replace(ID, "'", "''") & "'"

            Cmd.Parameters.Add("@0", SqlDbType.Image).Value = Data.ToArray
            Cmd.Prepare()
            Cmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            LogError(ex, Me.ToString & ".FileEditNote")
            Return False
        Finally
            If Not Data Is Nothing Then Data.Close()
            If Not Cmd Is Nothing Then Cmd.Dispose() : Cmd = Nothing
            clsSettings.FILEOPERATION = False
        End Try

    End Function


    ''' <summary>
    ''' Writes the stored blob to the stored Path and sets CheckOut = 1. A row already marked as
    ''' checked out returns True without writing. FileMode.CreateNew throws if the file already
    ''' exists; that is logged, returns False and leaves CheckOut unchanged. An unknown ID skips the
    ''' loop and still returns True.
    ''' </summary>
    Public Function FileCheckOut(ByVal ID As String) As Boolean
        Dim Cmd As New SqlCeCommand
        Dim Data As SqlCeDataReader
        Dim bytBlob() As Byte

        clsSettings.FILEOPERATION = True
        Try
            Cmd.Connection = cnSQL
            Cmd.CommandText = "SELECT Path, FileData, CheckOut FROM FileStore Where GUID = '" & Replace(ID, "'", "''") & "'"

            Data = Cmd.ExecuteReader(CommandBehavior.SingleRow)
            While Data.Read

                'Get data
                bytBlob = Data("FileData")
                Dim strFileName As String = Data("Path").ToString
                ' Returning from inside the loop still runs Finally, which disposes the reader and
                ' command and clears FILEOPERATION.
                If CInt(Data.Item("CheckOut")) = 1 Then Return True
                'Write File; Using closes it, also when the write fails
                Using fs As New FileStream(strFileName, System.IO.FileMode.CreateNew), bw As New BinaryWriter(fs)
                    bw.Write(bytBlob)
                End Using

                'Update DB
                Cmd.CommandText = "UPDATE FileStore SET Synced = 0, TimeStamp = GETDATE(), CheckOut = 1 WHERE GUID = '" & Replace(ID, "'", "''") & "'"
                Cmd.ExecuteNonQuery()
            End While

            Data.Close()

            Return True
        Catch ex As Exception
            LogError(ex, Me.ToString & ".FileCheckOut")
            Return False
        Finally
            If Not Data Is Nothing Then Data.Dispose() : Data = Nothing
            If Not Cmd Is Nothing Then Cmd.Dispose() : Cmd = Nothing
            clsSettings.FILEOPERATION = False
        End Try
    End Function

    ''' <summary>
    ''' Reads the file at the stored Path back into FileData, sets CheckOut = 0 and deletes the
    ''' local copy. Only SqlCeException is caught, so an IO error such as a missing file reaches the
    ''' caller after Finally has cleaned up.
    ''' </summary>
    Public Function FileCheckIn(ByVal ID As String) As Boolean
        Dim Cmd As New SqlCeCommand
        Dim Data As SqlCeDataReader
        Dim bytBlob() As Byte


        clsSettings.FILEOPERATION = True
        Try
            Cmd = cnSQL.CreateCommand()
            Cmd.CommandText = "SELECT Path FROM FileStore Where GUID = '" & Replace(ID, "'", "''") & "'"
            Data = Cmd.ExecuteReader(CommandBehavior.SingleRow)
            While Data.Read

                'Read File
                Dim strFileName As String = Data("Path").ToString
                Dim fs As New FileStream(strFileName, System.IO.FileMode.Open)
                Dim br As New BinaryReader(fs)

                'get Data
                bytBlob = br.ReadBytes(CInt(fs.Length))

                'Close File
                br.Close()
                fs.Close()

                'Update DB
                Cmd.CommandText = "UPDATE FileStore SET Synced = 0, TimeStamp = GETDATE(), FileData = ?, CheckOut = 0 WHERE GUID = '" & Replace(ID, "'", "''") & "'"

                Cmd.Parameters.Add("@0", SqlDbType.Image).Value = bytBlob
                Cmd.Prepare()
                ' The local file is deleted only after this update succeeds; if the update throws,
                ' the file stays on disk.
                Cmd.ExecuteNonQuery()

                'Delete File
                File.Delete(strFileName)

            End While
            Data.Close()

            Return True

        Catch ex As SqlCeException
            LogError(ex, Me.ToString & ".FileCheckIn")
            Return False
        Finally
            If Not Data Is Nothing Then Data.Dispose() : Data = Nothing
            If Not Cmd Is Nothing Then Cmd.Dispose() : Cmd = Nothing
            clsSettings.FILEOPERATION = False
        End Try
    End Function

    ''' <summary>
    ''' With Rescue, the blob is first written out through FileCheckOut, and a failed write aborts
    ''' the deletion. A row already checked out makes FileCheckOut return True, so deletion
    ''' proceeds. The delete and tombstone run without a transaction.
    ''' </summary>
    Public Function FileDeleteFile(ByVal ID As String, ByVal Rescue As Boolean) As Boolean
        Dim Cmd As SqlCeCommand

        If Rescue Then If Not FileCheckOut(ID) Then Return False


        Try
            Cmd = New SqlCeCommand()
            Cmd.CommandType = CommandType.Text
            Cmd.Connection = cnSQL
            Cmd.CommandText = "DELETE FROM FileStore WHERE GUID = '" & Replace(ID, "'", "''") & "'"
            Cmd.ExecuteNonQuery()

            If DESKAVAIL Then
                Cmd.CommandText = "INSERT INTO Deleted (TableName, FieldName, KeyValue) VALUES ('FileStore', 'GUID', '''" & _
                    Replace(ID, "'", "''") & "''')"
                Cmd.ExecuteNonQuery()
            End If

            Return True
        Catch ex As Exception
            Return False
        Finally
            If Not Cmd Is Nothing Then Cmd.Dispose() : Cmd = Nothing
        End Try
    End Function


    ''' <summary>
    ''' Same delete and tombstone sequence as FileDeleteFile, without the rescue step.
    ''' </summary>
    Public Function FileDeleteNote(ByVal ID As String) As Boolean
        Dim Cmd As SqlCeCommand
        Try
            Cmd = New SqlCeCommand()
            Cmd.CommandType = CommandType.Text
            Cmd.Connection = cnSQL
            Cmd.CommandText = "DELETE FROM FileStore WHERE GUID = '" & Replace(ID, "'", "''") & "'"
            Cmd.ExecuteNonQuery()

            If DESKAVAIL Then
                Cmd.CommandText = "INSERT INTO Deleted (TableName, FieldName, KeyValue) VALUES ('FileStore', 'GUID', '''" & _
                    Replace(ID, "'", "''") & "''')"
                Cmd.ExecuteNonQuery()
            End If

            Return True
        Catch ex As Exception
            Return False
        Finally
            If Not Cmd Is Nothing Then Cmd.Dispose() : Cmd = Nothing
        End Try
    End Function
#End Region

#Region "Import/Export Functions"
    ''' <summary>
    ''' Dispatches to the cls_ImEx importer for Type. A Type not handled by the Select falls
    ''' through, and the function returns its default False. Any exception also gives False, and
    ''' FILEOPERATION is reset in Finally.
    ''' </summary>
    Public Function DataImport(ByVal Type As cls_SafeDB.IMPORTTYPE, ByVal File As String, Optional ByVal Password As String = "") As Boolean
        Dim clsIE As New cls_ImEx(cnSQL)
        clsSettings.FILEOPERATION = True
        Try

            Select Case Type
                Case cls_SafeDB.IMPORTTYPE.MYCODESLITE
                    Return clsIE.Import_myCodes_lite(File, Password)
                Case cls_SafeDB.IMPORTTYPE.XMLIMPORT
                    Return clsIE.ImportFromXML(File)
                Case cls_SafeDB.IMPORTTYPE.CSVIMPORT
                    Return clsIE.ImportFromCSV(File)
            End Select
        Catch ex As Exception
            Return False
        Finally
            clsIE = Nothing
            clsSettings.FILEOPERATION = False
        End Try
    End Function

    ''' <summary>
    ''' Dispatches to the cls_ImEx exporter for Type. An unhandled Type or any exception returns
    ''' False.
    ''' </summary>
    Public Function DataExport(ByVal Type As cls_SafeDB.EXPORTTYPE, ByVal File As String) As Boolean
        Dim clsIE As New cls_ImEx(cnSQL)
        clsSettings.FILEOPERATION = True
        Try
            Select Case Type
                Case cls_SafeDB.EXPORTTYPE.XML
                    Return clsIE.Export_XML(File)
                Case cls_SafeDB.EXPORTTYPE.TEXT
                    Return clsIE.Export_Text(File)
                Case cls_SafeDB.EXPORTTYPE.TAN
                    Return clsIE.Export_TextTAN(File)
            End Select
        Catch ex As Exception
            Return False
        Finally
            clsIE = Nothing
            clsSettings.FILEOPERATION = False
        End Try
    End Function


    ''' <summary>
    ''' Only MYCODESLITE is checked through cls_ImEx; every other Type returns False without using
    ''' the file.
    ''' </summary>
    Public Function DataCheckPassword(ByVal Type As cls_SafeDB.IMPORTTYPE, _
                                      ByVal File As String, _
                                      ByVal Password As String) As Boolean
        Dim clsIE As New cls_ImEx(cnSQL)
        clsSettings.FILEOPERATION = True
        Try

            Select Case Type
                Case cls_SafeDB.IMPORTTYPE.MYCODESLITE
                    Return clsIE.CheckPassword_myCodes_lite(File, Password)
                Case Else
                    Return False
            End Select
        Catch ex As Exception
            Return False
        Finally
            clsIE = Nothing
            clsSettings.FILEOPERATION = False
        End Try

    End Function
#End Region

End Class
