Imports System.Data.SqlClient
Imports System.Runtime.CompilerServices
Imports RenleTro.CabineTRACK.CWS
Imports RenleTro.Data
Imports RenleTro.Logger
Imports RenleTro.Utility
Imports RenleTro.CabineTRACK.AWC

Namespace CabineTRACK_Host_App
''' <summary>
''' Keeps one shared SQL Server connection manager that reads and writes station configuration rows,
''' appends log events and records tag observations in a history table. Each public method locks the
''' instance, calls DataBaseOpen first, builds a SQL text command from converted and escaped values,
''' and counts exactly one affected row as success. Exceptions are caught and logged instead of
''' thrown, so callers see False or an empty list. Tag observations that fail to insert are also
''' appended to a daily file under the DB log folder, so the statement text is kept.
''' </summary>
Public Class DBManager
    Inherits SqlConnectionManager

#Region "Singleton Code"
    ''' <summary>
    ''' The constructor is Protected, so the shared Instance is the only copy. m_Connected starts
    ''' True so that the first failure to open is logged.
    ''' </summary>
    Protected Sub New()
        m_Connected = True
        m_DebugLogPath = IO.Path.Combine(Configuration.AppSettings(Of ApplicationFolderSettings).Current.LogFolder, "DB")
    End Sub
    ''' <summary>
    ''' Holds the last known open state. DataBaseOpen logs only when this changes from True to
    ''' False, so a database that stays down doesn't log on every call.
    ''' </summary>
    Private m_Connected As Boolean
    Private ReadOnly m_DebugLogPath As String

    ''' <summary>
    ''' Created eagerly when the class is first used, which is when the log folder setting in the
    ''' constructor is read.
    ''' </summary>
    Private Shared Instance As DBManager = New DBManager

    Public Shared Function GetInstance() As DBManager
        Return Instance
    End Function
#End Region

#Region "Stations"
    ''' <summary>
    ''' Synchronized locks on the instance, so the marked methods never run at the same time on the
    ''' shared connection.
    ''' </summary>
    <MethodImpl(MethodImplOptions.Synchronized)>
    Public Function GetAllStationConfigs() As List(Of StationConfig)
        ' Stays empty, not Nothing, when the database is closed or the query fails.
        Dim ret As New List(Of StationConfig)

        If DataBaseOpen() Then

            Try
                Dim Resultset As SqlDataReader = ExecReader(Me, "SELECT * FROM Stations;")

                Try
                    While Resultset.Read
                        Dim NewStn As New StationConfig
                        ' A row that can't be converted, such as a DBNull column that CStr
                        ' rejects, is logged and skipped, while later rows are still read.
                        Try
                            NewStn.Name = DbStropAlphaDash(CStr(Resultset("Name")), "-_ ", False)
                            NewStn.Description = DbStropAlphaDash(CStr(Resultset("Description")), "", False)
                            ' The Location column fills the IPAddress property, which is why dots
                            ' are among the allowed characters.
                            NewStn.IPAddress = DbStropAlphaDash(CStr(Resultset("Location")), ".-_ ", False)
                            NewStn.StationAlias = DbStropAlphaDash(CStr(Resultset("StationAlias")), Nothing, False)

                            ret.Add(NewStn)

                        Catch ex As Exception
                            Log(LogLevel.Error, "GetStationList: {0}", ex)
                            Continue While
                        End Try
                    End While

                Catch ex As Exception
                    Log(LogLevel.Error, "GetStationList: {0}", ex)
                Finally
                    ' Closing in Finally releases the reader even if Read throws, so the
                    ' connection is free for the next command.
                    Resultset.Close()
                End Try

            Catch ex As Exception
                Log(LogLevel.Error, "GetStationList: {0}", ex)
            End Try

        End If


        Return ret
    End Function
    <MethodImpl(MethodImplOptions.Synchronized)>
    Public Function LogEvent(ByVal Timestamp As Date, ByVal Level As String, ByVal Message As String) As Boolean

        If Not DataBaseOpen() Then Return False

        Try
            ' DbText doubles any single quotes in Level and Message so each value stays inside its
            ' quoted literal.
            Dim Cmd As String = String.Format("INSERT INTO LogEvents(Timestamp,Level,Message) VALUES('{0}','{1}','{2}');", _
                                               DbDate(Timestamp, "yyyy-MM-dd HH:mm:ss.fff", False),
                                               DbText(Level, 0),
                                               DbText(Message, 250))

            ' True only if exactly one row was inserted.
            Return ExecNonQuery(Me, Cmd) = 1

        Catch ex As Exception
            Log(LogLevel.Error, "LogEvent: {0}", ex)
        End Try

        Return False

    End Function
