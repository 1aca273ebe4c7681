Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Alrino.Web.Data
Imports DevExpress.Xpo

''' <summary>PagedDataSource_ paging an XPCollection into a Repeater inside a page request.</summary>
Public Class PagedDataSourceTests
    <Fact>
    Public Sub ButtonsMoveAndClampThePageKeptInACookie()
        ' A first visit, with no page cookie yet.
        Dim Context As New HttpContext(New Hosting.SimpleWorkerRequest("list.aspx", "", New StringWriter()))
        ' The host pushes the page as the request's current handler; Mono keeps that call internal.
        GetType(HttpContext).GetMethod("PushHandler", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Context, {New Page()})
        HttpContext.Current = Context
        Try
            Dim Store As New Session()
            For Index = 1 To 25
                Dim Record As New BasisData.DownFileInfo(Store) With {.FilePath = "file" & Index}
            Next
            Dim Items As New Repeater(), Pager As New PlaceHolder()
            Dim Paged As New PagedDataSource_(New XPCollection(Store, GetType(BasisData.DownFileInfo)), Items, Pager, 10)
            Dim Find = Function(Id As String) Pager.Controls.Cast(Of Control)().First(Function(c) c.ID = Id)
            Dim Label = CType(Find("label_pageinfo"), Label)
            Dim Click = Sub(Id As String)
                            Dim Button = CType(Find(Id), LinkButton)
                            Button.CausesValidation = False
                            CType(Button, IPostBackEventHandler).RaisePostBackEvent("")
                        End Sub
            Assert.Equal({"1/3", "10", "0"}, {Label.Text, CStr(Items.Items.Count), Context.Response.Cookies("list").Value})
            Click("pageinfo_nextbutton")
            Assert.Equal("2/3", Label.Text)
            Assert.Equal("1", Context.Response.Cookies("list").Value)
            Click("pageinfo_lastbutton")
            Assert.Equal({"3/3", "5"}, {Label.Text, CStr(Items.Items.Count)})
            Click("pageinfo_nextbutton")
            Assert.Equal("3/3", Label.Text)
            Click("pageinfo_homobutton")
            Click("pageinfo_frontbutton")
            Assert.Equal({"1/3", "0"}, {Label.Text, Context.Response.Cookies("list").Value})
        Finally
            HttpContext.Current = Nothing
        End Try
    End Sub
End Class
