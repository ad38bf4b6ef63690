' Adapts a NAAP session to StationComm. The constructor subscribes to session events, and only a
' started channel whose type equals NAAPv2Plugin.CabineTrackChannelType is kept in mChannel.
' Messages on that channel are logged and passed on as DataReceived with their payload, and its
' closing raises ConnectionClosed and drops the channel. SendMSG sends over the kept channel and
' waits for a reply, while SendRPY answers a received message. Shutdown closes the session and
' clears both fields, after which Start and Shutdown throw.
Imports RenleTro
Imports RenleTro.Logger
Imports RenleTro.NAAP
Imports RenleTro.NAAP.CabineTRACK
Imports System.Net.Sockets

Namespace CabineTRACK_Host_App
Public Class StationCommNAAPv2
  Inherits StationComm

  Protected mSession As NAAP.Session = Nothing
  Protected mChannel As NAAP.Channel = Nothing


  Public Sub New(Session As NAAP.Session)
    MyBase.New()

    ' A non-null session is required here, so the other members can rely on mSession until
    ' Shutdown clears it.
    If Session Is Nothing Then Throw New ArgumentNullException("Session is Null.")

    mSession = Session
    AddHandler mSession.Closed, AddressOf mSession_Closed
    AddHandler mSession.ChannelStarted, AddressOf mSession_ChannelStarted
    AddHandler mSession.ChannelClosed, AddressOf mSession_ChannelClosed
  End Sub

  Public Overrides ReadOnly Property IsConnected As Boolean
    Get
      If mSession IsNot Nothing Then
        Return mSession.Connected
      End If
      Return False
    End Get
  End Property

  Public Overrides ReadOnly Property RemoteEndPoint As Net.IPEndPoint
    Get
      If mSession Is Nothing Then Return Nothing
      Return mSession.RemoteEndPoint
    End Get
  End Property


  Public Overrides Sub Start()
    If mSession Is Nothing Then Throw New ArgumentNullException("Session is Null.")
    mSession.Start()

  End Sub

  Public Overrides Sub Shutdown()
    If mSession Is Nothing Then Throw New ArgumentNullException("Session is Null.")
    mSession.Close()
    ' With mSession cleared, IsConnected returns False and RemoteEndPoint returns Nothing from
    ' then on.
    mSession = Nothing
    mChannel = Nothing
  End Sub

  Protected Sub mSession_Closed(Session As Session)

  End Sub


  Protected Sub mSession_ChannelStarted(Channel As Channel)
    ' Channels of other types are ignored; a later channel of this type replaces mChannel.
    If Channel.ChannelType = NAAPv2Plugin.CabineTrackChannelType Then
      mChannel = Channel
      AddHandler mChannel.MSGReceived, AddressOf mChannel_MSGReceived
    End If
  End Sub

  Protected Sub mSession_ChannelClosed(Channel As Channel)
    If Channel.ChannelType = NAAPv2Plugin.CabineTrackChannelType Then
      ' ConnectionClosed is raised when the tracked channel type closes, not from the session's
      ' Closed event.
      OnConnectionClosed()
      RemoveHandler mChannel.MSGReceived, AddressOf mChannel_MSGReceived
      mChannel = Nothing
    End If
  End Sub

  Protected Sub mChannel_MSGReceived(Channel As Channel, Msg As NAAP.Message)
    ' The log entry carries local time to the millisecond.
    LogStationMsg(Me, Msg, "Received at " & Now.ToString("yyyy-MM-dd HH:mm:ss.fff"))
    OnDataReceived(Msg.Payload)

  End Sub


  Protected Sub SendMSG(MSGPayload As String, ByRef RPYPayload As String)
    ' With no channel or session, the method returns before RPYPayload is reset, so the caller's
    ' variable keeps its earlier value.
    If mChannel Is Nothing Then Return
    If mSession Is Nothing Then Return

    RPYPayload = Nothing

    Dim RPY As NAAP.Reply = PendingReply()

    mChannel.SendMSG(MSGPayload, RPY)
    ' If the reply completes, its payload is copied out. If it does not complete, or its payload
    ' is Nothing, an error is logged and RPYPayload stays Nothing.
    If RPY.IsComplete(5, True) Then
      RPYPayload = RPY.Payload
      If RPYPayload Is Nothing Then
        Log(LogLevel.Error, "Incorrect RPY Format")
        Return
      End If
    Else
      Log(LogLevel.Error, "Incorrect RPY Format")
      Return
    End If

  End Sub

  ''' <summary>
  ''' Replies directly on the given message, without checking mChannel or mSession.
  ''' </summary>
  Protected Sub SendRPY(Msg As NAAP.Message, RPYPayload As String)
    Msg.Reply(RPYPayload)
  End Sub


End Class
End Namespace
