' Builds the server-control tree for a page that inherits SystemSet and runs on a master page. The
' constructor loads a shared string resource and a wrapped file-dependency list, once per type.
' Each request then runs FrameworkInitialize, which attaches that resource, builds the tree and
' registers the dependencies. The tree registers two content templates, and the second lays out
' labels, two date editors and a button between literal markup. Each builder method stores its
' control in an inherited field before configuring it, so SystemSet code can reach the controls
' once the template has run.
Namespace ASP
Public Class systemset_aspx
    Inherits Global.SystemSet

    ''' <summary>
    ''' Shared by every instance of the page type. It flips to True after the first constructor has
    ''' read the resource and dependencies, so later instances skip that work.
    ''' </summary>
    Private Shared __initialized As Boolean
    ''' <summary>
    ''' Read once in the constructor. FrameworkInitialize passes it to SetStringResourcePointer so
    ''' that CreateResourceBasedLiteralControl can cut literal markup out of it.
    ''' </summary>
    Private Shared __stringResource As Object
    ''' <summary>
    ''' Wrapped form of the four paths built in the constructor. It is registered on each request in
    ''' FrameworkInitialize.
    ''' </summary>
    Private Shared __fileDependencies As Object

    <DebuggerNonUserCode()>
    Public Sub New()
        ' Set on every instance, outside the one-time guard. The same key is reused as
        ' dependencies(0), so the page's own path is one of its dependencies.
        Me.AppRelativeVirtualPath = LocalizedText.GetString(12852)
        If Not __initialized Then
            __stringResource = Me.ReadStringResource()
            ' New String(3) allocates four slots, indices 0 through 3, and all four are filled
            ' below.
            Dim dependencies As String() = New String(3) {}
            dependencies(0) = LocalizedText.GetString(12852)
            ' Same key as MasterPageFile in __BuildControlTree, so the master page file is also
            ' tracked as a dependency.
            dependencies(1) = LocalizedText.GetString(5560)
            dependencies(2) = LocalizedText.GetString(8136)
            dependencies(3) = LocalizedText.GetString(12888)
            __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            __initialized = True
        End If
    End Sub

    ''' <summary>
    ''' Returning False stops ASP.NET from binding Page_Load-style handlers by name, so handlers in
    ''' SystemSet must be hooked up some other way.
    ''' </summary>
    Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
        Get
            Return False
        End Get
    End Property

    <DebuggerNonUserCode()>
    Private Sub __BuildControlContent1(ByVal __ctrl As System.Web.UI.Control)
        ' AddParsedSubObject appends children in call order, and that order is the render order.
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        ' The literal key 12208 is also added at the page root in __BuildControlTree.
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(LocalizedText.GetString(12208)))
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControlASPxLabel5() As DevExpress.Web.ASPxLabel
        ' Every label builder follows the same order. It assigns the field, sets TemplateControl,
        ' applies skin and theme, and only then sets ID, CssClass and Text. Values set after the
        ' skin override whatever the skin supplied.
        Dim control As New DevExpress.Web.ASPxLabel()
        Me.ASPxLabel5 = control
        control.TemplateControl = Me
        control.ApplyStyleSheetSkin(Me)
        control.ApplyStyleSheetThemeInternal()
        control.ID = LocalizedText.GetString(12930)
        ' Labels 5, 1, 2, 3, 4 and 7 share CssClass key 12954, while label 6 uses 13368.
        control.CssClass = LocalizedText.GetString(12954)
        control.Text = LocalizedText.GetString(12988)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlASPxLabel1() As DevExpress.Web.ASPxLabel
        Dim control As New DevExpress.Web.ASPxLabel()
        Me.ASPxLabel1 = control
        control.TemplateControl = Me
        control.ApplyStyleSheetSkin(Me)
        control.ApplyStyleSheetThemeInternal()
        control.ID = LocalizedText.GetString(13028)
        control.CssClass = LocalizedText.GetString(12954)
        control.Text = LocalizedText.GetString(13052)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlASPxLabel2() As DevExpress.Web.ASPxLabel
        Dim control As New DevExpress.Web.ASPxLabel()
        Me.ASPxLabel2 = control
        control.TemplateControl = Me
        control.ApplyStyleSheetSkin(Me)
        control.ApplyStyleSheetThemeInternal()
        control.ID = LocalizedText.GetString(13108)
        control.CssClass = LocalizedText.GetString(12954)
        control.Text = LocalizedText.GetString(13132)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlASPxLabel3() As DevExpress.Web.ASPxLabel
        Dim control As New DevExpress.Web.ASPxLabel()
        Me.ASPxLabel3 = control
        control.TemplateControl = Me
        control.ApplyStyleSheetSkin(Me)
        control.ApplyStyleSheetThemeInternal()
        control.ID = LocalizedText.GetString(13188)
        control.CssClass = LocalizedText.GetString(12954)
        control.Text = LocalizedText.GetString(13212)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control3(ByVal __ctrl As DevExpress.Web.CalendarElementStyle)
        ' RGB(51,51,51), the same grey used for the editor text and its button style.
        __ctrl.ForeColor = System.Drawing.Color.FromArgb(51, 51, 51)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control4(ByVal __ctrl As DevExpress.Web.EditButtonStyle)
        __ctrl.ForeColor = System.Drawing.Color.Black
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control2(ByVal __ctrl As DevExpress.Web.DateEditCalendarProperties)
        ' ClearButtonText uses key 13232, the same key as the ClearButton text in
        ' __BuildControl__control5, so the calendar and the editor show the same clear label.
        __ctrl.ClearButtonText = LocalizedText.GetString(13232)
        __ctrl.TodayButtonText = LocalizedText.GetString(13240)
        ' The nested DayStyle and ButtonStyle objects are styled in place through the properties
        ' passed in, not replaced.
        Me.__BuildControl__control3(__ctrl.DayStyle)
        Me.__BuildControl__control4(__ctrl.ButtonStyle)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control5(ByVal __ctrl As DevExpress.Web.ClearButton)
        __ctrl.Text = LocalizedText.GetString(13232)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control6(ByVal __ctrl As DevExpress.Web.EditButtonStyle)
        __ctrl.ForeColor = System.Drawing.Color.FromArgb(51, 51, 51)
    End Sub

    ''' <summary>
    ''' Apart from its field and ID, this editor matches ASPxDateEdit2 except that it sets no
    ''' HorizontalAlign. The two editors share CssClass key 13248 and the same calendar and button
    ''' styling.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControlASPxDateEdit1() As DevExpress.Web.ASPxDateEdit
        Dim control As New DevExpress.Web.ASPxDateEdit()
        Me.ASPxDateEdit1 = control
        control.TemplateControl = Me
        control.ApplyStyleSheetSkin(Me)
        control.ApplyStyleSheetThemeInternal()
        control.ID = LocalizedText.GetString(10282)
        control.CssClass = LocalizedText.GetString(13248)
        control.ForeColor = System.Drawing.Color.FromArgb(51, 51, 51)
        ' The helpers get the editor's existing sub-objects and change them in place, so they must
        ' run after the editor is created.
        Me.__BuildControl__control2(control.CalendarProperties)
        Me.__BuildControl__control5(control.ClearButton)
        Me.__BuildControl__control6(control.ButtonStyle)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlASPxLabel4() As DevExpress.Web.ASPxLabel
        Dim control As New DevExpress.Web.ASPxLabel()
        Me.ASPxLabel4 = control
        control.TemplateControl = Me
        control.ApplyStyleSheetSkin(Me)
        control.ApplyStyleSheetThemeInternal()
        control.ID = LocalizedText.GetString(13300)
        control.CssClass = LocalizedText.GetString(12954)
        control.Text = LocalizedText.GetString(13324)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control8(ByVal __ctrl As DevExpress.Web.CalendarElementStyle)
        __ctrl.ForeColor = System.Drawing.Color.FromArgb(51, 51, 51)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control9(ByVal __ctrl As DevExpress.Web.EditButtonStyle)
        __ctrl.ForeColor = System.Drawing.Color.Black
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control7(ByVal __ctrl As DevExpress.Web.DateEditCalendarProperties)
        __ctrl.ClearButtonText = LocalizedText.GetString(13232)
        __ctrl.TodayButtonText = LocalizedText.GetString(13240)
        Me.__BuildControl__control8(__ctrl.DayStyle)
        Me.__BuildControl__control9(__ctrl.ButtonStyle)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control10(ByVal __ctrl As DevExpress.Web.ClearButton)
        __ctrl.Text = LocalizedText.GetString(13232)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control11(ByVal __ctrl As DevExpress.Web.EditButtonStyle)
        __ctrl.ForeColor = System.Drawing.Color.FromArgb(51, 51, 51)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControlASPxDateEdit2() As DevExpress.Web.ASPxDateEdit
        Dim control As New DevExpress.Web.ASPxDateEdit()
        Me.ASPxDateEdit2 = control
        control.TemplateControl = Me
        control.ApplyStyleSheetSkin(Me)
        control.ApplyStyleSheetThemeInternal()
        control.ID = LocalizedText.GetString(10342)
        control.CssClass = LocalizedText.GetString(13248)
        control.ForeColor = System.Drawing.Color.FromArgb(51, 51, 51)
        ' This centered alignment is the only setting that differs from ASPxDateEdit1 besides the
        ' field and ID.
        control.HorizontalAlign = System.Web.UI.WebControls.HorizontalAlign.Center
        Me.__BuildControl__control7(control.CalendarProperties)
        Me.__BuildControl__control10(control.ClearButton)
        Me.__BuildControl__control11(control.ButtonStyle)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlASPxLabel6() As DevExpress.Web.ASPxLabel
        Dim control As New DevExpress.Web.ASPxLabel()
        Me.ASPxLabel6 = control
        control.TemplateControl = Me
        control.ApplyStyleSheetSkin(Me)
        control.ApplyStyleSheetThemeInternal()
        control.ID = LocalizedText.GetString(13344)
        control.CssClass = LocalizedText.GetString(13368)
        control.Text = LocalizedText.GetString(13426)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlButton1() As System.Web.UI.WebControls.Button
        ' A standard ASP.NET button rather than a DevExpress control, so only ApplyStyleSheetSkin
        ' is called and not ApplyStyleSheetThemeInternal.
        Dim control As New System.Web.UI.WebControls.Button()
        Me.Button1 = control
        control.TemplateControl = Me
        control.ApplyStyleSheetSkin(Me)
        control.ID = LocalizedText.GetString(4690)
        control.CssClass = LocalizedText.GetString(13440)
        control.Text = LocalizedText.GetString(13504)
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlASPxLabel7() As DevExpress.Web.ASPxLabel
        Dim control As New DevExpress.Web.ASPxLabel()
        Me.ASPxLabel7 = control
        control.TemplateControl = Me
        control.ApplyStyleSheetSkin(Me)
        control.ApplyStyleSheetThemeInternal()
        control.ID = LocalizedText.GetString(13512)
        control.CssClass = LocalizedText.GetString(12954)
        ' The only label whose Text does not come from LocalizedText.
        control.Text = ""
        Return control
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControlContent2(ByVal __ctrl As System.Web.UI.Control)
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        ' Arguments are offset, length and ASCII-only flag into the string resource. The three
        ' resource slices are contiguous: 31365+504=31869, 31869+525=32394, and that one ends at
        ' 32394+463=32857.
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(31365, 504, False))
        ' Each builder returns the control and also sets its field, so the SystemSet fields are
        ' filled only once this template has run.
        Dim label5 As DevExpress.Web.ASPxLabel = Me.__BuildControlASPxLabel5()
        parser.AddParsedSubObject(label5)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(LocalizedText.GetString(13536)))
        Dim label1 As DevExpress.Web.ASPxLabel = Me.__BuildControlASPxLabel1()
        parser.AddParsedSubObject(label1)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(LocalizedText.GetString(13720)))
        Dim label2 As DevExpress.Web.ASPxLabel = Me.__BuildControlASPxLabel2()
        parser.AddParsedSubObject(label2)
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(31869, 525, False))
        Dim label3 As DevExpress.Web.ASPxLabel = Me.__BuildControlASPxLabel3()
        parser.AddParsedSubObject(label3)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(LocalizedText.GetString(13888)))
        Dim dateEdit1 As DevExpress.Web.ASPxDateEdit = Me.__BuildControlASPxDateEdit1()
        parser.AddParsedSubObject(dateEdit1)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(LocalizedText.GetString(14106)))
        Dim label4 As DevExpress.Web.ASPxLabel = Me.__BuildControlASPxLabel4()
        parser.AddParsedSubObject(label4)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(LocalizedText.GetString(13888)))
        Dim dateEdit2 As DevExpress.Web.ASPxDateEdit = Me.__BuildControlASPxDateEdit2()
        parser.AddParsedSubObject(dateEdit2)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(LocalizedText.GetString(14332)))
        Dim label6 As DevExpress.Web.ASPxLabel = Me.__BuildControlASPxLabel6()
        parser.AddParsedSubObject(label6)
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(32394, 463, False))
        Dim selectButton As System.Web.UI.WebControls.Button = Me.__BuildControlButton1()
        parser.AddParsedSubObject(selectButton)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(LocalizedText.GetString(14560)))
        Dim label7 As DevExpress.Web.ASPxLabel = Me.__BuildControlASPxLabel7()
        parser.AddParsedSubObject(label7)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(LocalizedText.GetString(15016)))
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControlTree(ByVal __ctrl As systemset_aspx)
        ' Title and MasterPageFile are set here during FrameworkInitialize, before the master page
        ' is applied later in the page lifecycle.
        __ctrl.Title = ""
        __ctrl.MasterPageFile = LocalizedText.GetString(5560)
        ' Culture is initialized before any content template is registered.
        Me.InitializeCulture()
        ' Only registers builders keyed by placeholder ID. __BuildControlContent1 and
        ' __BuildControlContent2 run later, when the master page instantiates the matching
        ' placeholders.
        Me.AddContentTemplate(LocalizedText.GetString(4578), New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf Me.__BuildControlContent1)))
        Me.AddContentTemplate(LocalizedText.GetString(5828), New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf Me.__BuildControlContent2)))
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(LocalizedText.GetString(12208)))
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(LocalizedText.GetString(9256)))
    End Sub

    <DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        ' The order matters. The resource pointer must be set before any
        ' CreateResourceBasedLiteralControl call, the tree needs the base initialization, and
        ' dependencies and validation are attached afterwards.
        MyBase.FrameworkInitialize()
        Me.SetStringResourcePointer(__stringResource, 0)
        Me.__BuildControlTree(Me)
        Me.AddWrappedFileDependencies(__fileDependencies)
        ' Makes the request's form, query string and cookie collections validated when they are
        ' read, so flagged input raises HttpRequestValidationException at that point.
        Me.Request.ValidateInput()
    End Sub

    <DebuggerNonUserCode()>
    Public Overrides Function GetTypeHashCode() As Integer
        Return 482340337
    End Function

    <DebuggerNonUserCode()>
    Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
        MyBase.ProcessRequest(context)
    End Sub

End Class
End Namespace
