' Copies a set of SQL tables from a source database to a destination on a background thread, using
' DBManager.CopyAndClearSqlTable. ThreadMain polls the exit and force-snapshot events. It runs
' GetTableSnapshots when a snapshot is forced or when the scheduled time has passed, then
' schedules the next run 300 s later if every table copied or 30 s later after any failure. The
' connection strings and the table list are guarded by the same lock that is held for a whole copy
' pass, so changing them waits until a running copy has finished.
Imports System.Data.SqlClient
Imports System.Threading

Imports RenleTro
Imports RenleTro.Threading
Imports RenleTro.Utilities.Collections

Namespace CabineTRACK_Host_App
Public Class DataSnapshotManager
    Inherits ThreadManager

    ''' <summary>
    ''' Guards mSrcSqlConnStr, mDstSqlConnStr and mTableNames. GetTableSnapshots holds it for the
    ''' entire copy pass.
    ''' </summary>
    Protected mLockObject As Object = New Object()
    ''' <summary>
    ''' Manual reset, so a request stays signaled until ThreadMain clears it.
    ''' </summary>
    Protected mForceSnapshotEvent As New ManualResetEvent(False)

    Protected mSrcSqlConnStr As String
    Protected mDstSqlConnStr As String
    Protected mTableNames As List(Of String)
    Protected mNextCopyHostTableTime As DateTime
    ''' <summary>
    ''' Set only while GetTableSnapshots runs. Its Finally block clears it.
    ''' </summary>
    Protected mCopyingTables As Boolean = False


#Region "   C-TOR"
    Public Sub New(SrcSqlConnStr As String, DstSqlConnStr As String, Optional InitTableNames As List(Of String) = Nothing)
        Call MyBase.New()
        Call SetSqlConnectionStrings(SrcSqlConnStr, DstSqlConnStr)
        Call SetTableNames(InitTableNames)
    End Sub
#End Region

#Region "   PUBLIC OVERRIDES"
    Public Overrides ReadOnly Property Name As String
        Get
            Return My.Resources.DATA_SNAPSHOT_THREAD_NAME
        End Get
    End Property


    Public ReadOnly Property NextCopyHostTableTime As DateTime
        Get
            Return mNextCopyHostTableTime
        End Get
    End Property

    Public ReadOnly Property CopyingTables As Boolean
        Get
            Return mCopyingTables
        End Get
    End Property

    Public Sub SetSqlConnectionStrings(SrcSqlConnStr As String, DstSqlConnStr As String)
        SyncLock mLockObject
            mSrcSqlConnStr = SrcSqlConnStr
            mDstSqlConnStr = DstSqlConnStr
        End SyncLock
    End Sub

    ''' <summary>
    ''' Replaces the whole list. Passing Nothing leaves an empty list, so later passes copy nothing.
    ''' Names are upper-cased before the duplicate check, so "Orders" and "ORDERS" become one entry.
    ''' </summary>
    Public Sub SetTableNames(TableNames As List(Of String))
        SyncLock mLockObject
            mTableNames = New List(Of String)

            If (Not TableNames Is Nothing) Then
                For Each TableName As String In TableNames
                    TableName = TableName.ToUpper()
                    If (Not mTableNames.Contains(TableName)) Then
                        mTableNames.Add(TableName)
                    End If
                Next
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' The name is stored and compared exactly as given, without upper-casing. The constructor's
    ''' call to SetTableNames ensures mTableNames is never Nothing here.
    ''' </summary>
    Public Sub AddTable(TableName As String)
        SyncLock mLockObject
            If (Not mTableNames.Contains(TableName)) Then
                mTableNames.Add(TableName)
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' This only signals the event. The copy itself runs on the worker thread during a later loop
    ''' pass.
    ''' </summary>
    Public Sub PerformDataSnapshotNow()
        mForceSnapshotEvent.Set()
    End Sub

    Protected Overrides Sub ThreadMain()
        LogMessage(LOG_LEVEL_INFO, "Thread starting")

        Dim EventArray() As WaitHandle = { _
            ExitThreadEvent, _
            mForceSnapshotEvent}

        Dim ExitLoop As Boolean = False
        Dim WaitResult As Integer

        ' The first snapshot is due about 10 s after the thread starts.
        Me.mNextCopyHostTableTime = DateTime.Now.AddSeconds(10.0)

        Do
            Try
                'Determine how long to sleep for.
                If (ExitThreadEvent.WaitOne(10, True)) Then
                    ExitLoop = True
                ElseIf (mForceSnapshotEvent.WaitOne(10, True) OrElse DateTime.Now >= mNextCopyHostTableTime) Then
                    ' The event is cleared before copying, so a request that arrives during the
                    ' copy starts one more pass afterwards.
                    mForceSnapshotEvent.Reset()
                    If (Me.GetTableSnapshots()) Then
                        ' For example, a fully successful pass at 12:00:00 schedules the next one
                        ' for 12:05:00. A pass with any failure at 12:00:00 retries at 12:00:30.
                        mNextCopyHostTableTime = DateTime.Now.AddSeconds(300.0)
                    Else
                        mNextCopyHostTableTime = DateTime.Now.AddSeconds(30.0)
                    End If
                Else
                    ' Idles for up to 100 ms and wakes early if either event is signaled. The loop
                    ' then re-checks both events.
                    WaitResult = WaitHandle.WaitAny(EventArray, 100, False)

                End If
            Catch ex As Exception
                ' The exception is logged and the loop keeps running, so a single failure does not
                ' stop the thread.
                LogMessage(LOG_LEVEL_ERR, My.Resources.GENERIC_THREAD_EXCEPTION, ex)
            End Try
        Loop Until (ExitLoop = True)

        LogMessage(LOG_LEVEL_INFO, "Thread exiting")

    End Sub

