Partial Public Class Apps_DefaultMaster

    '''<summary>
    '''scm1 control.
    '''</summary>
    Protected WithEvents scm1 As Global.System.Web.UI.ScriptManager

    '''<summary>
    '''ctlLoginView control.
    '''</summary>
    Protected WithEvents ctlLoginView As Global.System.Web.UI.WebControls.LoginView

    '''<summary>
    '''lnkPassword control.
    '''</summary>
    Protected WithEvents lnkPassword As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''pnlLoginView control.
    '''</summary>
    Protected WithEvents pnlLoginView As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''updLoginView control.
    '''</summary>
    Protected WithEvents updLoginView As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''RadMenu1 control.
    '''</summary>
    Protected WithEvents RadMenu1 As Global.Telerik.Web.UI.RadMenu

    '''<summary>
    '''upd1 control.
    '''</summary>
    Protected WithEvents upd1 As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''ContentPlaceHolder1 control.
    '''</summary>
    Protected WithEvents ContentPlaceHolder1 As Global.System.Web.UI.WebControls.ContentPlaceHolder

    '''<summary>
    '''pnlbody control.
    '''</summary>
    Protected WithEvents pnlbody As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''form1 control.
    '''</summary>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''cpScripts control.
    '''</summary>
    Protected WithEvents cpScripts As Global.System.Web.UI.WebControls.ContentPlaceHolder

    '''<summary>
    '''Profile property.
    '''</summary>
    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    '''<summary>
    '''Application property.
    '''</summary>
    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property
End Class
