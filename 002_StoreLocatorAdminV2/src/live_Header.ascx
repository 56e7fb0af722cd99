<%@ Control Language="C#" AutoEventWireup="false" Inherits="StoreLocatorAdminV2.live_Header" %>
<h1>Store Locator Administration</h1>
