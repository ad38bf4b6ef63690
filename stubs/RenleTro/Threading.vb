' Stand-in for the maker's RenleTro threading library, written from how the program's files call it.
Imports System.Threading
Imports RenleTro.Logger

Namespace RenleTro.Threading

    ''' <summary>
    ''' A named worker thread that runs ThreadMain. The manager is itself the wait handle of its exit
    ''' request: it is signalled once Shutdown is called, so a subclass can put Me, or any of
    ''' the event properties below (all the same handle), into a WaitAny array.
    ''' </summary>
    Public MustInherit Class ThreadManager
        Inherits EventWaitHandle

        Private ReadOnly mLock As New Object
        Private ReadOnly mInitEvent As New ManualResetEvent(False)
        Private ReadOnly mDoneEvent As New ManualResetEvent(False)
        Private mThread As Thread
        Private mShutdownSignalled As Integer

        Protected Sub New()
            MyBase.New(False, EventResetMode.ManualReset)
        End Sub

        Public MustOverride ReadOnly Property Name As String

        Protected MustOverride Sub ThreadMain()

#Region "Start and stop"
        ''' <summary>Starts the thread (a background thread named after Name); does nothing while it runs.</summary>
        Public Sub Start()
            SyncLock mLock
                If mThread IsNot Nothing AndAlso mThread.IsAlive Then Return
                Me.Reset()
                mInitEvent.Reset()
                mDoneEvent.Reset()
                mShutdownSignalled = 0
                mThread = New Thread(AddressOf Run)
                mThread.Name = Name
                mThread.IsBackground = True
                mThread.Start()
            End SyncLock
        End Sub

        Public Sub Startup()
            Start()
        End Sub

        Private Sub Run()
            Try
                ThreadMain()
            Catch ex As Exception
                Global.RenleTro.Logger.Logger.Log(LogLevel.Fatal, "{0}: thread ended by an exception: {1}", Name, ex)
            Finally
                mDoneEvent.Set()
            End Try
        End Sub

        ''' <summary>
        ''' Signals the exit request (once calling OnShutdownEventSet) and waits up to Timeout ms for the
        ''' thread to end; 0 only signals. True when the thread is not running any more.
        ''' </summary>
        Public Function Shutdown(Optional Timeout As Integer = 0) As Boolean
            Me.Set()
            If Interlocked.Exchange(mShutdownSignalled, 1) = 0 Then OnShutdownEventSet()
            Return JoinThread(Timeout)
        End Function

        ''' <summary>Waits up to Timeout ms for the thread to end; True when it is not running.</summary>
        Public Function JoinThread(Timeout As Integer) As Boolean
            Dim T As Thread = mThread
            If T Is Nothing Then Return True
            If T Is Thread.CurrentThread Then Return False
            Return T.Join(Timeout)
        End Function

        ''' <summary>Called once when the exit request is signalled, on the caller's thread.</summary>
        Protected Overridable Sub OnShutdownEventSet()
        End Sub

        ''' <summary>Asks every manager given to shut down and waits up to Timeout ms in all; True when all ended.</summary>
        Public Overloads Shared Function WaitAll(Timeout As Integer, Managers() As ThreadManager) As Boolean
            If Managers Is Nothing Then Return True
            For Each M As ThreadManager In Managers
                If M IsNot Nothing Then M.Shutdown()
            Next
            Dim Deadline As Date = Date.Now.AddMilliseconds(Timeout)
            Dim AllEnded As Boolean = True
            For Each M As ThreadManager In Managers
                If M IsNot Nothing Then
                    Dim Left As Integer = CInt(Math.Max(0, (Deadline - Date.Now).TotalMilliseconds))
                    If Not M.JoinThread(Left) Then AllEnded = False
                End If
            Next
            Return AllEnded
        End Function

        ''' <summary>True when the manager's exit request is signalled within Timeout ms.</summary>
        Public Shared Function WaitForExit(Manager As ThreadManager, Timeout As Integer, ExitContext As Boolean) As Boolean
            Return Manager.WaitOne(Timeout, ExitContext)
        End Function

        ''' <summary>Sleeps up to Milliseconds, waking early when exit is requested.</summary>
        Protected Sub Delay(Milliseconds As Integer)
            Me.WaitOne(Milliseconds)
        End Sub
#End Region

#Region "Events"
        ' The names below are the ones the subclasses use for the exit request; all are this handle.
        Protected ReadOnly Property ExitRequestedEvent As WaitHandle
            Get
                Return Me
            End Get
        End Property

        Protected ReadOnly Property GracefulShutdownEvent As WaitHandle
            Get
                Return Me
            End Get
        End Property

        Protected ReadOnly Property ShutdownEvent As WaitHandle
            Get
                Return Me
            End Get
        End Property

        ''' <summary>For the subclass to signal that its start-up is done.</summary>
        Protected ReadOnly Property ThreadInitEvent As ManualResetEvent
            Get
                Return mInitEvent
            End Get
        End Property

        ''' <summary>Signalled when ThreadMain has returned (a subclass may also set it itself).</summary>
        Protected ReadOnly Property ThreadShutdownCompleteEvent As ManualResetEvent
            Get
                Return mDoneEvent
            End Get
        End Property
#End Region

#Region "Logging from subclasses"
        Protected Sub LogMessage(Level As LogLevel, Fmt As String, ParamArray Params() As Object)
            Global.RenleTro.Logger.Logger.Log(Level, Fmt, Params)
        End Sub

        ' Logger(...) logs an entry; Logger (no arguments) is the default logger, so that
        ' Logger.Log(...) and Logger.LogEvent(...) keep working inside subclasses. L is it too.
        Protected Function Logger() As Global.RenleTro.Logger.Logger
            Return Global.RenleTro.Logger.Logger.NALog
        End Function

        Protected Sub Logger(Level As LogLevel, Fmt As String, ParamArray Params() As Object)
            Global.RenleTro.Logger.Logger.Log(Level, Fmt, Params)
        End Sub

        Protected Sub Logger(ex As Exception)
            Global.RenleTro.Logger.Logger.Log(LogLevel.Exception, "{0}", ex)
        End Sub

        ''' <summary>The default logger, for L.Log(...) calls.</summary>
        Protected ReadOnly Property L As Global.RenleTro.Logger.Logger
            Get
                Return Global.RenleTro.Logger.Logger.NALog
            End Get
        End Property
