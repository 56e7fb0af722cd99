<%@ Page Language="C#" AutoEventWireup="false" Inherits="StoreLocatorAdminV2.usercontrol" %>
<%@ Register TagPrefix="uc" TagName="Header" Src="live_Header.ascx" %>
<%@ Register TagPrefix="uc" TagName="Menu" Src="live_Menu.ascx" %>
<%@ Register TagPrefix="uc" TagName="Footer" Src="live_Footer.ascx" %>
<html>
<head><title>Store Locator - Profile</title></head>
<body>
<form id="Form1" runat="server">
<uc:Header ID="Header1" runat="server" />
<uc:Menu ID="Menu1" runat="server" />
<h2>Your profile</h2>
<table>
<tr><td>Email</td><td><asp:Label ID="lblEmail" runat="server" /></td></tr>
<tr><td>Name</td><td><asp:Label ID="lblName" runat="server" /></td></tr>
<tr><td>Company</td><td><asp:Label ID="lblCompany" runat="server" /></td></tr>
<tr><td>Address 1</td><td><asp:Label ID="lblAddress1" runat="server" /></td></tr>
<tr><td>Address 2</td><td><asp:Label ID="lblAddress2" runat="server" /></td></tr>
<tr><td>City</td><td><asp:Label ID="lblCity" runat="server" /></td></tr>
<tr><td>State</td><td><asp:Label ID="lblState" runat="server" /></td></tr>
<tr><td>Country</td><td><asp:Label ID="lblCountry" runat="server" /></td></tr>
<tr><td>Telephone</td><td><asp:Label ID="lblTelNo" runat="server" /></td></tr>
<tr><td>Fax</td><td><asp:Label ID="lblFaxNo" runat="server" /></td></tr>
</table>
<p><asp:Button ID="btnEdit" runat="server" Text="Edit" /> <a href="changepassword.aspx">Change password</a></p>
<p><asp:Label ID="lblMessage" runat="server" /></p>
<uc:Footer ID="Footer1" runat="server" />
</form>
</body>
</html>
