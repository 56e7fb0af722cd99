<%@ Page Language="C#" AutoEventWireup="false" Inherits="StoreLocatorAdminV2.registration" %>
<html>
<head><title>Store Locator - Sign Up</title></head>
<body>
<form id="Form1" runat="server">
<h1>Store Locator - Sign Up</h1>
<p>Fields marked * are required.</p>
<table>
<tr><td>Email *</td><td><asp:TextBox ID="txtEmail" runat="server" /></td></tr>
<tr><td>Password *</td><td><asp:TextBox ID="txtPassword" runat="server" TextMode="Password" /></td></tr>
<tr><td>Confirm password *</td><td><asp:TextBox ID="txtConfirmPassword" runat="server" TextMode="Password" /></td></tr>
<tr><td>Name *</td><td><asp:TextBox ID="txtName" runat="server" /></td></tr>
<tr><td>Company</td><td><asp:TextBox ID="txtCompanyName" runat="server" /></td></tr>
<tr><td>Address 1</td><td><asp:TextBox ID="txtAddress1" runat="server" /></td></tr>
<tr><td>Address 2</td><td><asp:TextBox ID="txtAddress2" runat="server" /></td></tr>
<tr><td>City</td><td><asp:TextBox ID="txtCity" runat="server" /></td></tr>
<tr><td>State</td><td><asp:TextBox ID="txtState" runat="server" /></td></tr>
<tr><td>Country</td><td><asp:DropDownList ID="ddlCountry" runat="server" /></td></tr>
<tr><td>Telephone</td><td><asp:TextBox ID="txtTelNo" runat="server" /></td></tr>
<tr><td>Fax</td><td><asp:TextBox ID="txtFaxNo" runat="server" /></td></tr>
</table>
<p><asp:Button ID="btnSubmit" runat="server" Text="Sign Up" /></p>
<p><asp:Label ID="lblMessage" runat="server" /></p>
<p><a href="default.aspx">Sign in</a> | <a href="activate.aspx">Activate your account</a></p>
</form>
</body>
</html>
