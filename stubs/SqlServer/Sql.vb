' T-SQL as SqlClient callers send it: tokens, statements, translation to SQLite, execution.

Class Tk
  Public K As Char, T As String, W As String = "", P As Integer, Src As String ' K: w word, q quoted name, s string, n number, p @var, o operator
  Function Iz(ParamArray ws As String()) As Boolean
    Return K = "w"c AndAlso ws.Contains(W)
  End Function
  Function Op(o As String) As Boolean
    Return K = "o"c AndAlso T = o
  End Function
  Shared Function Wd(t As String) As Tk
    Return New Tk With {.K = "w"c, .T = t, .W = t.ToLower()}
  End Function
End Class

Partial Class Session
  Public Db As SqliteConnection, DbName As String, LoginName As String, LoginSid As Byte(), C As String = "main"
  Dim FmtOnly, Browse As Boolean, Attached As New HashSet(Of String)(SC)

  Shared Function NewPrm() As Prm
    Return New Prm(SC)
  End Function

  Shared Function Syntax(s As List(Of Tk), i As Integer) As SqlErr
    Return Er(102, If(i < s.Count, "Incorrect syntax near '" & s(i).T & "'.", "Incorrect syntax near the end of the input."))
  End Function

  Shared Function Lex(s As String) As List(Of Tk)
    Dim r As New List(Of Tk), i = 0, n = s.Length
    Dim wc = Function(ch As Char) Char.IsLetterOrDigit(ch) OrElse ch = "_"c OrElse ch = "#"c OrElse ch = "$"c OrElse ch = "@"c
    While i < n
      Dim c = s(i), st = i, t As New Tk With {.P = i, .Src = s}
      If Char.IsWhiteSpace(c) Then i += 1 : Continue While
      If c = "-"c AndAlso i + 1 < n AndAlso s(i + 1) = "-"c Then
        While i < n AndAlso s(i) <> vbLf : i += 1 : End While
        Continue While
      End If
      If c = "/"c AndAlso i + 1 < n AndAlso s(i + 1) = "*"c Then
        i = s.IndexOf("*/", i + 2) : i = If(i < 0, n, i + 2) : Continue While
      End If
      If (c = "N"c OrElse c = "n"c) AndAlso i + 1 < n AndAlso s(i + 1) = "'"c Then i += 1 : c = "'"c
      If c = "'"c OrElse c = "["c OrElse c = """"c Then
        Dim q = If(c = "["c, "]"c, c), sb As New StringBuilder
        i += 1
        Do
          If i >= n Then Throw Er(105, "Unclosed quotation mark after the character string '" & sb.ToString() & "'.")
          If s(i) = q Then
            If i + 1 < n AndAlso s(i + 1) = q Then sb.Append(q) : i += 2 : Continue Do
            i += 1 : Exit Do
          End If
          sb.Append(s(i)) : i += 1
        Loop
        t.K = If(c = "'"c, "s"c, "q"c) : t.T = sb.ToString()
      ElseIf c = "0"c AndAlso i + 1 < n AndAlso (s(i + 1) = "x"c OrElse s(i + 1) = "X"c) Then
        i += 2
        While i < n AndAlso Uri.IsHexDigit(s(i)) : i += 1 : End While
        t.K = "n"c : t.T = "X'" & s.Substring(st + 2, i - st - 2) & "'"
      ElseIf Char.IsDigit(c) OrElse (c = "."c AndAlso i + 1 < n AndAlso Char.IsDigit(s(i + 1)) AndAlso (r.Count = 0 OrElse r.Last().K = "o"c)) Then
        While i < n AndAlso (Char.IsDigit(s(i)) OrElse s(i) = "."c) : i += 1 : End While
        If i + 1 < n AndAlso (s(i) = "e"c OrElse s(i) = "E"c) AndAlso (Char.IsDigit(s(i + 1)) OrElse "+-".Contains(s(i + 1))) Then
          i += 2
          While i < n AndAlso Char.IsDigit(s(i)) : i += 1 : End While
        End If
        t.K = "n"c : t.T = s.Substring(st, i - st)
      ElseIf wc(c) Then
        While i < n AndAlso wc(s(i)) : i += 1 : End While
        t.T = s.Substring(st, i - st) : t.K = If(c = "@"c, "p"c, "w"c) : t.W = t.T.ToLower()
      Else
        Dim two = If(i + 1 < n, s.Substring(i, 2), "")
        t.K = "o"c : t.T = If({"<>", "<=", ">=", "!=", "!<", "!>", "||"}.Contains(two), two, c.ToString()) : i += t.T.Length
      End If
      r.Add(t)
    End While
    Return r
  End Function

  ' Splits a batch into statements the way T-SQL reads them without semicolons.
  Shared Function SplitStmts(tk As List(Of Tk)) As List(Of List(Of Tk))
    Dim res As New List(Of List(Of Tk)), cur As New List(Of Tk), depth = 0, caseD = 0, proc = False
    For i = 0 To tk.Count - 1
      Dim t = tk(i), split = False
      If t.Op("(") Then depth += 1
      If t.Op(")") Then depth -= 1
      If t.Op(";") AndAlso depth = 0 AndAlso Not proc Then
        If cur.Count > 0 Then res.Add(cur)
        cur = New List(Of Tk) : Continue For
      End If
      If t.K = "w"c AndAlso Not proc Then
        If t.W = "case" Then
          caseD += 1
        ElseIf t.W = "end" AndAlso caseD > 0 Then
          caseD -= 1
        ElseIf depth = 0 AndAlso caseD = 0 AndAlso cur.Count > 0 Then
          Dim pv = cur.Last(), p = If(pv.K = "w"c, pv.W, pv.T), f = cur(0).W, nx = If(i + 1 < tk.Count, tk(i + 1).W, "")
          Select Case t.W
            Case "select"
              split = Not {"union", "all", "except", "intersect", "as", "("}.Contains(p) AndAlso f <> "with" AndAlso
                Not (f = "insert" AndAlso Not cur.Any(Function(x) x.Iz("values", "select")))
            Case "insert", "update", "delete" : split = Not {"on", "for", "of", "instead"}.Contains(p)
            Case "set" : split = f <> "update" AndAlso f <> "alter" AndAlso f <> "merge"
            Case "alter", "drop" : split = nx <> "column" AndAlso nx <> "constraint"
            Case "create", "use", "exec", "execute", "declare", "print", "backup", "restore", "if", "else", "begin", "commit", "rollback",
              "return", "truncate", "end"
              split = True
          End Select
        End If
      End If
      If split Then res.Add(cur) : cur = New List(Of Tk)
      cur.Add(t)
      If cur.Count = 2 AndAlso cur(0).Iz("create", "alter") AndAlso cur(1).Iz("proc", "procedure") Then proc = True
    Next
    If cur.Count > 0 Then res.Add(cur)
    Return res
  End Function

  ' Runs a batch; answers results and errors. True when no error stopped it.
  Function RunSql(sql As String, prm As Prm, inProc As Boolean) As Boolean
    Try
      RunStmts(sql, prm, inProc)
      Return True
    Catch ex As RetEx
      Return True
    Catch ex As Exception
      SendError(ex) : Return False
    End Try
  End Function

  Class RetEx : Inherits Exception
  End Class

  Sub RunStmts(sql As String, prm As Prm, inProc As Boolean)
    Dim st = SplitStmts(Lex(sql)), i = 0
    While i < st.Count : i = ExecStmt(st, i, prm, inProc) : End While
  End Sub

  Shared Function Single1(st As List(Of List(Of Tk)), j As Integer, w As String) As Boolean
    Return j < st.Count AndAlso st(j).Count = 1 AndAlso st(j)(0).W = w
  End Function

  Function ExecStmt(st As List(Of List(Of Tk)), i As Integer, prm As Prm, inProc As Boolean, Optional skip As Boolean = False) As Integer
    If i >= st.Count Then Throw Syntax(st(0), Integer.MaxValue)
    Dim s = st(i)
    If s(0).W = "if" Then
      Dim c = Not skip AndAlso CLng(Scalar("select case when (" & Tr(s, 1, s.Count) & ") then 1 else 0 end", prm)) = 1
      Dim j = ExecStmt(st, i + 1, prm, inProc, skip OrElse Not c)
      If Single1(st, j, "else") Then j = ExecStmt(st, j + 1, prm, inProc, skip OrElse c)
      Return j
    ElseIf Single1(st, i, "begin") Then
      Dim j = i + 1
      While Not Single1(st, j, "end") : j = ExecStmt(st, j, prm, inProc, skip) : End While
      Return j + 1
    End If
    If Not skip Then ExecOne(s, prm, inProc)
    Return i + 1
  End Function

  Sub ExecOne(s As List(Of Tk), prm As Prm, inProc As Boolean)
    Dim w = s(0).W, w2 = If(s.Count > 1, s(1).W, ""), tok As Byte = If(inProc, &HFF, &HFD)
    Select Case w
      Case "set"
        If s.Count > 3 AndAlso s(1).K = "p"c AndAlso s(2).Op("=") Then
          prm(s(1).T.ToLower()) = Scalar("select " & Tr(s, 3, s.Count), prm)
        ElseIf s.Count > 2 Then
          Dim on_ = s.Last().W = "on"
          If w2 = "fmtonly" Then FmtOnly = on_
          If w2 = "no_browsetable" Then Browse = on_
        End If
      Case "declare"
        Dim i = 1
        While i < s.Count AndAlso s(i).K = "p"c
          Dim j = i + 1, d = 0
          While j < s.Count AndAlso Not (d = 0 AndAlso (s(j).Op(",") OrElse s(j).Op("="))) : d += If(s(j).Op("("), 1, If(s(j).Op(")"), -1, 0)) : j += 1 : End While
          Dim e = j
          If j < s.Count AndAlso s(j).Op("=") Then
            e = j + 1 : d = 0
            While e < s.Count AndAlso Not (d = 0 AndAlso s(e).Op(",")) : d += If(s(e).Op("("), 1, If(s(e).Op(")"), -1, 0)) : e += 1 : End While
          End If
          prm(s(i).T.ToLower()) = If(e > j, Scalar("select " & Tr(s, j + 1, e), prm), DBNull.Value)
          i = e + 1
        End While
      Case "print" : Msg(&HAB, 0, CStr(Scalar("select " & Tr(s, 1, s.Count), prm)), 0) : Return
      Case "return" : Throw New RetEx()
      Case "use"
        If s.Count <> 2 Then Throw Syntax(s, 2)
        Dim old = DbName : UseDb(s(1).T) : Env(1, DbName, old)
      Case "begin", "commit", "rollback"
        If s.Count > 1 AndAlso Not s(1).Iz("tran", "transaction", "work") Then Throw Syntax(s, 1)
        If w = "begin" AndAlso s.Count = 1 Then Throw Syntax(s, 1)
        TranCmd(w)
      Case "exec", "execute" : ExecCall(s, prm)
      Case "create", "alter", "drop", "backup", "restore"
        If Not {"table", "index", "view", "unique", "trigger", "nonclustered", "clustered"}.Contains(w2) Then
          If Not FmtOnly Then CatStmt(s)
          Done(1, 0, tok) : Return
        End If
        If w2 = "table" AndAlso (w = "create" OrElse w = "alter") Then s = FixTable(s)
        If s Is Nothing Then Done(1, 0, tok) : Return
        Generic(s, prm, tok)
      Case "select", "insert", "update", "delete", "with", "truncate"
        If w = "truncate" Then s = {Tk.Wd("delete"), Tk.Wd("from")}.Concat(s.Skip(2)).ToList()
        Generic(s, prm, tok)
      Case Else
        If s(0).K <> "w"c Then Throw Syntax(s, 0)
        ExecCall({Tk.Wd("exec")}.Concat(s).ToList(), prm)
    End Select
    Done(1, 0, tok)
  End Sub

  Sub Generic(s As List(Of Tk), prm As Prm, tok As Byte)
    Dim w = s(0).W
    If FmtOnly AndAlso w <> "select" AndAlso w <> "with" Then Done(1, 0, tok) : Return
    Using cmd = NewCmd(Tr(s, 0, s.Count), prm), r = cmd.ExecuteReader()
      If r.FieldCount > 0 Then
        Dim n = SendRows(r) : Done(&H11, n, tok, &HC1)
      ElseIf {"insert", "update", "delete", "with"}.Contains(w) Then
        Done(&H11, Math.Max(0, r.RecordsAffected), tok)
      Else
        Done(1, 0, tok)
      End If
    End Using
  End Sub

  Function NewCmd(sql As String, prm As Prm) As SqliteCommand
    Dim cmd = Db.CreateCommand()
    cmd.CommandText = sql
    For Each it In prm
      Dim v = If(it.Value, DBNull.Value)
      If TypeOf v Is DateTime Then v = DtStr(v)
      If TypeOf v Is Boolean Then v = If(v, 1L, 0L)
      If TypeOf v Is Decimal OrElse TypeOf v Is Single Then v = CDbl(v)
      cmd.Parameters.AddWithValue(If(it.Key.StartsWith("@"), it.Key, "@" & it.Key).ToLower(), v)
    Next
    Return cmd
  End Function

  Function Scalar(sql As String, prm As Prm) As Object
    Using cmd = NewCmd(sql, prm)
      Return cmd.ExecuteScalar()
    End Using
  End Function

  ' ---- translation of one statement (or part) to SQLite
  Shared Function Match(s As List(Of Tk), i As Integer) As Integer
    Dim d = 0
    For j = i To s.Count - 1
      If s(j).Op("(") Then d += 1
      If s(j).Op(")") Then d -= 1 : If d = 0 Then Return j
    Next
    Throw Syntax(s, s.Count)
  End Function

  Shared Function Args(s As List(Of Tk), a As Integer, b As Integer) As List(Of Integer())
    Dim r As New List(Of Integer()), d = 0, st = a
    For j = a To b - 1
      If s(j).Op("(") Then d += 1
      If s(j).Op(")") Then d -= 1
      If d = 0 AndAlso s(j).Op(",") Then r.Add({st, j}) : st = j + 1
    Next
    If b > a Then r.Add({st, b})
    Return r
  End Function

  Shared Function Lit(s As String) As String
    Return "'" & s.Replace("'", "''") & "'"
  End Function
  Shared Function Qn(s As String) As String
    Return """" & s.Replace("""", """""") & """"
  End Function

  Function Tr(s As List(Of Tk), a As Integer, b As Integer) As String
    Dim o As New StringBuilder, lim As String = Nothing, i = a
    While i < b
      Dim t = s(i)
      If t.Op("(") Then
        Dim j = Match(s, i)
        o.Append("(").Append(Tr(s, i + 1, j)).Append(") ") : i = j + 1 : Continue While
      End If
      If t.W = "top" AndAlso i > a AndAlso s(i - 1).Iz("select", "distinct") AndAlso i + 1 < b Then
        If s(i + 1).Op("(") Then
          Dim j = Match(s, i + 1) : lim = Tr(s, i + 2, j) : i = j + 1
        Else
          lim = s(i + 1).T : i += 2
        End If
        If i < b AndAlso s(i).W = "percent" Then i += 1
        If i + 1 < b AndAlso s(i).W = "with" AndAlso s(i + 1).W = "ties" Then i += 2
        Continue While
      End If
      If t.K = "w"c OrElse t.K = "q"c Then
        Dim parts As New List(Of Tk) From {t}, j = i + 1
        While j + 1 < b AndAlso s(j).Op(".")
          If s(j + 1).K = "w"c OrElse s(j + 1).K = "q"c Then
            parts.Add(s(j + 1)) : j += 2
          ElseIf s(j + 1).Op(".") Then
            parts.Add(Tk.Wd("dbo")) : j += 1
          Else
            Exit While
          End If
        End While
        If parts.Count = 1 AndAlso t.K = "w"c AndAlso j < b AndAlso s(j).Op("(") Then
          Dim k = Match(s, j)
          o.Append(Func(t.W, s, j + 1, k)).Append(" ") : i = k + 1 : Continue While
        End If
        o.Append(ObjRef(parts)).Append(" ") : i = j : Continue While
      End If
      Select Case t.K
        Case "s"c : o.Append(Lit(t.T))
        Case "p"c
          Select Case t.W
            Case "@@identity" : o.Append("last_insert_rowid()")
            Case "@@rowcount" : o.Append("changes()")
            Case "@@servername" : o.Append(Lit(ServerName))
            Case "@@version" : o.Append("('Microsoft SQL Server stand-in on SQLite ' || sqlite_version())")
            Case "@@trancount" : o.Append(If(AutoC, "0", "1"))
            Case "@@error" : o.Append("0")
            Case Else : o.Append(t.W)
          End Select
        Case Else : o.Append(t.T)
      End Select
      o.Append(" ") : i += 1
    End While
    If lim IsNot Nothing Then o.Append(" LIMIT ").Append(lim)
    Return o.ToString()
  End Function

  Function ObjRef(p As List(Of Tk)) As String
    Dim n = p.Count, L = p(n - 1).T, v As String = Nothing
    If n = 1 Then
      Select Case If(p(0).K = "w"c, p(0).W, "")
        Case "system_user" : Return Lit(LoginName)
        Case "current_user", "session_user" : Return DbUser()
        Case "current_timestamp" : Return Func("getdate", p, 0, 0)
      End Select
      If L.ToLower().StartsWith("sys") Then v = CatView(DbName, L)
      If v IsNot Nothing Then Return v
      Return If(p(0).K = "w"c, p(0).T, Qn(L))
    End If
    If {"sys", "dbo"}.Contains(p(n - 2).T.ToLower()) Then
      v = CatView(If(n >= 3, p(n - 3).T, DbName), L)
      If v IsNot Nothing Then Return v
    End If
    If n = 2 Then Return If(p(0).T.ToLower() = "dbo", Qn(L), Qn(p(0).T) & "." & Qn(L))
    If p(0).T.ToLower() = "dbo" Then Return Qn(p(1).T) & "." & Qn(L)
    Return SchemaOf(p(n - 3).T) & "." & Qn(L)
  End Function

  ' The current database's user of this login, as CURRENT_USER gives it
  Function DbUser() As String
    Return "ifnull((select name from " & C & ".sys_database_principals where database_id=" & DbId(DbName) & " and sid=X'" & BitConverter.ToString(LoginSid).Replace("-", "") & "'),'guest')"
  End Function

  Function Func(f As String, s As List(Of Tk), a As Integer, b As Integer) As String
    Dim ar = Args(s, a, b), x = Function(k As Integer) Tr(s, ar(k)(0), ar(k)(1))
    Select Case f
      Case "getdate", "sysdatetime", "current_timestamp" : Return "strftime('%Y-%m-%d %H:%M:%f','now','localtime')"
      Case "getutcdate", "sysutcdatetime" : Return "strftime('%Y-%m-%d %H:%M:%f','now')"
      Case "isnull" : Return "ifnull(" & Tr(s, a, b) & ")"
      Case "len", "datalength" : Return "length(" & Tr(s, a, b) & ")"
      Case "charindex" : Return "instr(" & x(1) & "," & x(0) & ")"
      Case "newid" : Return "lower(hex(randomblob(16)))"
      Case "scope_identity", "ident_current" : Return "last_insert_rowid()"
      Case "suser_sname", "suser_name" : Return Lit(LoginName)
      Case "user_name", "current_user" : Return DbUser()
      Case "db_id" : Return If(ar.Count = 0, CStr(DbId(DbName)), "(select database_id from " & C & ".sys_databases where name=(" & x(0) & "))")
      Case "db_name" : Return If(ar.Count = 0, Lit(DbName), "(select name from " & C & ".sys_databases where database_id=(" & x(0) & "))")
      Case "object_id" : Return "(select rowid+100000 from main.sqlite_master where type in ('table','view') and name=__on(" & x(0) & "))"
      Case "object_name"
        Return "(select name from main.sqlite_master where rowid+100000=(" & x(0) & ") union all select 'DF_'||m.name||'_'||p.name from main.sqlite_master m " &
          "join pragma_table_info(m.name) p where m.type='table' and m.rowid*1000+p.cid+100000000=(" & x(0) & "))"
      Case "convert", "cast"
        Dim ty As String, e As String
        If f = "convert" Then
          ty = s(ar(0)(0)).W : e = x(1)
        Else
          Dim k = a
          While k < b AndAlso Not s(k).Iz("as") : k += 1 : End While
          ty = If(k + 1 < b, s(k + 1).W, "") : e = Tr(s, a, k)
        End If
        Select Case ty
          Case "datetime", "date", "smalldatetime", "datetime2", "datetimeoffset" : Return "__dt(" & e & ")"
          Case "int", "bigint", "smallint", "tinyint", "bit" : Return "cast(" & e & " as integer)"
          Case "float", "real", "decimal", "numeric", "money" : Return "cast(" & e & " as real)"
          Case "char", "varchar", "nchar", "nvarchar", "text", "ntext" : Return "cast(" & e & " as text)"
          Case Else : Return e
        End Select
    End Select
    Return f & "(" & Tr(s, a, b) & ")"
  End Function

  ' ---- CREATE/ALTER TABLE: SQL Server column definitions to SQLite ones
  Function FixTable(s As List(Of Tk)) As List(Of Tk)
    Dim i = 2
    While i < s.Count AndAlso Not s(i).Op("(") AndAlso Not s(i).Iz("add", "drop", "alter") : i += 1 : End While
    If i >= s.Count Then Throw Syntax(s, i)
    If s(i).Op("(") Then ' create table
      Dim j = Match(s, i), r = s.GetRange(0, i + 1), defs = Args(s, i + 1, j).Select(Function(a) s.GetRange(a(0), a(1) - a(0))).ToList()
      Dim idc = defs.FirstOrDefault(Function(d) d.Any(Function(t) t.Iz("identity"))), pkd = defs.FirstOrDefault(Function(d) d.Take(3).Any(Function(t) t.Iz("primary")))
      Dim pkc = If(pkd Is Nothing, Nothing, pkd.SkipWhile(Function(t) Not t.Op("(")).Where(Function(t) t.K = "w"c Or t.K = "q"c).Where(Function(t) Not t.Iz("asc", "desc")).ToList())
      Dim addPk = idc IsNot Nothing AndAlso (pkd Is Nothing OrElse (pkc.Count = 1 AndAlso Eq(pkc(0).T, idc(0).T)))
      For Each d In defs
        If addPk AndAlso d Is pkd Then Continue For
        r.AddRange(ColDef(d, addPk AndAlso d Is idc)) : r.Add(New Tk With {.K = "o"c, .T = ","})
      Next
      r(r.Count - 1) = New Tk With {.K = "o"c, .T = ")"}
      Return r
    End If
    If s(i).W = "add" AndAlso i + 1 < s.Count AndAlso Not s(i + 1).Iz("constraint", "primary", "unique", "check", "foreign") Then
      Return s.GetRange(0, i + 1).Concat(ColDef(s.Skip(i + 1).Where(Function(t) Not t.Iz("column")).ToList())).ToList()
    End If
    If s(i).W = "drop" AndAlso i + 2 < s.Count AndAlso s(i + 1).W = "constraint" Then
      Dim tn = s(i - 1).T, cn = s(i + 2).T
      If Scalar("select count(*) from pragma_table_info(" & Lit(tn) & ") where dflt_value is not null and 'DF_'||" & Lit(tn) & "||'_'||name=" & Lit(cn), NewPrm()) = 0 Then
        Msg(&HAA, 3728, "'" & cn & "' is not a constraint.", 16)
        Throw Er(3727, "Could not drop constraint. See previous errors.")
      End If
      Return Nothing
    End If
    Return s
  End Function

  Shared Function ColDef(d As List(Of Tk), Optional addPk As Boolean = False) As List(Of Tk)
    d = d.Where(Function(t) Not t.Iz("clustered", "nonclustered")).ToList()
    If d.Count = 0 OrElse d(0).Iz("constraint", "primary", "unique", "check", "foreign", "index") Then Return d
    Dim cons = {"identity", "primary", "not", "null", "default", "constraint", "unique", "check", "references", "collate", "foreign"}
    If d.Count < 2 OrElse Not (d(1).K = "w"c OrElse d(1).K = "q"c) OrElse d(1).Iz(cons) Then Throw Syntax(d, 1)
    Dim ty As New List(Of Tk) From {Tk.Wd(d(1).T)}, i = 2
    If i < d.Count AndAlso d(i).Op("(") Then
      Dim j = Match(d, i)
      If Not d(i + 1).Iz("max") Then ty.AddRange(d.GetRange(i, j - i + 1))
      i = j + 1
    End If
    Dim rest As New List(Of Tk), ident = False
    While i < d.Count
      If d(i).Iz("identity") Then
        ident = True : i += 1
        If i < d.Count AndAlso d(i).Op("(") Then i = Match(d, i) + 1
      ElseIf d(i).Iz("collate") Then
        i += 2
      ElseIf d(i).Iz("default") AndAlso i + 2 < d.Count AndAlso d(i + 1).K = "w"c AndAlso d(i + 2).Op("(") Then
        Dim j = Match(d, i + 2)
        rest.Add(d(i)) : rest.Add(New Tk With {.K = "o"c, .T = "("}) : rest.AddRange(d.GetRange(i + 1, j - i)) : rest.Add(New Tk With {.K = "o"c, .T = ")"}) : i = j + 1
      Else
        rest.Add(d(i)) : i += 1
      End If
    End While
    If addPk AndAlso Not rest.Any(Function(t) t.Iz("key")) Then rest.Add(Tk.Wd("primary")) : rest.Add(Tk.Wd("key"))
    Dim pk = rest.FindIndex(Function(t) t.Iz("key"))
    If ident AndAlso pk > 0 Then ty = New List(Of Tk) From {Tk.Wd("INTEGER")} : rest.Insert(pk + 1, Tk.Wd("AUTOINCREMENT"))
    Dim r = d.GetRange(0, 1).Concat(ty).ToList()
    If {"char", "varchar", "nchar", "nvarchar", "text", "ntext", "sysname", "xml"}.Contains(ty(0).W) Then r.Add(Tk.Wd("COLLATE")) : r.Add(Tk.Wd("NOCASE"))
    Return r.Concat(rest).ToList()
  End Function

  ' ---- EXEC name args / RPC by name
  Sub ExecCall(s As List(Of Tk), prm As Prm)
    Dim i = 1
    If i + 1 < s.Count AndAlso s(i).K = "p"c AndAlso s(i + 1).Op("=") Then i += 2
    Dim parts As New List(Of String) From {s(i).T}
    i += 1
    While i + 1 < s.Count AndAlso s(i).Op(".")
      If s(i + 1).Op(".") Then
        parts.Add("dbo") : i += 1
      Else
        parts.Add(s(i + 1).T) : i += 2
      End If
    End While
    Dim al As New List(Of KV)
    For Each a In Args(s, i, s.Count)
      Dim st = a(0), en = a(1), nm = ""
      If en - st > 2 AndAlso s(st).K = "p"c AndAlso s(st + 1).Op("=") Then nm = s(st).T : st += 2
      If en - 1 > st AndAlso s(en - 1).Iz("output", "out") Then en -= 1
      If en - st = 1 AndAlso s(st).Iz("default") Then Continue For
      If en - st <> 1 AndAlso Not (en - st = 2 AndAlso s(st).Op("-")) Then Throw Syntax(s, st)
      al.Add(New KV(nm, Scalar("select " & Tr(s, st, en), prm)))
    Next
    Dim old = DbName, other = parts.Count >= 3 AndAlso Not Eq(parts(parts.Count - 3), DbName)
    If other Then UseDb(parts(parts.Count - 3))
    Try
      CallProc(parts.Last(), al, True)
    Finally
      If other Then UseDb(old)
    End Try
  End Sub

  Function BindArgs(proc As String, args As List(Of KV), names As String(), required As Integer) As Object()
    Dim r(names.Length - 1) As Object, got(names.Length - 1) As Boolean
    For k = 0 To args.Count - 1
      Dim ix = If(args(k).Key = "", k, Array.FindIndex(names, Function(x) Eq(x, args(k).Key)))
      If ix < 0 OrElse ix >= names.Length Then Throw Er(8145, If(args(k).Key = "", "Procedure or function " & proc & " has too many arguments specified.", args(k).Key & " is not a parameter for procedure " & proc & "."))
      r(ix) = args(k).Value : got(ix) = True
    Next
    For k = 0 To required - 1
      If Not got(k) Then Throw Er(201, "Procedure or function '" & proc & "' expects parameter '" & names(k) & "', which was not supplied.")
    Next
    Return r
  End Function

  Sub CallProc(name As String, args As List(Of KV), inProc As Boolean)
    Dim a As Object()
    name = name.Split("."c).Last().Trim("["c, "]"c)
    Select Case name.ToLower()
      Case "sp_executesql"
        If args.Count = 0 Then Throw Er(201, "Procedure or function 'sp_executesql' expects parameter '@statement', which was not supplied.")
        Dim p = NewPrm()
        For k = 2 To args.Count - 1 : p(args(k).Key) = args(k).Value : Next
        RunStmts(CStr(args(0).Value), p, inProc) : Return
      Case "sp_adduser"
        a = BindArgs(name, args, {"@loginame", "@name_in_db", "@grpname"}, 1)
        AddUser(If(IsNothing(a(1)) OrElse IsDBNull(a(1)), a(0), a(1)), a(0), Nothing) : Return
      Case "sp_changedbowner"
        a = BindArgs(name, args, {"@loginame", "@map"}, 1) : ChangeOwner(a(0)) : Return
      Case "sp_changeobjectowner"
        a = BindArgs(name, args, {"@objname", "@newowner"}, 2)
        If Scalar("select count(*) from main.sqlite_master where name=__on(@o)", New Prm From {{"@o", a(0)}}) = 0 Then Throw Er(15001, "Object '" & a(0) & "' does not exist or is not a valid object for this operation.")
        If Q("select 1 from " & C & ".sys_database_principals where database_id=@0 and name=@1", DbId(DbName), a(1)).Count = 0 Then Throw Er(15151, "Cannot find the user '" & a(1) & "', because it does not exist or you do not have permission.")
        Return
      Case "sp_detach_db"
        a = BindArgs(name, args, {"@dbname", "@skipchecks", "@keepfulltextindexfile"}, 1) : Detach(a(0)) : Return
    End Select
    Dim pr = Q("select params, body from main.__procs where name=@0", name)
    If pr.Count = 0 Then Throw Er(2812, "Could not find stored procedure '" & name & "'.")
    Dim decl = CStr(pr(0)(0)).Split(vbLf, StringSplitOptions.RemoveEmptyEntries).Select(Function(x) x.Split(vbTab)).ToArray()
    Dim vals = BindArgs(name, args, decl.Select(Function(x) x(0)).ToArray(), 0), prm = NewPrm()
    For k = 0 To decl.Length - 1
      If IsNothing(vals(k)) AndAlso Not args.Any(Function(x) Eq(x.Key, decl(k)(0))) AndAlso
       Not (args.Count > k AndAlso args(k).Key = "") Then
        If decl(k)(1) = "" Then Throw Er(201, "Procedure or function '" & name & "' expects parameter '" & decl(k)(0) & "', which was not supplied.")
        vals(k) = Scalar("select " & decl(k)(1), NewPrm())
      End If
      prm(decl(k)(0)) = vals(k)
    Next
    RunStmts(CStr(pr(0)(1)), prm, inProc)
  End Sub

  ' CREATE/ALTER PROCEDURE name @p type [= default] [output], ... AS body
  Sub DefineProc(s As List(Of Tk), alter As Boolean)
    Dim i = 2, name = s(i).T
    While i + 2 < s.Count AndAlso s(i + 1).Op(".") : i += 2 : name = s(i).T : End While
    i += 1
    Dim asI = i, d = 0
    While asI < s.Count AndAlso Not (d = 0 AndAlso s(asI).Iz("as")) : d += If(s(asI).Op("("), 1, If(s(asI).Op(")"), -1, 0)) : asI += 1 : End While
    If asI >= s.Count - 1 Then Throw Syntax(s, asI)
    Dim a = i, b = asI
    If a < b AndAlso s(a).Op("(") Then a += 1 : b = Match(s, i)
    Dim decl As New StringBuilder
    For Each g In Args(s, a, b)
      If s(g(0)).K <> "p"c Then Exit For
      Dim e = Enumerable.Range(g(0), g(1) - g(0)).FirstOrDefault(Function(x) s(x).Op("="), -1), en = g(1)
      While en - 1 > g(0) AndAlso s(en - 1).Iz("output", "out", "readonly") : en -= 1 : End While
      decl.Append(s(g(0)).W).Append(vbTab).Append(If(e < 0, "", Tr(s, e + 1, en))).Append(vbLf)
    Next
    Dim exists = Q("select 1 from main.__procs where name=@0", name).Count > 0
    If exists <> alter Then Throw If(alter, Er(208, "Invalid object name '" & name & "'."), Er(2714, "There is already an object named '" & name & "' in the database."))
    X("insert or replace into main.__procs(name, params, body) values(@0, @1, @2)", name, decl.ToString(), s(asI).Src.Substring(s(asI + 1).P))
  End Sub
End Class
