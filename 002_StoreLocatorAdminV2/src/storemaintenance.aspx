<%@ Page Language="C#" AutoEventWireup="false" Inherits="StoreLocatorAdminV2.live_StoreMaintenance" %>
<%@ Register TagPrefix="uc" TagName="Header" Src="live_Header.ascx" %>
<%@ Register TagPrefix="uc" TagName="Menu" Src="live_Menu.ascx" %>
<%@ Register TagPrefix="uc" TagName="Footer" Src="live_Footer.ascx" %>
<html>
<head><title>Store Locator - Stores</title></head>
<body>
<form id="frmStoreMaintenance" runat="server">
<uc:Header ID="Header1" runat="server" />
<uc:Menu ID="Menu1" runat="server" />
<h2>Stores</h2>
<p><asp:Label ID="lblMessage" runat="server" /></p>
<table>
<tr><td>ZIP code</td><td><asp:TextBox ID="txtZipCode" runat="server" /></td></tr>
<tr><td>Name</td><td><asp:TextBox ID="txtName" runat="server" /></td></tr>
<tr><td>City</td><td><asp:TextBox ID="txtCity" runat="server" /></td></tr>
<tr><td>State</td><td><asp:TextBox ID="txtState" runat="server" /></td></tr>
<tr><td>Country</td><td><asp:DropDownList ID="ddlCountry" runat="server" /></td></tr>
</table>
<p><asp:Button ID="btnSearch" runat="server" Text="Search" /> <asp:Button ID="btnAddStore" runat="server" Text="Add Store" /></p>
<asp:DataGrid ID="dgStore" runat="server" AutoGenerateColumns="false" AllowPaging="true" CellPadding="3"
  OnItemDataBound="Item_Bound" OnItemCommand="Item_Command" OnPageIndexChanged="dgStore_PageIndexChanged" OnItemCreated="dsStore_OnItemCreated">
<PagerStyle Mode="NumericPages" />
<Columns>
<asp:TemplateColumn>
<ItemTemplate><asp:Label ID="lblIID" runat="server" Visible="false" Text='<%# DataBinder.Eval(Container.DataItem, "ID") %>' /><asp:Button ID="btnDelete" runat="server" Text="Delete" /> <asp:Button ID="btnEdit" runat="server" Text="Edit" /></ItemTemplate>
</asp:TemplateColumn>
<asp:BoundColumn DataField="ID" HeaderText="ID" />
<asp:BoundColumn DataField="CATEGORIES" HeaderText="Categories" />
<asp:BoundColumn DataField="ZIPCODE" HeaderText="ZIP Code" />
<asp:BoundColumn DataField="NAME" HeaderText="Name" />
<asp:BoundColumn DataField="ADDRESS1" HeaderText="Address" />
<asp:BoundColumn DataField="CITY" HeaderText="City" />
<asp:BoundColumn DataField="STATE" HeaderText="State" />
<asp:BoundColumn DataField="COUNTRY" HeaderText="Country" />
<asp:BoundColumn DataField="TELNO" HeaderText="Tel No." />
<asp:BoundColumn DataField="FAXNO" HeaderText="Fax No." />
<asp:BoundColumn DataField="EMAIL" HeaderText="Email" />
<asp:BoundColumn DataField="WEBSITE" HeaderText="Web Site" />
<asp:BoundColumn DataField="CUSTOM1" HeaderText="Custom 1" />
<asp:BoundColumn DataField="CUSTOM2" HeaderText="Custom 2" />
<asp:BoundColumn DataField="CUSTOM3" HeaderText="Custom 3" />
<asp:BoundColumn DataField="CUSTOM4" HeaderText="Custom 4" />
<asp:BoundColumn DataField="CUSTOM5" HeaderText="Custom 5" />
</Columns>
</asp:DataGrid>
<uc:Footer ID="Footer1" runat="server" />
</form>
</body>
</html>
