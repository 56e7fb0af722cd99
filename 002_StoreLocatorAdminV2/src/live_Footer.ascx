<%@ Control Language="C#" AutoEventWireup="false" Inherits="StoreLocatorAdminV2.live_Footer" %>
<hr /><p>Store Locator</p>
