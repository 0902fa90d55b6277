' Part of the stand-in SQL Server for this project's tests and tries (TDS over loopback onto SQLite):
' rewrites the T-SQL forms that the project sends and SQLite spells otherwise, and splits a batch
' into its statements.
Module SqlText

    Public Function Rewrite(ByVal sql As String) As String
        sql = Regex.Replace(sql, "\bsystem\.dbo\.|\[dbo\]\.", "", RegexOptions.IgnoreCase)
        sql = Regex.Replace(sql, "\bISNULL\s*\(", "IFNULL(", RegexOptions.IgnoreCase)
        sql = Regex.Replace(sql, "\bINT\s+IDENTITY\s+PRIMARY\s+KEY\b", "INTEGER PRIMARY KEY", RegexOptions.IgnoreCase)
        sql = ConvertToCast(sql)
        sql = Regex.Replace(sql, "^\s*ALTER\s+VIEW\s+\[?(\w+)\]?\s+AS\b", "DROP VIEW IF EXISTS $1; CREATE VIEW $1 AS", RegexOptions.IgnoreCase)

        ' INSERT INTO t (cols) OUTPUT INSERTED.col VALUES (...)  ->  INSERT INTO t (cols) VALUES (...) RETURNING col
        Dim output As Match = Regex.Match(sql, "\s+OUTPUT\s+INSERTED\.(\w+)", RegexOptions.IgnoreCase)
        If output.Success Then
            sql = sql.Remove(output.Index, output.Length) & " RETURNING " & output.Groups(1).Value
        End If

        ' '(' + X + ')' : a + next to a string literal joins strings
        Dim text As String = sql
        sql = Regex.Replace(text, "'(?:[^']|'')*'|\+",
            Function(token As Match) If(token.Value = "+" AndAlso NextToLiteral(text, token.Index), "||", token.Value))
        Return sql
    End Function

    ' CONVERT(type, expr) -> CAST(expr AS type), also when type or expr holds parentheses.
    Private Function ConvertToCast(ByVal sql As String) As String
        Dim pattern As New Regex("\bCONVERT\s*\(", RegexOptions.IgnoreCase)
        Dim found As Match = pattern.Match(sql)
        Do While found.Success
            Dim start As Integer = found.Index + found.Length
            Dim comma As Integer = -1
            Dim depth As Integer = 0
            Dim index As Integer = start
            Do While index < sql.Length
                Dim c As Char = sql(index)
                If c = "("c Then
                    depth += 1
                ElseIf c = ")"c Then
                    If depth = 0 Then Exit Do
                    depth -= 1
                ElseIf c = ","c AndAlso depth = 0 AndAlso comma < 0 Then
                    comma = index
                End If
                index += 1
            Loop
            Dim type As String = sql.Substring(start, comma - start).Trim()
            Dim expression As String = sql.Substring(comma + 1, index - comma - 1).Trim()
            sql = sql.Substring(0, found.Index) & "CAST(" & expression & " AS " & type & ")" & sql.Substring(index + 1)
            found = pattern.Match(sql, found.Index)
        Loop
        Return sql
    End Function

    Private Function NextToLiteral(ByVal sql As String, ByVal index As Integer) As Boolean
        Dim before As String = sql.Substring(0, index).TrimEnd()
        Dim after As String = sql.Substring(index + 1).TrimStart()
        Return before.EndsWith("'") OrElse after.StartsWith("'")
    End Function

    ' The statements of a batch, split at the semicolons outside quotes.
    Public Function Split(ByVal sql As String) As List(Of String)
        Dim statements As New List(Of String)
        Dim start As Integer = 0
        Dim index As Integer = 0
        Do While index < sql.Length
            Dim c As Char = sql(index)
            If c = "'"c Then
                index = sql.IndexOf(c, index + 1)
                If index < 0 Then index = sql.Length
            ElseIf c = ";"c Then
                statements.Add(sql.Substring(start, index - start))
                start = index + 1
            End If
            index += 1
        Loop
        statements.Add(sql.Substring(Math.Min(start, sql.Length)))
        statements.RemoveAll(Function(statement As String) statement.Trim() = "")
        Return statements
    End Function

End Module
