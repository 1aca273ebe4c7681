' Stand-in for Microsoft SQL Server for this project's tests and site: speaks the TDS protocol as far as
' SqlClient uses it and hands the SQL to SQLite (one SQLite file per database, a catalog in master).
' Start: dotnet SqlServer.dll [--port N (14330)] [--data DIR (./data)] [--sa-password P (default: any)]

Module Program
  Public ReadOnly SC As StringComparer = StringComparer.OrdinalIgnoreCase
  Function Eq(a As String, b As String) As Boolean
    Return String.Equals(a, b, StringComparison.OrdinalIgnoreCase)
  End Function
  Function Er(n As Integer, m As String, Optional c As Byte = 16) As SqlErr
    Return New SqlErr(n, m, c)
  End Function
  Public DataDir As String = "data", Port As Integer = 14330, SaPassword As String = Nothing

  Sub Main(args As String())
    Globalization.CultureInfo.DefaultThreadCurrentCulture = Globalization.CultureInfo.InvariantCulture
    For i = 0 To args.Length - 2
      Select Case args(i)
        Case "--port" : Port = CInt(args(i + 1))
        Case "--data" : DataDir = args(i + 1)
        Case "--sa-password" : SaPassword = args(i + 1)
      End Select
    Next
    DataDir = Path.GetFullPath(DataDir) : Directory.CreateDirectory(DataDir)
    Session.InitMaster()
    Dim l As New TcpListener(IPAddress.Loopback, Port) : l.Start()
    Console.WriteLine("SQL Server stand-in listening on 127.0.0.1:" & Port & " (data in " & DataDir & ")")
    Do
      Dim s As New Session(l.AcceptTcpClient())
      Dim t As New Thread(AddressOf s.Run) With {.IsBackground = True} : t.Start()
    Loop
  End Sub
End Module

' An error answered to the client as an ERROR token (number, class), as SQL Server would.
Class SqlErr : Inherits Exception
  Public Num As Integer, Cls As Byte
  Sub New(n As Integer, m As String, Optional c As Byte = 16)
    MyBase.New(m) : Num = n : Cls = c
  End Sub
End Class

