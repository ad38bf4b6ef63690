' Copies rows from tables read over an ODBC connection into same-named SQL Server tables on a
' background thread. It also deletes destination rows older than a configured number of days.
' ThreadMain sets the schedule: a copy every 300 seconds or on request through
' PerformDataSnapshotNow, a 30-second retry after a failed copy, and a purge every hour plus once
' at start. GetTableSnapshots opens both connections and hands each table to AppendTable, which
' reads every source row, inserts it into the destination with a load timestamp, then stamps the
' source row. One lock object serializes configuration changes, copies and purges.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports System.Threading
Imports RenleTro.Threading

Imports RenleTro.Logger

Namespace CabineTRACK_Host_App
''' <summary>
''' ThreadMain waits on the instance itself as a WaitHandle alongside the force event, so signalling
''' either one ends an idle wait early.
''' </summary>
Public Class DataSnapshotManager
   Inherits ThreadManager

#Region "DataSnapshotManager protected members"
   ''' <summary>
   ''' Guards the connection strings and the table list, and serializes copies and purges. Monitor
   ''' locks are reentrant, so the SyncLock in RemoveExpiredRecords, taken while ThreadMain already
   ''' holds this lock, does not block.
   ''' </summary>
   Protected mLockObject As New Object
   ''' <summary>
   ''' Manual-reset, so a request stays set until ThreadMain consumes it. It is reset before the
   ''' copy starts, so a request made during a copy causes one more copy on the next pass.
   ''' </summary>
   Protected mForceSnapshotEvent As New ManualResetEvent(False)
   Protected mSrcOdbcConnStr As String
   Protected mDstSqlConnStr As String
   ''' <summary>
   ''' Never Nothing once the constructor has run, since SetTableNames builds a new list even when
   ''' given Nothing.
   ''' </summary>
   Protected mTableNames As List(Of String)

   ''' <summary>
   ''' Due times compared with Now on each loop pass; a time already passed means the work is due.
   ''' </summary>
   Protected mNextCopyHostTableTime As Date
   Protected mNextRemoveExpiredHostRecordsTime As Date

   ''' <summary>
   ''' True only while GetTableSnapshots runs, and reset in its Finally. It is set before the lock
   ''' is taken, so it is also True while a copy waits for a purge or a configuration change to
   ''' finish.
   ''' </summary>
   Protected mCopyingTables As Boolean = False

   ''' <summary>
   ''' Seconds between timed copies, before the retry after a failed copy, and between purges.
   ''' </summary>
   Protected Const DataSnapshotHostToSqlPeriodSecs As Double = 300.0
   Protected Const DataSnapshotHostErrRetrySecs As Double = 30.0
   Protected Const RemoveExprdRecsFromSqlPeriodSecs As Double = 3600.0
#End Region

   Public Sub New(ByVal SrcOdbcConnStr As String, ByVal DstSqlConnStr As String, _
                  Optional ByVal InitTableNames As List(Of String) = Nothing)
      ' Goes through the same locked setters used later, so names passed here are upper-cased and
      ' deduplicated.
      Me.SetSqlConnectionStrings(SrcOdbcConnStr, DstSqlConnStr)
      Me.SetTableNames(InitTableNames)
   End Sub

#Region "DataSnapshotManager public properties"
   Public Overrides ReadOnly Property Name() As String
      Get
         Return "DataSnapshotManager"
      End Get
   End Property

   Public ReadOnly Property NextCopyHostTableTime() As Date
      Get
         Return mNextCopyHostTableTime
      End Get
   End Property

   Public ReadOnly Property CopyingTables() As Boolean
      Get
         Return mCopyingTables
      End Get
   End Property
#End Region

