' Runs the host's top-level manager as one shared instance on its own worker thread. ThreadMain
' starts the station manager and the data snapshot manager, signals that initialization is done,
' then blocks until the shutdown event is set, stops both managers and signals completion. While
' it runs, each station event from the station manager is re-raised unchanged through the matching
' event here, so consumers can subscribe to this class instead of the station manager.
' UpdateStationList works only after initialization has run.
Option Explicit On
Option Strict On

Imports System.Threading
Imports RenleTro.Logger
Imports RenleTro.Threading

Namespace CabineTRACK_Host_App
    Public Class SystemManager
        Inherits ThreadManager

        Public Event StationAdded As StationManager.StationUpdateDelegate
        Public Event StationModified As StationManager.StationUpdateDelegate
        Public Event StationRemoved As StationManager.StationUpdateDelegate
        Public Event StationConnectionStatusChanged As StationManager.StationConnectionStatusChangedDelegate
        Public Event StationStatusChanged As StationManager.StationStatusChangedDelegate

        Protected _stationManager As StationManager
        Protected _dataSnapshotManager As DataSnapshotManager

        ''' <summary>
        ''' The one instance is created when the type initializes; the protected constructor keeps
        ''' outside code from making another.
        ''' </summary>
        Protected Shared Instance As New SystemManager()

        Protected Sub New()
        End Sub

        Public Shared Function GetInstance() As SystemManager
            Return Instance
        End Function

        ''' <summary>
        ''' Valid only after InitManager has set _stationManager; called earlier, it throws a
        ''' NullReferenceException.
        ''' </summary>
        Public Sub UpdateStationList()
            _stationManager.UpdateStationList()
        End Sub

        Public Overrides ReadOnly Property Name As String
            Get
                Return "System Manager"
            End Get
        End Property

        Protected Overrides Sub ThreadMain()
            InitManager()
            ' Set only after both managers have started, so anything waiting on this event finds
            ' them running.
            ThreadInitEvent.Set()

            Dim WaitArray(0) As WaitHandle
            WaitArray(0) = ShutdownEvent

            ' The zero-timeout check returns at once, and WaitAny then blocks until ShutdownEvent
            ' is signaled, so the loop does not spin.
            While Not ShutdownEvent.WaitOne(0, True)
                WaitHandle.WaitAny(WaitArray)
            End While

            ShutdownManager()
            ThreadShutdownCompleteEvent.Set()
        End Sub

        Protected Sub InitManager()
            Log(LogLevel.Info, "Initializing System Manager")

            '  Start Station Manager
            _stationManager = StationManager.GetInstance()
            ' Handlers are attached before Startup so that events raised during startup reach this
            ' class's subscribers.
            AddHandler _stationManager.StationAdded, AddressOf mStnMgr_StationAdded
            AddHandler _stationManager.StationModified, AddressOf mStnMgr_StationModified
            AddHandler _stationManager.StationRemoved, AddressOf mStnMgr_StationRemoved
            AddHandler _stationManager.StationConnectionStatusChanged, AddressOf mStnMgr_StationConnectionStatusChanged
            AddHandler _stationManager.StationStatusChanged, AddressOf mStnMgr_StationStatusChanged
            _stationManager.Startup()

            ' The snapshot copy runs beside the station manager, on the snapshot settings.
            _dataSnapshotManager = New DataSnapshotManager(My.Settings.SnapshotSrcSqlConnectionString, My.Settings.SnapshotDstSqlConnectionString, App.Configuration.SnapshotTableNames.Split(","c).ToList())
            _dataSnapshotManager.Startup()

        End Sub

        Protected Sub ShutdownManager()
            Log(LogLevel.Info, "Shutting down the System Manager")

            ' Both managers are told to stop before any wait, and only the station manager's
            ' thread is joined, for at most 200 ms.
            _stationManager.Shutdown()
            _dataSnapshotManager.Shutdown()
            ' The join's result is not checked, so shutdown goes on whether or not it succeeds.
            _stationManager.JoinThread(200)

        End Sub

        ''' <summary>
        ''' Each relay re-raises on the thread that raised the station manager's event and passes
        ''' the same StationInfo.
        ''' </summary>
        Public Sub mStnMgr_StationAdded(StnInfo As StationInfo)
            RaiseEvent StationAdded(StnInfo)
        End Sub

        Public Sub mStnMgr_StationModified(StnInfo As StationInfo)
            RaiseEvent StationModified(StnInfo)
        End Sub

        Public Sub mStnMgr_StationRemoved(StnInfo As StationInfo)
            RaiseEvent StationRemoved(StnInfo)
        End Sub

        Public Sub mStnMgr_StationConnectionStatusChanged(StnInfo As StationInfo)
            RaiseEvent StationConnectionStatusChanged(StnInfo)
        End Sub

        Public Sub mStnMgr_StationStatusChanged(StnInfo As StationInfo)
            RaiseEvent StationStatusChanged(StnInfo)
        End Sub

    End Class
End Namespace
