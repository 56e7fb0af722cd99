<%@ Control Language="C#" AutoEventWireup="false" Inherits="StoreLocatorAdminV2.live_Menu" %>
<p>
<a href="storelocatoradmin.aspx">Home</a> |
<a href="storemaintenance.aspx">Stores</a> |
<a href="storeupdate.aspx">Add Store</a> |
<a href="live_import.aspx">Import Stores</a> |
<a href="DatabaseUpload.aspx">ZIP Code Database</a> |
<a href="live_Configuration.aspx">Configuration</a> |
<a href="keyword.aspx">Labels</a> |
<a href="preview.aspx">Preview</a> |
<a href="samplecode.aspx">Sample Code</a> |
<a href="LiveUserMaintenance.aspx">Admin Users</a> |
<a href="usercontrol.aspx">Profile</a> |
<a href="logout.aspx">Sign Out</a>
</p>
