Imports Xunit

<Collection("site")>
Public Class DefaultPageTests
    Private ReadOnly objSite As SiteFixture

    Public Sub New(ByVal objSiteIn As SiteFixture)
        objSite = objSiteIn
    End Sub

    <Fact>
    Public Sub NewUserSeesTheRegistrationNoticeAndNoNavigation()
        Dim strHtml As String = New Browser(objSite).Open("default.aspx")
        ' A browser that has not registered sees the notice, with no album link and no login
        ' control.
        Assert.Contains("not registered", strHtml)
        Assert.DoesNotContain("hlAlbum", strHtml)
        Assert.DoesNotContain("login", strHtml)
    End Sub
End Class

''' <summary>
''' Not in the "site" collection: it uses WebAlbumClass.clsMain directly, without the server.
''' </summary>
Public Class clsMainTests
    <Fact>
    Public Sub CheckSettingsStoresOneGuidAndSetGuidReplacesIt()
        Dim objMain As New WebAlbumClass.clsMain
        objMain.CheckSettings()
        Dim strId As String = objMain.GetSettings("GUID")
        ' Comparing with the value returned for a missing key proves that a GUID was really
        ' stored.
        Assert.NotEqual(objMain.GetSettings("no such key"), strId)
        objMain.CheckSettings()
        ' A second CheckSettings must keep the stored GUID, and SetGUID must replace it.
        Assert.Equal(strId, objMain.GetSettings("GUID"))
        objMain.SetGUID()
        Assert.NotEqual(strId, objMain.GetSettings("GUID"))
    End Sub
End Class
