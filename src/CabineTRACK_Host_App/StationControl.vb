' Receives raw XML messages from a StationComm link and turns them into station status changes and
' tag observations that are posted to the shared data queue. The link's DataReceived handler only
' buffers strings in a bounded receive queue, and ThreadMain drains that queue on the station
' thread. It parses each message by its root element and routes it to either a status update or a
' tag observation. Station status changes come from both the comm thread (connection closed) and
' the station thread, and each update copies into the single mStnStatus object under a lock on it.
' SetStationComm can swap the link at run time, moving both event handlers to the new link.
Imports RenleTro
Imports RenleTro.CabineTRACK
Imports RenleTro.Logger
Imports RenleTro.Threading
Imports RenleTro.Utility
Imports System.Threading
Imports System.Xml

Namespace CabineTRACK_Host_App

    'Base class for CabineTRACK station control threads. Main loop continuously reads XML messages from the queue connected to the Component Host comm port, 
    'converts them to .NAAP data (events, data updates), and posts the NAAP data to our data manager's data queue for display in the GUI or storage in a database.

    Public Class StationControl
        Inherits ThreadManager

#Region "Instance Variables"
        ''' <summary>
        ''' The wait in ThreadMain times out after this interval, so the loop re-checks the receive
        ''' queue and the exit flag even when no event is signalled.
        ''' </summary>
        Protected Const WAKEUP_INTERVAL_MS As Integer = 30000       'Time between timeouts if no messages from the station
        Protected mName As String
        Protected mStnConfig As StationConfig
        ''' <summary>
        ''' This object is also the lock for status updates; it is never reassigned, only copied
        ''' into, so every SyncLock uses the same monitor.
        ''' </summary>
        Protected mStnStatus As StationStatus = New StationStatus
        'Each StationControl is associated with 1 StationComm object that handles message-level comm with the station. Multiple
        '   StationControl components of different classes can be associated with each StationComm, e.g. to handle comm with
        '   a feeder module and a loader module that are different components but share a common comm link.
        Protected mStnComm As StationComm
        ''' <summary>
        ''' Filled by the comm thread in mStnComm_DataReceived and drained only by ThreadMain; its
        ''' capacity is set to 100 in the constructor.
        ''' </summary>
        Protected mRxDataQueue As BlockingQueue(Of String)
        ''' <summary>
        ''' May be Nothing; both enqueue paths check it and log instead of throwing.
        ''' </summary>
        Protected mDataQueue As BlockingQueue(Of Object)
#End Region

#Region "Constructors and Finalizers"
        ''' <summary>
        ''' The link is hooked up here but not started; ThreadMain calls Start, so data begins
        ''' flowing once the station thread runs. Status starts with all flags False.
        ''' </summary>
        Public Sub New(StnComm As StationComm, StnConfig As StationConfig, DataQueue As BlockingQueue(Of Object))
            MyBase.New()
            mStnComm = StnComm
            AddHandler mStnComm.ConnectionClosed, AddressOf mStnComm_ConnectionClosed
            AddHandler mStnComm.DataReceived, AddressOf mStnComm_DataReceived
            mStnConfig = StnConfig
            mDataQueue = DataQueue
            ' A config named "Feeder1" gives the thread name "Feeder1 Thread".
            mName = String.Format("{0} Thread", StnConfig.Name)
            mStnStatus.IsOnLine = False
            mStnStatus.IsEnabled = False
            mStnStatus.IsRunning = False
            mStnStatus.ReaderIsOnLine = False
            ' When Enqueue reports failure, mStnComm_DataReceived logs the queue as full and the
            ' message is lost.
            mRxDataQueue = New BlockingQueue(Of String)(100)
        End Sub
#End Region

#Region "Properties and Accessor Methods"
        ''' <summary>
        ''' Reads from whichever link is current, so the value follows a SetStationComm swap.
        ''' </summary>
        Public ReadOnly Property RemoteIPAddress As String
            Get
                Return mStnComm.RemoteIPAddress
            End Get
        End Property

        Public ReadOnly Property StationName As String
            Get
                Return mStnConfig.Name
            End Get
        End Property

        Public ReadOnly Property StnConfig As StationConfig
            Get
                Return mStnConfig
            End Get
        End Property

        ''' <summary>
        ''' Returns the live shared status object rather than a copy, and reads it without taking
        ''' the status lock.
        ''' </summary>
        Public ReadOnly Property Status As StationStatus
            Get
                Return mStnStatus
            End Get
        End Property
        Public Overrides ReadOnly Property Name As String
            Get
                Return mName
            End Get
        End Property

