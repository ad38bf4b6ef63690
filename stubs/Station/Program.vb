' Stand-in for an RFID station (a device), for trying the host without hardware. It connects to the
' host from a given loopback address, sends the messages it is given and prints what the host sends
' back.
'
'   mono Station.exe xml|naap <local-ip> <host-ip>:<port> <message|@file|wait:ms> ... [--hold seconds]
'
' xml  : the host's plain TCP port (ListenPort + 1); each message goes out as a data packet
'        "<>" seq ">" length ">" message, the framing the host's XmlConnection reads.
' naap : the host's NAAP port (ListenPort); each message goes out as a MSG on a CabineTRACK channel.
' A message is an XML document such as <Heartbeat/>; @file sends each non-empty line of the file;
' wait:ms pauses. After the last message the connection stays open for --hold seconds (default 2)
' and is then closed, which the host sees as the station going off-line.
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports RenleTro.NAAP
Imports RenleTro.NAAP.CabineTRACK

Module Program

    Function Main(args As String()) As Integer
        If args.Length < 3 Then
            Console.Error.WriteLine("usage: Station.exe xml|naap <local-ip> <host-ip>:<port> <message|@file|wait:ms> ... [--hold seconds]")
            Return 2
        End If
        Dim hold As Integer = 2
        Dim messages As New List(Of String)
        Dim i As Integer = 3
        While i < args.Length
            If args(i) = "--hold" Then
                hold = CInt(args(i + 1))
                i += 1
            ElseIf args(i).StartsWith("@") Then
                messages.AddRange(File.ReadAllLines(args(i).Substring(1)).Where(Function(l) l.Trim() <> ""))
            Else
                messages.Add(args(i))
            End If
            i += 1
        End While
        Dim hostParts As String() = args(2).Split(":"c)
        Dim local As New IPEndPoint(IPAddress.Parse(args(1)), 0)
        Dim remote As New IPEndPoint(IPAddress.Parse(hostParts(0)), CInt(hostParts(1)))
        If args(0) = "naap" Then
            Return RunNaap(local, remote, messages, hold)
        End If
        Return RunXml(local, remote, messages, hold)
    End Function

    Private Function RunXml(local As IPEndPoint, remote As IPEndPoint, messages As List(Of String), hold As Integer) As Integer
        Using client As New TcpClient(local)
            client.Connect(remote)
            Console.WriteLine("connected from {0} to {1}", local.Address, remote)
            Dim stream As NetworkStream = client.GetStream()
            Dim reader As New Thread(Sub()
                                         Dim buf(2047) As Byte
                                         Try
                                             Do
                                                 Dim n As Integer = stream.Read(buf, 0, buf.Length)
                                                 If n <= 0 Then Exit Do
                                                 Console.WriteLine("recv: {0}", Encoding.ASCII.GetString(buf, 0, n))
                                             Loop
                                         Catch ex As Exception
                                         End Try
                                     End Sub) With {.IsBackground = True}
            reader.Start()
            Dim seq As Integer = 0
            For Each msg As String In messages
                If msg.StartsWith("wait:") Then
                    Thread.Sleep(CInt(msg.Substring(5)))
                    Continue For
                End If
                Dim packet As Byte() = Encoding.ASCII.GetBytes(String.Format("<>{0}>{1}>{2}", seq, msg.Length, msg))
                stream.Write(packet, 0, packet.Length)
                Console.WriteLine("sent: {0}", msg)
                seq = (seq + 1) Mod 256
                Thread.Sleep(200)
            Next
            Thread.Sleep(hold * 1000)
        End Using
        Console.WriteLine("closed")
        Return 0
    End Function

    Private Function RunNaap(local As IPEndPoint, remote As IPEndPoint, messages As List(Of String), hold As Integer) As Integer
        Dim session As Session = Session.Connect(local.Address, remote.Address, remote.Port)
        Console.WriteLine("connected from {0} to {1}", local.Address, remote)
        Dim channel As Channel = session.StartChannel(NAAPv2Plugin.CabineTrackChannelType)
        AddHandler channel.MSGReceived, Sub(c, m) Console.WriteLine("recv: {0}", m.Payload)
        For Each msg As String In messages
            If msg.StartsWith("wait:") Then
                Thread.Sleep(CInt(msg.Substring(5)))
                Continue For
            End If
            channel.SendMSG(msg, Nothing)
            Console.WriteLine("sent: {0}", msg)
            Thread.Sleep(200)
        Next
        Thread.Sleep(hold * 1000)
        session.Close()
        Console.WriteLine("closed")
        Return 0
    End Function

End Module
