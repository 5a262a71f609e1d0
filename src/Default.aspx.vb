''' <summary>
''' Copies the checkbox's checked state to the master page's menu switch on every load.
''' </summary>
Public Class _Default
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        CType(Master, Apps_DefaultMaster).EnableMenu = chkEnableMenu.Checked
    End Sub
End Class
