<%@ Page Language="C#" AutoEventWireup="false" Inherits="StoreLocatorAdminV2.live_StoreLocatorAdmin" %>
<%@ Register TagPrefix="uc" TagName="Header" Src="live_Header.ascx" %>
<%@ Register TagPrefix="uc" TagName="Menu" Src="live_Menu.ascx" %>
<%@ Register TagPrefix="uc" TagName="Footer" Src="live_Footer.ascx" %>
<html>
<head><title>Store Locator - Dashboard</title></head>
<body>
<form id="Form1" runat="server">
<uc:Header ID="Header1" runat="server" />
<uc:Menu ID="Menu1" runat="server" />
<p>Welcome, <asp:Label ID="lblUserName" runat="server" /></p>
<asp:Panel ID="pnlLive" runat="server"><p><a href="usercontrol.aspx">Your profile</a></p></asp:Panel>
<table>
<tr><td>Total stores</td><td><asp:Label ID="lblTotalStore" runat="server" /></td></tr>
<tr><td>Visible stores</td><td><asp:Label ID="lblVisibleStore" runat="server" /></td></tr>
<tr><td>Hidden stores</td><td><asp:Label ID="lblHiddenStore" runat="server" /></td></tr>
<tr><td>Preferred stores</td><td><asp:Label ID="lblPreferredStore" runat="server" /></td></tr>
</table>
<uc:Footer ID="Footer1" runat="server" />
</form>
</body>
</html>
