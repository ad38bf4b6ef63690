Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports CabineTRACK_Host_App
Imports RenleTro.NAAP
Imports RenleTro.NAAP.CabineTRACK

''' <summary>
''' Station connections through StationManager's own listeners: XML over TCP on ListenPort+1 and NAAP
''' on ListenPort, each station told apart by its loopback source address.
''' </summary>
Public Class StationTests
    Implements IDisposable

    Private ReadOnly Mgr As TestStationManager

    Public Sub New()
        Mgr = TestStationManager.Create({"StnXml", "Edge bander", "127.0.8.2", ""}, {"StnNaap", "Saw line", "127.0.8.3", "Alias3"})
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' xunit builds a new instance for each test, so each test gets a manager and station rows
        ' of its own, and Dispose tears them down again.
        Mgr.Finish()
    End Sub

    <Fact>
    Public Sub HeartbeatOverXmlPutsTheStationOnLineAndClosingTakesItOffLine()
        Using Stn As New XmlStation("127.0.8.2", Mgr.XmlPort)
            Stn.Send("<Heartbeat/>")
            Assert.True(WaitFor(Function() Mgr.Station("127.0.8.2").IsOnLine))
        End Using
        Assert.True(WaitFor(Function() Not Mgr.Station("127.0.8.2").IsOnLine))
    End Sub

    <Fact>
    Public Sub StatusUpdateOverNaapSetsTheFlagsAndClosingTakesItOffLine()
        Dim Sess As Session = NaapStation("127.0.8.3", "<StatusUpdate><UpTime>01:00:00</UpTime><IsEnabled>true</IsEnabled><IsRunning>true</IsRunning><ReaderIsOnLine>false</ReaderIsOnLine></StatusUpdate>")
        ' IsRunning is awaited together with IsOnLine so that the status update has been applied
        ' before the other two flags are read.
        Assert.True(WaitFor(Function() Mgr.Station("127.0.8.3").IsOnLine AndAlso Mgr.Station("127.0.8.3").StnStatus.IsRunning))
        Assert.True(Mgr.Station("127.0.8.3").StnStatus.IsEnabled)
        Assert.False(Mgr.Station("127.0.8.3").StnStatus.ReaderIsOnLine)
        Sess.Close()
        Assert.True(WaitFor(Function() Not Mgr.Station("127.0.8.3").IsOnLine))
    End Sub

    <Fact>
    Public Sub NewTagDataAddsATagHistoryRowUnderTheStationAlias()
        ' Each NewTag call returns a different tag, so the TagHistory query matches only the row
        ' this test causes.
        Dim Tag As String = TestStationManager.NewTag(1234)
        ' The message names the station "Other", yet the row is expected under "Alias3", the alias
        ' stored for 127.0.8.3.
        NaapStation("127.0.8.3", "<NewTagData><Tag>" & Tag & "</Tag><StationName>Other</StationName></NewTagData>")
        Assert.True(WaitFor(Function() QueryColumn("SELECT StationName FROM TagHistory WHERE TagId = '" & Tag & "'").Contains("Alias3")))
    End Sub

    <Fact>
    Public Sub TagStateChangeAddsATagHistoryRowUnderTheStationName()
        Dim Tag As String = TestStationManager.NewTag(1234)
        Using Stn As New XmlStation("127.0.8.2", Mgr.XmlPort)
            Stn.Send("<TagStateChange><Tag>" & Tag & "</Tag><ReaderId>2</ReaderId><Antenna>3</Antenna></TagStateChange>")
            Assert.True(WaitFor(Function() QueryColumn("SELECT StationName FROM TagHistory WHERE TagId = '" & Tag & "'").Contains("StnXml")))
        End Using
    End Sub

    <Fact>
    Public Sub AConnectionFromAnUnknownAddressIsClosedAndLogged()
        ' Create inserted no row for 127.0.8.9. The capture is installed before connecting so that
        ' the log line for the rejected address is collected.
        Using Log As New LogCapture(), Stn As New XmlStation("127.0.8.9", Mgr.XmlPort)
            Assert.True(Stn.ClosedByHost())
            Assert.True(WaitFor(Function() Log.Contains("127.0.8.9")))
        End Using
    End Sub

    <Fact>
    Public Sub AReconnectingStationKeepsItsStationControl()
        Dim Ctrl As StationControl
        Using Stn As New XmlStation("127.0.8.2", Mgr.XmlPort)
            Stn.Send("<Heartbeat/>")
            Assert.True(WaitFor(Function() Mgr.Station("127.0.8.2").IsOnLine))
            ' The StationControl of the first connection is kept so that Assert.Same can check
            ' that the reconnect reuses the same object.
            Ctrl = Mgr.Station("127.0.8.2").StnCtrl
        End Using
        Assert.True(WaitFor(Function() Not Mgr.Station("127.0.8.2").IsOnLine))
        Using Stn As New XmlStation("127.0.8.2", Mgr.XmlPort)
            Stn.Send("<Heartbeat/>")
            Assert.True(WaitFor(Function() Mgr.Station("127.0.8.2").IsOnLine))
        End Using
        Assert.Same(Ctrl, Mgr.Station("127.0.8.2").StnCtrl)
    End Sub

    Private Function NaapStation(Ip As String, Message As String) As Session
        Dim Sess As Session = Session.Connect(IPAddress.Parse(Ip), IPAddress.Loopback, Mgr.NaapPort)
        Sess.StartChannel(NAAPv2Plugin.CabineTrackChannelType).SendMSG(Message, Nothing)
        ' Registering the close lets Finish end the session before Shutdown, even when a test
        ' never closes it itself.
        Mgr.Closing.Add(AddressOf Sess.Close)
        Return Sess
    End Function

