<%@ Page Language="C#" AutoEventWireup="false" Inherits="StoreLocatorAdminV2.live_default" %>
<%@ Register TagPrefix="uc" TagName="Footer" Src="live_Footer.ascx" %>
<html>
<head><title>Store Locator - Sign In</title></head>
<body>
<form id="Form1" runat="server">
<img id="imgBanner" runat="server" alt="Store Locator" />
<h1>Store Locator Administration</h1>
<asp:Panel ID="pnlStatistic" runat="server"><asp:Label ID="lblTotalUserStore" runat="server" /></asp:Panel>
<p><asp:Label ID="lblName" runat="server" Text="Name" />: <asp:TextBox ID="txtEmail" runat="server" /></p>
<p>Password: <asp:TextBox ID="txtPassword" runat="server" TextMode="Password" /></p>
<p><asp:Button ID="btnSubmit" runat="server" Text="Sign In" /></p>
<p><asp:Label ID="lblMessage" runat="server" /></p>
<asp:Panel ID="pnlLive" runat="server"><a href="registration.aspx">Sign up</a> | <a href="activate.aspx">Activate your account</a></asp:Panel>
<uc:Footer ID="Footer1" runat="server" />
</form>
</body>
</html>
