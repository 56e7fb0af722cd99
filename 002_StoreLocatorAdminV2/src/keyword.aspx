<%@ Page Language="C#" AutoEventWireup="false" Inherits="StoreLocatorAdminV2.keyword" %>
<%@ Register TagPrefix="uc" TagName="Header" Src="live_Header.ascx" %>
<%@ Register TagPrefix="uc" TagName="Menu" Src="live_Menu.ascx" %>
<%@ Register TagPrefix="uc" TagName="Footer" Src="live_Footer.ascx" %>
<html>
<head><title>Store Locator - Labels</title></head>
<body>
<form id="frmKeyword" runat="server">
<uc:Header ID="Header1" runat="server" />
<uc:Menu ID="Menu1" runat="server" />
<h2>Labels</h2>
<p><asp:Label ID="lblMessage" runat="server" /></p>
<p><img id="imgSearch" runat="server" alt="The locator's search form" /></p>
<h3>Search</h3>
<table>
<tr><td>ZIP code</td><td><asp:TextBox ID="txtZIPCode" runat="server" /></td></tr>
<tr><td>Search within</td><td><asp:TextBox ID="txtDistance" runat="server" /></td></tr>
<tr><td>Range of distances (one a line)</td><td><asp:TextBox ID="txtDistanceRange" runat="server" TextMode="MultiLine" Rows="6" /></td></tr>
<tr><td>Miles</td><td><asp:TextBox ID="txtMiles" runat="server" /></td></tr>
<tr><td>Kilometers</td><td><asp:TextBox ID="txtKilometers" runat="server" /></td></tr>
<tr><td>Number of records</td><td><asp:TextBox ID="txtMaxRecord" runat="server" /></td></tr>
<tr><td>Range of number of records (one a line)</td><td><asp:TextBox ID="txtMaxRecordRange" runat="server" TextMode="MultiLine" Rows="6" /></td></tr>
<tr><td>Go button</td><td><asp:TextBox ID="txtGo" runat="server" /></td></tr>
<tr><td>Advanced search link</td><td><asp:TextBox ID="txtAdvanceSearch" runat="server" /></td></tr>
<tr><td>City</td><td><asp:TextBox ID="txtCity" runat="server" /></td></tr>
<tr><td>State</td><td><asp:TextBox ID="txtState" runat="server" /></td></tr>
<tr><td>Basic search link</td><td><asp:TextBox ID="txtBasicSearch" runat="server" /></td></tr>
</table>
<asp:Panel ID="pnlCategories" runat="server"><p>Categories: <asp:TextBox ID="txtCustomCategories" runat="server" /></p></asp:Panel>
<h3>Sort</h3>
<table>
<tr><td>Sort by</td><td><asp:TextBox ID="txtSortBy" runat="server" /></td></tr>
<tr><td>Distance</td><td><asp:TextBox ID="txtSortDistance" runat="server" /></td></tr>
<tr><td>Name</td><td><asp:TextBox ID="txtSortName" runat="server" /></td></tr>
<tr><td>Address</td><td><asp:TextBox ID="txtSortAddress" runat="server" /></td></tr>
<tr><td>City</td><td><asp:TextBox ID="txtSortCity" runat="server" /></td></tr>
<tr><td>State</td><td><asp:TextBox ID="txtSortState" runat="server" /></td></tr>
<tr><td>Country</td><td><asp:TextBox ID="txtSortCountry" runat="server" /></td></tr>
</table>
<h3>Store details</h3>
<table>
<tr><td>Web site</td><td><asp:TextBox ID="txtWebsite" runat="server" /></td></tr>
<tr><td>Email</td><td><asp:TextBox ID="txtEmail" runat="server" /></td></tr>
<tr><td>Tel no.</td><td><asp:TextBox ID="txtTelNo" runat="server" /></td></tr>
<tr><td>Fax no.</td><td><asp:TextBox ID="txtFaxNo" runat="server" /></td></tr>
</table>
<h3>Messages</h3>
<table>
<tr><td>ZIP code empty</td><td><asp:TextBox ID="txtMsgZIPCodeEmpty" runat="server" Columns="50" /></td></tr>
<tr><td>No store found</td><td><asp:TextBox ID="txtMsgResultEmpty" runat="server" Columns="50" /></td></tr>
<tr><td>No search option</td><td><asp:TextBox ID="txtMsgMissingParam" runat="server" Columns="50" /></td></tr>
</table>
<p><asp:Button ID="btnSave" runat="server" Text="Save" /> <asp:Button ID="btnDefault" runat="server" Text="Restore Defaults" /></p>
<uc:Footer ID="Footer1" runat="server" />
</form>
</body>
</html>
