<%@ Page Language="C#" AutoEventWireup="false" Inherits="StoreLocatorAdminV2.DatabaseUpload" %>
<%@ Register TagPrefix="uc" TagName="Header" Src="live_Header.ascx" %>
<%@ Register TagPrefix="uc" TagName="Menu" Src="live_Menu.ascx" %>
<%@ Register TagPrefix="uc" TagName="Footer" Src="live_Footer.ascx" %>
<html>
<head><title>Store Locator - ZIP Code Database</title></head>
<body>
<form id="Form1" runat="server" enctype="multipart/form-data">
<uc:Header ID="Header1" runat="server" />
<uc:Menu ID="Menu1" runat="server" />
<h2>ZIP Code Database</h2>
<p><asp:Label ID="lblMessage" runat="server" /></p>
<p>ZIP code file: <input type="file" id="txtFileName" runat="server" /></p>
<p><asp:Button ID="btnUpload" runat="server" Text="Upload" /></p>
<p>* The file replaces the whole ZIP code database. Each line holds ZIP code, latitude and longitude, separated by commas, each line ending in CR LF (for example 00601,18.180555,-66.749961).</p>
<uc:Footer ID="Footer1" runat="server" />
</form>
</body>
</html>
