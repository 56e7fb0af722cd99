<%@ Page Language="C#" AutoEventWireup="false" Inherits="StoreLocatorAdminV2.userupdate" %>
<%@ Register TagPrefix="uc" TagName="Header" Src="live_Header.ascx" %>
<%@ Register TagPrefix="uc" TagName="Menu" Src="live_Menu.ascx" %>
<%@ Register TagPrefix="uc" TagName="Footer" Src="live_Footer.ascx" %>
<html>
<head><title>Store Locator - Edit Profile</title></head>
<body>
<form id="Form1" runat="server">
<uc:Header ID="Header1" runat="server" />
<uc:Menu ID="Menu1" runat="server" />
<h2>Edit your profile</h2>
<p>Fields marked * are required.</p>
<table>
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
<p><asp:Button ID="btnSave" runat="server" Text="Save" /> <a href="usercontrol.aspx">Cancel</a></p>
<p><asp:Label ID="lblMessage" runat="server" /></p>
<uc:Footer ID="Footer1" runat="server" />
</form>
</body>
</html>