#End Region

#Region "   SNAPSHOT METHODS"
    ''' <summary>
    ''' Result counts the tables that failed to copy. Failing to open either connection returns
    ''' False before any table is copied.
    ''' </summary>
    Public Function GetTableSnapshots() As Boolean
        Dim Result As Integer = 0
        mCopyingTables = True
        Try
            SyncLock mLockObject
                Using SrcSqlConn As SqlConnection = New SqlConnection(mSrcSqlConnStr), _
                      DstSqlConn As SqlConnection = New SqlConnection(mDstSqlConnStr)

                    Try
                        SrcSqlConn.Open()
                    Catch ex As Exception
                        LogMessage(LOG_LEVEL_ERR, My.Resources.FAILED_TO_CONNECT_TO_SQL_DB, ex)
                        Return False
                    End Try

                    Try
                        DstSqlConn.Open()
                    Catch ex As Exception
                        LogMessage(LOG_LEVEL_ERR, My.Resources.FAILED_TO_CONNECT_TO_SQL_DB, ex)
                        Return False
                    End Try
                    ' A failed table is logged and counted, and the remaining tables are still
                    ' copied.
                    For Each TableName As String In mTableNames
                        If (Not DBManager.CopyAndClearSqlTable(SrcSqlConn, DstSqlConn, TableName)) Then
                            Result += 1
                            LogMessage(LOG_LEVEL_WARN, My.Resources.FAILED_TO_COPY_TABLE, TableName)
                        End If
                    Next
                End Using
            End SyncLock

            ' For example, 2 failures out of 5 tables give Result = 2, so the function returns
            ' False and the next attempt comes 30 s later.
            Return (Result = 0)
        Catch ex As Exception
            LogMessage(LOG_LEVEL_ERR, My.Resources.FAILED_TO_CREATE_DATABASE_SNAPSHOT, ex)
            Return False
        Finally
            mCopyingTables = False
        End Try

    End Function

#End Region

End Class
End Namespace