#End Region

        Protected Overrides Sub Dispose(explicitDisposing As Boolean)
            If explicitDisposing Then
                mInitEvent.Dispose()
                mDoneEvent.Dispose()
            End If
            MyBase.Dispose(explicitDisposing)
        End Sub
    End Class

    ''' <summary>
    ''' A bounded first-in first-out queue that is also a wait handle, signalled while it holds items.
    ''' Enqueue never blocks (False when full); Dequeue blocks until an item is there.
    ''' </summary>
    Public Class BlockingQueue(Of T)
        Inherits EventWaitHandle

        Private ReadOnly mItems As New Queue(Of T)
        Private ReadOnly mCapacity As Integer

        Public Sub New(Capacity As Integer)
            MyBase.New(False, EventResetMode.ManualReset)
            If Capacity < 1 Then Throw New ArgumentOutOfRangeException(NameOf(Capacity))
            mCapacity = Capacity
        End Sub

        Public Function Enqueue(Item As T) As Boolean
            SyncLock mItems
                If mItems.Count >= mCapacity Then Return False
                mItems.Enqueue(Item)
                Me.Set()
                Monitor.PulseAll(mItems)
            End SyncLock
            Return True
        End Function

        Public Function Dequeue() As T
            SyncLock mItems
                While mItems.Count = 0
                    Monitor.Wait(mItems)
                End While
                Dim Item As T = mItems.Dequeue()
                If mItems.Count = 0 Then Me.Reset()
                Return Item
            End SyncLock
        End Function

        Public ReadOnly Property IsEmpty As Boolean
            Get
                SyncLock mItems
                    Return mItems.Count = 0
                End SyncLock
            End Get
        End Property

        Public ReadOnly Property DataAvailableEvent As System.Threading.WaitHandle
            Get
                Return Me
            End Get
        End Property
    End Class
End Namespace
