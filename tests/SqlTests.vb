Imports System.Data.SqlClient
Imports Alrino.Data

''' <summary>F_Sql's statements against the SQL Server stand-in on TEST_SQL_PORT.</summary>
Public Class SqlTests
    Private Shared ReadOnly Sql As New F_Sql("Data Source=" & SqlServer & ";Initial Catalog=master;User ID=sa;Password=test")

    ''' <summary>A new table with two rows, named for the test that uses it.</summary>
    Private Shared Sub NewTable(Name As String)
        Sql.ExecuteNonQuery("if exists(select * from [sys].[tables] where name=@name) drop table " & Name, {New SqlParameter("@name", Name)})
        Sql.ExecuteNonQuery("create table " & Name & "(Id int identity(1,1) primary key, Name nvarchar(50), Score int)")
        Sql.ExecuteNonQuery("insert into " & Name & "(Name, Score) values(N'甲', 1); insert into " & Name & "(Name, Score) values(N'乙', 2)")
    End Sub

    <Fact>
    Public Sub StatementsReadersAndScalars()
        NewTable("RunTable")
        Assert.Equal(1, Sql.ExecuteNonQuery("insert into RunTable(Name, Score) values(@name, @score)", {New SqlParameter("@name", "丙"), New SqlParameter("@score", 3)}))
        Assert.Equal(3, Sql.ExecuteScalar("select count(*) from RunTable"))
        Assert.Equal("none", Sql.ExecuteScalar("select Name from RunTable where Score = 99", "none"))
        Using Reader = Sql.ExecuteReader("select Name from RunTable order by Score")
            Assert.True(Reader.Read())
            Assert.Equal("甲", Reader("Name"))
        End Using
        Dim Table = Sql.ExecuteReader_Table("select * from RunTable where Score >= 2 order by Score")
        Assert.Equal({"乙", "丙"}, Table.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Name"))))
        Dim Both = Sql.ExecuteReader_DataSet("select top(1) * from RunTable; select top 2 * from RunTable")
        Assert.Equal({1, 2}, Both.Tables.Cast(Of DataTable).Select(Function(t) t.Rows.Count))
    End Sub

    <Fact>
    Public Sub ErrorPaths()
        Assert.Throws(Of SqlException)(Function() Sql.ExecuteReader_Table("select * from NoSuchTable"))
        Assert.Throws(Of SqlException)(Function() Sql.ExecuteNonQuery("delete from NoSuchTable"))
    End Sub

    <Fact>
    Public Sub TransactionCommitsOrRollsBack()
        NewTable("TrTable")
        Assert.True(Sql.ExecuteNonQuery_Tr("insert into TrTable(Name, Score) values('a', 10)" & vbCrLf & "update TrTable set Score = 11 where Score = 10"))
        Assert.False(Sql.ExecuteNonQuery_Tr("insert into TrTable(Name, Score) values('b', 20)" & vbCrLf & "insert into NoSuchTable values(1)"))
        Assert.Equal({1, 2, 11}, Sql.ExecuteReader_Table("select Score from TrTable order by Score").Rows.Cast(Of DataRow).Select(Function(r) CInt(r("Score"))))
    End Sub

    <Fact>
    Public Sub StoredProcedure()
        NewTable("ProcTable")
        Sql.ExecuteNonQuery("if exists(select * from sys.objects where name='AddScore') drop procedure AddScore")
        Sql.ExecuteNonQuery("create procedure AddScore @name nvarchar(50), @score int as insert into ProcTable(Name, Score) values(@name, @score)")
        Assert.Equal(1, Sql.ExecuteProcedure("AddScore", {New SqlParameter("@name", "丁"), New SqlParameter("@score", 4)}))
        Assert.Equal(4, Sql.ExecuteScalar("select Score from ProcTable where Name = N'丁'"))
    End Sub

    ''' <summary>With a pool of one connection, a call that kept its connection open would make the next one wait and fail.</summary>
    <Fact>
    Public Sub CallsGiveTheirConnectionBack()
        NewTable("pooltable")
        Sql.ExecuteNonQuery("if exists(select * from sys.objects where name='CountPool') drop procedure CountPool")
        Sql.ExecuteNonQuery("create procedure CountPool as select count(*) from pooltable")
        Dim One As New F_Sql("Data Source=" & SqlServer & ";Initial Catalog=master;User ID=sa;Password=test;Max Pool Size=1;Connect Timeout=5")
        For i = 1 To 2
            Assert.True(One.IsTableExists("pooltable"))
            Assert.Contains("master", One.GetAllDatabaseName())
            One.ExecuteProcedure("CountPool", {})
        Next
    End Sub

    <Fact>
    Public Sub InsertUpdateAndUpdateTable()
        NewTable("EditTable")
        Assert.True(Sql.Insert("EditTable", {"Name", "Score"}, {"戊", "5"}))
        Assert.False(Sql.Insert("EditTable", {"NoSuchColumn"}, {"x"}))
        Assert.True(Sql.Update("EditTable", New Dictionary(Of String, String) From {{"Score", "50"}}, "where Name = N'戊'"))
        Assert.False(Sql.Update("EditTable", New Dictionary(Of String, String) From {{"Score", "0"}}, "where Name = 'nobody'"))
        Assert.Equal(50, Sql.ExecuteScalar("select Score from EditTable where Name = N'戊'"))
        Assert.True(Sql.Update("EditTable", New Dictionary(Of String, String) From {{"Score", "7"}}))
        Assert.Equal(3, Sql.ExecuteScalar("select count(*) from EditTable where Score = 7"))
        Dim Table = Sql.ExecuteReader_Table("select * from EditTable")
        Table.Rows(0)("Score") = 8
        Table.Rows.Add(DBNull.Value, "己", 9)
        Assert.Equal(2, Sql.Update_Table_Apd("select * from EditTable", Table))
        Assert.Equal({7, 7, 8, 9}, Sql.ExecuteReader_Table("select Score from EditTable order by Score").Rows.Cast(Of DataRow).Select(Function(r) CInt(r("Score"))))
    End Sub

    <Fact>
    Public Sub ExistsLoginNameAndConnection()
        NewTable("ExistsTable")
        Assert.True(Sql.IsDataExists("select * from ExistsTable where Score = 2"))
        Assert.False(Sql.IsDataExists("select * from ExistsTable where Score = 3"))
        Dim ByParts As New F_Sql(SqlServer, "master", "sa", "pw")
        Assert.Equal("sa", ByParts.GetSqlServerCurrentLoginUserName())
        Assert.True(ByParts.SqlIsConn())
        Dim Closed As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        Closed.Start()
        Dim Port = CType(Closed.LocalEndpoint, Net.IPEndPoint).Port
        Closed.Stop()
        Assert.False(New F_Sql("127.0.0.1," & Port, "master", "sa", "pw").SqlIsConn())
    End Sub
End Class
