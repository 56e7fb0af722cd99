<%@ Page Language="C#" AutoEventWireup="false" Inherits="StoreLocatorAdminV2.logout" %>
<%@ Register TagPrefix="uc" TagName="Menu" Src="live_Menu.ascx" %>
<%@ Register TagPrefix="uc" TagName="Footer" Src="live_Footer.ascx" %>
<html>
<head><title>Store Locator - Signed Out</title></head>
<body>
<form id="Form1" runat="server">
<uc:Menu ID="Menu1" runat="server" />
<p>You have signed out. <a href="default.aspx">Sign in again</a></p>
<uc:Footer ID="Footer1" runat="server" />
</form>
</body>
</html>
