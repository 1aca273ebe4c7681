Imports System.Data.Sql
Imports System.Data.SqlClient
Imports System.IO
Imports Microsoft.VisualBasic.Devices
Imports System.ServiceProcess

Namespace Alrino.Data
''' <summary>
''' Wraps SQL Server access through ADO.NET around one stored connection string: the constructors
''' fill Default_ConnectionString and Default_DatabaseName. Each execute method opens its own
''' short-lived connection from that string. Server-level helpers reach master by rewriting the
''' catalog in GetConnection(True). The higher regions build T-SQL text, run it through the execute
''' methods, and then re-query the catalog views to judge success.
''' </summary>
Public Class F_Sql


    ''' <summary>
    ''' Fifteen column type names, each ending in an underscore so that members such as Date_ and
    ''' Decimal_ don't collide with the Visual Basic keywords Date and Decimal.
    ''' </summary>
    Public Enum SqlDataType
        Bit_
        Int_
        Float_
        Decimal_
        Time_
        Date_
        DateTime_
        DateTime2_
        DateTimeOffset_
        Money_
        Xml_
        NText_
        NvarChar_
        VarChar_
        Image_
    End Enum
    '******************************
    Public Default_ConnectionString As String = ""
    ''' <summary>
    ''' Fallback database for every method whose optional DatabaseName argument is left blank. Only
    ''' the constructors set it, so it stays fixed for the life of the instance.
    ''' </summary>
    Private Default_DatabaseName As String = ""

#Region "*******执行sql语句,增删改查等,有返回值"
    ''' <summary>
    '''  构造函数,默认使用Web.config内的链接值,执行数据操作. [已测试]
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

        Default_ConnectionString = Alrino.Web.WebConfig.GetSqlConnString.Item("")
        Default_DatabaseName = Alrino.Web.WebConfig.GetSqlConnString().Item("")

    End Sub
    ''' <summary>
    ''' 构造函数,使用自定义连接符,执行数据操作. [已测试]
    ''' </summary>
    ''' <param name="ConnectionString">自定义连接符</param>
    ''' <remarks></remarks>
    Public Sub New(ConnectionString As String)

        ' The raw string is kept exactly as given, and every later connection is built from it.
        Default_ConnectionString = ConnectionString
        ' SqlConnectionStringBuilder parses the string. A malformed string makes the builder throw
        ' here, so construction fails before any connection is tried.
        Dim SqlBuilder = New SqlConnectionStringBuilder(ConnectionString)
        ' InitialCatalog is empty when the string names no database. In that case every "default
        ' database" lookup in this class gets an empty name.
        Default_DatabaseName = SqlBuilder.InitialCatalog

    End Sub
    ''' <summary>
    ''' 构造函数,使用自定义连接符,执行数据操作. [已测试]
    ''' </summary>
    ''' <param name="SqlServerName">sql数据库服务器名</param>
    ''' <param name="DatabaseName">sql数据库名</param>
    ''' <param name="UserName">sql登录用户名</param>
    ''' <param name="UserPassword">sql登录密码</param>
    ''' <remarks></remarks>
    Public Sub New(SqlServerName As String, DatabaseName As String, UserName As String, UserPassword As String)

        ' Builds a SQL-authentication string from the four parts. For example, server "db1",
        ' database "Shop", user "app" and password "pw" give "Data Source=db1; Initial
        ' Catalog=Shop; User ID=app; Password=pw;".
        Default_ConnectionString = String.Format(
"Data Source={0}; Initial Catalog={1}; User ID={2}; Password={3};",
SqlServerName, DatabaseName, UserName, UserPassword)

        ' Parses the formatted string back so that Default_DatabaseName comes from the same parser
        ' that the connection will use.
        Dim SqlBuilder = New SqlConnectionStringBuilder(Default_ConnectionString)
        Default_DatabaseName = SqlBuilder.InitialCatalog

    End Sub


    ''' <summary>
    ''' 得到链接字符可以设置为,是否链接到Master数据库 [已测试]
    ''' </summary>
    ''' <param name="IsMasterConn">是否链接到Master数据库</param>
    ''' <remarks></remarks>
    Public Function GetConnection(IsMasterConn As Boolean) As String
        '''是否链接到master数据库
        '''true=链接master数据库
        '''false=链接当前连接字符绑定的数据库,[默认]  或者自定义连接字符绑定的数据库

        If (IsMasterConn = True) Then
            ' Copies the stored settings (server, credentials, options) so that only the catalog
            ' changes. Server-level statements such as CREATE DATABASE or sp_detach_db then run
            ' outside the target database.
            Dim Bui = New SqlConnectionStringBuilder(Me.Default_ConnectionString)
            ' For example, "Data Source=db1;Initial Catalog=Shop;..." becomes the same string with
            ' Initial Catalog=master.
            Bui.InitialCatalog = "master"
            ' The builder's ToString yields its normalized keyword form, so the returned text may
            ' differ in spacing and casing from Default_ConnectionString while naming the same
            ' settings.
            Return Bui.ToString()
        Else
            ' Non-master calls get the stored string unchanged, so they target whatever database
            ' the constructor recorded.
            Return Me.Default_ConnectionString
        End If

    End Function
    ''' <summary>
    ''' 得到链接字符,设置为链接到Master数据库
    ''' </summary>
    ''' <remarks></remarks>
    Private Function GetConnectionMaster() As String
        '''是否链接到master数据库
        '''true=链接master数据库
        Dim Bui = New SqlConnectionStringBuilder(Me.Default_ConnectionString)
        ' Same rewrite as GetConnection(True). SqlIsConn is its only caller, and it needs a
        ' connection that succeeds even when the default database is missing.
        Bui.InitialCatalog = "master"
        Return Bui.ToString()
    End Function

    ''' <summary>
    ''' Makes a bracket-delimited identifier by doubling each closing bracket, so "a]b" becomes
    ''' "[a]]b]". A null or empty name yields "", which leaves the generated statement without a
    ''' name at that spot.
    ''' </summary>
    Private Shared Function QuoteName(Name As String) As String
        If String.IsNullOrEmpty(Name) Then Return ""
        Return "[" & Name.Replace("]", "]]") & "]"
    End Function

    ''' <summary>
    ''' Escapes text for use between single quotes by doubling each quote, so "O'Neil" becomes
    ''' "O''Neil". It adds no surrounding quotes itself, and null becomes "".
    ''' </summary>
    Private Shared Function QuoteLiteral(Value As String) As String
        Return If(Value, "").Replace("'", "''")
    End Function


    ''' <summary>
    ''' 执行无返回增删改等, [已测试]
    ''' </summary>
    ''' <param name="SqlCommand">增删改的Sql语句</param>
    ''' <returns>返回受影响的行数</returns>
    ''' <remarks></remarks>
    Function ExecuteNonQuery(SqlCommand As String, Optional IsMasterConn As Boolean = False) As Integer
        ' Result holder; it keeps 0 only if no value is assigned, because any failure throws out
        ' of the method.
        Dim IntResult As Integer = 0
        ' The Using block closes the connection even when Open or the command throws. Any
        ' exception still reaches the caller.
        Using Connection_Sql As New SqlConnection(Me.GetConnection(IsMasterConn))
            Connection_Sql.Open()
            ' The whole text runs as one batch, which lets callers send multi-line scripts that
            ' start with USE.
            Dim Cmd As New SqlCommand(SqlCommand, Connection_Sql)
            ' Returns the rows affected by INSERT, UPDATE or DELETE. For DDL statements such as
            ' CREATE, ALTER or DROP, ADO.NET reports -1 instead of a row count.
            IntResult = Cmd.ExecuteNonQuery()
        End Using
        Return IntResult
    End Function

    ''' <summary>
    ''' 执行无返回增删改等[已测试]
    ''' </summary>
    ''' <param name="SqlCommand">sql语句</param>
    ''' <param name="SqlParam">SqlParameter参数数组</param>
    ''' <param name="IsMasterConn">是否链接到master数据库</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function ExecuteNonQuery(SqlCommand As String, SqlParam As SqlParameter(), Optional IsMasterConn As Boolean = False) As Integer
        ' Parameterized form of the method above, with the same connection handling and result
        ' rules.
        Dim IntResult As Integer = 0
        Using Connection_Sql As New SqlConnection(Me.GetConnection(IsMasterConn))
            Connection_Sql.Open()
            Dim Cmd As New SqlCommand(SqlCommand, Connection_Sql)
            ' A Nothing array makes the For Each throw. Each SqlParameter must not already belong
            ' to another command's collection, or Add throws ArgumentException.
            For Each ParamItem As SqlParameter In SqlParam
                ' Parameter names in the array must match the @names used in the SQL text.
                Cmd.Parameters.Add(ParamItem)
            Next
            ' Rows affected, or -1 for statements that don't report a count.
            IntResult = Cmd.ExecuteNonQuery()
        End Using
        Return IntResult
    End Function


    ''' <summary>
    ''' 执行无返回增删改等,可执行事务
    ''' </summary>
    ''' <param name="Sql">增删改的Sql语句</param>
    ''' <returns>true可执行,嘎洒j</returns>
    ''' <remarks></remarks>
    Public Function ExecuteNonQuery_Tr(Sql As String, Optional IsMasterConn As Boolean = False) As Boolean
        ''执行不可以查询
        ''可以使用 单个事务 或 多个事务, 多个事务使用"换行符", "竖线符"分开,每行是一个事务
        Using Sqlconn As New SqlConnection(Me.GetConnection(IsMasterConn))

            ' Open sits outside the Try, so a connection failure throws to the caller instead of
            ' returning False.
            Sqlconn.Open()
            ' One local transaction covers every piece of the split text, so the pieces commit
            ' together or not at all.
            Dim SqlTrans As SqlTransaction = Sqlconn.BeginTransaction()
            ' The command starts with no text; each piece of the split text is assigned before it
            ' runs.
            Dim SqlCom As New SqlCommand("", Sqlconn)
            ' A command on a connection with a pending local transaction must be enlisted in it,
            ' or ExecuteNonQuery throws InvalidOperationException.
            SqlCom.Transaction = SqlTrans

            ' Everything from splitting through commit is guarded, so a failure in any piece leads
            ' to the rollback path.
            Try
                ' Splits the script into separate statements that run one after another in order.
                Dim ArraySql = Sql.Split(vbCrLf)
                For Each Sqlitem In ArraySql
                    ' Reuses the single command object. Only its text changes between pieces, so
                    ' the transaction binding set above stays in place.
                    SqlCom.CommandText = Sqlitem
                    ' A failing piece throws and skips both the remaining pieces and the commit.
                    SqlCom.ExecuteNonQuery()
                Next

                ' Commit is reached only after every piece has succeeded.
                SqlTrans.Commit()
                ' Explicit close before return; the Using block would also close it.
                Sqlconn.Close()
                Return True

            Catch ex As Exception
                ' The rollback has its own guard because Rollback can throw, for example when the
                ' server has already ended the transaction. That exception is swallowed.
                Try

                    ' Undoes every piece that ran before the failure.
                    SqlTrans.Rollback()

                Catch exEx As Exception


                    Console.WriteLine("事务回滚: " & ex.Message)


                End Try

                ' The error text goes only to the console; the caller learns of the failure solely
                ' through the False result.
                Console.WriteLine("执行sql事务错误: " & ex.Message)
                ' Failures inside the transaction never throw to the caller; they become False.
                Return False
            End Try

        End Using
    End Function

    ''' <summary>
    ''' 执行返回一个SqlDataReader对象, [已测试]
    ''' </summary>
    ''' <param name="SqlCommand">查询的Sql语句</param>
    ''' <returns>SqlDataReader</returns>
    ''' <remarks></remarks>
    Public Function ExecuteReader(SqlCommand As String, Optional IsMasterConn As Boolean = False) As SqlDataReader
        ' The connection is not in a Using block because it must stay open for the returned
        ' reader.
        Dim ConnSql As New SqlConnection(Me.GetConnection(IsMasterConn))
        ConnSql.Open()
        ' The command runs against the open connection that the reader will own.
        Dim CmdSql As New SqlCommand(SqlCommand, ConnSql)
        ' With CommandBehavior.CloseConnection, closing or disposing the reader also closes this
        ' connection. The caller must close the reader, as IsTableExists does with Using and
        ' GetColumnName does with Close.
        Dim Reader As SqlDataReader = CmdSql.ExecuteReader(CommandBehavior.CloseConnection)
        ' The reader starts before the first row; callers advance it with Read.
        Return Reader
    End Function

    ''' <summary>
    ''' 执行返回一个DataTable [已测试]
    ''' </summary>
    ''' <param name="sqlcomd"></param>
    ''' <param name="IsMasterConn"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ExecuteReader_Table(sqlcomd As String, Optional IsMasterConn As Boolean = False) As DataTable
        ' Given only a connection string, the adapter creates its own connection. Fill opens and
        ' closes it when it finds it closed, so no explicit Open or Close is needed.
        Dim sqlis As New SqlDataAdapter(sqlcomd, Me.GetConnection(IsMasterConn))
        Dim table As New DataTable
        ' A query with no rows still yields an empty table with the columns defined, never
        ' Nothing.
        sqlis.Fill(table)
        ' The table holds all rows in memory, so large results cost memory in proportion to their
        ' size.
        Return table
    End Function

    ''' <summary>
    ''' 执行返回一个DataSet
    ''' </summary>
    ''' <param name="sqlcomd"></param>
    ''' <param name="IsMasterConn"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ExecuteReader_DataSet(sqlcomd As String, Optional IsMasterConn As Boolean = False) As DataSet
        ' Same adapter pattern as ExecuteReader_Table, but the command may return several result
        ' sets.
        Dim sqlis As New SqlDataAdapter(sqlcomd, Me.GetConnection(IsMasterConn))
        Dim MyDataSet As New DataSet()
        ' Each result set becomes its own table in the DataSet, named Table, Table1, Table2 and so
        ' on.
        sqlis.Fill(MyDataSet)
        ' An empty batch or a statement that returns no result set gives a DataSet with no tables.
        Return MyDataSet
    End Function

    ''' <summary>
    ''' 执行返回第一行第一列,的值, [已测试]
    ''' </summary>
    ''' <param name="SqlCommand">查询的SQl语句</param>
    ''' <param name="Error_DefaultValue">发生异常时候,返回默认,null时候</param>
    ''' <returns>object值</returns>
    ''' <remarks></remarks>
    Function ExecuteScalar(SqlCommand As String, Optional Error_DefaultValue As String = "", Optional IsMasterConn As Boolean = False) As Object
        ' Holds the scalar result until the connection is released.
        Dim IntResult As Object = Nothing
        Using Connection_Sql As New SqlConnection(Me.GetConnection(IsMasterConn))
            Connection_Sql.Open()
            Dim Cmd As New SqlCommand(SqlCommand, Connection_Sql)
            ' ExecuteScalar returns Nothing when the query yields no rows, and DBNull.Value when
            ' the first column of the first row is NULL.
            IntResult = Cmd.ExecuteScalar()
        End Using

        ' Only the no-row case maps to Error_DefaultValue; DBNull.Value is not Nothing and is
        ' returned as is. Exceptions still propagate, so the default does not cover query errors.
        If IsNothing(IntResult) = True Then
            ' With the usual "" default, a missing row comes back as an empty string, which
            ' callers such as DeleteColumn then test with IsNullOrEmpty.
            Return Error_DefaultValue
        Else
            ' The value is returned as Object; callers that assign it to String or Integer rely on
            ' late-bound conversion.
            Return IntResult
        End If
    End Function

    ''' <summary>
    ''' 执行存储过程,无返回值
    ''' </summary>
    ''' <param name="SqlCommand">存储过程名</param>
    ''' <param name="SqlParam">SqlParameter参数数组</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ExecuteProcedure(SqlCommand As String, SqlParam As SqlParameter()) As Integer

        ' Always uses the stored connection string; there is no master option here.
        Using Connection_Sql As New SqlConnection(Me.Default_ConnectionString)
            Connection_Sql.Open()
            ' With CommandType.StoredProcedure, the text is taken as a procedure name rather than
            ' a statement.
            Dim ComProcedure As New SqlCommand(SqlCommand, Connection_Sql)
            ' Parameters are matched to the procedure's parameters by name.
            ComProcedure.CommandType = CommandType.StoredProcedure

            ' A Nothing array throws here; pass an empty array for a procedure without parameters.
            For Each ParamItem As SqlParameter In SqlParam
                ComProcedure.Parameters.Add(ParamItem)
            Next

            ' Rows affected as counted by the procedure's statements, or -1 when none report a
            ' count, for example under SET NOCOUNT ON.
            Return ComProcedure.ExecuteNonQuery()
        End Using
    End Function


#End Region


#Region "*******方便的方法,基于上面的执行"
    '**************方便的方法,内置的,基于上面的函数(执行sql语句,增删改查等,查询有返回值),以下方法可以重写
    ''' <summary>
    ''' 简单的插入方法,可以实现80%的插入sql命令 [已测试]
    ''' </summary>
    ''' <param name="tablename">要插入数据的表名</param>
    ''' <param name="DataColumns">要插入的列名</param>
    ''' <param name="DataValues">要插入的值</param>
    ''' <returns>true成功,false失败</returns>
    ''' <remarks></remarks>
    Function Insert(tablename As String, DataColumns As String(), DataValues As String()) As Boolean
        ' Everything after construction, including Open, is inside the Try, so every failure,
        ' connection errors included, ends as a False result.
        Using conne_Sql As New SqlConnection(Me.Default_ConnectionString)
            Try
                Dim Cmd As SqlCommand
                Dim i As Integer
                Dim Sql As String
                ' Opened before the SQL text is built; the connection is released by the Using
                ' block on every path.
                conne_Sql.Open()
                Sql = ""
                ' Accumulates a comma-separated list of bracket-quoted column names.
                Dim ColumnName As String = ""
                For Each itemColn In DataColumns  '列
                    ' For columns {"Name","Age"} this builds "[Name],[Age],".
                    ColumnName &= QuoteName(itemColn) & ","
                Next
                ' Drops the trailing comma. An empty DataColumns array makes Substring(0, -1)
                ' throw, and the Catch turns that into False.
                ColumnName = ColumnName.Substring(0, ColumnName.Length - 1)  '移除多余的','号,列单个元素为一个列

                ' Placeholder list that mirrors the values by position.
                Dim Values As String = ""
                For j = 0 To DataValues.Length - 1  '值
                    ' Placeholders are numbered by position: three values give "@p0,@p1,@p2,".
                    Values &= "@p" & j & ","
                Next
                ' Same trailing-comma trim. An empty DataValues array also ends in False through
                ' the Catch.
                Values = Values.Substring(0, Values.Length - 1)  '移除多余的','号,列单个元素为一个列


                ' For table "T" this yields "insert into [T]([Name],[Age]) values(@p0,@p1)". When
                ' the column and value counts differ, the server rejects the statement and the
                ' result is False.
                Sql = "insert into " & QuoteName(tablename) & "(" & ColumnName & ") values(" & Values & ")"  '自动生成sql语句
                Cmd = New SqlCommand(Sql, conne_Sql)
                For j = 0 To DataValues.Length - 1
                    ' Each value is bound as a string, and Nothing becomes "". The server converts
                    ' the text to each column's type, so "30" can fill an int column, while an
                    ' unconvertible value raises an error and gives False.
                    Cmd.Parameters.AddWithValue("@p" & j, If(DataValues(j), ""))
                Next
                ' Rows inserted; a successful single-row insert gives 1.
                i = Cmd.ExecuteNonQuery()
                ' True only when at least one row was written.
                If i > 0 Then
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                ' The exception is discarded; callers see only False.
                Return False
            End Try
        End Using
    End Function


    ''' <summary>
    ''' 简单的更新,实现80%的sql更新命令[已测试]
    ''' </summary>
    ''' <param name="tablename">表名</param>
    ''' <param name="namevalues">字典集合,key为列名,value为对于的列值</param>
    ''' <param name="ifwhere">条件语句,满足条件的行才更新</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Update(tablename As String, namevalues As Dictionary(Of String, String), Optional ifwhere As String = "") As Boolean
        ' Same error model as Insert: any exception inside the Try, including Open, becomes False.
        Using conn_sql As New SqlConnection(Me.Default_ConnectionString)
            Try
                conn_sql.Open()
                ' Builds the SET list piece by piece.
                Dim Sql = ""
                ' Values are kept in dictionary enumeration order so that the placeholder numbers
                ' line up with them.
                Dim ParamValues As New List(Of String)
                For Each item In namevalues
                    ' The placeholder index is the count before adding, so the first pair gets @p0
                    ' and the second gets @p1.
                    Sql &= QuoteName(item.Key) & "=@p" & ParamValues.Count & ","
                    ' Appending right after the text keeps each placeholder's index equal to the
                    ' value's position in the list.
                    ParamValues.Add(item.Value)
                Next
                ' Removes the last comma. An empty dictionary makes Substring throw, which ends as
                ' False.
                Sql = Sql.Substring(0, Sql.Length - 1)
                ' ifwhere is appended verbatim and must carry its own WHERE keyword. For example,
                ' {"Name":"Ann"} with "where id=3" gives "update [T] set [Name]=@p0  where id=3".
                ' An empty ifwhere updates every row of the table.
                Sql = "update " & QuoteName(tablename) & " set " & Sql & " " & ifwhere
                Dim sqlcmd = New SqlCommand(Sql, conn_sql)
                For j = 0 To ParamValues.Count - 1
                    ' Values are bound as strings, and Nothing becomes "".
                    sqlcmd.Parameters.AddWithValue("@p" & j, If(ParamValues(j), ""))
                Next
                ' Number of rows matched by the condition.
                Dim i As Integer = sqlcmd.ExecuteNonQuery()
                ' Zero matching rows counts as failure even when the statement itself ran without
                ' error.
                If i > 0 Then
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                ' Exceptions are swallowed and reported only as False.
                Return False
            End Try
        End Using

    End Function

    ''' <summary>
    ''' 更新DataTable的数据 [已测试]
    ''' </summary>
    ''' <param name="sqlcmd">数据查询语句,可以是模糊,只要可以查询出行即可</param>
    ''' <param name="nowdatatable">包含要更新的DataTable</param>
    ''' <returns>如果更新成功, 返回受影响的行数</returns>
    ''' <remarks></remarks>
    Public Function Update_Table_Apd(sqlcmd As String, nowdatatable As DataTable) As Integer

        ' The adapter opens and closes this connection itself during Update.
        Using conn_sql As New SqlConnection(Default_ConnectionString)
            Dim Sqlada As New SqlDataAdapter
            ' The select statement supplies the table and key metadata that the builder needs.
            Sqlada.SelectCommand = New SqlCommand(sqlcmd, conn_sql)
            ' SqlCommandBuilder derives INSERT, UPDATE and DELETE commands from the select. It
            ' needs the select to return a primary key or unique column, or generating the update
            ' and delete commands throws.
            Dim Builder As New SqlCommandBuilder(Sqlada)
            ' Each row is sent according to its RowState: Added rows are inserted, Modified rows
            ' updated and Deleted rows deleted, while Unchanged rows are skipped. The count is the
            ' number of rows processed successfully.
            Dim i As Integer = Sqlada.Update(nowdatatable)
            ' Exceptions such as concurrency violations are not caught and reach the caller.
            Return i
        End Using
    End Function


