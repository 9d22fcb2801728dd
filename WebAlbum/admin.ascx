<%@ Control AutoEventWireup="false" Inherits="WebAlbum.admin" %>
<h3><asp:Label id="Label1" runat="server" Text="Change password" /></h3>
<table>
<tr><td><asp:Label id="Label2" runat="server" Text="Old password:" /></td><td><asp:TextBox id="txtOldPassword" runat="server" TextMode="Password" /></td></tr>
<tr><td><asp:Label id="Label3" runat="server" Text="New password:" /></td><td><asp:TextBox id="txtNewPassword" runat="server" TextMode="Password" /></td></tr>
<tr><td><asp:Label id="Label4" runat="server" Text="Confirm:" /></td><td><asp:TextBox id="txtConfirm" runat="server" TextMode="Password" /></td></tr>
<tr><td></td><td><asp:Button id="btnSave" runat="server" Text="Save" /> <asp:Label id="lblMsg1" runat="server" /></td></tr>
</table>
<h3><asp:Label id="Label5" runat="server" Text="Add user" /></h3>
<table>
<tr><td><asp:Label id="Label6" runat="server" Text="Username:" /></td><td><asp:TextBox id="txtUserName" runat="server" /></td></tr>
<tr><td><asp:Label id="Label7" runat="server" Text="Password:" /></td><td><asp:TextBox id="txtPassword" runat="server" TextMode="Password" /></td></tr>
<tr><td><asp:Label id="Label8" runat="server" Text="Confirm:" /></td><td><asp:TextBox id="txtConfirm1" runat="server" TextMode="Password" /></td></tr>
<tr><td></td><td><asp:Button id="btnAdd" runat="server" Text="Add" /> <asp:Label id="lblMsg2" runat="server" /></td></tr>
</table>
<h3><asp:Label id="Label9" runat="server" Text="Delete user" /></h3>
<table>
<tr><td><asp:Label id="Label10" runat="server" Text="User:" /></td><td><asp:DropDownList id="ddlUsers" runat="server" /></td></tr>
<tr><td></td><td><asp:Button id="btnDelete" runat="server" Text="Delete" /> <asp:Label id="lblMsg3" runat="server" /></td></tr>
</table>
