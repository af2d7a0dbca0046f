Imports System.Text.RegularExpressions

''' <summary>
''' Rewrites the T-SQL that LINQ to SQL sends into PostgreSQL; parameters stay as @name.
''' </summary>
Public Module TSql

    ''' <summary>
    ''' LINQ to SQL parts the statements of one batch by a blank line.
    ''' </summary>
    Public Function SplitStatements(sql As String) As String()
        Return Regex.Split(sql.Trim(), "\r?\n\s*\r?\n").Where(Function(s) s.Trim() <> "").ToArray()
    End Function

    Public Function Rewrite(statement As String) As String
        Dim s = Regex.Replace(statement.Trim().TrimEnd(";"c), "\[([^\]]*)\]", """$1""")
        Dim top = Regex.Match(s, "\bTOP\s*\((\d+)\)\s*", RegexOptions.IgnoreCase)
        If top.Success Then s = s.Remove(top.Index, top.Length) & " LIMIT " & top.Groups(1).Value
        s = Regex.Replace(s, "\bSCOPE_IDENTITY\(\)", "lastval()", RegexOptions.IgnoreCase)
        ' SQL Server's COUNT is an int, PostgreSQL's a bigint.
        s = Regex.Replace(s, "\bCOUNT\(\*\)", "CAST(COUNT(*) AS integer)", RegexOptions.IgnoreCase)
        Return RewriteConvert(s)
    End Function

    ''' <summary>
    ''' CONVERT(type, expression) becomes CAST(expression AS type), nested ones included.
    ''' </summary>
    Private Function RewriteConvert(s As String) As String
        Do
            Dim m = Regex.Match(s, "\bCONVERT\s*\(", RegexOptions.IgnoreCase)
            If Not m.Success Then Return s
            Dim depth = 0, comma = -1, i = m.Index + m.Length
            Do
                Select Case s(i)
                    Case "("c : depth += 1
                    Case ")"c : If depth = 0 Then Exit Do Else depth -= 1
                    Case ","c : If depth = 0 AndAlso comma < 0 Then comma = i
                End Select
                i += 1
            Loop
            Dim type = s.Substring(m.Index + m.Length, comma - m.Index - m.Length)
            Dim expr = s.Substring(comma + 1, i - comma - 1).Trim()
            s = s.Substring(0, m.Index) & $"CAST({expr} AS {PgType(type)})" & s.Substring(i + 1)
        Loop
    End Function

    Private Function PgType(type As String) As String
        Dim t = type.Trim().ToLowerInvariant()
        If Regex.IsMatch(t, "^n?varchar\(max\)$") Then Return "text"
        t = Regex.Replace(t, "^n(var)?char", "$1char")
        t = Regex.Replace(t, "^decimal", "numeric")
        Select Case t
            Case "int" : Return "integer"
            Case "bit" : Return "boolean"
            Case "datetime", "datetime2", "smalldatetime" : Return "timestamp"
            Case "tinyint" : Return "smallint"
            Case Else : Return t
        End Select
    End Function

End Module
