Imports DevExpress.Web
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Partial Public Class MasterPage
    Inherits System.Web.UI.MasterPage
    Public Shared VTitle As String = ""

    Private Sub MasterPage_Load(sender As Object, e As EventArgs) Handles Me.Load
        '利用Session判断是否登录
        If IsNothing(Session.Item("login")) Then
            Response.Redirect("login.aspx")
        End If
        '加载网站标题
        Try
            VTitle = Alrino.Web.WebConfig.GetConfig("Title")

        Catch ex As Exception

        End Try

        If BasisData.IsRegister.IsRegister = True Then
            Content1.Visible = False
            Content2.Visible = False
            Content3.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' 退出
    ''' </summary>
    Private Sub LinkButton1_Click(sender As Object, e As EventArgs) Handles LinkButton1.Click
        Session.Item("login") = Nothing
        If Not IsNothing(Response.Cookies("44722a070b654376e6aec95f09941f8c001877028f45ae5a499ae813e95de435")) Then
            Response.Cookies("44722a070b654376e6aec95f09941f8c001877028f45ae5a499ae813e95de435").Expires = Now.AddDays(-1)
        End If


        Response.Redirect("login.aspx")
    End Sub
End Class
