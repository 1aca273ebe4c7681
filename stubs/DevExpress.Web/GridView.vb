' Stand-in for the DevExpress grid, which no package registry here serves: only the members this
' project calls. DataBind reads the data source and makes one column per field; the grid renders a
' table of its visible columns, one page of rows at a time, and raises CustomColumnDisplayText for
' each cell. The settings and style classes only hold what the pages set on them.
Namespace DevExpress.Web
    Public Class ASPxGridView
        Inherits ASPxWebControl
        Implements IPostBackEventHandler

        Private Rows As New List(Of Object)
        Private Fields As PropertyDescriptorCollection

        Public Property DataSource As Object
        Public ReadOnly Property Columns As New GridViewColumnCollection
        Public ReadOnly Property SettingsPager As New ASPxGridViewPagerSettings
        Public ReadOnly Property Settings As New ASPxGridViewSettings
        Public ReadOnly Property SettingsBehavior As New ASPxGridViewBehaviorSettings
        Public ReadOnly Property SettingsDataSecurity As New ASPxGridViewDataSecuritySettings
        Public ReadOnly Property SettingsPopup As New ASPxGridViewPopupControlSettings
        Public ReadOnly Property SettingsSearchPanel As New ASPxGridViewSearchPanelSettings
        Public ReadOnly Property SettingsLoadingPanel As New ASPxGridViewLoadingPanelSettings
        Public ReadOnly Property SettingsText As New ASPxGridViewTextSettings
        Public ReadOnly Property Styles As New GridViewStyles
        Public ReadOnly Property StylesExport As New GridViewExportStyles
        Public ReadOnly Property StylesFilterControl As New FilterControlStyles
        Public ReadOnly Property StylesPager As New GridViewPagerStyles
        Public ReadOnly Property Border As New BorderWrapper

        Public Event CustomColumnDisplayText As EventHandler(Of ASPxGridViewColumnDisplayTextEventArgs)
        Public Event PageIndexChanged As EventHandler

        Public Sub New()
            MyBase.New(HtmlTextWriterTag.Table)
        End Sub

        Public Property PageIndex As Integer
            Get
                Return If(ViewState("PageIndex"), 0)
            End Get
            Set(value As Integer)
                ViewState("PageIndex") = value
            End Set
        End Property

        Public ReadOnly Property PageCount As Integer
            Get
                If SettingsPager.PageSize <= 0 Then Return 1
                Return Math.Max(1, (Rows.Count + SettingsPager.PageSize - 1) \ SettingsPager.PageSize)
            End Get
        End Property

        ''' <summary>Reads the rows of DataSource (a data source control, a list source or a list) and makes one column per field.</summary>
        Public Overrides Sub DataBind()
            Dim data As IEnumerable = Nothing
            If TypeOf DataSource Is IDataSource Then
                CType(DataSource, IDataSource).GetView("").Select(DataSourceSelectArguments.Empty, Sub(result) data = result)
            ElseIf TypeOf DataSource Is IListSource Then
                data = CType(DataSource, IListSource).GetList()
            Else
                data = TryCast(DataSource, IEnumerable)
            End If
            Rows = If(data, New Object() {}).Cast(Of Object)().ToList()
            If TypeOf data Is ITypedList Then
                Fields = CType(data, ITypedList).GetItemProperties(Nothing)
            ElseIf Rows.Count > 0 Then
                Fields = TypeDescriptor.GetProperties(Rows(0))
            Else
                Fields = PropertyDescriptorCollection.Empty
            End If
            Columns.Clear()
            For Each field As PropertyDescriptor In Fields
                Columns.Add(New GridViewDataColumn With {.FieldName = field.Name, .Caption = field.Name, .VisibleIndex = Columns.Count})
            Next
            PageIndex = Math.Min(PageIndex, PageCount - 1)
        End Sub

        Protected Overrides Sub RenderContents(writer As HtmlTextWriter)
            Dim shown = Columns.Where(Function(c) c.Visible).OrderBy(Function(c) c.VisibleIndex).ToList()
            Styles.Header.AddAttributesToRender(writer)
            writer.RenderBeginTag(HtmlTextWriterTag.Tr)
            For Each column In shown
                If Not column.Width.IsEmpty Then writer.AddStyleAttribute(HtmlTextWriterStyle.Width, column.Width.ToString())
                writer.RenderBeginTag(HtmlTextWriterTag.Th)
                writer.WriteEncodedText(column.Caption)
                writer.RenderEndTag()
            Next
            writer.RenderEndTag()
            Dim size = If(SettingsPager.PageSize <= 0, Rows.Count, SettingsPager.PageSize)
            For Each row In Rows.Skip(PageIndex * size).Take(size)
                writer.RenderBeginTag(HtmlTextWriterTag.Tr)
                For Each column In shown
                    Dim value = Fields(column.FieldName).GetValue(row)
                    If IsDBNull(value) Then value = Nothing
                    Dim e As New ASPxGridViewColumnDisplayTextEventArgs(column, value)
                    RaiseEvent CustomColumnDisplayText(Me, e)
                    column.CellStyle.AddAttributesToRender(writer)
                    writer.RenderBeginTag(HtmlTextWriterTag.Td)
                    writer.WriteEncodedText(e.DisplayText)
                    writer.RenderEndTag()
                Next
                writer.RenderEndTag()
            Next
            If Rows.Count = 0 Then RenderRow(writer, SettingsText.EmptyDataRow, shown.Count)
            If PageCount > 1 AndAlso Page IsNot Nothing Then
                writer.RenderBeginTag(HtmlTextWriterTag.Tr)
                writer.AddAttribute(HtmlTextWriterAttribute.Colspan, shown.Count.ToString())
                writer.RenderBeginTag(HtmlTextWriterTag.Td)
                For index = 0 To PageCount - 1
                    If index <> PageIndex Then writer.AddAttribute(HtmlTextWriterAttribute.Href, Page.ClientScript.GetPostBackClientHyperlink(Me, index.ToString(), True))
                    writer.RenderBeginTag(HtmlTextWriterTag.A)
                    writer.Write(index + 1)
                    writer.RenderEndTag()
                Next
                writer.RenderEndTag()
                writer.RenderEndTag()
            End If
        End Sub

        Private Sub RenderRow(writer As HtmlTextWriter, text As String, span As Integer)
            writer.RenderBeginTag(HtmlTextWriterTag.Tr)
            writer.AddAttribute(HtmlTextWriterAttribute.Colspan, Math.Max(1, span).ToString())
            writer.RenderBeginTag(HtmlTextWriterTag.Td)
            writer.WriteEncodedText(text)
            writer.RenderEndTag()
            writer.RenderEndTag()
        End Sub

        ''' <summary>A pager link posts back the page index it shows.</summary>
        Public Sub RaisePostBackEvent(eventArgument As String) Implements IPostBackEventHandler.RaisePostBackEvent
            Dim index As Integer
            If Integer.TryParse(eventArgument, index) AndAlso index >= 0 Then
                PageIndex = index
                RaiseEvent PageIndexChanged(Me, EventArgs.Empty)
            End If
        End Sub
    End Class

    Public Class GridViewDataColumn
        Public Property FieldName As String
        Public Property Caption As String
        Public Property Width As Unit
        Public Property VisibleIndex As Integer
        Public Property Visible As Boolean = True
        Public ReadOnly Property CellStyle As New GridViewCellStyle
    End Class

    Public Class GridViewColumnCollection
        Inherits ObjectModel.Collection(Of GridViewDataColumn)

        ''' <summary>The column of that field, or Nothing.</summary>
        Default Public Overloads ReadOnly Property Item(fieldName As String) As GridViewDataColumn
            Get
                Return Me.FirstOrDefault(Function(c) c.FieldName = fieldName)
            End Get
        End Property
    End Class

    Public Class ASPxGridViewColumnDisplayTextEventArgs
        Inherits EventArgs
        Public ReadOnly Property Column As GridViewDataColumn
        Public ReadOnly Property Value As Object
        Public Property DisplayText As String

        Public Sub New(column As GridViewDataColumn, value As Object)
            Me.Column = column
            Me.Value = value
            DisplayText = Convert.ToString(value)
        End Sub
    End Class

    Public Enum ScrollBarMode
        Hidden
        Visible
        Auto
    End Enum

    Public Enum GridViewSearchPanelGroupOperator
        [And]
        [Or]
    End Enum

    Public Class ButtonPropertiesBase
        Public Property Text As String
    End Class
    Public Class FirstButtonProperties : Inherits ButtonPropertiesBase : End Class
    Public Class LastButtonProperties : Inherits ButtonPropertiesBase : End Class
    Public Class NextButtonProperties : Inherits ButtonPropertiesBase : End Class
    Public Class PrevButtonProperties : Inherits ButtonPropertiesBase : End Class

    Public Class SummaryProperties
        Public Property AllPagesText As String
        Public Property Text As String
    End Class

    Public Class PageSizeItemSettings
        Public Property Caption As String
    End Class

    Public Class ASPxGridViewPagerSettings
        Public Property PageSize As Integer = 10
        Public Property ShowEmptyDataRows As Boolean
        Public ReadOnly Property FirstPageButton As New FirstButtonProperties
        Public ReadOnly Property LastPageButton As New LastButtonProperties
        Public ReadOnly Property NextPageButton As New NextButtonProperties
        Public ReadOnly Property PrevPageButton As New PrevButtonProperties
        Public ReadOnly Property Summary As New SummaryProperties
        Public ReadOnly Property PageSizeItemSettings As New PageSizeItemSettings
    End Class

    Public Class ASPxGridViewSettings
        Public Property ColumnMaxWidth As Integer
        Public Property GridLines As GridLines
        Public Property HorizontalScrollBarMode As ScrollBarMode
        Public Property VerticalScrollableHeight As Integer
        Public Property VerticalScrollBarMode As ScrollBarMode
        Public Property ShowGroupPanel As Boolean
    End Class

    Public Class ASPxGridViewBehaviorSettings
        Public Property AllowFocusedRow As Boolean
    End Class

    Public Class ASPxGridViewDataSecuritySettings
        Public Property AllowDelete As Boolean
        Public Property AllowEdit As Boolean
        Public Property AllowInsert As Boolean
    End Class

    Public Class GridViewHeaderFilterPopupSettings
        Public Property MinHeight As Unit
    End Class

    Public Class ASPxGridViewPopupControlSettings
        Public ReadOnly Property HeaderFilter As New GridViewHeaderFilterPopupSettings
    End Class

    Public Class ASPxGridViewSearchPanelSettings
        Public Property GroupOperator As GridViewSearchPanelGroupOperator
    End Class

    Public Class ASPxGridViewLoadingPanelSettings
        Public Property Text As String
    End Class

    Public Class ASPxGridViewTextSettings
        Public Property EmptyDataRow As String
        Public Property GroupPanel As String
    End Class

    Public Class GridViewExportStyles
        Public ReadOnly Property Header As New GridViewExportAppearance
    End Class

    Public Class GridViewStyles
        Public ReadOnly Property Header As New GridViewHeaderStyle
        Public ReadOnly Property GroupRow As New GridViewGroupRowStyle
        Public ReadOnly Property FocusedGroupRow As New GridViewGroupRowStyle
        Public ReadOnly Property DetailRow As New GridViewDataRowStyle
        Public ReadOnly Property DetailCell As New GridViewCellStyle
        Public ReadOnly Property EmptyDataRow As New GridViewDataRowStyle
        Public ReadOnly Property FilterRow As New GridViewRowStyle
        Public ReadOnly Property Cell As New GridViewCellStyle
        Public ReadOnly Property GroupFooter As New GridViewGroupFooterStyle
        Public ReadOnly Property GroupPanel As New GridViewGroupPanelStyle
        Public ReadOnly Property HeaderPanel As New GridViewHeaderPanelStyle
        Public ReadOnly Property AdaptiveGroupPanel As New GridViewStyleBase
        Public ReadOnly Property CommandColumn As New GridViewCommandColumnStyle
        Public ReadOnly Property FixedColumn As New GridViewStyleBase
        Public ReadOnly Property FilterCell As New GridViewFilterCellStyle
        Public ReadOnly Property FilterBar As New GridViewFilterBarStyle
        Public ReadOnly Property FilterRowMenu As New MenuStyle
        Public ReadOnly Property FilterRowMenuItem As New MenuItemStyle
        Public ReadOnly Property SearchPanel As New GridViewSearchPanelStyle
    End Class

    Public Class FilterControlStyles
        Public ReadOnly Property Table As New FilterControlTableStyle
        Public ReadOnly Property Tab As New TabStyle
        Public ReadOnly Property TabContent As New ContentStyle
    End Class

    Public Class GridViewPagerStyles
        Public ReadOnly Property PageSizeItem As New PagerPageSizeItemStyle
        Public ReadOnly Property Summary As New PagerTextStyle
        Public ReadOnly Property Pager As New PagerStyle
        Public ReadOnly Property PageNumber As New PagerTextStyle
        Public ReadOnly Property Ellipsis As New PagerTextStyle
        Public ReadOnly Property DisabledButton As New PagerButtonStyle
        Public ReadOnly Property CurrentPageNumber As New PagerTextStyle
        Public ReadOnly Property Button As New PagerButtonStyle
    End Class
End Namespace
