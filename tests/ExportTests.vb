Imports System.Data.Odbc
Imports App.Singletons
Imports CabineTRACK_Host_App
Imports RenleTro.CabineTRACK.CWS

''' <summary>
''' The export path: a station's tag message through StationManager and DBManager2 into RFIDExports,
''' and run verifications into RunVerification, on a SQLite file over ODBC (schema db/DB2.sql).
''' </summary>
Public Class ExportTests
    Implements IDisposable

    ''' <summary>
    ''' xunit makes a new instance for each test, so each test gets its own folder and a fresh
    ''' SQLite file.
    ''' </summary>
    Private ReadOnly Folder As String = NewTempFolder()
    Private ReadOnly ExportDb As String = "Driver=SQLite3;Database=" & Path.Combine(Folder, "db2.sqlite")
    Private ReadOnly Mgr As TestStationManager

    Public Sub New()
        ' The schema script is split into statements by dropping whole lines that start with "--",
        ' joining the rest and splitting on ";"; the blank piece after the last ";" is skipped
        ' below.
        For Each Stmt As String In String.Join(vbLf, File.ReadAllLines(Path.Combine(RepoRoot, "db", "DB2.sql")).Where(Function(l) Not l.StartsWith("--"))).Split(";"c)
            If Stmt.Trim() <> "" Then ExportQuery(Stmt)
        Next
        UseExportDatabase(ExportDb)
        Mgr = TestStationManager.Create({"StnExport", "Export line", "127.0.8.4", ""})
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Mgr.Finish()
    End Sub

    <Fact>
    Public Sub ATagMessageIsExportedWithTheFieldsTheCodeFills()
        Dim Tag As String = TestStationManager.NewTag(1234)
        ' The stamp is five minutes back and in whole seconds, so the row matches only if the
        ' export takes its date and time from the message, not from the clock at export.
        Dim Stamp As Date = Date.Now.AddMinutes(-5)
        SendTags({Tag}, "<ObsType>Good</ObsType><RunNumber>R77</RunNumber><Warehouse>W1</Warehouse><RsnCode>A</RsnCode><Timestamp>" & Stamp.ToString("yyyy-MM-ddTHH:mm:ss") & "</Timestamp>")
        ' The expected row in column order is W1, R77, item 1234 from the tag, the tag itself, the
        ' stamp as MM/dd/yyyy and HH:mm:ss, ObsType Good as "G", and RsnCode A.
        Dim Expected As String = "W1|R77|1234|" & Tag & "|" & Stamp.ToString("MM/dd/yyyy|HH:mm:ss", Globalization.CultureInfo.InvariantCulture) & "|G|A"
        ' The columns are joined with '|' so one comparison checks all eight fields; WaitFor polls
        ' until the row appears.
        Assert.True(WaitFor(Function() ExportQuery("SELECT Warehouse || '|' || RunNumber || '|' || ItemNumber || '|' || TagId || '|' || ExportDate || '|' || ExportTime || '|' || StatusType || '|' || R2RSN FROM RFIDExports WHERE TagId = '" & Tag & "'").Contains(Expected)))
    End Sub

    <Fact>
    Public Sub AnNriTagReachesTagHistoryButIsNotExported()
        Dim Nri As String = TestStationManager.NewTag(0), Tag As String = TestStationManager.NewTag(55)
        SendTags({Nri, Tag})
        ' Both tags go over one connection with the NRI tag first, and the ordinary tag's export
        ' is waited for before the NRI tag's absence is checked.
        Assert.True(WaitFor(Function() ExportQuery("SELECT TagId FROM RFIDExports WHERE TagId = '" & Tag & "'").Count = 1))
        Assert.Empty(ExportQuery("SELECT TagId FROM RFIDExports WHERE TagId = '" & Nri & "'"))
        ' TagHistory is read through QueryColumn, not from the export file.
        Assert.Single(QueryColumn("SELECT TagId FROM TagHistory WHERE TagId = '" & Nri & "'"))
    End Sub

    <Fact>
    Public Sub WithTheExportDatabaseUnreachableTheTagStillReachesTagHistoryAndTheFailureIsLogged()
        ' The "missing" folder does not exist, so the export database cannot be opened.
        UseExportDatabase("Driver=SQLite3;Database=" & Path.Combine(Folder, "missing", "db2.sqlite"))
        Dim Tag As String = TestStationManager.NewTag(1234)
        SendTags({Tag})
        Assert.True(WaitFor(Function() QueryColumn("SELECT TagId FROM TagHistory WHERE TagId = '" & Tag & "'").Count = 1))
        Dim LogFolder As String = Path.Combine(ConnectionStrings.GetLocalDataPath(), "DbLogs")
        ' Read as the program's writer shares the file: a plain read makes an append made meanwhile fail.
        Dim Logged = Function(f As String)
                         Using Reader As New StreamReader(New FileStream(f, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
                             Return Reader.ReadToEnd().Contains(Tag)
                         End Using
                     End Function
        ' The log folder may not exist before the first logged failure, so its existence is
        ' checked before its DBException- files are searched for the tag.
        Assert.True(WaitFor(Function() Directory.Exists(LogFolder) AndAlso Directory.GetFiles(LogFolder, "DBException-*").Any(Logged)))
    End Sub

    <Fact>
    Public Sub ARunVerificationIsInsertedOnceAndUpdatedWhenSeenAgain()
        ' A unique run number, "RV" followed by eight hex digits, keeps rows from other runs out
        ' of the queries.
        Dim Run As String = "RV" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Mgr.Post(New RunVerification With {.Warehouse = "W1", .RunNumber = Run, .CreateDate = Date.Now, .RunQty = 10, .NumberGood = 4, .NumberBad = 1, .CreateUser = 7})
        Assert.True(WaitFor(Function() ExportQuery("SELECT NumberGood FROM RunVerification WHERE RunNumber = '" & Run & "'").SequenceEqual({"4"})))
        Mgr.Post(New RunVerification With {.Warehouse = "W1", .RunNumber = Run, .CreateDate = Date.Now, .RunQty = 10, .NumberGood = 9, .NumberBad = 1, .CreateUser = 7})
        ' SequenceEqual with one value shows there is still a single row, updated from 4 to 9
        ' rather than joined by a second row.
        Assert.True(WaitFor(Function() ExportQuery("SELECT NumberGood FROM RunVerification WHERE RunNumber = '" & Run & "'").SequenceEqual({"9"})))
    End Sub

    ' Sends a NewTagData message for each tag (with the fields given) over one XML connection.
    Private Sub SendTags(Tags() As String, Optional Fields As String = "")
        Using Stn As New XmlStation("127.0.8.4", Mgr.XmlPort)
            For Each Tag As String In Tags
                Stn.Send("<NewTagData><Tag>" & Tag & "</Tag>" & Fields & "</NewTagData>")
            Next
        End Using
    End Sub

    ''' <summary>Points the program's export database (read from My.Settings once, at start) at the given ODBC connection string.</summary>
    Private Shared Sub UseExportDatabase(ConnStr As String)
        DBManager2.GetInstance().ConnectionString = ConnStr
        DBManager2.GetInstance().Close()
    End Sub

    ''' <summary>Runs SQL on the export database through an ODBC connection of its own; the first column of each row.</summary>
    Private Function ExportQuery(Sql As String) As List(Of String)
        Dim Values As New List(Of String)
        ' This query uses a connection of its own, apart from DBManager2's. Values come back as
        ' text, so NumberGood 4 reads as "4" and a NULL reads as an empty string.
        Using Conn As New OdbcConnection(ExportDb), Cmd As New OdbcCommand(Sql, Conn)
            Conn.Open()
            Using Rdr As OdbcDataReader = Cmd.ExecuteReader()
                While Rdr.Read()
                    Values.Add(Convert.ToString(Rdr.GetValue(0)))
                End While
            End Using
        End Using
        Return Values
    End Function

End Class