#End Region

#Region "Public Methods"
        'Updates the StationComm object, which can change in case of a station reconnect. For for internal use.

        Public Sub SetStationComm(StnComm As StationComm)
            ' Passing the link already held does nothing, so handlers are not attached twice and
            ' the link is not restarted.
            If Not Object.Equals(mStnComm, StnComm) Then
                If mStnComm IsNot Nothing Then
                    RemoveHandler mStnComm.ConnectionClosed, AddressOf mStnComm_ConnectionClosed
                    RemoveHandler mStnComm.DataReceived, AddressOf mStnComm_DataReceived
                    ' Handlers are removed before shutdown, so closing the old link does not raise
                    ' ConnectionClosed here and mark the station offline.
                    mStnComm.Shutdown()
                End If
                mStnComm = StnComm
                AddHandler mStnComm.ConnectionClosed, AddressOf mStnComm_ConnectionClosed
                AddHandler mStnComm.DataReceived, AddressOf mStnComm_DataReceived
                ' The new link is started at once, unlike the constructor, because the station
                ' thread is assumed to be already running.
                mStnComm.Start()
            End If
        End Sub

        'Update the station's config from the GUI MainForm

        Public Sub UpdateStationConfig(StnConfig As StationConfig)
            ' Later messages use the new Name and StationAlias when stamping tag observations.
            mStnConfig = StnConfig
        End Sub
#End Region

