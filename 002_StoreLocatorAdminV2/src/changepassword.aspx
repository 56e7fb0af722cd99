<%@ Page Language="C#" AutoEventWireup="false" Inherits="StoreLocatorAdminV2.live_changepassword" %>
<%@ Register TagPrefix="uc" TagName="Header" Src="live_Header.ascx" %>
<%@ Register TagPrefix="uc" TagName="Menu" Src="live_Menu.ascx" %>
<%@ Register TagPrefix="uc" TagName="Footer" Src="live_Footer.ascx" %>
<html>
<head><title>Store Locator - Change Password</title></head>
<body>
<form id="Form1" runat="server">
<uc:Header ID="Header1" runat="server" />
<uc:Menu ID="Menu1" runat="server" />
<h2>Change Password</h2>
<p><asp:Label ID="lblMessage" runat="server" /></p>
<table>
<tr><td>New password</td><td><asp:TextBox ID="txtPassword" runat="server" TextMode="Password" /></td></tr>
<tr><td>New password again</td><td><asp:TextBox ID="txtPasswordAgain" runat="server" TextMode="Password" /></td></tr>
</table>
<p><asp:Button ID="btnSubmit" runat="server" Text="Change Password" /></p>
<uc:Footer ID="Footer1" runat="server" />
</form>
</body>
</html>
