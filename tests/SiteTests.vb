Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports System.Xml

''' <summary>
''' The site's jobs through the running site (bash ASP/start) on 127.0.0.1:SITE_PORT of
''' ASP/site.conf (Settings.Setting); password and title from ASP/src/web.config. Each test
''' has its own cookies, so its own session.
''' </summary>
Public Class SiteTests
    Const RememberCookie As String = "44722a070b654376e6aec95f09941f8c001877028f45ae5a499ae813e95de435"
    Shared ReadOnly Site As New Uri("http://127.0.0.1:" & Setting("SITE_PORT") & "/")
    Shared ReadOnly Password As String = AppSetting("Password")
    Private ReadOnly Cookies As New CookieContainer()
    Private ReadOnly Client As New HttpClient(New HttpClientHandler With {.CookieContainer = Cookies, .AllowAutoRedirect = False}) With {.BaseAddress = Site}

    Shared Function AppSetting(key As String) As String
        Dim config As New XmlDocument()
        config.Load(Path.Combine(SiteDir, "src", "web.config"))
        Return config.SelectSingleNode("/configuration/appSettings/add[@key='" & key & "']/@value").Value
    End Function

    Function [Get](page As String) As HttpResponseMessage
        Return Client.GetAsync(page).Result
    End Function

    Shared Function Body(response As HttpResponseMessage) As String
        Return response.Content.ReadAsStringAsync().Result
    End Function

    Shared Function Location(response As HttpResponseMessage) As String
        Return response.Headers.Location?.OriginalString
    End Function

    ''' <summary>Posts the page's form back: view state and event validation from a GET, then the fields given as name, value pairs.</summary>
    Function PostBack(page As String, ParamArray fields As String()) As HttpResponseMessage
        Dim html = Body([Get](page))
        Dim form As New Dictionary(Of String, String)
        For Each name In {"__VIEWSTATE", "__EVENTVALIDATION"}
            form(name) = Regex.Match(html, "id=""" & name & """ value=""([^""]*)""").Groups(1).Value
        Next
        For i = 0 To fields.Length - 2 Step 2
            form(fields(i)) = fields(i + 1)
        Next
        Return Client.PostAsync(page, New FormUrlEncodedContent(form)).Result
    End Function

    Function Login(page As String, password As String, ParamArray more As String()) As HttpResponseMessage
        Return PostBack(page, {"Button1", "", "LoginPassword", password}.Concat(more).ToArray())
    End Function

    <Fact>
    Sub LoginGetRendersTheForm()
        Dim html = Body([Get]("login.aspx"))
        Assert.Contains("<input id=""CheckBox1"" type=""checkbox"" name=""CheckBox1"" />", html)
        Assert.Contains("<input type=""submit"" name=""Button1"" value="""" id=""Button1"" />", html)
        ' The hidden page text comes from the blank string resource.
        Assert.Contains(New String(" "c, 1411), html)
    End Sub

    <Fact>
    Sub LoginPostSaysWhatIsWrong()
        Assert.Contains("密码不能为空", Body(Login("login.aspx", "")))
        Dim wrong = Login("login.aspx", "wrong1")
        Assert.Equal(HttpStatusCode.OK, wrong.StatusCode)
        Assert.Contains("密码错误", Body(wrong))
    End Sub

    <Fact>
    Sub LoginRedirectsAndRemembers()
        Assert.Equal("/index.aspx", Location(Login("login.aspx", Password)))
        Assert.Equal("/main.aspx", Location(Login("login.aspx?url=main.aspx", Password)))
        Assert.Equal("/index.aspx", Location(Login("login.aspx?url=//elsewhere/x", Password)))
        Assert.Null(Cookies.GetCookies(Site)(RememberCookie))
        Assert.Equal("/index.aspx", Location(Login("login.aspx", Password, "CheckBox1", "on")))
        Dim remember = Cookies.GetCookies(Site)(RememberCookie)
        Assert.Equal(Password, remember.Value)
        Assert.InRange(remember.Expires, Now.AddDays(6.9), Now.AddDays(7.1))
    End Sub

    <Fact>
    Sub RememberCookieLogsIn()
        Cookies.Add(Site, New Cookie(RememberCookie, Password))
        Assert.Equal("/index.aspx", Location([Get]("login.aspx")))
        Assert.Equal(HttpStatusCode.OK, [Get]("index.aspx").StatusCode)
    End Sub

    <Fact>
    Sub MasterPageGuardsTitlesAndLogsOut()
        Assert.Equal("/login.aspx", Location([Get]("index.aspx")))
        Login("login.aspx", Password, "CheckBox1", "on")
        Dim index = [Get]("index.aspx")
        Assert.Equal(HttpStatusCode.OK, index.StatusCode)
        Assert.Matches("<title>\s*" & Regex.Escape(AppSetting("Title")) & "\s*</title>", Body(index))
        Assert.Equal("/login.aspx", Location(PostBack("index.aspx", "__EVENTTARGET", "ctl00$LinkButton1")))
        Assert.Null(Cookies.GetCookies(Site)(RememberCookie))
        Assert.Equal("/login.aspx", Location([Get]("index.aspx")))
    End Sub

    ''' <summary>Each page runs its own class; customErrors is Off, so the error page names where the hidden strings stop it.</summary>
    <Theory>
    <InlineData("main.aspx", "main.main_Load")>
    <InlineData("look.aspx", "Look.Look_Load")>
    <InlineData("systemset.aspx", "SystemSet.SystemSet_Init")>
    Sub PagesReachTheirOwnClass(page As String, method As String)
        Assert.Contains("at " & method & " ", Body([Get](page)))
    End Sub
End Class
