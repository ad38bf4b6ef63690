' Keeps the set of reader stations loaded from the database in step with the network connections
' they open, and does its work on one worker thread. InitManager loads the station configs into
' mStnInfoList and then starts two listeners: a NAAP listener, and a raw TCP listener on the
' configured port plus an offset. The accept callbacks for both listeners pass each new connection
' to NewStationControl, which matches it to a station by remote IP address. Station controls push
' tag observations and status events into mDataQueue, which ThreadMain drains through
' OnDataPacketReceived, and UpdateStationList asks the loop to reconcile the list with the
' database. The worker thread and the listener callbacks share mStnInfoList, and every access to
' it locks the list object itself.
#Region "Imports"

Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Imports Westwind.Utilities.Data
Imports Westwind.Utilities.Configuration

Imports RenleTro
Imports RenleTro.CabineTRACK.Lordezo
Imports RenleTro.CabineTRACK.CALVENEX
Imports RenleTro.Data
Imports RenleTro.Logger
Imports RenleTro.NAAP
Imports RenleTro.RFID.EPCglobal
Imports RenleTro.Threading
Imports RenleTro.Utility

Imports App.Singletons

#End Region 'Imports

Namespace CabineTRACK_Host_App
''' <summary>
''' A single shared instance is exposed through GetInstance. The ThreadManager base runs ThreadMain
''' and supplies StopEvent.
''' </summary>
Public Class StationManager
    Inherits ThreadManager

