<%@ Page Language="C#" AutoEventWireup="false" Inherits="StoreLocatorAdminV2.samplecode" %>
<%@ Register TagPrefix="uc" TagName="Header" Src="live_Header.ascx" %>
<%@ Register TagPrefix="uc" TagName="Menu" Src="live_Menu.ascx" %>
<%@ Register TagPrefix="uc" TagName="Footer" Src="live_Footer.ascx" %>
<html>
<head><title>Store Locator - Sample Code</title></head>
<body>
<form id="Form1" runat="server">
<uc:Header ID="Header1" runat="server" />
<uc:Menu ID="Menu1" runat="server" />
<h2>Sample Code</h2>
<p>Copy this HTML into your web page:</p>
<p><asp:TextBox ID="txtURL" runat="server" TextMode="MultiLine" Rows="20" Columns="90" ReadOnly="true" /></p>
</form>
<p>It looks like this:</p>
<asp:Label ID="lblURL" runat="server" />
<uc:Footer ID="Footer1" runat="server" />
</body>
</html>
