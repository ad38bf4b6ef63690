' Stand-in for Microsoft SQL Server (test/dev only): the TDS side of one client connection -
' packets, PRELOGIN, LOGIN7 (SQL login, any user and password), SQL batches, RPC (sp_executesql
' with its nvarchar parameters), ATTENTION, and the reply tokens (COLMETADATA, ROW, DONE, ERROR).
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

''' <summary>
''' Serves one client connection. Run reads each whole TDS message, dispatches on its type to the
''' login, batch or RPC handlers, and sends back the reply tokens they build in memory, split into
''' packets of the negotiated size. Unlike SQL Server, it accepts any user and password and offers
''' no encryption. It runs each statement on this session's SQLite connection while holding the
''' shared DbLock. Messages are handled one at a time, so an ATTENTION is answered with a bare DONE
''' carrying the attention flag only after the previous reply has been sent, and nothing is
''' cancelled.
''' </summary>
Friend Class TdsSession

    Private Const PKT_BATCH As Byte = 1, PKT_RPC As Byte = 3, PKT_REPLY As Byte = 4,
                  PKT_ATTENTION As Byte = 6, PKT_LOGIN7 As Byte = 16, PKT_PRELOGIN As Byte = 18
    Private Const TOK_DONE As Byte = &HFD, TOK_DONEPROC As Byte = &HFE, TOK_DONEINPROC As Byte = &HFF
    Private Const DONE_MORE As UShort = 1, DONE_ERROR As UShort = 2, DONE_COUNT As UShort = &H10,
                  DONE_ATTN As UShort = &H20
    ''' <summary>SQL_Latin1_General_CP1_CI_AS, sent with every character column.</summary>
    Private Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}
    Private Shared ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture
    Private Shared ReadOnly SqlEpoch As New Date(1900, 1, 1)

    ''' <summary>The TDS types the result columns are sent as.</summary>
    Private Enum ColKind
        Int
        BigInt
        Bit
        Float
        DateTime
        NVarChar
        NVarCharMax
        VarBinary
        VarBinaryMax
    End Enum

    Private ReadOnly mStream As Stream
    Private ReadOnly mDb As SqliteConnection
    Private mPacketSize As Integer = 4096

    Public Sub New(stream As Stream, db As SqliteConnection)
        mStream = stream
        mDb = db
    End Sub

    Public Sub Run()
        Do
            Dim type As Byte
            Dim msg = ReadMessage(type)
            If msg Is Nothing Then Return
            Select Case type
                Case PKT_PRELOGIN : Send(PreLoginReply())
                Case PKT_LOGIN7 : If Not Login(msg) Then Return
                Case PKT_BATCH
                    Dim start = HeadersEnd(msg)
                    Send(Execute(Encoding.Unicode.GetString(msg, start, msg.Length - start), Nothing, False))
                Case PKT_RPC : Send(Rpc(msg))
                Case PKT_ATTENTION : Send(DoneOnly(TOK_DONE, DONE_ATTN))
                Case Else : Send(ErrorReply("TDS message type " & type & " is not supported by the stand-in.", TOK_DONE))
            End Select
        Loop
    End Sub

#Region "Packets"
    ''' <summary>Reads one whole message (all its packets); Nothing when the client has gone.</summary>
    Private Function ReadMessage(ByRef type As Byte) As Byte()
        Dim body As New MemoryStream
        Do
            Dim hdr = ReadExact(8)
            If hdr Is Nothing Then Return Nothing
            type = hdr(0)
            Dim data = ReadExact(hdr(2) * 256 + hdr(3) - 8)
            If data Is Nothing Then Return Nothing
            body.Write(data, 0, data.Length)
            If (hdr(1) And 1) <> 0 Then Return body.ToArray()
        Loop
    End Function

    Private Function ReadExact(count As Integer) As Byte()
        Dim buf(count - 1) As Byte
        Dim got = 0
        While got < count
            Dim n = mStream.Read(buf, got, count - got)
            If n <= 0 Then Return Nothing
            got += n
        End While
        Return buf
    End Function

    ''' <summary>Sends a reply message, split into packets of the negotiated size.</summary>
    Private Sub Send(data As Byte())
        Dim room = mPacketSize - 8
        Dim pos = 0
        Dim id = 1
        Do
            Dim n = Math.Min(room, data.Length - pos)
            Dim last = pos + n >= data.Length
            Dim pkt(n + 7) As Byte
            pkt(0) = PKT_REPLY
            pkt(1) = CByte(If(last, 1, 0))
            pkt(2) = CByte((n + 8) >> 8)
            pkt(3) = CByte((n + 8) And 255)
            pkt(6) = CByte(id And 255)
            Array.Copy(data, pos, pkt, 8, n)
            mStream.Write(pkt, 0, pkt.Length)
            pos += n
            id += 1
        Loop Until pos >= data.Length
        mStream.Flush()
    End Sub

    ''' <summary>Where the text of a batch or RPC starts, after ALL_HEADERS (TDS 7.2 and later).</summary>
    Private Shared Function HeadersEnd(msg As Byte()) As Integer
        If msg.Length < 4 Then Return 0
        Dim total = BitConverter.ToInt32(msg, 0)
        Return If(total >= 4 AndAlso total <= msg.Length, total, 0)
    End Function
