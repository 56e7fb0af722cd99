<%@ Page Language="C#" AutoEventWireup="false" Inherits="StoreLocatorAdminV2.preview" %>
<%@ Register TagPrefix="uc" TagName="Header" Src="live_Header.ascx" %>
<%@ Register TagPrefix="uc" TagName="Menu" Src="live_Menu.ascx" %>
<%@ Register TagPrefix="uc" TagName="Preview" Src="PreviewAdmin.ascx" %>
<%@ Register TagPrefix="uc" TagName="Footer" Src="live_Footer.ascx" %>
<html>
<head><title>Store Locator - Preview</title></head>
<body>
<form id="Form1" runat="server">
<uc:Header ID="Header1" runat="server" />
<uc:Menu ID="Menu1" runat="server" />
<h2>Preview</h2>
<uc:Preview ID="Preview1" runat="server" />
<uc:Footer ID="Footer1" runat="server" />
</form>
</body>
</html>
