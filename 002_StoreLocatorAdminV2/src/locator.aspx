<%@ Page Language="C#" AutoEventWireup="false" Inherits="System.Web.UI.Page" %>
<%@ Register TagPrefix="uc" TagName="Locator" Src="StoreLocatorControl.ascx" %>
<html>
<head><title>Store Locator</title></head>
<body>
<form id="Form1" runat="server">
<uc:Locator ID="Locator1" runat="server" />
</form>
</body>
</html>
