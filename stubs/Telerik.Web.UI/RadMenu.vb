' Stand-in for the commercial Telerik.Web.UI library, which no registry serves: only the members
' that the site calls. RadMenu renders its items as nested lists; an item with a NavigateUrl is a
' link, one without is plain text, and a child list is marked after its parent's GroupSettings.Flow.
' The items are kept in view state; a disabled menu renders disabled, with no links.

Public Enum ItemFlow
    Vertical
    Horizontal
End Enum

Public Class MenuItemGroupSettings
    Public Property Flow As ItemFlow
End Class

Public Class RadMenuItem
    Public Property Text As String
    Public Property NavigateUrl As String
    Public Property SkinID As String
    Public ReadOnly Property GroupSettings As New MenuItemGroupSettings
    Public ReadOnly Property Items As New List(Of RadMenuItem)

    Public Sub New(ByVal text As String, Optional ByVal navigateUrl As String = "")
        Me.Text = text
        Me.NavigateUrl = navigateUrl
    End Sub
End Class

Public Class RadMenu
    Inherits System.Web.UI.WebControls.WebControl

    Public ReadOnly Property Items As New List(Of RadMenuItem)

    Public Sub New()
        MyBase.New(HtmlTextWriterTag.Div)
    End Sub

    Protected Overrides Function SaveViewState() As Object
        Return New Pair(MyBase.SaveViewState(), SaveItems(Items))
    End Function

    Private Shared Function SaveItems(ByVal list As List(Of RadMenuItem)) As Object()
        Return list.Select(Function(item) CObj(New Object() {item.Text, item.NavigateUrl, CInt(item.GroupSettings.Flow), SaveItems(item.Items)})).ToArray()
    End Function

    Protected Overrides Sub LoadViewState(ByVal savedState As Object)
        MyBase.LoadViewState(savedState.First)
        LoadItems(Items, savedState.Second)
    End Sub

    Private Shared Sub LoadItems(ByVal list As List(Of RadMenuItem), ByVal saved As Object())
        For Each fields As Object() In saved
            Dim item As New RadMenuItem(fields(0), fields(1))
            item.GroupSettings.Flow = fields(2)
            LoadItems(item.Items, fields(3))
            list.Add(item)
        Next
    End Sub

    Protected Overrides Sub RenderContents(ByVal writer As HtmlTextWriter)
        RenderItems(writer, Items, Nothing)
    End Sub

    Private Sub RenderItems(ByVal writer As HtmlTextWriter, ByVal list As List(Of RadMenuItem), ByVal flow As String)
        If list.Count = 0 Then Return
        If flow IsNot Nothing Then writer.AddAttribute(HtmlTextWriterAttribute.Class, flow)
        writer.RenderBeginTag(HtmlTextWriterTag.Ul)
        For Each item As RadMenuItem In list
            writer.RenderBeginTag(HtmlTextWriterTag.Li)
            If IsEnabled AndAlso item.NavigateUrl <> "" Then
                writer.AddAttribute(HtmlTextWriterAttribute.Href, ResolveUrl(item.NavigateUrl))
                writer.RenderBeginTag(HtmlTextWriterTag.A)
            Else
                writer.RenderBeginTag(HtmlTextWriterTag.Span)
            End If
            writer.WriteEncodedText(item.Text)
            writer.RenderEndTag()
            RenderItems(writer, item.Items, item.GroupSettings.Flow.ToString().ToLower())
            writer.RenderEndTag()
        Next
        writer.RenderEndTag()
    End Sub
End Class
