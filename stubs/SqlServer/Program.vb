' Stand-in for Microsoft SQL Server (test/dev only): a small TDS 7.4 server that
' System.Data.SqlClient (Mono) can log in to with a SQL login. It runs the T-SQL it receives,
' translated by TSql.vb, on a SQLite file and answers with result sets, row counts and errors.
' Usage: mono SqlServer.exe <port> <sqlite-file> [schema.sql]   (listens on 127.0.0.1 only)
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports Mono.Data.Sqlite

Module Program

    ''' <summary>Serializes every use of the SQLite file.</summary>
    Public ReadOnly DbLock As New Object
    Private DbFile As String

    Function Main(args() As String) As Integer
        If args.Length < 2 Then
            Console.Error.WriteLine("usage: mono SqlServer.exe <port> <sqlite-file> [schema.sql]")
            Return 2
        End If
        Dim port = Integer.Parse(args(0))
        DbFile = Path.GetFullPath(args(1))

        If args.Length > 2 Then
            ' The schema uses CREATE TABLE IF NOT EXISTS, so running it every time is harmless.
            Using cn = OpenDb(), cmd = cn.CreateCommand()
                cmd.CommandText = File.ReadAllText(args(2))
                cmd.ExecuteNonQuery()
            End Using
        End If

        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("listening on 127.0.0.1:" & port)
        Console.Out.Flush()

        Do
            Dim client = listener.AcceptTcpClient()
            Dim t As New Thread(Sub() RunSession(client))
            t.IsBackground = True
            t.Start()
        Loop
    End Function

    Public Function OpenDb() As SqliteConnection
        Dim cn As New SqliteConnection("Data Source=" & DbFile & ";Version=3")
        cn.Open()
        Return cn
    End Function

    Private Sub RunSession(client As TcpClient)
        Try
            Using client
                Using db = OpenDb()
                    client.NoDelay = True
                    Call New TdsSession(client.GetStream(), db).Run()
                End Using
            End Using
        Catch ex As Exception
            Console.Error.WriteLine("session ended: " & ex.Message)
        End Try
    End Sub

End Module
