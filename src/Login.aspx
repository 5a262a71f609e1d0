<%@ Page Language="C#" CodeBehind="Login.aspx.vb" Inherits="_Login" %>
<!DOCTYPE html>
<html>
<head><title>Log In</title></head>
<body>
    <form id="form1" runat="server">
        <asp:Login ID="ctlLogin" runat="server" />
    </form>
</body>
</html>
