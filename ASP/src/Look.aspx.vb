' Shows attendance records from UserCollations in a DevExpress grid, filtered by the range in two
' date editors. On the first request the load handler fills the editors with today's bounds. On
' every request it builds the query from the editors and passes it to ShowData. ShowData binds the
' grid and lays out its columns through SetColumn. CustomColumnDisplayText then rewrites the flag
' and date cells as they are rendered.
Imports DevExpress.Web
Imports System.Web.UI.WebControls

Partial Public Class Look
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Query text is rebuilt on every load, and only ShowData reads it.
    ''' </summary>
    Dim Vsql As String = ""
    Private Sub Look_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        If Me.IsPostBack = False Then
            ' Set only on the first request, so later postbacks keep whatever range the user
            ' picked.
            Me.ASPxDateEdit1.Date = New Date(Now.Year, Now.Month, Now.Day, 0, 0, 1)
            Me.ASPxDateEdit2.Date = New Date(Now.Year, Now.Month, Now.Day, 23, 59, 59)
        End If
        ' The "yyyy/M/dd " format drops the times set above, so both bounds compare against
        ' midnight of the chosen days.
        Vsql = "select * from UserCollations where Date_>=CONVERT(datetime,'" & Me.ASPxDateEdit1.Date.ToString("yyyy/M/dd ") & "') and Date_<= CONVERT(datetime,'" & Me.ASPxDateEdit2.Date.ToString("yyyy/M/dd ") & "') order by Date_ desc"
        ShowData(Vsql)
    End Sub
    ''' <summary>
    ''' An empty command leaves the data source's existing SelectCommand in place.
    ''' </summary>
    Private Sub ShowData(Optional Sqlcmd As String = "")
        Me.SqlDataSource1.ConnectionString = Alrino.Web.WebConfig.GetSqlConnString()("ConnectionString")
        If Not (String.IsNullOrWhiteSpace(Sqlcmd)) Then
            Me.SqlDataSource1.SelectCommand = Sqlcmd
            Me.SqlDataSource1.SelectCommandType = SqlDataSourceCommandType.Text
        End If
        Me.ASPxGridView1.DataSource = Me.SqlDataSource1
        Me.ASPxGridView1.DataBind()
        ' Column setup runs after DataBind because SetColumn looks each column up by its field
        ' name.
        SetColumn("Name", "公司", 300, True, 0)
        Me.ASPxGridView1.Columns("Name").CellStyle.HorizontalAlign = System.Web.UI.WebControls.HorizontalAlign.Left
        SetColumn("FlagUpDown", "上下班", 60, True, 1)
        SetColumn("Date_", "考勤日期", 100, True, 2)
        SetColumn("Time_", "时间", 80, True, 3)
        SetColumn("Name_Staff", "姓名", 60, True, 4)
        SetColumn("Post", "职位", 60, True, 5)
        SetColumn("Card_Num", "卡号", 100, True, 6)
        SetColumn("Cardiris_ID", "虹膜id", 100, False, 7)
        SetColumn("UEID", "虹膜注册序列", 100, False, 8)
        SetColumn("StaffPhoto", "照片", 300, True, 9)
        SetColumn("UE_EID", "虹膜eid", 150, True, 10)
        ' Shares index 6 with Card_Num but stays hidden.
        SetColumn("CardNum2", "考勤卡", 100, False, 6)
        SetColumn("PhotoPath", "考勤照片", 100, False, 100)
        SetColumn("kaoqinque", "el", 100, False, 100)
        SetColumn("img", "考勤照片", 100, False, 100)
        SetColumn("StaffPhoto2", "el", 100, False, 100)
        SetColumn("Examine", "el", 100, False, 100)
        SetColumn("Remark", "el", 100, False, 100)
    End Sub

    ''' <summary>
    ''' Name must match a column already in the grid, since the With block works on that column
    ''' directly.
    ''' </summary>
    Sub SetColumn(ByVal Name As String, ByVal Vtitle As String, ByVal Width As Integer, ByVal IsShow As Boolean, ByVal ShowIndex As Integer)
        With Me.ASPxGridView1.Columns(Name)
            .Caption = Vtitle
            .Width = Width
            .VisibleIndex = ShowIndex
            .Visible = IsShow
        End With
    End Sub
    Protected Sub ASPxGridView1_CustomColumnDisplayText(ByVal sender As Object, ByVal e As ASPxGridViewColumnDisplayTextEventArgs) Handles ASPxGridView1.CustomColumnDisplayText
        If e.Column.FieldName = "FlagUpDown" Then
            ' A True flag reads as on duty, and any other value reads as off duty.
            If e.Value = True Then
                e.DisplayText = "上班"
            Else
                e.DisplayText = "下班"
            End If

        End If

        If e.Column.FieldName = "Date_" Then
            ' Empty values stop here, so the date formatting below never sees them.
            If IsNothing(e.Value) OrElse String.IsNullOrWhiteSpace(e.Value.ToString) Then
                e.DisplayText = "无记录"
                Return
            Else
                e.DisplayText = CDate(e.Value).ToString("yyyy/M/dd ")
            End If
        End If

        If e.Column.FieldName = "UE_EID" Then
            ' Shows this value as a date in the same format as Date_.
            e.DisplayText = CDate(e.Value).ToString("yyyy/M/dd ")
        End If


    End Sub


    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
    End Sub

    Protected Sub ASPxGridView1_PageIndexChanged(sender As Object, e As EventArgs) Handles ASPxGridView1.PageIndexChanged


    End Sub
End Class
