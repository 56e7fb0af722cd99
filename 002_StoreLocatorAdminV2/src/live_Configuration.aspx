<%@ Page Language="C#" AutoEventWireup="false" Inherits="StoreLocatorAdminV2.live_Configuration" %>
<%@ Register TagPrefix="uc" TagName="Header" Src="live_Header.ascx" %>
<%@ Register TagPrefix="uc" TagName="Menu" Src="live_Menu.ascx" %>
<%@ Register TagPrefix="uc" TagName="Footer" Src="live_Footer.ascx" %>
<html>
<head><title>Store Locator - Configuration</title></head>
<body>
<form id="Form1" runat="server">
<uc:Header ID="Header1" runat="server" />
<uc:Menu ID="Menu1" runat="server" />
<h2>Configuration</h2>
<p><asp:Label ID="lblMessage" runat="server" /></p>
<h3>Locator</h3>
<table>
<tr><td>Email address</td><td><asp:TextBox ID="txtEmailAddress" runat="server" /></td></tr>
<tr><td>Name</td><td><asp:TextBox ID="txtName" runat="server" /></td></tr>
<tr><td>Logo link (without http://)</td><td><asp:TextBox ID="txtLogoLink" runat="server" /></td></tr>
<tr><td>Heading text</td><td><asp:TextBox ID="txtHeadingText" runat="server" /></td></tr>
<tr><td>Default radius</td><td><asp:DropDownList ID="ddlRadius" runat="server" AutoPostBack="true" /> <asp:TextBox ID="txtRadius" runat="server" Visible="false" /> <asp:Label ID="lblMeasure" runat="server" /></td></tr>
<tr><td>Default number of records</td><td><asp:DropDownList ID="ddlMaxRecord" runat="server" AutoPostBack="true" /> <asp:TextBox ID="txtMaxRecord" runat="server" Visible="false" /></td></tr>
<tr><td>Measurement</td><td><asp:DropDownList ID="ddlMeasurement" runat="server" AutoPostBack="true" /></td></tr>
</table>
<asp:Panel ID="pnlLive" runat="server">
<p>Default country: <asp:DropDownList ID="ddlDefaultCountry" runat="server" AutoPostBack="true" /></p>
</asp:Panel>
<h3>Fields</h3>
<table>
<tr><td>Store column header</td><td><asp:TextBox ID="txtStoreHeader" runat="server" /></td></tr>
<tr><td>Distance column header</td><td><asp:TextBox ID="txtDistanceHeader" runat="server" /></td></tr>
</table>
<p>Show:
<asp:CheckBox ID="chkZipCode" runat="server" Text="ZIP Code" />
<asp:CheckBox ID="chkName" runat="server" Text="Name" />
<asp:CheckBox ID="chkAddress1" runat="server" Text="Address 1" />
<asp:CheckBox ID="chkAddress2" runat="server" Text="Address 2" />
<asp:CheckBox ID="chkCity" runat="server" Text="City" />
<asp:CheckBox ID="chkState" runat="server" Text="State" />
<asp:CheckBox ID="chkCountry" runat="server" Text="Country" />
<asp:CheckBox ID="chkTelNo" runat="server" Text="Tel No." />
<asp:CheckBox ID="chkFaxNo" runat="server" Text="Fax No." />
<asp:CheckBox ID="chkEmail" runat="server" Text="Email" />
<asp:CheckBox ID="chkWebsite" runat="server" Text="Web Site" />
</p>
<table>
<tr><td><asp:CheckBox ID="chkCustom1" runat="server" Text="Custom field 1, caption:" AutoPostBack="true" /></td><td><asp:TextBox ID="txtCustom1" runat="server" /></td></tr>
<tr><td><asp:CheckBox ID="chkCustom2" runat="server" Text="Custom field 2, caption:" AutoPostBack="true" /></td><td><asp:TextBox ID="txtCustom2" runat="server" /></td></tr>
<tr><td><asp:CheckBox ID="chkCustom3" runat="server" Text="Custom field 3, caption:" AutoPostBack="true" /></td><td><asp:TextBox ID="txtCustom3" runat="server" /></td></tr>
<tr><td><asp:CheckBox ID="chkCustom4" runat="server" Text="Custom field 4, caption:" AutoPostBack="true" /></td><td><asp:TextBox ID="txtCustom4" runat="server" /></td></tr>
<tr><td><asp:CheckBox ID="chkCustom5" runat="server" Text="Custom field 5, caption:" AutoPostBack="true" /></td><td><asp:TextBox ID="txtCustom5" runat="server" /></td></tr>
</table>
<asp:Panel ID="pnlCategories" runat="server" Visible="false"><p><asp:CheckBox ID="chkCategories" runat="server" Text="Search by categories" /></p></asp:Panel>
<h3>Mapping</h3>
<table>
<tr><td>Google Map</td><td>http://<asp:TextBox ID="txtGoogleMap" runat="server" /></td></tr>
<tr><td>MapQuest</td><td>http://<asp:TextBox ID="txtMapQuest" runat="server" /></td></tr>
<tr><td>Yahoo! Map</td><td>http://<asp:TextBox ID="txtYahooMap" runat="server" /></td></tr>
<tr><td>Active map</td><td><asp:DropDownList ID="ddlActiveMap" runat="server" /></td></tr>
<tr><td>Map link text</td><td><asp:TextBox ID="txtMapText" runat="server" /></td></tr>
</table>
<p><asp:CheckBox ID="chkShowMap" runat="server" Text="Show map link" /> <asp:CheckBox ID="chkNewPage" runat="server" Text="Open map in a new page" /></p>
<h3>Miscellaneous</h3>
<table>
<tr><td>Records per page (admin)</td><td><asp:TextBox ID="txtAdminMax" runat="server" /></td></tr>
<tr><td>Records per page (locator)</td><td><asp:TextBox ID="txtFrontEndMax" runat="server" /></td></tr>
<tr><td>Odd row colour</td><td><asp:TextBox ID="txtOddColor" runat="server" /></td></tr>
<tr><td>Even row colour</td><td><asp:TextBox ID="txtEvenColor" runat="server" /></td></tr>
<tr><td>Header colour</td><td><asp:TextBox ID="txtHeaderColor" runat="server" /></td></tr>
</table>
<p><asp:Button ID="btnSubmit" runat="server" Text="Save" /> <asp:Button ID="btnDefault" runat="server" Text="Restore Defaults" /></p>
<uc:Footer ID="Footer1" runat="server" />
</form>
</body>
</html>
