' The stand-in's own catalog (tables in master.mdf): databases, their files, logins, database users;
' the sys views answered from it, and the statements that change it.

Class Cur ' a cursor over one statement's tokens
  Public S As List(Of Tk), I As Integer
  Sub New(s As List(Of Tk), i As Integer)
    Me.S = s : Me.I = i
  End Sub
  Function More() As Boolean
    Return I < S.Count
  End Function
  Function Acc(ParamArray w As String()) As Boolean
    If I < S.Count AndAlso S(I).Iz(w) Then I += 1 : Return True
    Return False
  End Function
  Sub Need(ParamArray w As String())
    If Not Acc(w) Then Throw Session.Syntax(S, I)
  End Sub
  Function AccOp(o As String) As Boolean
    If I < S.Count AndAlso S(I).Op(o) Then I += 1 : Return True
    Return False
  End Function
  Sub NeedOp(o As String)
    If Not AccOp(o) Then Throw Session.Syntax(S, I)
  End Sub
  Function Name() As String
    If I < S.Count AndAlso "wqs".Contains(S(I).K) Then I += 1 : Return S(I - 1).T
    Throw Session.Syntax(S, I)
  End Function
  Function Str() As String
    If I < S.Count AndAlso S(I).K = "s"c Then I += 1 : Return S(I - 1).T
    Throw Session.Syntax(S, I)
  End Function
  Sub EndStmt()
    If More() Then Throw Session.Syntax(S, I)
  End Sub
  Function Val() As String
    If I >= S.Count OrElse S(I).K = "o"c Then Throw Session.Syntax(S, I)
    I += 1
    If S(I - 1).K = "n"c AndAlso I < S.Count AndAlso (S(I).Iz("kb", "mb", "gb", "tb") OrElse S(I).Op("%")) Then I += 1 : Return S(I - 2).T & S(I - 1).T
    Return S(I - 1).T
  End Function
  Function Opts() As Dict
    Dim o As New Dict(SC)
    Do
      Dim k = Name() : NeedOp("=")
      If o.ContainsKey(k) Then Throw Session.Syntax(S, I - 2)
      o(k) = Val() : Acc("hashed", "must_change", "unlock")
    Loop While AccOp(",")
    Return o
  End Function
  Function Spec() As Dict
    NeedOp("(") : Dim o = Opts() : NeedOp(")") : Return o
  End Function
End Class

