Imports RenleTro.CabineTRACK
Imports RenleTro.CabineTRACK.AWC

Namespace CabineTRACK_Host_App
Public Class RFIDExportRecord

    Public Warehouse As String
    Public RunNumber As String
    Public ItemNumber As String
    Public TagId As String
    Public TimeStamp As Date
    Public StatusType As Char
    Public R2RSN As Char
    Public TransactionId As Integer = 0
    Public MfrCode As Short
    Public PlantCode As Short
    Public StationId As Short
    Public ShiftDate As DateTime
    Public Shift As Short
    Public SerialNumber As Integer
    Public RecordType As String
    Public ReadLocation As String
    Public GroupId As String
    Public LocationCode As String
    Public DefectCode As String
    Public Flag1 As Boolean
    Public UserId As String
    Public SentDate As DateTime

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Leaves RunNumber and Warehouse as Nothing and marks the read as STATUSTYPE_ROLL_COMPLETE.
    ''' </summary>
    Public Sub New(ByVal TimeStamp As Date, ByVal TagId As AWC96)
        Me.New(TimeStamp, TagId, Nothing, STATUSTYPE_ROLL_COMPLETE, Nothing)
    End Sub

    Public Sub New(ByVal TimeStamp As Date, ByVal TagId As AWC96, ByVal RunNumber As String, ByVal StatusType As Char, ByVal Warehouse As String)
        Me.Warehouse = Warehouse
        Me.RunNumber = RunNumber
        ' A missing tag gives empty strings, not Nothing, for ItemNumber and TagId.
        If TagId IsNot Nothing Then
            Me.ItemNumber = TagId.ItemID
            Me.TagId = TagId.ToString()
        Else
            Me.ItemNumber = ""
            Me.TagId = ""
        End If
        Me.TimeStamp = TimeStamp
        Me.StatusType = StatusType
    End Sub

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
        Me.SentDate = Nothing
    End Sub

    Public ReadOnly Property MfgCode As Short
        Get
            Return Me.MfrCode
        End Get
    End Property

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
        ' The "u" format writes TimeStamp unconverted with a trailing Z. R2RSN is not included.
        Return String.Format("Warehouse = ""{0}"", RunNumber = ""{1}"", ItemNumber = ""{2}"", TagId = ""{3}"", TimeStamp = ""{4:u}"", StatusType = ""{5}""",
                             Warehouse, RunNumber, ItemNumber, TagId, TimeStamp, StatusType)
    End Function

End Class
End Namespace
