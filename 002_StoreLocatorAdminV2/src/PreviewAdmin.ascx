<%@ Control Language="C#" AutoEventWireup="false" Inherits="StoreLocatorAdminV2.PreviewAdmin" %>
<p><img id="imgLogo" runat="server" alt="Logo" /></p>
<h2><asp:Label ID="lblHeadingText" runat="server" Text="Store Locator" /></h2>
<asp:Panel ID="pnlBasic" runat="server">
<table>
<tr><td><asp:Label ID="lblZIPCode" runat="server" Text="ZIP Code" /></td><td><asp:TextBox ID="txtZIPCode" runat="server" MaxLength="8" /></td></tr>
<tr><td><asp:CheckBox ID="chkMiles" runat="server" Text="Search within" AutoPostBack="true" /></td><td><asp:DropDownList ID="ddlMiles" runat="server" /> <asp:Label ID="lblMeasurement" runat="server" /></td></tr>
<tr><td><asp:CheckBox ID="chkRecords" runat="server" Text="Number record display" AutoPostBack="true" /></td><td><asp:DropDownList ID="ddlRecords" runat="server" /></td></tr>
</table>
<asp:Panel ID="pnlCategories" runat="server"><p><asp:Label ID="lblCategories" runat="server" Text="Limit search to" /> <asp:CheckBoxList ID="chkCategories" runat="server" RepeatLayout="Flow" RepeatDirection="Horizontal" /></p></asp:Panel>
<p><asp:Button ID="btnZipCode" runat="server" Text="Go" /> <asp:LinkButton ID="hplAdvance" runat="server" Text="Advanced Search" /></p>
<asp:Label ID="lblEvtaDor" runat="server" /><asp:Literal ID="litBanner1" runat="server" />
</asp:Panel>
<asp:Panel ID="pnlAdvance" runat="server" Visible="false">
<table>
<tr><td><asp:Label ID="lblCity" runat="server" Text="City" /></td><td><asp:TextBox ID="txtCity" runat="server" /></td></tr>
<tr><td><asp:Label ID="lblState" runat="server" Text="State" /></td><td><asp:TextBox ID="txtState" runat="server" /></td></tr>
<tr><td><asp:CheckBox ID="chkRecords1" runat="server" Text="Number record display" AutoPostBack="true" /></td><td><asp:DropDownList ID="ddlRecords1" runat="server" /></td></tr>
</table>
<asp:Panel ID="pnlCategories1" runat="server"><p><asp:Label ID="lblCategories1" runat="server" Text="Limit search to" /> <asp:CheckBoxList ID="chkCategories1" runat="server" RepeatLayout="Flow" RepeatDirection="Horizontal" /></p></asp:Panel>
<p><asp:Button ID="btnCity" runat="server" Text="Go" /> <asp:LinkButton ID="hplBasic" runat="server" Text="Basic Search" /></p>
<asp:Label ID="lblEvtaDor1" runat="server" /><asp:Literal ID="litBanner2" runat="server" />
</asp:Panel>
<p><asp:Label ID="lblMessage" runat="server" /></p>
<p><asp:Label ID="lblSort" runat="server" Text="Sort By:" Visible="false" /> <asp:DropDownList ID="ddlSort" runat="server" AutoPostBack="true" Visible="false" /></p>
<asp:DataGrid ID="dgStoreLocator" runat="server" AutoGenerateColumns="false" AllowPaging="true" PagerStyle-Mode="NumericPages" CellPadding="3" OnItemDataBound="Item_Bound" OnPageIndexChanged="dgStoreLocator_PageIndexChanged">
<Columns>
<asp:TemplateColumn><ItemTemplate><asp:Label ID="lblIPreferred" runat="server" Visible="false" Text='<%# DataBinder.Eval(Container.DataItem, "PREFERRED") %>' /><asp:Image ID="imgIMap" runat="server" AlternateText="Map" /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Store"><ItemTemplate>
<asp:Label ID="lblIName" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "NAME") %>' />
<asp:Label ID="lblIAddress1" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "ADDRESS1") %>' />
<asp:Label ID="lblIAddress2" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "ADDRESS2") %>' />
<asp:Label ID="lblICity" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "CITY") %>' />
<asp:Label ID="lblIState" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "STATE") %>' />
<asp:Label ID="lblIZipCode" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "ZIPCODE") %>' /><br />
<asp:Label ID="lblICountry" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "COUNTRY") %>' />
<asp:Label ID="lblITelNo" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "TELNO") %>' />
<asp:Label ID="lblIFaxNo" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "FAXNO") %>' />
<asp:Label ID="lblIEmail" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "EMAIL") %>' />
<asp:Label ID="lblIWebSite" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "WEBSITE") %>' />
<asp:Label ID="lblICustom1" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "CUSTOM1") %>' />
<asp:Label ID="lblICustom2" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "CUSTOM2") %>' />
<asp:Label ID="lblICustom3" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "CUSTOM3") %>' />
<asp:Label ID="lblICustom4" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "CUSTOM4") %>' />
<asp:Label ID="lblICustom5" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "CUSTOM5") %>' />
<asp:HyperLink ID="hplIViewMap" runat="server" />
</ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Distance"><ItemTemplate><asp:Label ID="lblIDistance" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "DISTANCE") %>' /></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