Partial Class Session
  Shared ReadOnly Property MasterPath As String
    Get
      Return Path.Combine(DataDir, "master.mdf")
    End Get
  End Property

  Shared Function OpenFile(p As String) As SqliteConnection
    Dim cn As New SqliteConnection(New SqliteConnectionStringBuilder With {.DataSource = p, .Pooling = False, .DefaultTimeout = 30}.ToString())
    cn.Open() : Return cn
  End Function

  Shared Function MkCmd(cn As SqliteConnection, sql As String, a As Object()) As SqliteCommand
    Dim cmd = cn.CreateCommand() : cmd.CommandText = sql
    For k = 0 To a.Length - 1 : cmd.Parameters.AddWithValue("@" & k, If(a(k), DBNull.Value)) : Next
    Return cmd
  End Function

  Shared Function Run(cn As SqliteConnection, sql As String, ParamArray a As Object()) As Rows
    Dim r As New Rows
    Using cmd = MkCmd(cn, sql, a), rd = cmd.ExecuteReader()
      While rd.Read()
        Dim v(rd.FieldCount - 1) As Object : rd.GetValues(v) : r.Add(v)
      End While
    End Using
    Return r
  End Function

  Function Q(sql As String, ParamArray a As Object()) As Rows
    Return Run(Db, sql.Replace("~.", C & "."), a)
  End Function

  Function X(sql As String, ParamArray a As Object()) As Integer
    Using cmd = MkCmd(Db, sql.Replace("~.", C & "."), a)
      Return cmd.ExecuteNonQuery()
    End Using
  End Function

  Sub Exec(sql As String)
    X(sql)
  End Sub

  Shared Sub Prep(cn As SqliteConnection)
    cn.CreateFunction(Of String, Long)("__fsize", Function(p) If(p IsNot Nothing AndAlso File.Exists(p), (New FileInfo(p).Length + 8191) \ 8192, 0L))
    cn.CreateFunction(Of Object, Object)("__dt", Function(v)
                           Dim d As DateTime
                           Return If(TypeOf v Is String AndAlso DateTime.TryParse(CStr(v), d), DtStr(d), Nothing)
                         End Function)
    cn.CreateFunction(Of String, String)("__on", Function(s) If(s Is Nothing, Nothing, s.Split("."c).Last().Trim("["c, "]"c, """"c)))
    Run(cn, "create table if not exists __procs(name text collate nocase primary key, params text, body text)")
  End Sub

  Shared Sub InitMaster()
    Using c = OpenFile(MasterPath)
      Run(c, "create table if not exists sys_databases(database_id integer primary key, name text collate nocase unique, owner_sid blob, create_date text, " &
        "state int default 0, state_desc text default 'ONLINE');" &
        "create table if not exists sys_master_files(database_id int, file_id int, type int, type_desc text, name text collate nocase, physical_name text collate nocase, " &
        "max_size int, growth int, is_percent_growth int, state int default 0, state_desc text default 'ONLINE');" &
        "create table if not exists sys_server_principals(principal_id integer primary key, name text collate nocase unique, sid blob, password text, type text, type_desc text, " &
        "default_database_name text collate nocase, is_disabled int default 0, create_date text);" &
        "create table if not exists sys_database_principals(database_id int, principal_id int, name text collate nocase, type text, type_desc text, sid blob, default_schema_name text, owning_principal_id int)")
      If Run(c, "select count(*) from sys_databases")(0)(0) = 0 Then
        Dim lp = Path.Combine(DataDir, "mastlog.ldf"), now = DtStr(DateTime.Now)
        Using f = File.Create(lp) : f.SetLength(2 << 20) : End Using
        Run(c, "insert into sys_databases(database_id,name,owner_sid,create_date) values(1,'master',X'01',@0)", now)
        Run(c, "insert into sys_master_files(database_id,file_id,type,type_desc,name,physical_name,max_size,growth,is_percent_growth) values(1,1,0,'ROWS','master',@0,-1,10,1),(1,2,1,'LOG','mastlog',@1,-1,10,1)", MasterPath, lp)
        Run(c, "insert into sys_server_principals values(1,'sa',X'01',NULL,'S','SQL_LOGIN','master',0,@0)", now)
        Principals(c, "", 1, New Byte() {1})
      End If
      If SaPassword IsNot Nothing Then Run(c, "update sys_server_principals set password=@0 where name='sa'", SaPassword)
      Prep(c)
    End Using
  End Sub

  Shared Sub Principals(c As SqliteConnection, pre As String, id As Long, owner As Byte())
    Run(c, "insert into " & pre & "sys_database_principals(database_id,principal_id,name,type,type_desc,sid,default_schema_name) values" &
      "(@0,0,'public','R','DATABASE_ROLE',NULL,NULL),(@0,1,'dbo','S','SQL_USER',@1,'dbo'),(@0,2,'guest','S','SQL_USER',X'00','guest')," &
      "(@0,3,'INFORMATION_SCHEMA','S','SQL_USER',NULL,NULL),(@0,4,'sys','S','SQL_USER',NULL,NULL),(@0,16384,'db_owner','R','DATABASE_ROLE',NULL,NULL)", id, owner)
  End Sub

  Function DbId(name As String) As Long
    Dim r = Q("select database_id from ~.sys_databases where name=@0", name)
    Return If(r.Count = 0, 0, CLng(r(0)(0)))
  End Function

  Function DataFile(name As String) As String
    Dim r = Q("select f.physical_name from ~.sys_databases d join ~.sys_master_files f on f.database_id=d.database_id and f.file_id=1 where d.name=@0", name)
    If r.Count = 0 Then Throw Er(911, "Database '" & name & "' does not exist. Make sure that the name is entered correctly.")
    Return r(0)(0)
  End Function

  Sub UseDb(name As String)
    Dim p = DataFile(name), nm = Q("select name from ~.sys_databases where name=@0", name)(0)(0), isM = Eq(nm, "master")
    Dim cn = OpenFile(p)
    Try
      Prep(cn)
      If Not isM Then Run(cn, "attach database @0 as cat", MasterPath)
    Catch
      cn.Dispose() : Throw
    End Try
    Db.Dispose() : Db = cn : DbName = nm : C = If(isM, "main", "cat") : Attached.Clear()
  End Sub

  Function SchemaOf(d As String) As String
    If Eq(d, DbName) Then Return "main"
    If Eq(d, "master") Then Return C
    If Not Attached.Contains(d) Then Run(Db, "attach database @0 as " & Qn(d), DataFile(d)) : Attached.Add(d)
    Return Qn(d)
  End Function

  ' [db].sys.<view> and the old sys* views, as SQLite subqueries over the catalog and sqlite_master
  Function CatView(d As String, l As String) As String
    Dim v As String, w = " from ~.sys_database_principals where database_id=#", lw = l.ToLower()
    Select Case lw
      Case "databases", "sysdatabases" : v = "select *, database_id as dbid from ~.sys_databases"
      Case "master_files", "database_files"
        v = "select database_id,file_id,type,type_desc,name,physical_name,state,state_desc,__fsize(physical_name) as size,max_size,growth,is_percent_growth " &
          "from ~.sys_master_files" & If(lw = "master_files", "", " where database_id=#")
      Case "server_principals", "syslogins" : v = "select principal_id,name,sid,type,type_desc,default_database_name,is_disabled,create_date from ~.sys_server_principals"
      Case "database_principals" : v = "select principal_id,name,type,type_desc,sid,default_schema_name,owning_principal_id" & w
      Case "sysusers" : v = "select principal_id as uid,name,sid,type in ('S','U') as islogin,type='S' as issqluser,type='R' as issqlrole" & w
      Case "tables", "objects", "sysobjects"
        v = "select name,rowid+100000 as object_id,rowid+100000 as id,iif(type='view','V','U') as type,iif(type='view','V','U') as xtype,1 as schema_id from $.sqlite_master " &
          "where type in ('table'" & If(lw = "tables", "", ",'view'") & ") and name not like 'sqlite%' and name not like '\_\_%' escape '\' and name not like 'sys\_%' escape '\'"
      Case "columns", "syscolumns"
        Dim df = "iif(p.dflt_value is null,0,m.rowid*1000+p.cid+100000000)"
        v = "select m.rowid+100000 as object_id,m.rowid+100000 as id,p.name,p.cid+1 as column_id,p.cid+1 as colid," & df & " as cdefault," & df & " as default_object_id," &
          "p.type as type_name,1-p.""notnull"" as is_nullable from $.sqlite_master m join pragma_table_info(m.name,'$') p where m.type='table' and m.name not like '\_\_%' escape '\'"
      Case Else : Return Nothing
    End Select
    Dim id = DbId(d)
    If id = 0 Then Throw Er(911, "Database '" & d & "' does not exist. Make sure that the name is entered correctly.")
    If v.Contains("$") Then
      Dim sc = SchemaOf(d) : v = v.Replace("'$'", Lit(sc.Trim(""""c))).Replace("$.", sc & ".")
    End If
    Return "(" & v.Replace("~.", C & ".").Replace("#", id) & ")"
  End Function

  Shared Function Pages(v As String) As Long
    If Eq(v, "unlimited") Then Return -1
    Dim m = Regex.Match(v, "^([\d.]+)(KB|MB|GB|TB|%)?$", RegexOptions.IgnoreCase)
    If Not m.Success Then Throw Er(102, "Incorrect syntax near '" & v & "'.")
    Dim n = CDbl(m.Groups(1).Value)
    Select Case m.Groups(2).Value.ToUpper()
      Case "KB" : n /= 8
      Case "GB" : n *= 131072
      Case "TB" : n *= 134217728
      Case "%"
      Case Else : n *= 128
    End Select
    Return CLng(Math.Ceiling(n))
  End Function

  Sub CatStmt(s As List(Of Tk))
    Dim c As New Cur(s, 2), w = s(0).W & " " & s(1).W
    Select Case w
      Case "create database" : CreateDb(c)
      Case "drop database"
        Do : DropDb(c.Name()) : Loop While c.AccOp(",")
        c.EndStmt()
      Case "alter database" : AlterDb(c)
      Case "create login", "alter login", "drop login" : LoginStmt(s(0).W, c)
      Case "create user"
        Dim u = c.Name(), login As String = Nothing, pw As String = Nothing
        If c.Acc("for", "from") Then
          c.Need("login") : login = c.Name()
        ElseIf c.Acc("without") Then
          c.Need("login") : login = ""
        End If
        If c.Acc("with") Then
          Dim o = c.Opts()
          If o.ContainsKey("password") Then pw = o("password") : login = If(login, "")
        End If
        c.EndStmt()
        AddUser(u, If(login, u), pw)
      Case "drop user"
        Dim u = c.Name() : c.EndStmt()
        If Eq(u, "dbo") Then Throw Er(15150, "Cannot drop the user 'dbo'.")
        If X("delete from ~.sys_database_principals where database_id=@0 and name=@1 and principal_id>4 and type<>'R'", DbId(DbName), u) = 0 Then
          Throw Er(15151, "Cannot drop the user '" & u & "', because it does not exist or you do not have permission.")
        End If
      Case "create proc", "create procedure", "alter proc", "alter procedure" : DefineProc(s, s(0).W = "alter")
      Case "drop proc", "drop procedure"
        Dim n = c.Name()
        While c.AccOp(".") : n = c.Name() : End While
        c.EndStmt()
        If X("delete from main.__procs where name=@0", n) = 0 Then Throw Er(3701, "Cannot drop the procedure '" & n & "', because it does not exist or you do not have permission.")
      Case "backup database" : Backup(c)
      Case "restore database" : Restore(c)
      Case Else : Throw Syntax(s, 1)
    End Select
  End Sub

  ' ---- databases
  Function FileRow(o As Dict, type As Integer, db As String, k As Integer) As Object()
    Dim g = Function(key As String, d As String) If(o.ContainsKey(key), o(key), d)
    Dim logical = g("name", db & If(type = 1, "_log", If(k > 0, "_" & k, "")))
    Dim phys = g("filename", Path.Combine(DataDir, db & If(type = 1, "_log.ldf", If(k > 0, "_" & k & ".ndf", ".mdf"))))
    Dim gr = g("filegrowth", "64MB")
    Return {logical, phys, type, Pages(g("size", "8MB")), Pages(g("maxsize", "UNLIMITED")), Pages(gr), If(gr.EndsWith("%"), 1, 0)}
  End Function

  Function UsedBy(p As String) As String
    Dim r = Q("select d.name from ~.sys_master_files f join ~.sys_databases d on d.database_id=f.database_id where f.physical_name=@0", p)
    Return If(r.Count = 0, Nothing, r(0)(0))
  End Function

  Sub Register(name As String, rows As Rows)
    Dim id = Math.Max(5, CLng(Q("select ifnull(max(database_id),0)+1 from ~.sys_databases")(0)(0)))
    X("insert into ~.sys_databases(database_id,name,owner_sid,create_date) values(@0,@1,@2,@3)", id, name, LoginSid, DtStr(DateTime.Now))
    For k = 0 To rows.Count - 1
      Dim r = rows(k)
      X("insert into ~.sys_master_files(database_id,file_id,type,type_desc,name,physical_name,max_size,growth,is_percent_growth) values(@0,@1,@2,@3,@4,@5,@6,@7,@8)",
       id, k + 1, r(2), If(r(2) = 0, "ROWS", "LOG"), r(0), r(1), r(4), r(5), r(6))
    Next
    Principals(Db, C & ".", id, LoginSid)
  End Sub

  Sub CreateDb(c As Cur)
    Dim name = c.Name(), files As New List(Of Dict), logs As New List(Of Dict), attach = False
    If c.Acc("on") Then
      c.Acc("primary")
      Do : files.Add(c.Spec()) : Loop While c.AccOp(",")
    End If
    If c.Acc("log") Then
      c.Need("on")
      Do : logs.Add(c.Spec()) : Loop While c.AccOp(",")
    End If
    If c.Acc("for") Then c.Need("attach", "attach_rebuild_log") : attach = True
    If c.Acc("collate") Then c.Name()
    c.EndStmt()
    If DbId(name) > 0 Then Throw Er(1801, "Database '" & name & "' already exists. Choose a different database name.")
    If files.Count = 0 Then files.Add(New Dict)
    If attach Then ' log files named in the ON list count as logs
      logs.AddRange(files.Skip(1).Where(Function(f) f.ContainsKey("filename") AndAlso f("filename").ToLower().EndsWith(".ldf")))
      files = files.Where(Function(f) Not logs.Contains(f)).ToList()
      If logs.Count = 0 AndAlso files(0).ContainsKey("filename") Then
        logs.Add(New Dict From {{"filename", Path.Combine(Path.GetDirectoryName(files(0)("filename")), name & "_log.ldf")}})
      End If
    End If
    If logs.Count = 0 Then logs.Add(New Dict)
    Dim rows As New Rows From {FileRow(files(0), 0, name, 0)}
    For k = 0 To logs.Count - 1 : rows.Add(FileRow(logs(k), 1, name & If(k > 0, "_" & k, ""), 0)) : Next
    For k = 1 To files.Count - 1 : rows.Add(FileRow(files(k), 0, name, k)) : Next
    For Each r In rows
      Dim p As String = r(1), u = UsedBy(p)
      If u IsNot Nothing OrElse (Not attach AndAlso File.Exists(p)) Then Throw Er(5170, "Cannot create file '" & p & "' because it already exists. Change the file path or the file name, and retry the operation.")
      If Not Directory.Exists(Path.GetDirectoryName(Path.GetFullPath(p))) Then
        Throw Er(5123, "CREATE FILE encountered operating system error 3(The system cannot find the path specified.) while attempting to open or create the physical file '" & p & "'.")
      End If
    Next
    If attach AndAlso Not IsSqlite(rows(0)(1)) Then
      Throw Er(5120, "Unable to open the physical file """ & rows(0)(1) & """. Operating system error 2: ""2(The system cannot find the file specified.)"".")
    End If
    For k = 0 To rows.Count - 1
      Dim p As String = rows(k)(1)
      If k = 0 Then
        If Not attach Then
          Using cn = OpenFile(p) : Prep(cn) : End Using
        End If
      ElseIf Not File.Exists(p) Then
        Using f = File.Create(p) : f.SetLength(rows(k)(3) * 8192L) : End Using
      End If
    Next
    Register(name, rows)
  End Sub

  Shared Function IsSqlite(p As String) As Boolean
    If Not File.Exists(p) Then Return False
    Using f = File.OpenRead(p)
      Dim h(15) As Byte
      Return f.Read(h, 0, 16) = 16 AndAlso Text.Encoding.ASCII.GetString(h) = "SQLite format 3" & vbNullChar
    End Using
  End Function

  Sub DropDb(name As String)
    Dim id = DbId(name)
    If id = 0 Then Throw Er(3701, "Cannot drop the database '" & name & "', because it does not exist or you do not have permission.")
    If id = 1 Then Throw Er(3708, "Cannot drop the database 'master' because it is a system database.")
    If Eq(name, DbName) Then Throw Er(3702, "Cannot drop database """ & name & """ because it is currently in use.")
    If Attached.Remove(name) Then Run(Db, "detach database " & Qn(name))
    Dim files = Q("select physical_name from ~.sys_master_files where database_id=@0", id)
    Forget(id)
    For Each f In files
      Try
        File.Delete(f(0)) : File.Delete(f(0) & "-journal")
      Catch
      End Try
    Next
  End Sub

  Sub Forget(id As Long)
    For Each t In {"sys_master_files", "sys_database_principals", "sys_databases"}
      X("delete from ~." & t & " where database_id=@0", id)
    Next
  End Sub

  Sub Detach(name As String)
    Dim id = DbId(name)
    If id = 0 Then Throw Er(15010, "The database '" & name & "' does not exist. Supply a valid database name. To see available databases, use sys.databases.")
    If id = 1 Then Throw Er(7940, "System databases master, model, msdb, and tempdb cannot be detached.")
    If Eq(name, DbName) Then Throw Er(3703, "Cannot detach the database '" & name & "' because it is currently in use.")
    If Attached.Remove(name) Then Run(Db, "detach database " & Qn(name))
    Forget(id)
  End Sub

  Sub AlterDb(c As Cur)
    Dim name = c.Name(), id = DbId(name)
    If id = 0 Then Throw Er(5011, "User does not have permission to alter database '" & name & "', the database does not exist, or the database is not in a state that allows access checks.")
    If c.Acc("set") Then Return
    c.Need("modify")
    c.Need("file") : Dim o = c.Spec() : c.EndStmt()
    If Not o.ContainsKey("name") Then Throw Er(5038, "MODIFY FILE failed. File name must be specified.")
    Dim f = Q("select file_id, type, physical_name, __fsize(physical_name), max_size from ~.sys_master_files where database_id=@0 and name=@1", id, o("name"))
    If f.Count = 0 Then Throw Er(5041, "MODIFY FILE failed. File '" & o("name") & "' does not exist.")
    Dim fid = f(0)(0), sz = CLng(f(0)(3)), upd = Sub(col As String, v As Object) X("update ~.sys_master_files set " & col & "=@2 where database_id=@0 and file_id=@1", id, fid, v)
    For Each it In o
      Select Case it.Key.ToLower()
        Case "name"
        Case "newname" : upd("name", it.Value)
        Case "maxsize"
          Dim m = Pages(it.Value)
          If m <> -1 AndAlso m < sz Then Throw Er(5040, "MODIFY FILE failed. Size is greater than MAXSIZE.")
          upd("max_size", m)
        Case "filegrowth" : upd("growth", Pages(it.Value)) : upd("is_percent_growth", If(it.Value.EndsWith("%"), 1, 0))
        Case "size"
          Dim n = Pages(it.Value)
          If n <= sz Then Throw Er(5039, "MODIFY FILE failed. Specified size is less than or equal to current size.")
          If f(0)(1) = 1 Then
            Using fs = New FileStream(f(0)(2), FileMode.OpenOrCreate) : fs.SetLength(n * 8192) : End Using
          End If
        Case Else : Throw Er(102, "Incorrect syntax near '" & it.Key & "'.")
      End Select
    Next
  End Sub

  ' ---- logins and users
  Sub LoginStmt(w As String, c As Cur)
    Dim name = c.Name(), ex = Q("select sid from ~.sys_server_principals where name=@0", name).Count > 0
    If w = "create" Then
      If c.Acc("from") Then Throw Er(15401, "Windows NT user or group '" & name & "' not found. Check the name again.")
      c.Need("with") : Dim o = c.Opts() : c.EndStmt()
      If Not o.ContainsKey("password") Then Throw Syntax(c.S, 3)
      If ex Then Throw Er(15025, "The server principal '" & name & "' already exists.")
      Dim pid = Math.Max(256, CLng(Q("select ifnull(max(principal_id),0)+1 from ~.sys_server_principals")(0)(0)))
      X("insert into ~.sys_server_principals values(@0,@1,@2,@3,'S','SQL_LOGIN',@4,0,@5)", pid, name, Guid.NewGuid().ToByteArray(), o("password"),
       If(o.ContainsKey("default_database"), o("default_database"), "master"), DtStr(DateTime.Now))
      Return
    End If
    If Not ex Then Throw Er(15151, "Cannot " & w & " the login '" & name & "', because it does not exist or you do not have permission.")
    If w = "drop" Then
      c.EndStmt()
      If Eq(name, LoginName) Then Throw Er(15434, "Could not drop login '" & name & "' as the user is currently logged in.")
      If Q("select 1 from ~.sys_databases d join ~.sys_server_principals p on p.sid=d.owner_sid where p.name=@0", name).Count > 0 Then
        Throw Er(15174, "Login '" & name & "' owns one or more database(s). Change the owner of the database(s) before dropping the login.")
      End If
      X("delete from ~.sys_server_principals where name=@0", name)
    Else
      c.Need("with") : Dim o = c.Opts() : c.EndStmt()
      For Each it In o
        Dim col = {"password", "default_database", "name"}.FirstOrDefault(Function(x) x = it.Key.ToLower())
        If col = "default_database" Then col = "default_database_name"
        If col IsNot Nothing Then X("update ~.sys_server_principals set " & col & "=@1 where name=@0", name, it.Value)
      Next
    End If
  End Sub

  Sub AddUser(u As String, login As String, pw As String)
    Dim id = DbId(DbName), sid As Byte() = Guid.NewGuid().ToByteArray()
    If Q("select 1 from ~.sys_database_principals where database_id=@0 and name=@1", id, u).Count > 0 Then
      Throw Er(15023, "User, group, or role '" & u & "' already exists in the current database.")
    End If
    If login <> "" Then
      Dim r = Q("select sid from ~.sys_server_principals where name=@0", login)
      If r.Count = 0 Then Throw Er(15007, "'" & login & "' is not a valid login or you do not have permission.")
      sid = r(0)(0)
      If Q("select 1 from ~.sys_database_principals where database_id=@0 and sid=@1", id, sid).Count > 0 Then
        Throw Er(15063, "The login already has an account under a different user name.")
      End If
    End If
    Dim pid = Math.Max(5, CLng(Q("select ifnull(max(principal_id),0)+1 from ~.sys_database_principals where database_id=@0 and principal_id<16384", id)(0)(0)))
    X("insert into ~.sys_database_principals values(@0,@1,@2,'S','SQL_USER',@3,'dbo',NULL)", id, pid, u, sid)
  End Sub

  Sub ChangeOwner(login As String)
    If DbId(DbName) = 1 Then Throw Er(15109, "Cannot change the owner of the master, model, tempdb or distribution database.")
    Dim r = Q("select sid from ~.sys_server_principals where name=@0", login), id = DbId(DbName)
    If r.Count = 0 Then Throw Er(15151, "Cannot find the principal '" & login & "', because it does not exist or you do not have permission.")
    If Q("select 1 from ~.sys_database_principals where database_id=@0 and sid=@1 and principal_id<>1", id, r(0)(0)).Count > 0 Then
      Throw Er(15110, "The proposed new database owner is already a user or aliased in the database.")
    End If
    X("update ~.sys_databases set owner_sid=@1 where database_id=@0", id, r(0)(0))
    X("update ~.sys_database_principals set sid=@1 where database_id=@0 and principal_id=1", id, r(0)(0))
  End Sub

  ' ---- backup / restore: the data file copied with SQLite's backup API, the file list kept in the backup
  Sub Backup(c As Cur)
    Dim name = c.Name() : c.Need("to") : c.Need("disk") : c.NeedOp("=")
    Dim p = c.Str()
    If c.Acc("with") Then c.I = c.S.Count
    c.EndStmt()
    Dim id = DbId(name)
    If id = 0 Then Throw Er(911, "Database '" & name & "' does not exist. Make sure that the name is entered correctly.")
    If Not Directory.Exists(Path.GetDirectoryName(Path.GetFullPath(p))) Then
      Throw Er(3201, "Cannot open backup device '" & p & "'. Operating system error 3(The system cannot find the path specified.).")
    End If
    Dim files = Q("select file_id,type,name,physical_name,max_size,growth,is_percent_growth from ~.sys_master_files where database_id=@0 order by file_id", id)
    If File.Exists(p) Then File.Delete(p)
    Using src = OpenFile(files(0)(3)), dst = OpenFile(p)
      src.BackupDatabase(dst)
      Run(dst, "create table __backup(dbname, file_id, type, name, physical_name, max_size, growth, is_percent_growth)")
      For Each f In files : Run(dst, "insert into __backup values(@0,@1,@2,@3,@4,@5,@6,@7)", {CObj(name)}.Concat(f).ToArray()) : Next
    End Using
    Msg(&HAB, 3014, "BACKUP DATABASE successfully processed " & (New FileInfo(p).Length \ 8192) & " pages.", 0)
  End Sub

  Sub Restore(c As Cur)
    Dim name = c.Name() : c.Need("from") : c.Need("disk") : c.NeedOp("=")
    Dim p = c.Str(), moves As New Dict(SC), replace = False
    If c.Acc("with") Then
      Do
        If c.Acc("move") Then
          Dim l = c.Str() : c.Need("to") : moves(l) = c.Str()
        ElseIf c.Acc("replace") Then
          replace = True
        Else
          c.Name() : If c.AccOp("=") Then c.Val()
        End If
      Loop While c.AccOp(",")
    End If
    c.EndStmt()
    If Not File.Exists(p) Then Throw Er(3201, "Cannot open backup device '" & p & "'. Operating system error 2(The system cannot find the file specified.).")
    Dim bk As Rows
    Try
      Using b = OpenFile(p) : bk = Run(b, "select name,physical_name,type,0,max_size,growth,is_percent_growth,dbname from __backup order by file_id") : End Using
    Catch ex As SqliteException
      Throw Er(3241, "The media family on device '" & p & "' is incorrectly formed. SQL Server cannot process this media family.")
    End Try
    For Each m In moves.Keys
      If Not bk.Any(Function(r) Eq(CStr(r(0)), m)) Then
        Throw Er(3234, "Logical file '" & m & "' is not part of database '" & name & "'. Use RESTORE FILELISTONLY to list the logical file names.")
      End If
    Next
    Dim id = DbId(name), target As String
    If id > 0 Then
      If Eq(name, DbName) Then Throw Er(3101, "Exclusive access could not be obtained because the database is in use.")
      If Not replace AndAlso Not Eq(CStr(bk(0)(7)), name) Then
        Throw Er(3154, "The backup set holds a backup of a database other than the existing '" & name & "' database.")
      End If
      target = DataFile(name)
    Else
      For Each r In bk
        If moves.ContainsKey(r(0)) Then r(1) = moves(r(0))
        Dim u = UsedBy(r(1))
        If u IsNot Nothing Then Throw Er(1834, "The file '" & r(1) & "' cannot be overwritten.  It is being used by database '" & u & "'.")
        If Not Directory.Exists(Path.GetDirectoryName(Path.GetFullPath(r(1)))) Then
          Throw Er(3634, "The operating system returned the error '3(The system cannot find the path specified.)' while attempting 'RestoreContainer::ValidateTargetForCreation' on '" & r(1) & "'.")
        End If
      Next
      target = bk(0)(1)
      If File.Exists(target) Then File.Delete(target)
      For Each r In bk.Skip(1)
        Using f = File.Create(r(1)) : f.SetLength(1 << 20) : End Using
      Next
    End If
    Using src = OpenFile(p), dst = OpenFile(target)
      src.BackupDatabase(dst) : Run(dst, "drop table if exists __backup")
    End Using
    If id = 0 Then Register(name, bk)
    Msg(&HAB, 3014, "RESTORE DATABASE successfully processed " & (New FileInfo(target).Length \ 8192) & " pages.", 0)
  End Sub
End Class
