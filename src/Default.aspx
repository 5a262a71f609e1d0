<%@ Page Language="C#" MasterPageFile="~/app.master" CodeBehind="Default.aspx.vb" Inherits="_Default" %>
<asp:Content ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <p>Welcome to the registry.</p>
    <asp:CheckBox ID="chkEnableMenu" runat="server" Text="Enable menu" Checked="true" AutoPostBack="true" />
</asp:Content>
