' Stand-in for the role store behind the sign-in service, which cannot be had here: after
' authentication it gives the signed-in user the roles that web.config's appSettings list for that
' user name as "Roles.<name>" (comma-separated). A user with no listed roles has none.
Public Class RoleModule
    Implements System.Web.IHttpModule

    Public Sub Init(ByVal application As System.Web.HttpApplication) Implements System.Web.IHttpModule.Init
        AddHandler application.PostAuthenticateRequest, AddressOf PostAuthenticateRequest
    End Sub

    Private Sub PostAuthenticateRequest(ByVal sender As Object, ByVal e As EventArgs)
        Dim context As System.Web.HttpContext = CType(sender, System.Web.HttpApplication).Context
        If context.User IsNot Nothing AndAlso context.User.Identity.IsAuthenticated Then
            Dim roles As String = System.Web.Configuration.WebConfigurationManager.AppSettings("Roles." & context.User.Identity.Name)
            context.User = New System.Security.Principal.GenericPrincipal(context.User.Identity, If(roles, "").Split(","c))
        End If
    End Sub

    Public Sub Dispose() Implements System.Web.IHttpModule.Dispose
    End Sub
End Class
