<%@ Application Inherits="WebAlbum.Global" %>