#End Region

#Region "Login"
    Private Shared Function PreLoginReply() As Byte()
        ' Options: VERSION, ENCRYPTION (2 = not supported), INSTOPT, THREADID, MARS; then 0xFF.
        Dim opts = {New Byte() {&HF, 0, &H7, &HD0, 0, 0}, New Byte() {2}, New Byte() {0}, New Byte() {0, 0, 0, 0}, New Byte() {0}}
        Dim w = NewWriter()
        Dim offset = opts.Length * 5 + 1
        For i = 0 To opts.Length - 1
            w.Write(CByte(i))
            WriteBE(w, offset)
            WriteBE(w, opts(i).Length)
            offset += opts(i).Length
        Next
        w.Write(CByte(&HFF))
        For Each o In opts
            w.Write(o)
        Next
        Return Bytes(w)
    End Function

    Private Function Login(msg As Byte()) As Boolean
        If (msg(25) And &H80) <> 0 Then
            ' fIntSecurity: only SQL logins are taken.
            Dim e = NewWriter()
            WriteError(e, 18456, 14, "Login failed: the SQL Server stand-in takes SQL logins only (no Integrated Security).")
            WriteDone(e, TOK_DONE, DONE_ERROR, 0, 0)
            Send(Bytes(e))
            Return False
        End If
        Dim size = BitConverter.ToInt32(msg, 8)
        Dim database = LoginField(msg, 68)
        ' An empty database name becomes master, and any other name is taken as it stands, whereas
        ' SQL Server refuses a login to a database that does not exist.
        If database = "" Then database = "master"

        Dim w = NewWriter()
        WriteEnvChange(w, 1, database, "master")
        WriteToken(w, &HE3, Sub(b)
                                b.Write(CByte(7))
                                b.Write(CByte(Collation.Length))
                                b.Write(Collation)
                                b.Write(CByte(0))
                            End Sub)
        WriteEnvChange(w, 2, "us_english", "")
        WriteToken(w, &HAD, Sub(b)
                                b.Write(CByte(1))                        ' SQL_TSQL
                                b.Write(New Byte() {&H74, 0, 0, 4})      ' TDS 7.4
                                WriteBVarChar(b, "Microsoft SQL Server")
                                b.Write(New Byte() {15, 0, &H7, &HD0})   ' 15.0.2000
                            End Sub)
        If size >= 512 AndAlso size <= 32767 Then WriteEnvChange(w, 4, size.ToString(Inv), "4096")
        WriteDone(w, TOK_DONE, 0, 0, 0)
        Send(Bytes(w))
        If size >= 512 AndAlso size <= 32767 Then mPacketSize = size
        Return True
    End Function

    ''' <summary>A LOGIN7 string field: its offset and length in characters sit at pos.</summary>
    Private Shared Function LoginField(msg As Byte(), pos As Integer) As String
        Dim offset = BitConverter.ToUInt16(msg, pos)
        Dim chars = BitConverter.ToUInt16(msg, pos + 2)
        Return Encoding.Unicode.GetString(msg, offset, chars * 2)
    End Function
#End Region

#Region "Statements"
    ''' <summary>Runs a statement (of a batch, or of sp_executesql when isRpc) and builds the reply.</summary>
    Private Function Execute(sql As String, params As Dictionary(Of String, Object), isRpc As Boolean) As Byte()
        Dim w = NewWriter()
        Try
            SyncLock DbLock
                RunStatement(w, TSql.Translate(sql), params, If(isRpc, TOK_DONEINPROC, TOK_DONE), If(isRpc, DONE_MORE, 0US))
            End SyncLock
            If isRpc Then
                w.Write(CByte(&H79))   ' RETURNSTATUS
                w.Write(0)
                WriteDone(w, TOK_DONEPROC, 0, 0, 0)
            End If
        Catch ex As Exception
            ' Every failure, whatever its cause, is reported as error 50000 at severity 16 with
            ' the SQLite message text, where SQL Server would give its own error number and
            ' severity.
            WriteError(w, 50000, 16, ErrorText(ex))
            WriteDone(w, If(isRpc, TOK_DONEPROC, TOK_DONE), DONE_ERROR, 0, 0)
        End Try
        Return Bytes(w)
    End Function

    Private Sub RunStatement(w As BinaryWriter, sql As String, params As Dictionary(Of String, Object),
                             doneToken As Byte, more As UShort)
        Using cmd = mDb.CreateCommand()
            cmd.CommandText = sql
            If params IsNot Nothing Then
                For Each p In params
                    ' Only parameters whose name appears in the text, not followed by another name
                    ' character, are bound, so @a is not matched inside @ab. SQL Server instead
                    ' binds every declared parameter.
                    If Regex.IsMatch(sql, Regex.Escape(p.Key) & "(?![\w@#$])", RegexOptions.IgnoreCase) Then
                        cmd.Parameters.Add(New SqliteParameter(p.Key, p.Value))
                    End If
                Next
            End If
            Using r = cmd.ExecuteReader()
                If r.FieldCount > 0 Then
                    Dim rows = WriteResultSet(w, r)
                    WriteDone(w, doneToken, more Or DONE_COUNT, &HC1, rows)
                Else
                    Dim verb = Regex.Match(sql, "^\s*(\w+)").Groups(1).Value.ToUpperInvariant()
                    Dim curCmd As UShort = 0
                    Select Case verb
                        Case "INSERT", "REPLACE" : curCmd = &HC3
                        Case "DELETE" : curCmd = &HC4
                        Case "UPDATE" : curCmd = &HC5
                    End Select
                    If curCmd = 0 Then
                        WriteDone(w, doneToken, more, 0, 0)
                    Else
                        WriteDone(w, doneToken, more Or DONE_COUNT, curCmd, Math.Max(0, r.RecordsAffected))
                    End If
                End If
            End Using
        End Using
    End Sub

    Private Shared Function ErrorText(ex As Exception) As String
        Return Regex.Replace(ex.Message.Trim(), "\s*[\r\n]+\s*", ": ")
    End Function