#End Region

#Region "Stations"
    <MethodImpl(MethodImplOptions.Synchronized)>
    Public Function UpdateStationConfig(ByVal StnConfig As StationConfig) As Boolean

        If Not DataBaseOpen() Then Return False

        Try
            ' The WHERE clause uses the new Name. A changed Name matches no row unless another
            ' station already has that name, and then zero rows are affected and False is
            ' returned.
            Dim Cmd As String = String.Format("UPDATE Stations SET Name='{0}',Description='{1}',Location='{2}',StationAlias='{3}' WHERE Name='{0}';",
                                              DbText(StnConfig.Name, 0),
                                              DbText(StnConfig.Description, 0),
                                              DbText(StnConfig.IPAddress, 0),
                                              DbText(StnConfig.StationAlias, 0))

            Return ExecNonQuery(Me, Cmd) = 1

        Catch ex As Exception
            Log(LogLevel.Error, "UpdateStation: {0}", ex)
        End Try

        Return False
    End Function
    <MethodImpl(MethodImplOptions.Synchronized)>
    Public Function AddStationConfig(ByVal StnConfig As StationConfig, ByVal SeqNum As Integer) As Boolean

        If Not DataBaseOpen() Then Return False

        ' InsertStation catches its own errors and returns False for any failure or for a row
        ' count other than one.
        If Not InsertStation(StnConfig) Then Return False

        Return True
    End Function
    <MethodImpl(MethodImplOptions.Synchronized)>
    Public Function DeleteStationConfig(ByVal Name As String) As Boolean

        If Not DataBaseOpen() Then Return False

        Try
            Dim Cmd As String = String.Format("DELETE FROM Stations WHERE Name={0};",
                                              DbStrop(Name, 0, True))

            ' A name that matches no row returns False, as does any count other than one.
            Return ExecNonQuery(Me, Cmd) = 1

        Catch ex As Exception
            Log(LogLevel.Error, "DeleteStation: {0}", ex)
        End Try

        Return False
    End Function
#End Region

#Region "Tag Observations"
    <MethodImpl(MethodImplOptions.Synchronized)>
    Public Function InsertTagObservation(ByVal TagObs As TagObservation) As Boolean
        Dim ret As Boolean = False
        Dim Cmd As String = Nothing

        Try

            Dim ObservationValues() As String = {
                                  DbDate(TagObs.Timestamp, "yyyy-MM-dd HH:mm:ss.fff", True),
                                  DbStrop(TagObs.TagId, 0, True)}

            Dim TagGeneric As AWC96 = TryCast(TagObs.Tag, AWC96)
            ' All values are built before the database is opened, so Cmd exists for the error file
            ' even when the connection is down.
            Dim TagValues(), ReaderValues(), AllValues() As String
            If TagGeneric IsNot Nothing Then
                TagValues = New String() {
                              CStr(TagGeneric.PC),
                              CStr(TagGeneric.CRC),
                              DbStrop(TagGeneric.EPC, 0, True),
                              CStr(TagGeneric.Header),
                              CStr(TagGeneric.ManagerNumber),
                              CStr(TagGeneric.ObjectClass),
                              CStr(TagGeneric.SerialNumber),
                              DbDate(TagGeneric.Encoded_Timestamp, "yyyy-MM-dd HH:mm:ss.fff", True),
                              CStr(TagGeneric.Checksum),
                              CStr(TagGeneric.Data_4),
                              CStr(TagGeneric.EPCPadding)
                                 }
            Else
                ' ReDim with an upper bound of 10 gives 11 elements, indexes 0 to 10. This matches
                ' the 11 AWC96 fields, so a non-AWC96 tag still supplies the same column count.
                ReDim TagValues(10)
                For ix = 0 To TagValues.Length - 1
                    TagValues(ix) = "NULL"
                Next
            End If
            ReaderValues = {
                          DbStrop(TagObs.StationName, 0, True),
                          CStr(TagObs.ReaderId),
                          CStr(TagObs.Antenna),
                          DbDate(TagObs.LocalTimestamp, True)
                        }
            Dim RunValues() As String = {
                          DbStrop(TagObs.RunNumber, 0, True),
                          DbStrop(TagObs.Warehouse, 0, True)
                        }

            ' Starts from an empty array and appends each group in order. Changing this order
            ' shifts values into the wrong columns.
            AllValues = New String(-1) {}
            ArrayEx.Append(ObservationValues, AllValues)
            ArrayEx.Append(TagValues, AllValues)
            ArrayEx.Append(ReaderValues, AllValues)
            ArrayEx.Append(RunValues, AllValues)
            Cmd = String.Format("INSERT INTO [TagHistory] VALUES({0})",
                                         String.Join(",", AllValues))

            ' If the database can't be opened, ret stays False and the built command goes to the
            ' error file.
            If DataBaseOpen() Then
                ret = ExecNonQuery(Me, Cmd) = 1
            End If

        Catch ex As Exception
            Log(LogLevel.Error, "InsertTagObservation: {0}", ex)
        End Try

        If Not ret Then
            ' Cmd is still Nothing only if an exception was thrown before the command was built.
            ' The observation's text is then wrapped in a SQL comment so the file still reads as
            ' SQL.
            If Cmd Is Nothing Then
                Cmd = "/* " & TagObs.ToString() & " */"
            End If
            LogError(Cmd)
        End If

        Return ret
    End Function
