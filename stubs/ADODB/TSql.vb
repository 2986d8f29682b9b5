' Part of the ADODB stand-in: maps the program's SQLOLEDB connection strings to Npgsql ones and
' rewrites the T-SQL syntax PostgreSQL cannot parse (TOP n, [names], table hints, CONVERT, CAST
' types, DATEADD/DATEDIFF/DATEPART units, CHAR(n), FORMAT, EXEC and bare procedure calls, @@IDENTITY,
' 'alias', LIKE [...] classes, ? markers, MASTER.DBO. names, DBCC USEROPTIONS, SET DATEFORMAT, 0x… literals, DECLARE @name = value),
' and converts a UNION's column whose types PostgreSQL does not match.
' T-SQL functions and operators (ISNULL, GETDATE, LEN, text + text, ...) come from db/schema.sql.
Imports System.Text
Imports System.Text.RegularExpressions

Namespace ADODB
    Friend Module TSql
        Private Const LitOpen As Char = ChrW(1), LitClose As Char = ChrW(2)

        ''' <summary>Npgsql connection string from "Data Source=host[,port];Initial Catalog=db;User ID=u;Password=p".</summary>
        Friend Function MapConnectionString(ado As String, timeout As Integer) As String
            Dim host = "localhost", port = 5432, db = "", user = "", pwd = "", app = ""
            For Each part In If(ado, "").Split(";"c)
                Dim eq = part.IndexOf("="c)
                If eq < 0 Then Continue For
                Dim key = part.Substring(0, eq).Trim().ToLowerInvariant(), val = part.Substring(eq + 1).Trim()
                Select Case key
                    Case "data source", "server", "address", "addr", "host"
                        Dim h = val.Split("\"c)(0)
                        If h.Contains(",") Then
                            port = CInt(h.Split(","c)(1).Trim()) : h = h.Split(","c)(0)
                        End If
                        host = If(h.Trim() = "." OrElse h.Trim().ToLowerInvariant() = "(local)", "localhost", h.Trim())
                    Case "initial catalog", "database" : db = val
                    Case "user id", "uid", "user" : user = val
                    Case "password", "pwd" : pwd = val
                    Case "application name", "app" : app = val
                End Select
            Next
            ' SQL Server's PROGRAM_NAME (SYSPROCESSES) is the client program's title.
            If app = "" Then
                Dim exe = Reflection.Assembly.GetEntryAssembly()
                If exe IsNot Nothing Then app = If(exe.GetCustomAttributes(GetType(Reflection.AssemblyTitleAttribute), False).
                    Cast(Of Reflection.AssemblyTitleAttribute)().Select(Function(t) t.Title).FirstOrDefault(Function(t) t <> ""), exe.GetName().Name)
            End If
            Dim b As New Npgsql.NpgsqlConnectionStringBuilder With {
                .Host = host, .Port = port, .Database = db, .Username = user, .Password = pwd, .ApplicationName = app,
                .SearchPath = "dbo,public", .Timeout = Math.Max(1, Math.Min(timeout, 1024))}
            Return b.ConnectionString
        End Function

        ''' <summary>Rewrites one T-SQL command text for PostgreSQL; ? markers become @p0, @p1, ...</summary>
        Friend Function Rewrite(sql As String) As String
            Dim lits As New List(Of String)
            Dim s = Regex.Replace(If(sql, ""), "'(?:[^']|'')*'", Function(m)
                                                                   lits.Add(m.Value)
                                                                   Return LitOpen & (lits.Count - 1) & LitClose
                                                               End Function)
            ' [name] -> name, or "name" where it holds spaces.
            s = Regex.Replace(s, "\[([^\]]*)\]", Function(m) If(Regex.IsMatch(m.Groups(1).Value, "^\w+$"), m.Groups(1).Value, """" & m.Groups(1).Value & """"))
            ' A number run into the next keyword (1AND, 1GROUP): T-SQL reads them apart, PostgreSQL refuses.
            s = Regex.Replace(s, "(?<![\w.])(\d+)(?=(AND|OR|GROUP|ORDER)\b)", "$1 ", RegexOptions.IgnoreCase)
            ' Table hints.
            s = Regex.Replace(s, "\bWITH\s*\(\s*(NOLOCK|ROWLOCK|UPDLOCK|HOLDLOCK|READPAST|NOWAIT|READUNCOMMITTED)(\s*,\s*\w+)*\s*\)|\(\s*NOLOCK\s*\)", "", RegexOptions.IgnoreCase)
            ' MASTER.DBO.SYSPROCESSES -> DBO.SYSPROCESSES (no cross-database names in PostgreSQL; db/ has the views).
            s = Regex.Replace(s, "\bMASTER\s*\.\s*(?=DBO\s*\.)", "", RegexOptions.IgnoreCase)
            ' SET DATEFORMAT ymd -> the session's datestyle in the same order.
            s = Regex.Replace(s, "\bSET\s+DATEFORMAT\s+(DMY|MDY|YMD)\b", "SET datestyle = 'ISO, $1'", RegexOptions.IgnoreCase)
            ' SET IDENTITY_INSERT table ON|OFF -> a statement of no columns: db/'s identity keys take a given value.
            s = Regex.Replace(s, "\bSET\s+IDENTITY_INSERT\s+[\w.]+\s+(ON|OFF)\b", "SELECT WHERE FALSE;", RegexOptions.IgnoreCase)
            ' DBCC USEROPTIONS -> the useroptions view of db/.
            s = Regex.Replace(s, "^\s*DBCC\s+USEROPTIONS\s*;?\s*$", "SELECT * FROM useroptions", RegexOptions.IgnoreCase)
            ' DECLARE @name [AS] type = value lines: the value stands for @name in the rest of the batch.
            Dim variaveis As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            s = Regex.Replace(s, "^\s*DECLARE\s+@(\w+)\s+(?:AS\s+)?[\w(), ]+?\s*=\s*(.+?)\s*;?\s*$", Function(m)
                                                                                                   variaveis(m.Groups(1).Value) = "(" & m.Groups(2).Value & ")"
                                                                                                   Return ""
                                                                                               End Function, RegexOptions.IgnoreCase Or RegexOptions.Multiline)
            If variaveis.Count > 0 Then s = Regex.Replace(s, "(?<!@)@(\w+)", Function(m) If(variaveis.ContainsKey(m.Groups(1).Value), variaveis(m.Groups(1).Value), m.Value))
            ' A batch of EXEC lines without ";" between them.
            s = Regex.Replace(s, "(\r?\n\s*)(?=EXEC(?:UTE)?\s)", ";$1", RegexOptions.IgnoreCase)
            ' EXEC proc args -> SELECT * FROM proc(args); @name = value -> name => value. The program's
            ' procedures (SP_*, PROCEDURE_*) are also called bare, "SP_X a, b", which T-SQL runs as EXEC.
            s = Regex.Replace(s, "(^|;)\s*(?:EXEC(?:UTE)?\s+([\w.]+)|((?:DBO\.)?(?:SP|PROCEDURE)_\w+)(?=\s|;|$))([^;]*)", Function(m) m.Groups(1).Value & " SELECT * FROM " &
                                  m.Groups(2).Value & m.Groups(3).Value & "(" & Regex.Replace(m.Groups(4).Value, "@(\w+)\s*=", "$1 =>").Trim() & ")", RegexOptions.IgnoreCase)
            s = Regex.Replace(s, "^(\s*)DELETE\s+(?!FROM\b)", "$1DELETE FROM ", RegexOptions.IgnoreCase)
            s = Regex.Replace(s, "^(\s*)INSERT\s+(?!INTO\b)", "$1INSERT INTO ", RegexOptions.IgnoreCase)
            s = Regex.Replace(s, "@@IDENTITY", "lastval()", RegexOptions.IgnoreCase)
            ' Binary literals (0x…) are bytea in hex.
            s = Regex.Replace(s, "\b0x([0-9A-Fa-f]+)\b", "'\x$1'::bytea")
            ' A T-SQL batch of statements on their own lines, without ";" between them.
            s = Regex.Replace(s, "\)[ \t]*(\r?\n\s*)(?=(INSERT|UPDATE|DELETE)\s)", ");$1", RegexOptions.IgnoreCase)
            ' LIKE '%[^0-9]5[^0-9]%': a pattern with [...] classes, which ILIKE reads as plain text, is SIMILAR TO's.
            s = Regex.Replace(s, "\bLIKE(\s+" & LitOpen & "(\d+)" & LitClose & ")", Function(m) If(lits(CInt(m.Groups(2).Value)).Contains("["), "SIMILAR TO", "LIKE") & m.Groups(1).Value, RegexOptions.IgnoreCase)
            ' T-SQL's default collation compares text without case.
            s = Regex.Replace(s, "\bLIKE\b", "ILIKE", RegexOptions.IgnoreCase)
            ' AS 'alias' -> AS "alias".
            s = Regex.Replace(s, "\bAS(\s+)" & LitOpen & "(\d+)" & LitClose, Function(m) "AS" & m.Groups(1).Value & """" &
                                  lits(CInt(m.Groups(2).Value)).Trim("'"c).Replace("''", "'") & """", RegexOptions.IgnoreCase)
            s = FormatDate(s, lits)
            s = Functions(s)
            s = Top(s)
            ' ? -> @p0, @p1, ... (only outside literals, which are hidden here).
            Dim n = 0
            s = Regex.Replace(s, "\?", Function(m)
                                           n += 1
                                           Return "@p" & (n - 1)
                                       End Function)
            Return Regex.Replace(s, LitOpen & "(\d+)" & LitClose, Function(m) lits(CInt(m.Groups(1).Value)))
        End Function

        ''' <summary>For PostgreSQL's "UNION types integer and character varying cannot be matched" at
        ''' position pos (the later branch's expression): the command with that expression cast to the
        ''' first type; Nothing where the message is another or the expression is cast already.</summary>
        Friend Function UnionType(sql As String, message As String, pos As Integer) As String
            Dim m = Regex.Match(message, "^UNION types (.+) and (.+) cannot be matched$")
            If Not m.Success OrElse pos >= sql.Length OrElse Regex.IsMatch(sql.Substring(pos), "^CAST\s*\(", RegexOptions.IgnoreCase) Then Return Nothing
            Dim depth = 0, i = pos
            Do While i < sql.Length
                Select Case sql(i)
                    Case "'"c
                        i = sql.IndexOf("'"c, i + 1)
                        If i < 0 Then Return Nothing
                    Case "("c : depth += 1
                    Case ")"c : depth -= 1
                End Select
                If depth < 0 OrElse depth = 0 AndAlso (sql(i) = ","c OrElse Regex.IsMatch(sql.Substring(i), "^\s+(AS|FROM)\b", RegexOptions.IgnoreCase)) Then Exit Do
                i += 1
            Loop
            Return sql.Substring(0, pos) & "CAST(" & sql.Substring(pos, i - pos) & " AS " & m.Groups(1).Value & ")" & sql.Substring(i)
        End Function

        ''' <summary>SELECT [DISTINCT] TOP n ... -> SELECT [DISTINCT] ... LIMIT n, at the end of that SELECT's level.</summary>
        Private Function Top(s As String) As String
            Dim rx As New Regex("\bSELECT(\s+DISTINCT)?\s+TOP\s*\(?\s*(\d+)\s*\)?(\s+PERCENT)?", RegexOptions.IgnoreCase)
            Dim m = rx.Match(s)
            While m.Success
                Dim depth = 0, i = m.Index + m.Length
                While i < s.Length
                    Dim c = s(i)
                    If c = "("c Then depth += 1
                    If c = ")"c Then depth -= 1
                    If depth < 0 OrElse (depth = 0 AndAlso c = ";"c) Then Exit While
                    i += 1
                End While
                s = s.Substring(0, m.Index) & "SELECT" & m.Groups(1).Value & " " & s.Substring(m.Index + m.Length, i - m.Index - m.Length).TrimEnd() &
                    " LIMIT " & m.Groups(2).Value & s.Substring(i)
                m = rx.Match(s)
            End While
            Return s
        End Function

        ''' <summary>FORMAT(date, 'MMyyyy'[, culture]) -> to_char(date, 'MMYYYY'); 'd' is pt-BR's short date.</summary>
        Private Function FormatDate(s As String, lits As List(Of String)) As String
            Dim rx As New Regex("(?<![\w.])FORMAT\s*\(", RegexOptions.IgnoreCase)
            Dim m = rx.Match(s)
            While m.Success
                Dim args = Arguments(s, m.Index + m.Length)
                Dim lit = If(args Is Nothing OrElse args.Item1.Count < 2, Nothing, Regex.Match(args.Item1(1).Trim(), "^" & LitOpen & "(\d+)" & LitClose & "$"))
                If lit Is Nothing OrElse Not lit.Success Then
                    m = rx.Match(s, m.Index + m.Length)
                    Continue While
                End If
                Dim f = lits(CInt(lit.Groups(1).Value)).Trim("'"c)
                If f = "d" Then f = "dd/MM/yyyy"
                lits.Add("'" & Regex.Replace(f, "yyyy|yy|MM|dd|HH|mm|ss", Function(x) If(x.Value = "HH", "HH24", If(x.Value = "mm", "MI", x.Value.ToUpperInvariant()))) & "'")
                s = s.Substring(0, m.Index) & "to_char(" & args.Item1(0).Trim() & ", " & LitOpen & (lits.Count - 1) & LitClose & ")" & s.Substring(args.Item2 + 1)
                m = rx.Match(s, m.Index + 8)
            End While
            Return s
        End Function

        ''' <summary>CONVERT, CAST, DATEADD, DATEDIFF, DATEPART and CHAR(n), arguments rewritten inside out.</summary>
        Private Function Functions(s As String) As String
            Dim rx As New Regex("(?<![\w.])(CONVERT|CAST|DATEADD|DATEDIFF|DATEPART|CHAR)\s*\(", RegexOptions.IgnoreCase)
            Dim sb As New StringBuilder, pos = 0
            Dim m = rx.Match(s, pos)
            While m.Success
                Dim name = m.Groups(1).Value.ToUpperInvariant()
                Dim before = s.Substring(0, m.Index).TrimEnd()
                ' CHAR(n) after a column name or AS is a type, not the function.
                If name = "CHAR" AndAlso (Regex.IsMatch(before, "\bAS$", RegexOptions.IgnoreCase) OrElse
                    (Regex.IsMatch(before, "\w$") AndAlso Not Regex.IsMatch(before, "\b(SELECT|THEN|ELSE|WHEN|AND|OR|RETURN)$", RegexOptions.IgnoreCase))) Then
                    m = rx.Match(s, m.Index + m.Length)
                    Continue While
                End If
                Dim args = Arguments(s, m.Index + m.Length)
                If args Is Nothing Then Exit While
                Dim a = args.Item1.Select(Function(x) x.Trim()).ToList()
                Dim repl As String = Nothing
                Select Case name
                    Case "CONVERT"
                        If a.Count >= 2 Then
                            Dim t = MapType(a(0)), v = Functions(a(1))
                            If a.Count = 3 AndAlso Regex.IsMatch(a(0), "CHAR", RegexOptions.IgnoreCase) Then
                                repl = "CAST(convert_style(" & v & ", " & a(2) & ") AS " & t & ")"
                            Else
                                repl = "CAST(" & v & " AS " & t & ")"
                            End If
                        End If
                    Case "CAST"
                        Dim asm = Regex.Match(a(0), "^(.*)\bAS\s+([\w ]+(\([\w\s,]*\))?)$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                        If asm.Success Then repl = "CAST(" & Functions(asm.Groups(1).Value.Trim()) & " AS " & MapType(asm.Groups(2).Value) & ")"
                    Case "DATEADD", "DATEDIFF"
                        If a.Count = 3 Then repl = name.ToLowerInvariant() & "('" & a(0) & "', " & Functions(a(1)) & ", " & Functions(a(2)) & ")"
                    Case "DATEPART"
                        If a.Count = 2 Then
                            Dim u = a(0).ToLowerInvariant(), d = "CAST(" & Functions(a(1)) & " AS timestamp)"
                            Select Case u
                                Case "dw", "weekday" : repl = "(CAST(date_part('dow', " & d & ") AS integer) + 1)"
                                Case Else : repl = "CAST(date_part('" & DateUnit(u) & "', " & d & ") AS integer)"
                            End Select
                        End If
                    Case "CHAR"
                        If a.Count = 1 Then repl = "chr(" & Functions(a(0)) & ")"
                End Select
                If repl Is Nothing Then
                    m = rx.Match(s, m.Index + m.Length)
                    Continue While
                End If
                sb.Append(s, pos, m.Index - pos).Append(repl)
                pos = args.Item2 + 1
                m = rx.Match(s, pos)
            End While
            Return sb.Append(s.Substring(pos)).ToString()
        End Function

        ''' <summary>The comma-separated arguments after an opening parenthesis, and the index of the closing one.</summary>
        Private Function Arguments(s As String, start As Integer) As Tuple(Of List(Of String), Integer)
            Dim list As New List(Of String), depth = 0, from = start
            For i = start To s.Length - 1
                Select Case s(i)
                    Case "("c : depth += 1
                    Case ")"c
                        If depth = 0 Then
                            list.Add(s.Substring(from, i - from))
                            Return Tuple.Create(list, i)
                        End If
                        depth -= 1
                    Case ","c
                        If depth = 0 Then list.Add(s.Substring(from, i - from)) : from = i + 1
                End Select
            Next
            Return Nothing
        End Function

        Private Function DateUnit(u As String) As String
            Select Case u
                Case "yy", "yyyy", "year" : Return "year"
                Case "mm", "m", "month" : Return "month"
                Case "dd", "d", "day" : Return "day"
                Case "dy", "y", "dayofyear" : Return "doy"
                Case "wk", "ww", "week" : Return "week"
                Case "hh", "hour" : Return "hour"
                Case "mi", "n", "minute" : Return "minute"
                Case "ss", "s", "second" : Return "second"
                Case "qq", "q", "quarter" : Return "quarter"
            End Select
            Return u
        End Function

        ''' <summary>A T-SQL type name as PostgreSQL spells it.</summary>
        Private Function MapType(t As String) As String
            t = t.Trim()
            Dim m = Regex.Match(t, "^(\w+)\s*(\(.*\))?$")
            If Not m.Success Then Return t
            Dim len = m.Groups(2).Value
            If len.ToUpperInvariant().Contains("MAX") Then Return "text"
            Select Case m.Groups(1).Value.ToUpperInvariant()
                Case "DATETIME", "SMALLDATETIME", "DATETIME2" : Return "timestamp"
                Case "VARCHAR", "NVARCHAR" : Return If(len = "", "text", "varchar" & len)
                Case "CHAR", "NCHAR" : Return If(len = "", "char(30)", "char" & len)
                Case "TEXT", "NTEXT" : Return "text"
                Case "BIT" : Return "boolean"
                Case "TINYINT" : Return "smallint"
                Case "FLOAT" : Return "double precision"
                Case "MONEY", "SMALLMONEY" : Return "numeric(19,4)"
                Case "UNIQUEIDENTIFIER" : Return "uuid"
            End Select
            Return t
        End Function
    End Module
End Namespace
