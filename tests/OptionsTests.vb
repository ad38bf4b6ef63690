Imports CabineTRACK_Host_App

''' <summary>
''' The Options dialog: its values, saving them where the program reads them, the connection test,
''' the prompt for an untested connection, and the test e-mail.
''' </summary>
Public Class OptionsTests
    Implements IDisposable

    Private ReadOnly _goodConnStr As String = EnsureSqlServer()
    Private ReadOnly _dataSource As String = CabineTRACK_Host_App.App.Configuration.SQLCabineTRACKDataSource
    Private ReadOnly _closedPortConnStr As String = String.Format("Data Source=127.0.0.1,{0};Initial Catalog=CabineTRACK;User ID=sa;Password=x;Connect Timeout=3", FreePort())

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            f.Close()
        Next
        EnsureSqlServer()
        CabineTRACK_Host_App.App.Configuration.SQLCabineTRACKDataSource = _dataSource
        ExecuteSql("DELETE FROM Stations")
    End Sub

    Private Shared Function OpenOptions() As frmOptions
        Dim dlg As New frmOptions()
        dlg.Show()
        Return dlg
    End Function

    <Fact>
    Public Sub OptionsReconnectsTheMainWindowWithTheTestedConnection()
        SetStations("Alpha", "10.0.0.1")
        CabineTRACK_Host_App.App.Configuration.SQLCabineTRACKDataSource = "127.0.0.1," & FreePort()
        Dim main As frmMain = OpenMain()
        Assert.Equal(Color.Red, main.tsslDatabaseStatus.BackColor)

        Dim box As String = Nothing
        OnNextWindow(Sub(f)
                         Dim dlg As frmOptions = DirectCast(f, frmOptions)
                         dlg.txtCabineTRACKDbConnStr.Text = _goodConnStr
                         OnNextWindow(Sub(b)
                                          box = b.Text
                                          b.DialogResult = DialogResult.OK
                                      End Sub)
                         dlg.btnTestCabineTRACKDbConnStr.PerformClick()
                         dlg.btnOK.PerformClick()
                     End Sub)
        main.mnuToolsOptions.PerformClick()
        Assert.Equal("Test Connection", box)
        Assert.Equal(_dataSource, CabineTRACK_Host_App.App.Configuration.SQLCabineTRACKDataSource)
        Assert.Equal(Color.Green, main.tsslDatabaseStatus.ForeColor)
        Assert.True(Pump(Function() main.lsvStations.Items.Count = 1))
    End Sub

    <Fact>
    Public Sub SavedValuesLoadAndOkSavesTheEmailSettings()
        My.Settings.Email_Enabled = False
        My.Settings.Email_SMTPServerName = "mail.example"
        My.Settings.Email_Subject = "Old subject"
        Dim dlg As frmOptions = OpenOptions()
        Assert.Contains("Data Source=" & _dataSource, dlg.txtCabineTRACKDbConnStr.Text)
        Assert.Equal("mail.example", dlg.txtSMTPServerName.Text)
        Assert.False(dlg.chkEnableEmailNotifications.Checked)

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
        Assert.True(My.Settings.Email_Enabled)
        Assert.Equal("127.0.0.1", My.Settings.Email_SMTPServerName)
        Assert.Equal("host@example.com", My.Settings.Email_FromAddress)
        Assert.Equal("ops@example.com", My.Settings.Email_ToAddress)
        Assert.Equal("New subject", My.Settings.Email_Subject)
        My.Settings.Email_Enabled = False
    End Sub

    <Fact>
    Public Sub TestConnectionReportsAndAnUntestedChangeAsksBeforeSaving()
        Dim dlg As frmOptions = OpenOptions()
        Dim boxes As New List(Of String)
        Dim answer As Action(Of DialogResult) = Sub(result) OnNextWindow(Sub(b)
                                                                             boxes.Add(b.Text)
                                                                             b.DialogResult = result
                                                                         End Sub)
        dlg.txtCabineTRACKDbConnStr.Text = _closedPortConnStr
        answer(DialogResult.OK)
        dlg.btnTestCabineTRACKDbConnStr.PerformClick()
        answer(DialogResult.No)
        dlg.btnOK.PerformClick()
        Assert.Equal({"Database Connection Failed", "Confirm Database Connection"}, boxes)
        Assert.False(dlg.IsDisposed)
        Assert.Equal("tvnDatabase", dlg.tvwOptions.SelectedNode.Name)
        Assert.Equal(_dataSource, CabineTRACK_Host_App.App.Configuration.SQLCabineTRACKDataSource)

        dlg.txtCabineTRACKDbConnStr.Text = _goodConnStr
        answer(DialogResult.OK)
        dlg.btnTestCabineTRACKDbConnStr.PerformClick()
        dlg.btnOK.PerformClick()
        Assert.Equal("Test Connection", boxes(2))
        Assert.Equal(3, boxes.Count)
        Assert.True(dlg.IsDisposed)
    End Sub

    <Fact>
    Public Sub EmailCheckBoxEnablesTheEmailControls()
        Dim dlg As frmOptions = OpenOptions()
        dlg.chkEnableEmailNotifications.Checked = True
        Assert.True(dlg.txtSMTPServerName.Enabled AndAlso dlg.txtFromAddress.Enabled AndAlso dlg.txtToAddress.Enabled AndAlso dlg.txtSubject.Enabled)
        dlg.chkEnableEmailNotifications.Checked = False
        Assert.False(dlg.txtSMTPServerName.Enabled OrElse dlg.txtFromAddress.Enabled OrElse dlg.txtToAddress.Enabled OrElse dlg.txtSubject.Enabled)
    End Sub

    <Fact>
    Public Sub SendTestEmailArrivesAtTheSmtpServer()
        Dim mailLog As String = EnsureSmtpServer()
        Dim subject As String = "Options test " & Guid.NewGuid().ToString("N")
        Dim dlg As frmOptions = OpenOptions()
        dlg.chkEnableEmailNotifications.Checked = True
        dlg.txtSMTPServerName.Text = "127.0.0.1"
        dlg.txtFromAddress.Text = "host@example.com"
        dlg.txtToAddress.Text = "ops@example.com"
        dlg.txtSubject.Text = subject
        Dim box As String = Nothing
        OnNextWindow(Sub(b)
                         box = b.Text & ": " & MessageText(b)
                         b.DialogResult = DialogResult.OK
                     End Sub)
        dlg.btnSendTestEmail.PerformClick()
        Assert.StartsWith("Send Test Email: ", box)
        Dim mail As Func(Of String) = Function() File.ReadAllText(mailLog).Split({"END MESSAGE"}, StringSplitOptions.None).FirstOrDefault(Function(m) m.Contains(subject))
        Assert.True(WaitFor(Function() mail() IsNot Nothing))
        Assert.Contains("From: host@example.com", mail())
        Assert.Contains("To: ops@example.com", mail())
    End Sub

End Class
