Imports System.IO
Imports System.Data.SqlClient
Imports System.Net.Mail
Imports System.Runtime.CompilerServices
Imports RenleTro
Imports RenleTro.CabineTRACK
Imports RenleTro.Data
Imports RenleTro.Logger

Namespace CabineTRACK_Host_App

''' <summary>
''' One row destined for the RFID export queue table. Fields mirror the table columns, and the
''' constructors fill the tag-derived ones from a CALVENEX96 value.
''' </summary>
Public Class RFIDExportRecord
    Public TransactionId As Integer = 0
    Public MfrCode As Short
    Public PlantCode As Short
    Public StationId As Short
    Public ShiftDate As DateTime
    Public Shift As Short
    Public SerialNumber As Integer
    Public TimeStamp As DateTime
    Public RecordType As String
    Public ReadLocation As String
    Public ItemNumber As String
    Public GroupId As String
    Public LocationCode As String
    Public DefectCode As String
    Public Flag1 As Boolean
    Public UserId As String
    Public SentDate As DateTime

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Shortcut for a record with only the time and tag: record type, read location, group,
    ''' location code and defect code all start as Nothing.
    ''' </summary>
    Public Sub New(ByVal TimeStamp As DateTime, ByVal TagId As CALVENEX.CALVENEX96)
        Me.New(TimeStamp, TagId, Nothing, Nothing, Nothing, Nothing, Nothing)
    End Sub

    Public Sub New(ByVal TimeStamp As DateTime,
                   ByVal TagId As CALVENEX.CALVENEX96,
                   ByVal RecordType As String,
                   ByVal ReadLocation As String,
                   ByVal GroupId As String,
                   ByVal LocationCode As String,
                   ByVal DefectCode As String)
        ' A missing tag gives zeros for every numeric tag field, 1900-01-01 as the shift date and
        ' an empty item number, so a row can still be built and inserted.
        If TagId IsNot Nothing Then
            Me.MfrCode = CALVENEX.GetMfgCode(TagId)
            Me.PlantCode = CALVENEX.GetPlantCode(TagId)
            Me.StationId = CALVENEX.GetStationId(TagId)
            Me.ShiftDate = CALVENEX.GetShiftDate(TagId)
            Me.Shift = CALVENEX.GetShift(TagId)
            Me.SerialNumber = CALVENEX.GetSerialNumber(TagId)
        Else
            Me.MfrCode = 0
            Me.PlantCode = 0
            Me.StationId = 0
            Me.ShiftDate = #01/01/1900#
            Me.Shift = 0
            Me.SerialNumber = 0
        End If

        Me.TimeStamp = TimeStamp
        Me.RecordType = RecordType
        Me.ReadLocation = ReadLocation
        Me.ItemNumber = If(TagId Is Nothing, "", CALVENEX.GetItemNumber(TagId))
        Me.GroupId = GroupId
        Me.LocationCode = LocationCode
        Me.DefectCode = DefectCode
        Me.Flag1 = False
        Me.UserId = Nothing
        ' Assigning Nothing to a DateTime yields DateTime.MinValue. InsertRFIDExportRecord
        ' overwrites it before any write.
        Me.SentDate = Nothing
    End Sub

    Public ReadOnly Property MfgCode As Short
        Get
            Return Me.MfrCode
        End Get
    End Property

    ''' <summary>
    ''' Code1 and Code2 are the names the insert uses for LocationCode and DefectCode.
    ''' </summary>
    Public ReadOnly Property Code1 As String
        Get
            Return Me.LocationCode
        End Get
    End Property

    Public ReadOnly Property Code2 As String
        Get
            Return Me.DefectCode
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return String.Format("TransactionId={0}, ItemNumber={1}, SerialNumber={2}, ShiftDate={3}, Shift={4}, LocationCode={5}, DefectCode={6}, UserId={7}, Flag1={8}, TimeStamp={9}",
                             TransactionId, ItemNumber, SerialNumber, ShiftDate, Shift, LocationCode, DefectCode, UserId, Flag1, TimeStamp)
    End Function
End Class

    Public Class DBManager2
        Inherits SqlConnectionManager

        ''' <summary>
        ''' One shared instance is created when the type is first used. The constructor is
        ''' protected, so callers obtain it through GetInstance.
        ''' </summary>
        Private Shared DbMgr As DBManager2 = New DBManager2()
        Private dbLoggingFlag As Boolean = False

        Private ReadOnly XmlDatabaseFilePath As String = Path.GetFullPath(Path.GetDirectoryName(Application.ExecutablePath) & "\\..\" & CabineTrack_Host_App.AppResources.DATABASE_FOLDER_NAME)


        Protected Sub New()
        End Sub

        Public Shared Function GetInstance() As DBManager2
            Return DbMgr
        End Function

        ' Returns TRUE if the record was successfully written, FALSE if not
        <MethodImpl(MethodImplOptions.Synchronized)>
        Public Overloads Function InsertRFIDExportRecord(ByVal RFIDExport As RFIDExportRecord) As Boolean
            ' The Synchronized attribute locks on the instance, so concurrent callers of the
            ' shared manager insert one at a time.
            If RFIDExport Is Nothing Then
                Return False
            End If

            ' Any SentDate the caller set is replaced with the moment of this attempt.
            RFIDExport.SentDate = DateTime.Now

            ' Old reads are only noted in a file, and the insert still goes ahead. TimeSpan.Days
            ' counts whole days: a read 30 days and 1 hour old is written out, while one 29 days
            ' and 23 hours old is not.
            If (DateTime.Now - RFIDExport.TimeStamp).Days >= 30 Then
                WriteNotification(RFIDExport)
            End If

            Dim bResult As Boolean = False
            Dim strSQL As String = Nothing

            Try
                ' The INSERT names no columns, so this array must keep exactly the table's column
                ' order and count.
                Dim values As String() = New String() {
                                         Sq(RFIDExport.MfrCode),
                                         Sq(RFIDExport.PlantCode),
                                         Sq(RFIDExport.StationId),
                                         ETSq(RFIDExport.ShiftDate, False),
                                         Sq(RFIDExport.Shift),
                                         Sq(RFIDExport.SerialNumber),
                                         ETSq(RFIDExport.TimeStamp, False),
                                         NSq(RFIDExport.RecordType, True),
                                         NSq(RFIDExport.ReadLocation, True),
                                         NSq(RFIDExport.ItemNumber, True),
                                         NSq(RFIDExport.GroupId, True),
                                         NSq(RFIDExport.Code1, True),
                                         NSq(RFIDExport.Code2, True),
                                         Sq(RFIDExport.Flag1),
                                         NSq(RFIDExport.UserId, True),
                                         ETSq(RFIDExport.SentDate, False)}
                strSQL = [String].Format("INSERT INTO [RFID_ExportQueue] VALUES ({0})", [String].Join(",", values))

                If CheckConnection() Then
                    ' The record counts as written only when exactly one row is reported affected.
                    ' If the connection is not initialized, bResult stays False and the SQL goes
                    ' to the fallback file.
                    bResult = ExecuteNonQuery(strSQL) = 1
                End If
            Catch ex As Exception
                Logger.LogMessage(LogLevel.Error, ModuleResources.INSERT_SQL_FAILED, ex)
            End Try

            If Not (bResult) Then
                ' strSQL is still Nothing only if building the values threw. In that case the
                ' record's ToString text is placed into the resource template so that something is
                ' still saved.
                If strSQL Is Nothing Then
                    strSQL = [String].Format(ModuleResources.RFID_EXPORT_RECORD_SQL, RFIDExport)
                End If
                WriteSQL(strSQL)
            End If

            Return bResult
        End Function

        ' Return whether the database connection initialized correctly or not
        Private Function CheckConnection() As Boolean
            ' The error is logged only when the previous check succeeded. Repeated failures
            ' therefore log once per drop of the connection, not on every insert.
            If Not (DbMgr.Initialized) Then
                If dbLoggingFlag Then
                    Logger.LogMessage(LogLevel.Error, ModuleResources.RFID_EXPORT_RECORD_NOT_SAVED)
                End If
                dbLoggingFlag = False
            Else
                dbLoggingFlag = True
            End If

            Return dbLoggingFlag
        End Function

        Private Sub WriteNotification(ByVal RFIDExport As RFIDExportRecord)
            WriteData2File(ModuleResources.EXPORT_QUEUE_RECORD, RFIDExport.ToString())
        End Sub

        Private Sub WriteSQL(ByVal sSQL As String)
            WriteData2File(ModuleResources.UNABLE_TO_SEND_SQL_STATEMENT, sSQL)
        End Sub

        Private Sub WriteData2File(ByVal sFileName As String, ByVal sData As String)
            Try
                If Not (Directory.Exists(XmlDatabaseFilePath)) Then
                    Directory.CreateDirectory(XmlDatabaseFilePath)
                End If

                ' The file name is concatenated directly onto the folder path, so any separator
                ' must come from one of the two strings.
                Dim sFilePath As String = XmlDatabaseFilePath & sFileName
                ' AppendText creates the file when it is absent and otherwise appends, so each
                ' call adds one line.
                Dim oFileStream As StreamWriter = File.AppendText(sFilePath)
                Try
                    oFileStream.WriteLine(sData)
                Finally
                    If (oFileStream IsNot Nothing) Then CType(oFileStream, IDisposable).Dispose()
                End Try

            Catch ex As Exception
                ' Failures are logged and swallowed, so WriteSQL and WriteNotification never throw
                ' back into the insert path.
                Logger.LogMessage(LogLevel.Error, [String].Format(ModuleResources.FILE_APPEND_ERROR, ex))
            End Try
        End Sub

    End Class

End Namespace
