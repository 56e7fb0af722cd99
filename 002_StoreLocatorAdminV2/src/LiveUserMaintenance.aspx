<%@ Page Language="C#" AutoEventWireup="false" Inherits="StoreLocatorAdminV2.LiveUserMaintenance" %>
<%@ Register TagPrefix="uc" TagName="Header" Src="live_Header.ascx" %>
<%@ Register TagPrefix="uc" TagName="Menu" Src="live_Menu.ascx" %>
<%@ Register TagPrefix="uc" TagName="Footer" Src="live_Footer.ascx" %>
<html>
<head><title>Store Locator - Admin Users</title></head>
<body>
<form id="Form1" runat="server">
<uc:Header ID="Header1" runat="server" />
<uc:Menu ID="Menu1" runat="server" />
<h2>Admin Users</h2>
<p><asp:Label ID="lblMessage" runat="server" /></p>
<table>
<tr><td>User name</td><td><asp:TextBox ID="txtUserName" runat="server" /></td></tr>
<tr><td>Password</td><td><asp:TextBox ID="txtPassword" runat="server" TextMode="Password" /></td></tr>
<tr><td>Active</td><td><asp:DropDownList ID="ddlIsActive" runat="server" /></td></tr>
</table>
<p><asp:Button ID="btnAdd" runat="server" Text="Add User" /></p>
<asp:DataGrid ID="dgUser" runat="server" AutoGenerateColumns="false" AllowPaging="true" CellPadding="3"
  OnItemCommand="dgUser_ItemCommand" OnItemDataBound="Item_Bound" OnItemCreated="dgUser_OnItemCreated" OnPageIndexChanged="dsUser_OnPageIndexChanged">
<PagerStyle Mode="NumericPages" />
<Columns>
<asp:TemplateColumn HeaderText="ID">
<ItemTemplate><asp:Label ID="lblIUserID" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "USERID") %>' /></ItemTemplate>
</asp:TemplateColumn>
<asp:BoundColumn DataField="USERNAME" HeaderText="User name" />
<asp:TemplateColumn HeaderText="Active">
<ItemTemplate><%# ReadIsActive(DataBinder.Eval(Container.DataItem, "ISACTIVE").ToString()) %><asp:Label ID="lblIIsActive" runat="server" Visible="false" Text='<%# DataBinder.Eval(Container.DataItem, "ISACTIVE") %>' /></ItemTemplate>
</asp:TemplateColumn>
<asp:HyperLinkColumn Text="Change password" DataNavigateUrlField="USERID" DataNavigateUrlFormatString="changepassword.aspx?id={0}" />
<asp:TemplateColumn>
<ItemTemplate><asp:Button ID="btnIIsActive" runat="server" /> <asp:Button ID="btnIDelete" runat="server" Text="Delete" /></ItemTemplate>
</asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<uc:Footer ID="Footer1" runat="server" />
</form>
</body>
</html>
