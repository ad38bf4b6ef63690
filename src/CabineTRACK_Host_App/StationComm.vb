' Abstract connection to a station that hides the transport behind one interface. Subclasses
' supply the connection state, the remote endpoint, and Start and Shutdown. They report incoming
' text and closure by calling OnDataReceived and OnConnectionClosed, which raise the public events
' with this instance as sender. RemoteIPAddress and RemotePort are derived from RemoteEndPoint,
' with fixed fallbacks when it is Nothing.
Imports RenleTro
Imports System.Net.Sockets

Namespace CabineTRACK_Host_App
Public MustInherit Class StationComm

  Public Delegate Sub ConnectionClosedDelegate(sender As StationComm)
  Public Event ConnectionClosed As ConnectionClosedDelegate

  Public Delegate Sub DataReceivedDelegate(sender As StationComm, Data As String)
  Public Event DataReceived As DataReceivedDelegate

  Public MustOverride ReadOnly Property IsConnected As Boolean
  Public MustOverride ReadOnly Property RemoteEndPoint As Net.IPEndPoint
  Public ReadOnly Property RemoteIPAddress As String
    Get
      Dim ep As Net.IPEndPoint = RemoteEndPoint
      If ep IsNot Nothing Then
        Return ep.Address.ToString()
      End If
      Return Net.IPAddress.None.ToString()
    End Get
  End Property
  Public ReadOnly Property RemotePort As Integer
    Get
      Dim ep As Net.IPEndPoint = RemoteEndPoint
      If ep IsNot Nothing Then
        Return ep.Port
      End If
      ' Port 0 stands for an absent endpoint.
      Return 0
    End Get
  End Property

  Public MustOverride Sub Start()
  Public MustOverride Sub Shutdown()

  ''' <summary>
  ''' Subclasses call this from their transport handlers, so subscribers see the StationComm as
  ''' sender and not the underlying connection.
  ''' </summary>
  Protected Overridable Sub OnConnectionClosed()
    RaiseEvent ConnectionClosed(Me)
  End Sub

  Protected Overridable Sub OnDataReceived(Data As String)
    RaiseEvent DataReceived(Me, Data)
  End Sub


End Class
End Namespace
