' Stand-in for the DevExpress ASP.NET controls, which no package registry here serves: only the
' members this project calls. The label and the date editor render plain HTML; the settings and
' style classes only hold what the pages set on them.
Namespace DevExpress.Web
    ''' <summary>The base of the controls below.</summary>
    Public Class ASPxWebControl
        Inherits WebControl

        Public Sub New()
            MyBase.New(HtmlTextWriterTag.Span)
        End Sub

        Protected Sub New(tag As HtmlTextWriterTag)
            MyBase.New(tag)
        End Sub

        ''' <summary>The skin is applied by ApplyStyleSheetSkin; there is no further theme to apply.</summary>
        Public Sub ApplyStyleSheetThemeInternal()
        End Sub
    End Class

    Public Class ASPxLabel
        Inherits ASPxWebControl

        Public Property Text As String
            Get
                Return If(CStr(ViewState("Text")), "")
            End Get
            Set(value As String)
                ViewState("Text") = value
            End Set
        End Property

        Protected Overrides Sub RenderContents(writer As HtmlTextWriter)
            writer.WriteEncodedText(Text)
        End Sub
    End Class

    Public Enum EditFormat
        [Date]
        DateTime
    End Enum

    ''' <summary>A text box holding a date; on postback Date is read back from the posted form.</summary>
    Public Class ASPxDateEdit
        Inherits ASPxWebControl
        Implements IPostBackDataHandler

        Public Property EditFormat As EditFormat = EditFormat.Date
        Public Property HorizontalAlign As HorizontalAlign
        Public ReadOnly Property CalendarProperties As New DateEditCalendarProperties
        Public ReadOnly Property ClearButton As New ClearButton
        Public ReadOnly Property ButtonStyle As New EditButtonStyle

        Public Sub New()
            MyBase.New(HtmlTextWriterTag.Input)
        End Sub

        Public Property [Date] As DateTime
            Get
                Return If(ViewState("Date"), DateTime.MinValue)
            End Get
            Set(value As DateTime)
                ViewState("Date") = value
            End Set
        End Property

        Private ReadOnly Property Format As String
            Get
                Return If(EditFormat = EditFormat.DateTime, "yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd")
            End Get
        End Property

        Protected Overrides Sub AddAttributesToRender(writer As HtmlTextWriter)
            MyBase.AddAttributesToRender(writer)
            writer.AddAttribute(HtmlTextWriterAttribute.Type, "text")
            writer.AddAttribute(HtmlTextWriterAttribute.Name, UniqueID)
            writer.AddAttribute(HtmlTextWriterAttribute.Value, [Date].ToString(Format))
            If HorizontalAlign <> HorizontalAlign.NotSet Then writer.AddStyleAttribute(HtmlTextWriterStyle.TextAlign, HorizontalAlign.ToString().ToLowerInvariant())
        End Sub

        Public Function LoadPostData(postDataKey As String, postCollection As Specialized.NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
            Dim posted As DateTime
            If Not DateTime.TryParse(postCollection(postDataKey), posted) OrElse posted = [Date] Then Return False
            [Date] = posted
            Return True
        End Function

        Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
        End Sub
    End Class

    Public Class DateEditCalendarProperties
        Public Property ClearButtonText As String
        Public Property TodayButtonText As String
        Public ReadOnly Property DayStyle As New CalendarElementStyle
        Public ReadOnly Property ButtonStyle As New EditButtonStyle
    End Class

    Public Class ClearButton
        Public Property Text As String
    End Class

    ''' <summary>A style with a border of its own, on System.Web's table cell style.</summary>
    Public Class AppearanceStyleBase
        Inherits TableItemStyle
        Public ReadOnly Property Border As New BorderWrapper
    End Class

    Public Class BorderWrapper
        Public Property BorderStyle As BorderStyle
        Public Property BorderWidth As Unit
    End Class

    Public Class EditButtonStyle : Inherits AppearanceStyleBase : End Class
    Public Class CalendarElementStyle : Inherits AppearanceStyleBase : End Class
    Public Class GridViewStyleBase : Inherits AppearanceStyleBase : End Class
    Public Class GridViewExportAppearance : Inherits AppearanceStyleBase : End Class
    Public Class GridViewHeaderStyle : Inherits GridViewStyleBase : End Class
    Public Class GridViewGroupRowStyle : Inherits GridViewStyleBase : End Class
    Public Class GridViewDataRowStyle : Inherits GridViewStyleBase : End Class
    Public Class GridViewRowStyle : Inherits GridViewStyleBase : End Class
    Public Class GridViewCellStyle : Inherits GridViewStyleBase : End Class
    Public Class GridViewGroupFooterStyle : Inherits GridViewStyleBase : End Class
    Public Class GridViewGroupPanelStyle : Inherits GridViewStyleBase : End Class
    Public Class GridViewHeaderPanelStyle : Inherits GridViewStyleBase : End Class
    Public Class GridViewCommandColumnStyle : Inherits GridViewStyleBase : End Class
    Public Class GridViewFilterCellStyle : Inherits GridViewStyleBase : End Class
    Public Class GridViewFilterBarStyle : Inherits GridViewStyleBase : End Class
    Public Class GridViewSearchPanelStyle : Inherits GridViewStyleBase : End Class
    Public Class MenuStyle : Inherits AppearanceStyleBase : End Class
    Public Class MenuItemStyle : Inherits AppearanceStyleBase : End Class
    Public Class FilterControlTableStyle : Inherits AppearanceStyleBase : End Class
    Public Class TabStyle : Inherits AppearanceStyleBase : End Class
    Public Class ContentStyle : Inherits AppearanceStyleBase : End Class
    Public Class PagerStyle : Inherits AppearanceStyleBase : End Class
    Public Class PagerTextStyle : Inherits AppearanceStyleBase : End Class
    Public Class PagerButtonStyle : Inherits AppearanceStyleBase : End Class
    Public Class PagerPageSizeItemStyle : Inherits AppearanceStyleBase : End Class
End Namespace
