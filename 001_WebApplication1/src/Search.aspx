<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebApplication1.Search" %>
<html>
<head><title>Search</title></head>
<body>
<form id="Form1" method="post" runat="server">
<asp:HyperLink id="HyperLink1" runat="server" NavigateUrl="Registration.aspx">Register</asp:HyperLink>
<asp:HyperLink id="HyperLink2" runat="server" NavigateUrl="Login.aspx">Login</asp:HyperLink>
<asp:HyperLink id="HyperLink3" runat="server" NavigateUrl="MyAccount.aspx">My Account</asp:HyperLink><br>
<asp:Label id="LblCCNum" runat="server">Credit Card</asp:Label>
<asp:Label id="lblCCNo" runat="server" />
<asp:Label id="lblValidUpTo" runat="server" /><br>
<asp:Label id="LblBrowseBy" runat="server">Search by</asp:Label>
<asp:DropDownList id="lstSearch" runat="server">
<asp:ListItem>Actor</asp:ListItem>
<asp:ListItem>Director</asp:ListItem>
<asp:ListItem>Producer</asp:ListItem>
<asp:ListItem>Movie</asp:ListItem>
</asp:DropDownList>
<asp:TextBox id="txtSearch" runat="server" />
<asp:Button id="CmdSearch" runat="server" Text="Search" />
<asp:Button id="CmdShowAllRecords" runat="server" Text="Show All" />
<asp:Button id="Button3" runat="server" Text="Clear" /><br>
<asp:Label id="LblSelectMovies" runat="server" /><br>
<asp:DataGrid id="DataGrid1" runat="server" AllowPaging="True">
<Columns><asp:ButtonColumn Text="Add to Cart" CommandName="Add" /></Columns>
</asp:DataGrid><br>
<asp:DataGrid id="DataGrid3" runat="server" AutoGenerateColumns="False">
<Columns>
<asp:EditCommandColumn EditText="Edit" UpdateText="Update" CancelText="Cancel" />
<asp:ButtonColumn Text="Delete" CommandName="Delete" />
<asp:BoundColumn DataField="MovId" HeaderText="Movie Id" ReadOnly="True" />
<asp:BoundColumn DataField="Movie" HeaderText="Movie" ReadOnly="True" />
<asp:BoundColumn DataField="VideoId" HeaderText="Video Id" ReadOnly="True" />
<asp:BoundColumn DataField="Format" HeaderText="Format" ReadOnly="True" />
<asp:BoundColumn DataField="Price" HeaderText="Price" ReadOnly="True" />
<asp:BoundColumn DataField="Quantity" HeaderText="Quantity" />
</Columns>
</asp:DataGrid>
<asp:Label id="Label2" runat="server" /><br>
<asp:Button id="CmdPlaceOrder" runat="server" Text="Place Order" />
</form>
</body>
</html>