#End Region

#Region "Database Helpers"
    ''' <summary>
    ''' Has no lock of its own. AddStationConfig calls it after opening the database, inside its own
    ''' synchronized call.
    ''' </summary>
    Private Function InsertStation(ByVal StnConfig As StationConfig) As Boolean
        Try
            Dim Cmd As String = String.Format("INSERT INTO Stations(Name,Description,Location,StationAlias) VALUES('{0}','{1}','{2}','{3}');",
                                              DbText(StnConfig.Name, 0),
                                              DbText(StnConfig.Description, 0),
                                              DbText(StnConfig.IPAddress, 0),
                                              DbText(StnConfig.StationAlias, 0))

            Return ExecNonQuery(Me, Cmd) = 1

        Catch ex As Exception
            Log(LogLevel.Error, "InsertStation: {0}", ex)
        End Try

        Return False
    End Function
    ''' <summary>
    ''' Runs the value through DbStrop, then doubles single quotes: O'Neil becomes O''Neil. A
    ''' Nothing result is returned as is, and String.Format renders it as empty text.
    ''' </summary>
    Private Function DbText(ByVal Value As String, ByVal MaxLength As Integer) As String
        Dim Text As String = DbStrop(Value, MaxLength, False)
        If Text Is Nothing Then Return Text
        Return Text.Replace("'", "''")
    End Function
    Private Function DataBaseOpen() As Boolean
        ' Instance is this same object, so this opens the connection that Me uses.
        If Not Instance.Open() Then
            If m_Connected Then
                Log(LogLevel.Error, "Unable to open the database connection.")
            End If
            m_Connected = False
        Else
            m_Connected = True
        End If
        Return m_Connected
    End Function
#End Region

#Region "Stations Error Methods"
    ''' <summary>
    ''' Overload used by InsertTagObservation, and its entries go to files named with the
    ''' InsertStation prefix.
    ''' </summary>
    Private Sub LogError(ByVal Command As String)
        LogError("InsertStation", Command)
    End Sub
    Private Sub LogError(ByVal LogName As String, ByVal Text As String)
        Try

            If Not IO.Directory.Exists(m_DebugLogPath) Then IO.Directory.CreateDirectory(m_DebugLogPath)
            ' One file per log name per day, in the form LogName_yyyyMMdd.log, opened for
            ' appending.
            Dim FName As String = IO.Path.Combine(m_DebugLogPath, LogName & "_" & DateTime.Now.ToString("yyyyMMdd") & ".log")
            Using sw As New IO.StreamWriter(FName, True, System.Text.Encoding.Default)
                sw.WriteLine(Text)
            End Using

        Catch ex As Exception
            ' A failure to write the file is only logged and never reaches the caller of the
            ' insert.
            Log(LogLevel.Error, String.Format("Error attempting to log database error at location: '{0}'", ex.ToString))
        End Try
    End Sub
#End Region

End Class
End Namespace
