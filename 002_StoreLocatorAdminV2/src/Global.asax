<%@ Application Inherits="ASP.global_asax" ClassName="StoreLocatorApplication" Language="C#" %>
