' Holds a station's online, enabled, running and reader-online flags plus its uptime, and records
' transitions between two such snapshots. StationStatusEvent compares an old and a new
' StationStatus flag by flag when it is constructed. AnyStateChanges then reports whether at least
' one of the four flags differed; uptime plays no part in that check. StationStatus supplies value
' equality over all five fields through Compare, CompareTo and the = and <> operators.
Namespace CabineTRACK_Host_App
Public Class StationStatusEvent
    ''' <summary>
    ''' Set when the event object is created, not when the station reported its status.
    ''' </summary>
    Public Timestamp As Date = Date.Now
    Public StnConfig As StationConfig
    Public NewStatus As StationStatus
    Public IsOnLineChanged As Boolean
    Public IsEnabledChanged As Boolean
    Public IsRunningChanged As Boolean
    Public ReaderOnLineChanged As Boolean

    Public Sub New()
    End Sub

    Public Sub New(StnConfig As StationConfig)
        Me.StnConfig = StnConfig
    End Sub

    Public Sub New(StnConfig As StationConfig, OldStnStatus As StationStatus, NewStnStatus As StationStatus)
        Me.StnConfig = StnConfig
        ' This is stored before the Nothing substitution below, so NewStatus stays Nothing if
        ' Nothing was passed.
        Me.NewStatus = NewStnStatus

        ' A missing snapshot counts as all flags off, so going from Nothing to an online status
        ' sets IsOnLineChanged.
        If OldStnStatus Is Nothing Then OldStnStatus = New StationStatus
        If NewStnStatus Is Nothing Then NewStnStatus = New StationStatus

        ' This parses as (old = new) = False, so it is true only when the flag differs: old False
        ' and new True gives False = False, which is True.
        IsOnLineChanged = OldStnStatus.IsOnLine = NewStnStatus.IsOnLine = False
        IsEnabledChanged = OldStnStatus.IsEnabled = NewStnStatus.IsEnabled = False
        IsRunningChanged = OldStnStatus.IsRunning = NewStnStatus.IsRunning = False
        ReaderOnLineChanged = OldStnStatus.ReaderIsOnLine = NewStnStatus.ReaderIsOnLine = False

    End Sub

    Public Function AnyStateChanges() As Boolean
        Return IsOnLineChanged = True Or IsEnabledChanged = True Or IsRunningChanged = True Or ReaderOnLineChanged = True
    End Function

End Class

<DebuggerDisplay("{ToString(),nq}")>
Public Class StationStatus

    Public Const MAX_EMS_NODES As Integer = 4


    Public UpTime As TimeSpan
    Public IsOnLine As Boolean
    Public IsEnabled As Boolean
    Public IsRunning As Boolean
    Public ReaderIsOnLine As Boolean


    ''' <summary>
    ''' A new status with every flag off, shown for a station that has reported nothing yet.
    ''' </summary>
    Public Shared ReadOnly Property Idle As StationStatus
        Get
            ' Each read builds a fresh instance, so changing it affects no other caller.
            Return New StationStatus
        End Get
    End Property

    ''' <summary>
    ''' Overwrites this instance's fields in place, so references already held to it see the new
    ''' values.
    ''' </summary>
    Public Sub Copy(StnStatus As StationStatus)
        UpTime = StnStatus.UpTime
        IsOnLine = StnStatus.IsOnLine
        IsEnabled = StnStatus.IsEnabled
        IsRunning = StnStatus.IsRunning
        ReaderIsOnLine = StnStatus.ReaderIsOnLine
    End Sub

    ''' <summary>
    ''' Leaves this instance equal, under Compare, to a new Idle status.
    ''' </summary>
    Public Sub Reset()
        UpTime = TimeSpan.Zero
        IsOnLine = False
        IsEnabled = False
        IsRunning = False
        ReaderIsOnLine = False
    End Sub

    Public Overrides Function ToString() As String
        Dim s As String = "[{0}] : [{1}] : [{2}] : [{3}]"
        Dim args(3) As Object
        ' For example, online, enabled, not running and reader off gives "[Online] : [Enabled] :
        ' [Stopped] : [ReaderOffLine]".
        args(0) = If(Not IsOnLine, "Offline", "Online")
        args(1) = If(IsEnabled, "Enabled", "Disabled")
        args(2) = If(IsRunning, "Running", "Stopped")
        args(3) = If(ReaderIsOnLine, "ReaderOnLine", "ReaderOffLine")

        Return String.Format(s, args)
    End Function

    Public Shared Function Compare(ss1 As StationStatus, ss2 As StationStatus) As Boolean
        ' Both arguments must be non-Nothing, since fields of each are read; And does not
        ' short-circuit, so all five comparisons run.
        Return ss1.UpTime = ss2.UpTime And ss1.IsOnLine = ss2.IsOnLine And ss1.IsEnabled = ss2.IsEnabled And ss1.IsRunning = ss2.IsRunning And ss1.ReaderIsOnLine = ss2.ReaderIsOnLine
    End Function

    Public Function CompareTo(StnStatus As StationStatus) As Boolean
        Return StationStatus.Compare(Me, StnStatus)
    End Function

    Public Shared Operator =(ss1 As StationStatus, ss2 As StationStatus) As Boolean
        Return StationStatus.Compare(ss1, ss2)
    End Operator

    Public Shared Operator <>(ss1 As StationStatus, ss2 As StationStatus) As Boolean
        Return StationStatus.Compare(ss1, ss2) = False
    End Operator

End Class

End Namespace