#End Region

#Region "Result sets"
    Private Function WriteResultSet(w As BinaryWriter, r As SqliteDataReader) As Integer
        Dim n = r.FieldCount
        ' All rows are read into memory before the column metadata is written, because ChooseKind
        ' picks each column's type from the values. SQL Server streams rows instead.
        Dim rows As New List(Of Object())
        While r.Read()
            Dim row(n - 1) As Object
            For i = 0 To n - 1
                row(i) = ReadValue(r, i)
            Next
            rows.Add(row)
        End While

        w.Write(CByte(&H81))   ' COLMETADATA
        w.Write(CUShort(n))
        Dim kinds(n - 1) As ColKind
        For i = 0 To n - 1
            kinds(i) = ChooseKind(r.GetDataTypeName(i), rows, i)
            w.Write(0UI)          ' user type
            w.Write(CUShort(1))   ' nullable
            Select Case kinds(i)
                Case ColKind.Int : w.Write(New Byte() {&H26, 4})
                Case ColKind.BigInt : w.Write(New Byte() {&H26, 8})
                Case ColKind.Bit : w.Write(New Byte() {&H68, 1})
                Case ColKind.Float : w.Write(New Byte() {&H6D, 8})
                Case ColKind.DateTime : w.Write(New Byte() {&H6F, 8})
                Case ColKind.NVarChar, ColKind.NVarCharMax
                    w.Write(CByte(&HE7))
                    w.Write(If(kinds(i) = ColKind.NVarChar, CUShort(8000), UShort.MaxValue))
                    w.Write(Collation)
                Case Else
                    w.Write(CByte(&HA5))
                    w.Write(If(kinds(i) = ColKind.VarBinary, CUShort(8000), UShort.MaxValue))
            End Select
            WriteBVarChar(w, r.GetName(i))
        Next

        For Each row In rows
            w.Write(CByte(&HD1))   ' ROW
            For i = 0 To n - 1
                WriteValue(w, kinds(i), row(i))
            Next
        Next
        Return rows.Count
    End Function

    ''' <summary>A column value as Long, Double, String, Date, Boolean, Byte() or DBNull.</summary>
    Private Shared Function ReadValue(r As SqliteDataReader, i As Integer) As Object
        Dim v As Object
        Try
            v = r.GetValue(i)
        Catch ex As Exception
            ' A value the reader cannot convert to the declared type (e.g. text in a DATETIME
            ' column that is no ISO date): taken as text, or as a number when it is one.
            Try
                v = r.GetString(i)
            Catch ex2 As Exception
                v = r.GetDouble(i)
            End Try
        End Try
        If TypeOf v Is Integer OrElse TypeOf v Is Short OrElse TypeOf v Is Byte OrElse TypeOf v Is SByte OrElse
           TypeOf v Is UShort OrElse TypeOf v Is UInteger Then Return Convert.ToInt64(v, Inv)
        If TypeOf v Is Single OrElse TypeOf v Is Decimal Then Return Convert.ToDouble(v, Inv)
        If TypeOf v Is Guid Then Return v.ToString()
        Return v
    End Function

    ''' <summary>
    ''' The declared SQLite type decides the column's TDS type; when a value does not fit it (SQLite
    ''' lets any column hold anything) the column falls back to bigint, float or nvarchar.
    ''' </summary>
    Private Shared Function ChooseKind(declared As String, rows As List(Of Object()), col As Integer) As ColKind
        Dim d = If(declared, "").ToUpperInvariant()
        Dim values = rows.Select(Function(row) row(col)).Where(Function(v) Not TypeOf v Is DBNull).ToList()
        Dim want As ColKind
        If d.Contains("CHAR") OrElse d.Contains("TEXT") OrElse d.Contains("CLOB") Then
            want = ColKind.NVarChar
        ElseIf d.Contains("BIT") OrElse d.Contains("BOOL") Then
            want = ColKind.Bit
        ElseIf d.Contains("DATE") OrElse d.Contains("TIME") Then
            want = ColKind.DateTime
        ElseIf d.Contains("BIGINT") Then
            want = ColKind.BigInt
        ElseIf d.Contains("INT") Then
            want = ColKind.Int
        ElseIf d.Contains("REAL") OrElse d.Contains("FLOA") OrElse d.Contains("DOUB") OrElse
               d.Contains("DEC") OrElse d.Contains("NUM") OrElse d.Contains("MONEY") Then
            ' Decimal, numeric and money columns are sent as float, not as SQL Server's decimal or
            ' money types, so any precision beyond a double is lost.
            want = ColKind.Float
        ElseIf d.Contains("BLOB") OrElse d.Contains("BINARY") Then
            want = ColKind.VarBinary
        ElseIf values.Count > 0 AndAlso values.All(Function(v) TypeOf v Is String AndAlso
                                                   Regex.IsMatch(CStr(v), "^\d{4}-\d\d-\d\d \d\d:\d\d:\d\d(\.\d+)?$")) Then
            want = ColKind.DateTime   ' an expression: no declared type, but date text
        ElseIf values.Count = 0 OrElse TypeOf values(0) Is String Then
            want = ColKind.NVarChar
        ElseIf TypeOf values(0) Is Long Then
            want = ColKind.Int
        ElseIf TypeOf values(0) Is Double Then
            want = ColKind.Float
        ElseIf TypeOf values(0) Is Date Then
            want = ColKind.DateTime
        ElseIf TypeOf values(0) Is Boolean Then
            want = ColKind.Bit
        Else
            want = ColKind.VarBinary
        End If

        ' The declared kind if every value fits it, else a wider one; nvarchar takes anything.
        Dim tries As New List(Of ColKind) From {want}
        If want = ColKind.Int Then tries.Add(ColKind.BigInt)
        If want = ColKind.Int OrElse want = ColKind.BigInt Then tries.Add(ColKind.Float)
        want = ColKind.NVarChar
        For Each k In tries
            If values.All(Function(v) Fits(k, v)) Then
                want = k
                Exit For
            End If
        Next
        If want = ColKind.NVarChar AndAlso values.Any(Function(v) ToText(v).Length > 4000) Then Return ColKind.NVarCharMax
        If want = ColKind.VarBinary AndAlso values.Any(Function(v) DirectCast(v, Byte()).Length > 8000) Then Return ColKind.VarBinaryMax
        Return want
    End Function

    Private Shared Function Fits(k As ColKind, v As Object) As Boolean
        Select Case k
            Case ColKind.Int : Return TypeOf v Is Boolean OrElse (TypeOf v Is Long AndAlso CLng(v) >= Integer.MinValue AndAlso CLng(v) <= Integer.MaxValue)
            Case ColKind.BigInt : Return TypeOf v Is Boolean OrElse TypeOf v Is Long
            Case ColKind.Bit : Return TypeOf v Is Boolean OrElse (TypeOf v Is Long AndAlso (CLng(v) = 0 OrElse CLng(v) = 1))
            Case ColKind.Float : Return TypeOf v Is Long OrElse TypeOf v Is Double
            Case ColKind.DateTime : Return AsDate(v).HasValue
            Case ColKind.VarBinary : Return TypeOf v Is Byte()
            Case Else : Return True
        End Select
    End Function

    ''' <summary>A date SQL Server's datetime can hold, from a Date or from stored text.</summary>
    Private Shared Function AsDate(v As Object) As Date?
        Dim d As Date
        If TypeOf v Is Date Then
            d = CDate(v)
        ElseIf Not (TypeOf v Is String AndAlso Date.TryParse(CStr(v), Inv, DateTimeStyles.None, d)) Then
            Return Nothing
        End If
        If d.Year < 1753 Then Return Nothing
        Return d
    End Function

    Private Shared Function ToText(v As Object) As String
        If TypeOf v Is Date Then
            Dim d = CDate(v)
            Return d.ToString(If(d.Millisecond = 0, "yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd HH:mm:ss.fff"), Inv)
        End If
        If TypeOf v Is Boolean Then Return If(CBool(v), "1", "0")
        If TypeOf v Is Byte() Then Return BitConverter.ToString(DirectCast(v, Byte())).Replace("-", "")
        Return Convert.ToString(v, Inv)
    End Function

    Private Shared Sub WriteValue(w As BinaryWriter, k As ColKind, v As Object)
        Dim isNull = TypeOf v Is DBNull
        Select Case k
            Case ColKind.NVarCharMax, ColKind.VarBinaryMax
                If isNull Then
                    w.Write(ULong.MaxValue)
                Else
                    Dim data = If(k = ColKind.VarBinaryMax, DirectCast(v, Byte()), Encoding.Unicode.GetBytes(ToText(v)))
                    w.Write(CULng(data.Length))
                    If data.Length > 0 Then
                        w.Write(data.Length)
                        w.Write(data)
                    End If
                    w.Write(0)
                End If
            Case ColKind.NVarChar, ColKind.VarBinary
                If isNull Then
                    w.Write(UShort.MaxValue)
                Else
                    Dim data = If(k = ColKind.VarBinary, DirectCast(v, Byte()), Encoding.Unicode.GetBytes(ToText(v)))
                    w.Write(CUShort(data.Length))
                    w.Write(data)
                End If
            Case Else
                If isNull Then
                    w.Write(CByte(0))
                    Return
                End If
                Select Case k
                    Case ColKind.Int : w.Write(CByte(4)) : w.Write(Convert.ToInt32(v, Inv))
                    Case ColKind.BigInt : w.Write(CByte(8)) : w.Write(Convert.ToInt64(v, Inv))
                    Case ColKind.Bit : w.Write(CByte(1)) : w.Write(CByte(If(Convert.ToInt64(v, Inv) <> 0, 1, 0)))
                    Case ColKind.Float : w.Write(CByte(8)) : w.Write(Convert.ToDouble(v, Inv))
                    Case ColKind.DateTime
                        Dim d = AsDate(v).Value
                        ' Datetime time is counted in 1/300 s, that is 0.3 per millisecond, so
                        ' 12:00:00 (43,200,000 ms) gives 12,960,000. The cap of 25,919,999 keeps a
                        ' time that would round up to midnight inside the same day, whereas SQL
                        ' Server would carry it to the next date.
                        Dim ticks = Math.Min(25919999L, CLng(Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3)))
                        w.Write(CByte(8))
                        w.Write((d.Date - SqlEpoch).Days)
                        w.Write(CUInt(ticks))
                End Select
        End Select
    End Sub
