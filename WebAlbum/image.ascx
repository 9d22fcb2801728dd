<%@ Control AutoEventWireup="false" Inherits="WebAlbum.image" %>
<asp:Image id="imgPicture" runat="server" />
