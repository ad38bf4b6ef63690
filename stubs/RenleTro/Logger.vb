' Stand-in for the maker's RenleTro logging library, written from how the program's files call it.
'
' Every entry goes to the default logger (Logger.NALog). A logger writes the entry when its level
' allows, then hands it on to its AltLogger, so a logger built over another one (for example a
' database logger over the file logger) adds a destination without losing the first.
' The base Logger writes one line per entry to <log folder>\Log_yyyyMMdd.log:
'     2024-05-01 10:00:00.000 INFO      #7001 Station Manager Thread initializing...
'     2024-05-01 10:00:01.250 ERROR     GetStationList: System.Exception: ... | stack line | ...
' that is time, level, "#id" for numbered events, then the message with its arguments; a message
' without {n} placeholders gets its arguments appended after ": ". Line breaks inside an entry
' (exception stack traces) become " | ". The log folder is ApplicationFolderSettings.LogFolder
' (a "Logs" folder beside the program) unless StartLog is given another.
Imports System.IO
Imports System.Text.RegularExpressions
Imports RenleTro.Utility

Namespace RenleTro.Logger

    ''' <summary>Severity of an entry, lowest first. Several names share a value.</summary>
    Public Enum LogLevel
        Debug = 0
        Info = 1
        Information = 1
        Warning = 2
        WARN = 2
        [Error] = 3
        ERR = 3
        Exception = 4
        Fatal = 5
    End Enum

    Public Class Logger
        Private Shared ReadOnly sFileLock As New Object
        Private Shared sLogFolder As String
        Private Shared sWriter As StreamWriter
        Private Shared sWriterPath As String
        Private Shared sDefault As Logger

        Private ReadOnly mLevel As LogLevel
        Private ReadOnly mAltLogger As Logger

        Public Sub New()
            Me.New(LogLevel.Debug, Nothing)
        End Sub

        Public Sub New(Level As LogLevel)
            Me.New(Level, Nothing)
        End Sub

        Public Sub New(AltLogger As Logger)
            Me.New(LogLevel.Debug, AltLogger)
        End Sub

        Public Sub New(Level As LogLevel, AltLogger As Logger)
            mLevel = Level
            mAltLogger = AltLogger
        End Sub

        ''' <summary>The logger every static call goes to; a file logger for all levels unless replaced.</summary>
        Public Shared Property NALog As Logger
            Get
                If sDefault Is Nothing Then sDefault = New Logger()
                Return sDefault
            End Get
            Set(value As Logger)
                sDefault = value
            End Set
        End Property

#Region "Static entry points"
        Public Shared Sub Log(Level As LogLevel, Fmt As String, ParamArray Params() As Object)
            Submit(Level, Fmt, Params)
        End Sub

        Public Shared Function LogMessage(Level As LogLevel, Fmt As String, ParamArray Params() As Object) As Boolean
            Return Submit(Level, Fmt, Params)
        End Function

        ''' <summary>A numbered informational event; the number is written as "#id" before the message.</summary>
        Public Shared Sub LogEvent(EventId As Integer, Fmt As String, ParamArray Params() As Object)
            Submit(LogLevel.Info, "#" & EventId.ToString() & " " & Fmt, Params)
        End Sub

        Public Shared Sub LogEvent(Level As LogLevel, Fmt As String, ParamArray Params() As Object)
            Submit(Level, Fmt, Params)
        End Sub

        ''' <summary>Appends a {n} placeholder for each argument when the message has none, then dispatches.</summary>
        Private Shared Function Submit(Level As LogLevel, Fmt As String, Params() As Object) As Boolean
            If Fmt Is Nothing Then Fmt = ""
            If Params Is Nothing Then Params = New Object() {}
            If Params.Length > 0 AndAlso Not Regex.IsMatch(Fmt, "\{\d+") Then
                Fmt &= ": " & String.Join(", ", Enumerable.Range(0, Params.Length).Select(Function(i) "{" & i.ToString() & "}"))
            End If
            Return NALog.Dispatch(Date.Now, Level, Fmt, Params)
        End Function
