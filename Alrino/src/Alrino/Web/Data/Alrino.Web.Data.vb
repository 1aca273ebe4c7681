' Pages an XPO collection into a Repeater and builds first, previous, next and last links plus a
' "current/total" label inside a host control. The zero-based page index is kept in a cookie named
' after the page path, so it survives postbacks and later visits. The constructor must run on
' every request, early enough that the dynamically added buttons exist before postback events are
' raised. A click changes the stored index, and datahandle then clamps it and rebinds the
' Repeater.
Imports System.Web
Imports DevExpress.Xpo
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.SessionState
Imports System.Web.Configuration

Namespace Alrino.Web.Data
Public Class PagedDataSource_
    Private VPageDataSource As XPPageSelector
    Private Vlabe_pageinfo As Label
    Private Vrepeater As Repeater
    Private _mastercontrol As Control
    Private session As SessionState.HttpSessionState
    Private button_class As String
    Private VSavePagerInfoCookName As String
    Private VDataSource As New SqlDataSource()

    Sub New(DevXpCollection As XPCollection, repeater As Repeater, PageControl As Control, Optional pagesize As Integer = 10, Optional linkbutton_class As String = "")
        ' For example, "/admin/list.aspx" gives the cookie name "adminlist"; pages whose paths
        ' collapse to the same text share one index.
        VSavePagerInfoCookName = HttpContext.Current.Request.FilePath.Replace("/", "").Replace(".aspx", "")
        VPageDataSource = New XPPageSelector()
        VPageDataSource.Collection = DevXpCollection
        VPageDataSource.PageSize = pagesize
        _mastercontrol = PageControl
        Vrepeater = repeater
        button_class = linkbutton_class
        Initial()
        ' On the first request the stored index is applied and the data is bound. On a postback,
        ' binding waits for a pager click, so a postback with no such click binds nothing here.
        If CType(HttpContext.Current.CurrentHandler, Page).IsPostBack = False Then
            VPageDataSource.CurrentPage = PageCount
            datahandle()
        End If
    End Sub

    ''' <summary>
    ''' Does nothing without a host control; because the control IDs are fixed, only one pager fits
    ''' in a naming container.
    ''' </summary>
    Private Sub Initial()
        If Not IsNothing(_mastercontrol) Then
            Vlabe_pageinfo = New Label
            With Vlabe_pageinfo
                .ID = "label_pageinfo"
                .Text = "0/0"
                .CssClass = button_class
            End With
            _mastercontrol.Controls.Add(Vlabe_pageinfo)

            Dim vButton As LinkButton
            vButton = New LinkButton
            With vButton
                .ID = "pageinfo_homobutton"
                .Text = "首页"
                .CssClass = button_class
                AddHandler .Click, AddressOf button_click
            End With
            _mastercontrol.Controls.Add(vButton)

            vButton = New LinkButton
            With vButton
                .ID = "pageinfo_frontbutton"
                .Text = "前页"
                .CssClass = button_class
                AddHandler .Click, AddressOf button_click
            End With
            _mastercontrol.Controls.Add(vButton)

            vButton = New LinkButton
            With vButton
                .ID = "pageinfo_nextbutton"
                .Text = "后页"
                .CssClass = button_class
                AddHandler .Click, AddressOf button_click
            End With
            _mastercontrol.Controls.Add(vButton)

            vButton = New LinkButton
            With vButton
                .ID = "pageinfo_lastbutton"
                .Text = "末页"
                .CssClass = button_class
                AddHandler .Click, AddressOf button_click
            End With
            _mastercontrol.Controls.Add(vButton)

        End If
    End Sub

    ''' <summary>
    ''' The cookie index moves without bounds checks and datahandle clamps it afterwards; for
    ''' example, Previous on page 0 stores -1, which then becomes 0.
    ''' </summary>
    Private Sub button_click(sender As Object, e As EventArgs)
        Dim _click As LinkButton = sender
        Select Case _click.ID
            Case "pageinfo_homobutton"
                PageCount = 0
            Case "pageinfo_frontbutton"
                PageCount -= 1
            Case "pageinfo_nextbutton"
                PageCount += 1
            Case "pageinfo_lastbutton"
                PageCount = VPageDataSource.PageCount - 1
        End Select
        datahandle()
    End Sub
    Property PageCount As Integer
        Get
            ' When there is no cookie yet, a "0" cookie goes on the response and is copied into
            ' the request collection, so later reads in the same request find it.
            If IsNothing(HttpContext.Current.Request.Cookies(VSavePagerInfoCookName)) Then
                HttpContext.Current.Response.Cookies(VSavePagerInfoCookName).Value = "0"
                HttpContext.Current.Request.Cookies.Set(HttpContext.Current.Response.Cookies(VSavePagerInfoCookName))
                Return 0
            Else
                ' The string value converts implicitly to Integer, so a non-numeric cookie value
                ' throws InvalidCastException.
                Return HttpContext.Current.Request.Cookies(VSavePagerInfoCookName).Value
            End If
        End Get
        Set(value As Integer)
            ' Both collections are written so that a later read in this request sees the new value
            ' instead of the one the browser sent.
            HttpContext.Current.Response.Cookies(VSavePagerInfoCookName).Value = value
            HttpContext.Current.Request.Cookies(VSavePagerInfoCookName).Value = value
        End Set
    End Property

    Private Sub datahandle()
        If Not IsNothing(_mastercontrol) Then
            ' Clamps the index to the range 0 to the selector's PageCount - 1 and rewrites the
            ' cookie to match: with 5 pages, a stored 7 becomes 4 and -2 becomes 0. With 0 pages,
            ' the first branch wins and index 0 is used.
            If PageCount <= 0 Then
                VPageDataSource.CurrentPage = 0
                PageCount = 0
            ElseIf PageCount >= VPageDataSource.PageCount - 1 Then
                VPageDataSource.CurrentPage = VPageDataSource.PageCount - 1
                PageCount = VPageDataSource.PageCount - 1
            Else
                VPageDataSource.CurrentPage = PageCount
            End If

            Vrepeater.DataSource = VPageDataSource
            Vrepeater.DataBind()
            ' Shows the page number counting from one; for example, index 2 of 5 pages reads
            ' "3/5".
            Vlabe_pageinfo.Text = (VPageDataSource.CurrentPage + 1).ToString() & "/" & VPageDataSource.PageCount().ToString
        Else
            ' Without a host control there are no links and no label, so only the first page is
            ' ever shown.
            VPageDataSource.CurrentPage = 0
            Vrepeater.DataSource = VPageDataSource
            Vrepeater.DataBind()
        End If

    End Sub
End Class
End Namespace
