Imports System.Net
Imports Xunit

''' <summary>
''' Joining the "site" collection makes this class share the one SiteFixture server with the other
''' site test classes, and xUnit does not run tests of one collection in parallel, so their changes
''' to users.xml cannot interleave.
''' </summary>
<Collection("site")>
Public Class AdminTests
    Private ReadOnly objSite As SiteFixture

    Public Sub New(ByVal objSiteIn As SiteFixture)
        objSite = objSiteIn
    End Sub

    ''' <summary>
    ''' Logs in as admin and opens the admin control in that same session, so the returned browser
    ''' holds the admin page that later postbacks submit.
    ''' </summary>
    Private Function OpenAdmin(ByVal strPassword As String) As Browser
        Dim objBrowser As Browser = New Browser(objSite).LogIn("admin", strPassword)
        objBrowser.Open("host.aspx?show=admin")
        Return objBrowser
    End Function

    ''' <summary>
    ''' Submits the add-user form of the page the browser last loaded and returns the resulting
    ''' HTML, which callers search for the outcome message.
    ''' </summary>
    Private Shared Function AddUser(ByVal objBrowser As Browser, ByVal strUser As String, ByVal strPassword As String, ByVal strConfirm As String) As String
        Return objBrowser.PostBack("txtUserName", strUser, "txtPassword", strPassword, "txtConfirm1", strConfirm, "btnAdd", "Add")
    End Function

    ''' <summary>
    ''' Uses a fresh browser so no earlier session counts. An accepted login answers with a 302
    ''' redirect, while a rejected one re-renders the page with 200.
    ''' </summary>
    Private Function LogsIn(ByVal strUser As String, ByVal strPassword As String) As Boolean
        Return New Browser(objSite).LogIn(strUser, strPassword).Response.StatusCode = HttpStatusCode.Found
    End Function

    <Fact>
    Public Sub AddedUserIsListedLogsInAndIsNotLetIntoAdmin()
        Dim objAdmin As Browser = OpenAdmin("admin")
        Assert.Contains("User added successfully!", AddUser(objAdmin, "anna", "secret", "secret"))
        objAdmin.Open("host.aspx?show=admin")
        Assert.Contains(">anna</option>", objAdmin.Html)
        ' The users file must not hold the password as its plain SHA1 hash in config-file form.
        Assert.DoesNotContain(Web.Security.FormsAuthentication.HashPasswordForStoringInConfigFile("secret", "SHA1"), IO.File.ReadAllText(IO.Path.Combine(objSite.Root, "users.xml")))

        Dim objAnna As Browser = New Browser(objSite).LogIn("anna", "secret")
        Assert.Equal(HttpStatusCode.Found, objAnna.Response.StatusCode)
        objAnna.Open("host.aspx?show=admin")
        ' A logged-in user who is not admin is redirected away from the admin control to the album
        ' view.
        Assert.Equal(HttpStatusCode.Found, objAnna.Response.StatusCode)
        Assert.EndsWith("default.aspx?show=album", objAnna.Response.Headers.Location.ToString())
    End Sub

    <Fact>
    Public Sub WrongNewUsersAreNotAdded()
        Dim strUsersFile As String = IO.Path.Combine(objSite.Root, "users.xml")
        Dim strUsers As String = IO.File.ReadAllText(strUsersFile)
        Dim objAdmin As Browser = OpenAdmin("admin")
        ' A blank name, "Admin" in another letter case and a mismatched confirmation must each be
        ' refused with its own message.
        Assert.Contains("Enter correct username!", AddUser(objAdmin, " ", "secret", "secret"))
        Assert.Contains("Username <I>admin</I> is not allowed!", AddUser(objAdmin, "Admin", "secret", "secret"))
        Assert.Contains("Passwords doesn't match!", AddUser(objAdmin, "bert", "secret", "other"))
        ' The file is compared whole with its earlier text, so none of the refused attempts may
        ' have written anything.
        Assert.Equal(strUsers, IO.File.ReadAllText(strUsersFile))
    End Sub

    <Fact>
    Public Sub AdminChangesThePasswordOnlyWithTheOldOneAndAMatchingPair()
        Dim objAdmin As Browser = OpenAdmin("admin")
        objAdmin.PostBack("txtOldPassword", "wrong", "txtNewPassword", "new", "txtConfirm", "new", "btnSave", "Save")
        Assert.Contains("Wrong <I>Old password</I>!", objAdmin.Html)
        objAdmin.PostBack("txtOldPassword", "admin", "txtNewPassword", "new", "txtConfirm", "other", "btnSave", "Save")
        Assert.Contains("Passwords doesn't match!", objAdmin.Html)
        ' Both refused changes must leave the old password working.
        Assert.True(LogsIn("admin", "admin"))

        objAdmin.PostBack("txtOldPassword", "admin", "txtNewPassword", "new", "txtConfirm", "new", "btnSave", "Save")
        Assert.Contains("Password changed successfully!", objAdmin.Html)
        Assert.False(LogsIn("admin", "admin"))
        Assert.True(LogsIn("admin", "new"))

        ' Sets the password back to "admin", since the other tests sharing this site log in with
        ' it.
        OpenAdmin("new").PostBack("txtOldPassword", "new", "txtNewPassword", "admin", "txtConfirm", "admin", "btnSave", "Save")
        Assert.True(LogsIn("admin", "admin"))
    End Sub

    <Fact>
    Public Sub DeletedUserIsGoneAndCannotLogIn()
        Dim objAdmin As Browser = OpenAdmin("admin")
        AddUser(objAdmin, "carl", "secret", "secret")
        objAdmin.Open("host.aspx?show=admin")
        ' Selects carl and presses Delete in a single postback.
        objAdmin.PostBack("ddlUsers", "carl", "btnDelete", "Delete")
        Assert.DoesNotContain(">carl</option>", objAdmin.Html)
        Assert.False(LogsIn("carl", "secret"))
    End Sub
End Class
