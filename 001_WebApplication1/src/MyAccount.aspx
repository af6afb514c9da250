<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebApplication1.MyAccount" %>
<html>
<head><title>My Account</title></head>
<body>
<form id="Form1" method="post" runat="server">
<asp:HyperLink id="HyperLink1" runat="server" NavigateUrl="Search.aspx">Search</asp:HyperLink><br>
<asp:Label id="Label1" runat="server">Customer Id</asp:Label>
<asp:TextBox id="txtCustID" runat="server" />
<asp:RequiredFieldValidator id="RequiredFieldValidator1" runat="server" ControlToValidate="txtCustID" ErrorMessage="Customer Id is required" />
<asp:CustomValidator id="CustomValidator1" runat="server" ControlToValidate="txtCustID" />
<asp:Button id="btnGetData" runat="server" Text="Get My Orders" /><br>
<asp:DataGrid id="dgAccountDetails" runat="server" DataKeyField="OrderID">
<Columns><asp:ButtonColumn DataTextField="OrderID" HeaderText="Order" CommandName="Select" /></Columns>
</asp:DataGrid><br>
<asp:DataGrid id="DataGrid1" runat="server" />
</form>
</body>
</html>
