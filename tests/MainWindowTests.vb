Imports System.Reflection
Imports CabineTRACK_Host_App

''' <summary>
''' Driving the program's forms from a test: a dialog or message box is answered from a timer on the
''' UI thread once it opens, and work that reaches a window through Invoke is waited for while the UI
''' thread pumps its messages.
''' </summary>
Friend Module FormDriver

    ''' <summary>Runs answer on the next window that opens (dialog or message box), on the UI thread; disposing the timer returned stops waiting.</summary>
    Public Function OnNextWindow(answer As Action(Of Form)) As Timer
        Dim before As New HashSet(Of Form)(Application.OpenForms.Cast(Of Form)())
        Dim giveUp As Date = Date.Now.AddSeconds(20)
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               Dim f As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(x) x.Visible AndAlso Not before.Contains(x))
                               If f Is Nothing AndAlso Date.Now < giveUp Then Return
                               t.Dispose()
                               If f IsNot Nothing Then f.BeginInvoke(answer, f)
                           End Sub
        t.Start()
        Return t
    End Function

    ''' <summary>The text of a message box (Mono's MessageBoxForm keeps it in msgbox_text).</summary>
    Public Function MessageText(box As Form) As String
        Return CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box))
    End Function

    Public Function Pump(condition As Func(Of Boolean), Optional milliseconds As Integer = 10000) As Boolean
        Return WaitFor(Function()
                           Application.DoEvents()
                           Return condition()
                       End Function, milliseconds)
    End Function

    Public Function PrivateField(target As Object, name As String) As Object
        Return target.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(target)
    End Function

    ''' <summary>Replaces the Stations rows with the given (name, IP address) pairs.</summary>
    Public Sub SetStations(ParamArray stations As String())
        ExecuteSql("DELETE FROM Stations")
        For i As Integer = 0 To stations.Length - 1 Step 2
            ExecuteSql(String.Format("INSERT INTO Stations(Name,Description,Location) VALUES('{0}','{0} desc','{1}')", stations(i), stations(i + 1)))
        Next
    End Sub

    ''' <summary>Opens the main window on the test database, its station ports free and no exit prompt.</summary>
    Public Function OpenMain() As frmMain
        EnsureSqlServer()
        Settings.ApplicationGroupFile.PromptOnAppExit = False
        CabineTRACK_Host_App.App.Configuration.ListenPort = FreePort()
        Dim main As New frmMain()
        main.Show()
        Return main
    End Function

    ''' <summary>Closes the windows a test left open and waits for the managers' threads to end.</summary>
    Public Sub CloseAll()
        Settings.ApplicationGroupFile.PromptOnAppExit = False
        Settings.ApplicationGroupFile.PromptDefaultsToExit = True
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            f.Close()
        Next
        Assert.True(Pump(Function() SystemManager.GetInstance().JoinThread(0) AndAlso StationManager.GetInstance().JoinThread(0)))
        ' Each start of the singletons adds its handlers again (see SystemManager.InitManager); the
        ' next test's start begins without those of the last.
        For Each mgr As Object In {SystemManager.GetInstance(), StationManager.GetInstance()}
            For Each handlers As FieldInfo In mgr.GetType().GetFields(BindingFlags.NonPublic Or BindingFlags.Instance).Where(Function(f) GetType([Delegate]).IsAssignableFrom(f.FieldType))
                handlers.SetValue(mgr, Nothing)
            Next
        Next
    End Sub

    Public Function Names(list As ListView) As String()
        Return list.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).ToArray()
    End Function

End Module