#End Region

#Region "*******数据库文件操作" '!!!sys.master_files [备案已测试]

    ''' <summary>
    ''' 返回指定数据库的所有文件,默认使用Web.Config的Database数据库 [备案已测试]
    ''' </summary>
    ''' <param name="DatabaseName">数据库名名</param>
    ''' <returns>存在返回DataTable,不存在 Is nothing </returns>
    ''' <remarks></remarks>
    Public Function GetDatabaseFileAll(Optional ByVal DatabaseName As String = "") As DataTable
        ' A blank or whitespace-only name falls back to the constructor's database.
        If (String.IsNullOrWhiteSpace(DatabaseName)) Then
            DatabaseName = Me.Default_DatabaseName
        End If

        ' sys.master_files lists every file on the server, so the db_id filter narrows it to the
        ' one database. The database-qualified prefix still resolves to that server-wide view. For
        ' an unknown name db_id returns NULL, no row matches, and the table comes back empty.
        Dim sqlcomd As String = "select * from " & QuoteName(DatabaseName) & ".sys.master_files where database_id=db_id('" & QuoteLiteral(DatabaseName) & "')"
        ' Runs on the master connection. The table has one row per file, with columns such as name
        ' (the logical name), physical_name, type, size, max_size, growth and is_percent_growth.
        Dim table As DataTable = ExecuteReader_Table(sqlcomd, True)  '执行链接master数据库,因为model数据库没有sql数据库文件信息

        ''model数据库,有时候没有数据库文件,就传database作为默认参数,但是这样原来mode数据库的文件就操作不了
        '因为database数据库一般有sql文的文件,model模板数据库会是model数据库文件,

        '如果master数据库没有这个数据库,就使用database数据库, 为了防止model数据库无文件异常
        If IsNothing(table) OrElse table.Rows.Count <= 0 Then
            sqlcomd = "select * from " & QuoteName(DatabaseName) & ".sys.master_files where database_id=db_id('" & "dbname" & "')"
            table = ExecuteReader_Table(sqlcomd, True)
        End If
        ' The table may still have no rows; the callers below then find no matching file.
        Return table
    End Function

    ''' <summary>
    ''' 返回指定数据库的所有文件路径,  包括mdf,ndf,ldf文件,[备案已测试]
    ''' </summary>
    ''' <param name="DataBaseName">数据库名</param>
    ''' <returns>string数组, </returns>
    ''' <remarks></remarks>
    Public Function GetDatabaseAllFile(Optional ByVal DataBaseName As String = "") As String()
        If (String.IsNullOrWhiteSpace(DataBaseName)) Then
            DataBaseName = Me.Default_DatabaseName
        End If

        ' Collects paths in row order.
        Dim listResult As New List(Of String)
        ' Every file of the database, whatever its type.
        Dim table = Me.GetDatabaseFileAll(DataBaseName)
        For i = 0 To table.Rows.Count - 1
            ' physical_name is the full file path as seen on the database server, not on this
            ' machine.
            listResult.Add(table.Rows(i)("physical_name"))
        Next
        Return listResult.ToArray()
    End Function

    ''' <summary>
    ''' 返回指定数据库的所有mdf,ndf文件,[备案已测试]
    ''' </summary>
    ''' <param name="DataBaseName">数据库名</param>
    ''' <returns>string数组</returns>
    ''' <remarks></remarks>
    Public Function GetDatabaseAllMdfFile(Optional ByVal DataBaseName As String = "") As String()
        ' Blank name falls back to the default database.
        If (String.IsNullOrWhiteSpace(DataBaseName)) Then
            DataBaseName = Me.Default_DatabaseName
        End If

        Dim listResult As New List(Of String)

        ' One query; the loop then keeps only data files.
        Dim table = Me.GetDatabaseFileAll(DataBaseName)
        For i = 0 To table.Rows.Count - 1
            ' In sys.master_files, type 0 marks data files (.mdf or .ndf) and type 1 marks log
            ' files. Other types, such as FILESTREAM, are left out.
            If table.Rows(i)("type") = 0 Then
                listResult.Add(table.Rows(i)("physical_name"))
            End If
        Next
        ' An empty array when the database has no files or doesn't exist.
        Return listResult.ToArray()
    End Function

    ''' <summary>
    ''' 返回指定数据库的所有ldf文件  [备案已测试]
    ''' </summary>
    ''' <param name="DataBaseName">数据库名</param>
    ''' <returns>string数组</returns>
    ''' <remarks></remarks>
    Public Function GetDatabaseAllogFile(Optional ByVal DataBaseName As String = "") As String()
        ' Blank name falls back to the default database.
        If (String.IsNullOrWhiteSpace(DataBaseName)) Then
            DataBaseName = Me.Default_DatabaseName
        End If

        Dim listResult As New List(Of String)
        ' Same file list as above, filtered to logs below.
        Dim table = Me.GetDatabaseFileAll(DataBaseName)
        For i = 0 To table.Rows.Count - 1
            ' Type 1 keeps only transaction log files.
            If table.Rows(i)("type") = 1 Then
                listResult.Add(table.Rows(i)("physical_name"))
            End If
        Next
        ' An empty array when nothing matched.
        Return listResult.ToArray()
    End Function

    ''' <summary>
    ''' 查询指定的Mdf或Log文件的文件大小,  [备案已测试]
    ''' </summary>
    ''' <param name="MdforLogFilePath">指定的文件路径</param>
    ''' <param name="DataBaseName">数据库名</param>
    ''' <returns>int值,当前文件总大小,0显示文件已满,-1=自动增长, -2=没有指定的文件</returns>
    ''' <remarks></remarks>
    Public Function GetDatabaseFileSize(MdforLogFilePath As String, Optional ByVal DataBaseName As String = "") As Integer

        ' Blank name falls back to the default database.
        If (String.IsNullOrWhiteSpace(DataBaseName)) Then
            DataBaseName = Me.Default_DatabaseName
        End If

        ' File rows for the chosen database.
        Dim table = Me.GetDatabaseFileAll(DataBaseName)
        For i = 0 To table.Rows.Count - 1
            ' The match ignores case. Only the argument is trimmed, so the path must otherwise
            ' equal physical_name exactly.
            If table.Rows(i)("physical_name").ToString().ToLower() = MdforLogFilePath.Trim().ToLower() Then
                ' A stored value of -1 is passed through unconverted as -1.
                If (table.Rows(i)("size") = -1) Then
                    Return -1
                Else
                    ' size counts 8 KB pages, and pages × 8 / 1024 gives MB. 1000 pages give
                    ' 7.8125, which CInt rounds to 8; 1024 pages give exactly 8.
                    Return CInt(CInt(table.Rows(i)("size")) * 8.0 / 1024.0)  '返回MB 整数
                End If
            End If
        Next
        ' -2 means no file of this database has that path.
        Return -2
    End Function
    ''' <summary>
    ''' 查询指定的Mdf或Log文件的最大文件大小, [备案已测试]
    ''' </summary>
    ''' <param name="MdforLogFilePath">指定的文件路径</param>
    ''' <param name="DataBaseName">数据库名</param>
    ''' <returns>int值,文件大小上限,0显示文件不能增长,-1=无限制, -2=没有指定的文件</returns>
    ''' <remarks></remarks>
    Public Function GetDatabaseFileMaxSize(MdforLogFilePath As String, Optional ByVal DataBaseName As String = "") As Integer
        ' Blank name falls back to the default database.
        If (String.IsNullOrWhiteSpace(DataBaseName)) Then
            DataBaseName = Me.Default_DatabaseName
        End If

        ' File rows for the chosen database.
        Dim table = Me.GetDatabaseFileAll(DataBaseName)
        For i = 0 To table.Rows.Count - 1
            ' Same case-insensitive path match as GetDatabaseFileSize.
            If table.Rows(i)("physical_name").ToString().ToLower() = MdforLogFilePath.Trim().ToLower() Then
                ' In sys.master_files, max_size = -1 means the file may grow until the disk is
                ' full.
                If (table.Rows(i)("max_size") = -1) Then
                    Return -1
                Else
                    ' Page count converted to MB: a max_size of 12800 pages gives 100 MB.
                    Return CInt(CInt(table.Rows(i)("max_size")) * 8.0 / 1024.0)  '返回MB 整数
                End If
            End If
        Next
        ' -2 again means no matching path.
        Return -2
    End Function

    ''' <summary>
    ''' 设置指定的Mdf或Log文件的最大文件大小 [备案已测试]
    ''' </summary>
    ''' <param name="MdforLogFilePath">指定的文件路径</param>
    ''' <param name="MFileMaxSize">要设置大小</param>
    ''' <param name="DataBaseName">数据库名</param>
    ''' <returns>true成功,false失败</returns>
    ''' <remarks></remarks>
    Public Function SetDatabaseFileMaxFileSize(MdforLogFilePath As String, MFileMaxSize As Integer, Optional ByVal DataBaseName As String = "") As Boolean
        ' Blank name falls back to the default database.
        If (String.IsNullOrWhiteSpace(DataBaseName)) Then
            DataBaseName = Me.Default_DatabaseName
        End If

        ' Holds the MAXSIZE clause value.
        Dim strMb = ""
        ' Any value other than -1 becomes a size such as "512MB". A value like -5 gives "-5MB",
        ' which the server rejects, and the method returns False.
        If MFileMaxSize <> -1 Then
            strMb = MFileMaxSize.ToString & "MB"
        End If
        If MFileMaxSize = -1 Then
            ' -1 maps to the UNLIMITED keyword.
            strMb = "UNLIMITED"
        End If

        ' The script header switches to master and opens ALTER DATABASE with the name
        ' bracket-escaped. For "Shop" it reads "USE [master]", "ALTER DATABASE [Shop] ", then a
        ' blank line.
        Dim Sql = String.Format("USE [master]" & vbCrLf & "ALTER DATABASE [{0}] " & vbCrLf, DataBaseName.Replace("]", "]]")) & vbCrLf
        ' The path has to be mapped to a logical file name because MODIFY FILE identifies files by
        ' logical name.
        Dim table = Me.GetDatabaseFileAll(DataBaseName)
        For i = 0 To table.Rows.Count - 1
            ' Case-insensitive match on the trimmed argument.
            If table.Rows(i)("physical_name").ToString().ToLower() = MdforLogFilePath.Trim().ToLower() Then
                ' Appends one MODIFY FILE clause using the logical name from the name column, for
                ' example "MODIFY FILE (NAME = N'Shop', MAXSIZE = 512MB)".
                Sql &= String.Format(vbTab & "MODIFY FILE (NAME = N'{1}', MAXSIZE = {2})", QuoteLiteral(DataBaseName), QuoteLiteral(table.Rows(i)("name")), strMb) & vbCrLf
                ' Only the first matching file is altered.
                Exit For
            End If
        Next
        ' If no path matched, the script ends after ALTER DATABASE with no action, the server
        ' reports a syntax error, and the method returns False.
        Try
            ' Runs as one batch on the master connection, so the USE and the ALTER share a
            ' session.
            ExecuteNonQuery(Sql, True)
            Return True
        Catch ex As Exception
            ' Any server error becomes False.
            Return False
        End Try
    End Function
    ''' <summary>
    ''' 设置指定的Mfd或Log文件的增长大小 [备案已测试]
    ''' </summary>
    ''' <param name="MdforLogFilePath">指定的文件路径</param>
    ''' <param name="MFileMaxSize_MB">要设置大小</param>
    ''' <param name="DataBaseName">数据库名</param>
    ''' <returns>true成功,false失败</returns>
    ''' <remarks></remarks>
    Public Function SetDatabaseFileGrowthSize(MdforLogFilePath As String, MFileMaxSize_MB As Integer, Optional ByVal DataBaseName As String = "") As Boolean
        ' Blank name falls back to the default database.
        If (String.IsNullOrWhiteSpace(DataBaseName)) Then
            DataBaseName = Me.Default_DatabaseName
        End If

        ' Same script header as SetDatabaseFileMaxFileSize.
        Dim Sql = String.Format("USE [master]" & vbCrLf & "ALTER DATABASE [{0}] " & vbCrLf, DataBaseName.Replace("]", "]]")) & vbCrLf
        ' File rows supply the logical name for the matched path.
        Dim table = Me.GetDatabaseFileAll(DataBaseName)
        For i = 0 To table.Rows.Count - 1
            ' Case-insensitive match on the trimmed path.
            If table.Rows(i)("physical_name").ToString().ToLower() = MdforLogFilePath.Trim().ToLower() Then
                ' Growth is always set in MB here. For example, 64 gives "FILEGROWTH = 64MB";
                ' percent growth is set only by SetDatabaseFileMdfAndLogFileGrowthSize.
                Sql &= String.Format(vbTab & "MODIFY FILE (NAME = N'{1}', FILEGROWTH = {2}MB )", QuoteLiteral(DataBaseName), QuoteLiteral(table.Rows(i)("name")), MFileMaxSize_MB.ToString) & vbCrLf
                ' Only the first matching file is changed.
                Exit For
            End If
        Next
        ' As above, an unmatched path leaves an incomplete statement, which ends in False.
        Try
            ' Single batch on the master connection.
            ExecuteNonQuery(Sql, True)
            Return True
        Catch ex As Exception
            ' Any server error becomes False.
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 查询指定的Mdf或Log文件的增长大小, [备案已测试]
    ''' </summary>
    ''' <param name="MdforLogFilePath">指定的文件路径</param>
    ''' <param name="DataBaseName">数据库名</param>
    ''' <returns>int值,文件增长数大小,0显示文件不能增长,-1=无限制, -2=没有指定的文件</returns>
    ''' <remarks></remarks>
    Public Function GetDatabaseFileGrowthSize(MdforLogFilePath As String, Optional ByVal DataBaseName As String = "") As Integer
        ' Blank name falls back to the default database.
        If (String.IsNullOrWhiteSpace(DataBaseName)) Then
            DataBaseName = Me.Default_DatabaseName
        End If

        Dim Sql = String.Format("USE [master]" & vbCrLf & "ALTER DATABASE [{0}] " & vbCrLf, DataBaseName) & vbCrLf
        ' File rows for the chosen database.
        Dim table = Me.GetDatabaseFileAll(DataBaseName)
        For i = 0 To table.Rows.Count - 1
            ' Case-insensitive match on the trimmed path.
            If table.Rows(i)("physical_name").ToString().ToLower() = MdforLogFilePath.Trim().ToLower() Then
                If (table.Rows(i)("size") = -1) Then
                    Return -1
                Else
                    ' growth is converted as 8 KB pages to MB, so 8192 pages give 64 MB. That
                    ' reading holds when is_percent_growth is 0;
                    ' GetDatabaseFileGrowthSize_IsPhysical reports which case a file uses.
                    Return CInt(CInt(table.Rows(i)("growth")) * 8.0 / 1024.0)  '返回MB 整数
                End If
            End If
        Next
        ' -2 means no file has that path.
        Return -2

    End Function


    ''' <summary>
    ''' 获取数据库的分区 Growth 是否是物理分割,尺寸单位的,而不是%比例单位的. [备案已测试]
    ''' </summary>
    ''' <param name="MdforLogFilePath">'数据库文件名</param>
    ''' <param name="DataBaseName">'数据库名</param>
    ''' <returns>0表示, 物理尺寸单位,1表示%比例单位</returns>
    ''' <remarks></remarks>
    Public Function GetDatabaseFileGrowthSize_IsPhysical(MdforLogFilePath As String, Optional ByVal DataBaseName As String = "") As Integer
        ' Blank name falls back to the default database.
        If (String.IsNullOrWhiteSpace(DataBaseName)) Then
            DataBaseName = Me.Default_DatabaseName
        End If

        Dim Sql = String.Format("USE [master]" & vbCrLf & "ALTER DATABASE [{0}] " & vbCrLf, DataBaseName) & vbCrLf
        ' File rows for the chosen database.
        Dim table = Me.GetDatabaseFileAll(DataBaseName)
        ' Unlike the size getters, this one throws instead of returning a sentinel, for both an
        ' unknown database and an unmatched path.
        If (table.Rows.Count <= 0) Then
            Throw New ArgumentException("页获取不到数据库分区信息")
        End If

        For i = 0 To table.Rows.Count - 1
            ' Case-insensitive match on the trimmed path.
            If table.Rows(i)("physical_name").ToString().ToLower() = MdforLogFilePath.Trim().ToLower() Then
                ' is_percent_growth is a bit column: 0 means growth is stored in pages, 1 means it
                ' is a percentage.
                If (table.Rows(i)("is_percent_growth") = 0) Then
                    Return 0 '0表示, 物理尺寸单位,1表示%比例单位
                Else
                    Return 1 '0表示, 物理尺寸单位,1表示%比例单位
                End If
            End If
        Next
        ' Reached only when the database has files but none matches the path.
        Throw New ArgumentException("页获取不到数据库分区信息")
    End Function

    ''' <summary>
    ''' 设置指定的Mdf文件和Log文件的最大文件大小 [备案已测试]
    ''' </summary>
    ''' <param name="MdfFileMax_MB">Mdf文件的最大文件大小Mdf</param>
    ''' <param name="LogFileMax_MB">Log文件的最大文件大小Mdf</param>
    ''' <param name="DataBaseName">数据库名</param>
    ''' <returns>true成功,false失败</returns>
    ''' <remarks></remarks>
    Public Function SetDatabaseFileMdfAndLogFileMaxSize(MdfFileMax_MB As Integer, LogFileMax_MB As Integer, Optional ByVal DataBaseName As String = "") As Boolean
        ' Blank name falls back to the default database.
        If (String.IsNullOrWhiteSpace(DataBaseName)) Then
            DataBaseName = Me.Default_DatabaseName
        End If


        ' Data-file limit text: a size in MB, or UNLIMITED for -1.
        Dim strMdfMb = ""
        If MdfFileMax_MB <> -1 Then
            strMdfMb = MdfFileMax_MB.ToString & "MB"
        End If
        If MdfFileMax_MB = -1 Then
            strMdfMb = "UNLIMITED"
        End If
        ' Log-file limit text, built by the same rule as the data-file limit.
        Dim strLogMb = ""
        If LogFileMax_MB <> -1 Then
            strLogMb = LogFileMax_MB.ToString & "MB"
        End If
        If LogFileMax_MB = -1 Then
            strLogMb = "UNLIMITED"
        End If


        ' Each file gets its own full ALTER DATABASE statement below, so the header holds only the
        ' USE.
        Dim Sql = "USE [master]" & vbCrLf
        Dim table = Me.GetDatabaseFileAll(DataBaseName)
        ' Returns False without touching the server when the database has no file rows.
        If table.Rows.Count <= 0 Then Return False
        For i = 0 To table.Rows.Count - 1
            ' Type 0 (data) files get the data limit. The Else branch gives the log limit to every
            ' other type, not only type 1.
            If table.Rows(i)("type") = 0 Then
                ''mdf文件
                Sql &= String.Format("ALTER DATABASE [{0}] MODIFY FILE (NAME = N'{1}', MAXSIZE = {2})", DataBaseName.Replace("]", "]]"), QuoteLiteral(table.Rows(i)("name")), strMdfMb) & vbCrLf
            Else
                '''log文件
                Sql &= String.Format("ALTER DATABASE [{0}] MODIFY FILE (NAME = N'{1}', MAXSIZE = {2})", DataBaseName.Replace("]", "]]"), QuoteLiteral(table.Rows(i)("name")), strLogMb) & vbCrLf
            End If
        Next

        ' All the ALTER statements go in one batch on master; any server error ends as False.
        Try
            ' The return value of the batch is ignored; only an exception signals failure.
            ExecuteNonQuery(Sql, True)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 设置mdf文件和log文件的自动增长大小 [备案已测试]
    ''' </summary>
    ''' <param name="MdfFileIsPhysical">'0表示, 物理尺寸单位,1表示%比例单位</param>
    ''' <param name="MdfFileMax">mdf文件增长的大小</param>
    ''' <param name="LogfFileIsPhysical">'0表示, 物理尺寸单位,1表示%比例单位</param>
    ''' <param name="LogFileMax">log文件增长的大小</param>
    ''' <param name="DataBaseName">'数据库名</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SetDatabaseFileMdfAndLogFileGrowthSize(MdfFileIsPhysical As Integer, MdfFileMax As Integer, LogfFileIsPhysical As Integer, LogFileMax As Integer, Optional ByVal DataBaseName As String = "") As Boolean
        ' Blank name falls back to the default database.
        If (String.IsNullOrWhiteSpace(DataBaseName)) Then
            DataBaseName = Me.Default_DatabaseName
        End If


        ' Growth text for data files.
        Dim strMdfMb = ""
        ' 0 selects a fixed size and any other value selects a percentage. With MdfFileIsPhysical
        ' = 1 and MdfFileMax = 10 the clause reads "FILEGROWTH = 10%".
        If MdfFileIsPhysical = 0 Then
            strMdfMb = MdfFileMax.ToString & "MB"
        Else
            strMdfMb = MdfFileMax.ToString & "%"
        End If
        ' Growth text for log files, chosen by the same 0/other rule.
        Dim strLogMb = ""
        If LogfFileIsPhysical = 0 Then
            strLogMb = LogFileMax.ToString & "MB"
        Else
            strLogMb = LogFileMax.ToString & "%"
        End If


        ' Each file gets a separate ALTER DATABASE statement.
        Dim Sql = "USE [master]" & vbCrLf
        Dim table = Me.GetDatabaseFileAll(DataBaseName)
        ' No file rows means nothing to alter, so the method returns False at once.
        If table.Rows.Count <= 0 Then Return False
        For i = 0 To table.Rows.Count - 1
            ' Type 0 files take the data-file growth and every other type takes the log growth.
            If table.Rows(i)("type") = 0 Then
                ''mdf文件
                Sql &= String.Format("ALTER DATABASE [{0}] MODIFY FILE (NAME = N'{1}', FILEGROWTH = {2}  )", DataBaseName.Replace("]", "]]"), QuoteLiteral(table.Rows(i)("name")), strMdfMb) & vbCrLf
            Else
                '''log文件
                Sql &= String.Format("ALTER DATABASE [{0}] MODIFY FILE (NAME = N'{1}', FILEGROWTH = {2}  )", DataBaseName.Replace("]", "]]"), QuoteLiteral(table.Rows(i)("name")), strLogMb) & vbCrLf
            End If
        Next

        ' One batch on master; errors become False.
        Try
            ExecuteNonQuery(Sql, True)
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function


