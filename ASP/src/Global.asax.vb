Namespace ASP
''' <summary>
''' The site's HttpApplication.
''' </summary>
Public Class global_asax
    Inherits System.Web.HttpApplication
End Class
End Namespace
