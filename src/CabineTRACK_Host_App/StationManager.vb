Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports RenleTro.Threading
Imports RenleTro.Logger
Imports RenleTro
Imports RenleTro.Utility
Imports RenleTro.CabineTRACK
Imports RenleTro.CabineTRACK.AWC
Imports RenleTro.CabineTRACK.CWS
Imports RenleTro.Data
Imports RenleTro.NAAP
Imports App.Singletons

Namespace CabineTRACK_Host_App
''' <summary>
''' Single worker that owns the station list. Listener callbacks run on other threads and only read
''' the list through LookupStationByIPAddress, which is why every pass over mStnInfoList outside
''' startup holds SyncLock on it.
''' </summary>
Public Class StationManager
  Inherits ThreadManager

  ''' <summary>
  ''' Created once when the type is first used; GetInstance always returns this same object.
  ''' </summary>
  Protected Shared mStnMgr As StationManager = New StationManager()
  Protected mShutdownInProgress As Boolean
  Protected mDBMgr As DBManager
  Protected mDBMgr2 As DBManager2
  Protected mStnInfoList As New List(Of StationInfo)
  Protected mTcpListener As TcpListener
  Protected mNAAPListener As NAAP.Listener
  Protected mUpdateStationList As ManualResetEvent
  Protected mDataQueue As BlockingQueue(Of Object)

  Public Shared Function GetInstance() As StationManager
    Return mStnMgr
  End Function

  ''' <summary>
  ''' Only signals the manager thread, and the reload happens there in ResetAllStations. The event
  ''' is created in InitManager, so this must not be called before the thread has run that.
  ''' </summary>
  Public Sub UpdateStationList()
    mUpdateStationList.Set()
  End Sub

  Public ReadOnly Overrides Property Name As String
    Get
      Return "Station Manager Thread"
    End Get
  End Property

  Protected Overrides Sub ThreadMain()
    ' Initialize globals.
    InitManager()

    ' Initialize local vars.
    ' Index 0 is the data queue, 1 the wake-up event and 2 the shutdown event.
    Dim ThreadWaitList(2) As WaitHandle
    ThreadWaitList(0) = mDataQueue
    ThreadWaitList(1) = mUpdateStationList
    ThreadWaitList(2) = MyBase.GracefulShutdownEvent

    ' Keep going until a shutdown is requested...
    While True
      ' Queued packets are always drained first, so a steady flow of packets delays both a pending
      ' list reload and shutdown.
      If Not mDataQueue.IsEmpty Then
        ' Process data...
        OnDataPacketReceived(mDataQueue.Dequeue())
      ElseIf mUpdateStationList.WaitOne(0) Then
        ' Process data...
        mUpdateStationList.Reset()
        ' The event is reset before the reload, not after. A request arriving during
        ' ResetAllStations sets it again and causes one more pass instead of being lost.
        ResetAllStations()
      Else
        ' Determine what events need to be actioned.
        Dim EventIdx As Integer = WaitHandle.WaitAny(ThreadWaitList)

        ' Determine the event type...
        If EventIdx = 2 Then
          ' Index 0 or 1 just loops back to the checks above. WaitAny reports the lowest signalled
          ' index, so shutdown is acted on only once the queue is empty and no reload is pending.
          Exit While
        End If
      End If
    End While

    ' Shutdown globals.
    ShutdownManager()
  End Sub

  Protected Sub InitManager()
    ' Initialize globals.
    mDBMgr = DBManager.GetInstance()
    mDBMgr2 = DBManager2.GetInstance()

    ' Log the event.
    Logger.LogEvent(7001, "Station Manager Thread initializing...")

    ' Setup our listener and queue objects.
    mDataQueue = New BlockingQueue(Of Object)(256)
    mUpdateStationList = New ManualResetEvent(False)

    ' Initialize our station info.
    InitializeAllStations()

    ' Create a NAAP listener.
    mNAAPListener = New NAAP.Listener(IPAddress.Any, App.Configuration.ListenPort)
    ' Listeners start only after the station list is loaded, so the first connection's lookup
    ' already sees the configured stations.
    mNAAPListener.Start()
    mNAAPListener.BeginAcceptSession(AddressOf mNAAPListener_AsyncCallback, mNAAPListener)

    ' Create our TcpListener and start accepting connections.
    mTcpListener = New TcpListener(IPAddress.Any, App.Configuration.ListenPort + 1)
    ' The plain TCP listener uses the port after the NAAP one, e.g. ListenPort 5000 gives NAAP on
    ' 5000 and TCP on 5001.
    mTcpListener.Start()
    mTcpListener.BeginAcceptSocket(AddressOf mTcpListener_AsyncCallback, mTcpListener)
  End Sub

  ''' <summary>
  ''' The flag is set before the listeners stop, so accept callbacks fired by Stop return early
  ''' instead of re-arming. Controls are shut down before the entries are removed, so StationRemoved
  ''' handlers see stations that are already closed.
  ''' </summary>
  Protected Sub ShutdownManager()
    ' Set that we are shutting down.
    mShutdownInProgress = True

    ' Stop all of our listeners.
    mNAAPListener.Stop()
    mTcpListener.Stop()

    ' Make sure all stations are properly closed...
    CloseAllStations()

    ' Remove all stations...
    RemoveAllStations()

    ' Log the event.
    Logger.LogEvent(7099, "Station Manager Thread shutting down...")

    ' Reset our resources.
    mDBMgr = Nothing
    mDBMgr2 = Nothing
  End Sub

  Protected Sub mTcpListener_AsyncCallback(ByVal ar As IAsyncResult)
    ' Is this an unexpected call?
    If mShutdownInProgress = True Then
      Return
    End If

    ' Get Async Results object.
    Dim TcpListenerObj As TcpListener = TryCast(ar.AsyncState, TcpListener)

    ' Did the call come through correctly?
    If TcpListenerObj Is Nothing Then
      Return
    End If

    ' Is there a listener set?
    If TcpListenerObj.Server Is Nothing Then
      Return
    End If
    ' The accept is re-armed even when EndAcceptSocket or NewStationControl throws, so one bad
    ' connection does not end listening.
    If TcpListenerObj.Server.IsBound Then
      Try
        ' Generate our session.
        Dim SocketObj As Socket = TcpListenerObj.EndAcceptSocket(ar)

        ' Add this new connection.
        NewStationControl(New StationCommXml(SocketObj))
      Catch ex As Exception
        Logger.LogEvent(LogLevel.Debug, "Exception while trying to accept a tcp socket.", ex)
      Finally

      End Try

      ' Reset our listener to receive more connections.
      Try
        TcpListenerObj.BeginAcceptSocket(AddressOf mTcpListener_AsyncCallback, mTcpListener)
      Catch ex As Exception
        Logger.LogEvent(LogLevel.Debug, "Exception while trying to accept a tcp socket.", ex)
      Finally

      End Try
    End If
  End Sub

  Protected Sub mNAAPListener_AsyncCallback(ByVal ar As IAsyncResult)
    ' Is this an unexpected call?
    If mShutdownInProgress = True Then
      Return
    End If

    ' Get Async Results object.
    Dim ListenerObj As NAAP.Listener = TryCast(ar.AsyncState, NAAP.Listener)

    ' Did the underlying listener shutdown? (which is kinda strange)
    If ListenerObj Is Nothing OrElse ListenerObj.Socket Is Nothing Then
      Return
    End If

    ' Is there a listener set?
    If ListenerObj.Socket.IsBound Then
      ' As with TCP, the next accept is started whatever happened to this one.
      Try
        ' Generate our session.
        Dim SessionObj As NAAP.Session = ListenerObj.EndAcceptSession(ar)

        ' Add this new connection.
        NewStationControl(New StationCommNAAPv2(SessionObj))
      Catch ex As Exception
        Logger.LogEvent(LogLevel.Debug, "Exception while trying to accept a NAAP session.", ex)
      Finally

      End Try

      ' Reset our listener to receive more connections.
      Try
        ListenerObj.BeginAcceptSession(AddressOf mNAAPListener_AsyncCallback, ListenerObj)
      Catch ex As Exception
        Logger.LogEvent(LogLevel.Debug, "Exception while trying to accept a NAAP session.", ex)
      Finally

      End Try
    End If
  End Sub

  ''' <summary>
  ''' Runs on a listener callback thread. Only connections whose remote address matches a configured
  ''' station are kept, and others are closed at once. A reconnect from a known station hands the
  ''' new link to its existing control, so a station never has two controls.
  ''' </summary>
  Protected Sub NewStationControl(ByVal StnComm As StationComm)
    ' Log the event.
    Try
      ' Find the appropriate station info or null.
      Dim IPAdrs As String = StnComm.RemoteIPAddress
      ' Both listeners and a list reload may get here at once: the lookup and the control it gets are one step.
      SyncLock mStnInfoList
        Dim StnInfo As StationInfo = LookupStationByIPAddress(IPAdrs)
        If StnInfo IsNot Nothing Then
          ' Log the event.
          Logger.LogEvent(7306, "Station connection established.", StnInfo.StnConfig.Name, IPAdrs)

          ' Are we replacing an existing control OR adding a new control?
          If StnInfo.StnCtrl IsNot Nothing Then
            ' Replace existing control.
            StnInfo.StnCtrl.SetStationComm(StnComm)
          Else
            ' Add new control.
            StnInfo.StnCtrl = New StationControl(StnComm, StnInfo.StnConfig, mDataQueue)
            StnInfo.StnCtrl.Start()
          End If
        Else
          ' Close this connection.
          Logger.LogEvent(LogLevel.Warning, "Connection from an unknown station closed.", IPAdrs)
          StnComm.Shutdown()
        End If
      End SyncLock
    Catch ex As Exception
      Logger.LogEvent(LogLevel.Fatal, "Exception while trying create a new Station Control.", ex)
    Finally

    End Try
  End Sub

  ''' <summary>
  ''' Replaces the list without a lock. That is only sound because it runs before the listeners
  ''' start. If loading fails, the list is left as it was, with no stations added.
  ''' </summary>
  Protected Sub InitializeAllStations()
    ' Pull the station configs from the database.
    Try
      ' Get a list of potential station configs...
      Dim StnCfgs As List(Of StationConfig) = mDBMgr.GetAllStationConfigs()

      ' Initialize our station info list.
      mStnInfoList = New List(Of StationInfo)

      ' Lets plug our configs in to the station list.
      For Each StnCfg As StationConfig In StnCfgs
        ' Add new config.
        Dim StnInfo As StationInfo = New StationInfo(StnCfg)
        mStnInfoList.Add(StnInfo)
        RaiseEvent StationAdded(StnInfo)
      Next
    Catch ex As Exception
      ' Log and eat the exception...
      Logger.LogEvent(LogLevel.Fatal, "Exception while attempting to load the current configuration.", ex)
    Finally

    End Try
  End Sub

  ''' <summary>
  ''' Three passes keyed on IPAddress: update matching entries, remove entries with no config,
  ''' add configs with no entry. Removals are collected first because removing from mStnInfoList
  ''' inside its For Each would throw. All events are raised while the lock is held, so handlers
  ''' block listener lookups until they return.
  ''' </summary>
  Protected Sub ResetAllStations()
    ' Pull the station configs from the database.
    Try
      SyncLock mStnInfoList
        ' Get a list of current config stations...
        Dim StnCfgs As List(Of StationConfig) = mDBMgr.GetAllStationConfigs()

        ' Get a list of stations to delete...
        Dim StnInfoList As New List(Of StationInfo)

        ' Make sure the existing list of stations is accurate.
        For Each StnInfo As StationInfo In mStnInfoList
          ' Do we find a matching configuration...
          Dim FoundFlag As Boolean = False
          For Each StnCfg As StationConfig In StnCfgs
            ' Only the first config with a given address is matched. With duplicate addresses in
            ' the database, only one station exists for that address.
            If StnCfg.IPAddress = StnInfo.StnConfig.IPAddress Then
              ' Copy over the new config items.
              If Not StationConfig.Compare(StnCfg, StnInfo.StnConfig) Then
                StnInfo.StnConfig.Name = StnCfg.Name
                StnInfo.StnConfig.Description = StnCfg.Description
                StnInfo.StnConfig.StationAlias = StnCfg.StationAlias

                ' Controls will get updated as well.
                If StnInfo.StnCtrl IsNot Nothing Then
                  StnInfo.StnCtrl.UpdateStationConfig(StnInfo.StnConfig)
                End If
                RaiseEvent StationModified(StnInfo)
              End If
              ' Set the flag to true.
              FoundFlag = True
              Exit For
            End If
          Next

          ' Add this station to the delete list.
          If FoundFlag = False Then
            StnInfoList.Add(StnInfo)
          End If
        Next

        ' Shutdown all stations being removed.
        For Each StnInfo As StationInfo In StnInfoList
          ' The control is shut down and detached before the entry leaves the list, so no running
          ' control is left without an entry.
          If StnInfo.StnCtrl IsNot Nothing Then
            StnInfo.StnCtrl.Shutdown()
            StnInfo.StnCtrl = Nothing
          End If
          mStnInfoList.Remove(StnInfo)
          RaiseEvent StationRemoved(StnInfo)
        Next

        ' Make sure the existing list of stations is accurate.
        For Each StnCfg As StationConfig In StnCfgs
          ' Do we find a matching configuration...
          Dim FoundFlag As Boolean = False
          For Each StnInfo As StationInfo In mStnInfoList
            If StnCfg.IPAddress = StnInfo.StnConfig.IPAddress Then
              ' Set the flag to true.
              FoundFlag = True
              Exit For
            End If
          Next

          ' Add this station to the list.
          If FoundFlag = False Then
            Dim StnInfo As StationInfo = New StationInfo(StnCfg)
            mStnInfoList.Add(StnInfo)
            RaiseEvent StationAdded(StnInfo)
          End If
        Next
      End SyncLock
    Catch ex As Exception
      ' Log and eat the exception...
      Logger.LogEvent(LogLevel.Fatal, "Exception while attempting to reset the current configuration.", ex)
    Finally

    End Try
  End Sub

  Protected Sub CloseAllStations()
    ' Cleanup any resources created in the system.
    Try
      ' Each shutdown may wait up to 60000 ms (60 s). With 5 connected stations, this can take up
      ' to 5 minutes, all while holding the list lock.
      SyncLock mStnInfoList
        For Each StnInfo As StationInfo In mStnInfoList
          If StnInfo.StnCtrl IsNot Nothing Then
            ' Log the event.
            Logger.LogEvent(LogLevel.Debug, "Station shutdown.", StnInfo.StnCtrl.Name)

            ' Shutdown the connection.
            StnInfo.StnCtrl.Shutdown(60000)
          End If
        Next
      End SyncLock
    Catch ex As Exception
      ' Log and eat the exception...
      Logger.LogEvent(LogLevel.Fatal, "Exception while shutting down all station controls.", ex)
    Finally

    End Try
  End Sub

  Protected Sub RemoveAllStations()
    SyncLock mStnInfoList
      ' StationRemoved is raised before RemoveAt, so a handler still finds the station in the
      ' list.
      While mStnInfoList.Count > 0
        ' Raise our update.
        RaiseEvent StationRemoved(mStnInfoList(0))

        ' Remove the station...
        mStnInfoList.RemoveAt(0)
      End While
    End SyncLock
  End Sub

  Protected Function LookupStationByIPAddress(ByVal IPAdrs As String) As StationInfo
    ' Attempt to translate to ip address version then compare.
    Try
      ' The incoming address is normalised by a parse and format round trip. Stored IPAddress
      ' values are compared as plain strings without that step, so they only match when kept in
      ' the same form.
      IPAdrs = IPAddress.Parse(IPAdrs).ToString()
    Catch ex As Exception
      ' Eat the exception. If the conversion didn't work... 1) it may not be a valid IP address or 2) the IP address may be empty.
      Logger.LogEvent(LogLevel.Debug, "Exception while trying to convert IP addresses. Tring anyway.", ex)
      IPAdrs = IPAddress.None.ToString
    Finally

    End Try


    Try
      ' Lock access to the station list as we don't want it changing.
      SyncLock mStnInfoList
        ' Look for the station with this address.
        For Each StnInfo As StationInfo In mStnInfoList
          If StnInfo.StnConfig.IPAddress = IPAdrs Then
            Return StnInfo
          End If
        Next
      End SyncLock
    Catch ex As Exception
      ' Log and eat the exception...
      Logger.LogEvent(LogLevel.Fatal, "Exception while attempting to lookup a station by IP address.", ex)
    Finally

    End Try
    Return Nothing
  End Function

  ''' <summary>
  ''' Runs on the manager thread. Nothing is ignored, and unknown types are logged and dropped.
  ''' </summary>
  Protected Sub OnDataPacketReceived(ByVal DataPkt As Object)
    ' Do we have a valid object?
    If DataPkt Is Nothing Then
      Return
    End If

    ' Determine the type of packet.
    Try
      If TypeOf DataPkt Is TagObservation Then
        OnTagObservation(DirectCast(DataPkt, TagObservation))
      ElseIf TypeOf DataPkt Is RunVerification Then
        OnRunVerification(DirectCast(DataPkt, RunVerification))
      ElseIf TypeOf DataPkt Is StationStatusEvent Then
        OnStationStatusEvent(DirectCast(DataPkt, StationStatusEvent))
      Else
        OnUnknownDataPacket(DataPkt)
      End If
    Catch ex As Exception
      Logger.LogEvent(LogLevel.Fatal, "Exception while taking action on received data packet.", ex)
    Finally

    End Try
  End Sub

  Protected Sub OnTagObservation(ByVal TagObs As TagObservation)
    ' Do we have a valid tag observation?
    If TagObs Is Nothing Then
      Return
    End If

    ' Process our packet...
    Try
      ' Log the information in our database if supported.
      LogTagObservation(TagObs)

      ' Now, take action on our observation.
      Dim RFIDExpRec As RFIDExportRecord = TryConvertTagObservationToRFIDExportRecord(TagObs)
      ' Every observation is written to DB first. Records with ItemNumber "NRI", or a failed
      ' conversion, are not exported to DB2.
      If RFIDExpRec IsNot Nothing AndAlso RFIDExpRec.ItemNumber <> "NRI" Then
        LogRFIDExportRecord(RFIDExpRec)
      End If
    Catch ex As Exception
      Logger.LogEvent(LogLevel.Fatal, "Exception while handling a tag observation.", ex)
    Finally

    End Try
  End Sub

  Protected Sub OnRunVerification(ByVal RunVer As RunVerification)
    ' Do we have a valid Run Verification?
    If RunVer Is Nothing Then
      Return
    End If

    ' Process our packet...
    Try
      ' Log the information in our database if supported.
      LogRunVerification(RunVer)
    Catch ex As Exception
      Logger.LogEvent(LogLevel.Fatal, "Exception while handling a run verification record.", ex)
    Finally

    End Try
  End Sub

  Protected Sub OnStationStatusEvent(ByVal StnStatusEvent As StationStatusEvent)
    ' Do we have a valid status event?
    If StnStatusEvent Is Nothing Then
      Return
    End If

    ' Process our packet...
    Try
      ' Lookup our station.
      Dim StnInfo As StationInfo = LookupStationByIPAddress(StnStatusEvent.StnConfig.IPAddress)
      ' Events from stations no longer in the list are dropped entirely, including the status
      ' update and the log lines.
      If StnInfo IsNot Nothing Then
        ' Update the status with the new information.
        StnInfo.StnStatus = StnStatusEvent.NewStatus

        ' Send out a status change notification.
        SendStatusChangedEmail(StnStatusEvent)

        ' Handle events of different types.
        If StnStatusEvent.IsEnabledChanged Or StnStatusEvent.IsRunningChanged Or StnStatusEvent.ReaderOnLineChanged Then
          RaiseEvent StationStatusChanged(StnInfo)
        End If

        ' Log a connection status change.
        If StnStatusEvent.IsOnLineChanged Then
          RaiseEvent StationConnectionStatusChanged(StnInfo)
        End If

        ' Log the important details of the event.
        LogStationStatusEvent(StnStatusEvent)
      End If
    Catch ex As Exception
      Logger.LogEvent(LogLevel.Fatal, "Exception while handling a station status event.", ex)
    Finally

    End Try
  End Sub

  Protected Sub OnUnknownDataPacket(ByVal DataPkt As Object)
    ' Do we have a valid packet?
    If DataPkt Is Nothing Then
      Return
    End If

    ' Process our packet...
    Try
      ' Generate a string that we can log...
      Dim Msg As String = DataPkt.ToString()
      ' Keeps log entries bounded: a 300-character ToString result is logged as its first 128
      ' characters.
      If Msg.Length > 128 Then
        Msg = Msg.Substring(0, 128)
      End If

      ' Log the event.
      Logger.LogEvent(LogLevel.Warning, "Unknown data packet.", Msg)
    Catch ex As Exception
      Logger.LogEvent(LogLevel.Fatal, "Exception while handling an unknown data packet.", ex)
    Finally

    End Try
  End Sub

  ''' <summary>
  ''' Static locals keep the connection state between calls, and each method has its own copy.
  ''' LogRFIDExportRecord and LogRunVerification therefore track DB2 availability separately. The
  ''' insert is attempted whatever the check found, and a failure is caught and logged below.
  ''' </summary>
  Protected Sub LogTagObservation(ByVal TagObs As TagObservation)
    ' Do we have a valid tag observation?
    If TagObs Is Nothing Then
      Return
    End If

    ' Process our packet...
    Try
      ' Database connection state.
      Static DBLastConnectTime As DateTime = DateTime.MinValue
      Static DBAvailable As Boolean = False

      ' Check to see if the database is disabled/enabled...
      If mDBMgr IsNot Nothing Then
        ' Look for connectivity.
        VerifyDatabaseConnection("DB", mDBMgr, Global.App.Singletons.ConnectionStrings.GetDefaultConnectionString(), DBAvailable, DBLastConnectTime)
      End If

      ' Do we have to log the observation?
      mDBMgr.InsertTagObservation(TagObs)
    Catch ex As Exception
      Logger.LogEvent(LogLevel.Fatal, "Exception while logging a tag observation.", ex)
    Finally

    End Try
  End Sub

  Protected Sub LogRFIDExportRecord(ByVal RFIDExpRec As RFIDExportRecord)
    ' Do we have a valid export record?
    If RFIDExpRec Is Nothing Then
      Return
    End If

    ' Process our packet...
    Try
      ' Database connection state.
      Static DBLastConnectTime2 As DateTime = DateTime.MinValue
      Static DBAvailable2 As Boolean = False

      ' Check to see if the database is disabled/enabled...
      If mDBMgr2 IsNot Nothing Then
        VerifyDatabaseConnection("DB2", mDBMgr2, My.Settings.RFIDExportSqlConnectionString, DBAvailable2, DBLastConnectTime2)
      End If

      ' Take care of our observation.
      mDBMgr2.InsertTagObservation(RFIDExpRec)
    Catch ex As Exception
      Logger.LogEvent(LogLevel.Fatal, "Exception while logging an RFID export record.", ex)
    Finally

    End Try

  End Sub

  ''' <summary>
  ''' Update first and insert only when no update happened, so a run verification seen again
  ''' overwrites its record instead of adding a second one.
  ''' </summary>
  Protected Sub LogRunVerification(ByVal RunVer As RunVerification)
    ' Do we have a valid run verification?
    If RunVer Is Nothing Then
      Return
    End If

    ' Process our packet...
    Try
      ' Debug/Performance Warning: This routine reduces performance very significantly. It should only
      '  be used when we need to export observations.
      ' Database connection state.
      Static DBLastConnectTime As DateTime = DateTime.MinValue
      Static DBAvailable As Boolean = False

      ' Check to see if the database is disabled/enabled...
      If mDBMgr2 IsNot Nothing Then
        VerifyDatabaseConnection("DB2", mDBMgr2, My.Settings.RFIDExportSqlConnectionString, DBAvailable, DBLastConnectTime)
      End If

      ' Do we have to log the observation?
      If mDBMgr2.UpdateRunVerification(RunVer) = False Then
        ' We didn't execute an update. Therefore, we need to perform an insert.
        mDBMgr2.InsertRunVerification(RunVer)
      End If
    Catch ex As Exception
      Logger.LogEvent(LogLevel.Fatal, "Exception while logging a run verification.", ex)
    Finally

    End Try
  End Sub

  ''' <summary>
  ''' Returns Nothing on any exception. The caller then skips the export, but the observation is
  ''' still logged to DB.
  ''' </summary>
  Protected Function TryConvertTagObservationToRFIDExportRecord(ByVal TagObs As TagObservation) As RFIDExportRecord
    ' Check parameters.
    If TagObs Is Nothing Then
      Return Nothing
    End If

    ' Process our packet...
    Try
      ' Create a new export record...
      Dim TagAWC96 As CabineTRACK.AWC.AWC96 = TryCast(TagObs.Tag, AWC.AWC96)
      Dim RFIDExpRec As New RFIDExportRecord(TagObs.Timestamp, TagAWC96)

      ' Update relavent fields.
      RFIDExpRec.RunNumber = TagObs.RunNumber
      RFIDExpRec.StatusType = ConvertObsTypeToStatusType(TagObs.ObsType)
      RFIDExpRec.Warehouse = TagObs.Warehouse
      RFIDExpRec.R2RSN = TagObs.RsnCode

      ' Return our result...
      Return RFIDExpRec
    Catch ex As Exception
      Logger.LogEvent(LogLevel.Fatal, "Exception while trying to convert a tag observation.", ex)
      Return Nothing
    Finally

    End Try
  End Function

  ''' <summary>
  ''' Unknown and Unloaded both map to "U", so the two cannot be told apart from StatusType.
  ''' Unlisted values give "?".
  ''' </summary>
  Protected Function ConvertObsTypeToStatusType(ByVal ObsType As TagObservation.ObservationType) As Char
    ' Convert our observation type to our mfst prefix.
    Select Case ObsType
      Case TagObservation.ObservationType.Unknown
        Return "U"c
      Case TagObservation.ObservationType.Good
        Return "G"c
      Case TagObservation.ObservationType.Maintenance
        Return "M"c
      Case TagObservation.ObservationType.Loaded
        Return "L"c
      Case TagObservation.ObservationType.Unloaded
        Return "U"c
      Case TagObservation.ObservationType.FBR
        Return "F"c
      Case TagObservation.ObservationType.RSN
        Return "R"c
      Case Else
        Return "?"c
    End Select
  End Function

  ''' <summary>
  ''' Reconnects at most once every 15 s. With the initial MinValue, the first call always tries.
  ''' After an attempt at t = 0 s, a call at t = 10 s does nothing and one at t = 16 s tries again.
  ''' The time is taken after the attempt, so the interval counts from its end. This overload and
  ''' the SQL one below hold the same logic, so a change must go into both.
  ''' </summary>
  Private Function VerifyDatabaseConnection(ByVal DBLogString As String, _
                                            ByVal DBMgr As RenleTro.Data.ODBCConnectionManager, _
                                            ByVal DBTestStr As String, _
                                            ByRef DBAvailableFlag As Boolean, _
                                            ByRef DBLastConnectTime As DateTime) As Boolean
    ' Check params.
    If DBMgr Is Nothing Then
      Return False
    End If

    ' Have we already tried to connect...
    If DBMgr.IsConnectedOrConnecting = False Then
      ' Check to see if we need to log an error message...
      If DBAvailableFlag = True Then
        Logger.LogEvent(7088, "Database available.", DBLogString)
      End If

      ' Check to see if the database is disabled/enabled...
      Dim CurrentTime As DateTime = DateTime.Now()
      Dim ConnectionTime As TimeSpan = CurrentTime - DBLastConnectTime
      If ConnectionTime.TotalSeconds > 15 Then
        ' Initiate a re-connect.
        DBMgr.Close()

        ' Now, start a reconnect.
        Dim ConnectResult As Boolean = DBMgr.IsConnectedOrConnecting()

        ' Log our reopen?
        If DBAvailableFlag = True Then
          If ConnectResult = True Then
            Logger.LogEvent(LogLevel.Warning, "Database closed. Connection being attempted to reopen database.", DBLogString)
          Else
            Logger.LogEvent(LogLevel.Warning, "Database closed. Connection attempt to reopen database failed.", DBLogString)
          End If
        End If

        ' Update our connect status.
        DBAvailableFlag = ConnectResult
        DBLastConnectTime = DateTime.Now()
      End If
    Else
      ' Set the error warning flag.
      DBAvailableFlag = True
    End If
  End Function

  Private Function VerifyDatabaseConnection(ByVal DBLogString As String, _
                                            ByVal DBMgr As RenleTro.Data.SqlConnectionManager, _
                                            ByVal DBTestStr As String, _
                                            ByRef DBAvailableFlag As Boolean, _
                                            ByRef DBLastConnectTime As DateTime) As Boolean
    ' Check params.
    If DBMgr Is Nothing Then
      Return False
    End If

    ' Have we already tried to connect...
    If DBMgr.IsConnectedOrConnecting = False Then
      ' Check to see if we need to log an error message...
      If DBAvailableFlag = True Then
        Logger.LogEvent(7088, "Database available.", DBLogString)
      End If

      ' Check to see if the database is disabled/enabled...
      Dim CurrentTime As DateTime = DateTime.Now()
      Dim ConnectionTime As TimeSpan = CurrentTime - DBLastConnectTime
      If ConnectionTime.TotalSeconds > 15 Then
        ' Initiate a re-connect.
        DBMgr.Close()

        ' Now, start a reconnect.
        Dim ConnectResult As Boolean = DBMgr.IsConnectedOrConnecting()

        ' Log our reopen?
        If DBAvailableFlag = True Then
          If ConnectResult = True Then
            Logger.LogEvent(LogLevel.Warning, "Database closed. Connection being attempted to reopen database.", DBLogString)
          Else
            Logger.LogEvent(LogLevel.Warning, "Database closed. Connection attempt to reopen database failed.", DBLogString)
          End If
        End If

        ' Update our connect status.
        DBAvailableFlag = ConnectResult
        DBLastConnectTime = DateTime.Now()
      End If
    Else
      ' Set the error warning flag.
      DBAvailableFlag = True
    End If
  End Function

  ''' <summary>
  ''' Each changed flag gives its own log line, so one event can produce up to four entries.
  ''' StnStatusEvent must not be Nothing, and the only caller checks this.
  ''' </summary>
  Protected Sub LogStationStatusEvent(ByVal StnStatusEvent As StationStatusEvent)
    ' Use our event to log important details.
    Dim LogStr As String

    ' Adjust our flags...
    If StnStatusEvent.IsOnLineChanged Then
      If StnStatusEvent.NewStatus.IsOnLine Then
        LogStr = String.Concat("Station on-line: ", StnStatusEvent.StnConfig.Name)
      Else
        LogStr = String.Concat("Station off-line: ", StnStatusEvent.StnConfig.Name)
      End If
      Logger.LogEvent(7088, LogStr)
    End If
    If StnStatusEvent.IsEnabledChanged Then
      If StnStatusEvent.NewStatus.IsEnabled Then
        LogStr = String.Concat("Feature enabled on station: ", StnStatusEvent.StnConfig.Name)
      Else
        LogStr = String.Concat("Feature disabled on station: ", StnStatusEvent.StnConfig.Name)
      End If
      Logger.LogEvent(7088, LogStr)
    End If
    If StnStatusEvent.IsRunningChanged Then
      If StnStatusEvent.NewStatus.IsRunning Then
        LogStr = String.Concat("Station started for verifying observations: ", StnStatusEvent.StnConfig.Name)
      Else
        LogStr = String.Concat("Station stopped for verifying observations: ", StnStatusEvent.StnConfig.Name)
      End If
      Logger.LogEvent(7088, LogStr)
    End If
    If StnStatusEvent.ReaderOnLineChanged Then
      If StnStatusEvent.NewStatus.ReaderIsOnLine Then
        LogStr = String.Concat("Station connection to reader established: ", StnStatusEvent.StnConfig.Name)
      Else
        LogStr = String.Concat("Station connection to reader lost: ", StnStatusEvent.StnConfig.Name)
      End If
      Logger.LogEvent(7088, LogStr)
    End If
  End Sub

  Protected Sub SendStatusChangedEmail(ByVal StnStatusEvent As StationStatusEvent)
    ' Nothing is built when notification is disabled. The send result is not acted on.
    If EmailSender.IsEnabled Then
      Dim Body As StringBuilder = New StringBuilder

      Body.AppendLine(StringTable.ReadString(19344))
      Body.AppendLine()
      Body.AppendLine(StringTable.ReadString(19419) & StnStatusEvent.StnConfig.Name)
      Body.AppendLine(StringTable.ReadString(19458) & StnStatusEvent.StnConfig.Description)
      Body.AppendLine()
      ' Each line starts with a marker chosen by whether that flag changed, followed by the
      ' new state.
      Body.AppendLine(DirectCast(IIf(StnStatusEvent.IsOnLineChanged, StringTable.ReadString(19497), StringTable.ReadString(19500)), String) & StringTable.ReadString(19503) & DirectCast(IIf(StnStatusEvent.NewStatus.IsOnLine, StringTable.ReadString(10774), StringTable.ReadString(19540)), String))
      Body.AppendLine(DirectCast(IIf(StnStatusEvent.IsEnabledChanged, StringTable.ReadString(19497), StringTable.ReadString(19500)), String) & StringTable.ReadString(19565) & DirectCast(IIf(StnStatusEvent.NewStatus.IsEnabled, StringTable.ReadString(7025), StringTable.ReadString(19602)), String))
      Body.AppendLine(DirectCast(IIf(StnStatusEvent.IsRunningChanged, StringTable.ReadString(19497), StringTable.ReadString(19500)), String) & StringTable.ReadString(19627) & DirectCast(IIf(StnStatusEvent.NewStatus.IsRunning, StringTable.ReadString(10823), StringTable.ReadString(19664)), String))
      Body.AppendLine(DirectCast(IIf(StnStatusEvent.ReaderOnLineChanged, StringTable.ReadString(19497), StringTable.ReadString(19500)), String) & StringTable.ReadString(19689) & DirectCast(IIf(StnStatusEvent.NewStatus.ReaderIsOnLine, StringTable.ReadString(10774), StringTable.ReadString(19540)), String))
      Body.AppendLine()
      Body.AppendLine(DateTime.Now.ToString)

      EmailSender.SendNotification(Body.ToString)
    End If
  End Sub

  ''' <summary>
  ''' All station events are raised on the manager thread, and add, modify and remove are raised
  ''' inside the list lock. Windows Forms subscribers must marshal to the UI thread before touching
  ''' controls.
  ''' </summary>
  Public Delegate Sub StationUpdateDelegate(ByVal StnInfo As StationInfo)
  Public Event StationAdded As StationUpdateDelegate
  Public Event StationModified As StationUpdateDelegate
  Public Event StationRemoved As StationUpdateDelegate

  Public Delegate Sub StationConnectionStatusChangedDelegate(ByVal StnInfo As StationInfo)
  Public Event StationConnectionStatusChanged As StationConnectionStatusChangedDelegate

  Public Delegate Sub StationStatusChangedDelegate(ByVal StnInfo As StationInfo)
  Public Event StationStatusChanged As StationStatusChangedDelegate
End Class
End Namespace