#End Region

#Region "*******实例名,都使用localhost, 所以计算机名代表实例名,一个sql服务器是一个实例名,一个服务器可能有多个实例名" ''' [已测试]

    ''' <summary>
    ''' 判断sql服务是否是安装了, [已测试]
    ''' </summary>
    ''' <returns>true已安装, false没有安装</returns>
    ''' <remarks></remarks>
    Public Function SqlIsInstall() As Boolean
        ''返回安装的实例名数组
        If IsNothing(GetLocalHostAllInstanceName()) = True Then
            ' A Nothing result from the instance lookup counts as not installed.
            Return False
        Else
            ' True only when the lookup returns at least one entry. The lookup runs a second time
            ' here.
            If GetLocalHostAllInstanceName().Count > 0 Then
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' 判断sql服务是否运行 [已测试]
    ''' </summary>
    ''' <returns>true, false</returns>
    ''' <remarks></remarks>
    Public Function SqlIsRun() As Boolean
        ' Service names to probe; an empty array skips the loop and gives False.
        Dim servicearray = GetLocalHostAllInstanceServiceName()
        For Each Srvitem In servicearray
            ' Each ServiceController is bound to one service name on the local machine.
            Dim ss As New ServiceController(Srvitem)
            ' Reading Status for a service that doesn't exist throws InvalidOperationException,
            ' which is not caught here.
            If (ss.Status = ServiceControllerStatus.Running) Then
                ' The first running service is enough for True.
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' 判断sql服务是否可以连接 [已测试]
    ''' </summary>
    ''' <returns>true可以连接, false不可以连接</returns>
    ''' <remarks></remarks>
    Public Function SqlIsConn() As Boolean
        ''使用master
        Try
            ' Targets master, so success shows that the server and credentials work, even when the
            ' default database itself is missing.
            Using conSql As New SqlConnection(Me.GetConnectionMaster())
                ' The connection is closed again by the Using block right after it opens.
                conSql.Open()
            End Using
            ' Reached only when Open succeeded.
            Return True
        Catch ex As Exception
            ' Any failure (unreachable server, bad login, timeout) becomes False.
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 获取sql服务器名
    ''' </summary>
    ''' <returns>sql服务器名</returns>
    ''' <remarks></remarks>
    Public Function GetSqlServerName() As String
        Return ExecuteScalar("use [" & Default_DatabaseName & "", "", False)
    End Function

    ''' <summary>
    ''' 设置sql服务器名
    ''' </summary>
    ''' <param name="NewName">新的sql服务器名</param>
    ''' <returns>true成功,false失败</returns>
    ''' <remarks></remarks>
    Public Function SetSqlServerName(NewName As String) As Boolean
        Dim ServerName As String = GetSqlServerName()
        If NewName.ToLower() = ServerName.ToLower() Then
            Return True
        Else
            Dim sqlcomd As String = "" & ServerName & "" & NewName & ""
            ExecuteScalar(sqlcomd, "", False)
            ServerName = GetSqlServerName()
            If NewName.ToLower() = ServerName.ToLower() Then
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' 返回网络内所有的sql服务器
    ''' </summary>
    ''' <returns>数据表</returns>
    ''' <remarks></remarks>
    Public Function GetNetAllSqlServerList() As DataTable
        ' Enumeration depends on SQL Server Browser replies on the network. Servers that don't
        ' answer in time are missing, so the list can be incomplete.
        Dim SqlSourceEnum As SqlDataSourceEnumerator = SqlDataSourceEnumerator.Instance
        ' The table has the columns ServerName, InstanceName, IsClustered and Version.
        Dim table As DataTable = SqlSourceEnum.GetDataSources()
        Return table
    End Function

    ''' <summary>
    ''' 返回本地主机所有的sql实例名
    ''' </summary>
    ''' <returns>String数组</returns>
    ''' <remarks></remarks>
    Public Function GetLocalHostAllInstanceName() As String()
        Dim RegValue As Object = Nothing
        If Environment.Is64BitOperatingSystem Then
            RegValue = Qt.Computer.Registry.Get64BitRegistryValue("", "")
        End If
        If IsNothing(RegValue) Then
            RegValue = Qt.Computer.Registry.Get32BitRegistryValue("", "")
        End If
        Return RegValue
    End Function

    ''' <summary>
    ''' 返回本地主机所有的sql实例的服务名
    ''' </summary>
    ''' <returns>String数组</returns>
    ''' <remarks></remarks>
    Public Function GetLocalHostAllInstanceServiceName() As String()
        Dim RegValue As Object
        Dim InstanceNames As String()
        Dim listResult As New List(Of String)
        RegValue = Nothing
        If Environment.Is64BitOperatingSystem Then
            RegValue = Qt.Computer.Registry.Get64BitRegistryValue("", "")
        End If
        If IsNothing(RegValue) Then
            RegValue = Qt.Computer.Registry.Get32BitRegistryValue("", "")
        End If
        If IsNothing(RegValue) Then
            Return listResult.ToArray()
        Else
            InstanceNames = GetLocalHostAllInstanceName()
            If IsNothing(InstanceNames) Then
                Return listResult.ToArray()
            Else
                For Each InstanceName In InstanceNames
                    If String.IsNullOrWhiteSpace(InstanceName) Then
                        Continue For
                    End If
                    If InstanceName.ToLower() = "".ToLower() Then
                        listResult.Add("")
                    Else
                        listResult.Add(RegValue + InstanceName)
                    End If
                Next
                Return listResult.ToArray()
            End If
        End If
    End Function

    ''' <summary>
    ''' 获取sql服务名
    ''' </summary>
    ''' <returns>sql服务名</returns>
    ''' <remarks></remarks>
    Public Function GetSqlServiceName() As String
        Return ExecuteScalar("", "", False)
    End Function

    ''' <summary>
    ''' 设置public服务器角色是否可以查看其他数据库
    ''' </summary>
    ''' <param name="IsShow">true可以查看,false不可以查看</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SetSqlService_ServerRolePublic_IsShowOtherDatabase(IsShow As Boolean) As String
        If IsShow Then
            Return ExecuteScalar("", "", True)
        Else
            Return ExecuteScalar("", "", True)
        End If
    End Function


