''' <summary>
''' Signs users in by checking the entered name and password against the credentials that forms
''' authentication keeps in configuration.
''' </summary>
Public Class _Login
    Inherits System.Web.UI.Page

    Protected Sub ctlLogin_Authenticate(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.AuthenticateEventArgs) Handles ctlLogin.Authenticate
        e.Authenticated = System.Web.Security.FormsAuthentication.Authenticate(ctlLogin.UserName, ctlLogin.Password)
    End Sub
End Class
