<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebApplication1.Customer" %>
<html>
<head><title>Customers</title></head>
<body>
<form id="Form1" method="post" runat="server">
<asp:Image id="Image3" runat="server" AlternateText="MyMovies" />
<asp:Panel id="Panel1" runat="server">
<asp:Label id="lblMasters" runat="server">Masters</asp:Label><br>
<a href="AdminHomePage.aspx">Home</a><br>
<asp:HyperLink id="HyperLink1" runat="server" NavigateUrl="AddNewProducer.aspx">Add Producer</asp:HyperLink><br>
<asp:HyperLink id="HyperLink2" runat="server" NavigateUrl="AddNewDirector.aspx">Add Director</asp:HyperLink><br>
<asp:HyperLink id="HyperLink3" runat="server" NavigateUrl="addNewActor.aspx">Add Actor</asp:HyperLink><br>
<asp:HyperLink id="HyperLink4" runat="server" NavigateUrl="AddNewMovies.aspx">Add Movie</asp:HyperLink><br>
<asp:HyperLink id="HyperLink5" runat="server" NavigateUrl="AddNewVideo.aspx">Add Video</asp:HyperLink><br>
<asp:HyperLink id="HyperLink7" runat="server" NavigateUrl="Customer.aspx">Customers</asp:HyperLink><br>
<asp:HyperLink id="HyperLink8" runat="server" NavigateUrl="Movies.aspx">Movies</asp:HyperLink><br>
<asp:HyperLink id="HyperLink9" runat="server" NavigateUrl="Video.aspx">Videos</asp:HyperLink><br>
</asp:Panel>
<asp:DataGrid id="DataGrid1" runat="server" DataSource="<%# DsCustomer2 %>" DataMember="Customer" DataKeyField="CustID" AutoGenerateColumns="False" AllowPaging="True" PageSize="3">
<Columns>
<asp:EditCommandColumn EditText="Edit" CancelText="Cancel" UpdateText="Update" />
<asp:ButtonColumn Text="Delete" CommandName="Delete" />
<asp:BoundColumn DataField="CustID" HeaderText="CustID" ReadOnly="True" />
<asp:BoundColumn DataField="FirstName" HeaderText="FirstName" />
<asp:BoundColumn DataField="LastName" HeaderText="LastName" />
<asp:BoundColumn DataField="Address" HeaderText="Address" />
<asp:BoundColumn DataField="City" HeaderText="City" />
<asp:BoundColumn DataField="State" HeaderText="State" />
<asp:BoundColumn DataField="Zip" HeaderText="Zip" />
<asp:BoundColumn DataField="Phone" HeaderText="Phone" />
<asp:BoundColumn DataField="EMail" HeaderText="EMail" />
<asp:BoundColumn DataField="DOB" HeaderText="DOB" />
<asp:BoundColumn DataField="CreditCardNum" HeaderText="CreditCardNum" />
<asp:BoundColumn DataField="CreditCardValidUpto" HeaderText="CreditCardValidUpto" />
</Columns>
</asp:DataGrid>
<asp:Label id="lblError" runat="server" Visible="False" />
</form>
</body>
</html>
