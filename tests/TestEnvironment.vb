Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports CabineTRACK_Host_App

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the tests run against: the SQL Server stand-in on a SQLite file with the program's schema,
''' and Debian's aiosmtpd on 127.0.0.1:25. Each is started once for the whole run and stopped when
''' the run ends; AppConfig is pointed at the SQL stand-in with a SQL login.
''' </summary>
Public Module TestEnvironment

    Private ReadOnly Started As New List(Of Process)
    Private _sqlConnectionString As String
    Private _mailLog As String

    Public ReadOnly Property RepoRoot As String
        Get
            Dim dir As String = AppDomain.CurrentDomain.BaseDirectory
            While Not File.Exists(Path.Combine(dir, "db", "CabineTRACK.sql"))
                dir = Path.GetDirectoryName(dir.TrimEnd(Path.DirectorySeparatorChar))
            End While
            Return dir
        End Get
    End Property

    Public Function NewTempFolder() As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), "ct-test-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Return dir
    End Function

    ''' <summary>Starts the SQL stand-in (once), points AppConfig at it and returns a connection string for it.</summary>
    Public Function EnsureSqlServer() As String
        If _sqlConnectionString Is Nothing Then
            Dim port As Integer = FreePort()
            Dim exe As String = Path.Combine(RepoRoot, "stubs", "SqlServer", "bin", "Debug", "net48", "SqlServer.exe")
            Dim dbFile As String = Path.Combine(NewTempFolder(), "CabineTRACK.db")
            StartProcess("mono", String.Format("""{0}"" {1} ""{2}"" ""{3}""", exe, port, dbFile, Path.Combine(RepoRoot, "db", "CabineTRACK.sql")), "listening")
            With CabineTRACK_Host_App.App.Configuration
                .SQLCabineTRACKDataSource = "127.0.0.1," & port
                .SQLCabineTRACKInitialCatalog = "CabineTRACK"
                .SQLCabineTRACKIntegratedSecurity = False
                .SQLCabineTRACKUser = "sa"
                .SQLCabineTRACKPassword = "x"
            End With
            _sqlConnectionString = String.Format("Data Source=127.0.0.1,{0};Initial Catalog=CabineTRACK;User ID=sa;Password=x;Pooling=false", port)
        End If
        Return _sqlConnectionString
    End Function

    ''' <summary>Runs SQL through a client of its own (not the program's) and returns the first column of each row.</summary>
    Public Function QueryColumn(sql As String) As List(Of String)
        Dim values As New List(Of String)
        Using conn As New SqlClient.SqlConnection(EnsureSqlServer())
            conn.Open()
            Using cmd As New SqlClient.SqlCommand(sql, conn), rdr As SqlClient.SqlDataReader = cmd.ExecuteReader()
                While rdr.Read()
                    values.Add(Convert.ToString(rdr.GetValue(0)))
                End While
            End Using
        End Using
        Return values
    End Function

    Public Sub ExecuteSql(sql As String)
        Using conn As New SqlClient.SqlConnection(EnsureSqlServer())
            conn.Open()
            Using cmd As New SqlClient.SqlCommand(sql, conn)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>Starts aiosmtpd on 127.0.0.1:25 (once); the mail it receives is printed into the returned file.</summary>
    Public Function EnsureSmtpServer() As String
        If _mailLog Is Nothing Then
            _mailLog = Path.Combine(NewTempFolder(), "mail.log")
            StartProcess("/usr/bin/python3", "-u -m aiosmtpd -n -d -l 127.0.0.1:25", "", _mailLog)
            Thread.Sleep(1500)
        End If
        Return _mailLog
    End Function

    ''' <summary>The mail aiosmtpd has printed so far with the given text in it, read under the lock that its output is written under.</summary>
    Public Function ReceivedMails(text As String) As List(Of String)
        SyncLock Started
            Return File.ReadAllText(EnsureSmtpServer()).Split({"END MESSAGE"}, StringSplitOptions.None).Where(Function(m) m.Contains(text)).ToList()
        End SyncLock
    End Function

    ''' <summary>Waits up to the given time for a condition the program reaches on its own threads.</summary>
    Public Function WaitFor(condition As Func(Of Boolean), Optional milliseconds As Integer = 10000) As Boolean
        Dim until As Date = Date.Now.AddMilliseconds(milliseconds)
        While Date.Now < until
            If condition() Then Return True
            Thread.Sleep(100)
        End While
        Return condition()
    End Function

    Public Function FreePort() As Integer
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim port As Integer = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        Return port
    End Function

    Private Sub StartProcess(fileName As String, arguments As String, readyText As String, Optional outputFile As String = Nothing)
        Dim info As New ProcessStartInfo(fileName, arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        Dim p As Process = Process.Start(info)
        Started.Add(p)
        If Started.Count = 1 Then
            ' xunit runs the tests in an AppDomain of their own, which unloads before the process exits.
            Dim stopAll As EventHandler = Sub() Started.ForEach(Sub(x) If Not x.HasExited Then x.Kill())
            AddHandler AppDomain.CurrentDomain.ProcessExit, stopAll
            AddHandler AppDomain.CurrentDomain.DomainUnload, stopAll
        End If
        If outputFile IsNot Nothing Then
            Dim copy As Action(Of StreamReader) = Sub(r) ThreadPool.QueueUserWorkItem(Sub()
                                                                                           Dim line As String = r.ReadLine()
                                                                                           While line IsNot Nothing
                                                                                               SyncLock Started
                                                                                                   File.AppendAllText(outputFile, line & vbLf)
                                                                                               End SyncLock
                                                                                               line = r.ReadLine()
                                                                                           End While
                                                                                       End Sub)
            copy(p.StandardOutput)
            copy(p.StandardError)
        Else
            Dim line As String = p.StandardOutput.ReadLine()
            While line IsNot Nothing AndAlso Not line.Contains(readyText)
                line = p.StandardOutput.ReadLine()
            End While
        End If
    End Sub

End Module
