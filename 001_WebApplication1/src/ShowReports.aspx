<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebApplication1.ShowReports" %>
<html>
<head><title>Reports</title></head>
<body>
<form id="Form1" method="post" runat="server">
<asp:Image id="Image3" runat="server" AlternateText="MyMovies" />
<a href="AdminHomePage.aspx">Home</a><br>
<asp:Button id="CmdSalesReport" runat="server" Text="Sales Report" />
<asp:Button id="CmdMoviesInDemand" runat="server" Text="Movies in Demand" />
<asp:Button id="CmdFrequentCustDetails" runat="server" Text="Frequent Customers" /><br>
<asp:DataGrid id="dgAccountDetails" runat="server" AllowPaging="True" />
</form>
</body>
</html>