#End Region

        ''' <summary>
        ''' Writes the entry here when the level allows, then passes it to the AltLogger. Logging never
        ''' throws to its caller: a logger that fails just reports False.
        ''' </summary>
        Private Function Dispatch(Timestamp As Date, Level As LogLevel, Fmt As String, Params() As Object) As Boolean
            Dim Result As Boolean = True
            If Level >= mLevel Then
                Try
                    Result = LogMessage(Timestamp, Level, Fmt, Params)
                Catch ex As Exception
                    Result = False
                End Try
            End If
            If mAltLogger IsNot Nothing Then Result = mAltLogger.Dispatch(Timestamp, Level, Fmt, Params) AndAlso Result
            Return Result
        End Function

        ''' <summary>Writes one entry. The base class appends it as a line to the log file; subclasses send it elsewhere.</summary>
        Protected Overridable Function LogMessage(Timestamp As Date, Level As LogLevel, Fmt As String, ParamArray Params() As Object) As Boolean
            Dim Text As String
            Try
                Text = String.Format(Fmt, Params)
            Catch ex As FormatException
                Text = Fmt & " " & String.Join(", ", Params)
            End Try
            Dim Line As String = String.Format("{0:yyyy-MM-dd HH:mm:ss.fff} {1,-9} {2}", Timestamp, LevelName(Level), Text)
            Line = Line.Replace(vbCrLf, " | ").Replace(vbLf, " | ").Replace(vbCr, " | ")
            Try
                SyncLock sFileLock
                    Dim FilePath As String = Path.Combine(LogFolder(), "Log_" & Timestamp.ToString("yyyyMMdd") & ".log")
                    If sWriter Is Nothing OrElse sWriterPath <> FilePath Then
                        CloseWriter()
                        Directory.CreateDirectory(Path.GetDirectoryName(FilePath))
                        sWriter = New StreamWriter(FilePath, True, New System.Text.UTF8Encoding(False))
                        sWriterPath = FilePath
                    End If
                    sWriter.WriteLine(Line)
                    sWriter.Flush()
                End SyncLock
                Return True
            Catch ex As IOException
                Return False
            Catch ex As UnauthorizedAccessException
                Return False
            End Try
        End Function

        ''' <summary>Writes an exception straight to the log file, never through an override.</summary>
        Protected Sub LogException(ex As Exception)
            MyClass.LogMessage(Date.Now, LogLevel.Exception, "{0}", ex)
        End Sub

        Private Shared Function LevelName(Level As LogLevel) As String
            Select Case Level
                Case LogLevel.Debug : Return "DEBUG"
                Case LogLevel.Info : Return "INFO"
                Case LogLevel.Warning : Return "WARN"
                Case LogLevel.Error : Return "ERROR"
                Case LogLevel.Exception : Return "EXCEPTION"
                Case LogLevel.Fatal : Return "FATAL"
                Case Else : Return CInt(Level).ToString()
            End Select
        End Function

        Private Shared Function LogFolder() As String
            If sLogFolder Is Nothing Then sLogFolder = Configuration.AppSettings(Of ApplicationFolderSettings).Current.LogFolder
            Return sLogFolder
        End Function

        Private Shared Sub CloseWriter()
            If sWriter IsNot Nothing Then sWriter.Dispose()
            sWriter = Nothing
            sWriterPath = Nothing
        End Sub

        ''' <summary>Sets the log folder when one is given and writes a start line.</summary>
        Public Shared Sub StartLog(Optional Folder As String = Nothing)
            If Not String.IsNullOrEmpty(Folder) Then
                SyncLock sFileLock
                    CloseWriter()
                    sLogFolder = Folder
                End SyncLock
            End If
            Log(LogLevel.Info, "Log started")
        End Sub

        ''' <summary>Closes the log file; the next entry opens it again.</summary>
        Public Shared Sub EndLog()
            SyncLock sFileLock
                CloseWriter()
            End SyncLock
        End Sub
    End Class

    ''' <summary>Calls made without naming the Logger class (Log(...), Write(...), LogEntry(...)).</summary>
    <HideModuleName>
    Public Module LogFunctions
        Public Sub Log(Level As LogLevel, Fmt As String, ParamArray Params() As Object)
            Logger.Log(Level, Fmt, Params)
        End Sub

        Public Sub Write(Level As LogLevel, Fmt As String, ParamArray Params() As Object)
            Logger.Log(Level, Fmt, Params)
        End Sub

        Public Sub LogEntry(Level As LogLevel, Fmt As String, ParamArray Params() As Object)
            Logger.Log(Level, Fmt, Params)
        End Sub
    End Module
End Namespace
