Imports System.Web.HttpContext
Imports System.Web.HttpResponse

Partial Public Class Login
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState
    Private Sub Login_Load(sender As Object, e As EventArgs) Handles Me.Load


        If Not IsPostBack Then
            If Not IsNothing(Request.Cookies("44722a070b654376e6aec95f09941f8c001877028f45ae5a499ae813e95de435")) Then
                Dim IPassword As String = Request.Cookies("44722a070b654376e6aec95f09941f8c001877028f45ae5a499ae813e95de435").Value
                If Alrino.Web.WebConfig.GetConfig("Password") = IPassword Then
                    Session.Item("login") = IPassword
                    Response.Redirect("index.aspx")
                End If


            End If
        End If
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        '首先接收输入的密码
        Dim IPassword As String = Request.Form("LoginPassword")
        If String.IsNullOrWhiteSpace(IPassword) Then
            Response.Write("密码不能为空")
            Exit Sub
        End If
        '密码清洗
        IPassword = System.Text.RegularExpressions.Regex.Match(IPassword, "[A-Za-z\d]+").Value
        '判断密码是否正确
        If Alrino.Web.WebConfig.GetConfig("Password") = IPassword Then
            '是否需要生成Cookie一定7天时效
            If CheckBox1.Checked Then
                Dim LoginCookie As New System.Web.HttpCookie("44722a070b654376e6aec95f09941f8c001877028f45ae5a499ae813e95de435", IPassword)
                LoginCookie.Expires = Now.AddDays(7)
                Response.Cookies.Add(LoginCookie)
            End If
            '保存Session
            Session.Item("login") = IPassword
            '登录完成跳转到登录时候页面
            If (Request.QueryString("url") IsNot Nothing) AndAlso IsLocalUrl(Request.QueryString("url")) Then
                Dim URL As String = Request.QueryString("url").ToLower().ToString()
                Response.Redirect(URL)
            Else
                Response.Redirect("index.aspx")
            End If

        Else
            Response.Write("密码错误")
        End If

    End Sub

    Private Shared Function IsLocalUrl(url As String) As Boolean
        If String.IsNullOrWhiteSpace(url) Then Return False
        Dim trimmed As String = url.Trim()
        If trimmed.StartsWith("//") OrElse trimmed.StartsWith("\") OrElse trimmed.StartsWith("/\") Then Return False
        For Each c As Char In trimmed
            If Char.IsControl(c) Then Return False
        Next
        Dim parsed As Uri = Nothing
        Return Uri.TryCreate(trimmed, UriKind.Relative, parsed)
    End Function
End Class
