<%@ Page Language="C#" AutoEventWireup="false" Inherits="StoreLocatorAdminV2.License" %>
