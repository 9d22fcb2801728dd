<%@ Control AutoEventWireup="false" Inherits="WebAlbum.album" %>
<asp:Label id="Label4" runat="server" Text="Album:" />
<asp:DropDownList id="ddlAlbum" runat="server" AutoPostBack="True" />
<asp:ImageButton id="ibtnBack" runat="server" ImageUrl="blank.gif" AlternateText="Back" Width="20" Height="20" BorderWidth="1" />
<asp:ImageButton id="ibtnForward" runat="server" ImageUrl="blank.gif" AlternateText="Forward" Width="20" Height="20" BorderWidth="1" />
<asp:Label id="Label1" runat="server" Text="Page:" />
<asp:DropDownList id="ddlPage" runat="server" AutoPostBack="True" />
<asp:Label id="Label3" runat="server" Text="Rows:" />
<asp:DropDownList id="ddlRows" runat="server" AutoPostBack="True" />
<asp:Label id="Label2" runat="server" Text="Columns:" />
<asp:DropDownList id="ddlColumns" runat="server" AutoPostBack="True" />
<asp:Panel id="Panel1" runat="server"><asp:PlaceHolder id="PH1" runat="server" /></asp:Panel>
