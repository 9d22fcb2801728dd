Imports System.Net
Imports Xunit

<Collection("site")>
Public Class LoginTests
    Private ReadOnly objSite As SiteFixture

    Public Sub New(ByVal objSiteIn As SiteFixture)
        objSite = objSiteIn
    End Sub

    <Fact>
    Public Sub AdminLogsInAndTheAdminControlOpensInTheSameSession()
        Dim objBrowser As Browser = New Browser(objSite).LogIn("admin", "admin")
        ' Browser does not follow redirects, so the 302 status and its Location header stay
        ' visible.
        Assert.Equal(HttpStatusCode.Found, objBrowser.Response.StatusCode)
        Assert.EndsWith("default.aspx?show=album", objBrowser.Response.Headers.Location.ToString())
        ' The cookie stores the name as the subkey pair "Username=admin".
        Assert.Equal("Username=admin", objBrowser.Cookies.GetCookies(New Uri(objSite.Url))("Login").Value)

        objBrowser.Open("host.aspx?show=admin")
        ' The same browser resends the session cookie, so the admin control opens with 200 and no
        ' redirect.
        Assert.Equal(HttpStatusCode.OK, objBrowser.Response.StatusCode)
        Assert.Contains("txtOldPassword", objBrowser.Html)
    End Sub

    <Fact>
    Public Sub WrongPasswordShowsTheMessageAndSetsNothing()
        Dim objBrowser As Browser = New Browser(objSite).LogIn("admin", "wrong")
        ' A rejected login re-renders the page with 200 instead of redirecting, and no Login
        ' cookie may exist.
        Assert.Equal(HttpStatusCode.OK, objBrowser.Response.StatusCode)
        Assert.Contains("Wrong username or password!", objBrowser.Html)
        Assert.Null(objBrowser.Cookies.GetCookies(New Uri(objSite.Url))("Login"))
    End Sub
End Class
