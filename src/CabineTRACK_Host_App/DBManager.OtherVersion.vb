Imports System.Data.SqlClient
Imports System.IO
Imports System.Runtime.CompilerServices
Imports NorthernApex.CabineTRACK.AWC
Imports NorthernApex.CabineTRACK.Primewood
Imports NorthernApex.Data
Imports NorthernApex.Logger
Imports NorthernApex.Utility

Namespace CabineTRACK_Host_App
    ''' <summary>
    ''' Singleton data-access class built on SqlConnectionManager. Each public method checks the
    ''' connection before doing anything. Each is marked Synchronized, so calls on the shared
    ''' instance run one at a time.
    ''' </summary>
    Public Class DBManager
        Inherits SqlConnectionManager

        ''' <summary>
        ''' Holds the connection state seen on the previous check, so the debug message in
        ''' isSqlConnected is logged only when a connected state turns into a disconnected one.
        ''' </summary>
        Private dbconnected As Boolean = False

        ''' <summary>
        ''' Resolved once, when the instance is built, to a Logs folder under the application's
        ''' directory; all local log files go here.
        ''' </summary>
        Private ReadOnly log_dir As String = Path.GetFullPath(Path.Combine(My.Application.Info.DirectoryPath,
                                                                           "Logs"))

        ''' <summary>
        ''' Created when the type is initialized; with the constructor Protected, GetInstance is how
        ''' outside callers reach this object.
        ''' </summary>
        Private Shared instance As DBManager = New DBManager

        Protected Sub New()
            MyBase.New()

        End Sub

        ''' <summary>
        ''' Returns the same object on every call.
        ''' </summary>
        Public Shared Function GetInstance() As DBManager
            Return instance
        End Function

        ''' <summary>
        ''' A Synchronized instance method locks on Me, so on the single instance the public
        ''' database methods block one another.
        ''' </summary>
        <MethodImpl(MethodImplOptions.Synchronized)>
        Public Function GetStationList() As List(Of StationConfig)

            Dim stations As New List(Of StationConfig)

            ' When disconnected, an empty list comes back, the same result as a table with no
            ' stations.
            If Not isSqlConnected() Then Return stations

            Try

                Dim rdr As SqlDataReader = ExecuteReader(Me, "sp_Get_Stations")

                Try
                    Do While rdr.Read
                        Dim newstation As New StationConfig
                        ' The per-row Try means a row that throws is logged and skipped, and
                        ' reading continues with the next row.
                        Try
                            newstation.Name = NullStr(rdr("Name"), "Empty", True)
                            newstation.Description = NullStr(rdr("Description"), "", True)
                            newstation.IPAddress = NullStr(rdr("IPAddress"), "0.0.0.0", True)
                            newstation.StationAlias = NullStr(rdr("StationAlias"), Nothing, True)
                            stations.Add(newstation)
                        Catch ex As Exception
                            Logger.Log(LogLevel.Error, "Error reading Station data: {0}", ex)
                        End Try

                    Loop
                Catch ex As Exception
                    ' A failure in the read loop itself stops reading, but the stations already
                    ' added are still returned.
                    Logger.Log(LogLevel.Error, "Error reading Station data: {0}", ex)
                Finally
                    ' Closes the reader whether the loop finished or threw.
                    rdr.Close()
                End Try

            Catch ex As Exception
                ' Reached when the reader could not be obtained; no reader exists then, so the
                ' Finally above is not involved.
                Logger.Log(LogLevel.Error, "Error reading Station data: {0}", ex)
            End Try

            Return stations
        End Function

        <MethodImpl(MethodImplOptions.Synchronized)>
        Public Function LogEvent(Timestamp As DateTime, Level As String, Message As String) As Boolean

            If Not isSqlConnected() Then Return False

            Try

                ' Builds the procedure call as text, with the values in the order the procedure
                ' expects; single quotes in the message are doubled before EscStr is applied.
                Dim cmdStr As String = String.Format("sp_Insert_Event({0}, {1}, {2})",
                                                     EscStr(Timestamp),
                                                     EscStr(Level),
                                                     EscStr(Message.Replace("'", "''")))
                ' Counts as success only when exactly one affected row is reported; zero or
                ' several give False.
                Return ExecuteNonQuery(Me, cmdStr) = 1

            Catch ex As Exception
                Logger.Log(LogLevel.Error, "Error logging event data: {0}", ex)
            End Try

            Return False

        End Function

        <MethodImpl(MethodImplOptions.Synchronized)>
        Public Function UpdateStation(StnInfo As StationConfig) As Boolean

            If Not isSqlConnected() Then Return False

            Try

                ' Same procedure and argument order as insert_station, so updates and adds share
                ' one command shape.
                Dim cmdStr As String = String.Format("sp_Put_Station({0}, {1}, {2}, {3})",
                                                     EscStr(StnInfo.Name),
                                                     EscStr(StnInfo.Description),
                                                     EscStr(StnInfo.IPAddress),
                                                     EscStr(StnInfo.StationAlias))
                Return ExecuteNonQuery(Me, cmdStr) = 1

            Catch ex As Exception
                Logger.Log(LogLevel.Error, "Error updating Station data: {0}", ex)
            End Try

            Return False

        End Function

        <MethodImpl(MethodImplOptions.Synchronized)>
        Public Function AddStation(StnInfo As StationConfig, SeqNum As Integer) As Boolean

            If Not isSqlConnected() Then Return False
            ' The station write itself is done by insert_station, which logs its own failures.
            If Not insert_station(StnInfo) Then Return False

            Return True

        End Function

        <MethodImpl(MethodImplOptions.Synchronized)>
        Public Function DeleteStation(Name As String) As Boolean

            If Not isSqlConnected() Then Return False

            Try

                Dim cmdStr As String = String.Format("sp_Delete_Station({0})", EscStr(Name))
                ' False when no row matched the name, as well as on error.
                Return ExecuteNonQuery(Me, cmdStr) = 1

            Catch ex As Exception
                Logger.Log(LogLevel.Error, "Error deleting Station record: {0}", ex)
            End Try

            Return False

        End Function

        <MethodImpl(MethodImplOptions.Synchronized)>
        Public Function InsertTagObservation(TagObs As TagObservation) As Boolean

            'This SP takes many data elements. Code even for this is more compact than
            ' creating a SqlParameter object for each element.
            Dim rBool As Boolean = False
            ' Stays Nothing until the command text is built, which lets the fallback below choose
            ' between the SQL text and the object's ToString.
            Dim cmdStr As String = Nothing
            Try

                Dim pArray1 As String() = {EscStr(TagObs.Timestamp),
                                           EscStr(TagObs.EPC)}

                ' Yields Nothing when DecodedTag is not an AWC96 or is Nothing, which leads to the
                ' NULL branch.
                Dim awc96 As AWC96 = TryCast(TagObs.DecodedTag, AWC96)
                Dim pArray2 As String()

                If awc96 IsNot Nothing Then

                    ' Eleven decoded fields. PC, CID and Grade are converted with CUShort before
                    ' escaping, so a value outside the UShort range throws and ends in the Catch.
                    pArray2 = {EscStr(CUShort(awc96.RawPC)),
                               EscStr(CUShort(awc96.RawCID)),
                               EscStr(awc96.RawZone),
                               EscStr(CUShort(awc96.Grade)),
                               EscStr(awc96.Species),
                               EscStr(awc96.ToxicWasteCCA),
                               EscStr(awc96.HeartwoodPercentage),
                               EscStr(awc96.ProductionDate),
                               EscStr(awc96.Length),
                               EscStr(awc96.Width),
                               EscStr(awc96.Flags)}

                Else

                    ' An upper bound of 10 gives 11 slots, the same count as the AWC96 branch, so
                    ' the later groups keep their positions at 13 and 17.
                    ReDim pArray2(10)
                    For i As Integer = 0 To pArray2.Length - 1
                        pArray2(i) = "NULL"
                    Next

                End If

                Dim pArray3 As String() = {EscStr(TagObs.StationName),
                                           EscStr(TagObs.ReaderId),
                                           EscStr(TagObs.Antenna),
                                           EscStr(TagObs.IsFrontface)}

                Dim pArray4 As String() = {EscStr(TagObs.Location),
                                           EscStr(TagObs.UserId),
                                           EscStr(TagObs.LocationCode),
                                           EscStr(TagObs.DefectCode),
                                           EscStr(TagObs.Comment),
                                           EscStr(TagObs.ProviderBasedScrap),
                                           EscStr(TagObs.GroupId)}

                ' Starts empty; the four appends build 2 + 11 + 4 + 7 = 24 argument strings in
                ' procedure order.
                Dim psArray(-1) As String
                ArrayEx.Append(pArray1, psArray)    '2 params @ idx 0
                ArrayEx.Append(pArray2, psArray)    '11 params @ idx 2
                ArrayEx.Append(pArray3, psArray)    '4 params @ idx 13
                ArrayEx.Append(pArray4, psArray)    '7 params @ idx 17

                'Make into sql param string
                cmdStr = String.Format("sp_Put_TagObs({0})", String.Join(", ", psArray))

                ' The connection is checked only after the text is built, so a disconnected call
                ' still has the SQL text to write to the fallback log.
                If isSqlConnected() Then

                    rBool = ExecuteNonQuery(Me, cmdStr) = 1

                End If

            Catch ex As Exception
                Logger.Log(LogLevel.Error, "Error reading Station data: {0}", ex)
            End Try

            ' Any failure (disconnected, exception, or a row count other than 1) writes one line
            ' to the local Generic log, so the observation is kept somewhere.
            If rBool = False Then
                If cmdStr Is Nothing Then
                    cmdStr = "Fallback write of " & TagObs.ToString() & " ***"
                End If
                logGenericLine(cmdStr)
            End If

            Return rBool

        End Function

        ''' <summary>
        ''' Returns true if SQL Server is connected to host
        ''' </summary>
        Private Function isSqlConnected() As Boolean

            ' Checks the shared instance, which is Me, since only one instance exists.
            If Not instance.IsConnected Then
                If dbconnected Then
                    Logger.Log(LogLevel.Debug, "GetInstance() false, isSqlConnected")
                End If
                dbconnected = False
            Else
                dbconnected = True
            End If
            Return dbconnected

        End Function


#Region "Insert/Get/Update"

        Private Function insert_station(StnInfo As StationConfig) As Boolean

            Try

                Dim cmdStr As String = String.Format("sp_Put_Station({0}, {1}, {2}, {3})",
                                                     EscStr(StnInfo.Name),
                                                     EscStr(StnInfo.Description),
                                                     EscStr(StnInfo.IPAddress),
                                                     EscStr(StnInfo.StationAlias))

                ' Same one-row success rule as the other writes.
                Return ExecuteNonQuery(Me, cmdStr) = 1

            Catch ex As Exception
                Logger.Log(LogLevel.Error, "Error adding Station record: {0}", ex)
            End Try

            Return False

        End Function


#End Region

#Region "Local Logging"

        Private Sub logTagObservation(TagObs As TagObservation)
            ' Writes the observation's ToString to the TagObservations file.
            writeLogLine("TagObservations", TagObs.ToString())
        End Sub

        Private Sub logGenericLine(line As String)
            writeLogLine("Generic", line)
        End Sub

        Private Sub logSqlCommand(line As String)
            writeLogLine("SqlCommands", line)
        End Sub

        ''' <summary>
        ''' Appends a line to a per-prefix, per-day file named like Generic-MM.dd.yyyy.txt, so a new
        ''' file starts when the date changes.
        ''' </summary>
        Private Sub writeLogLine(prefix As String, line As String)

            Try

                ' Creates the Logs folder on first use, or again if it was removed.
                If Not Directory.Exists(log_dir) Then
                    Dim dirInfo As DirectoryInfo = Directory.CreateDirectory(log_dir)
                End If

                Dim logfile As String
                logfile = Path.Combine(log_dir, prefix & "-" & DateTime.Now.ToString("MM.dd.yyyy") & ".txt")
                ' Opens in append mode and closes after each line. With ASCII encoding, characters
                ' outside ASCII are written as question marks.
                Using sr As StreamWriter = New StreamWriter(logfile, True, System.Text.Encoding.ASCII)
                    sr.WriteLine(line)
                End Using

            Catch ex As Exception
                ' Errors are logged with the message only and never rethrown, so a failed local
                ' write cannot break InsertTagObservation.
                Logger.Log(LogLevel.Error, String.Format("Error writing to log file: {0}", ex.Message))
            End Try

        End Sub

#End Region


    End Class
End Namespace
