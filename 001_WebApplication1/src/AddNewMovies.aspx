<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebApplication1.AddNewMovies" %>
<html>
<head><title>Add Movie</title></head>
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
<asp:Label id="Label1" runat="server">Title</asp:Label>
<asp:TextBox id="txtMovie" runat="server" />
<asp:RequiredFieldValidator id="RequiredFieldValidator1" runat="server" ControlToValidate="txtMovie" ErrorMessage="Title is required">*</asp:RequiredFieldValidator><br>
<asp:Label id="Label2" runat="server">Director</asp:Label>
<asp:DropDownList id="cmbDirector" runat="server" DataSource="<%# DsDirector_New21 %>" DataMember="Director" DataTextField="Director" DataValueField="DirID" /><br>
<asp:Label id="Label3" runat="server">Producer</asp:Label>
<asp:DropDownList id="cmbProducer" runat="server" /><br>
<asp:Label id="Label4" runat="server">Duration</asp:Label>
<asp:TextBox id="txtDuration" runat="server" /><br>
<asp:Label id="Label5" runat="server">Description</asp:Label>
<asp:TextBox id="txtDesc" runat="server" /><br>
<asp:Label id="Label6" runat="server">Category</asp:Label>
<asp:TextBox id="txtCat" runat="server" /><br>
<asp:Label id="Label7" runat="server">Release year</asp:Label>
<asp:TextBox id="txtRelYear" runat="server" /><br>
<asp:Button id="CmdAddNewMovies" runat="server" Text="Add Movie" />
<asp:ValidationSummary id="ValidationSummary1" runat="server" />
<asp:Label id="Label8" runat="server" Visible="False" />
</form>
</body>
</html>
