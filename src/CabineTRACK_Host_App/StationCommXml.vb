' Adapts an XmlConnection built on an accepted socket to StationComm. The constructor wraps the
' socket and subscribes to socket closure and incoming packets. Every received packet is first
' acknowledged by its sequence number, and only data packets pass their payload on as
' DataReceived. Closure raises ConnectionClosed. Start and Shutdown delegate to the XmlConnection.
Imports RenleTro
Imports System.Net.Sockets

Namespace CabineTRACK_Host_App
Public Class StationCommXml
  Inherits StationComm

  Protected mXmlComm As XmlConnection
  Protected mRemoteIPAddress As Net.IPAddress

  Public Sub New(Socket As Socket)
    MyBase.New()

    ' Both handlers are attached before Start can be called, so packets and closure arriving after
    ' Start reach this object.
    mXmlComm = New XmlConnection(Socket)
    AddHandler mXmlComm.SocketClosed, AddressOf mXmlComm_SocketClosed
    AddHandler mXmlComm.DataReceived, AddressOf mXmlComm_DataReceived

  End Sub


  Public Overrides ReadOnly Property IsConnected As Boolean
    Get
      If mXmlComm IsNot Nothing Then
        Return mXmlComm.IsConnected
      End If
      Return False
    End Get
  End Property

  Public Overrides ReadOnly Property RemoteEndPoint As Net.IPEndPoint
    Get
      If mXmlComm Is Nothing Then Return Nothing
      Return mXmlComm.RemoteEndPoint
    End Get
  End Property


  Public Overrides Sub Start()
    If mXmlComm Is Nothing Then Throw New ArgumentNullException("Station Comm is Null.")
    mXmlComm.Start()
  End Sub

  Public Overrides Sub Shutdown()
    If mXmlComm Is Nothing Then Throw New ArgumentNullException("Station Comm is Null.")
    ' Unlike StationCommNAAPv2, the connection reference is kept, so IsConnected and
    ' RemoteEndPoint still query it after Shutdown.
    mXmlComm.Shutdown()
  End Sub


  Protected Sub mXmlComm_SocketClosed(XmlConn As XmlConnection)
    OnConnectionClosed()
  End Sub

  Protected Sub mXmlComm_DataReceived(XmlConn As XmlConnection, RxPkt As XmlConnection.RxPacket)
    ' The acknowledgement is sent before the type check, so non-data packets are acknowledged as
    ' well.
    SendAck(RxPkt.SeqNum)

    ' Only data packets, whose type is empty, are passed on as DataReceived.
    If Not RxPkt.Type = "" Then Return

    OnDataReceived(RxPkt.Payload)
  End Sub


  Protected Sub SendAck(SeqNum As Integer)
    mXmlComm.SendAck(SeqNum)
  End Sub


End Class
End Namespace