' One client connection: TDS packets in, tokens out.
Partial Class Session
  Shared ReadOnly ServerName As String = Environment.MachineName
  Shared ReadOnly Coll As Byte() = {&H9, &H4, &HD0, 0, &H34}
  ReadOnly Cl As TcpClient, Ns As NetworkStream, Out As New MemoryStream
  Dim PktSize As Integer = 4096, PktId As Byte, TranId As Long, InitDb As String

  Sub New(c As TcpClient)
    Cl = c : Ns = c.GetStream()
  End Sub

  Sub Run()
    Try
      Do
        Dim typ = 0, reset = False, d = ReadMsg(typ, reset)
        If d Is Nothing Then Exit Do
        Out.SetLength(0)
        If reset AndAlso Db IsNot Nothing Then ResetSession()
        Select Case typ
          Case 18 : PreLogin()
          Case 16 : If Not Login(d) Then Send() : Exit Do
          Case 1
            Dim p = BitConverter.ToInt32(d, 0)
            Done(If(RunSql(Encoding.Unicode.GetString(d, p, d.Length - p), NewPrm(), False), 0, 2), 0)
          Case 3 : Rpc(d)
          Case 14 : Tm(d)
          Case 6 : Done(&H20, 0)
          Case Else : Exit Do
        End Select
        Send()
      Loop
    Catch ex As IOException
    Catch ex As Exception
      Console.Error.WriteLine(ex)
    Finally
      If Db IsNot Nothing Then Db.Dispose()
      Cl.Close()
    End Try
  End Sub

  Function ReadMsg(ByRef typ As Integer, ByRef reset As Boolean) As Byte()
    Dim ms As New MemoryStream, h(7) As Byte, first = True
    Do
      If Not ReadFull(h) Then Return Nothing
      If first Then typ = h(0) : reset = (h(1) And 8) <> 0 : first = False
      Dim b((CInt(h(2)) << 8 Or h(3)) - 9) As Byte
      If Not ReadFull(b) Then Return Nothing
      ms.Write(b, 0, b.Length)
      If (h(1) And 1) <> 0 Then Return ms.ToArray()
    Loop
  End Function

  Function ReadFull(b As Byte()) As Boolean
    Dim n = 0
    While n < b.Length
      Dim k = Ns.Read(b, n, b.Length - n)
      If k <= 0 Then Return False
      n += k
    End While
    Return True
  End Function

  Sub Send(Optional typ As Byte = 4)
    Dim d = Out.ToArray(), pos = 0, max = PktSize - 8
    Do
      Dim n = Math.Min(max, d.Length - pos), last = pos + n >= d.Length
      Dim h As Byte() = {typ, If(last, 1, 0), CByte((n + 8) >> 8), CByte((n + 8) And 255), 0, 0, PktId, 0}
      PktId = CByte((PktId + 1) And 255)
      Ns.Write(h, 0, 8) : Ns.Write(d, pos, n) : pos += n
      If last Then Exit Do
    Loop
    Out.SetLength(0)
  End Sub

  ' ---- token writing
  Sub B(ParamArray v As Byte())
    Out.Write(v, 0, v.Length)
  End Sub
  Sub U16(v As Integer)
    B(CByte(v And 255), CByte((v >> 8) And 255))
  End Sub
  Sub I32(v As Integer)
    B(BitConverter.GetBytes(v))
  End Sub
  Sub I64(v As Long)
    B(BitConverter.GetBytes(v))
  End Sub
  Sub BStr(s As String)
    s = If(s, "") : If s.Length > 255 Then s = s.Substring(0, 255)
    B(CByte(s.Length)) : B(Encoding.Unicode.GetBytes(s))
  End Sub
  Sub UsStr(s As String)
    U16(s.Length) : B(Encoding.Unicode.GetBytes(s))
  End Sub
  Function Mark() As Long
    U16(0) : Return Out.Position
  End Function
  Sub Patch(m As Long)
    Dim n = Out.Position - m, p = Out.Position
    Out.Position = m - 2 : U16(CInt(n)) : Out.Position = p
  End Sub
  Sub Done(st As Integer, cnt As Long, Optional tok As Byte = &HFD, Optional cmd As Integer = 0)
    B(tok) : U16(st) : U16(cmd) : I64(cnt)
  End Sub
  Sub Msg(tok As Byte, n As Integer, text As String, cls As Byte)
    B(tok) : Dim m = Mark() : I32(n) : B(1, cls) : UsStr(text) : BStr(ServerName) : BStr("") : I32(1) : Patch(m)
  End Sub
  Sub Env(t As Byte, nv As String, ov As String)
    B(&HE3) : Dim m = Mark() : B(t) : BStr(nv) : BStr(ov) : Patch(m)
  End Sub
  Sub EnvB(t As Byte, nv As Byte(), ov As Byte())
    B(&HE3) : Dim m = Mark() : B(t, CByte(nv.Length)) : B(nv) : B(CByte(ov.Length)) : B(ov) : Patch(m)
  End Sub

  ' ---- PRELOGIN: version, no encryption
  Sub PreLogin()
    Dim opts = {New Byte() {16, 0, 7, &HD0, 0, 0}, New Byte() {2}, New Byte() {0}, New Byte() {}, New Byte() {0}}
    Dim off = opts.Length * 5 + 1
    For i = 0 To opts.Length - 1
      B(CByte(i), CByte(off >> 8), CByte(off And 255), 0, CByte(opts(i).Length)) : off += opts(i).Length
    Next
    B(&HFF)
    For Each o In opts : B(o) : Next
  End Sub

  ' ---- LOGIN7
  Function Login(d As Byte()) As Boolean
    Dim str = Function(o As Integer) Encoding.Unicode.GetString(d, BitConverter.ToUInt16(d, o), 2 * BitConverter.ToUInt16(d, o + 2))
    Dim user = str(40), dbn = str(68)
    Dim pw = BitConverter.ToUInt16(d, 44), pl = BitConverter.ToUInt16(d, 46)
    For i = pw To pw + pl * 2 - 1
      Dim x = d(i) Xor &HA5 : d(i) = CByte(((x << 4) Or (x >> 4)) And 255)
    Next
    Dim pass = str(44), ps = BitConverter.ToInt32(d, 8)
    Try
      Db = OpenFile(Path.Combine(DataDir, "master.mdf")) : C = "main" : DbName = "master" : Prep(Db)
      Dim r = Q("select sid, password, default_database_name from sys_server_principals where name=@0 and is_disabled=0", user)
      If r.Count = 0 OrElse Not (IsDBNull(r(0)(1)) OrElse CStr(r(0)(1)) = pass) Then Throw Er(18456, "Login failed for user '" & user & "'.", 14)
      LoginName = user : LoginSid = r(0)(0)
      If dbn = "" Then dbn = If(IsDBNull(r(0)(2)), "master", r(0)(2))
      Try
        If Not Eq(dbn, "master") Then UseDb(dbn)
      Catch ex As SqlErr
        Msg(&HAA, 4060, "Cannot open database """ & dbn & """ requested by the login. The login failed.", 11)
        Throw Er(18456, "Login failed for user '" & user & "'.", 14)
      End Try
    Catch ex As SqlErr
      Msg(&HAA, ex.Num, ex.Message, ex.Cls) : Done(2, 0) : Return False
    End Try
    InitDb = DbName
    Env(1, DbName, "master")
    B(&HE3) : Dim m = Mark() : B(7, 5) : B(Coll) : B(0) : Patch(m)
    B(&HAD) : m = Mark() : B(1, &H74, 0, 0, 4) : BStr("Microsoft SQL Server") : B(16, 0, 7, &HD0) : Patch(m)
    If ps >= 512 AndAlso ps <= 32767 Then PktSize = ps
    Env(4, PktSize.ToString(), "4096")
    Done(0, 0)
    Return True
  End Function

  ReadOnly Property AutoC As Boolean
    Get
      Return SQLitePCL.raw.sqlite3_get_autocommit(Db.Handle) <> 0
    End Get
  End Property

  Sub ResetSession()
    Try
      If Not AutoC Then Exec("ROLLBACK")
      If DbName <> InitDb Then UseDb(InitDb)
    Catch
    End Try
    FmtOnly = False : Browse = False
  End Sub

  ' ---- transaction manager requests (SqlConnection.BeginTransaction / Commit / Rollback)
  Sub Tm(d As Byte())
    Dim t = BitConverter.ToUInt16(d, BitConverter.ToInt32(d, 0))
    Try
      TranCmd(If(t = 5, "begin", If(t = 7, "commit", If(t = 8, "rollback", "?"))))
      Done(0, 0)
    Catch ex As Exception
      SendError(ex) : Done(2, 0)
    End Try
  End Sub

  Sub TranCmd(w As String)
    Select Case w
      Case "begin"
        Exec("BEGIN") : TranId += 1 : EnvB(8, BitConverter.GetBytes(TranId), {})
      Case "commit", "rollback"
        If AutoC Then Throw Er(3902, "The " & w.ToUpper() & " TRANSACTION request has no corresponding BEGIN TRANSACTION.")
        Exec(w.ToUpper()) : EnvB(If(w = "commit", 9, 10), {}, BitConverter.GetBytes(TranId))
      Case Else : Throw Er(102, "Unsupported transaction request.")
    End Select
  End Sub

  ' ---- RPC: sp_executesql (id 10) or a procedure by name
  Sub Rpc(d As Byte())
    Dim p = BitConverter.ToInt32(d, 0)
    While p < d.Length
      Dim nl = BitConverter.ToUInt16(d, p), name As String : p += 2
      If nl = &HFFFF Then
        name = If(BitConverter.ToUInt16(d, p) = 10, "sp_executesql", "#" & BitConverter.ToUInt16(d, p)) : p += 2
      Else
        name = Encoding.Unicode.GetString(d, p, nl * 2) : p += nl * 2
      End If
      p += 2
      Dim args As New List(Of KV)
      While p < d.Length AndAlso d(p) <> &H80 AndAlso d(p) <> &HFF
        Dim pn = Encoding.Unicode.GetString(d, p + 1, d(p) * 2) : p += 1 + d(p) * 2 + 1
        args.Add(New KV(pn, ReadVal(d, p)))
      End While
      Dim ok As Boolean
      Try
        CallProc(name, args, True) : ok = True
      Catch ex As Exception
        SendError(ex)
      End Try
      B(&H79) : I32(If(ok, 0, -6))
      If p < d.Length Then p += 1
      Done(If(ok, 0, 2) Or If(p < d.Length, 1, 0), 0, &HFE)
    End While
  End Sub

  ' Reads one parameter value (TYPE_INFO + value) and returns it as a value SQLite can bind.
  Function ReadVal(d As Byte(), ByRef p As Integer) As Object
    Dim t = d(p) : p += 1
    Dim len As Integer, prec, scale As Integer, bytes As Byte()
    Select Case t
      Case &H1F, &H30, &H32, &H34, &H38, &H7F, &H3B, &H3E, &H3D, &H3A, &H3C, &H7A
        Dim ix = Array.IndexOf(New Byte() {&H1F, &H30, &H32, &H34, &H38, &H7F, &H3B, &H3E, &H3D, &H3A, &H3C, &H7A}, t)
        len = {0, 1, 1, 2, 4, 8, 4, 8, 8, 4, 8, 4}(ix)
        t = {&H26, &H26, &H68, &H26, &H26, &H26, &H6D, &H6D, &H6F, &H6F, &H6E, &H6E}(ix)
      Case &H26, &H68, &H6D, &H6E, &H6F, &H24 : p += 1 : len = d(p) : p += 1
      Case &H6A, &H6C : prec = d(p + 1) : scale = d(p + 2) : p += 3 : len = d(p) : p += 1
      Case &H28 : len = d(p) : p += 1
      Case &H29, &H2A, &H2B : scale = d(p) : len = d(p + 1) : p += 2
      Case &HE7, &HA7, &HEF, &HAF, &HA5, &HAD
        Dim ml = BitConverter.ToUInt16(d, p) : p += 2
        If t <> &HA5 AndAlso t <> &HAD Then p += 5
        If ml = &HFFFF Then
          bytes = ReadPlp(d, p)
        Else
          len = BitConverter.ToUInt16(d, p) : p += 2
          If len = &HFFFF Then Return DBNull.Value
          bytes = d.Skip(p).Take(len).ToArray() : p += len
        End If
        If bytes Is Nothing Then Return DBNull.Value
        Return If(t = &HA5 OrElse t = &HAD, CObj(bytes), If(t = &HE7 OrElse t = &HEF, Encoding.Unicode.GetString(bytes), Encoding.Latin1.GetString(bytes)))
      Case &H63, &H23, &H22
        p += 4 : If t <> &H22 Then p += 5
        len = BitConverter.ToInt32(d, p) : p += 4
        If len = -1 Then Return DBNull.Value
        bytes = d.Skip(p).Take(len).ToArray() : p += len
        Return If(t = &H22, CObj(bytes), If(t = &H63, Encoding.Unicode.GetString(bytes), Encoding.Latin1.GetString(bytes)))
      Case &HF1 : p += 1 : bytes = ReadPlp(d, p) : Return If(bytes Is Nothing, DBNull.Value, CObj(Encoding.Unicode.GetString(bytes)))
      Case Else : Throw Er(8009, "The parameter type 0x" & t.ToString("X2") & " is not supported by this stand-in.")
    End Select
    If len = 0 Then Return DBNull.Value
    Dim v = d.Skip(p).Take(len).ToArray() : p += len
    Select Case t
      Case &H26 : Return If(len = 1, CLng(v(0)), If(len = 2, CLng(BitConverter.ToInt16(v, 0)), If(len = 4, CLng(BitConverter.ToInt32(v, 0)), BitConverter.ToInt64(v, 0))))
      Case &H68 : Return CLng(If(v(0) <> 0, 1, 0))
      Case &H6D : Return If(len = 4, CDbl(BitConverter.ToSingle(v, 0)), BitConverter.ToDouble(v, 0))
      Case &H6E : Return If(len = 4, BitConverter.ToInt32(v, 0), (CLng(BitConverter.ToInt32(v, 0)) << 32) Or BitConverter.ToUInt32(v, 4)) / 10000.0
      Case &H6F
        Dim dt = If(len = 4, New DateTime(1900, 1, 1).AddDays(BitConverter.ToUInt16(v, 0)).AddMinutes(BitConverter.ToUInt16(v, 2)),
              New DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(v, 0)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(v, 4) / 0.3)))
        Return DtStr(dt)
      Case &H24 : Return New Guid(v).ToString()
      Case &H6A, &H6C
        Dim m = New Numerics.BigInteger(v.Skip(1).Concat({CByte(0)}).ToArray())
        Return CDbl(m) / Math.Pow(10, scale) * If(v(0) = 0, -1, 1)
      Case Else ' date, time, datetime2, datetimeoffset
        Dim tl = If(t = &H28, 0, If(scale <= 2, 3, If(scale <= 4, 4, 5)))
        Dim ticks As Long = 0
        For i = tl - 1 To 0 Step -1 : ticks = ticks * 256 + v(i) : Next
        ticks = CLng(ticks * Math.Pow(10, 7 - scale))
        Dim dt = New DateTime(0)
        If t <> &H29 Then dt = dt.AddDays(v(tl) Or (CInt(v(tl + 1)) << 8) Or (CInt(v(tl + 2)) << 16))
        dt = dt.AddTicks(If(t = &H28, 0, ticks))
        If t = &H2B Then dt = dt.AddMinutes(BitConverter.ToInt16(v, tl + 3))
        Return DtStr(dt)
    End Select
  End Function

  Shared Function ReadPlp(d As Byte(), ByRef p As Integer) As Byte()
    Dim total = BitConverter.ToInt64(d, p) : p += 8
    If total = -1 Then Return Nothing
    Dim ms As New MemoryStream
    Do
      Dim n = BitConverter.ToInt32(d, p) : p += 4
      If n = 0 Then Exit Do
      ms.Write(d, p, n) : p += n
    Loop
    Return ms.ToArray()
  End Function

  Shared Function DtStr(d As DateTime) As String
    Return d.ToString("yyyy-MM-dd HH:mm:ss.fff")
  End Function

  ' ---- result sets: COLMETADATA [TABNAME COLINFO] ROW...
  ' kinds: 1,2,4,8 int sizes, 10 bit, 11 float, 12 decimal, 13 datetime, 14 nvarchar, 15 varbinary, 0 int by range, -1 by values
  Function SendRows(r As SqliteDataReader) As Long
    Dim n = r.FieldCount, rows As New Rows, kinds(n - 1) As Integer, big(n - 1) As Boolean, sc(n - 1) As Integer
    Dim decl(n - 1) As String
    For i = 0 To n - 1
      Try : decl(i) = r.GetDataTypeName(i) : Catch : decl(i) = "" : End Try
    Next
    Dim sch = If(Browse, r.GetSchemaTable(), Nothing)
    If Not FmtOnly Then
      While r.Read()
        Dim v(n - 1) As Object : r.GetValues(v) : rows.Add(v)
      End While
    End If
    For i = 0 To n - 1
      Dim k = DeclKind(decl(i)), vals = rows.Select(Function(x) x(i)).Where(Function(x) Not IsDBNull(x)).ToList()
      If k = -1 Then
        If vals.Count = 0 Then
          k = If(decl(i) = "INTEGER", 0, If(decl(i) = "REAL", 11, 14))
        ElseIf vals.All(Function(x) TypeOf x Is Long) Then : k = 0
        ElseIf vals.All(Function(x) TypeOf x Is Long OrElse TypeOf x Is Double) Then : k = 11
        ElseIf vals.All(Function(x) TypeOf x Is Byte()) Then : k = 15
        ElseIf vals.All(Function(x) TypeOf x Is String AndAlso Text.RegularExpressions.Regex.IsMatch(x, "^\d{4}-\d\d-\d\d([ T]\d\d:\d\d(:\d\d(\.\d+)?)?)?$")) Then : k = 13
        Else : k = 14
        End If
      End If
      If k = 0 Then k = If(vals.All(Function(x) Not (TypeOf x Is Long) OrElse (x >= Integer.MinValue AndAlso x <= Integer.MaxValue)), 4, 8)
      Dim cv(rows.Count - 1) As Object
      Try
        For j = 0 To rows.Count - 1 : cv(j) = Conv(rows(j)(i), k) : Next
      Catch
        k = 14
        For j = 0 To rows.Count - 1 : cv(j) = Conv(rows(j)(i), k) : Next
      End Try
      For j = 0 To rows.Count - 1 : rows(j)(i) = cv(j) : Next
      If k = 12 Then sc(i) = cv.Where(Function(x) TypeOf x Is Decimal).Select(Function(x) (Decimal.GetBits(x)(3) >> 16) And 255).DefaultIfEmpty(0).Max()
      big(i) = cv.Any(Function(x) (TypeOf x Is String AndAlso x.Length > 4000) OrElse (TypeOf x Is Byte() AndAlso x.Length > 8000))
      kinds(i) = k
    Next
    Dim tabs As New List(Of String)
    B(&H81) : U16(n)
    For i = 0 To n - 1
      Dim fl = 9, k = kinds(i)
      If sch IsNot Nothing Then
        Dim sr = sch.Rows(i), bt = sr("BaseTableName").ToString()
        fl = If(bt = "", 1, If(Equals(sr("IsAutoIncrement"), True), &H10, If(Equals(sr("AllowDBNull"), False), 8, 9)))
        If bt <> "" AndAlso Not tabs.Contains(bt) Then tabs.Add(bt)
      End If
      I32(0) : U16(fl)
      Select Case k
        Case 1, 2, 4, 8 : B(&H26, CByte(k))
        Case 10 : B(&H68, 1)
        Case 11 : B(&H6D, 8)
        Case 12 : B(&H6A, 17, 38, CByte(sc(i)))
        Case 13 : B(&H6F, 8)
        Case 14 : B(&HE7) : U16(If(big(i), &HFFFF, 8000)) : B(Coll)
        Case 15 : B(&HA5) : U16(If(big(i), &HFFFF, 8000))
      End Select
      BStr(r.GetName(i))
    Next
    If sch IsNot Nothing Then
      B(&HA4) : Dim m = Mark()
      For Each t In tabs : B(1) : UsStr(t) : Next
      Patch(m)
      B(&HA5) : m = Mark()
      For i = 0 To n - 1
        Dim sr = sch.Rows(i), bt = sr("BaseTableName").ToString(), bc = sr("BaseColumnName").ToString()
        Dim st = If(bt = "", 4, If(Equals(sr("IsKey"), True), 8, 0) Or If(bc <> r.GetName(i), &H20, 0))
        B(CByte(i + 1), CByte(tabs.IndexOf(bt) + 1), CByte(st))
        If (st And &H20) <> 0 Then BStr(bc)
      Next
      Patch(m)
    End If
    For Each row In rows
      B(&HD1)
      For i = 0 To n - 1 : WriteVal(kinds(i), row(i), big(i), sc(i)) : Next
    Next
    Return rows.Count
  End Function

  Shared Function DeclKind(d As String) As Integer
    Select Case d.ToLower()
      Case "int", "integer", "mediumint" : Return If(d = "INTEGER", -1, 0)
      Case "bigint" : Return 8
      Case "smallint" : Return 2
      Case "tinyint" : Return 1
      Case "bit", "boolean", "bool" : Return 10
      Case "float", "double", "double precision" : Return 11
      Case "real" : Return If(d = "REAL", -1, 11)
      Case "decimal", "numeric", "money", "smallmoney" : Return 12
      Case "datetime", "datetime2", "smalldatetime", "date", "datetimeoffset" : Return 13
      Case "char", "varchar", "nchar", "nvarchar", "ntext", "xml", "uniqueidentifier", "sysname", "time", "character", "varying character", "clob"
        Return 14
      Case "text" : Return If(d = "TEXT", -1, 14)
      Case "binary", "varbinary", "image", "timestamp", "rowversion" : Return 15
      Case Else : Return -1
    End Select
  End Function

  Shared Function Conv(v As Object, k As Integer) As Object
    If IsDBNull(v) Then Return v
    Select Case k
      Case 1, 2, 4, 8
        Dim l As Long = If(TypeOf v Is Double AndAlso v <> Math.Floor(v), CLng("x"), CLng(v))
        If (k = 1 AndAlso (l < 0 OrElse l > 255)) OrElse (k = 2 AndAlso (l < Short.MinValue OrElse l > Short.MaxValue)) OrElse (k = 4 AndAlso (l < Integer.MinValue OrElse l > Integer.MaxValue)) Then Throw New OverflowException()
        Return l
      Case 10 : Return CLng(v) <> 0
      Case 11 : Return CDbl(v)
      Case 12 : Return CDec(If(TypeOf v Is Double, CDec(CDbl(v).ToString("R")), v))
      Case 13 : If TypeOf v Is String Then Return DateTime.Parse(v) Else Throw New InvalidCastException()
      Case 15 : If TypeOf v Is Byte() Then Return v Else Throw New InvalidCastException()
      Case Else : Return If(TypeOf v Is Byte(), Convert.ToHexString(v), If(TypeOf v Is Double, CDbl(v).ToString("R"), CStr(v)))
    End Select
  End Function

  Sub WriteVal(k As Integer, v As Object, big As Boolean, sc As Integer)
    If IsDBNull(v) Then
      If k < 14 Then B(0) Else If big Then I64(-1) Else U16(&HFFFF)
      Return
    End If
    Select Case k
      Case 1 : B(1, CByte(v))
      Case 2 : B(2) : B(BitConverter.GetBytes(CShort(v)))
      Case 4 : B(4) : I32(CInt(v))
      Case 8 : B(8) : I64(CLng(v))
      Case 10 : B(1, If(v, 1, 0))
      Case 11 : B(8) : B(BitConverter.GetBytes(CDbl(v)))
      Case 12
        Dim dv As Decimal = Math.Round(CDec(v), sc), m = Decimal.Truncate(Math.Abs(dv) * CDec(Math.Pow(10, sc)))
        Dim bs = New Numerics.BigInteger(m).ToByteArray()
        B(17, If(dv < 0, 0, 1)) : B(bs.Concat(New Byte(15) {}).Take(16).ToArray())
      Case 13
        Dim dt As DateTime = v
        B(8) : I32((dt.Date - New DateTime(1900, 1, 1)).Days) : I32(CInt(Math.Round(dt.TimeOfDay.TotalMilliseconds * 0.3)))
      Case Else
        Dim bs As Byte() = If(k = 15, v, Encoding.Unicode.GetBytes(CStr(v)))
        If big Then
          I64(bs.Length) : If bs.Length > 0 Then I32(bs.Length) : B(bs)
          I32(0)
        Else
          U16(bs.Length) : B(bs)
        End If
    End Select
  End Sub

  Sub SendError(ex As Exception)
    Dim n = 50000, m = ex.Message, cls As Byte = 16
    If TypeOf ex Is SqlErr Then
      n = CType(ex, SqlErr).Num : cls = CType(ex, SqlErr).Cls
    ElseIf TypeOf ex Is SqliteException Then
      m = m.Replace("SQLite Error " & CType(ex, SqliteException).SqliteErrorCode & ": '", "").TrimEnd("."c).TrimEnd("'"c)
      For Each mp In {("no such table: (?:\w+\.)?(.+)", 208, "Invalid object name '{0}'."), ("no such column: (.+)", 207, "Invalid column name '{0}'."),
          ("near ""(.*?)"": syntax error", 102, "Incorrect syntax near '{0}'."), ("incomplete input", 102, "Incorrect syntax near the end of the input."),
          ("(?:table|index) ""?(.+?)""? already exists", 2714, "There is already an object named '{0}' in the database."),
          ("(UNIQUE|PRIMARY KEY) constraint failed: (.*)", 2627, "Violation of {0} constraint. Cannot insert duplicate key ({1})."),
          ("NOT NULL constraint failed: (.*)", 515, "Cannot insert the value NULL into column '{0}'; column does not allow nulls."),
          ("Must add values for the following parameters: (@\w+)", 137, "Must declare the scalar variable ""{0}"".")}
        Dim x = Text.RegularExpressions.Regex.Match(m, mp.Item1)
        If x.Success Then n = mp.Item2 : m = String.Format(mp.Item3, x.Groups(1).Value, x.Groups(2).Value) : Exit For
      Next
    ElseIf TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException Then
      n = 5133
    ElseIf Not (TypeOf ex Is InvalidCastException OrElse TypeOf ex Is FormatException OrElse TypeOf ex Is OverflowException) Then
      Console.Error.WriteLine(ex)
    End If
    Msg(&HAA, n, m, cls)
  End Sub
End Class
