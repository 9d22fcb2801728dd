<%@ Control AutoEventWireup="false" Inherits="WebAlbum.help" %>
<h3>Help</h3>
<p><b>Album</b> shows the pictures of the album chosen in the album list as thumbnails. Rows and Columns set
how many thumbnails a page holds; choose a page in the page list, or step through the pages with the back
and forward buttons.</p>
<p>Click a thumbnail to open the picture in a window of its own.</p>
<p><b>Logout</b> ends your visit; the next one starts at the login.</p>
<p><b>Admin</b> (for the user admin only) changes the admin's password, adds users and deletes them.</p>