End Class

''' <summary>
''' A StationManager of the tests' own: the program's database (SQL stand-in) holding the given
''' stations (name, description, IP, alias), listening on free ports, with its list and data queue in
''' reach. Finish shuts it down and removes the stations.
''' </summary>
Public Class TestStationManager
    Inherits StationManager

    Public ReadOnly Closing As New List(Of Action)
    ''' <summary>
    ''' The port is picked at construction. XmlPort is derived from it, for example NaapPort 40000
    ''' gives XmlPort 40001.
    ''' </summary>
    Public ReadOnly NaapPort As Integer = FreePort()

    Public ReadOnly Property XmlPort As Integer
        Get
            Return NaapPort + 1
        End Get
    End Property

    Public Shared Function Create(ParamArray Stations()() As String) As TestStationManager
        ' Rows left by an aborted run are deleted first, so the stations are not inserted twice.
        ExecuteSql("DELETE FROM Stations WHERE Location LIKE '127.0.8.%'")
        For Each Stn As String() In Stations
            ' The string array becomes String.Format's argument array, filling {0}..{3} as name,
            ' description, location and alias. The values are pasted unquoted, so they must not
            ' contain an apostrophe.
            ExecuteSql(String.Format("INSERT INTO Stations (Name, Description, Location, StationAlias) VALUES ('{0}', '{1}', '{2}', '{3}')", Stn))
        Next
        DBManager.GetInstance().OpenDatabase(EnsureSqlServer(), 30)
        Dim Mgr As New TestStationManager()
        ' ListenPort is set before Startup because the manager listens on ListenPort and
        ' ListenPort+1.
        CabineTRACK_Host_App.App.Configuration.ListenPort = Mgr.NaapPort
        Mgr.Startup()
        ' Tests must not connect until the inherited listener exists and is bound.
        Assert.True(WaitFor(Function() Mgr.mTcpListener IsNot Nothing AndAlso Mgr.mTcpListener.Server.IsBound))
        Return Mgr
    End Function

    Public Function Station(Ip As String) As StationInfo
        ' The list is also used by the manager's threads. First throws InvalidOperationException
        ' when no station has that address.
        SyncLock mStnInfoList
            Return mStnInfoList.First(Function(s) s.IPAddress = Ip)
        End SyncLock
    End Function

    ''' <summary>Hands a packet to the manager thread as a station control does.</summary>
    Public Sub Post(Packet As Object)
        Assert.True(mDataQueue.Enqueue(Packet))
    End Sub

    ''' <summary>A new AWC96 tag (24 hex digits) for the item number given; 0 gives "NRI".</summary>
    Public Shared Function NewTag(Item As Integer) As String
        ' The static local is initialised once, from the low 24 bits of TickCount, and each call
        ' then increments it.
        Static Serial As Integer = Environment.TickCount And &HFFFFFF
        Serial += 1
        ' The tag is 2 + 7 + 6 + 9 = 24 hex digits; item 1234 gives "0004D2". Serial values stay
        ' far below 9 hex digits.
        Return "35" & "0000001" & Item.ToString("X6") & Serial.ToString("X9")
    End Function

    Public Sub Finish()
        Closing.ForEach(Sub(a) a())
        Shutdown(30000)
        ExecuteSql("DELETE FROM Stations WHERE Location LIKE '127.0.8.%'")
    End Sub
End Class

''' <summary>A station speaking XML over TCP from a given loopback address, framed as XmlConnection reads it.</summary>
Public Class XmlStation
    Implements IDisposable

    Private ReadOnly Client As TcpClient
    Private Seq As Integer

    Public Sub New(Ip As String, Port As Integer)
        ' Port 0 lets the OS choose the local port, while the address fixes which station the host
        ' sees.
        Client = New TcpClient(New IPEndPoint(IPAddress.Parse(Ip), 0))
        Client.Connect(IPAddress.Loopback, Port)
    End Sub

    Public Sub Send(Message As String)
        ' The frame is "<>", then the sequence number, the character count and the message, each
        ' separated by ">". The first heartbeat is "<>0>12><Heartbeat/>". Under ASCII the
        ' character count equals the byte count.
        Dim Packet As Byte() = Encoding.ASCII.GetBytes(String.Format("<>{0}>{1}>{2}", Seq, Message.Length, Message))
        Seq += 1
        Client.GetStream().Write(Packet, 0, Packet.Length)
    End Sub

    ''' <summary>True when the host closes the connection within 10 s.</summary>
    Public Function ClosedByHost() As Boolean
        Client.ReceiveTimeout = 10000
        Dim Buf(255) As Byte
        Try
            ' Any data received is drained, and Read returns 0 once the host closes the connection
            ' in order. A timeout surfaces as IOException and yields False.
            While Client.GetStream().Read(Buf, 0, Buf.Length) > 0
            End While
            Return True
        Catch ex As IOException
            Return False
        End Try
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Client.Close()
    End Sub
End Class

''' <summary>Collects what the program logs while it is in use (the default logger is put back on Dispose).</summary>
Public Class LogCapture
    Inherits RenleTro.Logger.Logger
    Implements IDisposable

    ''' <summary>
    ''' The field initialiser runs before the constructor body, so Previous holds the logger that
    ''' was installed before NALog is replaced.
    ''' </summary>
    Private ReadOnly Previous As RenleTro.Logger.Logger = NALog
    Private ReadOnly Lines As New List(Of String)

    Public Sub New()
        NALog = Me
    End Sub

    Protected Overrides Function LogMessage(Timestamp As Date, Level As RenleTro.Logger.LogLevel, Fmt As String, ParamArray Params() As Object) As Boolean
        SyncLock Lines
            ' The program logs from its own threads, so the list is guarded by the same lock that
            ' Contains uses.
            Lines.Add(String.Format(Fmt, Params))
        End SyncLock
        Return True
    End Function

    Public Function Contains(Text As String) As Boolean
        SyncLock Lines
            Return Lines.Any(Function(l) l.Contains(Text))
        End SyncLock
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        NALog = Previous
    End Sub
End Class
