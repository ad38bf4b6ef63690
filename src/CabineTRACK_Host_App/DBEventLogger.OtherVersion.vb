' Sends log messages to the database through the DBManager held by g_cnfg. A non-blocking lock and
' a busy counter make sure only one database write is in progress at a time. A call that finds the
' lock taken, or that re-enters while a write is running, is dropped and returns False instead of
' waiting or recursing.
Imports System.Threading

Imports RenleTro

Namespace CabineTRACK_Host_App
Public Class DBEventLogger
    Inherits Logger.Logger

    Private mLockObject As Object
    ''' <summary>
    ''' Counts the database writes in progress, which is 0 or 1. It is read and changed only while
    ''' mLockObject is held.
    ''' </summary>
    Private mBusyFlag As Integer


    Public Sub New()
        MyBase.New(LOG_LEVEL_WARN)
        mLockObject = New Object()
        mBusyFlag = 0
    End Sub

    Public Sub New(AltLogger As Logger.Logger)
        MyBase.New(AltLogger)
        mLockObject = New Object()
        mBusyFlag = 0
    End Sub

    Public Sub New(LogLevel As Logger.LogLevel)
        MyBase.New(LogLevel)
        mLockObject = New Object()
        mBusyFlag = 0
    End Sub

    Public Sub New(LogLevel As Logger.LogLevel, AltLogger As Logger.Logger)
        MyBase.New(LogLevel, AltLogger)
        mLockObject = New Object()
        mBusyFlag = 0
    End Sub

    Protected Overrides Function LogMessage(Timestamp As Date, Level As Logger.LogLevel, Fmt As String, ParamArray Params() As Object) As Boolean
        Dim Result = False
        'Log to DB
        If (Monitor.TryEnter(mLockObject)) Then
            ' Monitor locks can be re-entered by the same thread, so a nested call from inside
            ' LogEventToDB passes TryEnter. This check is what stops that nested call.
            If (mBusyFlag = 0) Then
                mBusyFlag += 1
                Try
                    'Grab DBManager reference.
                    Dim DbMgr As DBManager = g_cnfg.DBManager
                    If (Not DbMgr Is Nothing) Then
                        'Check if OK to interact.
                        If DbMgr.IsOK() Then
                            'Log the message.
                            Result = DbMgr.LogEventToDB(Timestamp, Level.ToString(), String.Format(Fmt, Params))
                        End If
                    End If

                Catch ex As Exception
                    'Don't recurse.
                End Try
                ' This sits after the Try/Catch, so a failed write still resets the counter and
                ' later messages are not blocked for good.
                mBusyFlag -= 1
            End If

            Monitor.Exit(mLockObject)
        End If

        ' The result is False when another thread held the lock, when a write was already running,
        ' when there was no usable DBManager, or when the write threw.
        Return Result
    End Function
End Class
End Namespace
