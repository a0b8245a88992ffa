' Part of the SQL Server stand-in, used only because SQL Server can't be had here:
' the T-SQL rules of DESIGN §4 that turn the program's statements into MariaDB ones.
Module TSql
    Const Opt As RegexOptions = RegexOptions.IgnoreCase Or RegexOptions.Singleline

    ' Splits a batch on ; outside literals, quoted names and comments (comments are dropped).
    Function Split(sql As String) As List(Of String)
        Dim list As New List(Of String), sb As New StringBuilder, i = 0
        While i < sql.Length
            Dim c = sql(i), nxt = If(i + 1 < sql.Length, sql(i + 1), " "c)
            If c = "'"c OrElse c = """"c OrElse c = "["c Then
                Dim j = QuotedEnd(sql, i)
                sb.Append(sql, i, j - i) : i = j
            ElseIf c = "-"c AndAlso nxt = "-"c Then
                Dim j = sql.IndexOf(vbLf, i)
                i = If(j < 0, sql.Length, j) : sb.Append(" ")
            ElseIf c = "/"c AndAlso nxt = "*"c Then
                Dim j = sql.IndexOf("*/", i + 2)
                i = If(j < 0, sql.Length, j + 2) : sb.Append(" ")
            ElseIf c = ";"c Then
                If sb.ToString().Trim() <> "" Then list.Add(sb.ToString().Trim())
                sb.Clear() : i += 1
            Else
                sb.Append(c) : i += 1
            End If
        End While
        If sb.ToString().Trim() <> "" Then list.Add(sb.ToString().Trim())
        Return list
    End Function

    ' Index just past the literal or quoted name starting at i ('' ]] "" stay inside).
    Function QuotedEnd(s As String, i As Integer) As Integer
        Dim close = If(s(i) = "["c, "]"c, s(i)), j = i + 1
        While j < s.Length
            If s(j) = close Then
                If j + 1 < s.Length AndAlso s(j + 1) = close Then j += 1 Else Return j + 1
            End If
            j += 1
        End While
        Return s.Length
    End Function

    ' The variable of EXEC (@v) / EXECUTE (@v), else Nothing.
    Function ExecVar(stmt As String) As String
        Dim m = Regex.Match(stmt, "^EXEC(UTE)?\s*\(\s*(@\w+)\s*\)$", Opt)
        Return If(m.Success, m.Groups(2).Value, Nothing)
    End Function

    ' One statement in MariaDB's words; "" when it is dropped.
    Function Translate(stmt As String) As String
        ' SET NOCOUNT ON and every statement starting DECLARE @ become an empty string, so nothing
        ' runs for them here, whereas SQL Server sets the option or declares the variable.
        If Regex.IsMatch(stmt, "^(SET\s+NOCOUNT\s+ON|DECLARE\s+@.*)$", Opt) Then Return ""
        Dim lits As New List(Of String), sb As New StringBuilder, i = 0
        While i < stmt.Length ' string literals become placeholders, N'...' loses its N
            Dim c = stmt(i)
            If c = "'"c Then
                If sb.Length > 0 AndAlso "Nn".Contains(sb(sb.Length - 1)) AndAlso
                   (sb.Length = 1 OrElse Not (Char.IsLetterOrDigit(sb(sb.Length - 2)) OrElse "_@#$".Contains(sb(sb.Length - 2)))) Then sb.Length -= 1
                Dim j = QuotedEnd(stmt, i)
                sb.Append(ChrW(1) & lits.Count & ChrW(2)) : lits.Add(stmt.Substring(i, j - i)) : i = j
            ElseIf c = """"c OrElse c = "["c Then
                Dim j = QuotedEnd(stmt, i)
                sb.Append(stmt, i, j - i) : i = j
            Else
                sb.Append(c) : i += 1
            End If
        End While
        Dim s = Regex.Replace(sb.ToString(), "(?<![\w@#$])(\[dbo\]|dbo)\s*\.\s*(?=[\w\[""])", "", Opt)
        Dim src = s
        s = Regex.Replace(src, "(?:(\[[^\]]+\]|\w+)\s*\.\s*)?INFORMATION_SCHEMA\s*\.\s*(TABLES|COLUMNS)\b",
            Function(m) Aliased(src, m, InfoSchema(m.Groups(2).Value.ToUpperInvariant(), m.Groups(1).Value), m.Groups(2).Value), Opt)
        src = s
        ' sys.databases gives only a name column here, with one row for each non-system MariaDB
        ' schema, while SQL Server's view has many more columns, such as database_id.
        s = Regex.Replace(src, "\bsys\s*\.\s*databases\b", Function(m) Aliased(src, m,
            "(SELECT SCHEMA_NAME AS name FROM information_schema.SCHEMATA WHERE SCHEMA_NAME NOT IN " &
            "('mysql','information_schema','performance_schema','sys'))", "sys_databases"), Opt)
        s = StringAgg(s)
        s = Regex.Replace(s, "\bAS\s+NVARCHAR\s*\(\s*MAX\s*\)", "AS CHAR", Opt)
        s = Regex.Replace(s, "\bNVARCHAR\s*\(\s*MAX\s*\)", "LONGTEXT", Opt)
        s = Regex.Replace(s, "\bDATEDIFF\s*\(\s*SECOND\s*,", "TIMESTAMPDIFF(SECOND,", Opt)
        Return Regex.Replace(s, ChrW(1) & "(\d+)" & ChrW(2), Function(m) lits(CInt(m.Groups(1).Value)))
    End Function

    ' A derived table; gets an alias of its own when the statement gives none.
    Function Aliased(src As String, m As Match, table As String, name As String) As String
        Dim rest = src.Substring(m.Index + m.Length)
        If Regex.IsMatch(rest, "^\s*(AS\b|(?!(WHERE|ORDER|GROUP|HAVING|UNION|JOIN|INNER|LEFT|RIGHT|FULL|CROSS|OUTER|ON|LIMIT|EXCEPT|INTERSECT)\b)[\w\[""])", Opt) Then Return table
        Return table & " AS " & name
    End Function

    ' [db].INFORMATION_SCHEMA.TABLES|COLUMNS with SQL Server's columns and values.
    Function InfoSchema(view As String, db As String) As String
        db = db.Trim("["c, "]"c)
        Dim where = " WHERE TABLE_SCHEMA = " & If(db = "", "DATABASE()", "'" & db.Replace("'", "''") & "'")
        If view = "TABLES" Then
            ' TABLE_SCHEMA comes out as the fixed 'dbo' for every table and TABLE_CATALOG as the
            ' database, whereas SQL Server gives each table its own schema.
            Return "(SELECT TABLE_SCHEMA AS TABLE_CATALOG, 'dbo' AS TABLE_SCHEMA, TABLE_NAME, TABLE_TYPE FROM information_schema.TABLES" &
                where & " AND TABLE_TYPE IN ('BASE TABLE','VIEW'))"
        End If
        Return "(SELECT TABLE_SCHEMA AS TABLE_CATALOG, 'dbo' AS TABLE_SCHEMA, TABLE_NAME, COLUMN_NAME, ORDINAL_POSITION, CASE" &
            " WHEN DATA_TYPE IN ('varchar','char') AND CHARACTER_SET_NAME IN ('utf8','utf8mb3') THEN CONCAT('n', DATA_TYPE)" &
            " WHEN DATA_TYPE = 'longtext' THEN 'nvarchar' WHEN DATA_TYPE IN ('tinytext','mediumtext') THEN 'text'" &
            " WHEN DATA_TYPE = 'double' THEN 'float' ELSE DATA_TYPE END AS DATA_TYPE FROM information_schema.COLUMNS" & where & ")"
    End Function

    ' STRING_AGG(x, sep) -> GROUP_CONCAT(x SEPARATOR sep)
    Function StringAgg(s As String) As String
        Do
            Dim m = Regex.Match(s, "\bSTRING_AGG\s*\(", Opt)
            If Not m.Success Then Return s
            Dim a = m.Index + m.Length, depth = 0, comma = -1, i = a
            While i < s.Length
                If s(i) = "("c Then depth += 1
                If s(i) = ")"c Then
                    If depth = 0 Then Exit While
                    depth -= 1
                End If
                If s(i) = ","c AndAlso depth = 0 Then comma = i
                i += 1
            End While
            If comma < 0 OrElse i >= s.Length Then Return s
            s = s.Substring(0, m.Index) & "GROUP_CONCAT(" & s.Substring(a, comma - a) & " SEPARATOR " &
                s.Substring(comma + 1, i - comma - 1).Trim() & s.Substring(i)
        Loop
    End Function
End Module
