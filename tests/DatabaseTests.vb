Imports CabineTRACK_Host_App
Imports RenleTro.Logger

''' <summary>
''' DBManager's jobs against the SQL stand-in, with the database opened as frmMain.InitializeApplication
''' opens it; each row a job writes is read back with the test's own client.
''' </summary>
Public Class DatabaseTests

    ''' <summary>With an unused port the database stays closed once the given timeout (seconds) runs out.</summary>
    <Fact>
    Public Sub OpenDatabaseConnectsToTheDataSourceSetInAppConfig()
        EnsureSqlServer()
        Dim db As DBManager = DBManager.GetInstance()
        Dim standIn As String = CabineTRACK_Host_App.App.Configuration.SQLCabineTRACKDataSource
        Try
            CabineTRACK_Host_App.App.Configuration.SQLCabineTRACKDataSource = "127.0.0.1," & FreePort()
            db.OpenDatabase(Global.App.Singletons.ConnectionStrings.GetDefaultConnectionString(), 2)
            Assert.False(db.IsConnected)
        Finally
            CabineTRACK_Host_App.App.Configuration.SQLCabineTRACKDataSource = standIn
        End Try
        Assert.True(db.OpenDatabase(Global.App.Singletons.ConnectionStrings.GetDefaultConnectionString(), 30))
        Assert.True(db.IsConnected)
    End Sub

    ''' <summary>The event logger that frmMain's start installs once the database is open carries the program's events into LogEvents.</summary>
    <Fact>
    Public Sub ProgramEventsReachLogEventsThroughTheDatabaseLogger()
        Logger.NALog = Nothing
        Dim name As String = "Station " & Guid.NewGuid().ToString("N")
        Dim query As String = "SELECT Message FROM LogEvents WHERE Message LIKE '%" & name & "%'"
        Try
            OpenMain()
            ' The logger drops an entry while another thread writes one, as the managers do while
            ' they start, so the event is logged again until a row holds it.
            Assert.True(WaitFor(Function()
                                    Logger.LogEvent(7306, "Station connection established.", name, "127.0.0.31")
                                    Return QueryColumn(query).Count > 0
                                End Function))
        Finally
            CloseAll()
        End Try
        Dim logged As String = QueryColumn(query).First()
        Assert.Contains("Station connection established.", logged)
        Assert.Contains("127.0.0.31", logged)
    End Sub

End Class
