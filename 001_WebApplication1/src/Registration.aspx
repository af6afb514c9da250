<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebApplication1.Registration" %>
<html>
<head><title>Registration</title></head>
<body>
<form id="Form1" method="post" runat="server">
<asp:HyperLink id="HyperLink1" runat="server" NavigateUrl="Search.aspx">Search</asp:HyperLink>
<asp:HyperLink id="HyperLink2" runat="server" NavigateUrl="Login.aspx">Login</asp:HyperLink>
<asp:HyperLink id="HyperLink3" runat="server" NavigateUrl="MyAccount.aspx">My Account</asp:HyperLink><br>
<asp:Label id="LblFName" runat="server">First Name</asp:Label>
<asp:TextBox id="txtFname" runat="server" />
<asp:RequiredFieldValidator id="RequiredFieldValidator1" runat="server" ControlToValidate="txtFname" ErrorMessage="First Name is required">*</asp:RequiredFieldValidator><br>
<asp:Label id="LblLName" runat="server">Last Name</asp:Label>
<asp:TextBox id="txtLName" runat="server" />
<asp:RequiredFieldValidator id="RequiredFieldValidator2" runat="server" ControlToValidate="txtLName" ErrorMessage="Last Name is required">*</asp:RequiredFieldValidator><br>
<asp:Label id="LblAddress" runat="server">Address</asp:Label>
<asp:TextBox id="txtAdd" runat="server" /><br>
<asp:Label id="LblCity" runat="server">City</asp:Label>
<asp:TextBox id="txtCity" runat="server" /><br>
<asp:Label id="LblState" runat="server">State</asp:Label>
<asp:TextBox id="txtState" runat="server" /><br>
<asp:Label id="LblZip" runat="server">Zip</asp:Label>
<asp:TextBox id="txtZip" runat="server" /><br>
<asp:Label id="LblPhone" runat="server">Phone</asp:Label>
<asp:TextBox id="txtPhone" runat="server" /><br>
<asp:Label id="LblEmail" runat="server">E-Mail</asp:Label>
<asp:TextBox id="txtEMail" runat="server" />
<asp:RegularExpressionValidator id="RegularExpressionValidator1" runat="server" ControlToValidate="txtEMail" ValidationExpression="\S+@\S+\.\S+" ErrorMessage="E-Mail is not valid">*</asp:RegularExpressionValidator><br>
<asp:Label id="LblDOB" runat="server">Date of Birth</asp:Label>
<asp:TextBox id="txtDOB" runat="server" />
<asp:RequiredFieldValidator id="RequiredFieldValidator3" runat="server" ControlToValidate="txtDOB" ErrorMessage="Date of Birth is required">*</asp:RequiredFieldValidator>
<asp:CompareValidator id="CompareValidator1" runat="server" ControlToValidate="txtDOB" Operator="DataTypeCheck" Type="Date" ErrorMessage="Date of Birth is not a date">*</asp:CompareValidator><br>
<asp:Label id="LblCCNum" runat="server">Credit Card Number</asp:Label>
<asp:TextBox id="txtCCNo" runat="server" />
<asp:RequiredFieldValidator id="RequiredFieldValidator4" runat="server" ControlToValidate="txtCCNo" ErrorMessage="Credit Card Number is required">*</asp:RequiredFieldValidator><br>
<asp:Label id="LblCCExp" runat="server">Valid Up To</asp:Label>
<asp:TextBox id="txtExpDate" runat="server" />
<asp:RequiredFieldValidator id="RequiredFieldValidator5" runat="server" ControlToValidate="txtExpDate" ErrorMessage="Valid Up To is required">*</asp:RequiredFieldValidator>
<asp:CompareValidator id="CompareValidator2" runat="server" ControlToValidate="txtExpDate" Operator="GreaterThan" Type="Date" ErrorMessage="The card has expired">*</asp:CompareValidator><br>
<asp:Button id="CmdCustDetails" runat="server" Text="Register" /><br>
<asp:ValidationSummary id="ValidationSummary1" runat="server" />
<asp:Label id="lblError" runat="server" Visible="False" EnableViewState="False">The customer could not be created. Check the details entered.</asp:Label>
</form>
</body>
</html>
