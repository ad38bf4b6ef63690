Imports CabineTRACK_Host_App

''' <summary>
''' DataSnapshotManager's thread: it copies the snapshot tables from the ODBC source (the SQLite3 ODBC
''' driver on a file made from db/SnapshotSource.sql) to the SQL stand-in, and purges expired rows.
''' Its thread runs under a culture whose date separator is not "/".
''' </summary>
Public Class SnapshotTests
    Implements IDisposable

    Private ReadOnly _culture As Globalization.CultureInfo = Globalization.CultureInfo.DefaultThreadCurrentCulture

    Public Sub New()
        Globalization.CultureInfo.DefaultThreadCurrentCulture = New Globalization.CultureInfo("de-DE")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Globalization.CultureInfo.DefaultThreadCurrentCulture = _culture
    End Sub

    Private Const Copied As String = "R1TIME,R1SN11,R1MSN11,R1RESNum,CUST,ONLL,ONHL,COMP,MODL,BTPN,Quantity,PNWD,PNLN,PNWA,PNLA,DRWD,DRLN,CRDT,CRTM,LDDT,LDTM"

    ''' <summary>Makes the source database with the sqlite3 tool and returns its ODBC connection string.</summary>
    Private Shared Function NewSource(inserts As String) As String
        Dim file As String = Path.Combine(NewTempFolder(), "source.sqlite")
        Using p As Process = Process.Start(New ProcessStartInfo("sqlite3", """" & file & """") With {.UseShellExecute = False, .RedirectStandardInput = True})
            p.StandardInput.Write(IO.File.ReadAllText(Path.Combine(RepoRoot, "db", "SnapshotSource.sql")) & inserts)
            p.StandardInput.Close()
            p.WaitForExit()
        End Using
        Return "Driver=SQLite3;Database=" & file
    End Function

    Private Shared Function Rows(table As String) As List(Of String)
        Return QueryColumn("SELECT COALESCE(" & Copied.Replace(",", ",'NULL')||'|'||COALESCE(") & ",'NULL') AS r FROM " & table & " ORDER BY R1SN11")
    End Function

    <Fact>
    Public Sub SnapshotCopiesTheSourceRowsToTheDestination()
        Dim destination As String = EnsureSqlServer()
        ExecuteSql("DELETE FROM MasterTable")
        ExecuteSql("DELETE FROM RFIDItemBase")
        Dim source As String = NewSource(
            "INSERT INTO MasterTable VALUES ('0700','SN0','M0','RES0',NULL,1,NULL,'Cust0',NULL,'C0','M0','B0',NULL,2,'G','H',3,NULL,20240430,NULL,20240430,900,NULL);" &
            "INSERT INTO MasterTable VALUES ('0800','SN1','M1','RES1',3,1.5,2.5,'Cust','7','Comp','Modl','Btpn',10.25,20.5,'A','B',30,40,20240501,1000,20240502,1100,1);" &
            "INSERT INTO MasterTable VALUES ('0900','SN2','M2','RES2',4,0,1,'O''Neil','8','C2','M2','B2',11,21,'C','D',31,41,20240503,1200,20240504,1300,2);" &
            "INSERT INTO RFIDItemBase VALUES ('1000','SN3','M3','RES3',5,2,3,'Cust3','9','C3','M3','B3',12,22,'E','F',32,42,20240505,1400,20240506,1500,3);")
        Dim manager As New DataSnapshotManager(source, destination, New List(Of String) From {"MasterTable", "RFIDItemBase"})
        manager.Startup()
        Try
            manager.PerformDataSnapshotNow()
            Assert.True(WaitFor(Function() Rows("MasterTable").Count = 3 AndAlso Rows("RFIDItemBase").Count = 1))
        Finally
            manager.Shutdown(5000)
        End Try
        Assert.Equal({"0700|SN0|M0|RES0|Cust0|1.0|NULL|C0|M0|B0|NULL|NULL|2.0|G|H|3.0|NULL|20240430|NULL|20240430|900",
                      "0800|SN1|M1|RES1|Cust|1.5|2.5|Comp|Modl|Btpn|3|10.25|20.5|A|B|30.0|40.0|20240501|1000|20240502|1100",
                      "0900|SN2|M2|RES2|O'Neil|0.0|1.0|C2|M2|B2|4|11.0|21.0|C|D|31.0|41.0|20240503|1200|20240504|1300"}, Rows("MasterTable"))
        Assert.Equal({"1000|SN3|M3|RES3|Cust3|2.0|3.0|C3|M3|B3|5|12.0|22.0|E|F|32.0|42.0|20240505|1400|20240506|1500"}, Rows("RFIDItemBase"))
        ' The copies are stamped with the time of the copy, and the source rows with its date (LDDT).
        Assert.Equal({"3"}, QueryColumn("SELECT COUNT(*) FROM MasterTable WHERE TimeStamp >= '" & Date.Today.ToString("MM/dd/yyyy HH:mm:ss", Globalization.CultureInfo.InvariantCulture) & "'"))
        Using conn As New Odbc.OdbcConnection(source), cmd As New Odbc.OdbcCommand("SELECT COUNT(*) FROM MasterTable WHERE LDDT = " & Date.Today.ToString("yyyyMMdd"), conn)
            conn.Open()
            Assert.Equal(3, CInt(cmd.ExecuteScalar()))
        End Using
    End Sub

    ''' <summary>A source table without a column the copy reads fails the copy, so it is tried again.</summary>
    <Fact>
    Public Sub ASourceTableThatCannotBeReadFailsTheCopy()
        Dim source As String = NewSource("DROP TABLE MasterTable; CREATE TABLE MasterTable (R1TIME NVARCHAR(50), R1SN11 NVARCHAR(50)); INSERT INTO MasterTable VALUES ('0800','SN1');")
        Assert.False(New DataSnapshotManager(source, EnsureSqlServer(), New List(Of String) From {"MasterTable"}).GetTableSnapshots())
    End Sub

    ''' <summary>
    ''' The purge the thread runs at start removes rows stamped before the kept days, comparing dates,
    ''' not text: with the limit on 5 January, a row of 20 December of the year before goes.
    ''' </summary>
    <Fact>
    Public Sub RowsOlderThanTheKeptDaysAreRemoved()
        Dim destination As String = EnsureSqlServer()
        Dim limit As New Date(Date.Today.Year - 1, 1, 5)
        ExecuteSql("DELETE FROM RFIDProcessCode")
        For Each stamp As Date In {limit.AddDays(-16).AddHours(12), limit.AddDays(1).AddHours(12)}
            ExecuteSql(String.Format(Globalization.CultureInfo.InvariantCulture, "INSERT INTO RFIDProcessCode (R1SN11, TimeStamp) VALUES ('{0:yyyy-MM-dd}', '{0:MM/dd/yyyy HH:mm:ss}')", stamp))
        Next
        Dim days As Integer = CabineTRACK_Host_App.App.Configuration.DaysPriorToKeepHistoricalRecords
        CabineTRACK_Host_App.App.Configuration.DaysPriorToKeepHistoricalRecords = (Date.Today - limit).Days
        Dim manager As New DataSnapshotManager("", destination, New List(Of String) From {"RFIDProcessCode"})
        manager.Startup()
        Try
            Assert.True(WaitFor(Function() QueryColumn("SELECT R1SN11 FROM RFIDProcessCode").Count = 1))
        Finally
            manager.Shutdown(5000)
            CabineTRACK_Host_App.App.Configuration.DaysPriorToKeepHistoricalRecords = days
        End Try
        Assert.Equal({limit.AddDays(1).ToString("yyyy-MM-dd")}, QueryColumn("SELECT R1SN11 FROM RFIDProcessCode"))
    End Sub

End Class
