Imports System.Web
Imports System.Web.Mail
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports Alrino.Web, Alrino.Data
Imports DevExpress.Web


Partial Class SystemSet
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Runs before the click handler on every request, postbacks included, so the labels are
    ''' refreshed each time the page loads.
    ''' </summary>
    Private Sub SystemSet_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        ' The date pickers default to today only on the first load, so the user's chosen dates
        ' survive postbacks.
        If Not Me.IsPostBack Then
            Me.ASPxDateEdit1.Date = Now
            Me.ASPxDateEdit2.Date = Now
        End If
        Call Initial()
    End Sub

#Region "<-- 系统初始化方法 -->"

    ''' <summary>
    '''  系统初始化
    ''' </summary>
    Private Sub Initial()
        Try
            Dim db As New F_Sql()
            ' The row count of _SystemSet is shown in ASPxLabel5 and also decides which branch
            ' below fills the date labels.
            Dim fCount As Integer = db.ExecuteScalar("select count(_id) from _SystemSet", "", False)
            Me.ASPxLabel5.Text = "人员需精简至：" & fCount.ToString & " 人"                     '人员需精简的人数

            ' With no rows, both labels show today's date. Otherwise the start date comes from the
            ' row whose _state is 'true' and the end date from the row whose _state is 'false'.
            If fCount <= 0 Then
                Me.ASPxLabel1.Text = "本期淘汰起始时间：(次期按该时间执行)   " & Now.ToString("yyyy-MM-dd")
                Me.ASPxLabel2.Text = "本期淘汰截止时间：(次期按该时间执行)  " & Now.ToString("yyyy-MM-dd")
            Else
                Me.ASPxLabel1.Text = "本期淘汰起始时间：(次期按该时间执行)   " & CType(db.ExecuteScalar("select _time from _SystemSet where _state = 'true'", "", False), Date).ToString("yyyy-MM-dd")
                Me.ASPxLabel2.Text = "本期淘汰截止时间：(次期按该时间执行)  " & CType(db.ExecuteScalar("select _time from _SystemSet where _state = 'false'", "", False), Date).ToString("yyyy-MM-dd")
            End If
        Catch ex As Exception
            ' Any failure here replaces the count label's text with the exception message.
            Me.ASPxLabel5.Text = ex.Message
        End Try
    End Sub

#End Region

#Region "<-- 初使化日期 -->"

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            ' A missing Branch session value becomes an empty string. Only a session branch equal
            ' to the configured BranchDB value may continue.
            Dim fBranch As String = If(IsNothing(Me.Session("Branch")), "", Me.Session("Branch"))
            Dim BranchDB As String = WebConfig.GetConfig("BranchDB")

            '增加一个判断方法，如果不是本部都禁止操作
            If fBranch <> BranchDB Then
                Me.ASPxLabel7.Text = "对不起，您不是管理部人员，没有该权限。"
                Exit Sub
            End If

            ' Only an end date earlier than the start date is rejected, so a start and end on the
            ' same day pass.
            If Me.ASPxDateEdit2.Date < Me.ASPxDateEdit1.Date Then
                Me.ASPxLabel7.Text = "周期起始时间和截止时间设置有误。"
                Exit Sub
            End If

            Dim db As New F_Sql()
            ' Both updates go in one batch. They write the same 'true' and 'false' rows that
            ' Initial reads back.
            db.ExecuteNonQuery("update _SystemSet set _time = '" & Me.ASPxDateEdit1.Date.ToString("yyyy-MM-dd") & _
                               "' where _state='true';update _SystemSet set _time = '" & Me.ASPxDateEdit2.Date.ToString("yyyy-MM-dd") & "' where _state='false'", False)
            Me.ASPxLabel7.Text = "重新设置期初日期成功。"

            Try
                ' Any exception from this call is swallowed, so the success message stays and the
                ' refresh below still runs.
                db.ExecuteNonQuery("docmd=connectto&connstr=""" & WebConfig.GetSqlConnString.Item("Branch") & """", False)
            Catch ex As Exception
            End Try
            Call Initial()
        Catch ex As Exception
            ' Failures from the check, the update or the refresh land here and are shown in
            ' ASPxLabel7.
            Me.ASPxLabel7.Text = "设置高精期初日期失败，" & ex.Message
        End Try

    End Sub
#End Region
End Class
