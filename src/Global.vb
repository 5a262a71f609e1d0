Namespace ASP
    ' The application class that ASP.NET makes from Global.asax when a web site is compiled whole.
    Public Class global_asax
        Inherits System.Web.HttpApplication
    End Class
End Namespace
