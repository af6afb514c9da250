<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebApplication1.Login" %>
<html>
<head><title>Login</title></head>
<body>
<form id="Form1" method="post" runat="server">
<asp:Label id="Label1" runat="server">Customer Id</asp:Label>
<asp:TextBox id="txtCustID" runat="server" />
<asp:Button id="btnLogin" runat="server" Text="Login" /><br>
<asp:Label id="lblError" runat="server" />
</form>
</body>
</html>
