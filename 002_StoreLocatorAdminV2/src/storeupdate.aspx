<%@ Page Language="C#" AutoEventWireup="false" Inherits="StoreLocatorAdminV2.live_StoreUpdate" %>
<%@ Register TagPrefix="uc" TagName="Header" Src="live_Header.ascx" %>
<%@ Register TagPrefix="uc" TagName="Menu" Src="live_Menu.ascx" %>
<%@ Register TagPrefix="uc" TagName="Footer" Src="live_Footer.ascx" %>
<html>
<head><title>Store Locator - Store</title></head>
<body>
<form id="Form1" runat="server">
<uc:Header ID="Header1" runat="server" />
<uc:Menu ID="Menu1" runat="server" />
<h2>Store</h2>
<p><asp:Label ID="lblMessage" runat="server" /></p>
<asp:TextBox ID="txtAddress" runat="server" Visible="false" />
<asp:Panel ID="pnlCategories" runat="server"><p><asp:Literal ID="litCategories" runat="server" Text="Categories" />: <asp:TextBox ID="txtCategories" runat="server" /></p></asp:Panel>
<table>
<tr><td>ZIP code *</td><td><asp:TextBox ID="txtZipCode" runat="server" /></td></tr>
<tr><td>Name *</td><td><asp:TextBox ID="txtName" runat="server" /></td></tr>
<tr><td>Address 1</td><td><asp:TextBox ID="txtAddress1" runat="server" /></td></tr>
<tr><td>Address 2</td><td><asp:TextBox ID="txtAddress2" runat="server" /></td></tr>
<tr><td>City</td><td><asp:TextBox ID="txtCity" runat="server" /></td></tr>
<tr><td>State</td><td><asp:TextBox ID="txtState" runat="server" /></td></tr>
<tr><td>Country</td><td><asp:DropDownList ID="ddlCountry" runat="server" /></td></tr>
<tr><td>Tel No.</td><td><asp:TextBox ID="txtTelNo" runat="server" /></td></tr>
<tr><td>Fax No.</td><td><asp:TextBox ID="txtFaxNo" runat="server" /></td></tr>
<tr><td>Email</td><td><asp:TextBox ID="txtEmailAddress" runat="server" /></td></tr>
<tr><td>Web site</td><td><asp:TextBox ID="txtWebSite" runat="server" /></td></tr>
<tr><td><asp:Label ID="lblCustom1" runat="server" Text="Custom 1" /></td><td><asp:TextBox ID="txtCustom1" runat="server" /></td></tr>
<tr><td><asp:Label ID="lblCustom2" runat="server" Text="Custom 2" /></td><td><asp:TextBox ID="txtCustom2" runat="server" /></td></tr>
<tr><td><asp:Label ID="lblCustom3" runat="server" Text="Custom 3" /></td><td><asp:TextBox ID="txtCustom3" runat="server" /></td></tr>
<tr><td><asp:Label ID="lblCustom4" runat="server" Text="Custom 4" /></td><td><asp:TextBox ID="txtCustom4" runat="server" /></td></tr>
<tr><td><asp:Label ID="lblCustom5" runat="server" Text="Custom 5" /></td><td><asp:TextBox ID="txtCustom5" runat="server" /></td></tr>
<tr><td>Preferred</td><td><asp:CheckBox ID="chkPreferred" runat="server" /></td></tr>
<tr><td>Hidden</td><td><asp:CheckBox ID="chkHidden" runat="server" /></td></tr>
</table>
<p><asp:Button ID="btnSubmit" runat="server" Text="Save" /></p>
<uc:Footer ID="Footer1" runat="server" />
</form>
</body>
</html>
