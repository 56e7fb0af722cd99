<%@ Page Language="C#" AutoEventWireup="false" Inherits="StoreLocatorAdminV2.success" %>
<%@ Register TagPrefix="uc" TagName="Footer" Src="live_Footer.ascx" %>
<html>
<head><title>Store Locator - Sign Up Complete</title></head>
<body>
<form id="Form1" runat="server">
<h1>Thank you for signing up</h1>
<p>An activation mail has been sent to your email address. Open the link in it, or enter its key on the
<a href="activate.aspx">activation page</a>, then <a href="default.aspx">sign in</a>.</p>
<uc:Footer ID="Footer1" runat="server" />
</form>
</body>
</html>
