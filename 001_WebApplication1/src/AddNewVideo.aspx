<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebApplication1.AddNewVideo" %>
<html>
<head><title>Add Video</title></head>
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
</asp:Panel>
<asp:Label id="Label3" runat="server">Movie</asp:Label>
<asp:DropDownList id="cmbMovie" runat="server" /><br>
<asp:Label id="Label4" runat="server">Format</asp:Label>
<asp:TextBox id="txtFormat" runat="server" /><br>
<asp:Label id="Label5" runat="server">Price</asp:Label>
<asp:TextBox id="txtPrice" runat="server" />
<asp:CompareValidator id="CompareValidator1" runat="server" ControlToValidate="txtPrice" Operator="DataTypeCheck" Type="Currency" ErrorMessage="Price must be an amount">*</asp:CompareValidator><br>
<asp:Button id="CmdAddNewVideo" runat="server" Text="Add Video" />
<asp:Label id="lblError" runat="server" Visible="False" />
</form>
</body>
</html>
