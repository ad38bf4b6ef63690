Imports CabineTRACK_Host_App

''' <summary>
''' E-mail on a station's status change, through StationManager's status path to the SMTP server
''' (aiosmtpd, which prints each message it receives).
''' </summary>
Public Class EmailTests

    <Fact>
    Public Sub AStationGoingOnAndOffLineIsMailedOnlyWhenMailIsEnabled()
        EnsureSmtpServer()
        ' A GUID makes the subject unique, so ReceivedMails, given this subject, picks out only
        ' this run's mails from everything the server has printed.
        Dim Subject As String = "Station change " & Guid.NewGuid().ToString("N")
        Dim Changes As New Collections.Concurrent.ConcurrentQueue(Of String)
        Dim Mgr As TestStationManager = TestStationManager.Create({"StnQuiet", "Quiet line", "127.0.8.5", ""}, {"StnLoud", "Loud line", "127.0.8.6", ""})
        ' Each change is recorded as the name and state run together, e.g. "StnLoud" and True give
        ' "StnLoudTrue", which are the strings the waits below look for.
        AddHandler Mgr.StationConnectionStatusChanged, Sub(Stn) Changes.Enqueue(Stn.Name & Stn.IsOnLine)
        ' Sending a heartbeat on a new connection must bring the station on line, and closing that
        ' connection at End Using must take it off line again.
        Dim OnAndOffLine = Sub(Ip As String, Name As String)
                               Using Stn As New XmlStation(Ip, Mgr.XmlPort)
                                   Stn.Send("<Heartbeat/>")
                                   Assert.True(WaitFor(Function() Changes.Contains(Name & "True")))
                               End Using
                               Assert.True(WaitFor(Function() Changes.Contains(Name & "False")))
                           End Sub
        Try
            With My.Settings
                .Email_SMTPServerName = "127.0.0.1"
                .Email_FromAddress = "host@example.com"
                .Email_ToAddress = "ops@example.com"
                .Email_Subject = Subject
                .Email_Enabled = False
                OnAndOffLine("127.0.8.5", "StnQuiet")
                ' Mail is switched on only between the two stations, so the quiet station's two
                ' changes must send nothing.
                .Email_Enabled = True
                OnAndOffLine("127.0.8.6", "StnLoud")
            End With
            Dim Mails = Function() ReceivedMails(Subject)
            ' Two mails are expected, for the loud station's on-line and off-line changes, and
            ' Assert.All then checks that both name it.
            Assert.True(WaitFor(Function() Mails().Count = 2))
            Assert.All(Mails(), Sub(m) Assert.True(m.Contains("From: host@example.com") AndAlso m.Contains("To: ops@example.com") AndAlso m.Contains("StnLoud") AndAlso m.Contains("Loud line"), m))
        Finally
            My.Settings.Email_Enabled = False
            Mgr.Finish()
        End Try
    End Sub

End Class
