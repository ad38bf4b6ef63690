Imports CabineTRACK_Host_App

''' <summary>
''' The Options dialog: its values, saving them where the program reads them, the connection test,
''' the prompt for an untested connection, and the test e-mail.
''' </summary>
Public Class OptionsTests
    Implements IDisposable

    ''' <summary>
    ''' This is the working connection string, and the tests below take it to contain the data
    ''' source read on the next line.
    ''' </summary>
    Private ReadOnly _goodConnStr As String = EnsureSqlServer()
    ''' <summary>
    ''' The data source is kept so Dispose can restore it after tests point the configuration at the
    ''' switched database.
    ''' </summary>
    Private ReadOnly _dataSource As String = CabineTRACK_Host_App.App.Configuration.SQLCabineTRACKDataSource
    ''' <summary>
    ''' IsUp starts False, so the switched database begins down.
    ''' </summary>
    Private ReadOnly _downDb As New SwitchedDatabase()

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The switched database is disposed first so its passed-through sockets close; then the
        ' windows close and threads end before the configuration is restored and Stations emptied.
        _downDb.Dispose()
        CloseAll()
        EnsureSqlServer()
        CabineTRACK_Host_App.App.Configuration.SQLCabineTRACKDataSource = _dataSource
        ExecuteSql("DELETE FROM Stations")
    End Sub

    Private Shared Function OpenOptions() As frmOptions
        ' Show rather than ShowDialog leaves the test thread free to set controls and click
        ' buttons directly.
        Dim dlg As New frmOptions()
        dlg.Show()
        Return dlg
    End Function

    <Fact>
    Public Sub OptionsReconnectsTheMainWindowWithTheTestedConnection()
        SetStations("Alpha", "10.0.0.1")
        ' Pointing at the down database before the main window opens makes its first connection
        ' fail, hence the red status.
        CabineTRACK_Host_App.App.Configuration.SQLCabineTRACKDataSource = _downDb.DataSource
        Dim main As frmMain = OpenMain()
        Assert.Equal(Color.Red, main.tsslDatabaseStatus.BackColor)

        Dim box As String = Nothing
        ' The menu opens Options modally, so the timer answers it. The inner handler is registered
        ' before the test click so that it answers that click's message box with OK.
        OnNextWindow(Sub(f)
                         Dim dlg As frmOptions = DirectCast(f, frmOptions)
                         dlg.tvwOptions.SelectedNode = dlg.tvwOptions.Nodes("tvnDatabase")
                         dlg.txtCabineTRACKDbConnStr.Text = _goodConnStr
                         OnNextWindow(Sub(b)
                                          box = b.Text
                                          b.DialogResult = DialogResult.OK
                                      End Sub)
                         dlg.btnTestCabineTRACKDbConnStr.PerformClick()
                         dlg.btnOK.PerformClick()
                     End Sub)
        ' PerformClick returns once the modal dialog has closed, so box is set by then.
        main.mnuToolsOptions.PerformClick()
        Assert.Equal("Test Connection", box)
        ' A fresh AppConfig reads the saved file, so this checks what OK wrote, not the in-memory
        ' configuration that still names the down database.
        Dim saved As New AppConfig()
        saved.Initialize()
        Assert.Equal(_dataSource, saved.SQLCabineTRACKDataSource)
        Assert.Equal(Color.Green, main.tsslDatabaseStatus.ForeColor)
        Assert.True(Pump(Function() main.lsvStations.Items.Count = 1))
    End Sub

    <Fact>
    Public Sub StationsAddedOnceTheDatabaseIsBackShowAfterOptionsOk()
        ' With no pairs given, SetStations only empties the table.
        SetStations()
        CabineTRACK_Host_App.App.Configuration.SQLCabineTRACKDataSource = _downDb.DataSource
        Dim main As frmMain = OpenMain()
        Assert.Equal(Color.Red, main.tsslDatabaseStatus.BackColor)

        ' The database comes up only after the main window has failed to reach it.
        _downDb.IsUp = True
        ' Skips the wait the connection pool keeps after a failed open (5 s and more).
        SqlClient.SqlConnection.ClearAllPools()
        OnNextWindow(Sub(f)
                         Dim dlg As frmEditStations = DirectCast(f, frmEditStations)
                         ' This is registered inside the Edit Stations handler so it answers the
                         ' Edit Station dialog that btnNew opens; Charlie is added while the main
                         ' window still shows the failed connection.
                         OnNextWindow(Sub(e)
                                          Dim edit As frmEditStation = DirectCast(e, frmEditStation)
                                          edit.txtName.Text = "Charlie"
                                          edit.txtIPAddress.Text = "10.0.0.3"
                                          edit.btnOK.PerformClick()
                                      End Sub)
                         dlg.btnNew.PerformClick()
                         dlg.btnClose.PerformClick()
                     End Sub)
        main.mnuToolsEditStations.PerformClick()
        ' OK is clicked with no connection test; the main window must then reconnect and list the
        ' new station.
        OnNextWindow(Sub(f) DirectCast(f, frmOptions).btnOK.PerformClick())
        main.mnuToolsOptions.PerformClick()
        Assert.Equal(Color.Green, main.tsslDatabaseStatus.ForeColor)
        Assert.True(Pump(Function() Names(main.lsvStations).Contains("Charlie")))
    End Sub

    <Fact>
    Public Sub SavedValuesLoadAndOkSavesTheEmailSettings()
        ' These values differ from those typed below, so loading and saving can each be told
        ' apart.
        My.Settings.Email_Enabled = False
        My.Settings.Email_SMTPServerName = "mail.example"
        My.Settings.Email_Subject = "Old subject"
        Dim dlg As frmOptions = OpenOptions()
        Assert.Contains("Data Source=" & _dataSource, dlg.txtCabineTRACKDbConnStr.Text)
        Assert.Equal("mail.example", dlg.txtSMTPServerName.Text)
        Assert.False(dlg.chkEnableEmailNotifications.Checked)

        ' Choosing a tree node shows that node's panel and hides the database panel.
        dlg.tvwOptions.SelectedNode = dlg.tvwOptions.Nodes("tvnEmailNotification")
        Assert.True(dlg.pnlEmailNotification.Visible)
        Assert.False(dlg.pnlDatabase.Visible)
        dlg.chkEnableEmailNotifications.Checked = True
        dlg.txtSMTPServerName.Text = "127.0.0.1"
        dlg.txtFromAddress.Text = "host@example.com"
        dlg.txtToAddress.Text = "ops@example.com"
        dlg.txtSubject.Text = "New subject"
        dlg.btnOK.PerformClick()
        Assert.True(dlg.IsDisposed)
        ' Reload rereads the stored settings, so the asserts see what OK saved rather than what is
        ' in memory.
        My.Settings.Reload()
        Assert.True(My.Settings.Email_Enabled)
        Assert.Equal("127.0.0.1", My.Settings.Email_SMTPServerName)
        Assert.Equal("host@example.com", My.Settings.Email_FromAddress)
        Assert.Equal("ops@example.com", My.Settings.Email_ToAddress)
        Assert.Equal("New subject", My.Settings.Email_Subject)
        ' Mail is switched off again so later status changes send nothing.
        My.Settings.Email_Enabled = False
    End Sub

    <Fact>
    Public Sub TestConnectionReportsAndAnUntestedChangeAsksBeforeSaving()
        Dim dlg As frmOptions = OpenOptions()
        Dim boxes As New List(Of String)
        ' Each call registers a one-shot handler before the click that opens a box; the handler
        ' records the box's title and closes it with the given result.
        Dim answer As Action(Of DialogResult) = Sub(result) OnNextWindow(Sub(b)
                                                                             boxes.Add(b.Text)
                                                                             b.DialogResult = result
                                                                         End Sub)
        dlg.tvwOptions.SelectedNode = dlg.tvwOptions.Nodes("tvnDatabase")
        ' The data source is swapped for the down database, whose dropped connection makes the
        ' test fail quickly.
        dlg.txtCabineTRACKDbConnStr.Text = _goodConnStr.Replace(_dataSource, _downDb.DataSource)
        answer(DialogResult.OK)
        dlg.btnTestCabineTRACKDbConnStr.PerformClick()
        answer(DialogResult.No)
        ' After a failed test, OK asks for confirmation; answering No must keep the dialog open on
        ' the database node with the data source unchanged.
        dlg.btnOK.PerformClick()
        Assert.Equal({"Database Connection Failed", "Confirm Database Connection"}, boxes)
        Assert.False(dlg.IsDisposed)
        Assert.Equal("tvnDatabase", dlg.tvwOptions.SelectedNode.Name)
        Assert.Equal(_dataSource, CabineTRACK_Host_App.App.Configuration.SQLCabineTRACKDataSource)

        dlg.txtCabineTRACKDbConnStr.Text = _goodConnStr
        answer(DialogResult.OK)
        dlg.btnTestCabineTRACKDbConnStr.PerformClick()
        ' After a successful test, OK saves without asking, so only the test's box is added,
        ' making three in all.
        dlg.btnOK.PerformClick()
        Assert.Equal("Test Connection", boxes(2))
        Assert.Equal(3, boxes.Count)
        Assert.True(dlg.IsDisposed)
    End Sub

    <Fact>
    Public Sub EmailCheckBoxEnablesTheEmailControls()
        Dim dlg As frmOptions = OpenOptions()
        dlg.chkEnableEmailNotifications.Checked = True
        ' All four e-mail controls follow the check box in both directions.
        Assert.True(dlg.txtSMTPServerName.Enabled AndAlso dlg.txtFromAddress.Enabled AndAlso dlg.txtToAddress.Enabled AndAlso dlg.txtSubject.Enabled)
        dlg.chkEnableEmailNotifications.Checked = False
        Assert.False(dlg.txtSMTPServerName.Enabled OrElse dlg.txtFromAddress.Enabled OrElse dlg.txtToAddress.Enabled OrElse dlg.txtSubject.Enabled)
    End Sub

    <Fact>
    Public Sub SendTestEmailArrivesAtTheSmtpServer()
        EnsureSmtpServer()
        ' A GUID subject picks this test's mail out of those the server printed.
        Dim subject As String = "Options test " & Guid.NewGuid().ToString("N")
        Dim dlg As frmOptions = OpenOptions()
        dlg.tvwOptions.SelectedNode = dlg.tvwOptions.Nodes("tvnEmailNotification")
        dlg.chkEnableEmailNotifications.Checked = True
        dlg.txtSMTPServerName.Text = "127.0.0.1"
        dlg.txtFromAddress.Text = "host@example.com"
        dlg.txtToAddress.Text = "ops@example.com"
        dlg.txtSubject.Text = subject
        Dim box As String = Nothing
        OnNextWindow(Sub(b)
                         ' The title and message text are joined so their start can be asserted;
                         ' MessageText reads the text by reflection.
                         box = b.Text & ": " & MessageText(b)
                         b.DialogResult = DialogResult.OK
                     End Sub)
        dlg.btnSendTestEmail.PerformClick()
        Assert.StartsWith("Send Test Email: ", box)
        Dim mail As Func(Of String) = Function() ReceivedMails(subject).FirstOrDefault()
        ' The mail can arrive after the click returns, so the server's output is polled.
        Assert.True(WaitFor(Function() mail() IsNot Nothing))
        Assert.Contains("From: host@example.com", mail())
        Assert.Contains("To: ops@example.com", mail())
    End Sub

End Class

''' <summary>
''' The database at an address of its own, down or up: while down it drops each connection at once
''' (on a closed port Mono's SqlClient retries for the whole connect timeout), while up it passes
''' each connection through to the SQL stand-in.
''' </summary>
Friend Class SwitchedDatabase
    Implements IDisposable

    ''' <summary>
    ''' Port 0 lets the system choose a free port, which is read back once the listener has started.
    ''' </summary>
    Private ReadOnly _listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
    ''' <summary>
    ''' Both ends of every passed-through connection are kept here for Dispose to close.
    ''' </summary>
    Private ReadOnly _passedThrough As New Collections.Concurrent.ConcurrentBag(Of Net.Sockets.TcpClient)
    Public IsUp As Boolean
    Public ReadOnly DataSource As String

    Public Sub New()
        Dim sqlPort As Integer = CInt(New SqlClient.SqlConnectionStringBuilder(EnsureSqlServer()).DataSource.Split(","c)(1))
        _listener.Start()
        DataSource = "127.0.0.1," & CType(_listener.LocalEndpoint, Net.IPEndPoint).Port
        ' The accept loop runs on a pool thread until _listener.Stop in Dispose makes
        ' AcceptTcpClient throw, which the empty Catch ends quietly.
        Threading.ThreadPool.QueueUserWorkItem(Sub()
                                                   Try
                                                       While True
                                                           Dim client As Net.Sockets.TcpClient = _listener.AcceptTcpClient()
                                                           ' IsUp is read on each accept, so a change applies
                                                           ' from the next connection, while connections
                                                           ' already passed through stay open.
                                                           If Not IsUp Then
                                                               client.Close()
                                                               Continue While
                                                           End If
                                                           Dim server As New Net.Sockets.TcpClient("127.0.0.1", sqlPort)
                                                           _passedThrough.Add(client)
                                                           _passedThrough.Add(server)
                                                           ' Bytes are copied in both directions; when one
                                                           ' direction ends, the other side's socket is closed,
                                                           ' which ends the copy the other way too.
                                                           client.GetStream().CopyToAsync(server.GetStream()).ContinueWith(Sub(t) server.Close())
                                                           server.GetStream().CopyToAsync(client.GetStream()).ContinueWith(Sub(t) client.Close())
                                                       End While
                                                   Catch ex As Exception
                                                   End Try
                                               End Sub)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Stopping the listener ends the accept loop.
        _listener.Stop()
        ' Open sockets with reads pending would be closed only when xunit unloads the tests' AppDomain,
        ' which Mono's exit then sometimes waits for without end.
        For Each c As Net.Sockets.TcpClient In _passedThrough
            c.Close()
        Next
    End Sub
End Class
