Imports Alrino.Data

''' <summary>F_Sql's administration calls round-tripping through the SQL Server stand-in's catalog.</summary>
Public Class SqlCatalogTests
    Implements IDisposable

    Private Shared ReadOnly Sql As New F_Sql(SqlServer, "master", "sa", "test")
    ''' <summary>F_Sql joins folder and file with "\": on Linux the files land beside this folder.</summary>
    Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "security-sql-" & Guid.NewGuid().ToString("N"), "db")

    Public Sub New()
        Directory.CreateDirectory(Folder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Path.GetDirectoryName(Folder), True)
    End Sub

    ''' <summary>A new database name for each test run, so none is left from an earlier one.</summary>
    Private Shared Function NewName(Prefix As String) As String
        Return Prefix & Guid.NewGuid().ToString("N").Substring(0, 8)
    End Function

    <Fact>
    Public Sub DatabaseFiles()
        Dim Db = NewName("files")
        Assert.True(Sql.CreateDataBase(Db, Folder, 5, 50, 2))
        Assert.Equal(2, Sql.GetDatabaseFileAll(Db).Rows.Count)
        Assert.Equal(2, Sql.GetDatabaseAllFile(Db).Length)
        Dim Mdf = Sql.GetDatabaseAllMdfFile(Db).Single()
        Dim Log = Sql.GetDatabaseAllogFile(Db).Single()
        Assert.EndsWith(Db & ".mdf", Mdf)
        Assert.EndsWith(Db & "_log.ldf", Log)
        Assert.Equal(5, Sql.GetDatabaseFileSize(Log, Db))
        Assert.Equal(-2, Sql.GetDatabaseFileSize("no such file", Db))
        Assert.True(Sql.SetDatabaseFileMaxFileSize(Log, 80, Db))
        Assert.Equal({50, 80}, {Sql.GetDatabaseFileMaxSize(Mdf, Db), Sql.GetDatabaseFileMaxSize(Log, Db)})
        Assert.True(Sql.SetDatabaseFileMaxFileSize(Mdf, -1, Db))
        Assert.Equal(-1, Sql.GetDatabaseFileMaxSize(Mdf, Db))
        Assert.True(Sql.SetDatabaseFileGrowthSize(Log, 4, Db))
        Assert.Equal({2, 4}, {Sql.GetDatabaseFileGrowthSize(Mdf, Db), Sql.GetDatabaseFileGrowthSize(Log, Db)})
        Assert.Equal(0, Sql.GetDatabaseFileGrowthSize_IsPhysical(Log, Db))
        Assert.True(Sql.SetDatabaseFileMdfAndLogFileMaxSize(60, 90, Db))
        Assert.Equal({60, 90}, {Sql.GetDatabaseFileMaxSize(Mdf, Db), Sql.GetDatabaseFileMaxSize(Log, Db)})
        Assert.True(Sql.SetDatabaseFileMdfAndLogFileGrowthSize(0, 3, 0, 6, Db))
        Assert.Equal({3, 6}, {Sql.GetDatabaseFileGrowthSize(Mdf, Db), Sql.GetDatabaseFileGrowthSize(Log, Db)})
        Assert.Throws(Of ArgumentException)(Function() Sql.GetDatabaseFileGrowthSize_IsPhysical("no such file", Db))
        Assert.True(Sql.DeleteDataBase(Db))
    End Sub

    <Fact>
    Public Sub CreateOwnAndDeleteDatabases()
        Dim Names = {NewName("plain"), NewName("folder"), NewName("sized"), NewName("owned")}
        Assert.False(Sql.DatabaseIsExists(Names(0)))
        Assert.True(Sql.CreateDataBase(Names(0)))
        Assert.Contains(Names(0), Sql.GetDataBaseOwnerUserAllDataBaseName())
        Assert.True(Sql.CreateDataBase(Names(1), Folder))
        Assert.True(Sql.CreateDataBase(Names(2), Folder, 3, 30, 1, 2, 20, 1))
        Assert.Equal({30, 2}, {Sql.GetDatabaseFileMaxSize(Sql.GetDatabaseAllMdfFile(Names(2))(0), Names(2)), Sql.GetDatabaseFileSize(Sql.GetDatabaseAllogFile(Names(2))(0), Names(2))})
        Dim Owner = NewName("owner")
        Assert.True(Sql.CreateDataBase(Names(3), Folder, 3, 30, 1, 2, 20, 1, Owner, "pw"))
        Assert.Equal(Owner, Sql.GetDataBaseOwnerUserName(Names(3)))
        Assert.Equal({Names(3)}, Sql.GetDataBaseOwnerUserAllDataBaseName(Owner))
        Assert.True(Sql.SetDataBaseOwnerUserName("sa", Names(3)))
        Assert.Empty(Sql.GetDataBaseOwnerUserAllDataBaseName(Owner))
        Assert.Subset(New HashSet(Of String)(Sql.GetAllDatabaseName()), New HashSet(Of String)(Names.Concat({"master"})))
        For Each Name In Names
            Assert.True(Sql.DeleteDataBase(Name))
        Next
        Assert.False(Sql.DatabaseIsExists(Names(0)))
    End Sub

    <Fact>
    Public Sub Logins()
        Dim Login = NewName("login")
        Assert.False(Sql.GetLoginUserIsExist(Login))
        Assert.True(Sql.CreateLoginUser(Login, "first", "master"))
        Assert.True(Sql.GetLoginUserIsExist(Login))
        Assert.Contains(Login, Sql.GetServerAllLoginUserName())
        Assert.Equal("master", Sql.GetServerAllLoginUser().Rows.Cast(Of DataRow).Single(Function(r) r("name") = Login)("数据库名"))
        Sql.SetLoginUserPassword(Login, "second")
        Assert.True(New F_Sql(SqlServer, "master", Login, "second").SqlIsConn())
        Assert.False(New F_Sql(SqlServer, "master", Login, "first").SqlIsConn())
        Assert.True(Sql.DeleteLoginUser(Login))
        Assert.False(Sql.GetLoginUserIsExist(Login))
    End Sub

    <Fact>
    Public Sub DatabaseUsers()
        Dim Db = NewName("users")
        Dim Logins = {NewName("a"), NewName("b"), NewName("c")}
        Assert.True(Sql.CreateDataBase(Db))
        For Each Login In Logins
            Assert.True(Sql.CreateLoginUser(Login, "pw", Db))
        Next
        Assert.True(Sql.LoginUserNameCreateDataBaseInUser(Logins(0), Logins(0) & "user", Db))
        Assert.True(Sql.CreateDatabaseInUserNoLoginAllow(Logins(1), Db))
        Assert.Subset(New HashSet(Of String)(Sql.GetDatabaseInUserName(Db)), New HashSet(Of String) From {Logins(0) & "user", Logins(1)})
        Sql.GetDatabaseIn_Isolated_UserNameAndLoginUserNameConnection(Logins(2) & "user", Logins(2), Db)
        Assert.Contains(Logins(2) & "user", Sql.GetDatabaseIn_Isolated_UserName(Db))
        Assert.True(Sql.GetDatabaseIn_Isolated_UserNameAutoCreateLoginUserAndConnection(Logins(2) & "Contained", "pw", Db))
        Assert.True(Sql.DeleteDataBase(Db))
    End Sub

    <Fact>
    Public Sub TablesAndColumns()
        Dim Table = NewName("t")
        Assert.False(Sql.IsTableExists(Table))
        Assert.True(Sql.CreateTable(Table))
        Assert.True(Sql.CreateColumn(Table, "Amount", SqlDbType.Decimal))
        Assert.True(Sql.IsColumnExists(Table, "Amount"))
        Assert.Equal({"id", "Amount"}, Sql.GetColumnName(Table))
        Assert.True(Sql.DeleteColumn(Table, "Amount"))
        Assert.Equal({"id"}, Sql.GetColumnName(Table))
        Assert.False(Sql.DeleteColumn(Table, "Amount"))
        Assert.True(Sql.DeleteTable(Table))
        Assert.False(Sql.IsTableExists(Table))
        Sql.ExecuteNonQuery("create table " & Table & "(Code int constraint DF_" & Table & " default 1, Amount int)")
        Assert.True(Sql.DeleteColumn(Table, "Code"))
        Assert.Equal({"Amount"}, Sql.GetColumnName(Table))
        Assert.True(Sql.DeleteTable(Table))
    End Sub

    <Fact>
    Public Sub DetachAndAttach()
        Dim Db = NewName("moved")
        Assert.True(Sql.CreateDataBase(Db, Folder))
        Dim Mdf = Sql.GetDatabaseAllMdfFile(Db)(0), Log = Sql.GetDatabaseAllogFile(Db)(0)
        Dim InDb As New F_Sql(SqlServer, Db, "sa", "test")
        InDb.ExecuteNonQuery("create table Kept(Name nvarchar(20)); insert into Kept values(N'留')")
        Assert.True(Sql.Database_DatavaseSeparation(Db))
        Assert.False(Sql.DatabaseIsExists(Db))
        Assert.True(Sql.Database_AttachDatavase(Db, Mdf))
        Assert.Equal("留", InDb.ExecuteScalar("select Name from Kept"))
        Assert.True(Sql.Database_DatavaseSeparation(Db))
        Assert.True(Sql.Database_AttachDatavaseAndLog(Db, Mdf, Log))
        Assert.Equal({Mdf, Log}, Sql.GetDatabaseAllFile(Db))
        Assert.True(Sql.DeleteDataBase(Db))
    End Sub

    <Fact>
    Public Sub BackupAndRestore()
        Dim Db = NewName("saved")
        Dim Backup = Path.Combine(Path.GetDirectoryName(Folder), Db & ".bak")
        Assert.True(Sql.CreateDataBase(Db, Folder))
        Dim InDb As New F_Sql(SqlServer, Db, "sa", "test")
        InDb.ExecuteNonQuery("create table Kept(Name nvarchar(20)); insert into Kept values(N'留')")
        Assert.True(Sql.Database_BackeToFile(Db, Backup))
        Assert.True(Sql.DeleteDataBase(Db))
        Assert.True(Sql.Database_Restore(Backup, Db))
        Assert.Equal("留", InDb.ExecuteScalar("select Name from Kept"))
        Assert.True(Sql.DeleteDataBase(Db))
        Assert.True(Sql.Database_Restore(Backup, Db, Path.GetDirectoryName(Folder) & "/"))
        Assert.StartsWith(Path.GetDirectoryName(Folder), Sql.GetDatabaseAllMdfFile(Db)(0))
        Assert.True(Sql.DeleteDataBase(Db))
    End Sub
End Class