#Region "DataSnapshotManager public methods"
   Public Sub SetSqlConnectionStrings(ByVal SrcOdbcConnStr As String, ByVal DstSqlConnStr As String)
      SyncLock mLockObject
         mSrcOdbcConnStr = SrcOdbcConnStr
         mDstSqlConnStr = DstSqlConnStr
      End SyncLock
   End Sub

   Public Sub SetTableNames(ByVal TableNames As List(Of String))
      SyncLock mLockObject
         ' A new list replaces the old one. Each name is upper-cased before the duplicate check,
         ' so "abc" and "ABC" end up as one entry.
         mTableNames = New List(Of String)
         If TableNames IsNot Nothing Then
            For Each TableName In TableNames
               TableName = TableName.ToUpper
               If Not mTableNames.Contains(TableName) Then mTableNames.Add(TableName)
            Next
         End If
      End SyncLock
   End Sub

   Public Sub AddTable(ByVal TableName As String)
      SyncLock mLockObject
         ' Compares the name exactly as given, without the upper-casing SetTableNames applies, so
         ' a case variant of an existing name becomes a separate entry.
         If Not mTableNames.Contains(TableName) Then mTableNames.Add(TableName)
      End SyncLock
   End Sub

   Public Sub PerformDataSnapshotNow()
      ' Only signals the event. The worker's idle wait wakes at once, and the copy runs on its
      ' following pass.
      mForceSnapshotEvent.Set()
   End Sub

   Protected Overrides Sub ThreadMain()

      Logger(LogLevel.Info, "{0}.ThreadMain: entered", Me.Name)

      ' Each idle pass lasts at most 250 ms before the due times are checked again.
      Const LOOP_MS As Integer = 250
      Dim events() As WaitHandle = {Me, mForceSnapshotEvent}
      Dim terminated As Boolean = False

      ' The first timed copy comes 300 seconds after start and the first timed purge an hour
      ' after. The purge just below runs right away.
      mNextCopyHostTableTime = System.DateTime.Now.AddSeconds(DataSnapshotHostToSqlPeriodSecs)
      mNextRemoveExpiredHostRecordsTime = System.DateTime.Now.AddSeconds(RemoveExprdRecsFromSqlPeriodSecs)

      SyncLock mLockObject
         For Each TableName In mTableNames
            ' The cutoff is now minus the configured number of days, so with 30 days, rows stamped
            ' before this moment 30 days ago are deleted. Failures here do not move the purge due
            ' time.
            RemoveExpiredRecords(DateTime.Now.AddDays(-App.Configuration.DaysPriorToKeepHistoricalRecords), TableName)
         Next
      End SyncLock

      Do

         Try

            ' A zero timeout polls for the exit request without blocking, so exit is checked first
            ' on every pass.
            If ThreadManager.WaitForExit(Me, 0, False) Then

               terminated = True

            ElseIf mForceSnapshotEvent.WaitOne(0) OrElse _
                   (System.DateTime.Now - mNextCopyHostTableTime).TotalSeconds >= 0 Then

               ' Forced and timed copies share one schedule, so a forced copy also pushes the next
               ' timed copy 300 seconds out, or 30 seconds after a failure.
               mForceSnapshotEvent.Reset()
               If Me.GetTableSnapshots() Then
                  mNextCopyHostTableTime = System.DateTime.Now.AddSeconds(DataSnapshotHostToSqlPeriodSecs)
               Else
                  mNextCopyHostTableTime = System.DateTime.Now.AddSeconds(DataSnapshotHostErrRetrySecs)
               End If

            ElseIf (System.DateTime.Now - mNextRemoveExpiredHostRecordsTime).TotalSeconds >= 0 Then

               ' The purge runs only on passes where no copy is due. Its due time moves an hour
               ' ahead when any table succeeds; if every table fails, it stays past due and the
               ' purge repeats on the next pass.
               SyncLock mLockObject
                  For Each TableName In mTableNames
                     If RemoveExpiredRecords(DateTime.Now.AddDays(-App.Configuration.DaysPriorToKeepHistoricalRecords), TableName) Then
                        mNextRemoveExpiredHostRecordsTime = System.DateTime.Now.AddSeconds(RemoveExprdRecsFromSqlPeriodSecs)
                     End If
                  Next
               End SyncLock

            Else

               ' Returns early when the instance or the force event is signalled, otherwise after
               ' 250 ms.
               WaitHandle.WaitAny(events, LOOP_MS, True)

            End If

         Catch ex As Exception

            ' The exception is logged and the loop goes on; only the exit check ends it.
            Logger(LogLevel.Error, "{0}.ThreadMain: exception: ", Me.Name, ex)

         End Try

      Loop While Not terminated

      Logger(LogLevel.Info, "{0}.ThreadMain: exited", Me.Name)

   End Sub

   ''' <summary>
   ''' Returns True only when the DELETE ran. On any error it logs and falls through to the
   ''' function's default result, False. The cutoff goes into the statement text as an
   ''' invariant-culture literal.
   ''' </summary>
   Public Function RemoveExpiredRecords(ByVal ExpirationDate As DateTime, ByVal TableName As String) As Boolean

      Try

         SyncLock mLockObject

            ' Each call opens its own destination connection, so every table in a purge pass uses
            ' a fresh one.
            Using DstSqlConn = New SqlConnection(mDstSqlConnStr)
               Try

                  DstSqlConn.Open()
                  Dim Command As SqlCommand = DstSqlConn.CreateCommand
                  SetCommandText(Command, _
                                 String.Format("DELETE FROM {0} WHERE TimeStamp < '{1}'", _
                                               TableName, ExpirationDate.ToString("MM/dd/yyyy HH:mm:ss", Globalization.CultureInfo.InvariantCulture)))
                  Command.ExecuteNonQuery()

                  Return True

               Catch ex As Exception

                  Logger(LogLevel.Error, "{0}.RemoveExpiredRecords: {1}", Me.Name, ex)

               End Try
            End Using
         End SyncLock

      Catch ex As Exception

         Logger(LogLevel.Error, "{0}.RemoveExpiredRecords: {1}", Me.Name, ex)

      End Try

   End Function

   ''' <summary>
   ''' Returns False when either connection fails to open or when any table fails to copy. A failing
   ''' table does not stop the remaining tables from being tried.
   ''' </summary>
   Public Function GetTableSnapshots() As Boolean

      Me.mCopyingTables = True

      Try
         Dim failed As Integer = 0

         SyncLock mLockObject

            ' Both connections are opened here, but AppendTable closes both in its Finally. From
            ' the second table on, AppendTable reopens them itself because their state is Closed.
            Using SrcOdbcConn = New OdbcConnection(mSrcOdbcConnStr)
               Try

                  SrcOdbcConn.Open()

               Catch ex As Exception

                  Logger(LogLevel.Error, "{0}.GetTableSnapshots: {1}", Me.Name, ex)
                  Return False

               End Try

               Using DstSqlConn = New SqlConnection(mDstSqlConnStr)
                  Try

                     DstSqlConn.Open()

                  Catch ex As Exception

                     Logger(LogLevel.Error, "{0}.GetTableSnapshots: {1}", Me.Name, ex)
                     Return False

                  End Try
                  For Each TableName In mTableNames

                     If Not AppendTable(SrcOdbcConn, DstSqlConn, TableName) Then

                        failed += 1
                        Logger(LogLevel.Error, "{0}.GetTableSnapshots: CopyTableToSql returned FALSE for {1}", Me.Name, TableName)

                     End If

                  Next
               End Using
            End Using
         End SyncLock

         ' True only if no table reported failure. Rows skipped inside AppendTable do not count,
         ' because AppendTable still returns True.
         Return (failed = 0)

      Catch ex As Exception

         Logger(LogLevel.Error, "{0}.GetTableSnapshots: {1}", Me.Name, ex)
         Return False

      Finally
         Me.mCopyingTables = False
      End Try

   End Function

   Public Function AppendTable(ByVal Source As IDbConnection, ByVal Destination As IDbConnection, _
                               ByVal TableName As String) As Boolean
      ' Reads every column of the source table and writes to a destination table of the same name.
      ' The other overload also uses that name as the source table to stamp.
      Return AppendTable(Source, "SELECT * FROM " & TableName, Destination, TableName)
   End Function
   ''' <summary>
   ''' Opens closed connections, and closes both in its Finally on every exit, so callers looping
   ''' over tables rely on the reopen at the start.
   ''' </summary>
   Public Function AppendTable(ByVal Source As IDbConnection, ByVal SourceSql As String, _
                               ByVal Destination As IDbConnection, ByVal DstTableName As String) As Boolean
      Try

         If Source.State = ConnectionState.Closed Then Source.Open()
         If Destination.State = ConnectionState.Closed Then Destination.Open()

         Dim SrcCommand As IDbCommand = Source.CreateCommand
         SetCommandText(SrcCommand, SourceSql)

         Dim SrcReader As IDataReader = SrcCommand.ExecuteReader

         ' All rows are buffered before any insert, so the reader is closed before the same source
         ' connection runs the UPDATE statements.
         Dim rows As New List(Of RFIDP1Row)
         ' A read error is logged and fails the table, before any of its rows is inserted.
         Try
            While SrcReader.Read
               Dim row As New RFIDP1Row
               ' The source R1TIME column is carried in R1WH and written back as R1TIME.
               row.R1WH = ConvertToString(SrcReader("R1TIME"))
               row.R1RN11 = ConvertToString(SrcReader("R1SN11"))
               row.R1MR11 = ConvertToString(SrcReader("R1MSN11"))
               row.R1RESNum = ConvertToString(SrcReader("R1RESNUM"))

               row.R1QTY = ConvertToNullableInt32(SrcReader("QUANTITY"))
               row.R1ONLL = ConvertToNullableDouble(SrcReader("ONLL"))
               row.R1ONHL = ConvertToNullableDouble(SrcReader("ONHL"))

               row.R1CUST = ConvertToString(SrcReader("CUST"))
               row.R1JOB = ConvertToNullableInt32(SrcReader("JOB"))
               row.R1COMP = ConvertToString(SrcReader("COMP"))
               row.R1MODL = ConvertToString(SrcReader("MODL"))
               row.R1BTPN = ConvertToString(SrcReader("BTPN"))

               row.R1PNWD = ConvertToNullableDouble(SrcReader("PNWD"))
               row.R1PNLN = ConvertToNullableDouble(SrcReader("PNLN"))
               row.R1PNWA = ConvertToString(SrcReader("PNWA"))
               row.R1PNLA = ConvertToString(SrcReader("PNLA"))
               row.R1DRWD = ConvertToNullableDouble(SrcReader("DRWD"))
               row.R1DRLN = ConvertToNullableDouble(SrcReader("DRLN"))

               row.R1CRDT = ConvertToNullableInt32(SrcReader("CRDT"))
               row.R1CRTM = ConvertToNullableInt32(SrcReader("CRTM"))
               row.R1LDDT = ConvertToNullableInt32(SrcReader("LDDT"))
               row.R1LDTM = ConvertToNullableInt32(SrcReader("LDTM"))
               row.R1PRCD = ConvertToNullableInt32(SrcReader("PRCD"))

               rows.Add(row)

            End While
         Catch ex As Exception
            Logger(ex)
            Return False
         Finally
            SrcReader.Close()
         End Try

         Dim DstCommand As IDbCommand = Destination.CreateCommand()
         ' String columns go through parameters. Numeric columns are formatted straight into
         ' placeholders {1} to {11} as literals or NULL, and {12} is the timestamp shared by every
         ' row of this call.
         Dim DstSql As String = _
            "INSERT INTO {0} " & _
            "(R1TIME, R1SN11, R1MSN11, R1RESNum, CUST, ONLL, ONHL, COMP, MODL, BTPN, Quantity, " & _
            "PNWD, PNLN, PNWA, PNLA, DRWD, DRLN, CRDT, CRTM, LDDT, LDTM, TimeStamp) " & _
            "VALUES (@R1TIME,@R1SN11,@R1MSN11,@R1RESNum,@CUST,{1},{2},@COMP,@MODL,@BTPN,{3},{4},{5},@PNWA,@PNLA,{6},{7},{8},{9},{10},{11},'{12}')"

         ' Each copied source row is stamped with the load date and time (LDDT, LDTM).
         Dim SrcSql As String = "UPDATE {0} SET LDDT = {4}, LDTM = {5} WHERE R1TIME = {1} AND R1SN11 = {2} AND R1MSN11 = {3} AND R1RESNUM = {6}"
         Dim SrcUpdateCommand As IDbCommand = Source.CreateCommand()
         SrcUpdateCommand.Connection = Source
         DstCommand.Connection = Destination
         ' One timestamp for the whole table, so every row of this call gets the same TimeStamp
         ' and the same LDDT/LDTM stamp.
         Dim TS As DateTime = System.DateTime.Now

         ' Rows are taken from the front and removed after each attempt, success or failure. A
         ' failing row is logged and dropped rather than retried, and the method still returns
         ' True.
         While rows.Count > 0

            Try

               ' The command is reused, so the previous row's parameters must be cleared first.
               DstCommand.Parameters.Clear()
               AddStringParameter(DstCommand, "@R1TIME", rows(0).R1WH)
               AddStringParameter(DstCommand, "@R1SN11", rows(0).R1RN11)
               AddStringParameter(DstCommand, "@R1MSN11", rows(0).R1MR11)
               AddStringParameter(DstCommand, "@R1RESNum", rows(0).R1RESNum)
               AddStringParameter(DstCommand, "@CUST", rows(0).R1CUST)
               AddStringParameter(DstCommand, "@COMP", rows(0).R1COMP)
               AddStringParameter(DstCommand, "@MODL", rows(0).R1MODL)
               AddStringParameter(DstCommand, "@BTPN", rows(0).R1BTPN)
               AddStringParameter(DstCommand, "@PNWA", rows(0).R1PNWA)
               AddStringParameter(DstCommand, "@PNLA", rows(0).R1PNLA)

               ' LDDT and LDTM inserted here are the values read from the source, i.e. an earlier
               ' stamp or NULL, not this call's stamp.
               SetCommandText(DstCommand, _
                              String.Format(DstSql, _
                                            DstTableName, _
                                            ConvertToNullOrDouble(rows(0).R1ONLL), _
                                            ConvertToNullOrDouble(rows(0).R1ONHL), _
                                            ConvertToNullOrInt(rows(0).R1QTY), _
                                            ConvertToNullOrDouble(rows(0).R1PNWD), _
                                            ConvertToNullOrDouble(rows(0).R1PNLN), _
                                            ConvertToNullOrDouble(rows(0).R1DRWD), _
                                            ConvertToNullOrDouble(rows(0).R1DRLN), _
                                            ConvertToNullOrInt(rows(0).R1CRDT), _
                                            ConvertToNullOrInt(rows(0).R1CRTM), _
                                            ConvertToNullOrInt(rows(0).R1LDDT), _
                                            ConvertToNullOrInt(rows(0).R1LDTM), _
                                            TS.ToString("MM/dd/yyyy HH:mm:ss", Globalization.CultureInfo.InvariantCulture)))

               DstCommand.ExecuteNonQuery()

               ' The source row is stamped only after its insert succeeds. If the stamp fails, the
               ' row stays in the destination unstamped at the source.
               SetCommandText(SrcUpdateCommand, _
                              String.Format(SrcSql, _
                                            DstTableName, _
                                            ConvertToQuotedString(rows(0).R1WH), _
                                            ConvertToQuotedString(rows(0).R1RN11), _
                                            ConvertToQuotedString(rows(0).R1MR11), _
                                            CInt(Val(TS.ToString("yyyyMMdd"))), _
                                            CInt(Val(TS.ToString("HHmmss"))), _
                                            ConvertToQuotedString(rows(0).R1RESNum)))

               SrcUpdateCommand.ExecuteNonQuery()

            Catch ex As Exception

               Logger(ex)

            End Try

            rows.RemoveAt(0)

         End While

         Return True

      Catch ex As Exception

         ' Falls through to the function's default result, False.
         Logger(ex)

      Finally

         ' Also runs when the read loop returns False, so both connections are closed on every
         ' path.
         Call Destination.Close()
         Call Source.Close()

      End Try
   End Function

   Private Shared Sub AddStringParameter(ByVal Command As IDbCommand, ByVal ParamName As String, ByVal Value As String)
      Dim Param As IDbDataParameter = Command.CreateParameter()
      Param.ParameterName = ParamName
      Param.DbType = DbType.String
      ' Nothing is sent as DBNull, so the column receives NULL.
      Param.Value = If(Value Is Nothing, CType(DBNull.Value, Object), Value)
      Command.Parameters.Add(Param)
   End Sub

   ''' <summary>
   ''' Sets the statement the command runs; the commands are reused row after row, so each call
   ''' replaces the previous statement.
   ''' </summary>
   Private Shared Sub SetCommandText(ByVal Command As IDbCommand, ByVal CommandText As String)
      Command.CommandText = CommandText
   End Sub

   ''' <summary>
   ''' Source values: DBNull (or Nothing) gives Nothing.
   ''' </summary>
   Private Shared Function ConvertToString(ByVal Value As Object) As String
      If Value Is Nothing OrElse IsDBNull(Value) Then Return Nothing
      Return CStr(Value)
   End Function

   Private Shared Function ConvertToNullableInt32(ByVal Value As Object) As Integer?
      If Value Is Nothing OrElse IsDBNull(Value) Then Return Nothing
      ' CInt rounds a fractional value to the nearest even integer: 2.5 becomes 2 and 3.5 becomes
      ' 4.
      Return CInt(Value)
   End Function

   Private Shared Function ConvertToNullableDouble(ByVal Value As Object) As Double?
      If Value Is Nothing OrElse IsDBNull(Value) Then Return Nothing
      Return CDbl(Value)
   End Function

   ''' <summary>
   ''' Statement text for a number: NULL when there is no value, invariant culture otherwise.
   ''' </summary>
   Private Shared Function ConvertToNullOrInt(ByVal Value As Integer?) As String
      If Not Value.HasValue Then Return "NULL"
      Return Value.Value.ToString(Globalization.CultureInfo.InvariantCulture)
   End Function

   Private Shared Function ConvertToNullOrDouble(ByVal Value As Double?) As String
      If Not Value.HasValue Then Return "NULL"
      ' "R" keeps enough digits to round-trip the double. The invariant culture keeps a dot as
      ' decimal separator, so 2.5 is written as 2.5 under any locale.
      Return Value.Value.ToString("R", Globalization.CultureInfo.InvariantCulture)
   End Function

   ''' <summary>
   ''' Statement text for a string: NULL for Nothing, otherwise quoted with inner quotes doubled.
   ''' </summary>
   Private Shared Function ConvertToQuotedString(ByVal Value As String) As String
      If Value Is Nothing Then Return "NULL"
      ' Example: a'b becomes 'a''b'.
      Return "'" & Value.Replace("'", "''") & "'"
   End Function

   ''' <summary>
   ''' Holds one source row between the read and write phases. Nullable properties let source NULLs
   ''' reach the NULL literals and DBNull parameters.
   ''' </summary>
   Public Class RFIDP1Row
      Public Property R1WH As String
      Public Property R1RN11 As String
      Public Property R1MR11 As String
      Public Property R1RESNum As String
      Public Property R1ONLL As Double?
      Public Property R1ONHL As Double?
      Public Property R1CUST As String
      Public Property R1COMP As String
      Public Property R1MODL As String
      Public Property R1BTPN As String
      Public Property R1QTY As Integer?
      Public Property R1PNWD As Double?
      Public Property R1PNLN As Double?
      Public Property R1PNWA As String
      Public Property R1PNLA As String
      Public Property R1DRWD As Double?
      Public Property R1DRLN As Double?
      Public Property R1JOB As Integer?
      Public Property R1CRDT As Integer?
      Public Property R1CRTM As Integer?
      Public Property R1LDDT As Integer?
      Public Property R1LDTM As Integer?
      Public Property R1PRCD As Integer?
   End Class

#End Region

End Class
End Namespace
