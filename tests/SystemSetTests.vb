Imports System.Web
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports DevExpress.Web

''' <summary>SystemSet's Button1 in a request of the site in its folder, with session state, as the host runs it.</summary>
Public Class SystemSetTests
    ''' <summary>SystemSet as the page builder joins it: its Button1 field wires the click handler.</summary>
    Private Class SystemSetPage
        Inherits SystemSet
        Public Function Click(Query As String, SessionBranch As String) As String
            Dim Context As New HttpContext(New Hosting.SimpleWorkerRequest("systemset.aspx", Query, New StringWriter()))
            SessionStateUtility.AddHttpSessionStateToContext(Context, New HttpSessionStateContainer("test", New SessionStateItemCollection(), New HttpStaticObjectsCollection(), 20, True, HttpCookieMode.UseCookies, SessionStateMode.InProc, False))
            If SessionBranch IsNot Nothing Then Context.Session("Branch") = SessionBranch
            ' The host gives the page its request; Mono keeps that call internal.
            GetType(Page).GetMethod("SetContext", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Me, {Context})
            ASPxLabel7 = New ASPxLabel()
            ' The end date before the start date: a permitted click stops at the date check.
            ASPxDateEdit1 = New ASPxDateEdit With {.Date = Today}
            ASPxDateEdit2 = New ASPxDateEdit With {.Date = Today.AddDays(-1)}
            Button1 = New Button With {.CausesValidation = False}
            CType(Button1, IPostBackEventHandler).RaisePostBackEvent("")
            Return ASPxLabel7.Text
        End Function
    End Class

    <Fact>
    Public Sub OnlyTheHeadOfficeBranchOfTheSessionMaySetThePeriod()
        Const Denied As String = "对不起，您不是管理部人员，没有该权限。"
        Assert.Equal(Denied, New SystemSetPage().Click("", Nothing))
        Dim HeadOffice = SiteTests.AppSetting("BranchDB")
        Assert.Equal(Denied, New SystemSetPage().Click("Branch=" & HeadOffice, Nothing))
        Assert.Equal("周期起始时间和截止时间设置有误。", New SystemSetPage().Click("", HeadOffice))
    End Sub
End Class
