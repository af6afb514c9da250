<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebApplication1.Video" %>
<html>
<head><title>Videos</title></head>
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
<asp:DataGrid id="DataGrid1" runat="server" DataSource="<%# DsVideo2 %>" DataMember="Video" DataKeyField="VideoID" AutoGenerateColumns="False" AllowPaging="True" PageSize="3">
<Columns>
<asp:EditCommandColumn EditText="Edit" CancelText="Cancel" UpdateText="Update" />
<asp:ButtonColumn Text="Delete" CommandName="Delete" />
<asp:BoundColumn DataField="VideoID" HeaderText="VideoID" ReadOnly="True" />
<asp:BoundColumn DataField="MovID" HeaderText="MovID" />
<asp:BoundColumn DataField="Format" HeaderText="Format" />
<asp:BoundColumn DataField="Price" HeaderText="Price" />
</Columns>
</asp:DataGrid>
<asp:Label id="lblError" runat="server" Visible="False" />
</form>
</body>
</html>
