<%@ Page Language="C#" AutoEventWireup="false" Inherits="StoreLocatorAdminV2.live_import" %>
<%@ Register TagPrefix="uc" TagName="Header" Src="live_Header.ascx" %>
<%@ Register TagPrefix="uc" TagName="Menu" Src="live_Menu.ascx" %>
<%@ Register TagPrefix="uc" TagName="Footer" Src="live_Footer.ascx" %>
<html>
<head><title>Store Locator - Import Stores</title></head>
<body>
<form id="Form1" runat="server" enctype="multipart/form-data">
<uc:Header ID="Header1" runat="server" />
<uc:Menu ID="Menu1" runat="server" />
<h2>Import Stores</h2>
<p><asp:Label ID="lblMessage" runat="server" /></p>
<p>Comma-delimited text file: <input type="file" id="txtFileName" runat="server" /></p>
<p><asp:RadioButton ID="rdoAppend" runat="server" GroupName="ImportMode" Text="Append to the stores" Checked="true" />
<asp:RadioButton ID="rdoOverwrite" runat="server" GroupName="ImportMode" Text="Overwrite the stores" /></p>
<p><asp:Button ID="btnImport" runat="server" Text="Import" /></p>
<p><asp:Literal ID="litFormat" runat="server" Text="* The format of comma-delimited text file is ZIPCode, Name, Address1, Address2, City, State, Country, Tel No, Fax No, Email, Web Site, Custom1, Custom 2, Custom3, Custom 4, Custom 5, Hidden and Preferred. Please insert &quot;0&quot; or &quot;1&quot; for hidden and preferred column (&quot;1&quot;= &quot;YES&quot;, &quot;0&quot;=&quot;NO&quot;)." /></p>
<uc:Footer ID="Footer1" runat="server" />
</form>
</body>
</html>
