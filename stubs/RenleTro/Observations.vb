' Stand-in for the maker's RenleTro CabineTRACK observation types, written from how the program's
' files call them.
'
' XML of a tag observation, as BuildTagObservationFromXml reads it (the project's own format).
' The root element's name is not checked, so the station's message name can be the root; every
' field is a child element of the root, all optional except Tag:
'
'   <NewTagData>
'     <Timestamp>2024-05-01T10:00:00.250</Timestamp>   ISO 8601; "Z" or an offset may follow.
'                                                        Missing: the time the XML was read.
'     <Tag>35000001E00000ABC0001234</Tag>              24 hex digits (EPC) or 32 (PC, EPC, CRC);
'                                                        decoded as in Tags.vb
'     <StationName>Edgebander 2</StationName>
'     <ReaderId>1</ReaderId>  <Antenna>2</Antenna>      whole numbers, 0 when missing
'     <ObsType>Good</ObsType>                            an ObservationType name or number
'     <RunNumber>R1001</RunNumber>  <Warehouse>01</Warehouse>
'     <RsnCode>A</RsnCode>                               one character
'     <Location/>  <LocationCode/>  <DefectCode/>
'     <UserId/>  <Comment/>
'     <ProviderBasedScrap>false</ProviderBasedScrap>    true/false or 1/0, False when missing
'   </NewTagData>
'
' Text fields that are missing stay Nothing.
Imports System.Globalization
Imports System.Xml
Imports RenleTro.RFID.EPCglobal

Namespace RenleTro.CabineTRACK.AWC

    ''' <summary>One reading of a tag at a station (the fields every observation carries).</summary>
    Public Class TagObservation

        Public Enum ObservationType
            Unknown
            Good
            Maintenance
            Loaded
            Unloaded
            FBR
            RSN
            FeederEvent
        End Enum

        Private mTagID As String
        Private mTag As EPC96

        Public Property Timestamp As Date
        Public Property StationName As String
        Public Property ReaderId As Integer
        Public Property Antenna As Integer
        Public Property ObsType As ObservationType
        Public Property RunNumber As String
        Public Property Warehouse As String
        Public Property RsnCode As Char
        Public Property Location As String
        Public Property LocationCode As String
        Public Property DefectCode As String
        Public Property UserId As String
        Public Property ProviderBasedScrap As Boolean
        Public Property Comment As String

        ''' <summary>The tag as read (hex); setting it decodes Tag.</summary>
        Public Property TagID As String
            Get
                Return mTagID
            End Get
            Set(value As String)
                mTagID = value
                mTag = EPC96.Parse(value)
            End Set
        End Property

        ''' <summary>The decoded tag (an AWC96 or a plain EPC96), or Nothing when TagID is not a 96-bit EPC.</summary>
        Public ReadOnly Property Tag As EPC96
            Get
                Return mTag
            End Get
        End Property

        ''' <summary>Timestamp in local time (a UTC timestamp is converted).</summary>
        Public ReadOnly Property LocalTimestamp As Date
            Get
                Return If(Timestamp.Kind = DateTimeKind.Utc, Timestamp.ToLocalTime(), Timestamp)
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return String.Format(CultureInfo.InvariantCulture, "{0:yyyy-MM-dd HH:mm:ss.fff} {1} {2} reader {3} antenna {4} {5}",
                                 Timestamp, StationName, TagID, ReaderId, Antenna, ObsType)
        End Function
    End Class
End Namespace

Namespace RenleTro.CabineTRACK.Lordezo

    ' The class sits in a module so that a file importing both AWC and Lordezo still gets one
    ' TagObservation (the AWC one, which this class extends) without ambiguity.
    <HideModuleName>
    Public Module LordezoTypes

        ''' <summary>A tag observation as a Lordezo station reports it.</summary>
        Public Class TagObservation
            Inherits AWC.TagObservation

            ''' <summary>Reads an observation from the XML described at the top of this file.</summary>
            Public Shared Function BuildTagObservationFromXml(Xml As String) As TagObservation
                Dim Doc As New XmlDocument()
                Doc.LoadXml(Xml)
                Dim Root As XmlElement = Doc.DocumentElement
                Dim Text = Function(Name As String) As String
                               Dim Node As XmlNode = Root.SelectSingleNode(Name)
                               Return If(Node Is Nothing, Nothing, Node.InnerText.Trim())
                           End Function
                Dim Flag = Function(Name As String) As Boolean
                               Dim Value As String = Text(Name)
                               Return Not String.IsNullOrEmpty(Value) AndAlso XmlConvert.ToBoolean(Value.ToLowerInvariant())
                           End Function
                Dim Number = Function(Name As String) As Integer
                                 Dim Value As String = Text(Name)
                                 Return If(String.IsNullOrEmpty(Value), 0, Integer.Parse(Value, CultureInfo.InvariantCulture))
                             End Function

                Dim TagText As String = Text("Tag")
                If String.IsNullOrEmpty(TagText) Then Throw New FormatException("The observation has no Tag element.")

                Dim Obs As New TagObservation()
                Dim Stamp As String = Text("Timestamp")
                Obs.Timestamp = If(String.IsNullOrEmpty(Stamp), Date.Now, XmlConvert.ToDateTime(Stamp, XmlDateTimeSerializationMode.RoundtripKind))
                Obs.TagID = TagText
                Obs.StationName = Text("StationName")
                Obs.ReaderId = Number("ReaderId")
                Obs.Antenna = Number("Antenna")
                Dim TypeText As String = Text("ObsType")
                Obs.ObsType = If(String.IsNullOrEmpty(TypeText), ObservationType.Unknown,
                                 CType([Enum].Parse(GetType(ObservationType), TypeText, True), ObservationType))
                Obs.RunNumber = Text("RunNumber")
                Obs.Warehouse = Text("Warehouse")
                Dim Rsn As String = Text("RsnCode")
                If Not String.IsNullOrEmpty(Rsn) Then Obs.RsnCode = Rsn(0)
                Obs.Location = Text("Location")
                Obs.LocationCode = Text("LocationCode")
                Obs.DefectCode = Text("DefectCode")
                Obs.UserId = Text("UserId")
                Obs.Comment = Text("Comment")
                Obs.ProviderBasedScrap = Flag("ProviderBasedScrap")
                Return Obs
            End Function
        End Class
    End Module
End Namespace

Namespace RenleTro.CabineTRACK.CWS

    ''' <summary>The outcome of one production run: how many of its items were read good and bad.</summary>
    Public Class RunVerification
        Public Property Warehouse As String
        Public Property RunNumber As String
        Public Property CreateDate As Date
        Public Property RunQty As Integer
        Public Property NumberGood As Integer
        Public Property NumberBad As Integer
        ''' <summary>The number of the user who created the run.</summary>
        Public Property CreateUser As Integer

        Public Overrides Function ToString() As String
            Return String.Format(CultureInfo.InvariantCulture, "Warehouse={0}, RunNumber={1}, CreateDate={2:yyyy-MM-dd HH:mm:ss}, RunQty={3}, Good={4}, Bad={5}, CreateUser={6}",
                                 Warehouse, RunNumber, CreateDate, RunQty, NumberGood, NumberBad, CreateUser)
        End Function
    End Class
End Namespace
