' Builds a content page that fills two placeholders of a master page: one with a fixed block of
' markup, the other with a query form made of two date editors, a button, a SQL data source, a
' hidden field and a read-only DevExpress grid. The constructor loads the shared string resource
' and the file dependency list into shared fields the first time any instance is created.
' FrameworkInitialize then points each instance at that resource, builds the control tree and
' attaches the dependencies. The tree builder registers two content templates whose builder
' methods run later, when the templates are instantiated. Those builders call the small
' per-control and per-style helpers that create and configure each control.
Imports System.Drawing
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace ASP
''' <summary>
''' The builders assign the fields ASPxDateEdit1, ASPxDateEdit2, Button1, SqlDataSource1,
''' HiddenField1 and ASPxGridView1, none of which is declared in this class, so they live in Look
''' and are how its code reaches the controls.
''' </summary>
Public Class look_aspx
    Inherits Global.Look

    ''' <summary>
    ''' Shared across every instance and request of this page, so the resource read and dependency
    ''' setup in the constructor happen once per application domain rather than once per request.
    ''' </summary>
    Private Shared __initialized As Boolean
    ''' <summary>
    ''' Holds whatever ReadStringResource returned; FrameworkInitialize hands it to
    ''' SetStringResourcePointer with offset 0 on every instance, and the resource-based literals
    ''' read their text out of it by offset and length.
    ''' </summary>
    Private Shared __stringResource As Object
    ''' <summary>
    ''' The wrapped dependency list built once in the constructor and re-attached to each instance
    ''' by AddWrappedFileDependencies in FrameworkInitialize.
    ''' </summary>
    Private Shared __fileDependencies As Object

    <DebuggerNonUserCode()>
    Public Sub New()
        ' Set on every construction, outside the one-time block, because the path belongs to each
        ' instance; the same key 10182 is also the first dependency, so the page's own file is
        ' among the files watched.
        Me.AppRelativeVirtualPath = LocalizedText.GetString(10182)
        If Not __initialized Then
            __stringResource = Me.ReadStringResource()
            Dim dependencies As String() = New String(3) {}
            dependencies(0) = LocalizedText.GetString(10182)
            ' Same resource string as the MasterPageFile in __BuildControlTree, so edits to the master page are
            ' tracked as a dependency of this page.
            dependencies(1) = LocalizedText.GetString(5560)
            dependencies(2) = LocalizedText.GetString(8136)
            dependencies(3) = LocalizedText.GetString(10208)
            __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            ' Set only after both shared fields are filled, so an instance that sees True finds
            ' the resource and dependencies already in place.
            __initialized = True
        End If
    End Sub

    Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
        Get
            ' Returning False turns off the name-based wiring of methods such as Page_Load, so any
            ' page event handlers in Look have to be attached explicitly, for example with
            ' Handles.
            Return False
        End Get
    End Property

    <DebuggerNonUserCode()>
    Private Sub __BuildControlContent1(ByVal __ctrl As Control)
        ' The content control is cast to IParserAccessor so that children can be added through
        ' AddParsedSubObject in markup order, which is also their render order.
        Dim parser As IParserAccessor = __ctrl
        ' Takes 1333 characters starting at offset 29569 of the page string resource. 29569 + 1333
        ' = 30902, which is where the slice in __BuildControlContent2 begins, so the two blocks are adjacent and
        ' resizing one shifts the other.
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(29569, 1333, True))
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control2(ByVal __ctrl As DevExpress.Web.EditButtonStyle)
        __ctrl.BackColor = Color.White
        __ctrl.CssClass = LocalizedText.GetString(10240)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControlASPxDateEdit1() As DevExpress.Web.ASPxDateEdit
        Dim ctrl As DevExpress.Web.ASPxDateEdit = New DevExpress.Web.ASPxDateEdit()
        ASPxDateEdit1 = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ApplyStyleSheetThemeInternal()
        ctrl.ID = LocalizedText.GetString(10282)
        ' The start box opens at midnight. The end box, ASPxDateEdit2, carries a time of day, and DateTime
        ' edit format keeps the time part in both, so a range can start or end within a day.
        ctrl.Date = New DateTime(2020, 6, 2, 0, 0, 0, 0)
        ctrl.EditFormat = DevExpress.Web.EditFormat.DateTime
        ctrl.CssClass = LocalizedText.GetString(10312)
        __BuildControl__control2(ctrl.ButtonStyle)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control3(ByVal __ctrl As DevExpress.Web.EditButtonStyle)
        __ctrl.BackColor = Color.White
        __ctrl.CssClass = LocalizedText.GetString(10240)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControlASPxDateEdit2() As DevExpress.Web.ASPxDateEdit
        Dim ctrl As DevExpress.Web.ASPxDateEdit = New DevExpress.Web.ASPxDateEdit()
        ASPxDateEdit2 = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ApplyStyleSheetThemeInternal()
        ctrl.ID = LocalizedText.GetString(10342)
        ' With the start editor at midnight, the default span between the two editors is 2 days,
        ' 16 hours, 47 minutes and 58 seconds. Both defaults are fixed values and do not follow
        ' the current day.
        ctrl.Date = New DateTime(2020, 6, 4, 16, 47, 58, 0)
        ctrl.EditFormat = DevExpress.Web.EditFormat.DateTime
        ctrl.CssClass = LocalizedText.GetString(10312)
        __BuildControl__control3(ctrl.ButtonStyle)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlButton1() As System.Web.UI.WebControls.Button
        Dim ctrl As System.Web.UI.WebControls.Button = New System.Web.UI.WebControls.Button()
        Button1 = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = LocalizedText.GetString(4690)
        ctrl.Height = New Unit(100.0R, UnitType.Percentage)
        ctrl.Font.Size = New FontUnit(New Unit(12.0R, UnitType.Pixel))
        ctrl.CssClass = LocalizedText.GetString(10372)
        ctrl.Text = LocalizedText.GetString(10428)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlSqlDataSource1() As System.Web.UI.WebControls.SqlDataSource
        Dim ctrl As System.Web.UI.WebControls.SqlDataSource = New System.Web.UI.WebControls.SqlDataSource()
        SqlDataSource1 = ctrl
        ctrl.TemplateControl = Me
        ctrl.ID = LocalizedText.GetString(10436)
        ctrl.ConnectionString = LocalizedText.GetString(10468)
        ctrl.ProviderName = LocalizedText.GetString(10612)
        ctrl.SelectCommand = LocalizedText.GetString(10658)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlHiddenField1() As System.Web.UI.WebControls.HiddenField
        Dim ctrl As System.Web.UI.WebControls.HiddenField = New System.Web.UI.WebControls.HiddenField()
        HiddenField1 = ctrl
        ctrl.TemplateControl = Me
        ctrl.ID = LocalizedText.GetString(10778)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control5(ByVal __ctrl As DevExpress.Web.GridViewExportAppearance)
        __ctrl.BackColor = Color.FromArgb(82, 101, 250)
        __ctrl.ForeColor = Color.White
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control4(ByVal __ctrl As DevExpress.Web.GridViewExportStyles)
        __BuildControl__control5(__ctrl.Header)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control7(ByVal __ctrl As DevExpress.Web.FirstButtonProperties)
        __ctrl.Text = LocalizedText.GetString(10806)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control8(ByVal __ctrl As DevExpress.Web.LastButtonProperties)
        __ctrl.Text = LocalizedText.GetString(10814)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control9(ByVal __ctrl As DevExpress.Web.NextButtonProperties)
        __ctrl.Text = LocalizedText.GetString(10822)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control10(ByVal __ctrl As DevExpress.Web.PrevButtonProperties)
        __ctrl.Text = LocalizedText.GetString(10830)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control11(ByVal __ctrl As DevExpress.Web.SummaryProperties)
        __ctrl.AllPagesText = LocalizedText.GetString(10838)
        __ctrl.Text = LocalizedText.GetString(10884)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control12(ByVal __ctrl As DevExpress.Web.PageSizeItemSettings)
        __ctrl.Caption = LocalizedText.GetString(10930)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control6(ByVal __ctrl As DevExpress.Web.ASPxGridViewPagerSettings)
        __ctrl.PageSize = 30
        __ctrl.ShowEmptyDataRows = True
        __BuildControl__control7(__ctrl.FirstPageButton)
        __BuildControl__control8(__ctrl.LastPageButton)
        __BuildControl__control9(__ctrl.NextPageButton)
        __BuildControl__control10(__ctrl.PrevPageButton)
        __BuildControl__control11(__ctrl.Summary)
        __BuildControl__control12(__ctrl.PageSizeItemSettings)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control13(ByVal __ctrl As DevExpress.Web.ASPxGridViewSettings)
        __ctrl.ColumnMaxWidth = 300
        __ctrl.GridLines = GridLines.None
        __ctrl.HorizontalScrollBarMode = DevExpress.Web.ScrollBarMode.Auto
        __ctrl.VerticalScrollableHeight = 600
        __ctrl.VerticalScrollBarMode = DevExpress.Web.ScrollBarMode.Auto
        __ctrl.ShowGroupPanel = True
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control14(ByVal __ctrl As DevExpress.Web.ASPxGridViewBehaviorSettings)
        ' Row focus is what makes the FocusedGroupRow style of __BuildControl__control21 take effect.
        __ctrl.AllowFocusedRow = True
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control15(ByVal __ctrl As DevExpress.Web.ASPxGridViewDataSecuritySettings)
        __ctrl.AllowDelete = False
        __ctrl.AllowEdit = False
        __ctrl.AllowInsert = False
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control17(ByVal __ctrl As DevExpress.Web.GridViewHeaderFilterPopupSettings)
        ' Reached through __BuildControl__control16 via SettingsPopup.HeaderFilter, giving the
        ' header filter popup a 140-pixel minimum height.
        __ctrl.MinHeight = New Unit(140.0R, UnitType.Pixel)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control16(ByVal __ctrl As DevExpress.Web.ASPxGridViewPopupControlSettings)
        __BuildControl__control17(__ctrl.HeaderFilter)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control18(ByVal __ctrl As DevExpress.Web.ASPxGridViewSearchPanelSettings)
        ' With Or, when the search text holds several words, a row matches if any one of them
        ' matches. For example, searching "alpha beta" keeps rows containing either word rather
        ' than only rows containing both.
        __ctrl.GroupOperator = DevExpress.Web.GridViewSearchPanelGroupOperator.[Or]
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control19(ByVal __ctrl As DevExpress.Web.ASPxGridViewLoadingPanelSettings)
        __ctrl.Text = LocalizedText.GetString(10940)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control20(ByVal __ctrl As DevExpress.Web.ASPxGridViewTextSettings)
        ' EmptyDataRow is the text shown when the grid has no rows to show; GroupPanel is the
        ' prompt shown in the group panel enabled in __BuildControl__control13.
        __ctrl.EmptyDataRow = LocalizedText.GetString(10974)
        __ctrl.GroupPanel = LocalizedText.GetString(10980)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control22(ByVal __ctrl As DevExpress.Web.GridViewHeaderStyle)
        __ctrl.BackColor = Color.FromArgb(82, 101, 250)
        __ctrl.HorizontalAlign = HorizontalAlign.Center
        __ctrl.ForeColor = Color.White
        __ctrl.Border.BorderWidth = New Unit(0.0R, UnitType.Pixel)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control23(ByVal __ctrl As DevExpress.Web.GridViewGroupRowStyle)
        __ctrl.BackColor = Color.FromArgb(82, 101, 250)
        __ctrl.ForeColor = Color.White
        __ctrl.CssClass = LocalizedText.GetString(11010)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control24(ByVal __ctrl As DevExpress.Web.GridViewGroupRowStyle)
        ' Only the fore colour changes, so the focused group row keeps the blue background from
        ' the GroupRow style and stands out by its orange text.
        __ctrl.ForeColor = Color.FromArgb(255, 153, 0)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control25(ByVal __ctrl As DevExpress.Web.GridViewDataRowStyle)
        __ctrl.BackColor = Color.FromArgb(82, 101, 250)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control26(ByVal __ctrl As DevExpress.Web.GridViewCellStyle)
        __ctrl.BackColor = Color.FromArgb(82, 101, 250)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control27(ByVal __ctrl As DevExpress.Web.GridViewDataRowStyle)
        __ctrl.BackColor = Color.FromArgb(82, 101, 250)
        __ctrl.ForeColor = Color.White
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control28(ByVal __ctrl As DevExpress.Web.GridViewRowStyle)
        __ctrl.BackColor = Color.FromArgb(82, 101, 250)
        __ctrl.ForeColor = Color.White
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control29(ByVal __ctrl As DevExpress.Web.GridViewCellStyle)
        __ctrl.ForeColor = Color.White
        __ctrl.HorizontalAlign = HorizontalAlign.Center
        __ctrl.BackColor = Color.FromArgb(82, 101, 250)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control30(ByVal __ctrl As DevExpress.Web.GridViewGroupFooterStyle)
        __ctrl.ForeColor = Color.White
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control31(ByVal __ctrl As DevExpress.Web.GridViewGroupPanelStyle)
        __ctrl.BackColor = Color.FromArgb(82, 101, 250)
        __ctrl.ForeColor = Color.White
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control32(ByVal __ctrl As DevExpress.Web.GridViewHeaderPanelStyle)
        __ctrl.BackColor = Color.FromArgb(82, 101, 250)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control33(ByVal __ctrl As DevExpress.Web.GridViewStyleBase)
        __ctrl.ForeColor = Color.White
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control34(ByVal __ctrl As DevExpress.Web.GridViewCommandColumnStyle)
        ' The command column text is black, unlike the white text set for cells, headers and
        ' filter rows.
        __ctrl.ForeColor = Color.Black
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control35(ByVal __ctrl As DevExpress.Web.GridViewStyleBase)
        __ctrl.Border.BorderWidth = New Unit(0.0R, UnitType.Pixel)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control36(ByVal __ctrl As DevExpress.Web.GridViewFilterCellStyle)
        __ctrl.BackColor = Color.FromArgb(82, 101, 250)
        __ctrl.ForeColor = Color.White
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control37(ByVal __ctrl As DevExpress.Web.GridViewFilterBarStyle)
        __ctrl.BackColor = Color.FromArgb(82, 101, 250)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control38(ByVal __ctrl As DevExpress.Web.MenuStyle)
        __ctrl.BackColor = Color.FromArgb(82, 101, 250)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control39(ByVal __ctrl As DevExpress.Web.MenuItemStyle)
        __ctrl.BackColor = Color.FromArgb(82, 101, 250)
        __ctrl.ForeColor = Color.White
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control40(ByVal __ctrl As DevExpress.Web.GridViewSearchPanelStyle)
        __ctrl.BackColor = Color.FromArgb(82, 101, 250)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control21(ByVal __ctrl As DevExpress.Web.GridViewStyles)
        __BuildControl__control22(__ctrl.Header)
        __BuildControl__control23(__ctrl.GroupRow)
        __BuildControl__control24(__ctrl.FocusedGroupRow)
        __BuildControl__control25(__ctrl.DetailRow)
        __BuildControl__control26(__ctrl.DetailCell)
        __BuildControl__control27(__ctrl.EmptyDataRow)
        __BuildControl__control28(__ctrl.FilterRow)
        __BuildControl__control29(__ctrl.Cell)
        __BuildControl__control30(__ctrl.GroupFooter)
        __BuildControl__control31(__ctrl.GroupPanel)
        __BuildControl__control32(__ctrl.HeaderPanel)
        __BuildControl__control33(__ctrl.AdaptiveGroupPanel)
        __BuildControl__control34(__ctrl.CommandColumn)
        __BuildControl__control35(__ctrl.FixedColumn)
        __BuildControl__control36(__ctrl.FilterCell)
        __BuildControl__control37(__ctrl.FilterBar)
        __BuildControl__control38(__ctrl.FilterRowMenu)
        __BuildControl__control39(__ctrl.FilterRowMenuItem)
        __BuildControl__control40(__ctrl.SearchPanel)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control42(ByVal __ctrl As DevExpress.Web.FilterControlTableStyle)
        __ctrl.BackColor = Color.FromArgb(82, 101, 250)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control43(ByVal __ctrl As DevExpress.Web.TabStyle)
        __ctrl.BackColor = Color.FromArgb(82, 101, 250)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control44(ByVal __ctrl As DevExpress.Web.ContentStyle)
        __ctrl.BackColor = Color.FromArgb(82, 101, 250)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control41(ByVal __ctrl As DevExpress.Web.FilterControlStyles)
        __BuildControl__control42(__ctrl.Table)
        __BuildControl__control43(__ctrl.Tab)
        __BuildControl__control44(__ctrl.TabContent)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control46(ByVal __ctrl As DevExpress.Web.PagerTextStyle)
        __ctrl.CssClass = LocalizedText.GetString(11046)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control47(ByVal __ctrl As DevExpress.Web.PagerTextStyle)
        __ctrl.CssClass = LocalizedText.GetString(11046)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control48(ByVal __ctrl As DevExpress.Web.PagerPageSizeItemStyle)
        __ctrl.CssClass = LocalizedText.GetString(11046)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control49(ByVal __ctrl As DevExpress.Web.PagerButtonStyle)
        __ctrl.CssClass = LocalizedText.GetString(11046)
        __ctrl.ForeColor = Color.White
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control50(ByVal __ctrl As DevExpress.Web.PagerButtonStyle)
        __ctrl.CssClass = LocalizedText.GetString(11046)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control51(ByVal __ctrl As DevExpress.Web.PagerStyle)
        __ctrl.CssClass = LocalizedText.GetString(11046)
        __ctrl.Font.Underline = False
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control52(ByVal __ctrl As DevExpress.Web.PagerTextStyle)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control53(ByVal __ctrl As DevExpress.Web.PagerTextStyle)
        __ctrl.CssClass = LocalizedText.GetString(11046)
        __ctrl.ForeColor = Color.White
    End Sub

    ''' <summary>
    ''' The colour and class assignments below are followed by the per-style calls after them. Those
    ''' calls run later and overwrite any value they set again. Summary gets an empty builder, so it
    ''' keeps the values set for it above.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control45(ByVal __ctrl As DevExpress.Web.GridViewPagerStyles)
        __ctrl.PageSizeItem.ForeColor = Color.White
        __ctrl.Summary.ForeColor = Color.White
        __ctrl.Pager.ForeColor = Color.White
        __ctrl.PageNumber.ForeColor = Color.White
        __ctrl.Ellipsis.ForeColor = Color.White
        __ctrl.DisabledButton.ForeColor = Color.White
        __ctrl.CurrentPageNumber.ForeColor = Color.White
        __ctrl.Button.ForeColor = Color.White
        __ctrl.Summary.CssClass = LocalizedText.GetString(11046)
        __ctrl.PageSizeItem.CssClass = LocalizedText.GetString(11046)
        __ctrl.Pager.CssClass = LocalizedText.GetString(11046)
        __ctrl.PageNumber.CssClass = LocalizedText.GetString(11046)
        __ctrl.Ellipsis.CssClass = LocalizedText.GetString(11046)
        __ctrl.DisabledButton.CssClass = LocalizedText.GetString(11046)
        __ctrl.CurrentPageNumber.CssClass = LocalizedText.GetString(11046)
        __ctrl.Button.CssClass = LocalizedText.GetString(11046)
        __BuildControl__control46(__ctrl.CurrentPageNumber)
        __BuildControl__control47(__ctrl.PageNumber)
        __BuildControl__control48(__ctrl.PageSizeItem)
        __BuildControl__control49(__ctrl.Button)
        __BuildControl__control50(__ctrl.DisabledButton)
        __BuildControl__control51(__ctrl.Pager)
        __BuildControl__control52(__ctrl.Summary)
        __BuildControl__control53(__ctrl.Ellipsis)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control54(ByVal __ctrl As DevExpress.Web.BorderWrapper)
        __ctrl.BorderStyle = System.Web.UI.WebControls.BorderStyle.None
        __ctrl.BorderWidth = New Unit(0.0R, UnitType.Pixel)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControlASPxGridView1() As DevExpress.Web.ASPxGridView
        Dim ctrl As DevExpress.Web.ASPxGridView = New DevExpress.Web.ASPxGridView()
        ASPxGridView1 = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ApplyStyleSheetThemeInternal()
        ctrl.ID = LocalizedText.GetString(11068)
        ctrl.CssClass = LocalizedText.GetString(11098)
        ctrl.Width = New Unit(100.0R, UnitType.Percentage)
        __BuildControl__control4(ctrl.StylesExport)
        __BuildControl__control6(ctrl.SettingsPager)
        __BuildControl__control13(ctrl.Settings)
        __BuildControl__control14(ctrl.SettingsBehavior)
        __BuildControl__control15(ctrl.SettingsDataSecurity)
        __BuildControl__control16(ctrl.SettingsPopup)
        __BuildControl__control18(ctrl.SettingsSearchPanel)
        __BuildControl__control19(ctrl.SettingsLoadingPanel)
        __BuildControl__control20(ctrl.SettingsText)
        __BuildControl__control21(ctrl.Styles)
        __BuildControl__control41(ctrl.StylesFilterControl)
        __BuildControl__control45(ctrl.StylesPager)
        __BuildControl__control54(ctrl.Border)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControlContent2(ByVal __ctrl As Control)
        Dim parser As IParserAccessor = __ctrl
        ' A 463-character slice starting at 30902. The False flag marks it as possibly non-ASCII,
        ' unlike the slice in __BuildControlContent1.
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(30902, 463, False))
        Dim dateEditFrom As DevExpress.Web.ASPxDateEdit = __BuildControlASPxDateEdit1()
        parser.AddParsedSubObject(dateEditFrom)
        parser.AddParsedSubObject(New LiteralControl(LocalizedText.GetString(11118)))
        Dim dateEditTo As DevExpress.Web.ASPxDateEdit = __BuildControlASPxDateEdit2()
        parser.AddParsedSubObject(dateEditTo)
        parser.AddParsedSubObject(New LiteralControl(LocalizedText.GetString(11574)))
        Dim queryButton As System.Web.UI.WebControls.Button = __BuildControlButton1()
        parser.AddParsedSubObject(queryButton)
        parser.AddParsedSubObject(New LiteralControl(LocalizedText.GetString(11836)))
        Dim dataSource As System.Web.UI.WebControls.SqlDataSource = __BuildControlSqlDataSource1()
        ' SqlDataSource is added to the tree like the other controls but renders no visible
        ' output; it is placed here so that it is part of the same content container as the grid.
        parser.AddParsedSubObject(dataSource)
        parser.AddParsedSubObject(New LiteralControl(LocalizedText.GetString(12114)))
        Dim hidden As System.Web.UI.WebControls.HiddenField = __BuildControlHiddenField1()
        parser.AddParsedSubObject(hidden)
        parser.AddParsedSubObject(New LiteralControl(LocalizedText.GetString(12138)))
        Dim grid As DevExpress.Web.ASPxGridView = __BuildControlASPxGridView1()
        parser.AddParsedSubObject(grid)
        parser.AddParsedSubObject(New LiteralControl(LocalizedText.GetString(12160)))
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControlTree(ByVal __ctrl As look_aspx)
        __ctrl.Title = ""
        __ctrl.MasterPageFile = LocalizedText.GetString(5560)
        ' Called during tree building, so any culture set by an override of InitializeCulture is
        ' in effect before the content templates create their controls.
        Me.InitializeCulture()
        ' Keys 4578 and 5828 name the master page placeholders these templates fill. The
        ' CompiledTemplateBuilder wraps the builder method, which runs only when the template is
        ' instantiated, not at this point.
        Me.AddContentTemplate(LocalizedText.GetString(4578), New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlContent1)))
        Me.AddContentTemplate(LocalizedText.GetString(5828), New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlContent2)))
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(New LiteralControl(LocalizedText.GetString(12208)))
        parser.AddParsedSubObject(New LiteralControl(LocalizedText.GetString(9256)))
    End Sub

    <DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        ' The base initialization runs first, and the resource pointer must come next, before
        ' __BuildControlTree.
        MyBase.FrameworkInitialize()
        ' The string resource pointer must be set before the control tree is built, because the
        ' resource-based literals of __BuildControlContent1 and 2 read their text as slices of that shared resource.
        Me.SetStringResourcePointer(__stringResource, 0)
        ' Dependencies are attached after the tree is built; together with the shared list they
        ' tie this page to the page file, the master page and the other two listed files.
        __BuildControlTree(Me)
        Me.AddWrappedFileDependencies(__fileDependencies)
        ' Turns on request validation for this request, so form, query and cookie values
        ' containing markup-like input raise an exception when they are read.
        Me.Request.ValidateInput()
    End Sub

    <DebuggerNonUserCode()>
    Public Overrides Function GetTypeHashCode() As Integer
        ' A fixed number that identifies this page's control hierarchy to ASP.NET, which uses it
        ' when checking posted-back view state, so pages with different hierarchies must not share
        ' it.
        Return -507400254
    End Function

    <DebuggerNonUserCode()>
    Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
        ' Passes the request straight to the base page, which runs the whole page life cycle,
        ' including FrameworkInitialize above.
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
