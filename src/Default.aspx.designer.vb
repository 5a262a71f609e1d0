Partial Public Class _Default

    '''<summary>
    '''chkEnableMenu control.
    '''</summary>
    Protected WithEvents chkEnableMenu As Global.System.Web.UI.WebControls.CheckBox
End Class