#End Region

#Region "*******数据库操作" '!!!sys.databases  [备案已测试][已测试]

    ''' <summary>
    ''' 判断指定的数据库是否
    ''' 存在
    ''' </summary>
    ''' <returns>true存在, false不存在</returns>
    ''' <remarks></remarks>
    Public Function DatabaseIsExists(DatabaseName As String) As Boolean
        ''通过查询系统数据库,判断数据库名是否存在,sqlserver的document_id数据库id,都是有规律的顺序的,所以有记录的id都是不同的,不同的数据库有不同的id编号, select* from 数据表  where id=数因为member数的id,如果数据库存在,就会输出这个跟数据库相同的数据库名字,如果不存在,就收 不到数据(不同的数据库id,有不同的具体数据), 根据不同的数据库id得到的数据表中数据,不一样

        Dim sqlstr = "select * from sys.databases where name='" & QuoteLiteral(DatabaseName) & "'"
        ' Runs against master through IsDataExists, so it works even when the default database is
        ' absent.
        If IsDataExists(sqlstr, True) Then
            Return True
        Else
            Return False
        End If

        ''使用master数据库
    End Function

    ''' <summary>
    ''' 获取数据库服务器所有的数据库名字, [已测试]
    ''' </summary>
    ''' <returns>string数组</returns>
    ''' <remarks></remarks>
    Public Function GetAllDatabaseName() As String()
        ''使用master数据库

        Dim arrstr As String() = New String() {}
        ' Ordered by database_id, so the system databases (master, tempdb, model, msdb) come first
        ' and user databases follow in creation order.
        Dim sr = ExecuteReader("select * from sys.databases order by database_id", True)  '因为每个数据库分别有个独自的编号,database_id,按编号从小到大查询
        If IsNothing(arrstr) = True Then
            Return arrstr
        Else
            ' The reader closes its connection when it is closed, because ExecuteReader opened it
            ' with CloseConnection.
            While sr.Read()
                ' Grows the array by one slot per row. The old Count is the new last index, so the
                ' write below fills the new slot.
                ReDim Preserve arrstr(arrstr.Count)
                ''最后一个数据库名字, 这次新加入的
                arrstr(arrstr.Count - 1) = sr("name").ToString()

            End While
            ' Closing the reader also closes the master connection.
            sr.Close()
            Return arrstr
        End If
    End Function


    ''' <summary>
    ''' 创建数据库,如果创建失败或者存在,返回false, [已测试]
    ''' </summary>
    ''' <param name="DataBaseName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CreateDataBase(DataBaseName As String) As Boolean
        ''使用master数据库
        Dim sqlstr = "create database " & QuoteName(DataBaseName)

        ' A server error, such as a name already in use, raises SqlException here instead of
        ' reaching the existence check.
        ExecuteNonQuery(sqlstr, True)

        ' Success is judged by re-reading sys.databases, not by the return value of
        ' ExecuteNonQuery.
        If DatabaseIsExists(DataBaseName) Then
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' 创建数据库,如果创建失败或者存在,返回false, [已测试]
    ''' </summary>
    ''' <param name="DataBaseName"></param>
    ''' <param name="VDirPath">创建的虚拟目录</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CreateDataBase(DataBaseName As String, VDirPath As String) As Boolean
        ''使用master数据库
        Dim sqlstr = "create database " & QuoteName(DataBaseName) &
            "on primary" &
