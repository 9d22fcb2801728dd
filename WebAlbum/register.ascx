<%@ Control %>
<p>This copy of WebAlbum is not registered.</p>
<p>Put your registration key into the RegKey setting of web.config.</p>
