Partial Public Class _Login

    '''<summary>
    '''ctlLogin control.
    '''</summary>
    Protected WithEvents ctlLogin As Global.System.Web.UI.WebControls.Login
End Class
