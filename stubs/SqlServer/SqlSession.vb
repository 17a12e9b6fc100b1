' The SQL side of the stand-in: one SQLite connection per client connection, the T-SQL split into
' statements and rewritten for SQLite, results turned into TDS tokens, errors worded as SQL Server 2000.

Public Class SqlErr
    Inherits Exception
    Public ReadOnly Number As Integer
    Sub New(n As Integer, msg As String)
        MyBase.New(msg) : Number = n
    End Sub
End Class

''' <summary>A declared constraint: PRIMARY KEY or FOREIGN KEY.</summary>
Public Class Con
    Public Name, Table, Type, RefTable As String, Id As Long, Cols As New List(Of String), RefCols As New List(Of String)
End Class

Public Class SqlSession
    Implements IDisposable
    ReadOnly Cn As SqliteConnection, DbName As String
    Public LastError As String
    Dim FmtOnly, Browse As Boolean
    Shared ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture
    Shared ReadOnly TokRx As New Regex("\s+|--[^\n]*|/\*[\s\S]*?\*/|[Nn]?'(?:[^']|'')*'|\[(?:[^\]]|\]\])*\]|""[^""]*""|\d+(?:\.\d+)?(?:[eE][-+]?\d+)?|[@#]*[\w$]+|<=|>=|<>|!=|\|\||\S")
    Shared ReadOnly StartWords As New HashSet(Of String) From {"select", "insert", "update", "delete", "create", "drop", "alter", "set", "use", "begin", "commit", "rollback", "print", "declare", "exec", "execute", "truncate", "with"}
    Shared ReadOnly Funcs As New Dictionary(Of String, String) From {{"left", "t_left"}}
    Const DateFmt = "yyyy-MM-dd HH:mm:ss.fff"

    Sub New(file As String, db As String)
        DbName = db
        Cn = New SqliteConnection(New SqliteConnectionStringBuilder With {.DataSource = If(file, ":memory:"), .Pooling = False}.ToString())
        Cn.Open()
        Cn.CreateFunction(Of Object, Object, Object, Object)("t_datediff", AddressOf DateDiffFn)
        Cn.CreateFunction(Of Object, Object, Object)("t_left", Function(s, n) If(IsNul(s) OrElse IsNul(n), Nothing, CObj(Left(CStr(s), CInt(n)))))
        Cn.CreateFunction(Of Object, Object)("t_normdate", Function(v) If(ToDate(v).HasValue, ToDate(v).Value.ToString(DateFmt, Inv), v))
        Exec("PRAGMA foreign_keys=ON")
        If file IsNot Nothing Then Exec("PRAGMA journal_mode=WAL")
        Exec("ATTACH ':memory:' AS INFORMATION_SCHEMA")
        Const T = " nvarchar(128) COLLATE NOCASE"
        Exec("CREATE TABLE INFORMATION_SCHEMA.KEY_COLUMN_USAGE (CONSTRAINT_NAME" & T & ", TABLE_NAME" & T & ", COLUMN_NAME" & T & ", ORDINAL_POSITION int);" &
             "CREATE TABLE INFORMATION_SCHEMA.TABLE_CONSTRAINTS (CONSTRAINT_NAME" & T & ", TABLE_NAME" & T & ", CONSTRAINT_TYPE" & T & ");" &
             "CREATE TABLE INFORMATION_SCHEMA.COLUMNS (TABLE_NAME" & T & ", COLUMN_NAME" & T & ", ORDINAL_POSITION int, DATA_TYPE" & T & ", IS_NULLABLE" & T & ");" &
             "CREATE TEMP TABLE sysobjects (name" & T & ", xtype" & T & ");CREATE TEMP TABLE sysdatabases (name" & T & ");")
    End Sub

    Sub Dispose() Implements IDisposable.Dispose
        Cn.Dispose()
    End Sub

    Shared Function IsNul(v As Object) As Boolean
        Return v Is Nothing OrElse IsDBNull(v)
    End Function

    Function NewCmd(sql As String, pars As IEnumerable(Of SqliteParameter)) As SqliteCommand
        Dim c = Cn.CreateCommand()
        c.CommandText = sql
        If pars IsNot Nothing Then
            For Each p In pars
                c.Parameters.AddWithValue(p.ParameterName, p.Value)
            Next
        End If
        Return c
    End Function

    Public Function Exec(sql As String, ParamArray vals() As Object) As Integer
        Using c = NewCmd(sql, vals.Select(Function(v, i) New SqliteParameter("@a" & i, If(v, DBNull.Value))))
            Return c.ExecuteNonQuery()
        End Using
    End Function

    Function Rows(sql As String) As List(Of Object())
        Dim res As New List(Of Object())
        Using c = NewCmd(sql, Nothing), r = c.ExecuteReader()
            While r.Read()
                Dim v(r.FieldCount - 1) As Object
                r.GetValues(v) : res.Add(v)
            End While
        End Using
        Return res
    End Function

    ''' <summary>A pooled connection taken again: roll back what was left open, SET options off.</summary>
    Public Sub Reset()
        FmtOnly = False : Browse = False
        Try
            Exec("ROLLBACK")
        Catch
        End Try
    End Sub

    Public Shared Function ToSqlite(v As Object) As Object
        If TypeOf v Is Date Then Return CDate(v).ToString(DateFmt, Inv)
        If TypeOf v Is Boolean Then Return If(CBool(v), 1L, 0L)
        Return v
    End Function

    Shared Function ToDate(v As Object) As Date?
        If TypeOf v Is Date Then Return CDate(v)
        Dim d As Date
        If TypeOf v Is String AndAlso Date.TryParse(CStr(v), Inv, DateTimeStyles.AllowWhiteSpaces, d) Then Return d
        Return Nothing
    End Function

    Shared Function DateDiffFn(unit As Object, a As Object, b As Object) As Object
        Dim x = ToDate(a), y = ToDate(b)
        ' A text value that does not parse as a date yields NULL here, where SQL Server raises a
        ' conversion error instead of returning NULL.
        If Not x.HasValue OrElse Not y.HasValue Then Return Nothing
        Dim d1 = x.Value, d2 = y.Value
        Select Case CStr(unit).ToLowerInvariant()
            Case "dd", "d", "day", "dy", "y", "dayofyear" : Return CLng((d2.Date - d1.Date).TotalDays)
            Case "mm", "m", "month" : Return CLng((d2.Year - d1.Year) * 12 + d2.Month - d1.Month)
            Case "yy", "yyyy", "year" : Return CLng(d2.Year - d1.Year)
            Case "hh", "hour" : Return d2.Ticks \ TimeSpan.TicksPerHour - d1.Ticks \ TimeSpan.TicksPerHour
            Case "mi", "n", "minute" : Return d2.Ticks \ TimeSpan.TicksPerMinute - d1.Ticks \ TimeSpan.TicksPerMinute
            ' Any unit not matched above, including week, quarter and millisecond, is counted in
            ' seconds here, whereas SQL Server counts weeks, quarters and milliseconds for those
            ' units and rejects unknown ones.
            Case Else : Return d2.Ticks \ TimeSpan.TicksPerSecond - d1.Ticks \ TimeSpan.TicksPerSecond
        End Select
    End Function

    ' ---------------------------------------------------------------- statements

    ''' <summary>Runs a batch (or the @stmt of sp_executesql when inProc) and writes its tokens.</summary>
    Public Sub Run(sql As String, pars As List(Of SqliteParameter), w As TdsWriter, inProc As Boolean)
        LastError = Nothing
        Dim status = 0, saved = {FmtOnly, Browse}
        Try
            ' One catch surrounds the whole statement loop, so any failing statement ends the rest
            ' of the batch here, whereas SQL Server goes on to the next statement after errors
            ' such as key or constraint violations.
            For Each st In Split(TokRx.Matches(sql).Select(Function(m) m.Value).Where(Function(t) Not (Char.IsWhiteSpace(t(0)) OrElse t.StartsWith("--") OrElse t.StartsWith("/*"))).ToList())
                RunOne(st, pars, w, If(inProc, &HFF, &HFD))
            Next
        Catch ex As Exception
            Dim e = MapError(ex, "")
            LastError = e.Message : status = 2
            w.Err(e.Number, 16, e.Message)
        End Try
        If inProc Then
            FmtOnly = saved(0) : Browse = saved(1) ' SET inside sp_executesql ends with it, as on SQL Server
            w.B(&H79) : w.I32(If(status = 0, 0, -6))
            w.Done(&HFE, status, 0, 0)
        Else
            w.Done(&HFD, status, 0, 0)
        End If
    End Sub

    Function Split(toks As List(Of String)) As List(Of List(Of String))
        Dim res As New List(Of List(Of String)), cur As New List(Of String), depth = 0
        For Each t In toks
            Dim l = t.ToLowerInvariant()
            If t = "(" Then depth += 1
            If t = ")" Then depth -= 1
            If depth = 0 AndAlso cur.Count > 0 AndAlso (t = ";" OrElse (StartWords.Contains(l) AndAlso Not Continues(cur, l))) Then
                res.Add(cur) : cur = New List(Of String)
            End If
            If t <> ";" Then cur.Add(t)
        Next
        If cur.Count > 0 Then res.Add(cur)
        Return res
    End Function

    ''' <summary>Whether a statement keyword belongs to the statement before it.</summary>
    Shared Function Continues(cur As List(Of String), l As String) As Boolean
        Dim prev = cur.Last().ToLowerInvariant(), first = cur(0).ToLowerInvariant()
        Dim has = Function(w As String) cur.Any(Function(x) x.Equals(w, StringComparison.OrdinalIgnoreCase))
        If {"on", "union", "all", "except", "intersect", "as", "exists", "not"}.Contains(prev) Then Return True
        If l = "set" AndAlso first = "update" AndAlso Not has("set") Then Return True
        If l = "select" AndAlso first = "insert" AndAlso Not has("values") AndAlso Not has("select") Then Return True
        Return False
    End Function

    ''' <summary>T-SQL tokens of one statement as SQLite text.</summary>
    Function Translate(toks As List(Of String)) As String
        Dim sb As New StringBuilder, n = toks.Count, i = 0, isCreate = toks(0).Equals("create", StringComparison.OrdinalIgnoreCase)
        Dim emit = Sub(s As String) sb.Append(s).Append(" "c)
        While i < n
            Dim t = toks(i), l = t.ToLowerInvariant(), nxt = If(i + 1 < n, toks(i + 1), "")
            i += 1
            If t.StartsWith("[") Then
                emit("""" & t.Substring(1, t.Length - 2).Replace("]]", "]").Replace("""", """""") & """")
            ElseIf t.Length > 1 AndAlso (t(0) = "N"c OrElse t(0) = "n"c) AndAlso t(1) = "'"c Then
                emit(t.Substring(1))
            ElseIf (l = "master" OrElse l = "dbo") AndAlso nxt = "." Then
                i += 1
                If i < n AndAlso toks(i) = "." Then i += 1
            ElseIf l = "datediff" AndAlso nxt = "(" AndAlso i + 1 < n Then
                emit("t_datediff ( '" & toks(i + 1) & "'") : i += 2
            ElseIf nxt = "(" AndAlso Funcs.ContainsKey(l) Then
                emit(Funcs(l))
            ElseIf isCreate AndAlso (l = "clustered" OrElse l = "nonclustered") Then
            ElseIf isCreate AndAlso l = "on" AndAlso nxt.ToLowerInvariant() = "[primary]" Then
                i += 1
            ElseIf isCreate AndAlso Regex.IsMatch(l, "^(n?(var)?char|n?text|sysname)$") Then
                emit(t)
                ' The length is only written into the column declaration; SQLite does not enforce
                ' it, so longer values are stored, where SQL Server would reject them with a
                ' truncation error.
                If nxt = "(" AndAlso i + 2 < n Then emit("(" & If(toks(i + 1).ToLowerInvariant() = "max", "4000", toks(i + 1)) & ")") : i += 3
                ' SQLite's NOCASE folds only ASCII letters, so accented or other non-ASCII letters
                ' still compare case-sensitively here, unlike SQL Server's case-insensitive
                ' collations.
                emit("COLLATE NOCASE")
            Else
                emit(t)
            End If
        End While
        Return sb.ToString()
    End Function

    Sub RunOne(toks As List(Of String), pars As List(Of SqliteParameter), w As TdsWriter, doneTok As Integer)
        Dim kind = toks(0).ToLowerInvariant()
        Select Case kind
            Case "set"
                If toks.Count >= 3 Then
                    Dim opt = toks(1).ToLowerInvariant(), v = toks(2).Equals("on", StringComparison.OrdinalIgnoreCase)
                    If opt = "fmtonly" Then FmtOnly = v
                    If opt = "no_browsetable" Then Browse = v
                End If
            ' These statements are skipped and send no DONE token, so USE never switches database,
            ' PRINT sends no message and DECLARE creates no variable, all of which SQL Server
            ' would do.
            Case "use", "print", "declare"
            Case "select", "with" : Query(Translate(toks), pars, w, doneTok)
            Case "insert", "update", "delete"
                If Not FmtOnly Then Dml(toks, kind, pars, w, doneTok)
            Case Else
                If FmtOnly Then Return
                If kind = "begin" OrElse kind = "commit" OrElse kind = "rollback" Then
                    Exec(kind.ToUpperInvariant())
                Else
                    Using c = NewCmd(Translate(toks), pars)
                        c.ExecuteNonQuery()
                    End Using
                End If
                w.Done(doneTok, 1, 0, 0)
        End Select
    End Sub

    Sub Dml(toks As List(Of String), kind As String, pars As List(Of SqliteParameter), w As TdsWriter, doneTok As Integer)
        Dim k = If(toks.Count > 2 AndAlso {"into", "from"}.Contains(toks(1).ToLowerInvariant()), 2, 1)
        Dim target = toks(k).Trim("["c, "]"c, """"c)
        Dim sql = Translate(toks), count = 0
        Exec("SAVEPOINT dml")
        Exec("PRAGMA defer_foreign_keys=ON")
        Try
            Using c = NewCmd(sql, pars)
                count = c.ExecuteNonQuery()
            End Using
            If kind <> "delete" Then ' datetimes kept as 'yyyy-MM-dd HH:mm:ss.fff' text, whatever form they came in
                For Each ci In TableInfo(target).Values.Where(Function(r) KindOfType(CStr(r(2))) = "D")
                    Dim q = """" & CStr(ci(1)) & """"
                    Exec("UPDATE """ & target & """ SET " & q & " = t_normdate(" & q & ") WHERE typeof(" & q & ")='text' AND " & q & " <> t_normdate(" & q & ")")
                Next
            End If
            CheckForeignKeys(kind, target)
            Exec("RELEASE dml")
        Catch ex As Exception
            Try
                Exec("ROLLBACK TO dml") : Exec("RELEASE dml")
            Catch
            End Try
            Throw MapError(ex, kind)
        End Try
        w.Done(doneTok, &H11, If(kind = "insert", &HC3, If(kind = "delete", &HC4, &HC5)), count)
    End Sub

    Sub CheckForeignKeys(kind As String, target As String)
        Dim cons = Constraints(), eq = StringComparer.OrdinalIgnoreCase
        Dim tables = {target}.Concat(cons.Where(Function(c) c.Type = "FOREIGN KEY" AndAlso eq.Equals(c.RefTable, target)).Select(Function(c) c.Table)).Distinct(eq)
        For Each t In tables
            For Each r In Rows("PRAGMA foreign_key_check(""" & t & """)")
                Dim child = CStr(r(0)), fk = cons.First(Function(c) c.Type = "FOREIGN KEY" AndAlso eq.Equals(c.Table, child) AndAlso c.Id = CLng(r(3)))
                If eq.Equals(child, target) AndAlso kind <> "delete" Then
                    Throw New SqlErr(547, kind.ToUpperInvariant() & " statement conflicted with COLUMN FOREIGN KEY constraint '" & fk.Name & "'. The conflict occurred in database '" & DbName & "', table '" & fk.RefTable & "', column '" & fk.RefCols(0) & "'.")
                End If
                Throw New SqlErr(547, kind.ToUpperInvariant() & " statement conflicted with COLUMN REFERENCE constraint '" & fk.Name & "'. The conflict occurred in database '" & DbName & "', table '" & child & "', column '" & fk.Cols(0) & "'.")
            Next
        Next
    End Sub

    Function MapError(ex As Exception, kind As String) As SqlErr
        If TypeOf ex Is SqlErr Then Return CType(ex, SqlErr)
        Dim msg = ex.Message, m = Regex.Match(msg, "^SQLite Error \d+: '(.*)'\.?$", RegexOptions.Singleline)
        If m.Success Then msg = m.Groups(1).Value
        m = Regex.Match(msg, "UNIQUE constraint failed: (\w+)\.")
        If m.Success Then
            Dim t = m.Groups(1).Value, pk = Constraints().FirstOrDefault(Function(c) c.Type = "PRIMARY KEY" AndAlso c.Table.Equals(t, StringComparison.OrdinalIgnoreCase))
            ' Every UNIQUE failure is reported as a PRIMARY KEY violation, even one from a unique
            ' constraint or index, where SQL Server names a UNIQUE KEY constraint instead.
            Return New SqlErr(2627, "Violation of PRIMARY KEY constraint '" & If(pk Is Nothing, "PK_" & t, pk.Name) & "'. Cannot insert duplicate key in object '" & t & "'.")
        End If
        ' Errors not recognised above keep SQLite's wording under number 50000, whereas SQL Server
        ' would return its own error number and message.
        Return New SqlErr(50000, msg)
    End Function

    ' ---------------------------------------------------------------- results

    Function TableInfo(t As String) As Dictionary(Of String, Object())
        Dim d As New Dictionary(Of String, Object())(StringComparer.OrdinalIgnoreCase)
        For Each r In Rows("PRAGMA table_info(""" & t.Replace("""", """""") & """)")
            d(CStr(r(1))) = r
        Next
        Return d
    End Function

    ''' <summary>I int, L bigint, B bit, D datetime, F float, S nvarchar.</summary>
    Shared Function KindOfType(decl As String) As String
        decl = decl.ToLowerInvariant()
        If decl.Contains("bigint") Then Return "L"
        If decl.Contains("int") Then Return "I"
        If decl.StartsWith("bit") Then Return "B"
        If decl.Contains("date") OrElse decl.Contains("time") Then Return "D"
        If Regex.IsMatch(decl, "float|real|dec|numeric|money|double") Then Return "F"
        If Regex.IsMatch(decl, "char|text|clob") Then Return "S"
        Return Nothing
    End Function

    Shared Function KindOfValues(rows As List(Of Object()), i As Integer) As String
        Dim str = False, dbl = False, lng = False, big = False
        For Each r In rows
            Dim v = r(i)
            If TypeOf v Is Long Then
                lng = True : big = big OrElse CLng(v) > Integer.MaxValue OrElse CLng(v) < Integer.MinValue
            ElseIf TypeOf v Is Double Then
                dbl = True
            ElseIf Not IsNul(v) Then
                str = True
            End If
        Next
        Return If(str OrElse Not (dbl OrElse lng), "S", If(dbl, "F", If(big, "L", "I")))
    End Function

    Sub Query(sql As String, pars As List(Of SqliteParameter), w As TdsWriter, doneTok As Integer)
        If Regex.IsMatch(sql, "information_schema|sysobjects|sysdatabases", RegexOptions.IgnoreCase) Then RefreshCatalog()
        Dim rs As New List(Of Object()), n As Integer, names As New List(Of String), tabs As New List(Of String), bases As New List(Of String)
        Using c = NewCmd(sql, pars), r = c.ExecuteReader()
            n = r.FieldCount
            Dim sch = r.GetSchemaTable()
            For i = 0 To n - 1
                names.Add(r.GetName(i))
                Dim row = sch.Rows(i)
                tabs.Add(If(IsNul(row("BaseTableName")), "", CStr(row("BaseTableName"))))
                bases.Add(If(IsNul(row("BaseColumnName")), "", CStr(row("BaseColumnName"))))
            Next
            While Not FmtOnly AndAlso r.Read()
                Dim v(n - 1) As Object
                r.GetValues(v) : rs.Add(v)
            End While
        End Using
        Dim infos As New Dictionary(Of String, Dictionary(Of String, Object()))(StringComparer.OrdinalIgnoreCase)
        Dim kinds(n - 1) As String, nul(n - 1) As Boolean, key(n - 1) As Boolean
        Dim tabList = tabs.Where(Function(x) x <> "").Distinct(StringComparer.OrdinalIgnoreCase).ToList()
        For i = 0 To n - 1
            nul(i) = True
            If tabs(i) <> "" Then
                If Not infos.ContainsKey(tabs(i)) Then infos(tabs(i)) = TableInfo(tabs(i))
                Dim ci As Object() = Nothing
                If infos(tabs(i)).TryGetValue(bases(i), ci) Then
                    kinds(i) = KindOfType(CStr(ci(2))) : nul(i) = CLng(ci(3)) = 0 : key(i) = CLng(ci(5)) > 0
                End If
            End If
            If kinds(i) Is Nothing Then kinds(i) = KindOfValues(rs, i)
        Next
        w.B(&H81) : w.U16(n)
        For i = 0 To n - 1
            w.I32(0) : w.U16(If(nul(i), 1, 0) Or If(tabs(i) <> "", 8, 0))
            Select Case kinds(i)
                Case "I" : w.B(&H26) : w.B(4)
                Case "L" : w.B(&H26) : w.B(8)
                Case "B" : w.B(&H68) : w.B(1)
                Case "F" : w.B(&H6D) : w.B(8)
                Case "D" : w.B(&H6F) : w.B(8)
                ' Every text column is described as nvarchar(4000), whatever its declared length;
                ' WriteValue cuts longer values to 4000 characters, where SQL Server returns the
                ' full value of a longer column.
                Case Else : w.B(&HE7) : w.U16(8000) : w.Raw(TdsWriter.Collation)
            End Select
            w.BVar(names(i))
        Next
        If Browse Then
            Dim tn As New TdsWriter, ci As New TdsWriter
            For Each t In tabList
                tn.B(1) : tn.UsVar(t)
            Next
            For i = 0 To n - 1
                Dim diff = tabs(i) <> "" AndAlso Not bases(i).Equals(names(i)), ti = tabs(i)
                ci.B(i + 1) : ci.B(If(ti = "", 0, tabList.FindIndex(Function(x) x.Equals(ti, StringComparison.OrdinalIgnoreCase)) + 1))
                ci.B(If(tabs(i) = "", 4, 0) Or If(key(i), 8, 0) Or If(diff, &H20, 0))
                If diff Then ci.BVar(bases(i))
            Next
            w.Tok(&HA4, tn) : w.Tok(&HA5, ci)
        End If
        For Each r In rs
            w.B(&HD1)
            For i = 0 To n - 1
                WriteValue(w, kinds(i), r(i))
            Next
        Next
        w.Done(doneTok, &H11, &HC1, rs.Count)
    End Sub

    Shared Sub WriteValue(w As TdsWriter, k As String, v As Object)
        Dim ok = Not IsNul(v)
        Dim d As Date? = Nothing
        If ok AndAlso k = "D" Then d = ToDate(v) : ok = d.HasValue
        If ok AndAlso k <> "S" AndAlso k <> "D" Then
            Try
                v = If(k = "F", CObj(Convert.ToDouble(v, Inv)), If(TypeOf v Is String AndAlso k = "B", CObj(CBool(v)), CObj(Convert.ToInt64(v, Inv))))
            Catch
                ok = False
            End Try
        End If
        If Not ok Then
            If k = "S" Then w.U16(&HFFFF) Else w.B(0)
            Return
        End If
        Select Case k
            Case "I" : w.B(4) : w.I32(CInt(v))
            Case "L" : w.B(8) : w.I64(CLng(v))
            Case "B" : w.B(1) : w.B(If(CBool(v), 1, 0))
            Case "F" : w.B(8) : w.Raw(BitConverter.GetBytes(CDbl(v)))
            Case "D"
                Dim dt = d.Value, ticks = CInt(Math.Min(Math.Round(dt.TimeOfDay.TotalMilliseconds * 0.3), 25919999))
                w.B(8) : w.I32((dt.Date - New Date(1900, 1, 1)).Days) : w.I32(ticks)
            Case Else
                Dim s = If(TypeOf v Is Byte(), BitConverter.ToString(CType(v, Byte())).Replace("-", ""), If(TypeOf v Is Double, CDbl(v).ToString("R", Inv), Convert.ToString(v, Inv)))
                If s.Length > 4000 Then s = s.Substring(0, 4000)
                w.U16(s.Length * 2) : w.Raw(Encoding.Unicode.GetBytes(s))
        End Select
    End Sub

    ' ---------------------------------------------------------------- catalogue

    Function TableNames() As List(Of String)
        Return Rows("SELECT name FROM main.sqlite_master WHERE type='table' AND name NOT LIKE 'sqlite_%' ORDER BY name").Select(Function(r) CStr(r(0))).ToList()
    End Function

    ''' <summary>Primary and foreign keys of every table, named as declared (else PK_t / FK_t_ref).</summary>
    Function Constraints() As List(Of Con)
        Dim res As New List(Of Con)
        For Each t In TableNames()
            Dim ddl = CStr(Rows("SELECT sql FROM main.sqlite_master WHERE type='table' AND name='" & t.Replace("'", "''") & "'")(0)(0))
            Dim pk = TableInfo(t).Values.Where(Function(r) CLng(r(5)) > 0).OrderBy(Function(r) CLng(r(5))).ToList()
            If pk.Count > 0 Then
                Dim m = Regex.Match(ddl, "CONSTRAINT\s+\W?(\w+)\W?\s+PRIMARY\s+KEY", RegexOptions.IgnoreCase)
                Dim c As New Con With {.Name = If(m.Success, m.Groups(1).Value, "PK_" & t), .Table = t, .Type = "PRIMARY KEY"}
                c.Cols.AddRange(pk.Select(Function(r) CStr(r(1))))
                res.Add(c)
            End If
            For Each g In Rows("PRAGMA foreign_key_list(""" & t & """)").GroupBy(Function(r) CLng(r(0)))
                Dim rows = g.OrderBy(Function(r) CLng(r(1))).ToList(), ref = CStr(rows(0)(2))
                Dim c As New Con With {.Table = t, .Type = "FOREIGN KEY", .Id = g.Key, .RefTable = ref, .Name = "FK_" & t & "_" & ref}
                For Each m As Match In Regex.Matches(ddl, "CONSTRAINT\s+\W?(\w+)\W?\s+FOREIGN\s+KEY\s*\(\s*\W?(\w+)[^)]*\)\s*REFERENCES\s+\W?(\w+)", RegexOptions.IgnoreCase)
                    If m.Groups(2).Value.Equals(CStr(rows(0)(3)), StringComparison.OrdinalIgnoreCase) AndAlso m.Groups(3).Value.Equals(ref, StringComparison.OrdinalIgnoreCase) Then c.Name = m.Groups(1).Value
                Next
                c.Cols.AddRange(rows.Select(Function(r) CStr(r(3))))
                If IsNul(rows(0)(4)) Then
                    c.RefCols.AddRange(TableInfo(ref).Values.Where(Function(r) CLng(r(5)) > 0).OrderBy(Function(r) CLng(r(5))).Select(Function(r) CStr(r(1))))
                Else
                    c.RefCols.AddRange(rows.Select(Function(r) CStr(r(4))))
                End If
                res.Add(c)
            Next
        Next
        Return res
    End Function

    Sub RefreshCatalog()
        Exec("DELETE FROM INFORMATION_SCHEMA.KEY_COLUMN_USAGE; DELETE FROM INFORMATION_SCHEMA.TABLE_CONSTRAINTS; DELETE FROM INFORMATION_SCHEMA.COLUMNS;" &
             "DELETE FROM temp.sysobjects; DELETE FROM temp.sysdatabases")
        For Each t In TableNames()
            Exec("INSERT INTO temp.sysobjects VALUES (@a0, 'U')", t)
            For Each r In TableInfo(t).Values
                Exec("INSERT INTO INFORMATION_SCHEMA.COLUMNS VALUES (@a0, @a1, @a2, @a3, @a4)", t, r(1), CLng(r(0)) + 1, Regex.Match(CStr(r(2)), "^\w*").Value.ToLowerInvariant(), If(CLng(r(3)) = 0, "YES", "NO"))
            Next
        Next
        For Each c In Constraints()
            Exec("INSERT INTO INFORMATION_SCHEMA.TABLE_CONSTRAINTS VALUES (@a0, @a1, @a2)", c.Name, c.Table, c.Type)
            For i = 0 To c.Cols.Count - 1
                Exec("INSERT INTO INFORMATION_SCHEMA.KEY_COLUMN_USAGE VALUES (@a0, @a1, @a2, @a3)", c.Name, c.Table, c.Cols(i), i + 1)
            Next
        Next
        ' Only master and the .db files in the data folder are listed, whereas SQL Server's
        ' sysdatabases also lists tempdb, model and msdb.
        Exec("INSERT INTO temp.sysdatabases VALUES ('master')")
        For Each f In Directory.GetFiles(DataDir, "*.db")
            Exec("INSERT INTO temp.sysdatabases VALUES (@a0)", Path.GetFileNameWithoutExtension(f))
        Next
    End Sub
End Class
