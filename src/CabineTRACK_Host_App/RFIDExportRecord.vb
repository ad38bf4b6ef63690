' Holds one RFID tag read as public fields for export. The fields are filled from an AWC96 tag and
' rendered by ToString as quoted name/value pairs.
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

    Public Sub New()

    End Sub

    ''' <summary>
    ''' This short form leaves RunNumber and Warehouse as Nothing and sets StatusType to
    ''' STATUSTYPE_ROLL_COMPLETE.
    ''' </summary>
    Public Sub New(ByVal TimeStamp As Date, ByVal TagId As AWC96)
        Me.New(TimeStamp, TagId, Nothing, STATUSTYPE_ROLL_COMPLETE, Nothing)
    End Sub

    Public Sub New(ByVal TimeStamp As Date, ByVal TagId As AWC96, ByVal RunNumber As String, ByVal StatusType As Char, ByVal Warehouse As String)
        Me.Warehouse = Warehouse
        Me.RunNumber = RunNumber
        ' A missing tag gives empty strings rather than Nothing for ItemNumber and TagId.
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

    ''' <summary>
    ''' The {4:u} format writes the timestamp as yyyy-MM-dd HH:mm:ssZ without converting it to UTC,
    ''' and R2RSN is left out.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return String.Format("Warehouse = ""{0}"", RunNumber = ""{1}"", ItemNumber = ""{2}"", TagId = ""{3}"", TimeStamp = ""{4:u}"", StatusType = ""{5}""",
                             Warehouse, RunNumber, ItemNumber, TagId, TimeStamp, StatusType)
    End Function

End Class
End Namespace