#Region "Protected Methods"
        Protected Overrides Sub ThreadMain()
            ' Index 0 is the exit request and index 1 is data arrival; WaitAny wakes on either.
            Dim ev(1) As WaitHandle
            Dim bIsExiting As Boolean

            ev(0) = ExitRequestedEvent
            ev(1) = mRxDataQueue.DataAvailableEvent
            bIsExiting = False

            ' The link is started from the station thread so that received data always has a
            ' consumer loop behind it.
            mStnComm.Start()
            Do  'Main thread loop
                Try
                    ' Everything buffered is processed before the exit check, so messages already
                    ' queued when exit is requested are not skipped.
                    While Not mRxDataQueue.IsEmpty
                        ProcessStationMessage(mRxDataQueue.Dequeue())
                    End While
                    ' A zero timeout makes this a non-blocking poll of the exit request.
                    If ExitRequestedEvent.WaitOne(0, False) Then
                        bIsExiting = True
                    Else
                        ' The WaitAny result is ignored; any wakeup, including the timeout, simply
                        ' goes round the loop again.
                        WaitHandle.WaitAny(ev, WAKEUP_INTERVAL_MS, True)
                    End If
                Catch ex As System.Exception
                    ' An exception is logged and the loop continues, so one failure does not end
                    ' the thread.
                    Logger.Log(LogLevel.Exception, My.Resources.LogStrExceptionInThread, ex)
                End Try
            Loop Until bIsExiting
            ' The link is shut down only after the loop ends, so it stays open while the exit
            ' request is pending.
            mStnComm.Shutdown()
        End Sub

        ''' <summary>
        ''' Keeps every status field except IsOnLine, which is forced to False.
        ''' OnStationStatusUpdate locks the same object again on the same thread, which .NET
        ''' monitors allow.
        ''' </summary>
        Protected Sub mStnComm_ConnectionClosed(sender As StationComm)
            Dim TheStnStatus As StationStatus = New StationStatus

            ' Runs on the comm thread; the lock keeps the station thread's update from interleaving.
            SyncLock mStnStatus
                TheStnStatus.Copy(mStnStatus)
                TheStnStatus.IsOnLine = False
                OnStationStatusUpdate(TheStnStatus)
            End SyncLock
        End Sub

        ''' <summary>
        ''' Runs on the comm thread and only enqueues, so parsing never blocks the link.
        ''' </summary>
        Protected Sub mStnComm_DataReceived(sender As StationComm, Data As String)
            If Me.mRxDataQueue IsNot Nothing Then
                If Not mRxDataQueue.Enqueue(Data) Then
                    Logger.Log(LogLevel.Warning, "Rx Data Queue is full, station message data dropped")
                End If
            Else
                Logger.Log(LogLevel.Warning, "No associated Rx data queue, station message data dropped")
            End If
        End Sub
        Protected Sub ProcessStationMessage(XmlMsg As String)
            ' Captured before parsing and used as the base time that a TagStateChange tag age is
            ' subtracted from.
            Dim TagReadTime As DateTime = DateTime.Now
            Dim XmlDoc As XmlDocument

            If XmlMsg IsNot Nothing Then
                Try
                    XmlDoc = New XmlDocument()
                    XmlDoc.LoadXml(XmlMsg)
                    ' Dispatch is by the document's root element name, compared to names held in
                    ' resources.
                    Select Case XmlDoc.DocumentElement.Name
                        ' A heartbeat only marks the station online, keeping all other fields as
                        ' they were.
                        Case My.Resources.XmlHdrHeartbeat
                            Dim TheStnStatus As StationStatus = New StationStatus
                            SyncLock mStnStatus
                                TheStnStatus.Copy(mStnStatus)
                                TheStnStatus.IsOnLine = True
                                OnStationStatusUpdate(TheStnStatus)
                            End SyncLock
                        Case My.Resources.XmlHdrStatusUpdate
                            ' If parsing fails, BuildStationStatus returns Nothing and
                            ' OnStationStatusUpdate ignores it, so the stored status is left
                            ' unchanged.
                            Dim TheStnStatus As StationStatus = BuildStationStatus(XmlDoc)
                            OnStationStatusUpdate(TheStnStatus)
                        Case My.Resources.XmlHdrNewTagData
                            ' NewTagData is parsed from the raw string by TagObservation itself,
                            ' while TagStateChange goes through the local builder.
                            Dim TagObs As Lordezo.TagObservation = Lordezo.TagObservation.BuildTagObservationFromXml(XmlMsg)
                            ' A non-blank alias wins over the configured name; an alias of only
                            ' spaces falls back to Name. Either way the station name in the
                            ' message is overwritten.
                            If String.IsNullOrWhiteSpace(mStnConfig.StationAlias) Then
                                TagObs.StationName = mStnConfig.Name
                            Else
                                TagObs.StationName = mStnConfig.StationAlias
                            End If
                            OnTagObservation(TagObs)
                        Case My.Resources.XmlHdrTagStateChange
                            Dim TagObs As Lordezo.TagObservation = BuildTagObservationFromTagData(TagReadTime, XmlDoc)
                            If String.IsNullOrWhiteSpace(mStnConfig.StationAlias) Then
                                TagObs.StationName = mStnConfig.Name
                            Else
                                TagObs.StationName = mStnConfig.StationAlias
                            End If
                            OnTagObservation(TagObs)
                        Case Else
                            ' Unknown message types are logged and otherwise ignored.
                            Logger.Log(LogLevel.Warning, My.Resources.LogStrUnrecognizedStnMsgType, XmlDoc.DocumentElement.Name)
                    End Select
                Catch ex As System.Exception
                    ' Malformed XML or a failed conversion is logged here, and only that one
                    ' message is dropped.
                    Logger.Log(LogLevel.Exception, My.Resources.LogStrExceptionInThreadStnMsgProc, ex)
                End Try
            Else
                Logger.Log(LogLevel.Warning, My.Resources.LogStrNullXmlMsgInMsgProc)
            End If
        End Sub

        ''' <summary>
        ''' Callers pass a full status, not a delta; Nothing is ignored.
        ''' </summary>
        Protected Sub OnStationStatusUpdate(NewStnStatus As StationStatus)
            If NewStnStatus IsNot Nothing Then
                SyncLock mStnStatus
                    ' The event is created before mStnStatus is overwritten, so when it is built
                    ' it sees the old values alongside the new ones.
                    Dim StnStatusEvent As StationStatusEvent = New StationStatusEvent(mStnConfig, mStnStatus, NewStnStatus)
                    ' Copying in place keeps the lock object's identity stable.
                    mStnStatus.Copy(NewStnStatus)
                    ' Nothing is queued unless the event reports a state change.
                    If StnStatusEvent.AnyStateChanges() Then
                        OnStationStatusChanged(StnStatusEvent)
                    End If
                End SyncLock
            End If
        End Sub

        Protected Sub OnStationStatusChanged(StnStatusEvent As StationStatusEvent)
            If StnStatusEvent IsNot Nothing Then
                If mDataQueue IsNot Nothing Then
                    ' A failed enqueue is logged and the event is dropped; there is no retry.
                    If Not mDataQueue.Enqueue(StnStatusEvent) Then
                        Logger.Log(LogLevel.Warning, My.Resources.LogStrFailedEnqueueStnStatusEvent)
                    End If
                Else
                    Logger.Log(LogLevel.Warning, My.Resources.LogStrNoDataQueueForStnStatusEvent)
                End If
            End If
        End Sub

        Protected Sub OnTagObservation(TagObs As Lordezo.TagObservation)
            If TagObs IsNot Nothing Then
                If mDataQueue IsNot Nothing Then
                    ' Same drop-and-log rule as for status events.
                    If Not mDataQueue.Enqueue(TagObs) Then
                        Logger.Log(LogLevel.Warning, My.Resources.LogStrFailedEnqueueReaderEvent, TagObs)
                    End If
                Else
                    Logger.Log(LogLevel.Warning, My.Resources.LogStrNoDataQueueForReaderEvent, TagObs)
                End If
            End If
        End Sub

        Protected Function BuildStationStatus(XmlDoc As XmlDocument) As StationStatus
            Dim TheStnStatus As StationStatus
            Dim TheNode As XmlNode

            If XmlDoc Is Nothing Then Return Nothing
            Try
                TheStnStatus = New StationStatus
                ' Online state comes from the link's connection state, not from the message.
                TheStnStatus.IsOnLine = mStnComm.IsConnected
                ' Each field is found by an XPath held in resources; a missing node leaves that
                ' field at its StationStatus default.
                TheNode = XmlDoc.SelectSingleNode(My.Resources.LogStrStnStatusUpTime)
                If TheNode IsNot Nothing Then
                    Try
                        TheStnStatus.UpTime = TimeSpan.Parse(TheNode.InnerText)
                    Catch ex As System.Exception
                        ' A bad uptime value only zeroes the uptime, and the rest of the status is
                        ' still read.
                        TheStnStatus.UpTime = TimeSpan.FromSeconds(0)
                    End Try
                End If
                TheNode = XmlDoc.SelectSingleNode(My.Resources.LogStrStnStatusIsEnabled)
                If TheNode IsNot Nothing Then
                    ' CBool accepts "True", "False" or numeric text ("1" gives True), but text
                    ' such as "yes" throws, and the outer catch then discards the whole status.
                    TheStnStatus.IsEnabled = CBool(TheNode.InnerText)
                End If
                TheNode = XmlDoc.SelectSingleNode(My.Resources.LogStrStnStatusIsRunning)
                If TheNode IsNot Nothing Then
                    TheStnStatus.IsRunning = CBool(TheNode.InnerText)
                End If
                TheNode = XmlDoc.SelectSingleNode(My.Resources.LogStrStnStatusReaderIsOnLine)
                If TheNode IsNot Nothing Then
                    TheStnStatus.ReaderIsOnLine = CBool(TheNode.InnerText)
                End If
                Return TheStnStatus
            Catch ex As System.Exception
                Logger.Log(LogLevel.Exception, My.Resources.LogStrExceptionInBuildStnStatus, ex)
                Return Nothing
            End Try
        End Function
        'Pass the XML doc that contained the TagStateChange or NewTagData message along with the timestamp for when the tag was processed.

        Protected Function BuildTagObservationFromTagData(Timestamp As DateTime, XmlDoc As XmlDocument) As Lordezo.TagObservation
            Dim TheTagObs As Lordezo.TagObservation
            Dim TheNode As XmlNode

            If XmlDoc Is Nothing Then Return Nothing
            Try
                TheTagObs = New Lordezo.TagObservation()
                TheNode = XmlDoc.SelectSingleNode(My.Resources.LogStrTagAge)   'LogStr tag is XML msg tag name, not .NET NameOf tag
                If TheNode IsNot Nothing Then
                    ' The age is in milliseconds: a read time of 10:00:00.500 with an age of 250
                    ' gives 10:00:00.250. Non-numeric text throws, and the observation comes back
                    ' as Nothing.
                    Dim TagAge As Double = CDbl(TheNode.InnerText)
                    TheTagObs.Timestamp = Timestamp.AddMilliseconds(-TagAge)
                Else
                    TheTagObs.Timestamp = Timestamp
                End If
                TheNode = XmlDoc.SelectSingleNode(My.Resources.LogStrTag)      'LogStr tag is XML msg tag name, not .NET NameOf tag
                If TheNode IsNot Nothing Then
                    TheTagObs.TagID = TheNode.InnerText
                End If
                TheNode = XmlDoc.SelectSingleNode(My.Resources.LogStrTagStationName)
                If TheNode IsNot Nothing Then
                    ' ProcessStationMessage replaces this name afterwards with the configured
                    ' alias or name, so this value is only interim.
                    TheTagObs.StationName = TheNode.InnerText
                Else
                    TheTagObs.StationName = My.Resources.UnknownStationName
                End If
                TheNode = XmlDoc.SelectSingleNode(My.Resources.LogStrTagReaderId)
                If TheNode IsNot Nothing Then
                    TheTagObs.ReaderId = CInt(TheNode.InnerText)
                End If
                ' A reader ID of zero, including an explicit 0 in the message, becomes 1.
                If TheTagObs.ReaderId = 0 Then TheTagObs.ReaderId = 1
                TheNode = XmlDoc.SelectSingleNode(My.Resources.LogStrAntennaId)
                If TheNode IsNot Nothing Then
                    TheTagObs.Antenna = CInt(TheNode.InnerText)
                End If
                ' A zero antenna number is likewise turned into 1.
                If TheTagObs.Antenna = 0 Then TheTagObs.Antenna = 1
                ' Every observation built here is typed as a feeder event, whatever the message
                ' type.
                TheTagObs.ObsType = Lordezo.TagObservation.ObservationType.FeederEvent
                'The following info is not visible to the TagStateChange/NewTagData message which only lists the reader, tag ID, tag state
                TheTagObs.Location = Nothing
                TheTagObs.UserId = Nothing
                TheTagObs.LocationCode = Nothing
                TheTagObs.DefectCode = Nothing
                TheTagObs.ProviderBasedScrap = False
                TheTagObs.Comment = Nothing
                Return TheTagObs
            Catch ex As System.Exception
                Logger.Log(LogLevel.Exception, My.Resources.LogStrExceptionInBuildTagObs, ex)
                Return Nothing
            End Try
        End Function
#End Region

    End Class

End Namespace
