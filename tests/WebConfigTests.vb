Imports System.Data.Common
Imports System.Data.SqlClient
Imports Alrino.Web

''' <summary>WebConfig reading the site's web.config, as the host runs it.</summary>
Public Class WebConfigTests
    <Fact>
    Public Sub DevSqlConnStringTakesItsFieldsFromTheMainConnectionString()
        Dim Main As New SqlConnectionStringBuilder(WebConfig.GetConfig("ConnectionString"))
        Dim Dev As New DbConnectionStringBuilder() With {.ConnectionString = WebConfig.GetDevSqlConnString()}
        Assert.Equal({"MSSqlServer", Main.DataSource, Main.InitialCatalog, Main.UserID, Main.Password},
                     {Dev("XpoProvider"), Dev("Data Source"), Dev("Initial Catalog"), Dev("User Id"), Dev("Password")})
        Assert.False(Dev.ContainsKey("Integrated Security"))
    End Sub
End Class
