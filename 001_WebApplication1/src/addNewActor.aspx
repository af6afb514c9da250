<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebApplication1.AddNewActor" %>
<html>
<head><title>Add Actor</title></head>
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
<asp:Label id="LblFName" runat="server">First name</asp:Label>
<asp:TextBox id="txtFname" runat="server" />
<asp:RequiredFieldValidator id="RequiredFieldValidator1" runat="server" ControlToValidate="txtFname" ErrorMessage="First name is required">*</asp:RequiredFieldValidator><br>
<asp:Label id="LblLName" runat="server">Last name</asp:Label>
<asp:TextBox id="txtLname" runat="server" />
<asp:RequiredFieldValidator id="RequiredFieldValidator2" runat="server" ControlToValidate="txtLname" ErrorMessage="Last name is required">*</asp:RequiredFieldValidator><br>
<asp:Label id="LblDOB" runat="server">Date of birth</asp:Label>
<asp:TextBox id="txtDOB" runat="server" />
<asp:RequiredFieldValidator id="RequiredFieldValidator3" runat="server" ControlToValidate="txtDOB" ErrorMessage="Date of birth is required">*</asp:RequiredFieldValidator>
<asp:CompareValidator id="CompareValidator1" runat="server" ControlToValidate="txtDOB" Operator="DataTypeCheck" Type="Date" ErrorMessage="Date of birth must be a date">*</asp:CompareValidator><br>
<asp:Label id="LblBackground" runat="server">Background</asp:Label>
<asp:TextBox id="txtBGround" runat="server" /><br>
<asp:Button id="CmdAddNewActor" runat="server" Text="Add Actor" />
<asp:ValidationSummary id="ValidationSummary1" runat="server" />
<asp:Label id="lblError" runat="server" Visible="False" />
</form>
</body>
</html>
