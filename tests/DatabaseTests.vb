Imports System.Diagnostics
Imports CabineTRACK_Host_App
Imports RenleTro.CabineTRACK
Imports RenleTro.Logger

''' <summary>
''' DBManager's jobs against the SQL stand-in, with the database opened as frmMain.InitializeApplication
''' opens it; each row a job writes is read back with the test's own client.
''' </summary>
Public Class DatabaseTests

    Private Shared Function OpenDatabase() As DBManager
        EnsureSqlServer()
        Dim db As DBManager = DBManager.GetInstance()
        db.OpenDatabase(Global.App.Singletons.ConnectionStrings.GetDefaultConnectionString(), 30)
        Return db
    End Function

    ''' <summary>With an unused port the database stays closed once the given timeout (seconds) runs out.</summary>
    <Fact>
    Public Sub OpenDatabaseConnectsToTheDataSourceSetInAppConfig()
        EnsureSqlServer()
        Dim db As DBManager = DBManager.GetInstance()
        Dim standIn As String = CabineTRACK_Host_App.App.Configuration.SQLCabineTRACKDataSource
        Try
            CabineTRACK_Host_App.App.Configuration.SQLCabineTRACKDataSource = "127.0.0.1," & FreePort()
            Dim watch As Stopwatch = Stopwatch.StartNew()
            db.OpenDatabase(Global.App.Singletons.ConnectionStrings.GetDefaultConnectionString(), 2)
            Assert.False(db.IsConnected)
            Assert.InRange(watch.Elapsed.TotalSeconds, 0, 8)
        Finally
            CabineTRACK_Host_App.App.Configuration.SQLCabineTRACKDataSource = standIn
        End Try
        Assert.True(db.OpenDatabase(Global.App.Singletons.ConnectionStrings.GetDefaultConnectionString(), 30))
        Assert.True(db.IsConnected)
    End Sub

    <Fact>
    Public Sub StationListHoldsTheRowsOfTheStationsTable()
        Dim db As DBManager = OpenDatabase()
        ExecuteSql("INSERT INTO Stations(Name,Description,Location,StationAlias) VALUES ('List Station 1','First one','127.0.0.11',''),('List-Station_2','','127.0.0.12','Alias 2')")
        Try
            Dim stations As List(Of StationConfig) = db.GetAllStationConfigs()
            Dim first As StationConfig = stations.Single(Function(s) s.IPAddress = "127.0.0.11")
            Dim second As StationConfig = stations.Single(Function(s) s.IPAddress = "127.0.0.12")
            Assert.Equal({"List Station 1", "First one"}, {first.Name, first.Description})
            Assert.Equal({"List-Station_2", "Alias 2"}, {second.Name, second.StationAlias})
        Finally
            ExecuteSql("DELETE FROM Stations WHERE Location IN ('127.0.0.11','127.0.0.12')")
        End Try
    End Sub

    ''' <summary>As Edit Stations does it: add, then update and delete the station as the list returns it.</summary>
    <Fact>
    Public Sub EditStationsAddsUpdatesAndDeletesAStation()
        Dim db As DBManager = OpenDatabase()
        Dim query As String = "SELECT Description FROM Stations WHERE Location='127.0.0.21'"
        Try
            Assert.True(db.AddStationConfig(New StationConfig("Edit Station", "Before", "127.0.0.21"), 1))
            Assert.Equal({"Before"}, QueryColumn(query))
            Dim listed As StationConfig = db.GetAllStationConfigs().Single(Function(s) s.IPAddress = "127.0.0.21")
            listed.Description = "After's"
            Assert.True(db.UpdateStationConfig(listed))
            Assert.Equal({"After's"}, QueryColumn(query))
            Assert.True(db.DeleteStationConfig(listed.Name))
            Assert.Empty(QueryColumn(query))
        Finally
            ExecuteSql("DELETE FROM Stations WHERE Location='127.0.0.21'")
        End Try
    End Sub

    <Fact>
    Public Sub TagObservationIsWrittenToTagHistory()
        Dim db As DBManager = OpenDatabase()
        Dim obs As AWC.TagObservation = Lordezo.TagObservation.BuildTagObservationFromXml(
            "<NewTagData><Timestamp>2024-05-01T10:00:00.250</Timestamp><Tag>35000001E00000ABC0001234</Tag>" &
            "<StationName>Tag Station</StationName><ReaderId>1</ReaderId><Antenna>2</Antenna>" &
            "<RunNumber>R1001</RunNumber><Warehouse>01</Warehouse></NewTagData>")
        Assert.True(db.InsertTagObservation(obs))
        Assert.Equal({"2024-05-01 10:00:00.250|35000001E00000ABC0001234|1|2|R1001|01"},
                     QueryColumn("SELECT Timestamp||'|'||TagId||'|'||ReaderId||'|'||Antenna||'|'||RunNumber||'|'||Warehouse FROM TagHistory WHERE StationName='Tag Station'"))
        ExecuteSql("DELETE FROM TagHistory WHERE StationName='Tag Station'")
    End Sub

    <Fact>
    Public Sub LogEventWritesALogEventsRow()
        Dim db As DBManager = OpenDatabase()
        Dim message As String = "Direct event " & Guid.NewGuid().ToString("N") & " it's quoted"
        Assert.True(db.LogEvent(New Date(2024, 5, 1, 10, 0, 0), "Warning", message))
        Assert.Equal({"2024-05-01 10:00:00.000|Warning"}, QueryColumn("SELECT Timestamp||'|'||Level FROM LogEvents WHERE Message='" & message.Replace("'", "''") & "'"))
    End Sub

    ''' <summary>The event logger frmMain installs once the database is open carries the program's events into LogEvents.</summary>
    <Fact>
    Public Sub ProgramEventsReachLogEventsThroughTheDatabaseLogger()
        OpenDatabase()
        Dim previous As Logger = Logger.NALog
        If Not TypeOf Logger.NALog Is DBEventLogger Then Logger.NALog = New DBEventLogger(Logger.NALog)
        Dim name As String = "Station " & Guid.NewGuid().ToString("N")
        Try
            Logger.LogEvent(7306, "Station connection established.", name, "127.0.0.31")
        Finally
            Logger.NALog = previous
        End Try
        Dim logged As String = Assert.Single(QueryColumn("SELECT Message FROM LogEvents WHERE Message LIKE '%" & name & "%'"))
        Assert.Contains("Station connection established.", logged)
        Assert.Contains("127.0.0.31", logged)
    End Sub

End Class
