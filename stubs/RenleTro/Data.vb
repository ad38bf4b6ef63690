' Stand-in for the maker's RenleTro data library, written from how the program's files call it.
'
' SqlConnectionManager (System.Data.SqlClient) and ODBCConnectionManager (System.Data.Odbc) keep one
' open connection built from ConnectionString. Opening never throws: Open, Connect and OpenDatabase
' report False and log why. The Exec*/Execute* calls throw when there is no open connection or the
' statement fails; the callers catch that.
Imports System.Data.Common
Imports System.Data.Odbc
Imports System.Data.SqlClient
Imports System.Globalization
Imports System.Threading
Imports RenleTro.Logger

Namespace RenleTro.Data

    ''' <summary>What the two connection managers share: one connection, opened on demand.</summary>
    Public MustInherit Class ConnectionManager
        Implements IDisposable

        Private ReadOnly mLock As New Object
        Private mConnection As DbConnection

        Public Property ConnectionString As String

        Protected MustOverride Function CreateConnection(ConnectionString As String) As DbConnection

        ''' <summary>Opens the connection unless it is open already; False when it can't be opened.</summary>
        Public Function Open() As Boolean
            SyncLock mLock
                If IsConnected Then Return True
                CloseConnection()
                If String.IsNullOrEmpty(ConnectionString) Then Return False
                Dim Conn As DbConnection = Nothing
                Try
                    Conn = CreateConnection(ConnectionString)
                    Conn.Open()
                    mConnection = Conn
                    Return True
                Catch ex As Exception
                    If Conn IsNot Nothing Then Conn.Dispose()
                    Logger.Logger.Log(LogLevel.Warning, "{0}: the database connection could not be opened: {1}", Me.GetType().Name, ex.Message)
                    Return False
                End Try
            End SyncLock
        End Function

        Public Sub Close()
            SyncLock mLock
                CloseConnection()
            End SyncLock
        End Sub

        Private Sub CloseConnection()
            If mConnection IsNot Nothing Then mConnection.Dispose()
            mConnection = Nothing
        End Sub

        Public ReadOnly Property IsConnected As Boolean
            Get
                Dim Conn As DbConnection = mConnection
                Return Conn IsNot Nothing AndAlso Conn.State = ConnectionState.Open
            End Get
        End Property

        ''' <summary>Same as IsConnected.</summary>
        Public ReadOnly Property IsOpen As Boolean
            Get
                Return IsConnected
            End Get
        End Property

        ''' <summary>
        ''' True while the connection is open; when it is not, this tries to open it now and reports
        ''' whether that worked (False also when there is no connection string).
        ''' </summary>
        Public ReadOnly Property IsConnectedOrConnecting As Boolean
            Get
                Return IsConnected OrElse Open()
            End Get
        End Property

        ''' <summary>Runs a statement that returns no rows; the number of rows it changed.</summary>
        Protected Function RunNonQuery(Sql As String) As Integer
            SyncLock mLock
                Using Cmd As DbCommand = NewCommand(Sql)
                    Return Cmd.ExecuteNonQuery()
                End Using
            End SyncLock
        End Function

        ''' <summary>Runs a query; the caller closes the reader before the next statement.</summary>
        Protected Function RunReader(Sql As String) As DbDataReader
            SyncLock mLock
                Return NewCommand(Sql).ExecuteReader()
            End SyncLock
        End Function

        Private Function NewCommand(Sql As String) As DbCommand
            If Not IsConnected Then Throw New InvalidOperationException("The database connection is not open.")
            Dim Cmd As DbCommand = mConnection.CreateCommand()
            Cmd.CommandText = Sql
            Return Cmd
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
            GC.SuppressFinalize(Me)
        End Sub
    End Class

    Public Class SqlConnectionManager
        Inherits ConnectionManager

        Protected Overrides Function CreateConnection(ConnectionString As String) As DbConnection
            Return New SqlConnection(ConnectionString)
        End Function

        ''' <summary>Uses ConnectionString with the given connect timeout (seconds) and opens it.</summary>
        Public Function Connect(ConnectionString As String, Timeout As Integer) As Boolean
            Try
                Dim Builder As New SqlConnectionStringBuilder(ConnectionString)
                If Timeout > 0 Then Builder.ConnectTimeout = Timeout
                Me.ConnectionString = Builder.ConnectionString
            Catch ex As ArgumentException
                Logger.Logger.Log(LogLevel.Error, "{0}: invalid connection string: {1}", Me.GetType().Name, ex.Message)
                Return False
            End Try
            Close()
            Return Open()
        End Function

        Public Function OpenDatabase(ConnectionString As String, Timeout As Integer) As Boolean
            Return Connect(ConnectionString, Timeout)
        End Function

        Public Shared Function ExecReader(Manager As SqlConnectionManager, Sql As String) As SqlDataReader
            Return DirectCast(Manager.RunReader(Sql), SqlDataReader)
        End Function

        Public Shared Function ExecNonQuery(Manager As SqlConnectionManager, Sql As String) As Integer
            Return Manager.RunNonQuery(Sql)
        End Function
    End Class

    Public Class ODBCConnectionManager
        Inherits ConnectionManager

        ''' <summary>What a conditional insert or update did.</summary>
        Public Enum RecordStateChangeStatus
            RECORD_UNCHANGED
            RECORD_ADDED
            RECORD_EDITED
        End Enum

        Public Sub New(ConnectionString As String)
            Me.ConnectionString = ConnectionString
        End Sub

        Protected Overrides Function CreateConnection(ConnectionString As String) As DbConnection
            Return New OdbcConnection(ConnectionString)
        End Function

        ''' <summary>True once the connection is open.</summary>
        Public ReadOnly Property IsODBCConnectionManagerInitialized As Boolean
            Get
                Return IsConnected
            End Get
        End Property

        ''' <summary>
        ''' Runs an INSERT or UPDATE: RECORD_ADDED when an INSERT added rows, RECORD_EDITED when another
        ''' statement changed rows, RECORD_UNCHANGED when no row changed.
        ''' </summary>
        Public Function NonQuery_CONDITIONAL_INSERT(Sql As String) As RecordStateChangeStatus
            If RunNonQuery(Sql) <= 0 Then Return RecordStateChangeStatus.RECORD_UNCHANGED
            If Sql.TrimStart().StartsWith("INSERT", StringComparison.OrdinalIgnoreCase) Then Return RecordStateChangeStatus.RECORD_ADDED
            Return RecordStateChangeStatus.RECORD_EDITED
        End Function

        ''' <summary>Runs a query: 0 when it returned rows, 1 when it returned none.</summary>
        Public Function LoadDataSet(Sql As String) As Integer
            Using Reader As DbDataReader = RunReader(Sql)
                Return If(Reader.Read(), 0, 1)
            End Using
        End Function

        ''' <summary>INSERT INTO Table (c1, c2, ...) VALUES (v1, v2, ...); the values are SQL text already.</summary>
        Public Shared Function LIB_fncAddInsertStatement(Table As String, Columns() As String, Values() As String) As String
            CheckPairs(Columns, Values)
            Return String.Format("INSERT INTO {0} ({1}) VALUES ({2})", Table, String.Join(", ", Columns), String.Join(", ", Values))
        End Function

        ''' <summary>
        ''' UPDATE Table SET c1 = v1, ... WHERE c1 = v1 AND c2 = v2: the first two columns name the row
        ''' (the first one alone when only one is given); the values are SQL text already.
        ''' </summary>
        Public Shared Function LIB_fncAddUpdateStatement(Table As String, Columns() As String, Values() As String) As String
            CheckPairs(Columns, Values)
            Dim Sets = Columns.Select(Function(c, i) c & " = " & Values(i))
            Dim Keys = Columns.Take(2).Select(Function(c, i) c & " = " & Values(i))
            Return String.Format("UPDATE {0} SET {1} WHERE {2}", Table, String.Join(", ", Sets), String.Join(" AND ", Keys))
        End Function

        ''' <summary>Column = 'value', or Column IS NULL for Nothing.</summary>
        Public Shared Function LIB_fncAddWhereCondition(Column As String, Value As Object) As String
            Dim Text As String = Sq(Value)
            Return If(Text = "NULL", Column & " IS NULL", Column & " = " & Text)
        End Function

        Public Shared Function fncAddSingleQuotes(Value As Object) As String
            Return Sq(Value)
        End Function

        Public Shared Function fncAddDateQuotes(Value As Date, Format As String) As String
            Return "'" & Value.ToString(Format, CultureInfo.InvariantCulture) & "'"
        End Function

        Private Shared Sub CheckPairs(Columns() As String, Values() As String)
            If Columns Is Nothing OrElse Values Is Nothing OrElse Columns.Length = 0 OrElse Columns.Length <> Values.Length Then
                Throw New ArgumentException("Columns and values must be given in pairs.")
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Turning values into SQL text. Quoted text doubles its single quotes; Nothing, DBNull, a NUL
    ''' character and Date.MinValue become NULL; dates are written yyyy-MM-dd HH:mm:ss.fff and
    ''' numbers with the invariant culture; True/False become 1/0.
    ''' </summary>
    <HideModuleName>
    Public Module SqlText
        Private Const DateFormat As String = "yyyy-MM-dd HH:mm:ss.fff"

        Private Function IsNull(Value As Object) As Boolean
            Return Value Is Nothing OrElse TypeOf Value Is DBNull OrElse
                   (TypeOf Value Is Char AndAlso DirectCast(Value, Char) = ChrW(0)) OrElse
                   (TypeOf Value Is Date AndAlso DirectCast(Value, Date) = Date.MinValue)
        End Function

        Private Function Quote(Text As String) As String
            Return "'" & Text.Replace("'", "''") & "'"
        End Function

        Private Function Plain(Value As Object) As String
            If TypeOf Value Is Boolean Then Return If(DirectCast(Value, Boolean), "1", "0")
            If TypeOf Value Is Date Then Return DirectCast(Value, Date).ToString(DateFormat, CultureInfo.InvariantCulture)
            If TypeOf Value Is [Enum] Then Return Convert.ToInt64(Value).ToString(CultureInfo.InvariantCulture)
            Return Convert.ToString(Value, CultureInfo.InvariantCulture)
        End Function

        ''' <summary>A value as quoted SQL text.</summary>
        Public Function Sq(Value As Object) As String
            If IsNull(Value) Then Return "NULL"
            Return Quote(Plain(Value))
        End Function

        ''' <summary>
        ''' Trimmed text cut to MaxLength (0: no limit). Quoted: 'text' (quotes doubled) or NULL.
        ''' Not quoted: the text as is, or Nothing.
        ''' </summary>
        Public Function DbStrop(Value As String, MaxLength As Integer, Quoted As Boolean) As String
            If Value Is Nothing Then Return If(Quoted, "NULL", Nothing)
            Dim Text As String = Value.Trim()
            If MaxLength > 0 AndAlso Text.Length > MaxLength Then Text = Text.Substring(0, MaxLength)
            Return If(Quoted, Quote(Text), Text)
        End Function

        ''' <summary>
        ''' Like DbStrop, keeping only letters, digits and the characters in AllowedChars; with no
        ''' AllowedChars (Nothing or "") the text is free and nothing is removed.
        ''' </summary>
        Public Function DbStropAlphaDash(Value As String, AllowedChars As String, Quoted As Boolean) As String
            If Value IsNot Nothing AndAlso Not String.IsNullOrEmpty(AllowedChars) Then
                Value = New String(Value.Where(Function(c) Char.IsLetterOrDigit(c) OrElse AllowedChars.IndexOf(c) >= 0).ToArray())
            End If
            Return DbStrop(Value, 0, Quoted)
        End Function

        Public Function DbDate(Value As Date, Format As String, Quoted As Boolean) As String
            If IsNull(Value) Then Return If(Quoted, "NULL", Nothing)
            Dim Text As String = Value.ToString(Format, CultureInfo.InvariantCulture)
            Return If(Quoted, Quote(Text), Text)
        End Function

        Public Function DbDate(Value As Date, Quoted As Boolean) As String
            Return DbDate(Value, DateFormat, Quoted)
        End Function

    End Module
End Namespace