"(" & vbCrLf &
    "name=" & QuoteName(DataBaseName) & "," & vbCrLf &
    "filename='" & QuoteLiteral(VDirPath & "\" & DataBaseName & ".mdf") & "'" & vbCrLf &
")" &
"log on" &
"(" & vbCrLf &
    "name=" & QuoteName(DataBaseName & "_log") & "," & vbCrLf &
    "filename='" & QuoteLiteral(VDirPath & "\" & DataBaseName & "_log.ldf") & "'" & vbCrLf &
")"

        ' For "Shop" with "D:\Data" the statement reads "create database [Shop]on
        ' primary(name=[Shop], filename='D:\Data\Shop.mdf')log on(name=[Shop_log],
        ' filename='D:\Data\Shop_log.ldf')". The paths are on the server, and a trailing backslash
        ' on VDirPath doubles the separator.
        ExecuteNonQuery(sqlstr, True)

        ' Existence in sys.databases decides the result.
        If DatabaseIsExists(DataBaseName) Then
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' 创建数据库,如果创建失败或者存在,返回false, [已测试]
    ''' </summary>
    ''' <param name="DataBaseName"></param>
    ''' <param name="VDirPath">创建的虚拟目录</param>
    ''' <param name="IniSize_MB">初始大小MB</param>
    ''' <param name="MaxFileMax_MB">限制大小,MB</param>
    ''' <param name="MaxFileGrowth_MB">增长大小,MB</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CreateDataBase(DataBaseName As String, VDirPath As String, IniSize_MB As Integer, MaxFileMax_MB As Integer, MaxFileGrowth_MB As Integer) As Boolean
        ''使用master数据库
        Dim sqlstr = "create database " & QuoteName(DataBaseName) &
            "on primary" &
"(" & vbCrLf &
    "name=" & QuoteName(DataBaseName) & "," & vbCrLf &
    "filename='" & QuoteLiteral(VDirPath & "\" & DataBaseName & ".mdf") & "'," & vbCrLf &
    String.Format("size = {0}MB," & vbCrLf, IniSize_MB) &
    String.Format("maxsize = {0}MB," & vbCrLf, MaxFileMax_MB) &
    String.Format("Filegrowth = {0}MB" & vbCrLf, MaxFileGrowth_MB) &
")" &
"log on" &
"(" & vbCrLf &
    "name=" & QuoteName(DataBaseName & "_log") & "," & vbCrLf &
    "filename='" & QuoteLiteral(VDirPath & "\" & DataBaseName & "_log.ldf") & "'," & vbCrLf &
    String.Format("size = {0}MB," & vbCrLf, IniSize_MB) &
    String.Format("maxsize = {0}MB," & vbCrLf, MaxFileMax_MB) &
    String.Format("Filegrowth = {0}MB" & vbCrLf & ")", MaxFileGrowth_MB)

        ' Data and log files share the same three numbers. With 10, 100 and 5 both get "size =
        ' 10MB", "maxsize = 100MB" and "Filegrowth = 5MB". -1 is not mapped to UNLIMITED here.
        ExecuteNonQuery(sqlstr, True)

        ' Existence check, as in the other overloads.
        If DatabaseIsExists(DataBaseName) Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' 创建数据库,如果创建失败或者存在,返回false, [已测试]
    ''' </summary>
    ''' <param name="DataBaseName"></param>
    ''' <param name="VDirPath">创建的虚拟目录</param>
    ''' <param name="mdf_IniSize_MB">mdf初始大小MB</param>
    ''' <param name="mdf_MaxFileMax_MB">m限制大小,MB</param>
    ''' <param name="mdf_MaxFileGrowth_MB">mdf增长大小,MB</param>
    ''' <param name="log_IniSize_MB">log文件初始大小MB</param>
    ''' <param name="log_MaxFileMax_MB">log文件限制大小,MB</param>
    ''' <param name="log_MaxFileGrowth_MB">log文件增长大小,MB</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CreateDataBase(DataBaseName As String, VDirPath As String, mdf_IniSize_MB As Integer, mdf_MaxFileMax_MB As Integer, mdf_MaxFileGrowth_MB As Integer, log_IniSize_MB As Integer, log_MaxFileMax_MB As Integer, log_MaxFileGrowth_MB As Integer) As Boolean
        ''使用master数据库
        Dim sqlstr = "create database " & QuoteName(DataBaseName) &
            "on primary" &
"(" & vbCrLf &
    "name=" & QuoteName(DataBaseName) & "," & vbCrLf &
    "filename='" & QuoteLiteral(VDirPath & "\" & DataBaseName & ".mdf") & "'," & vbCrLf &
    String.Format("size = {0}MB," & vbCrLf, mdf_IniSize_MB) &
    String.Format("maxsize = {0}MB," & vbCrLf, mdf_MaxFileMax_MB) &
    String.Format("Filegrowth = {0}MB" & vbCrLf, mdf_MaxFileGrowth_MB) &
")" &
"log on" &
"(" & vbCrLf &
    "name=" & QuoteName(DataBaseName & "_log") & "," & vbCrLf &
    "filename='" & QuoteLiteral(VDirPath & "\" & DataBaseName & "_log.ldf") & "'," & vbCrLf &
    String.Format("size = {0}MB," & vbCrLf, log_IniSize_MB) &
    String.Format("maxsize = {0}MB," & vbCrLf, log_MaxFileMax_MB) &
    String.Format("Filegrowth = {0}MB" & vbCrLf & ")", log_MaxFileGrowth_MB)

        ' Same layout as the previous overload, but data and log files take separate size, maxsize
        ' and growth values. The logical names Shop and Shop_log match what Database_Restore
        ' expects when moving files.
        ExecuteNonQuery(sqlstr, True)

        ' Existence check decides the result.
        If DatabaseIsExists(DataBaseName) Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' 创建数据库,并为登录用户创建主要数据库用户和设置登录用户是主要数据库用户的所有者 ,如果创建失败或者存在,返回false, [已测试]
    ''' </summary>
    ''' <param name="DataBaseName"></param>
    ''' <param name="VDirPath">创建的虚拟目录</param>
    ''' <param name="mdf_IniSize_MB">mdf初始大小MB</param>
    ''' <param name="mdf_MaxFileMax_MB">m限制大小,MB</param>
    ''' <param name="mdf_MaxFileGrowth_MB">mdf增长大小,MB</param>
    ''' <param name="log_IniSize_MB">log文件初始大小MB</param>
    ''' <param name="log_MaxFileMax_MB">log文件限制大小,MB</param>
    ''' <param name="log_MaxFileGrowth_MB">log文件增长大小,MB</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CreateDataBase(DataBaseName As String, VDirPath As String, mdf_IniSize_MB As Integer, mdf_MaxFileMax_MB As Integer, mdf_MaxFileGrowth_MB As Integer, log_IniSize_MB As Integer, log_MaxFileMax_MB As Integer, log_MaxFileGrowth_MB As Integer, LoginUserName As String, LoginPassword As String) As Boolean
        ' Each step runs only when its target is missing, so calling again after a partial failure
        ' resumes where it stopped.
        If (Me.DatabaseIsExists(DataBaseName) = False) Then
            ' Uses the eight-size overload; a server error there still throws instead of returning
            ' False.
            If (Me.CreateDataBase(DataBaseName, VDirPath, mdf_IniSize_MB, mdf_MaxFileMax_MB, mdf_MaxFileGrowth_MB, log_IniSize_MB, log_MaxFileMax_MB, log_MaxFileGrowth_MB) = False) Then
                Return False
            End If

        End If
        ' Only SQL logins are seen by this check, because GetServerAllLoginUser filters by
        ' SQL_LOGIN.
        If (Me.GetLoginUserIsExist(LoginUserName) = False) Then
            ' The new login's default database is the one just ensured above.
            If (Me.CreateLoginUser(LoginUserName, LoginPassword, DataBaseName) = False) Then
                Return False
            End If
        End If

        ' The owner's login name is lower-cased, while LoginUserName is compared exactly as
        ' passed.
        If (Me.GetDataBaseOwnerUserName(DataBaseName).ToLower() <> LoginUserName) Then
            ' Ownership goes to the login, which also makes it the database's dbo user.
            If (Me.SetDataBaseOwnerUserName(LoginUserName, DataBaseName) = False) Then
                Return False
            End If
        End If
        ' True means the database, the login and the ownership were all in place by the end.
        Return True

    End Function


    ''' <summary>
    ''' 获取数据库所有者的sql服务器登录用户名 [已测试]
    ''' </summary>
    ''' <param name="DataBaseName">数据库名</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetDataBaseOwnerUserName(Optional ByVal DataBaseName As String = "") As String
        ' Blank name falls back to the default database.
        If (String.IsNullOrWhiteSpace(DataBaseName)) Then
            DataBaseName = Me.Default_DatabaseName
        End If

        Dim sqlcomd As String
        ' principal_id 1 in database_principals is the dbo user. Joining its sid to
        ' server_principals finds the login that owns the database. sys.server_principals is
        ' server-wide, so the database prefix doesn't change which rows it returns.
        sqlcomd = "select sp.name from " & QuoteName(DataBaseName) & ".sys.database_principals as dp," & QuoteName(DataBaseName) & ".sys.server_principals as sp where dp.sid=sp.sid and dp.principal_id=1 "
        ' When no login matches the dbo sid, the scalar yields the "" default.
        Dim sqlvalue = ExecuteScalar(sqlcomd, "", False)
        ' The Object result is converted to String on return.
        Return sqlvalue
    End Function

    ''' <summary>
    ''' 获取数据库是登录用户名或登录用户名成员的所有的登录用户作为所有者的数据库名 [已测试]
    ''' </summary>
    ''' <param name="SqlLoginUserName">sql服务器登录用户名</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetDataBaseOwnerUserAllDataBaseName(Optional ByVal SqlLoginUserName As String = "") As String()
        ' A blank argument means the login of the current connection, through SUSER_SNAME.
        If (String.IsNullOrWhiteSpace(SqlLoginUserName)) Then
            SqlLoginUserName = Me.GetSqlServerCurrentLoginUserName()
        End If

        ' Joins each database's owner_sid to the login table, matching the login by name.
        Dim sqlcomd As String = "select sd.name from sys.server_principals as sp,sys.databases as sd where sp.sid=sd.owner_sid and (sp.name='" & QuoteLiteral(SqlLoginUserName) & "')"
        ' Runs on the stored connection; sys.databases and sys.server_principals are server-wide
        ' views.
        Dim sqlTable = ExecuteReader_Table(sqlcomd, False)
        Dim ListDataBaseName As New List(Of String)
        For i = 0 To sqlTable.Rows.Count - 1
            ' Collects database names; no owned database gives an empty array.
            ListDataBaseName.Add(sqlTable.Rows(i)("name"))
        Next
        Return ListDataBaseName.ToArray()
    End Function

    ''' <summary>
    ''' 设置数据库的所有者,使用数据库所有者的sql服务登录用户名,防止登录别的数据库报,Multiple-step operation generated errors. Check each status value.的问题, [已测试]
    ''' </summary>
    ''' <param name="OwnerUserName_SqlServrLoginUserName">登录用户名(不是数据库登录用户名),登录sql服务器的那个用户名(使用“登录”用户名,不是数据库用户名)</param>
    ''' <param name="DataBaseName">数据库名</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SetDataBaseOwnerUserName(OwnerUserName_SqlServrLoginUserName As String, Optional ByVal DataBaseName As String = "") As Boolean
        ' Blank name falls back to the default database.
        If (String.IsNullOrWhiteSpace(DataBaseName)) Then
            DataBaseName = Me.Default_DatabaseName
        End If

        ' The procedure is called through a database-qualified name so that it acts on the target
        ' database without a USE statement. The login name is escaped with QuoteLiteral.
        Dim sqlcomd = "EXEC [" & DataBaseName.Replace("]", "]]") & "]  .dbo.sp_changedbowner @loginame='" & QuoteLiteral(OwnerUserName_SqlServrLoginUserName) & "', @map='false'"
        ' The scalar result is ignored, and errors from the procedure propagate.
        Me.ExecuteScalar(sqlcomd, "", False)
        ' Success is confirmed by re-reading the owner and comparing case-insensitively.
        Return (Me.GetDataBaseOwnerUserName(DataBaseName).ToLower() = OwnerUserName_SqlServrLoginUserName.ToLower())
    End Function

#End Region

#Region "*******登录用户" '!!!sys.server_principals, 本地主机所有的登录用户,就是登录sql服务器所有的用户名 [已测试]

    ''' <summary>
    ''' 返回本地主机sql服务器内,所有的登录用户,登录到本地主机的所有的登录用户 [已测试]
    ''' </summary>
    ''' <returns>数据表</returns>
    ''' <remarks></remarks>
    Public Function GetServerAllLoginUser() As DataTable
        ' Only rows with type_desc SQL_LOGIN (SQL-authenticated logins) are listed. The inner join
        ' on default_database_name also drops logins whose default database no longer exists. Rows
        ' are sorted by login name.
        Return ExecuteReader_Table("select sp.sid,sp.type 用户枚举类型,sp.name,sd.name 数据库名 from sys.server_principals sp,sys.databases sd" & vbCrLf &
"where sp.default_database_name=sd.name and sp.type_desc='SQL_LOGIN'" & vbCrLf &
"order by sp.name", False)

    End Function
    ''' <summary>
    ''' 返回本地主机sql服务器内,所有的登录用户名,登录到本地主机的所有的登录用户名 [已测试]
    ''' </summary>
    ''' <returns>String数组</returns>
    ''' <remarks></remarks>
    Public Function GetServerAllLoginUserName() As String()
        Dim ListLoginUserName As New List(Of String)
        ' Shares one query with the other login helpers, so they all see the same filtered set.
        Dim table As DataTable = Me.GetServerAllLoginUser()
        For i = 0 To table.Rows.Count - 1
            ' Takes the login name column, in the query's sort order.
            ListLoginUserName.Add(table.Rows(i)("name"))
        Next

        Return ListLoginUserName.ToArray()
    End Function

    ''' <summary>
    ''' 返回本地主机sql服务器内,指定登录用户名是否存在, [已测试]
    ''' </summary>
    ''' <param name="IsLoginUserName">sql服务器登录用户名</param>
    ''' <returns>true,false</returns>
    ''' <remarks></remarks>
    Public Function GetLoginUserIsExist(IsLoginUserName As String) As Boolean
        ' Reads the full login list and compares names in memory.
        Dim table As DataTable = Me.GetServerAllLoginUser()
        For i = 0 To table.Rows.Count - 1
            ' Case-insensitive match on the login name.
            If (table.Rows(i)("name").ToString().ToLower() = IsLoginUserName.ToLower()) Then
                Return True
            End If
        Next

        ' Also returned for Windows logins, which the query filters out.
        Return False
    End Function


    ''' <summary>
    ''' 创建sql服务器登录用户名, 创建后默认映射数据库不能改默认映射数据库,不能改这些默认设置值, [已测试]
    ''' </summary>
    ''' <param name="LoginUserName">登录用户名</param>
    ''' <param name="LoginUserPassword">登录密码</param>
    ''' <param name="DefaultDatabase">默认映射的数据库名</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CreateLoginUser(LoginUserName As String, LoginUserPassword As String, DefaultDatabase As String) As Boolean
        ' An existing login counts as success right away, and its password and default database
        ' are left unchanged.
        For Each itemName In Me.GetServerAllLoginUserName()
            If itemName.ToLower() = LoginUserName.ToLower() Then
                Return True
            End If
        Next

        ' The password is embedded as a literal with its quotes doubled, and Nothing becomes "".
        ' CHECK_EXPIRATION and CHECK_POLICY are off, so the password never expires and the Windows
        ' password policy is not applied.
        Dim sqlcomd = "create login " & QuoteName(LoginUserName) & " with password='" & If(LoginUserPassword, "").Replace("'", "''") & "'" & vbCrLf &
", default_database=" & QuoteName(DefaultDatabase) & vbCrLf &
", check_expiration=off, check_policy=off"
        ' Errors, such as a nonexistent default database, propagate from here.
        Me.ExecuteNonQuery(sqlcomd, False)  '必须在主数据库执行,必须
        ' The result is judged by finding the name again in the SQL-login list.
        For Each itemName In Me.GetServerAllLoginUserName()
            If itemName.ToLower() = LoginUserName.ToLower() Then
                Return True
            End If
        Next
        ' False when the statement ran but the login is still not listed.
        Return False

    End Function

    ''' <summary>
    ''' 设置sql服务器登录用户名的密码 [已测试]
    ''' </summary>
    ''' <param name="LoginUserName"></param>
    ''' <param name="NewPassword"></param>
    ''' <remarks></remarks>
    Public Sub SetLoginUserPassword(LoginUserName As String, NewPassword As String)

        ' Same literal escaping and policy switches as CreateLoginUser.
        Dim sqlcomd = "ALTER LOGIN " & QuoteName(LoginUserName) & " With PASSWORD='" & If(NewPassword, "").Replace("'", "''") & "'" & vbCrLf &
",CHECK_EXPIRATION=off, CHECK_POLICY=off"

        ' Nothing is verified; a missing login or a rejected password surfaces only as an
        ' exception.
        Me.ExecuteNonQuery(sqlcomd, False)
    End Sub

    ''' <summary>
    ''' 删除登录用户名, [已测试]
    ''' </summary>
    ''' <param name="LoginUserName">sql服务器登录名</param>
    ''' <returns>true成功,false失败</returns>
    ''' <remarks></remarks>
    Public Function DeleteLoginUser(LoginUserName As String) As Boolean
        ' A blank name returns False before any server call.
        If (String.IsNullOrWhiteSpace(LoginUserName)) Then
            Return False
        End If
        '''有的登录用户名是某个数据库的所有者,这个时候,要先设置这个登录用户名不是所有者,然后再删除这个登录用户名.

        '''去除登录用户名所有,数据库的所有者, 使用系统管理员'sa'作为一个登录用户名,所有者, 因为sa管理员是每个数据库都有的登录用户名
        For Each itemDataBaseName In Me.GetDataBaseOwnerUserAllDataBaseName(LoginUserName)
            ''设置登录用户所有者的,登录用户名所有的所有者,为系统管理员'sa',
            ''因为还有可能是登录用户名成员所有, 所以,设置为sa, 不设置为sql登录用户名
            Me.SetDataBaseOwnerUserName("sa", itemDataBaseName)
        Next
        ''如果设置全部设置所有者为sa失败, 肯定就是因为登录用户名成员所有者所为, 还是数据库有其他的所有者, 只是登录用户名为所有者
        If (Me.GetDataBaseOwnerUserAllDataBaseName(LoginUserName).Count > 0) Then
            Return False
        End If

        Dim sqlcomd = "" & "drop login " & QuoteName(LoginUserName) & " "
        ' Runs on master; an exception such as a login in use reaches the caller.
        Me.ExecuteNonQuery(sqlcomd, True)  '登录用户名只能主数据库sql服务器进行操作

        ''执行删除动作
        For Each itemName In Me.GetServerAllLoginUserName()
            If itemName.ToLower() = LoginUserName.ToLower() Then
                Return False
            End If
        Next

        ' True means the name no longer appears in that list.
        Return True
    End Function

#End Region

#Region "*******数据库 内,作为不同登录用户的命令范围" '!!!sys.sysusers  [没有删除方法,删除登录用户名,就删除数据库用户]  [已测试]

    ''' <summary>
    ''' 返回数据库内所有的数据库用户名 [已测试]
    ''' </summary>
    ''' <param name="DataBaseName">数据库名</param>
    ''' <returns>String数组</returns>
    ''' <remarks></remarks>
    Public Function GetDatabaseInUserName(Optional ByVal DataBaseName As String = "") As String()
        ' Blank name falls back to the default database.
        If (String.IsNullOrWhiteSpace(DataBaseName)) Then
            DataBaseName = Me.Default_DatabaseName
        End If

        ''返回数据库内,所有的数据库登录用户名
        Dim sqlcomd = String.Format("select su.name from {0}.sys.sysusers su", QuoteName(DataBaseName))
        ' The database-qualified name lets the default connection read another database's
        ' compatibility view. sys.sysusers also holds a row for each role, so names such as public
        ' appear as well.
        Dim sqltable = Me.ExecuteReader_Table(sqlcomd)
        Dim listName As New List(Of String)
        For i = 0 To sqltable.Rows.Count - 1
            ' Collects every name in query order.
            listName.Add(sqltable.Rows(i)("name"))
        Next
        Return listName.ToArray()
    End Function

    ''' <summary>
    ''' 设置登录用户名为数据库内的DbOwner登录用户 [已测试]
    ''' </summary>
    ''' <param name="LoginUserName">sql服务器登录用户名</param>
    ''' <param name="DataBaseInUserName">dbo数据库内作为不同登录用户的命令范围的登录用户名,决定在数据库内能操作的命令范围, dbowner意味着是数据库的所有者(所有者,不是Sql服务器登录用户名)</param>
    ''' <param name="DataBaseName">数据库名</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function LoginUserNameCreateDataBaseInUser(LoginUserName As String, DataBaseInUserName As String, Optional ByVal DataBaseName As String = "") As Boolean
        ' Blank name falls back to the default database.
        If (String.IsNullOrWhiteSpace(DataBaseName)) Then
            DataBaseName = Me.Default_DatabaseName
        End If

        ' A user name that already exists counts as success, without checking which login it maps
        ' to.
        For Each itemName In Me.GetDatabaseInUserName(DataBaseName)
            If itemName.ToLower() = DataBaseInUserName.ToLower() Then
                Return True
            End If
        Next

        ' The USE switches context only for this batch on a connection that closes right after.
        ' sp_adduser then maps the login to a database user of the given name.
        Me.ExecuteNonQuery("use [" & DataBaseName.Replace("]", "]]") & "]" & vbCrLf & "exec sp_adduser '" & QuoteLiteral(LoginUserName) & "','" & QuoteLiteral(DataBaseInUserName) & "'", False)  ''''指定数据库内<内的命令操作范围,区分userName不建立链接,dbo是内置在数据库内的数据库用户
        ' The result is judged by finding the user name in the list again.
        For Each itemName In Me.GetDatabaseInUserName(DataBaseName)
            If itemName.ToLower() = DataBaseInUserName.ToLower() Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' 在数据库内创建无登录用户名权限的DbOwner登录用户,(默认是登录用户名,不是数据库用户名,)  [已测试]
    ''' </summary>
    ''' <param name="DataBaseInUserName">dbo数据库内作为不同登录用户的命令范围的登录用户名,决定在数据库内能操作的命令范围, dbowner意味着是数据库的所有者(所有者,不是Sql服务器登录用户名)</param>
    ''' <param name="DataBaseName">数据库名</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CreateDatabaseInUserNoLoginAllow(DataBaseInUserName As String, Optional ByVal DataBaseName As String = "") As Boolean
        ' Blank name falls back to the default database.
        If (String.IsNullOrWhiteSpace(DataBaseName)) Then
            DataBaseName = Me.Default_DatabaseName
        End If

        ' Returns True at once if a user of that name already exists.
        For Each itemName In Me.GetDatabaseInUserName(DataBaseName)
            If itemName.ToLower() = DataBaseInUserName.ToLower() Then
                Return True
            End If
        Next

        ' Only @loginame is passed, so sp_adduser looks up a server login with that name and
        ' creates a database user named after it.
        Me.ExecuteNonQuery("use [" & DataBaseName.Replace("]", "]]") & "]" & vbCrLf & "exec sp_adduser @loginame=N'" & QuoteLiteral(DataBaseInUserName) & "'", False)  ''''指定数据库内<内的命令操作范围,区分userName不建立链接,dbo是内置在数据库内的数据库用户
        ' Verification reads sys.sysusers again.
        For Each itemName In Me.GetDatabaseInUserName(DataBaseName)
            If itemName.ToLower() = DataBaseInUserName.ToLower() Then
                Return True
            End If
        Next
        Return False
    End Function


    ''' <summary>
    ''' 设置DataBaseInUserName为数据库的所有者,seudo是伪数据库用户, 也可以说是设置登录用户名为数据库所有者, [已测试]
    ''' </summary>
    ''' <param name="DataBaseInUserName">dbo数据库内作为不同登录用户的命令范围的登录用户名,决定在数据库内能操作的命令范围, dbowner意味着是数据库的所有者(所有者,不是Sql服务器登录用户名)</param>
    ''' <param name="DataBaseName">数据库名</param>
    ''' <remarks></remarks>
    Public Sub SetDataBaseInUserOwner(DataBaseInUserName As String, Optional ByVal DataBaseName As String = "")
        ' Blank name falls back to the default database.
        If (String.IsNullOrWhiteSpace(DataBaseName)) Then
            DataBaseName = Me.Default_DatabaseName
        End If

        Me.ExecuteNonQuery("use [" & DataBaseName.Replace("]", "]]") & "]" & vbCrLf & "exec sp_changeobjectowner @owner='" & QuoteLiteral(DataBaseInUserName) & "'", False)  ''指定数据库内
    End Sub

#End Region

#Region "*******数据库 内,作为不同登录用户的命令范围" '!!!sys.database_principals  [[没有删除方法,删除登录用户名,就会删除] [没有删除方法  删除登录用户名, 就会删除,]]  [已测试]
    ''' <summary>
    ''' 返回数据库内所有的数据库孤立用户 [已测试]
    ''' </summary>
    ''' <param name="DataBaseName">数据库名</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetDatabaseIn_Isolated_UserName(Optional ByVal DataBaseName As String = "") As String()
        ' Blank name falls back to the default database.
        If (String.IsNullOrWhiteSpace(DataBaseName)) Then
            DataBaseName = Me.Default_DatabaseName
        End If

        Dim listName As New List(Of String)
        ' sys.database_principals has users, database roles and application roles alike, and no
        ' filter is applied, so every principal name is returned.
        Dim sqlcomd = String.Format("select name from {0}.sys.database_principals", QuoteName(DataBaseName))
        Dim table = Me.ExecuteReader_Table(sqlcomd)
        For i = 0 To table.Rows.Count - 1
            ' Adds each principal name to the list, in query order.
            listName.Add(table.Rows(i)("name"))
        Next
        Return listName.ToArray()

    End Function

    ''' <summary>
    ''' 创建数据库孤立用户名, 登录到指定登录用户名,如果登录用名不存在,就创建登录用户名 [已测试]
    ''' </summary>
    ''' <param name="DatabaseInIsolatedUserName">数据库内孤立用户名</param>
    ''' <param name="SqlLoginUserNmae">数据库级别登录到指定登录用户,如果登录用名不存在,就自动创建登录用户名,</param>
    ''' <param name="DataBaseName">数据库名</param>
    ''' <remarks></remarks>
    Public Sub GetDatabaseIn_Isolated_UserNameAndLoginUserNameConnection(DatabaseInIsolatedUserName As String, SqlLoginUserNmae As String, Optional ByVal DataBaseName As String = "")
        ' Blank name falls back to the default database.
        If (String.IsNullOrWhiteSpace(DataBaseName)) Then
            DataBaseName = Me.Default_DatabaseName
        End If

        ' Creates a database user bound to an existing login. No check follows; a missing login or
        ' a duplicate user name throws from ExecuteNonQuery.
        Me.ExecuteNonQuery(String.Format("use [{0}]" & vbCrLf & "CREATE USER {1}  FOR LOGIN {2}" & vbCrLf,
                                          DataBaseName.Replace("]", "]]"), QuoteName(DatabaseInIsolatedUserName), QuoteName(SqlLoginUserNmae)), False)
    End Sub

    ''' <summary>
    ''' 创建数据库内孤立用户, 如果sql服务器登录用户名不存在, 就自动设置数据库孤立用户名密码和登录用户名密码. [已测试]
    ''' </summary>
    ''' <param name="DatabaseInIsolatedUserName">数据库内孤立用户名</param>
    ''' <param name="SqlLoginPassowrd"></param>
    ''' <param name="DataBaseName">数据库名</param>
    ''' <returns>返回true创建成功, 返回false创建失败</returns>
    ''' <remarks></remarks>
    Public Function GetDatabaseIn_Isolated_UserNameAutoCreateLoginUserAndConnection(DatabaseInIsolatedUserName As String, SqlLoginPassowrd As String, Optional ByVal DataBaseName As String = "") As Boolean
        ' Blank name falls back to the default database.
        If (String.IsNullOrWhiteSpace(DataBaseName)) Then
            DataBaseName = Me.Default_DatabaseName
        End If

        ' A user WITH PASSWORD is a contained database user. The server accepts it only in a
        ' database whose containment allows it, and otherwise ExecuteNonQuery throws.
        Me.ExecuteNonQuery(String.Format("use [{0}]" & vbCrLf & "CREATE USER {1}  with Password='{2}'" & vbCrLf,
                                          DataBaseName.Replace("]", "]]"), QuoteName(DatabaseInIsolatedUserName), QuoteLiteral(SqlLoginPassowrd)), False)

        ' The result is judged by a case-insensitive search of all principals.
        For Each itemName In Me.GetDatabaseIn_Isolated_UserName(DataBaseName)
            If itemName.ToLower() = DatabaseInIsolatedUserName.ToLower() Then
                Return True
            End If
        Next
        Return False
    End Function

#End Region

#Region "*******表" '!!!Sys.tables 

    ''' <summary>
    ''' 创建表 [备案已测试][已测试]
    ''' </summary>
    ''' <param name="TableName">表名</param>
    ''' <returns>成功true,失败 false</returns>
    ''' <remarks></remarks>
    Public Function CreateTable(TableName As String) As Boolean
        ' The new table starts with one auto-incrementing primary key column, id. Other columns
        ' are added afterwards with CreateColumn.
        Dim sqlcomd = "create table " & QuoteName(TableName) & "(id int identity(1,1) primary key)"
        ' Runs on the stored connection, so the table lands in the default database; an existing
        ' table throws.
        Me.ExecuteNonQuery(sqlcomd, False)
        ' Success is confirmed through sys.tables.
        If (IsTableExists(TableName) = True) Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' 创建列 [已测试]
    ''' </summary>
    ''' <param name="TableName">列所属的表名</param>
    ''' <param name="ColumnName">列名</param>
    ''' <param name="Tem_SqlType">SqlDbType类型</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CreateColumn(TableName As String, ColumnName As String, Tem_SqlType As SqlDbType) As Boolean
        ' The SqlDbType members listed below map to fixed T-SQL type texts. Any other member
        ' leaves this empty, so the ALTER statement lacks a type, the server rejects it, and the
        ' exception propagates.
        Dim StrType As String = ""
        Select Case Tem_SqlType
            Case SqlDbType.NText
                StrType = "ntext"
            Case SqlDbType.NChar
                ' nchar has a fixed length of 10 characters.
                StrType = "nchar(10)"
            Case SqlDbType.Int
                StrType = "int"
            Case SqlDbType.Xml
                StrType = "xml"
            Case SqlDbType.Decimal
                ' decimal(18,0) stores whole numbers only, up to 18 digits.
                StrType = "decimal(18,0)"
            Case SqlDbType.Float
                StrType = "float"
            Case SqlDbType.Time
                StrType = "time(7)"
            Case SqlDbType.Char
                ' char with no length means char(1) in a column definition.
                StrType = "char"
            Case SqlDbType.Money
                StrType = "money"
            Case SqlDbType.Bit
                StrType = "bit"
            Case SqlDbType.Date
                StrType = "date"
            Case SqlDbType.DateTime
                StrType = "datetime"
            Case SqlDbType.DateTime2
                StrType = "datetime2(7)"
            Case SqlDbType.DateTimeOffset
                StrType = "datetimeoffset(7)"
        End Select


        ' For table "T", column "Age" and Int the statement is "alter table [T] add [Age] int".
        ' The new column allows NULL because no constraint is given.
        Dim sqlcomd = "alter table " & QuoteName(TableName) & " add " & QuoteName(ColumnName) & " " & StrType
        Me.ExecuteNonQuery(sqlcomd, False)
        ' Success is confirmed through syscolumns.
        If (IsColumnExists(TableName, ColumnName) = True) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' 删除数据库 [已测试]
    ''' </summary>
    ''' <param name="DataBaseName">数据库名表名</param>
    ''' <returns>成功true,失败 false</returns>
    ''' <remarks></remarks>
    Public Function DeleteDataBase(DataBaseName As String) As Boolean
        ' Runs on master because a database cannot drop itself from its own context. A database
        ' with open connections makes the drop fail with an exception.
        Dim sqlcomd = "drop database " & QuoteName(DataBaseName)
        Me.ExecuteNonQuery(sqlcomd, True)
        ' The result comes from re-checking sys.databases.
        If (DatabaseIsExists(DataBaseName) = True) Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' 删除表 [备案已测试][已测试]
    ''' </summary>
    ''' <param name="TabelName">表名</param>
    ''' <returns>成功true,失败 false</returns>
    ''' <remarks></remarks>
    Public Function DeleteTable(TabelName As String) As Boolean
        ' Runs against the default database; a missing table throws instead of returning False.
        Dim sqlcomd = "drop table " & QuoteName(TabelName)
        Me.ExecuteNonQuery(sqlcomd, False)
        ' The result comes from re-checking sys.tables.
        If (IsTableExists(TabelName) = True) Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' 删除列 [已测试]
    ''' </summary>
    ''' <param name="TableName">列所属的表名</param>
    ''' <param name="ColumnName">列名</param>
    ''' <returns>true成功,false失败</returns>
    ''' <remarks></remarks>
    Public Function DeleteColumn(TableName As String, ColumnName As String) As Boolean
        ''判断列是否有约束,要先删除约束之后才能删除列,删除约束才能正常删除列
        Dim ColumnCs As String = ExecuteScalar("select name from sys.columns where object_id=object_id('" & QuoteLiteral(TableName) & "') and name='" & QuoteLiteral(ColumnName) & "'", "", False).ToString()
        ' A missing column makes the scalar yield "", so the method returns False before any
        ' change.
        If String.IsNullOrEmpty(ColumnCs) = True Then
            Return False
        Else
            ' A nonzero default_object_id means the column has a default constraint. The server
            ' refuses to drop a column while that constraint exists.
            If IsDataExists("select object_name(default_object_id) from sys.columns where object_id=object_id('" & QuoteLiteral(TableName) & "') and name='" & QuoteLiteral(ColumnName) & "' and default_object_id<>0", False) = True Then
                ''列有约束,并且删除的列,有约束
                ''alter table tableName drop constraint 约束名
                Dim Constraintname As String = ExecuteScalar("select object_name(default_object_id) from sys.columns where object_id=object_id('" & QuoteLiteral(TableName) & "') and name='" & QuoteLiteral(ColumnName) & "'", "", False).ToString()
                ' The constraint name is bracket-quoted, because object_name returns it bare.
                Dim sqlcomd As String = "alter table " & QuoteName(TableName) & " drop constraint " & QuoteName(Constraintname)

                ' Both statements travel as one script separated by a line break.
                sqlcomd += (vbCrLf + "alter table " & QuoteName(TableName) & " drop column " & QuoteName(ColumnName))
                ' ExecuteNonQuery_Tr runs the two steps in one transaction, so the constraint is
                ' not left dropped when the column drop fails.
                If ExecuteNonQuery_Tr(sqlcomd) = False Then
                    Return False
                End If
            Else
                ''删除的列没有约束
                ''直接删除列
                Dim sqlcommand = "alter table " & QuoteName(TableName) & " drop column " & QuoteName(ColumnName)
                ' A column without a default is dropped directly; server errors such as a
                ' referencing index throw.
                If ExecuteNonQuery(sqlcommand) = 0 Then
                    Return False
                End If
            End If

            ' The result comes from the final existence check, which reads syscolumns.
            If (IsColumnExists(TableName, ColumnName) = True) Then
                Return False
            Else
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' 判断表是否存在 [备案已测试][已测试]
    ''' </summary>
    ''' <param name="TableName">表名</param>
    ''' <returns>true存在, false不存在</returns>
    ''' <remarks></remarks>
    Public Function IsTableExists(TableName As String) As Boolean

        ' Matches on the bare name in any schema, so a table "T" in any schema counts as existing.
        Dim sqlcomd = "select * from [sys].[tables] where name='" & QuoteLiteral(TableName) & "'"
        ' Using disposes the reader, which also closes its connection because of CloseConnection.
        Using reader = ExecuteReader(sqlcomd, False)
            ' HasRows is enough here; no row is read.
            If (IsNothing(reader) = False) And (reader.HasRows) Then
                Return True
            Else
                Return False
            End If
        End Using
    End Function

    ''' <summary>
    ''' 判断列是否存在 [已测试]
    ''' </summary>
    ''' <param name="TableName">表名</param>
    ''' <param name="ColumnName">列名</param>
    ''' <returns>true存在, false不存在</returns>
    ''' <remarks></remarks>
    Public Function IsColumnExists(TableName As String, ColumnName As String) As Boolean
        ' syscolumns is the compatibility view. object_id resolves the table name in the default
        ' database and the caller's default schema.
        Dim sqlcomd = "select * from syscolumns where id=object_id('" & QuoteLiteral(TableName) & "') and name='" & QuoteLiteral(ColumnName) & "'"
        ' Wrapped into an EXISTS test by IsDataExists.
        If IsDataExists(sqlcomd, False) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' 判断指定的数据值是否在表中存在,使用select语句, 内置的, [备案已测试][已测试]
    ''' </summary>
    ''' <param name="SqlSelectString">select的sql语句,可以使用完全,和也可以使用模糊</param>
    ''' <returns>true存在, false不存在</returns>
    ''' <remarks></remarks>
    Public Function IsDataExists(SqlSelectString As String, Optional IsMasterConn As Boolean = False) As Boolean
        ' The statement must be usable inside EXISTS. For example, "select * from sys.databases
        ' where name='Shop'" becomes "if exists(select * from sys.databases where name='Shop')
        ' select 1 else select 0".
        Dim sqlcomd = "if exists(" & SqlSelectString & ") select 1 else select 0"
        ' The batch returns exactly one value, 0 or 1, so the "" default is not reached on a
        ' successful run.
        Dim IsYesNo As Integer = ExecuteScalar(sqlcomd, "", IsMasterConn)
        ' Only 1 counts as existing.
        If (IsYesNo > 0) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' 获取指定表的所有的列名 [备案已测试][已测试]
    ''' </summary>
    ''' <param name="TableName">表名</param>
    ''' <returns>String数组的集合</returns>
    ''' <remarks></remarks>
    Public Function GetColumnName(TableName As String) As String()
        Dim arrstr As String() = New String() {}
        ' Lists columns through syscolumns. No ORDER BY is given, so the order is whatever the
        ' server returns.
        Dim sr = ExecuteReader("select * from syscolumns where id=object_id('" & QuoteLiteral(TableName) & "')", False)
        If IsNothing(sr) = True Then
            Return arrstr
        Else
            While sr.Read()
                ' Same grow-by-one pattern as GetAllDatabaseName: the old Count is the new last
                ' index.
                ReDim Preserve arrstr(arrstr.Count)
                arrstr(arrstr.Count - 1) = sr("name").ToString()

            End While
            ' Closing the reader also closes its connection.
            sr.Close()
            Return arrstr
        End If
    End Function

#End Region

#Region "*******附加数据库, 数据库分离和分离,添加到sql数据库服务器内"


    ''' <summary>
    ''' 数据库分离,数据库不存在也返回成功 [已测试]
    ''' </summary>
    ''' <param name="databasename">数据库名</param>
    ''' <returns>返回true分离成功</returns>
    ''' <remarks></remarks>
    Public Function Database_DatavaseSeparation(databasename As String) As Boolean
        ' Nothing to detach counts as success.
        If Me.DatabaseIsExists(databasename) = False Then
            Return True
        End If

        Dim sqlcomd As String = "use master" & vbCrLf & ""
        ' sp_detach_db takes the database name as a quoted literal. The detach fails with an
        ' exception while other sessions use the database.
        sqlcomd += "exec sp_detach_db '" + QuoteLiteral(databasename) + "'" + vbCrLf
        ' Runs on master, because a session inside the database would keep it in use.
        Me.ExecuteNonQuery(sqlcomd, True)
        ' Success means the name is gone from sys.databases. The files stay on disk for a later
        ' attach.
        If Me.DatabaseIsExists(databasename) = False Then
            Return True
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' 附加数据库, 数据库如果已经存在返回true, 如果没有文件不存在返回false附加, 如果成功附加返回true [已测试]
    ''' </summary>
    ''' <param name="databasename">数据库名</param>
    ''' <param name="MDF_fielname">.mdf 文件文件名</param>
    ''' <returns>返回true附加成功, 返回false附加失败</returns>
    ''' <remarks></remarks>
    Public Function Database_AttachDatavase(databasename As String, MDF_fielname As String) As Boolean
        Dim sqlcomd = ""
        ' Attaches from the single .mdf path. There is no existence check first, so a name already
        ' in use throws from ExecuteNonQuery.
        sqlcomd += ("create database " + QuoteName(databasename) + " on" + " (filename='" + QuoteLiteral(MDF_fielname) + "') for attach")
        Me.ExecuteNonQuery(sqlcomd, True)
        ' The generated statement is echoed to the console.
        Console.WriteLine(sqlcomd)
        If (DatabaseIsExists(databasename) = True) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' 附加数据库, 数据库如果已经存在返回true, 如果没有文件不存在返回false附加, 如果成功附加返回true [已测试]
    ''' </summary>
    ''' <param name="databasename">数据库名</param>
    ''' <param name="MDF_fielname">.mdf 文件文件名</param>
    ''' <param name="log_fielname">.log 文件文件名</param>
    ''' <returns>返回true附加成功, 返回false附加失败</returns>
    ''' <remarks></remarks>
    Public Function Database_AttachDatavaseAndLog(databasename As String, MDF_fielname As String, log_fielname As String) As Boolean

        '''FOR ATTACH 可以附加数据库
        '''FOR ATTACH_REBUILD_LOG 生成新的log文件,不使用log文件,附加数据库
        '''FPR ATTACH_SINGLE_FILE 只使用一个文件,附加数据库
        '''FOR ATTACH_REBUILD_LOG需要只读文件.
        '''这些附加选项是： REBUILD_LOG、CLEAR_LOG、REPAIR_ALLOCS、REPAIR_CHECKSUM_FLAGS、REPAIR_FAST、REPAIR_REBUILD 和 SKIP_CHECKSUM_FLAGS


        If (DatabaseIsExists(databasename) = True) Then
            Return True
        Else
            Dim sqlcomd = ""
            ' For "Shop" the text is "create database [Shop] on
            ' (filename='D:\Data\Shop.mdf'),(filename='D:\Data\Shop_log.ldf') for ATTACH", naming
            ' the data and log files explicitly.
            sqlcomd += ("create database " + QuoteName(databasename) + " on" + " (filename='" + QuoteLiteral(MDF_fielname) + "'),(filename='" + QuoteLiteral(log_fielname) + "') for ATTACH")
            Me.ExecuteNonQuery(sqlcomd, True)
            Console.WriteLine(sqlcomd)
            ' Success is confirmed through sys.databases.
            If (DatabaseIsExists(databasename) = True) Then
                Return True
            Else
                Return False
            End If

        End If
    End Function

    ''' <summary>
    ''' 备份数据库到指定文件路径 [已测试]
    ''' </summary>
    ''' <param name="databasename">数据库名</param>
    ''' <param name="filename">备份的产生的bak文件名</param>
    ''' <returns>true备份成功</returns>
    ''' <remarks></remarks>
    Public Function Database_BackeToFile(databasename As String, filename As String) As Boolean
        ' The path is written by the database server, so it is a path on that machine. Runs on
        ' master.
        Dim sqlcomd = "backup database " + QuoteName(databasename) + " to " + "disk='" + QuoteLiteral(filename) + "'"
        Me.ExecuteNonQuery(sqlcomd, True)

        ' File.Exists looks at the machine running this code, so it confirms the backup only when
        ' that machine and the server see the same path.
        If File.Exists(filename) = True Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' 还原数据库, savedir为空还原数据库,存放到默认数据库路径,否者使用指定的路径 [已测试]
    ''' </summary>
    ''' <param name="bak_filename">bak文件路径</param>
    ''' <param name="databasename">数据库名</param>
    ''' <param name="savedir">数据库文件存放路径</param>
    ''' <returns>true还原</returns>
    ''' <remarks></remarks>
    Public Function Database_Restore(bak_filename As String, databasename As String, Optional savedir As String = "") As Boolean
        Dim sqlcomd As String = ""


        Dim MDF_filename As String, log_filename As String
        ' With no target directory, the restore puts each file at the location recorded in the
        ' backup.
        If String.IsNullOrEmpty(savedir) = True Then
            sqlcomd += ("restore database " + QuoteName(databasename) + " from disk='" & QuoteLiteral(bak_filename) & "'")
        Else
            ' savedir is concatenated without a separator, so it must end in one. "D:\Data\" and
            ' "Shop" give "D:\Data\Shop.mdf" and "D:\Data\Shop_log.ldf".
            MDF_filename = savedir & databasename & ".mdf"
            log_filename = savedir & databasename & "_log.ldf"

            ' MOVE needs the logical file names stored in the backup. They are assumed to be
            ' databasename and databasename_log, which matches the names the CreateDataBase
            ' overloads give; other logical names make the server reject the restore.
            sqlcomd += ("restore database " + QuoteName(databasename) + " from disk='" & QuoteLiteral(bak_filename) & "'" &
                " with" & " move '" & QuoteLiteral(databasename) & "'" &
                " to '" & QuoteLiteral(MDF_filename) & "'," &
                "move '" & QuoteLiteral(databasename) & "_log'" &
                " to '" & QuoteLiteral(log_filename) & "'")
            Console.WriteLine(sqlcomd)
        End If
        ' Runs on master; restore errors throw from here.
        Me.ExecuteNonQuery(sqlcomd, True)
        ' Success is judged by the database appearing in sys.databases.
        If Me.DatabaseIsExists(databasename) = True Then
            Return True
        Else
            Return False
        End If
    End Function

#End Region


#Region "* 默认的本机服务器名,sql服务器默认的登录用户名, 数据库使用用户名"

    ''' <summary>
    ''' 获取SQL默认的登录用户名是 [已测试]
    ''' </summary>
    ''' <returns>默认的登录用户名是SqlServerLoginName_sa,如果没有设置Sql Server使用 Windows身份验证模式才有的用户名, 使用sql身份验证模式就没有这个登录用户名,返回空</returns>
    ''' <remarks></remarks>
    Public Function GetSqlServerCurrentLoginUserName() As String
        ' SUSER_SNAME() with no argument returns the login name of the current security context,
        ' here the login of the stored connection string.
        Return ExecuteScalar("SELECT SUSER_SNAME()", "", False)
    End Function

#End Region

End Class
End Namespace
