' Stand-in for Microsoft SQL Server (test/dev only): rewrites the T-SQL the program sends into
' SQLite - [names] to "names", N'..' to '..', GETDATE() and friends, SELECT TOP n to LIMIT n,
' @@IDENTITY/SCOPE_IDENTITY(), ISNULL/LEN, WITH (NOLOCK), 'MM/dd/yyyy HH:mm:ss' literals to
' 'yyyy-MM-dd HH:mm:ss', and splits a batch at its semicolons, leaving out SET/USE statements.
Imports System.Globalization
Imports System.Text.RegularExpressions

Friend Module TSql

    Private Const NowLocal As String = "datetime('now','localtime')"

    ''' <summary>The batch as SQLite statements, in order; SET and USE statements are left out.</summary>
    Public Function Translate(batch As String) As List(Of String)
        Dim result As New List(Of String)
        For Each stmt In SplitAndRewrite(batch)
            Dim s = Regex.Replace(stmt, "\bWITH\s*\(\s*NOLOCK\s*\)", "", RegexOptions.IgnoreCase).Trim()
            ' "SET NOCOUNT ON" and the like may also stand ahead of a statement without a semicolon.
            s = Regex.Replace(s, "^(SET\s+(NOCOUNT|XACT_ABORT|ANSI_\w+|QUOTED_IDENTIFIER|ARITHABORT|" &
                                 "CONCAT_NULL_YIELDS_NULL|NUMERIC_ROUNDABORT|IMPLICIT_TRANSACTIONS)\s+(ON|OFF)\b\s*)+",
                              "", RegexOptions.IgnoreCase)
            If s = "" OrElse Regex.IsMatch(s, "^(SET|USE)\s", RegexOptions.IgnoreCase) OrElse
               s.Equals("GO", StringComparison.OrdinalIgnoreCase) Then Continue For
            If Regex.IsMatch(s, "^EXEC(UTE)?\b", RegexOptions.IgnoreCase) Then
                Throw New NotSupportedException("Stored procedures are not supported by the SQL Server stand-in: " & s)
            End If
            result.Add(s)
        Next
        Return result
    End Function

    Private Function SplitAndRewrite(sql As String) As List(Of String)
        Dim statements As New List(Of String)
        Dim sb As New StringBuilder
        Dim limits As New Dictionary(Of Integer, String)   ' SELECT TOP n at a depth, as LIMIT n
        Dim lastWord = ""
        Dim depth = 0
        Dim i = 0
        While i < sql.Length
            Dim c = sql(i)
            Dim nextC = If(i + 1 < sql.Length, sql(i + 1), ControlChars.NullChar)
            If c = "'"c OrElse c = """"c Then
                Dim j = EndOfQuoted(sql, i)
                Dim text = sql.Substring(i, j - i)
                sb.Append(If(c = "'"c, DateLiteral(text), text))
                i = j
            ElseIf c = "["c Then
                Dim j = sql.IndexOf("]"c, i)
                If j < 0 Then j = sql.Length
                sb.Append(""""c).Append(sql.Substring(i + 1, j - i - 1).Replace("""", """""")).Append(""""c)
                i = j + 1
            ElseIf c = "-"c AndAlso nextC = "-"c Then
                Dim j = sql.IndexOf(ControlChars.Lf, i)
                i = If(j < 0, sql.Length, j)
                sb.Append(" "c)
            ElseIf c = "/"c AndAlso nextC = "*"c Then
                Dim j = sql.IndexOf("*/", i + 2, StringComparison.Ordinal)
                i = If(j < 0, sql.Length, j + 2)
                sb.Append(" "c)
            ElseIf c = ";"c Then
                statements.Add(sb.ToString() & LimitAt(limits, 0))
                sb.Clear()
                limits.Clear()
                lastWord = ""
                depth = 0
                i += 1
            ElseIf c = "@"c Then
                Dim j = i + 1
                While j < sql.Length AndAlso (IsWordChar(sql(j)) OrElse sql(j) = "@"c)
                    j += 1
                End While
                Dim name = sql.Substring(i, j - i)
                Select Case name.ToUpperInvariant()
                    Case "@@IDENTITY" : sb.Append("last_insert_rowid()")
                    Case "@@ROWCOUNT" : sb.Append("changes()")
                    Case Else : sb.Append(name)
                End Select
                i = j
            ElseIf Char.IsLetter(c) OrElse c = "_"c Then
                Dim j = i
                While j < sql.Length AndAlso IsWordChar(sql(j))
                    j += 1
                End While
                Dim word = sql.Substring(i, j - i)
                Dim up = word.ToUpperInvariant()
                Dim rest = sql.Substring(j)
                Dim emptyParens = Regex.Match(rest, "^\s*\(\s*\)")
                Dim isCall = Regex.IsMatch(rest, "^\s*\(")
                If up = "N" AndAlso rest.StartsWith("'") Then
                    word = ""                              ' N'text' is 'text'
                ElseIf (up = "GETDATE" OrElse up = "SYSDATETIME") AndAlso emptyParens.Success Then
                    word = NowLocal
                    j += emptyParens.Length
                ElseIf (up = "GETUTCDATE" OrElse up = "SYSUTCDATETIME") AndAlso emptyParens.Success Then
                    word = "datetime('now')"
                    j += emptyParens.Length
                ElseIf up = "SCOPE_IDENTITY" AndAlso emptyParens.Success Then
                    word = "last_insert_rowid()"
                    j += emptyParens.Length
                ElseIf up = "CURRENT_TIMESTAMP" Then
                    word = NowLocal
                ElseIf up = "ISNULL" AndAlso isCall Then
                    word = "IFNULL"
                ElseIf up = "LEN" AndAlso isCall Then
                    word = "LENGTH"
                ElseIf up = "TOP" AndAlso (lastWord = "SELECT" OrElse lastWord = "DISTINCT") Then
                    Dim m = Regex.Match(rest, "^\s*(?:\(\s*(\d+)\s*\)|(\d+))")
                    If m.Success Then
                        limits(depth) = m.Groups(1).Value & m.Groups(2).Value
                        word = ""
                        j += m.Length
                    End If
                End If
                sb.Append(word)
                lastWord = up
                i = j
            Else
                If c = "("c Then depth += 1
                If c = ")"c Then
                    sb.Append(LimitAt(limits, depth))   ' a sub-select's TOP ends at its parenthesis
                    depth -= 1
                End If
                sb.Append(c)
                i += 1
            End If
        End While
        statements.Add(sb.ToString() & LimitAt(limits, 0))
        Return statements
    End Function

    ''' <summary>" LIMIT n" for a SELECT TOP n pending at this depth (and forgets it), else "".</summary>
    Private Function LimitAt(limits As Dictionary(Of Integer, String), depth As Integer) As String
        Dim n As String = Nothing
        If Not limits.TryGetValue(depth, n) Then Return ""
        limits.Remove(depth)
        Return " LIMIT " & n
    End Function

    Private Function IsWordChar(c As Char) As Boolean
        Return Char.IsLetterOrDigit(c) OrElse c = "_"c OrElse c = "$"c OrElse c = "#"c
    End Function

    ''' <summary>The index just past the quoted text starting at start (a doubled quote escapes it).</summary>
    Private Function EndOfQuoted(sql As String, start As Integer) As Integer
        Dim q = sql(start)
        Dim j = start + 1
        Do
            Dim k = sql.IndexOf(q, j)
            If k < 0 Then Return sql.Length
            If k + 1 < sql.Length AndAlso sql(k + 1) = q Then
                j = k + 2
            Else
                Return k + 1
            End If
        Loop
    End Function

    ''' <summary>
    ''' SQL Server reads 'MM/dd/yyyy HH:mm:ss' as a date; SQLite keeps text, so such literals are
    ''' turned into 'yyyy-MM-dd HH:mm:ss', which sorts and compares correctly as text.
    ''' </summary>
    Private Function DateLiteral(literal As String) As String
        Dim inner = literal.Substring(1, Math.Max(0, literal.Length - 2))
        If Not Regex.IsMatch(inner, "^\d{1,2}/\d{1,2}/\d{4}(\s+\d{1,2}:\d{2}(:\d{2}(\.\d{1,7})?)?(\s*[AaPp][Mm])?)?$") Then Return literal
        Dim d As Date
        If Not Date.TryParse(inner, CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then Return literal
        Return "'" & d.ToString(If(d.Millisecond = 0, "yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd HH:mm:ss.fff"), CultureInfo.InvariantCulture) & "'"
    End Function

End Module