''' <summary>
''' The main window: the station list, its colours, keep on top, the tray, window state, About, Exit.
''' </summary>
Public Class MainWindowTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        CloseAll()
        ExecuteSql("DELETE FROM Stations")
        CabineTRACK_Host_App.App.Configuration.StationViewOrder = ""
    End Sub

    <Fact>
    Public Sub StationListShowsTheDatabaseStationsInTheSavedOrder()
        SetStations("Alpha", "10.0.0.1", "Bravo", "10.0.0.2", "Charlie", "10.0.0.3")
        CabineTRACK_Host_App.App.Configuration.StationViewOrder = "Charlie" & vbLf & "Alpha"
        Dim main As frmMain = OpenMain()
        Assert.Equal(Color.Green, main.tsslDatabaseStatus.ForeColor)
        Assert.True(Pump(Function() main.lsvStations.Items.Count = 3))
        Assert.Equal({"Charlie", "Alpha", "Bravo"}, Names(main.lsvStations))
        Assert.Equal("Alpha desc", main.lsvStations.Items(1).SubItems(main.clnLocation.Index).Text)
    End Sub

    <Fact>
    Public Sub StationEventsRecolourTheStationsCells()
        SetStations("Alpha", "10.0.0.1")
        Dim main As frmMain = OpenMain()
        Assert.True(Pump(Function() main.lsvStations.Items.Count = 1))
        Dim row As ListViewItem = main.lsvStations.Items(0)
        Assert.Equal(Color.LightGray, row.SubItems(main.clnIsRunning.Index).BackColor)

        ' Raised on another thread, as the station manager raises them.
        Dim info As New StationInfo(New StationConfig("Alpha", "Alpha desc", "10.0.0.1"),
                                    New StationStatus With {.IsOnLine = True, .IsEnabled = True, .IsRunning = False, .ReaderIsOnLine = True}, Nothing)
        Dim raised As Task = Task.Run(Sub() SystemManager.GetInstance().mStnMgr_StationConnectionStatusChanged(info))
        Assert.True(Pump(Function() raised.IsCompleted))
        Assert.Equal(Color.LightGreen, row.SubItems(main.clnLine.Index).BackColor)
        Assert.Equal(Color.LightGreen, row.SubItems(main.clnIsEnabled.Index).BackColor)
        Assert.Equal(Color.Red, row.SubItems(main.clnIsRunning.Index).BackColor)

        info.StnStatus.IsRunning = True
        info.StnStatus.ReaderIsOnLine = False
        raised = Task.Run(Sub() SystemManager.GetInstance().mStnMgr_StationStatusChanged(info))
        Assert.True(Pump(Function() raised.IsCompleted))
        Assert.Equal("Running", row.SubItems(main.clnIsRunning.Index).Text)
        Assert.Equal(Color.LightGreen, row.SubItems(main.clnIsRunning.Index).BackColor)
        Assert.Equal(Color.Red, row.SubItems(main.clnHealth.Index).BackColor)

        info.StnStatus.IsOnLine = False
        raised = Task.Run(Sub() SystemManager.GetInstance().mStnMgr_StationConnectionStatusChanged(info))
        Assert.True(Pump(Function() raised.IsCompleted))
        Assert.Equal(Color.Red, row.SubItems(main.clnLine.Index).BackColor)
        Assert.Equal(Color.LightGray, row.SubItems(main.clnIsRunning.Index).BackColor)
    End Sub

    <Fact>
    Public Sub KeepOnTopCheckBoxKeepsTheWindowOnTop()
        Dim main As frmMain = OpenMain()
        main.chkKeepWindowOnTop.Checked = True
        Assert.True(main.TopMost)
        main.chkKeepWindowOnTop.Checked = False
        Assert.False(main.TopMost)
    End Sub

    <Fact>
    Public Sub MinimizeToTrayShowsTheTrayIconWhoseMenuHidesShowsAndExits()
        Dim main As frmMain = OpenMain()
        Dim tray As Object = PrivateField(main, "_sysTrayManager")
        Dim icon As NotifyIcon = DirectCast(PrivateField(tray, "mSysTray"), NotifyIcon)
        Dim menu As ContextMenuStrip = DirectCast(PrivateField(tray, "mContextMenu"), ContextMenuStrip)
        Dim hide As ToolStripItem = menu.Items.Cast(Of ToolStripItem)().Single(Function(i) i.Text = "Hide")
        main.chkMinimizeToSysTray.Checked = False
        Assert.False(icon.Visible)
        main.chkMinimizeToSysTray.Checked = True
        Assert.True(icon.Visible)

        ' Minimising needs a window manager, which Xvfb lacks; the menu's Hide takes the same path.
        hide.PerformClick()
        Assert.False(main.Visible)
        menu.Items("mnuItemShow").PerformClick()
        Assert.True(main.Visible)

        ' Turning the setting off brings a hidden window back.
        hide.PerformClick()
        main.chkMinimizeToSysTray.Checked = False
        Assert.True(main.Visible)
        Assert.False(icon.Visible)

        menu.Items.Cast(Of ToolStripItem)().Single(Function(i) i.Text = "Exit").PerformClick()
        Assert.True(main.IsDisposed)
    End Sub

    <Fact>
    Public Sub WindowStateIsSavedOnExitAndRestoredOnTheNextStart()
        Dim main As frmMain = OpenMain()
        main.Bounds = New Rectangle(30, 40, 640, 320)
        main.chkKeepWindowOnTop.Checked = True
        main.chkMinimizeToSysTray.Checked = True
        main.Close()

        ' The next start reads AppConfig.xml afresh.
        CabineTRACK_Host_App.App.Configuration = New AppConfig()
        CabineTRACK_Host_App.App.Configuration.Initialize()
        main = OpenMain()
        Assert.Equal(New Rectangle(30, 40, 640, 320), main.Bounds)
        Assert.True(main.chkKeepWindowOnTop.Checked AndAlso main.TopMost)
        Assert.True(main.chkMinimizeToSysTray.Checked)
        main.chkMinimizeToSysTray.Checked = False
    End Sub

    <Fact>
    Public Sub HelpAboutShowsTheProductAndCloses()
        Dim main As frmMain = OpenMain()
        Dim shown As String = Nothing
        OnNextWindow(Sub(f)
                         shown = DirectCast(f, frmAbout).lblProduct.Text
                         DirectCast(f, frmAbout).btnOK.PerformClick()
                     End Sub)
        main.mnuHelpAbout.PerformClick()
        Assert.StartsWith("CabineTRACK Host App" & vbNewLine & "Version 1.0.0", shown)
        Assert.Empty(Application.OpenForms.OfType(Of frmAbout)())
    End Sub

    <Fact>
    Public Sub FileExitAsksThenStopsTheManagersAndTheirThreads()
        SetStations("Alpha", "10.0.0.1")
        Dim main As frmMain = OpenMain()
        Assert.True(Pump(Function() main.lsvStations.Items.Count = 1))
        Dim port As Integer = CabineTRACK_Host_App.App.Configuration.ListenPort
        ' Without the prompt, the setting says whether to exit.
        Settings.ApplicationGroupFile.PromptDefaultsToExit = False
        main.mnuFileExit.PerformClick()
        Assert.False(main.IsDisposed)
        Settings.ApplicationGroupFile.PromptDefaultsToExit = True
        Settings.ApplicationGroupFile.PromptOnAppExit = True

        ' A Windows shutdown is not asked about.
        Dim shutdown As New FormClosingEventArgs(CloseReason.WindowsShutDown, False)
        Dim unanswered As Timer = OnNextWindow(Sub(box) box.DialogResult = DialogResult.No)
        GetType(frmMain).GetMethod("OnFormClosing", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(main, {shutdown})
        unanswered.Dispose()
        Assert.False(shutdown.Cancel)

        OnNextWindow(Sub(box) box.DialogResult = DialogResult.No)
        main.mnuFileExit.PerformClick()
        Assert.False(main.IsDisposed)

        OnNextWindow(Sub(box) box.DialogResult = DialogResult.Yes)
        main.mnuFileExit.PerformClick()
        Assert.True(main.IsDisposed)
        Assert.True(Pump(Function() SystemManager.GetInstance().JoinThread(0) AndAlso StationManager.GetInstance().JoinThread(0)))
        Dim listener As New Net.Sockets.TcpListener(Net.IPAddress.Any, port + 1)
        listener.Start()
        listener.Stop()
    End Sub

End Class
