<%@ Page AutoEventWireup="false" Inherits="WebAlbum._default" %>
<html>
<head>
<title>WebAlbum</title>
<script type="text/javascript">
function ShowImage(url) { window.open('default.aspx?show=image&url=' + url); }
</script>
</head>
<body>
<form runat="server">
<table id="Table2" runat="server" width="100%">
<tr>
<td><asp:HyperLink id="hlAlbum" runat="server" Text="Album" /></td>
<td>|</td>
<td><asp:HyperLink id="hlAdmin" runat="server" Text="Admin" /></td>
<td>|</td>
<td><asp:HyperLink id="hlHelp" runat="server" Text="Help" /></td>
<td>|</td>
<td><asp:HyperLink id="hlLogout" runat="server" Text="Logout" /></td>
</tr>
<tr><td colspan="7"><asp:PlaceHolder id="PH2" runat="server" /></td></tr>
</table>
<asp:PlaceHolder id="PH1" runat="server" />
</form>
</body>
</html>
