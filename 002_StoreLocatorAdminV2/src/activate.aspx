<%@ Page Language="C#" AutoEventWireup="false" Inherits="StoreLocatorAdminV2.activate" %>
<html>
<head><title>Store Locator - Activate Account</title></head>
<body>
<form id="Form1" runat="server">
<h1>Store Locator - Activate Account</h1>
<p>Enter your email and the activation key from the mail you received.</p>
<table>
<tr><td>Email</td><td><asp:TextBox ID="txtEmail" runat="server" /></td></tr>
<tr><td>Activation key</td><td><asp:TextBox ID="txtActivationKey" runat="server" /></td></tr>
</table>
<p><asp:Button ID="btnSubmit" runat="server" Text="Activate" /></p>
<p><asp:Label ID="lblMessage" runat="server" /></p>
<p><a href="default.aspx">Sign in</a> | <a href="registration.aspx">Sign up</a></p>
</form>
</body>
</html>
