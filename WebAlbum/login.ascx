<%@ Control AutoEventWireup="false" Inherits="WebAlbum.login" %>
<table>
<tr><td>Username:</td><td><asp:TextBox id="txtUserName" runat="server" /></td></tr>
<tr><td>Password:</td><td><asp:TextBox id="txtPassword" runat="server" TextMode="Password" /></td></tr>
<tr><td></td><td><asp:Button id="btnLogin" runat="server" Text="Login" /></td></tr>
</table>
<asp:Label id="lblMsg" runat="server" />