#End Region

#Region "RPC"
    ''' <summary>sp_executesql (sent by its id, 10); other procedures are answered with an error.</summary>
    Private Function Rpc(msg As Byte()) As Byte()
        Try
            Dim rd As New PacketReader(msg, HeadersEnd(msg))
            Dim nameLen = rd.UInt16()
            Dim proc = If(nameLen = &HFFFF, "#" & rd.UInt16(), rd.Unicode(nameLen * 2))
            rd.UInt16()   ' option flags (with recompile, no metadata)
            Dim args As New List(Of KeyValuePair(Of String, Object))
            While rd.Position < msg.Length
                Dim name = rd.Unicode(rd.UInt8() * 2)
                rd.UInt8()   ' status flags (output parameter ...)
                args.Add(New KeyValuePair(Of String, Object)(name, rd.TypedValue()))
            End While

            If proc = "#10" Then
                Dim params As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
                ' Only sp_executesql runs. Skip(2) drops the statement and its parameter
                ' declaration list, so the declared types are never read and every value is bound
                ' as text or NULL, whereas SQL Server converts each value to its declared type.
                For Each a In args.Skip(2)
                    params(If(a.Key.StartsWith("@"), a.Key, "@" & a.Key)) = a.Value
                Next
                Return Execute(CStr(args(0).Value), params, True)
            End If
            Return ErrorReply("Could not find stored procedure '" & proc & "' (the SQL Server stand-in runs sp_executesql only).", TOK_DONEPROC)
        Catch ex As Exception
            Return ErrorReply(ErrorText(ex), TOK_DONEPROC)
        End Try
    End Function

    ''' <summary>Reads the parameters of an RPC request.</summary>
    Private Class PacketReader
        Private ReadOnly mData As Byte()
        Public Position As Integer

        Public Sub New(data As Byte(), start As Integer)
            mData = data
            Position = start
        End Sub

        Public Function Take(n As Integer) As Byte()
            If Position + n > mData.Length Then Throw New InvalidDataException("RPC request ends too early.")
            Dim b(n - 1) As Byte
            Array.Copy(mData, Position, b, 0, n)
            Position += n
            Return b
        End Function

        Public Function UInt8() As Byte
            Return Take(1)(0)
        End Function

        Public Function UInt16() As Integer
            Return BitConverter.ToUInt16(Take(2), 0)
        End Function

        Public Function Unicode(byteCount As Integer) As String
            Return Encoding.Unicode.GetString(Take(byteCount))
        End Function

        ''' <summary>TYPE_INFO followed by the value: the program sends nvarchar parameters only.</summary>
        Public Function TypedValue() As Object
            Dim t = UInt8()
            If t <> &HE7 Then Throw New NotSupportedException("Parameter type 0x" & t.ToString("X2") & " is not supported by the SQL Server stand-in.")
            UInt16()   ' maximum length
            Take(5)    ' collation
            Dim len = UInt16()
            If len = &HFFFF Then Return DBNull.Value
            Return Unicode(len)
        End Function
    End Class
#End Region

#Region "Tokens"
    Private Shared Function NewWriter() As BinaryWriter
        Return New BinaryWriter(New MemoryStream, Encoding.Unicode)
    End Function

    Private Shared Function Bytes(w As BinaryWriter) As Byte()
        w.Flush()
        Return DirectCast(w.BaseStream, MemoryStream).ToArray()
    End Function

    Private Shared Sub WriteBE(w As BinaryWriter, v As Integer)
        w.Write(CByte((v >> 8) And 255))
        w.Write(CByte(v And 255))
    End Sub

    Private Shared Sub WriteBVarChar(w As BinaryWriter, s As String)
        w.Write(CByte(s.Length))
        w.Write(Encoding.Unicode.GetBytes(s))
    End Sub

    ''' <summary>A token whose body is preceded by its length (ENVCHANGE, LOGINACK, ERROR).</summary>
    Private Shared Sub WriteToken(w As BinaryWriter, token As Byte, body As Action(Of BinaryWriter))
        Dim b = NewWriter()
        body(b)
        Dim data = Bytes(b)
        w.Write(token)
        w.Write(CUShort(data.Length))
        w.Write(data)
    End Sub

    Private Shared Sub WriteEnvChange(w As BinaryWriter, type As Byte, newValue As String, oldValue As String)
        WriteToken(w, &HE3, Sub(b)
                                b.Write(type)
                                WriteBVarChar(b, newValue)
                                WriteBVarChar(b, oldValue)
                            End Sub)
    End Sub

    Private Shared Sub WriteError(w As BinaryWriter, number As Integer, severity As Byte, message As String)
        If message.Length > 4000 Then message = message.Substring(0, 4000)
        WriteToken(w, &HAA, Sub(b)
                                b.Write(number)
                                b.Write(CByte(1))   ' state
                                b.Write(severity)
                                b.Write(CUShort(message.Length))
                                b.Write(Encoding.Unicode.GetBytes(message))
                                ' The server name in every error is this fixed text, and the line
                                ' number is always 1, not the line that failed.
                                WriteBVarChar(b, "SqlServerStandIn")
                                WriteBVarChar(b, "")
                                b.Write(1)          ' line number
                            End Sub)
    End Sub

    Private Shared Sub WriteDone(w As BinaryWriter, token As Byte, status As UShort, curCmd As UShort, count As Long)
        w.Write(token)
        w.Write(status)
        w.Write(curCmd)
        w.Write(count)
    End Sub

    Private Shared Function DoneOnly(token As Byte, status As UShort) As Byte()
        Dim w = NewWriter()
        WriteDone(w, token, status, 0, 0)
        Return Bytes(w)
    End Function

    Private Shared Function ErrorReply(message As String, doneToken As Byte) As Byte()
        Dim w = NewWriter()
        WriteError(w, 50000, 16, message)
        WriteDone(w, doneToken, DONE_ERROR, 0, 0)
        Return Bytes(w)
    End Function
#End Region

End Class
