Namespace ASP
    Public Class login_aspx
        Inherits Global.Login

        Private Shared __initialized As Boolean
        Private Shared __stringResource As Object
        Private Shared __fileDependencies As Object

        Public Sub New()
            Me.AppRelativeVirtualPath = ""
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                Dim dependencies(1) As String
                dependencies(0) = ""
                dependencies(1) = ""
                __fileDependencies = GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
        End Sub

        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        Private Function BuildHeadMeta() As System.Web.UI.HtmlControls.HtmlMeta
            Dim meta As New System.Web.UI.HtmlControls.HtmlMeta()
            CType(meta, System.Web.UI.IAttributeAccessor).SetAttribute("", "")
            meta.Content = ""
            Return meta
        End Function

        Private Function BuildHeadTitle() As System.Web.UI.HtmlControls.HtmlTitle
            Dim title As New System.Web.UI.HtmlControls.HtmlTitle()
            Dim parser As System.Web.UI.IParserAccessor = title
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(""))
            Return title
        End Function

        Private Function BuildHeadLink() As System.Web.UI.HtmlControls.HtmlLink
            Dim link As New System.Web.UI.HtmlControls.HtmlLink()
            link.Href = ""
            CType(link, System.Web.UI.IAttributeAccessor).SetAttribute("", "")
            Return link
        End Function

        Private Function BuildHead() As System.Web.UI.HtmlControls.HtmlHead
            Dim head As New System.Web.UI.HtmlControls.HtmlHead("head")
            Dim meta As System.Web.UI.HtmlControls.HtmlMeta = BuildHeadMeta()
            Dim parser As System.Web.UI.IParserAccessor = head
            parser.AddParsedSubObject(meta)
            Dim title As System.Web.UI.HtmlControls.HtmlTitle = BuildHeadTitle()
            parser.AddParsedSubObject(title)
            Dim link As System.Web.UI.HtmlControls.HtmlLink = BuildHeadLink()
            parser.AddParsedSubObject(link)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 596, False))
            Return head
        End Function

        Private Function BuildControlCheckBox1() As System.Web.UI.WebControls.CheckBox
            Dim box As New System.Web.UI.WebControls.CheckBox()
            CheckBox1 = box
            box.ApplyStyleSheetSkin(Me)
            box.ID = "CheckBox1"
            box.CssClass = ""
            box.BorderStyle = System.Web.UI.WebControls.BorderStyle.None
            Dim width As New System.Web.UI.WebControls.Unit(0.0, System.Web.UI.WebControls.UnitType.Pixel)
            box.BorderWidth = width
            Return box
        End Function

        Private Function BuildControlButton1() As System.Web.UI.WebControls.Button
            Dim button As New System.Web.UI.WebControls.Button()
            Button1 = button
            button.ApplyStyleSheetSkin(Me)
            button.ID = "Button1"
            button.CssClass = ""
            button.Text = ""
            Return button
        End Function

        Private Function BuildControlform1() As System.Web.UI.HtmlControls.HtmlForm
            Dim form As New System.Web.UI.HtmlControls.HtmlForm()
            form1 = form
            form.ID = "form1"
            form.Method = ""
            form.Action = ""
            CType(form, System.Web.UI.IAttributeAccessor).SetAttribute("", "")
            Dim parser As System.Web.UI.IParserAccessor = form
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(596, 1411, False))
            Dim box As System.Web.UI.WebControls.CheckBox = BuildControlCheckBox1()
            parser.AddParsedSubObject(box)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(2007, 374, False))
            Dim button As System.Web.UI.WebControls.Button = BuildControlButton1()
            parser.AddParsedSubObject(button)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(""))
            Return form
        End Function

        Private Sub BuildControlTree(page As login_aspx)
            InitializeCulture()
            Dim parser As System.Web.UI.IParserAccessor = page
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(""))
            Dim head As System.Web.UI.HtmlControls.HtmlHead = BuildHead()
            parser.AddParsedSubObject(head)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(""))
            Dim form As System.Web.UI.HtmlControls.HtmlForm = BuildControlform1()
            parser.AddParsedSubObject(form)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(""))
        End Sub

        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            Me.SetStringResourcePointer(__stringResource, 0)
            BuildControlTree(Me)
            AddWrappedFileDependencies(__fileDependencies)
            Request.ValidateInput()
        End Sub

        Public Overrides Function GetTypeHashCode() As Integer
            Return -710505643
        End Function

        Public Overrides Sub ProcessRequest(requestContext As System.Web.HttpContext)
            MyBase.ProcessRequest(requestContext)
        End Sub
    End Class
End Namespace
