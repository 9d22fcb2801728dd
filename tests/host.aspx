<%@ Page AutoEventWireup="false" Inherits="WebAlbumTests.HostPage" %>
<html><body><form runat="server"><asp:PlaceHolder id="PH1" runat="server" /></form></body></html>
