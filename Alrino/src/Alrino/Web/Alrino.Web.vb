' Reads application settings from the site's root web.config and builds database connection
' strings from them, and declares an HTTP module that attaches to the request pipeline. GetConfig
' is the single access point that the other WebConfig methods call.
Imports System.Web.UI
Imports System.Configuration
Imports System.Web.Configuration
Imports System.Web

Namespace Alrino.Web
Public Class WebConfig
    ''' <summary>
    ''' 获取config文件的所有数据库链接字符串
    ''' </summary>
    Public Shared Function GetSqlConnString() As Dictionary(Of String, String)
        ' The six key names are fixed, and GetConfig fails on a missing key, so every one of them
        ' must exist in appSettings for this method to return.
        Dim dic As New Dictionary(Of String, String)
        dic.Add("ConnectionString", GetConfig("ConnectionString"))
        dic.Add("ConnectionStringDanJi", GetConfig("ConnectionStringDanJi"))
        dic.Add("ConnectionStringDeal", GetConfig("ConnectionStringDeal"))
        dic.Add("ConnectionStringNSQ", GetConfig("ConnectionStringNSQ"))
        dic.Add("ConnectionStringQtDemo", GetConfig("ConnectionStringQtDemo"))
        dic.Add("ConnectionStringWeiXinMen", GetConfig("ConnectionStringWeiXinMen"))
        Return dic
    End Function
    ''' <summary>
    ''' 获取config文件的devexpress数据库链接字符串
    ''' </summary>
    Public Shared Function GetDevSqlConnString() As String
        ' Placeholders {0} to {3} take data source, catalog, user and password, in that order,
        ' from the main connection string.
        Dim ConnFormat As String = "" &
            "XpoProvider=MSSqlServer;" _
            & "Provider = SQLNCLI11;" _
            & "Data Source = {0}; Initial Catalog = {1};User Id= {2};Password={3};"
        ' The builder parses the main connection string; for example, "Data Source=srv;Initial
        ' Catalog=db;User ID=u;Password=p" becomes "...Data Source = srv; Initial Catalog =
        ' db;User Id= u;Password=p;". Any key that is not present comes back as an empty string.
        Dim Conn As New System.Data.SqlClient.SqlConnectionStringBuilder(GetConfig("ConnectionString"))
        Dim ConnectionString = String.Format(ConnFormat, Conn.DataSource, Conn.InitialCatalog, Conn.UserID, Conn.Password)
        Return ConnectionString
    End Function
    ''' <summary>
    ''' 获取config文件中单个配置
    ''' </summary>
    Public Shared Function GetConfig(SetName As String) As String
        Dim webconfig As System.Configuration.Configuration
        ' The configuration is opened from disk on every call; nothing is cached between calls.
        webconfig = WebConfigurationManager.OpenWebConfiguration("/")
        ' Settings(SetName) returns Nothing for an absent key, so reading Value throws
        ' NullReferenceException instead of returning an empty string.
        Return webconfig.AppSettings.Settings(SetName).Value
    End Function

End Class

Public Class UserLoginAuthenticModule
    Implements System.Web.IHttpModule
    ''' <summary>
    ''' Init runs once for each HttpApplication instance, and the two handlers then fire for every
    ''' request that instance serves, BeginRequest first.
    ''' </summary>
    Public Sub Init(ByVal context As HttpApplication) Implements IHttpModule.Init
        AddHandler context.BeginRequest, AddressOf context_BeginRequest
        AddHandler context.PreRequestHandlerExecute, AddressOf context_PreRequestHandlerExecute
    End Sub

    Private Sub context_BeginRequest(ByVal sender As Object, ByVal e As EventArgs)
        Dim application As HttpApplication = DirectCast(sender, HttpApplication)
    End Sub

    Private Sub context_PreRequestHandlerExecute(ByVal sender As Object, ByVal e As EventArgs)
        Dim application As HttpApplication = DirectCast(sender, HttpApplication)
    End Sub

    Public Sub Dispose() Implements IHttpModule.Dispose
    End Sub

End Class
End Namespace