#Region "Declarations"

    ''' <summary>
    ''' The shared field initializer creates this instance when the type is first used, so every
    ''' GetInstance call returns the same object.
    ''' </summary>
    Protected Shared mStnMgr As StationManager = New StationManager
    ''' <summary>
    ''' The accept callbacks do nothing while this is true. ShutdownManager assigns it before it
    ''' stops either listener.
    ''' </summary>
    Protected mShutdownInProgress As Boolean
    Protected mDBMgr As DBManager
    ''' <summary>
    ''' Holds one entry per configured station, matched by IP address text. The list object is also
    ''' the lock for every section that reads or changes it.
    ''' </summary>
    Protected mStnInfoList As List(Of StationInfo) = New List(Of StationInfo)
    Protected mTcpListener As TcpListener
    Protected mNAAPListener As Listener
    ''' <summary>
    ''' Any thread can set this through UpdateStationList. Only the worker thread resets it and acts
    ''' on it.
    ''' </summary>
    Protected mUpdateStationList As ManualResetEvent
    ''' <summary>
    ''' Every StationControl built in NewStationControl gets this same queue. The controls enqueue
    ''' into it and only the worker thread dequeues.
    ''' </summary>
    Protected mDataQueue As BlockingQueue(Of Object)
    ''' <summary>
    ''' These events are raised on the worker thread. Those raised from ResetAllStations or
    ''' RemoveAllStations fire while mStnInfoList is locked, so a handler that waits on another
    ''' thread needing that lock will block.
    ''' </summary>
    Public Delegate Sub StationUpdateDelegate(ByVal StnInfo As StationInfo)
    Public Event StationAdded As StationUpdateDelegate
    Public Event StationModified As StationUpdateDelegate
    Public Event StationRemoved As StationUpdateDelegate
    Public Delegate Sub StationConnectionStatusChangedDelegate(ByVal StnInfo As StationInfo)
    Public Event StationConnectionStatusChanged As StationConnectionStatusChangedDelegate
    Public Delegate Sub StationStatusChangedDelegate(ByVal StnInfo As StationInfo)
    Public Event StationStatusChanged As StationStatusChangedDelegate

#End Region 'Declarations

#Region "Methods"

    Public Shared Function GetInstance() As StationManager
        Return mStnMgr
    End Function

    ''' <summary>
    ''' This only sets the signal. The reconcile runs later on the worker thread, so the caller
    ''' returns at once.
    ''' </summary>
    Public Sub UpdateStationList()

        Dim res As Boolean = mUpdateStationList.Set
    End Sub

    ''' <summary>
    ''' Each pass checks sources in a fixed priority: queued packets first, then the update signal,
    ''' then the stop signal, and otherwise it blocks in WaitAny on all three. ShutdownManager runs
    ''' on this same thread after the loop exits.
    ''' </summary>
    Protected Overrides Sub ThreadMain()
        InitManager()

        ' The index that WaitAny returns is never used. Because of that, the order of handles here
        ' only affects which one WaitAny reports.
        Dim WaitHandles As WaitHandle() = {mDataQueue.WaitHandle, mUpdateStationList, StopEvent}

        Do
            If Not mDataQueue.IsEmpty Then
                OnDataPacketReceived(mDataQueue.Dequeue)
            ElseIf mUpdateStationList.WaitOne(EmbeddedBytes.ReadInt(5716), EmbeddedBytes.ReadInt(5720) <> 0) Then
                ' The signal is reset before the reconcile rather than after it. An
                ' UpdateStationList call made during ResetAllStations therefore leaves the signal
                ' set, and that triggers another pass.
                Dim res As Boolean = mUpdateStationList.Reset
                ResetAllStations()
            Else
                If StopEvent.WaitOne(EmbeddedBytes.ReadInt(5724), EmbeddedBytes.ReadInt(5728) <> 0) Then
                    Exit Do
                End If
                ' This blocks until data arrives, an update is requested, or stop is signalled.
                ' The next pass re-tests each source in the same priority order.
                Dim idx As Integer = WaitHandle.WaitAny(WaitHandles)
            End If
        Loop

        ShutdownManager()
    End Sub

    ''' <summary>
    ''' The database manager, the queue and signal, and the station list are all ready before either
    ''' listener starts. This means the first accepted connection already finds the configured
    ''' stations and the queue it is handed.
    ''' </summary>
    Protected Sub InitManager()
        mDBMgr = New DBManager
        Log.WriteEvent(CType(EmbeddedBytes.ReadInt(5732), LogLevel), StringTable.ReadString(16538))

        mDataQueue = New BlockingQueue(Of Object)(EmbeddedBytes.ReadInt(5740))
        mUpdateStationList = New ManualResetEvent(EmbeddedBytes.ReadInt(5744) <> 0)

        InitializeAllStations()

        ' The TCP listener uses ListenerPort plus a stored offset, so both ports must be free when
        ' this runs.
        mNAAPListener = New Listener(IPAddress.Any, AppConfig.Current.ListenerPort)
        mNAAPListener.Start()
        ' Only one accept is pending at a time. Each callback re-arms the next accept.
        Dim NAAPResult As IAsyncResult = mNAAPListener.BeginAcceptSession(New AsyncCallback(AddressOf mNAAPListener_AsyncCallback), mNAAPListener)

        mTcpListener = New TcpListener(IPAddress.Any, AppConfig.Current.ListenerPort + EmbeddedBytes.ReadInt(5748))
        mTcpListener.Start()
        Dim TcpResult As IAsyncResult = mTcpListener.BeginAcceptSocket(New AsyncCallback(AddressOf mTcpListener_AsyncCallback), mTcpListener)
    End Sub

    ''' <summary>
    ''' The shutdown flag is set first so that accept callbacks completed by the Stop calls return
    ''' early. Stations are stopped while they are still in the list, and only then removed.
    ''' </summary>
    Protected Sub ShutdownManager()
        mShutdownInProgress = EmbeddedBytes.ReadInt(5752) <> 0

        mNAAPListener.Stop()
        mTcpListener.Stop()

        CloseAllStations()
        RemoveAllStations()

        Log.WriteEvent(CType(EmbeddedBytes.ReadInt(5756), LogLevel), StringTable.ReadString(16587))
        mDBMgr = Nothing
    End Sub

    ''' <summary>
    ''' This runs on a thread-pool thread for each completed accept. The accept and the re-arm sit
    ''' in separate Try blocks, so a failed accept or station setup still arms the next accept.
    ''' </summary>
    Protected Sub mTcpListener_AsyncCallback(ByVal ar As IAsyncResult)
        If Not mShutdownInProgress Then
            Dim TcpLstnr As TcpListener = TryCast(ar.AsyncState, TcpListener)
            ' These checks skip a callback that arrives after the listener has been stopped,
            ' because its socket is then no longer bound.
            If TcpLstnr IsNot Nothing AndAlso TcpLstnr.Server IsNot Nothing Then
                If TcpLstnr.Server.IsBound Then
                    Try
                        Dim Sock As Socket = TcpLstnr.EndAcceptSocket(ar)
                        NewStationControl(New StationComm(Sock))
                    Catch ex As Exception
                        Log.Write(CType(EmbeddedBytes.ReadInt(5764), LogLevel), StringTable.ReadString(16646), ex)
                    End Try

                    Try
                        Dim res As IAsyncResult = TcpLstnr.BeginAcceptSocket(New AsyncCallback(AddressOf mTcpListener_AsyncCallback), mTcpListener)
                    Catch ex As Exception
                        Log.Write(CType(EmbeddedBytes.ReadInt(5776), LogLevel), StringTable.ReadString(16646), ex)
                    End Try
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' This follows the same pattern as the TCP callback, but for NAAP sessions. Every session,
    ''' whichever listener accepted it, ends up in NewStationControl.
    ''' </summary>
    Protected Sub mNAAPListener_AsyncCallback(ByVal ar As IAsyncResult)
        If Not mShutdownInProgress Then
            Dim NAAPLstnr As Listener = TryCast(ar.AsyncState, Listener)
            If NAAPLstnr IsNot Nothing AndAlso NAAPLstnr.Server IsNot Nothing Then
                If NAAPLstnr.Server.IsBound Then
                    Try
                        Dim Sess As Session = NAAPLstnr.EndAcceptSession(ar)
                        NewStationControl(New StationComm(Sess))
                    Catch ex As Exception
                        Log.Write(CType(EmbeddedBytes.ReadInt(5788), LogLevel), StringTable.ReadString(16767), ex)
                    End Try

                    Try
                        Dim res As IAsyncResult = NAAPLstnr.BeginAcceptSession(New AsyncCallback(AddressOf mNAAPListener_AsyncCallback), NAAPLstnr)
                    Catch ex As Exception
                        Log.Write(CType(EmbeddedBytes.ReadInt(5800), LogLevel), StringTable.ReadString(16767), ex)
                    End Try
                End If
            End If
        End If
    End Sub

    Protected Sub NewStationControl(ByVal StnComm As StationComm)
        Try
            ' The remote address is read outside the lock. LookupStationByIPAddress normalises it
            ' before comparing.
            Dim IPAdrs As String = StnComm.RemoteIPAddress
            ' Both listeners may get here at once: the lookup and the control it gets are one step.
            SyncLock mStnInfoList
                ' LookupStationByIPAddress takes the same lock again. SyncLock is re-entrant on
                ' one thread, so the nested lock does not block.
                Dim StnInfo As StationInfo = LookupStationByIPAddress(IPAdrs)

                If StnInfo IsNot Nothing Then
                    Log.Write(CType(EmbeddedBytes.ReadInt(5812), LogLevel), StringTable.ReadString(16890), StnInfo.StnConfig.Name, IPAdrs)

                    If StnInfo.StnCtrl IsNot Nothing Then
                        ' A reconnecting station keeps its existing control and queue, and only
                        ' the communication object is swapped.
                        StnInfo.StnCtrl.Reconnect(StnComm)
                    Else
                        StnInfo.StnCtrl = New StationControl(StnComm, StnInfo.StnConfig, mDataQueue)
                        StnInfo.StnCtrl.Start()
                    End If
                Else
                    ' A connection from an IP address with no configured station is closed at
                    ' once.
                    StnComm.Close()
                End If
            End SyncLock
        Catch ex As Exception
            Log.Write(CType(EmbeddedBytes.ReadInt(5828), LogLevel), StringTable.ReadString(16991), ex)
        End Try
    End Sub

    ''' <summary>
    ''' This replaces mStnInfoList without locking. InitManager calls it before the listeners start,
    ''' so no callback reads the list yet. If loading fails, the error is logged and the list
    ''' created by the field initializer stays in use.
    ''' </summary>
    Protected Sub InitializeAllStations()
        Dim StnConfigList As List(Of StationConfig)

        Try
            StnConfigList = mDBMgr.GetStationConfigList()
            mStnInfoList = New List(Of StationInfo)

            For Each StnConfig As StationConfig In StnConfigList
                Dim StnInfo As StationInfo = New StationInfo(StnConfig)
                mStnInfoList.Add(StnInfo)
                RaiseEvent StationAdded(StnInfo)
            Next
        Catch ex As Exception
            Log.Write(CType(EmbeddedBytes.ReadInt(5840), LogLevel), StringTable.ReadString(17094), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Works in three passes under the lock. Matched entries are updated in place, and entries with
    ''' no config are collected. Collected entries are then stopped and removed. Finally, configs
    ''' with no entry are added. Entries are matched only by exact IP text, so changing a station's
    ''' IP address shows up as one removal plus one addition. Only Name, Description and
    ''' StationAlias are copied onto an existing config.
    ''' </summary>
    Protected Sub ResetAllStations()
        Try
            SyncLock mStnInfoList
                Dim StnConfigList As List(Of StationConfig) = mDBMgr.GetStationConfigList()
                Dim RemoveList As List(Of StationInfo) = New List(Of StationInfo)

                ' Removals are collected into RemoveList because removing from mStnInfoList while
                ' For Each enumerates it would throw InvalidOperationException.
                For Each StnInfo As StationInfo In mStnInfoList
                    Dim Found As Boolean = EmbeddedBytes.ReadInt(5856) <> 0

                    For Each StnConfig As StationConfig In StnConfigList
                        If StnConfig.IPAddress = StnInfo.StnConfig.IPAddress Then
                            If StnConfig.HasChanged(StnInfo.StnConfig) Then
                                StnInfo.StnConfig.Name = StnConfig.Name
                                StnInfo.StnConfig.Description = StnConfig.Description
                                StnInfo.StnConfig.StationAlias = StnConfig.StationAlias

                                ' An entry whose station has never connected has no control. Such
                                ' an entry only gets the new field values.
                                If StnInfo.StnCtrl IsNot Nothing Then
                                    StnInfo.StnCtrl.UpdateConfig(StnInfo.StnConfig)
                                End If

                                RaiseEvent StationModified(StnInfo)
                            End If
                            Found = EmbeddedBytes.ReadInt(5864) <> 0
                            Exit For
                        End If
                    Next

                    If Not Found Then
                        RemoveList.Add(StnInfo)
                    End If
                Next

                For Each StnInfo As StationInfo In RemoveList
                    If StnInfo.StnCtrl IsNot Nothing Then
                        ' The control is stopped and cleared before the entry leaves the list. A
                        ' later connection from that IP address then finds no entry and is closed
                        ' by NewStationControl.
                        StnInfo.StnCtrl.Stop()
                        StnInfo.StnCtrl = Nothing
                    End If
                    Dim res As Boolean = mStnInfoList.Remove(StnInfo)
                    RaiseEvent StationRemoved(StnInfo)
                Next

                For Each StnConfig As StationConfig In StnConfigList
                    Dim Found As Boolean = EmbeddedBytes.ReadInt(5868) <> 0

                    For Each StnInfo As StationInfo In mStnInfoList
                        If StnConfig.IPAddress = StnInfo.StnConfig.IPAddress Then
                            Found = EmbeddedBytes.ReadInt(5876) <> 0
                            Exit For
                        End If
                    Next

                    If Not Found Then
                        Dim NewStnInfo As StationInfo = New StationInfo(StnConfig)
                        mStnInfoList.Add(NewStnInfo)
                        RaiseEvent StationAdded(NewStnInfo)
                    End If
                Next
            End SyncLock
        Catch ex As Exception
            Log.Write(CType(EmbeddedBytes.ReadInt(5880), LogLevel), StringTable.ReadString(17205), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Stop is called with a stored argument, and its result is ignored. The entries stay in the
    ''' list for RemoveAllStations. Because one Try wraps the whole loop, an exception leaves the
    ''' remaining stations unvisited and is logged once.
    ''' </summary>
    Protected Sub CloseAllStations()
        Try
            SyncLock mStnInfoList
                For Each StnInfo As StationInfo In mStnInfoList
                    If StnInfo.StnCtrl IsNot Nothing Then
                        Log.Write(CType(EmbeddedBytes.ReadInt(5896), LogLevel), StringTable.ReadString(17306), StnInfo.StnCtrl.Name)
                        Dim res As Boolean = StnInfo.StnCtrl.Stop(EmbeddedBytes.ReadInt(5908))
                    End If
                Next
            End SyncLock
        Catch ex As Exception
            Log.Write(CType(EmbeddedBytes.ReadInt(5912), LogLevel), StringTable.ReadString(17395), ex)
        End Try
    End Sub

    ''' <summary>
    ''' StationRemoved is raised for each entry before it is removed. There is no Try here, so an
    ''' exception from a handler propagates out of ShutdownManager.
    ''' </summary>
    Protected Sub RemoveAllStations()
        SyncLock mStnInfoList
            While mStnInfoList.Count > EmbeddedBytes.ReadInt(5936)
                RaiseEvent StationRemoved(mStnInfoList(EmbeddedBytes.ReadInt(5928)))
                mStnInfoList.RemoveAt(EmbeddedBytes.ReadInt(5932))
            End While
        End SyncLock
    End Sub

    Protected Function LookupStationByIPAddress(ByVal IPAdrs As String) As StationInfo
        Try
            Try
                IPAdrs = IPAddress.Parse(IPAdrs).ToString
            Catch ex As Exception
                IPAdrs = IPAddress.None.ToString
            End Try

            SyncLock mStnInfoList
                For Each StnInfo As StationInfo In mStnInfoList
                    If StnInfo.StnConfig.IPAddress = IPAdrs Then
                        Return StnInfo
                    End If
                Next
            End SyncLock
        Catch ex As Exception
            Log.Write(CType(EmbeddedBytes.ReadInt(5948), LogLevel), StringTable.ReadString(17496), ex)
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Packets are dispatched by runtime type, and a Nothing packet is ignored. Exceptions are
    ''' logged here, so a bad packet cannot end the worker loop.
    ''' </summary>
    Protected Sub OnDataPacketReceived(ByVal DataPkt As Object)
        If DataPkt IsNot Nothing Then
            Try
                If TypeOf DataPkt Is TagObservation Then
                    OnTagObservation(DirectCast(DataPkt, TagObservation))
                ElseIf TypeOf DataPkt Is StationStatusEvent Then
                    OnStationStatusEvent(DirectCast(DataPkt, StationStatusEvent))
                Else
                    OnUnknownDataPacket(DataPkt)
                End If
            Catch ex As Exception
                Log.Write(CType(EmbeddedBytes.ReadInt(5960), LogLevel), StringTable.ReadString(17613), ex)
            End Try
        End If
    End Sub

    Protected Sub OnTagObservation(ByVal TagObs As TagObservation)
        If TagObs IsNot Nothing Then
            Try
                LogTagObservation(TagObs)
            Catch ex As Exception
                Log.Write(CType(EmbeddedBytes.ReadInt(5972), LogLevel), StringTable.ReadString(17722), ex)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The station is looked up again by IP address, so an event from a station removed since it
    ''' was queued is dropped. Every event for a known station is logged and emailed, even one where
    ''' no change flag is set.
    ''' </summary>
    Protected Sub OnStationStatusEvent(ByVal StnStatusEvent As StationStatusEvent)
        If StnStatusEvent IsNot Nothing Then
            Try
                Dim StnInfo As StationInfo = LookupStationByIPAddress(StnStatusEvent.StnConfig.IPAddress)

                If StnInfo IsNot Nothing Then
                    StnInfo.StnStatus = StnStatusEvent.NewStatus

                    LogStationStatusEvent(StnStatusEvent)

                    ' Or (not OrElse) evaluates every flag. Since they are only property reads,
                    ' the result is the same.
                    If StnStatusEvent.IsEnabledChanged Or StnStatusEvent.IsRunningChanged Or StnStatusEvent.ReaderOnLineChanged Then
                        RaiseEvent StationStatusChanged(StnInfo)
                    End If

                    If StnStatusEvent.IsOnLineChanged Then
                        RaiseEvent StationConnectionStatusChanged(StnInfo)
                    End If

                    SendStatusChangedEmail(StnStatusEvent)
                End If
            Catch ex As Exception
                Log.Write(CType(EmbeddedBytes.ReadInt(5984), LogLevel), StringTable.ReadString(17823), ex)
            End Try
        End If
    End Sub

    Protected Sub OnUnknownDataPacket(ByVal DataPkt As Object)
        If DataPkt IsNot Nothing Then
            Try
                Dim PktStr As String = DataPkt.ToString

                If PktStr.Length > EmbeddedBytes.ReadInt(5996) Then
                    ' An over-long packet text is cut with a stored start and length before
                    ' logging.
                    PktStr = PktStr.Substring(EmbeddedBytes.ReadInt(6000), EmbeddedBytes.ReadInt(6004))
                End If

                Log.Write(CType(EmbeddedBytes.ReadInt(6008), LogLevel), StringTable.ReadString(17932), PktStr)
            Catch ex As Exception
                Log.Write(CType(EmbeddedBytes.ReadInt(6020), LogLevel), StringTable.ReadString(18015), ex)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The Static locals persist across calls on this instance. They are passed ByRef to
    ''' CheckDBConnection, which updates them. AddTagObservation is attempted even if the reconnect
    ''' has just failed.
    ''' </summary>
    Protected Sub LogTagObservation(ByVal TagObs As TagObservation)
        If TagObs IsNot Nothing Then
            Try
                Static LastDBConnectAttempt As DateTime = DateTime.MinValue
                Static DBWasConnected As Boolean = EmbeddedBytes.ReadInt(6056) <> 0

                If Not mDBMgr.IsConnected Then
                    Dim res As Boolean = CheckDBConnection(StringTable.ReadString(18122), mDBMgr, AppConfig.Current.DBConnectionString, DBWasConnected, LastDBConnectAttempt)
                End If

                Dim added As Boolean = mDBMgr.AddTagObservation(TagObs)
            Catch ex As Exception
                Log.Write(CType(EmbeddedBytes.ReadInt(6068), LogLevel), StringTable.ReadString(18163), ex)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Returns Nothing for a Nothing input or when anything throws. Errors are logged rather than
    ''' passed to the caller.
    ''' </summary>
    Protected Function TryConvertTagObservationToRFIDExportRecord(ByVal TagObs As TagObservation) As RFIDExportRecord
        If TagObs Is Nothing Then
            Return Nothing
        End If

        Try
            ' TryCast yields Nothing for a tag that is not CALVENEX96, and that Nothing is passed on
            ' to RFIDExportRecord.
            Dim Tag As CALVENEX96 = TryCast(TagObs.Tag, CALVENEX96)
            Dim ExportRec As RFIDExportRecord = New RFIDExportRecord(TagObs.Timestamp, Tag)

            ExportRec.ReadLocation = GetReadLocation(TagObs)
            ExportRec.RecordType = CStr(TagObs.RecordType)
            ExportRec.GroupId = TagObs.GroupId
            ExportRec.LocationCode = TagObs.LocationCode
            ExportRec.DefectCode = TagObs.DefectCode
            ExportRec.Flag1 = TagObs.ProviderBasedScrap
            ExportRec.UserId = TagObs.UserId

            Return ExportRec
        Catch ex As Exception
            Log.Write(CType(EmbeddedBytes.ReadInt(6080), LogLevel), StringTable.ReadString(18266), ex)
            Return Nothing
        End Try
    End Function

    Private Function GetReadLocation(ByVal TagObs As TagObservation) As String
        ' The name is padded with a stored suffix before Substring takes a fixed length, so a
        ' short name does not make Substring throw. A Nothing StationName concatenates as an empty
        ' string.
        Dim StnName As String = (TagObs.StationName & StringTable.ReadString(18420)).Substring(EmbeddedBytes.ReadInt(6092), EmbeddedBytes.ReadInt(6096))
        ' The reader id and the antenna are each reduced to their remainder by a stored divisor
        ' before being appended.
        Dim ReaderStr As String = (TagObs.ReaderId Mod EmbeddedBytes.ReadInt(6100)).ToString

        Return StnName & ReaderStr & (TagObs.Antenna Mod EmbeddedBytes.ReadInt(6104)).ToString
    End Function

    ''' <summary>
    ''' Reconnects are throttled: a connect is tried only when more than a stored number of seconds
    ''' have passed since LastAttempt. LastAttempt starts at DateTime.MinValue in the caller, so the
    ''' first call always tries. Messages are logged only when the previous state was connected.
    ''' </summary>
    Private Function CheckDBConnection(ByVal DBDescription As String, ByVal DBConn As SqlConnectionManager, ByVal ConnStr As String, ByRef WasConnected As Boolean, ByRef LastAttempt As DateTime) As Boolean
        If Not DBConn.IsConnected Then
            If WasConnected Then
                Log.Write(CType(EmbeddedBytes.ReadInt(6108), LogLevel), StringTable.ReadString(18437), DBDescription)
            End If

            Dim TimeSinceLastAttempt As TimeSpan = DateTime.Now.Subtract(LastAttempt)

            If TimeSinceLastAttempt.TotalSeconds > EmbeddedBytes.ReadDouble(6120) Then
                DBConn.Connect(ConnStr, EmbeddedBytes.ReadInt(6128))

                Dim Connected As Boolean = DBConn.IsConnected

                If WasConnected Then
                    If Connected Then
                        Log.Write(CType(EmbeddedBytes.ReadInt(6132), LogLevel), StringTable.ReadString(18546), DBDescription)
                    Else
                        Log.Write(CType(EmbeddedBytes.ReadInt(6144), LogLevel), StringTable.ReadString(18631), DBDescription)
                    End If
                End If

                WasConnected = Connected
                LastAttempt = DateTime.Now
            End If
        Else
            ' While the connection is up, WasConnected is refreshed through ByRef. This lets a
            ' later drop be detected and logged.
            WasConnected = EmbeddedBytes.ReadInt(6156) <> 0
        End If
    End Function

    ''' <summary>
    ''' Each of the four flags is tested on its own, so one event can write up to four log entries.
    ''' Msg is assigned before each write.
    ''' </summary>
    Protected Sub LogStationStatusEvent(ByVal StnStatusEvent As StationStatusEvent)
        Dim Msg As String

        If StnStatusEvent.IsOnLineChanged Then
            If StnStatusEvent.NewStatus.IsOnLine Then
                Msg = String.Format(StringTable.ReadString(18710), StnStatusEvent.StnConfig.Name)
            Else
                Msg = String.Format(StringTable.ReadString(18783), StnStatusEvent.StnConfig.Name)
            End If
            Log.Write(CType(EmbeddedBytes.ReadInt(6160), LogLevel), Msg)
        End If

        If StnStatusEvent.IsEnabledChanged Then
            If StnStatusEvent.NewStatus.IsEnabled Then
                Msg = String.Format(StringTable.ReadString(18858), StnStatusEvent.StnConfig.Name)
            Else
                Msg = String.Format(StringTable.ReadString(18931), StnStatusEvent.StnConfig.Name)
            End If
            Log.Write(CType(EmbeddedBytes.ReadInt(6168), LogLevel), Msg)
        End If

        If StnStatusEvent.IsRunningChanged Then
            If StnStatusEvent.NewStatus.IsRunning Then
                Msg = String.Format(StringTable.ReadString(19006), StnStatusEvent.StnConfig.Name)
            Else
                Msg = String.Format(StringTable.ReadString(19085), StnStatusEvent.StnConfig.Name)
            End If
            Log.Write(CType(EmbeddedBytes.ReadInt(6176), LogLevel), Msg)
        End If

        If StnStatusEvent.ReaderOnLineChanged Then
            If StnStatusEvent.NewStatus.ReaderIsOnLine Then
                Msg = String.Format(StringTable.ReadString(19148), StnStatusEvent.StnConfig.Name)
            Else
                Msg = String.Format(StringTable.ReadString(19245), StnStatusEvent.StnConfig.Name)
            End If
            Log.Write(CType(EmbeddedBytes.ReadInt(6184), LogLevel), Msg)
        End If
    End Sub

    ''' <summary>
    ''' Nothing is sent unless the notifier is enabled. The body gives the station name and
    ''' description, then all four attributes. Each attribute has one of two markers in front of it,
    ''' chosen by whether that attribute changed. The body ends with the local time.
    ''' </summary>
    Protected Sub SendStatusChangedEmail(ByVal StnStatusEvent As StationStatusEvent)
        If EmailNotifier.IsEnabled Then
            Dim Body As StringBuilder = New StringBuilder

            Body.AppendLine(StringTable.ReadString(19344))
            Body.AppendLine()
            Body.AppendLine(StringTable.ReadString(19419) & StnStatusEvent.StnConfig.Name)
            Body.AppendLine(StringTable.ReadString(19458) & StnStatusEvent.StnConfig.Description)
            Body.AppendLine()
            ' IIf evaluates both branches and returns Object, so its result is DirectCast to
            ' String. Both branches here are plain string reads.
            Body.AppendLine(DirectCast(IIf(StnStatusEvent.IsOnLineChanged, StringTable.ReadString(19497), StringTable.ReadString(19500)), String) & StringTable.ReadString(19503) & DirectCast(IIf(StnStatusEvent.NewStatus.IsOnLine, StringTable.ReadString(10774), StringTable.ReadString(19540)), String))
            Body.AppendLine(DirectCast(IIf(StnStatusEvent.IsEnabledChanged, StringTable.ReadString(19497), StringTable.ReadString(19500)), String) & StringTable.ReadString(19565) & DirectCast(IIf(StnStatusEvent.NewStatus.IsEnabled, StringTable.ReadString(7025), StringTable.ReadString(19602)), String))
            Body.AppendLine(DirectCast(IIf(StnStatusEvent.IsRunningChanged, StringTable.ReadString(19497), StringTable.ReadString(19500)), String) & StringTable.ReadString(19627) & DirectCast(IIf(StnStatusEvent.NewStatus.IsRunning, StringTable.ReadString(10823), StringTable.ReadString(19664)), String))
            Body.AppendLine(DirectCast(IIf(StnStatusEvent.ReaderOnLineChanged, StringTable.ReadString(19497), StringTable.ReadString(19500)), String) & StringTable.ReadString(19689) & DirectCast(IIf(StnStatusEvent.NewStatus.ReaderIsOnLine, StringTable.ReadString(10774), StringTable.ReadString(19540)), String))
            Body.AppendLine()
            Body.AppendLine(DateTime.Now.ToString)

            Dim Sent As Boolean = EmailNotifier.SendEmail(Body.ToString)
        End If
    End Sub

#End Region 'Methods

#Region "Properties"

    ''' <summary>
    ''' The base thread manager reads this fixed name.
    ''' </summary>
    Public Overrides ReadOnly Property Name As String
        Get
            Return "CabineTRACK Host StationManager"
        End Get
    End Property

#End Region 'Properties

End Class
End Namespace 'CabineTRACK_Host_App
