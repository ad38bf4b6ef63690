Imports System.Globalization
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports RenleTro.Logger
Imports RenleTro.Threading

Namespace CabineTRACK_Host_App
    Public Class XmlConnection
        Inherits ThreadManager

        Protected Const WAKEUP_INTERVAL_MS As Integer = 1000

        Protected Const RX_BUFFER_SIZE As Integer = 2048

        Protected mName As String

        ' Socket connection to the WCS system
        Protected mSocket As Socket

        Protected mRemoteEndPoint As IPEndPoint

        Protected mSendSocketError As SocketError

        Protected mRecvSocketError As SocketError

        Protected mRxData(RX_BUFFER_SIZE - 1) As Byte

        Protected mTxSeqNum As Byte = 0

        Protected mPktState As New RxPacketState()

        Protected mTxPingTimer As StartStopTimer

        Public Event SocketClosed(sender As XmlConnection)

        Public Event DataReceived(sender As XmlConnection, RxPkt As RxPacket)

        Public Sub New(Socket As Socket)
            If (Socket Is Nothing) Then
                Throw New ArgumentNullException("Socket")
            End If

            mSocket = Socket

            ' Cast in case socket is not TCP
            mRemoteEndPoint = TryCast(mSocket.RemoteEndPoint, IPEndPoint)

            mName = String.Format("TCPSocket_{0}", CInt(mSocket.Handle))
        End Sub

        ''' <summary>
        ''' Is socket still connected?
        ''' </summary>
        Public ReadOnly Property IsConnected As Boolean
            Get
                If (mSocket IsNot Nothing) Then
                    Return mSocket.Connected()
                Else
                    Return False
                End If
            End Get
        End Property

        ''' <summary>
        ''' Return remote endpoint info
        ''' </summary>
        Public ReadOnly Property RemoteEndPoint As IPEndPoint
            Get
                Return mRemoteEndPoint
            End Get
        End Property

        ''' <summary>
        ''' Return IP address as string
        ''' </summary>
        Public ReadOnly Property RemoteIPAddress As String
            Get
                Dim ep As IPEndPoint

                ep = Me.RemoteEndPoint

                If (ep IsNot Nothing) Then
                    Return ep.Address.ToString()
                Else
                    Return IPAddress.None.ToString()
                End If
            End Get
        End Property

        ''' <summary>
        ''' Thread name
        ''' </summary>
        Public Overrides ReadOnly Property Name As String
            Get
                Return mName
            End Get
        End Property

        ''' <summary>
        ''' Replace this connection's socket with another
        ''' </summary>
        ''' <param name="NewSocket">Socket to use from now on</param>
        Public Sub SetSocket(NewSocket As Socket)
            ' Close the current socket, if there is one
            If (mSocket IsNot Nothing) Then
                If (mSocket.Connected()) Then
                    mSocket.Shutdown(SocketShutdown.Both)
                End If
                mSocket.Close()
            End If

            If (NewSocket IsNot Nothing) Then
                If (NewSocket.Connected()) Then
                    mSocket = NewSocket
                    mRemoteEndPoint = TryCast(mSocket.RemoteEndPoint, IPEndPoint)
                    mName = String.Format("TCPSocket_{0}", CInt(mSocket.Handle))
                End If
            End If
        End Sub

        ''' <summary>
        ''' Format a Send Packet Message for the WCS system
        ''' </summary>
        Public Sub SendPacket(Type As String, Data As String)
            Me.Send("<" & Type & ">" & mTxSeqNum & ">" & Data.Length & ">" & Data)
        End Sub

        Public Sub SendAck(SeqNum As Integer)
            Me.SendPacket("ack", SeqNum)
        End Sub

        Protected Overrides Sub ThreadMain()
            Dim WaitHandles() As WaitHandle = New WaitHandle() {ShutdownEvent}
            Dim WakeUpInterval As TimeSpan
            Dim ExitLoop As Boolean = False
            Dim BytesRead As Integer

            Do
                Try
                    ' Wait for data to arrive on the TCP stream
                    If (mSocket.Connected()) Then
                        WakeUpInterval = TimeSpan.FromMilliseconds(WAKEUP_INTERVAL_MS)
                        mSocket.ReceiveTimeout = CInt(WakeUpInterval.TotalMilliseconds)

                        ' Create Tx ping timer
                        mTxPingTimer = New StartStopTimer(New TimerCallback(AddressOf TxPing), TimeSpan.FromMilliseconds(1000.0))

                        Try
                            Call mTxPingTimer.Stop() ' Construct and also stop

                            ' Read data from socket until we're no longer connected, which includes when we're shutting down
                            Do While (mSocket.Connected())
                                BytesRead = mSocket.Receive(mRxData, 0, mRxData.Length, SocketFlags.None, mRecvSocketError)

                                Select Case mRecvSocketError
                                    Case SocketError.Success
                                        Select Case BytesRead
                                            Case Is < 0 ' Log this as a warning
                                                L.Log(LogLevel.Warning, "RX Data length is less than zero!")

                                            Case 0
                                                ' The station closed its end: stop reading, so SocketClosed is raised.
                                                mSocket.Close()
                                                Exit Do

                                            Case Else
                                                ProcessRxData(mRxData, BytesRead)
                                        End Select

                                    Case SocketError.WouldBlock
                                        ' This can't happen

                                    Case SocketError.IOPending
                                        ' This can't happen

                                    Case SocketError.TimedOut
                                        ' Nothing to read

                                    Case Else
                                        ' Error of some kind
                                End Select
                            Loop
                        Catch ex As Exception
                            L.Log(LogLevel.Error, "Exception in XmlConnection.ThreadMain(): {0}", ex)
                        Finally
                            Call mTxPingTimer.Dispose()
                            RaiseEvent SocketClosed(Me)
                        End Try
                    Else
                        ' Let's not make this a busy wait
                        Me.Delay(WAKEUP_INTERVAL_MS)
                    End If

                    If (ShutdownEvent.WaitOne(0, False)) Then
                        ExitLoop = True
                    Else
                        WaitHandle.WaitAny(WaitHandles, WAKEUP_INTERVAL_MS, False)
                    End If
                Catch ex As Exception
                    L.Log(LogLevel.Error, "Exception in XmlConnection.ThreadMain(): {0}", ex)
                End Try
            Loop Until ExitLoop
        End Sub

        Protected Overrides Sub OnShutdownEventSet()
            If (mTxPingTimer IsNot Nothing) Then
                mTxPingTimer.Dispose()
            End If

            Call mSocket.Close() ' Also closes the NetworkStream, if we happen to be using streams
        End Sub

        Protected Sub Send(Str As String)
            Dim Data() As Byte

            Data = Encoding.ASCII.GetBytes(Str)

            Me.Send(Data, 0, Data.Length)
        End Sub

        Protected Sub Send(Buffer() As Byte, Offset As Integer, Size As Integer)
            If (Me.IsConnected()) Then
                mSocket.Send(Buffer, Offset, Size, SocketFlags.None, mSendSocketError)

                ' The worker thread creates the ping timer, and disposes of it once disconnected.
                If (mTxPingTimer IsNot Nothing) Then mTxPingTimer.Reset()
            End If
        End Sub

        Protected Sub ProcessRxData(RxData() As Byte, Count As Integer)
            Dim iLast As Integer
            Dim i As Integer
            Dim Ch As Char

            Try
                iLast = Count - 1

                For i = 0 To iLast
                    Ch = Convert.ToChar(RxData(i))

                    Select Case mPktState.State
                        Case 0
                            ' Ignore everything before the "<"
                            If (Ch = "<") Then
                                mPktState.State = 1
                                Continue For
                            End If

                            If (Debugger.IsAttached) Then Stop
                            Continue For

                        Case 1
                            ' Accumulate letters of Type
                            If (Char.IsLetter(Ch)) Then
                                mPktState.DataBuf.Append(Ch)
                                Continue For
                            End If

                            If (Ch = ">") Then
                                ' We have the whole Type
                                mPktState.RxPkt.Type = mPktState.DataBuf.ToString()

                                ' Get ready for the sequence number
                                mPktState.DataBuf.Length = 0
                                mPktState.State = 2

                                Continue For
                            End If

                            ' Ooops - Error, back to square 1
                            Me.LogProcessRxDataError(mPktState.State, Ch)

                            mPktState.Reset()

                            Continue For

                        Case 2
                            ' Accumulate digits of sequence number
                            If (Char.IsDigit(Ch)) Then
                                mPktState.DataBuf.Append(Ch)
                                Continue For
                            End If

                            If (Ch = ">") Then
                                ' We have the whole sequence number
                                If (Not Byte.TryParse(mPktState.DataBuf.ToString(), NumberStyles.None, CultureInfo.InvariantCulture, mPktState.RxPkt.SeqNum)) Then
                                    Me.LogProcessRxDataError(mPktState.State, Ch)

                                    mPktState.Reset()

                                    Continue For
                                End If

                                ' Get ready for the data length
                                mPktState.DataBuf.Length = 0
                                mPktState.State = 3

                                Continue For
                            End If

                            ' Ooops - Error, back to square 1
                            Me.LogProcessRxDataError(mPktState.State, Ch)

                            mPktState.Reset()

                            Continue For

                        Case 3
                            ' Accumulate digits of data length
                            If (Char.IsDigit(Ch)) Then
                                mPktState.DataBuf.Append(Ch)
                                Continue For
                            End If

                            If (Ch = ">") Then
                                ' We have the whole data length
                                If (Not Integer.TryParse(mPktState.DataBuf.ToString(), NumberStyles.None, CultureInfo.InvariantCulture, mPktState.DataLen)) Then
                                    Me.LogProcessRxDataError(mPktState.State, Ch)

                                    mPktState.Reset()

                                    Continue For
                                End If
                                If (mPktState.DataLen = 0) Then
                                    ' Things that don't do data
                                    ProcessRxPacket(mPktState.RxPkt)
                                    mPktState.Reset()

                                    Continue For
                                End If

                                ' Get ready for the data
                                mPktState.DataBuf.Length = 0
                                mPktState.State = 4

                                Continue For
                            End If

                            ' Ooops - Error, back to square 1
                            Me.LogProcessRxDataError(mPktState.State, Ch)

                            mPktState.Reset()

                            Continue For

                        Case 4
                            ' Pick up the first data character
                            If (Char.IsWhiteSpace(Ch)) Then
                                Continue For
                            End If

                            mPktState.DataBuf.Append(Ch)

                            mPktState.State = 5

                            Continue For

                        Case 5
                            ' Receive the data
                            If (mPktState.DataBuf.Length < mPktState.DataLen) Then
                                mPktState.DataBuf.Append(Ch)
                            End If

                            If (mPktState.DataBuf.Length <> mPktState.DataLen) Then
                                Continue For
                            End If

                            ' We have all the data
                            mPktState.RxPkt.Payload = mPktState.DataBuf.ToString()

                            ' Time to process the packet
                            ProcessRxPacket(mPktState.RxPkt)

                            mPktState.Reset()

                            Continue For
                    End Select

                    ' Mysterious state
                    Me.LogProcessRxDataError(mPktState.State, Ch)

                    mPktState.Reset()
                Next
            Catch ex As Exception
                L.Log(LogLevel.Error, "Exception in XmlConnection.ProcessRxData(): {0}", ex)

                mPktState.Reset()
            End Try
        End Sub

        Protected Sub LogProcessRxDataError(State As Integer, Ch As Char)
            L.Log(LogLevel.Warning, "Invalid character in State {0}:  '{1}'", State, CStr(Ch))
        End Sub

        Protected Sub ProcessRxPacket(RxPkt As RxPacket)
            ' As of this writing, the WCS never spontaneously sends an Ack on its own, so there is no need to handle
            ' Type = "Ack" or do not need to send ACK when requested.  The WCS does not expect it.
            Select Case RxPkt.Type
                Case ""
                    RaiseEvent DataReceived(Me, New RxPacket(RxPkt))

                Case "hb"

                Case Else
                    L.Log(LogLevel.Warning, "Unrecognized XML Packet Type: {0}", RxPkt.Type)
            End Select
        End Sub

        Protected Sub TxPing(Obj As Object)
            Static TxLock As Object = New Object()

            If (Monitor.TryEnter(TxLock)) Then
                Try
                    Me.SendPacket("hb", "")
                Finally
                    Monitor.Exit(TxLock)
                End Try
            End If
        End Sub

        Public Class RxPacket
            Public Type As String
            Public SeqNum As Byte
            Public Payload As String

            Public Sub New()
            End Sub

            Public Sub New(RxPkt As RxPacket)
                Me.Type = RxPkt.Type
                Me.SeqNum = RxPkt.SeqNum
                Me.Payload = RxPkt.Payload
            End Sub
        End Class

        Protected Class RxPacketState
            Public State As Integer = 0
            Public DataBuf As New StringBuilder()
            Public DataLen As Integer
            Public RxPkt As New RxPacket()

            Public Sub Reset()
                State = 0
                DataBuf.Length = 0
                RxPkt.Type = Nothing
                RxPkt.Payload = Nothing
            End Sub
        End Class

    End Class
End Namespace
