Imports System.Runtime.CompilerServices
Imports RenleTro.Logger
Imports RenleTro.CabineTRACK.CWS
Imports RenleTro.CabineTRACK.AWC
Imports RenleTro.RFID.EPCglobal

Namespace CabineTRACK_Host_App

Public Class DBManager2
    Inherits RenleTro.Data.ODBCConnectionManager

#Region "Declarations"

    ''' <summary>
    ''' Set to True whenever ConAlreadyInitialized finds the shared manager not yet initialized. The
    ''' next successful check then logs one message and clears the flag, so that message appears
    ''' once for each change from uninitialized to initialized.
    ''' </summary>
    Private poDBLog_Enabled As Boolean = False
    ''' <summary>
    ''' Fixed when the instance is constructed. WriteDBLog creates this folder on first use rather
    ''' than here.
    ''' </summary>
    Private ReadOnly psDBLogFolder As String = System.IO.Path.Combine(Global.App.Singletons.ConnectionStrings.GetLocalDataPath(), "DbLogs")
    ''' <summary>
    ''' Created when the type is first initialized and returned by every GetInstance call. The
    ''' protected constructor leaves GetInstance as the entry point, except for derived classes.
    ''' </summary>
    Private Shared moDBManagerInstance As New DBManager2

    ' Tables of the export database and their columns.
    Private Const RFID_EXPORTS_VIEW As String = "RFIDExports"
    Private Const RUN_VERIFICATION_VIEW As String = "RunVerification"
    Private Const COL_WAREHOUSE As String = "Warehouse"
    Private Const COL_RUN_NUMBER As String = "RunNumber"
    Private Const COL_ITEM_NUMBER As String = "ItemNumber"
    Private Const COL_TAG_ID As String = "TagId"
    Private Const COL_DATE As String = "ExportDate"
    Private Const COL_TIME As String = "ExportTime"
    Private Const COL_STATUS_TYPE As String = "StatusType"
    Private Const COL_R2RSN As String = "R2RSN"
    Private Const COL_CREATE_DATE As String = "CreateDate"
    Private Const COL_CREATE_TIME As String = "CreateTime"
    Private Const COL_RUN_QTY As String = "RunQty"
    Private Const COL_NUMBER_GOOD As String = "NumberGood"
    Private Const COL_NUMBER_BAD As String = "NumberBad"
    Private Const COL_CREATE_USER As String = "CreateUser"

#End Region

#Region "Constructors"

    Protected Sub New()
        ' The base ODBC manager receives the export connection string from application settings.
        MyBase.New(My.Settings.RFIDExportSqlConnectionString)
    End Sub

#End Region

#Region "Public Shared Methods"

    Public Shared Function GetInstance() As DBManager2
        Return moDBManagerInstance
    End Function

#End Region

#Region "Public Methods"

    'Purpose:   Inserts a new record in table RFIDExports.
    ''' <summary>
    ''' Inserts a new record in table RFIDExports.
    ''' </summary>
    <MethodImpl(MethodImplOptions.Synchronized)> _
    Public Overloads Function InsertTagObservation(ByVal RFIDExport As RFIDExportRecord) As Boolean
        ' Returns False for a null record and writes nothing to the DB log files.
        If RFIDExport Is Nothing Then Return False

        ' TimeSpan.Days truncates, so a record 29 days and 23 hours old gives 29 and is not
        ' flagged. A future timestamp gives a negative value. A flagged record is still inserted
        ' after the warning is written.
        If Date.Now.Subtract(RFIDExport.TimeStamp).Days >= 30 Then
            LogRFIDExportWarning(RFIDExport)
        End If

        Dim bInserted As Boolean = False
        Dim sStatement As String = Nothing

        Try

            ' The position of each value must match its column in the list passed at the next
            ' step. The timestamp is split into a date column and a 24-hour time column, so
            ' 3:05:09 PM becomes '15:05:09'.
            Dim sValues() As String = _
                    {fncAddSingleQuotes(RFIDExport.Warehouse), _
                     fncAddSingleQuotes(RFIDExport.RunNumber), _
                     fncAddSingleQuotes(RFIDExport.ItemNumber), _
                     fncAddSingleQuotes(RFIDExport.TagId), _
                     fncAddDateQuotes(RFIDExport.TimeStamp, "MM/dd/yyyy"), _
                     fncAddDateQuotes(RFIDExport.TimeStamp, "HH:mm:ss"), _
                     fncAddSingleQuotes(RFIDExport.StatusType), _
                     fncAddSingleQuotes(RFIDExport.R2RSN)}


            sStatement = LIB_fncAddInsertStatement(RFID_EXPORTS_VIEW, _
                                                   {COL_WAREHOUSE, COL_RUN_NUMBER, COL_ITEM_NUMBER, COL_TAG_ID, _
                                                    COL_DATE, COL_TIME, COL_STATUS_TYPE, COL_R2RSN}, sValues)

            ' When the connection manager is not initialized, nothing is executed and no exception
            ' is raised. The method then falls through as a failure and logs the built statement.
            If ConAlreadyInitialized() Then
                ' Only RECORD_ADDED counts as success. Any other status returned by the
                ' conditional insert is treated as a failure.
                If NonQuery_CONDITIONAL_INSERT(sStatement) = RecordStateChangeStatus.RECORD_ADDED Then
                    bInserted = True
                End If
            End If

        Catch Except As Exception
            Logger.NALog.LogMessage(LogLevel.ERR, "Error during Insert RFIDExports Record", Except)
        End Try

        If bInserted = False Then
            ' If an exception happened before the statement was built, the record's ToString text
            ' is logged instead. That way the failure file still identifies the data.
            If sStatement Is Nothing Then sStatement = String.Format("Failed to Insert Record: {0}", RFIDExport)
            LogDBFailure(sStatement)
        End If

        Return bInserted

    End Function

    'Purpose:   Inserts a new record in the RunVerification table.
    <MethodImpl(MethodImplOptions.Synchronized)> _
    Public Overloads Function InsertRunVerification(ByVal RunVer As RenleTro.CabineTRACK.CWS.RunVerification) As Boolean
        If RunVer Is Nothing Then Return False

        Dim bInserted As Boolean = False
        Dim sState As String = Nothing

        Try
            ' RunQty, NumberGood and NumberBad go in without quotes, so they appear in the
            ' statement as numeric literals. Their order must match the column list below.
            Dim sValues() As String = _
                    {fncAddSingleQuotes(RunVer.Warehouse), _
                     fncAddSingleQuotes(RunVer.RunNumber), _
                     fncAddDateQuotes(RunVer.CreateDate, "MM/dd/yyyy"), _
                     fncAddDateQuotes(RunVer.CreateDate, "HH:mm:ss"), _
                     RunVer.RunQty, RunVer.NumberGood, RunVer.NumberBad, fncAddSingleQuotes(RunVer.CreateUser)}


            sState = LIB_fncAddInsertStatement(RUN_VERIFICATION_VIEW, _
                                               {COL_WAREHOUSE, COL_RUN_NUMBER, COL_CREATE_DATE, COL_CREATE_TIME, _
                                                COL_RUN_QTY, COL_NUMBER_GOOD, COL_NUMBER_BAD, COL_CREATE_USER}, sValues)

            If ConAlreadyInitialized() Then
                If NonQuery_CONDITIONAL_INSERT(sState) = RecordStateChangeStatus.RECORD_ADDED Then
                    bInserted = True
                End If
            End If

        Catch Except As Exception
            Logger.NALog.LogMessage(LogLevel.ERR, "Error during Insert Run Verification Record", Except)
        End Try

        If bInserted = False Then
            If sState Is Nothing Then sState = String.Format("Failed to Insert Record: {0}", RunVer)
            LogDBFailure(sState)
        End If

        Return bInserted
    End Function

    'Purpose:   Updates Run Verification Record
    <MethodImpl(MethodImplOptions.Synchronized)> _
    Public Overloads Function UpdateRunVerification(ByVal RunVer As RunVerification) As Boolean
        If RunVer Is Nothing Then Return False

        Dim bSuccess As Boolean = False
        Dim sUpdate As String = Nothing

        Try
            ' Uses the same column and value order as InsertRunVerification, so the two methods
            ' stay in step if a column is added.
            sUpdate = LIB_fncAddUpdateStatement(RUN_VERIFICATION_VIEW, _
                      {COL_WAREHOUSE, COL_RUN_NUMBER, COL_CREATE_DATE, COL_CREATE_TIME, _
                       COL_RUN_QTY, COL_NUMBER_GOOD, COL_NUMBER_BAD, COL_CREATE_USER}, _
                      {fncAddSingleQuotes(RunVer.Warehouse), fncAddSingleQuotes(RunVer.RunNumber), fncAddDateQuotes(RunVer.CreateDate, "MM/dd/yyyy"), _
                       fncAddDateQuotes(RunVer.CreateDate, "HH:mm:ss"), _
                       RunVer.RunQty, RunVer.NumberGood, RunVer.NumberBad, fncAddSingleQuotes(RunVer.CreateUser)})

            If ConAlreadyInitialized() Then
                ' The statement runs through the same conditional call as the inserts. Here
                ' success means RECORD_EDITED; a RECORD_ADDED result counts as a failure.
                If NonQuery_CONDITIONAL_INSERT(sUpdate) = RecordStateChangeStatus.RECORD_EDITED Then bSuccess = True
            End If

        Catch Except As Exception
            Logger.NALog.LogMessage(LogLevel.ERR, "Error during Update Run Verification Record", Except)
        End Try

        If bSuccess = False Then
            ' Uses the same fallback wording as the insert methods when no statement was produced.
            If sUpdate Is Nothing Then sUpdate = String.Format("Failed to Insert Record: {0}", RunVer)
            LogDBFailure(sUpdate)
        End If

        Return bSuccess
    End Function

    'Purpose:   checks to see if a record of the specified run verification exists by unique values: Warehouse, RunNumber
    ''' <summary>
    ''' Checks if Run Verification Record exists
    ''' </summary>
    Public Function RunVerificationRecordExists(ByVal RunVer As RunVerification) As Boolean
        If RunVer Is Nothing Then Return False

        Dim bExists As Boolean = False
        Dim sSelect As String = Nothing

        Try

            ' Warehouse and RunNumber together form the lookup key. No other column is compared.
            sSelect = String.Format("SELECT * FROM {0} WHERE {1} AND {2}", _
                                    RUN_VERIFICATION_VIEW, _
                                    LIB_fncAddWhereCondition(COL_WAREHOUSE, RunVer.Warehouse), _
                                    LIB_fncAddWhereCondition(COL_RUN_NUMBER, RunVer.RunNumber))

            If ConAlreadyInitialized() Then
                ' True only when LoadDataSet returns 0. An exception or an uninitialized
                ' connection leaves False, and unlike the insert and update methods, nothing is
                ' written to the DB log files.
                If LoadDataSet(sSelect) = 0 Then bExists = True
            End If

        Catch Except As Exception
            Logger.NALog.LogMessage(LogLevel.ERR, "Error during Select Run Verification Record", Except)
        End Try

        Return bExists
    End Function

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Returns the initialization state of the shared instance and updates poDBLog_Enabled as a
    ''' side effect. The insert, update and select methods call this before every database access.
    ''' </summary>
    Private Function ConAlreadyInitialized() As Boolean

        If moDBManagerInstance.IsODBCConnectionManagerInitialized = True Then
            If poDBLog_Enabled = True Then
                Logger.NALog.LogMessage(LogLevel.ERR, "ODBC Connection Manager is already initialized.")
            End If
            poDBLog_Enabled = False
        Else
            poDBLog_Enabled = True
            ' Not initialized: the flag is armed so the next initialized check logs once, and the
            ' caller skips its database call.
            Return False
        End If

        Return True
    End Function


#End Region

#Region "Log errors"
    Private Sub LogRFIDExportWarning(ByVal RFIDExport As RFIDExportRecord)
        WriteDBLog("DBWarning", RFIDExport.ToString())
    End Sub

    Private Sub LogDBFailure(ByVal errmessage As String)
        WriteDBLog("DBException", errmessage)
    End Sub

    ''' <summary>
    ''' Appends one line per call to a UTF-8 text file named by log type and hour. Failures inside
    ''' this routine are logged and swallowed, so callers never see an exception from logging.
    ''' </summary>
    Private Sub WriteDBLog(ByVal sLogType As String, ByVal sMessage As String)
        ' *** Attempt to log the database failure in a separate file.
        Try
            ' The folder is created lazily. CreateDirectory also creates any missing parent
            ' folders under the local data path.
            If System.IO.Directory.Exists(psDBLogFolder) = False Then
                System.IO.Directory.CreateDirectory(psDBLogFolder)
            End If

            Dim sLogFile As String = psDBLogFolder
            ' The "hh" pattern is a 12-hour clock with no AM/PM marker. So 9 AM and 9 PM of the
            ' same day both end in "-09" and append to the same file.
            sLogFile = System.IO.Path.Combine(sLogFile, String.Concat(sLogType, "-", Date.Now.ToString("MM-dd-yyyy-hh"), ".txt"))
            ' Opening with append set to True keeps earlier entries. The Using block closes the
            ' file after each line, so concurrent callers do not hold it open.
            Using sOut As New System.IO.StreamWriter(sLogFile, True, System.Text.Encoding.UTF8)
                sOut.WriteLine(sMessage)
            End Using

        Catch Except As Exception
            Logger.NALog.LogMessage(LogLevel.ERR, "Error During Log DB Failure Routine: " & Except.Message)
        End Try
    End Sub

#End Region

End Class

End Namespace
