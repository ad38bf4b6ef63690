' Stand-in for the maker's RenleTro NAAP library (station sessions over TCP), written from how the
' program's files call it.
'
' Wire format (the project's own): a session is one TCP connection carrying frames. A frame is a
' 4-byte big-endian length N followed by N bytes of UTF-8 text: a header line, a line feed, then
' the body (which may be empty). The header lines are
'   START <channel> <channel type>   opens channel <channel> (a number chosen by the opener)
'   CLOSE <channel>                  closes it
'   MSG <channel> <number>           a message; the body is its payload
'   RPY <channel> <number>           the reply to message <number> on that channel; body = payload
' Frames longer than 16 MiB end the session.
'
' Server: New Listener(address, port), Start, BeginAcceptSession/EndAcceptSession, then Session.Start
' to begin reading; a START from the other side raises ChannelStarted, a MSG raises the channel's
' MSGReceived. Client: Session.Connect(localAddress, remoteAddress, port) returns a started session,
' StartChannel(type) opens a channel, Channel.SendMSG(payload, reply or Nothing) sends.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Namespace RenleTro.NAAP

    Public Class Listener
        Private ReadOnly mListener As TcpListener

        Public Sub New(Address As IPAddress, Port As Integer)
            mListener = New TcpListener(Address, Port)
        End Sub

        Public Sub Start()
            mListener.Start()
        End Sub

        Public Sub [Stop]()
            mListener.Stop()
        End Sub

        ''' <summary>The listening socket.</summary>
        Public ReadOnly Property Socket As Socket
            Get
                Return mListener.Server
            End Get
        End Property

        Public Function BeginAcceptSession(Callback As AsyncCallback, State As Object) As IAsyncResult
            Return mListener.BeginAcceptSocket(Callback, State)
        End Function

        ''' <summary>The session of the accepted connection; call its Start once its events are handled.</summary>
        Public Function EndAcceptSession(AsyncResult As IAsyncResult) As Session
            Return New Session(mListener.EndAcceptSocket(AsyncResult))
        End Function
    End Class

    Public Class Session
        Public Event Closed(Session As Session)
        Public Event ChannelStarted(Channel As Channel)
        Public Event ChannelClosed(Channel As Channel)

        Private Const MaxFrame As Integer = 16 * 1024 * 1024
        Private ReadOnly mSocket As Socket
        Private ReadOnly mStream As NetworkStream
        Private ReadOnly mRemote As IPEndPoint
        Private ReadOnly mSendLock As New Object
        Private ReadOnly mChannels As New Dictionary(Of Integer, Channel)
        Private mReader As Thread
        Private mNextChannel As Integer = 0
        Private mEnded As Integer

        Friend Sub New(Socket As Socket)
            mSocket = Socket
            mRemote = TryCast(Socket.RemoteEndPoint, IPEndPoint)
            mStream = New NetworkStream(Socket, True)
        End Sub

        ''' <summary>Connects to a listener (from LocalAddress when given) and returns the started session.</summary>
        Public Shared Function Connect(LocalAddress As IPAddress, RemoteAddress As IPAddress, Port As Integer) As Session
            Dim Sock As New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
            Try
                If LocalAddress IsNot Nothing Then Sock.Bind(New IPEndPoint(LocalAddress, 0))
                Sock.Connect(RemoteAddress, Port)
            Catch
                Sock.Close()
                Throw
            End Try
            Dim Sess As New Session(Sock)
            Sess.Start()
            Return Sess
        End Function

        Public ReadOnly Property Connected As Boolean
            Get
                Return Volatile.Read(mEnded) = 0 AndAlso mSocket.Connected
            End Get
        End Property

        Public ReadOnly Property RemoteEndPoint As IPEndPoint
            Get
                Return mRemote
            End Get
        End Property

        ''' <summary>Starts reading frames on a background thread (once).</summary>
        Public Sub Start()
            SyncLock mChannels
                If mReader IsNot Nothing Then Return
                mReader = New Thread(AddressOf ReadLoop)
                mReader.Name = "NAAP session " & If(mRemote IsNot Nothing, mRemote.ToString(), "")
                mReader.IsBackground = True
                mReader.Start()
            End SyncLock
        End Sub

        ''' <summary>Opens a channel of the given type from this side.</summary>
        Public Function StartChannel(ChannelType As String) As Channel
            Dim Ch As Channel
            SyncLock mChannels
                mNextChannel += 1
                Ch = New Channel(Me, mNextChannel, ChannelType)
                mChannels(Ch.Number) = Ch
            End SyncLock
            SendFrame("START " & Ch.Number.ToString() & " " & ChannelType, "")
            Return Ch
        End Function

        ''' <summary>Ends the session; ChannelClosed is raised for each open channel, then Closed.</summary>
        Public Sub Close()
            Try
                mSocket.Shutdown(SocketShutdown.Both)
            Catch ex As SocketException
            Catch ex As ObjectDisposedException
            End Try
            mStream.Close()
            If mReader Is Nothing OrElse mReader Is Thread.CurrentThread Then EndSession()
        End Sub

        Friend Sub SendFrame(Header As String, Body As String)
            Dim Data() As Byte = Encoding.UTF8.GetBytes(Header & vbLf & If(Body, ""))
            Dim Frame(Data.Length + 3) As Byte
            Frame(0) = CByte((Data.Length >> 24) And &HFF)
            Frame(1) = CByte((Data.Length >> 16) And &HFF)
            Frame(2) = CByte((Data.Length >> 8) And &HFF)
            Frame(3) = CByte(Data.Length And &HFF)
            Data.CopyTo(Frame, 4)
            Try
                SyncLock mSendLock
                    mStream.Write(Frame, 0, Frame.Length)
                End SyncLock
            Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is ObjectDisposedException
                Close()
                Throw New IOException("The NAAP session is closed.", ex)
            End Try
        End Sub

        Private Sub ReadLoop()
            Try
                Do
                    Dim Size() As Byte = ReadExactly(4)
                    If Size Is Nothing Then Exit Do
                    Dim Length As Integer = (CInt(Size(0)) << 24) Or (CInt(Size(1)) << 16) Or (CInt(Size(2)) << 8) Or Size(3)
                    If Length < 0 OrElse Length > MaxFrame Then Exit Do
                    Dim Data() As Byte = ReadExactly(Length)
                    If Data Is Nothing Then Exit Do
                    Dim Text As String = Encoding.UTF8.GetString(Data)
                    Dim Split As Integer = Text.IndexOf(vbLf)
                    Dim Header As String = If(Split < 0, Text, Text.Substring(0, Split))
                    Dim Body As String = If(Split < 0, "", Text.Substring(Split + 1))
                    Try
                        HandleFrame(Header.Split(New Char() {" "c}, 3), Body)
                    Catch ex As Exception When Not (TypeOf ex Is IOException OrElse TypeOf ex Is ObjectDisposedException)
                        Logger.Logger.Log(Logger.LogLevel.Error, "NAAP session {0}: frame '{1}' failed: {2}", mRemote, Header, ex)
                    End Try
                Loop
            Catch ex As IOException
            Catch ex As ObjectDisposedException
            End Try
            EndSession()
        End Sub

        Private Function ReadExactly(Count As Integer) As Byte()
            Dim Buffer(Count - 1) As Byte
            Dim Done As Integer = 0
            While Done < Count
                Dim N As Integer = mStream.Read(Buffer, Done, Count - Done)
                If N <= 0 Then Return Nothing
                Done += N
            End While
            Return Buffer
        End Function

        Private Sub HandleFrame(Parts() As String, Body As String)
            If Parts.Length < 2 Then Return
            Dim Number As Integer = Integer.Parse(Parts(1))
            Dim Ch As Channel = Nothing
            Select Case Parts(0)
                Case "START"
                    Ch = New Channel(Me, Number, If(Parts.Length > 2, Parts(2), ""))
                    SyncLock mChannels
                        mChannels(Number) = Ch
                    End SyncLock
                    RaiseEvent ChannelStarted(Ch)
                Case "CLOSE"
                    SyncLock mChannels
                        If mChannels.TryGetValue(Number, Ch) Then mChannels.Remove(Number)
                    End SyncLock
                    If Ch IsNot Nothing Then RaiseEvent ChannelClosed(Ch)
                Case "MSG", "RPY"
                    If Parts.Length < 3 Then Return
                    SyncLock mChannels
                        mChannels.TryGetValue(Number, Ch)
                    End SyncLock
                    If Ch Is Nothing Then Return
                    If Parts(0) = "MSG" Then
                        Ch.OnMessage(New Message(Ch, Integer.Parse(Parts(2)), Body))
                    Else
                        Ch.OnReply(Integer.Parse(Parts(2)), Body)
                    End If
            End Select
        End Sub

        Private Sub EndSession()
            If Interlocked.Exchange(mEnded, 1) <> 0 Then Return
            mStream.Close()
            Dim Open() As Channel
            SyncLock mChannels
                Open = mChannels.Values.ToArray()
                mChannels.Clear()
            End SyncLock
            Try
                For Each Ch As Channel In Open
                    RaiseEvent ChannelClosed(Ch)
                Next
                RaiseEvent Closed(Me)
            Catch ex As Exception
                Logger.Logger.Log(Logger.LogLevel.Error, "NAAP session {0}: a close handler failed: {1}", mRemote, ex)
            End Try
        End Sub
    End Class

    Public Class Channel
        Public Event MSGReceived(Channel As Channel, Msg As Message)

        Private ReadOnly mSession As Session
        Private ReadOnly mPending As New Dictionary(Of Integer, Reply)
        Private mNextMessage As Integer = 0

        Friend Sub New(Session As Session, Number As Integer, ChannelType As String)
            mSession = Session
            Me.Number = Number
            Me.ChannelType = ChannelType
        End Sub

        Friend ReadOnly Property Number As Integer

        Public ReadOnly Property ChannelType As String

        ''' <summary>Sends a message; Reply (when given) completes when the other side answers it.</summary>
        Public Sub SendMSG(Payload As String, Reply As Reply)
            Dim MsgNo As Integer = Interlocked.Increment(mNextMessage)
            If Reply IsNot Nothing Then
                SyncLock mPending
                    mPending(MsgNo) = Reply
                End SyncLock
            End If
            mSession.SendFrame("MSG " & Number.ToString() & " " & MsgNo.ToString(), Payload)
        End Sub

        Friend Sub SendRPY(MsgNo As Integer, Payload As String)
            mSession.SendFrame("RPY " & Number.ToString() & " " & MsgNo.ToString(), Payload)
        End Sub

        Friend Sub OnMessage(Msg As Message)
            RaiseEvent MSGReceived(Me, Msg)
        End Sub

        Friend Sub OnReply(MsgNo As Integer, Payload As String)
            Dim Waiting As Reply = Nothing
            SyncLock mPending
                If mPending.TryGetValue(MsgNo, Waiting) Then mPending.Remove(MsgNo)
            End SyncLock
            If Waiting IsNot Nothing Then Waiting.Complete(Payload)
        End Sub
    End Class

    Public Class Message
        Private ReadOnly mChannel As Channel
        Private ReadOnly mNumber As Integer

        Friend Sub New(Channel As Channel, Number As Integer, Payload As String)
            mChannel = Channel
            mNumber = Number
            Me.Payload = Payload
        End Sub

        Public ReadOnly Property Payload As String

        ''' <summary>Answers this message on its channel.</summary>
        Public Sub Reply(Payload As String)
            mChannel.SendRPY(mNumber, Payload)
        End Sub
    End Class

    ''' <summary>The answer to a sent message, once it has come.</summary>
    Public Class Reply
        Private ReadOnly mDone As New ManualResetEvent(False)
        Private mPayload As String

        Friend Sub New()
        End Sub

        Public ReadOnly Property Payload As String
            Get
                Return mPayload
            End Get
        End Property

        ''' <summary>Waits up to TimeoutSeconds for the answer; True once it has come.</summary>
        Public Function IsComplete(TimeoutSeconds As Integer, ExitContext As Boolean) As Boolean
            Return mDone.WaitOne(TimeSpan.FromSeconds(TimeoutSeconds), ExitContext)
        End Function

        Friend Sub Complete(Payload As String)
            mPayload = Payload
            mDone.Set()
        End Sub
    End Class

    <HideModuleName>
    Public Module NAAPFunctions
        ''' <summary>A reply to pass to Channel.SendMSG.</summary>
        Public Function PendingReply() As Reply
            Return New Reply()
        End Function
    End Module
End Namespace

Namespace RenleTro.NAAP.CabineTRACK
    Public NotInheritable Class NAAPv2Plugin
        Private Sub New()
        End Sub

        ''' <summary>The channel type of CabineTRACK station traffic.</summary>
        Public Const CabineTrackChannelType As String = "CabineTRACK"
    End Class

    <HideModuleName>
    Public Module StationMessages
        ''' <summary>Logs a station message (Debug level): who handled it, a note, and its payload.</summary>
        Public Sub LogStationMsg(Source As Object, Msg As Message, Note As String)
            Logger.Logger.Log(Logger.LogLevel.Debug, "{0}: {1}: {2}", Source, Note, If(Msg Is Nothing, Nothing, Msg.Payload))
        End Sub
    End Module
End Namespace
