' Sends formatted log messages from the base Logger into the database through the DBManager
' singleton's LogEvent. A non-blocking lock on DBSync and the LogInProgress counter together make
' any call that arrives while another write is underway skip the database and report success. The
' parameterless constructor passes LogLevel.WARN to the base.
Imports System.Threading
Imports RenleTro.Logger

Namespace CabineTRACK_Host_App
Public Class DBEventLogger
    Inherits Logger

    Dim DBSync As New Object
    Dim LogInProgress As Integer

    Public Sub New()
        MyBase.New(LogLevel.WARN)
    End Sub

    Public Sub New(ByVal AltLogger As Logger)
        MyBase.New(AltLogger)
    End Sub

    Public Sub New(ByVal LogLevel As LogLevel)
        MyBase.New(LogLevel)
    End Sub

    Public Sub New(ByVal LogLevel As LogLevel, ByVal AltLogger As Logger)
        MyBase.New(LogLevel, AltLogger)
    End Sub

    Protected Overrides Function LogMessage(Timestamp As Date, Level As LogLevel, Fmt As String, ParamArray Params() As Object) As Boolean
        Dim Result As Boolean = True
        ' TryEnter does not wait, so a call from another thread while the lock is held returns
        ' True without writing anything.
        If Monitor.TryEnter(DBSync) Then
            ' Monitor lets the owning thread enter again, so this counter is what keeps a nested
            ' call on the same thread from writing a second time.
            If LogInProgress = 0 Then
                LogInProgress += 1

                Try
                    Dim DB As DBManager = DBManager.GetInstance()
                    If DB IsNot Nothing Then
#If DEBUG Then
                        Debug.Print("DBEventLogger.LogMessage: Writing event to database...")
#End If
                        If DB.IsOpen Then
                            ' Result turns False only when LogEvent returns False, because a
                            ' closed or unavailable database leaves it True.
                            Result = DB.LogEvent(Timestamp, Level.ToString(), String.Format(Fmt, Params))
                        Else
#If DEBUG Then
                            Debug.Print("DBEventLogger.LogMessage: Database is closed.")
#End If
                        End If
                    Else
#If DEBUG Then
                        Debug.Print("DBEventLogger.LogMessage: DBManager instance is unavailable.")
#End If
                    End If
                Catch ex As Exception
                    LogException(ex)
                End Try

                LogInProgress -= 1

            End If

            Monitor.Exit(DBSync)
        End If

        Return Result
    End Function

End Class
End Namespace
