' Stand-in for Microsoft SQL Server (test/dev only): rewrites the T-SQL the program sends into
' SQLite - [names] to "names", and 'MM/dd/yyyy HH:mm:ss' literals to 'yyyy-MM-dd HH:mm:ss'.
Imports System.Globalization
Imports System.Text.RegularExpressions

Friend Module TSql

    ''' <summary>The statement as SQLite runs it; quoted text is left alone unless it is such a date.</summary>
    Public Function Translate(sql As String) As String
        Return Regex.Replace(sql, "'(?:[^']|'')*'|\[([^\]]*)\]",
                             Function(m) If(m.Groups(1).Success, """" & m.Groups(1).Value & """", DateLiteral(m.Value)))
    End Function

    ''' <summary>
    ''' SQL Server reads 'MM/dd/yyyy HH:mm:ss' as a date; SQLite keeps text, so such literals are
    ''' turned into 'yyyy-MM-dd HH:mm:ss', which sorts and compares correctly as text.
    ''' </summary>
    Private Function DateLiteral(literal As String) As String
        Dim inner = literal.Substring(1, literal.Length - 2)
        Dim d As Date
        If Not Regex.IsMatch(inner, "^\d{1,2}/\d{1,2}/\d{4} \d{1,2}:\d{2}:\d{2}$") OrElse
           Not Date.TryParse(inner, CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then Return literal
        Return "'" & d.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) & "'"
    End Function

End Module
