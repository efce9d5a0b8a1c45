' Part of the SQL Server stand-in: turns the T-SQL that the site sends into SQLite's dialect, with
' as few rules as that SQL needs, and splits a batch into its statements.
Module TSql
    Private ReadOnly Rules As (Pattern As Regex, Replacement As String)() = {
        (New Regex("\[dbo\]\.|\bdbo\.", RegexOptions.IgnoreCase), ""),
        (New Regex("(?<!['\w])N'", RegexOptions.None), "'"),
        (New Regex("\bGETDATE\(\)", RegexOptions.IgnoreCase), "strftime('%Y-%m-%d %H:%M:%f','now','localtime')"),
        (New Regex("\bSCOPE_IDENTITY\(\)|@@IDENTITY\b", RegexOptions.IgnoreCase), "last_insert_rowid()"),
        (New Regex("\bISNULL\(", RegexOptions.IgnoreCase), "IFNULL("),
        (New Regex("\bint\s+IDENTITY\s*\(\s*1\s*,\s*1\s*\)(\s+NOT\s+NULL)?\s+PRIMARY\s+KEY\b", RegexOptions.IgnoreCase), "INTEGER PRIMARY KEY AUTOINCREMENT"),
        (New Regex("\bBEGIN\s+TRAN(SACTION)?\b", RegexOptions.IgnoreCase), "BEGIN"),
        (New Regex("\bCOMMIT\s+TRAN(SACTION)?\b", RegexOptions.IgnoreCase), "COMMIT"),
        (New Regex("\bROLLBACK\s+TRAN(SACTION)?\b", RegexOptions.IgnoreCase), "ROLLBACK")
    }
    Private ReadOnly Top As New Regex("^(\s*SELECT\s+(?:DISTINCT\s+)?)TOP\s*\(?\s*(\d+)\s*\)?\s*", RegexOptions.IgnoreCase)

    Function ToSqlite(sql As String) As String
        For Each rule In Rules
            sql = rule.Pattern.Replace(sql, rule.Replacement)
        Next
        Return sql
    End Function

    ' The statements of a batch, each translated; "SELECT TOP n ..." becomes "SELECT ... LIMIT n".
    Function Statements(sql As String) As List(Of String)
        Dim result As New List(Of String)
        For Each statement As String In Split(ToSqlite(sql))
            Dim m As Match = Top.Match(statement)
            If m.Success Then statement = m.Groups(1).Value & statement.Substring(m.Length) & " LIMIT " & m.Groups(2).Value
            result.Add(statement)
        Next
        Return result
    End Function

    ' Splits at the semicolons that stand outside quotes and brackets.
    Private Function Split(sql As String) As List(Of String)
        Dim parts As New List(Of String)
        Dim start As Integer = 0, quote As Char = Nothing
        For i As Integer = 0 To sql.Length - 1
            Dim c As Char = sql(i)
            If quote <> Nothing Then
                If c = quote Then quote = Nothing
            ElseIf c = "'"c OrElse c = """"c Then
                quote = c
            ElseIf c = "["c Then
                quote = "]"c
            ElseIf c = ";"c Then
                parts.Add(sql.Substring(start, i - start)) : start = i + 1
            End If
        Next
        parts.Add(sql.Substring(start))
        Return parts.Where(Function(p) p.Trim() <> "").ToList()
    End Function
End Module
