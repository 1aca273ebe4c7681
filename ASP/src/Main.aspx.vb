' On first load only, sets XPO's default connection string from the web configuration, then fills
' four labels with the plcMain row count, the earliest collection time up to now, and the first
' data and log file sizes; any exception writes its message to the response and blanks all four
' labels.
Imports Qt.Xpo
Imports Qt.Config
Imports Alrino.Data
Imports Alrino.Web

Public Class main
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Private Sub main_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then
            DevExpress.Xpo.XpoDefault.ConnectionString = Alrino.Web.WebConfig.GetDevSqlConnString()
            Dim fSql As New F_Sql
            Try
                Label_Count.Text = "数据库里有 " + fSql.ExecuteScalar("select count(*) from plcMain Where 1=1", "", False).ToString() + " 条数据"
                ' Ascending order with top(1) picks the oldest CollectTime not later than the
                ' server's current time, which is inlined as a text literal.
                Label_Date.Text = "数据是从  " + fSql.ExecuteScalar("select top(1) CollectTime from plcMain Where 1=1 and CollectTime<='" + Now.ToString("yyyy-MM-dd HH:mm:ss") + "' order by CollectTime ASC", "", False).ToString() + " 条数据"
                Label_DataSize.Text = "数据库大小  " + fSql.GetDatabaseFileSize(fSql.GetDatabaseAllMdfFile("")(0), "").ToString() + " Mb"
                Label_LogSize.Text = "日志文件大小  " + fSql.GetDatabaseFileSize(fSql.GetDatabaseAllogFile("")(0), "").ToString() + " Mb"
            Catch ex As Exception
                Response.Write(ex.Message)
                Label_Count.Text = ""
                Label_Date.Text = ""
                Label_DataSize.Text = ""
                Label_LogSize.Text = ""
            End Try
        End If

    End Sub

End Class
