Imports System.IO
Imports System.Text.RegularExpressions
Imports Xunit

<Collection("site")>
Public Class AlbumTests
    Private ReadOnly objSite As SiteFixture

    Public Sub New(ByVal objSiteIn As SiteFixture)
        objSite = objSiteIn
        ' xUnit builds a new instance for each test, so this runs before every test. It makes
        ' album first with pictures 1 to 3, second with picture 4, and an empty folder. Each
        ' picture N is the pair Nthu.jpg and Nimg.jpg.
        Dim strAlbums As String = Path.Combine(objSite.Root, "albums")
        For Each strPicture As String In {"first/1", "first/2", "first/3", "second/4"}
            Directory.CreateDirectory(Path.Combine(strAlbums, Path.GetDirectoryName(strPicture)))
            File.WriteAllText(Path.Combine(strAlbums, strPicture & "thu.jpg"), "")
            File.WriteAllText(Path.Combine(strAlbums, strPicture & "img.jpg"), "")
        Next
        Directory.CreateDirectory(Path.Combine(strAlbums, "empty"))
    End Sub

    ' The selected album, then the pictures whose thumbnails link to ShowImage with their img file.
    Private Shared Function Shown(ByVal strHtml As String) As String
        ' Group 1 is the folder name at the end of the selected option's path. For example,
        ' ".../albums/first" gives "first".
        Dim strAlbum As String = Regex.Match(strHtml, "selected=""selected"" value=""[^""]*/albums/([^""]*)""").Groups(1).Value
        Dim strShown As String = strAlbum & ":"
        ' The \1 back-reference requires that the thumbnail have the same number as the linked
        ' picture. \d allows single-digit numbers only.
        For Each objMatch As Match In Regex.Matches(strHtml, "ShowImage\('albums/" & strAlbum & "/(\d)img\.jpg'\)><IMG SRC='albums/" & strAlbum & "/\1thu\.jpg'")
            strShown &= objMatch.Groups(1).Value
        Next
        Return strShown
    End Function

    Private Function OpenAlbum(ByVal strAlbum As String) As Browser
        Dim objBrowser As New Browser(objSite)
        ' Posts back only when another album is selected, because choosing the value already
        ' selected would not change the list.
        If Not Shown(objBrowser.Open("host.aspx?show=album")).StartsWith(strAlbum & ":") Then
            ' The list values are full folder paths, so the value is built from the site root.
            objBrowser.Change("ddlAlbum", Path.Combine(objSite.Root, "albums", strAlbum))
        End If
        Return objBrowser
    End Function

    <Fact>
    Public Sub AlbumListNamesTheFoldersAndEachAlbumShowsItsThumbnails()
        Dim strHtml As String = New Browser(objSite).Open("host.aspx?show=album")
        For Each strAlbum As String In {"first", "second", "empty"}
            Assert.Contains(">" & strAlbum & "</option>", strHtml)
        Next

        ' Substring(6) drops "first:" and the digits are sorted, so the listing order does not
        ' matter. For example, "first:312" becomes "first:123".
        Assert.Equal("first:123", "first:" & String.Concat(Shown(OpenAlbum("first").Html).Substring(6).OrderBy(Function(c) c)))
        Assert.Equal("second:4", Shown(OpenAlbum("second").Html))
        Assert.DoesNotContain("<table", OpenAlbum("empty").Html)
    End Sub

    <Fact>
    Public Sub OneRowOfTwoColumnsMakesTwoPagesToStepThrough()
        Dim objBrowser As Browser = OpenAlbum("first")
        ' One row by two columns gives two pictures a page. Album first has three pictures, so it
        ' needs two pages.
        objBrowser.Change("ddlRows", "1")
        objBrowser.Change("ddlColumns", "2")
        Dim strPages As String = Regex.Match(objBrowser.Html, "ddlPage""[^>]*>(.*?)</select>", RegexOptions.Singleline).Groups(1).Value
        Assert.Equal(2, Regex.Matches(strPages, "<option").Count)

        Dim strPage1 As String = Shown(objBrowser.Html)
        Assert.Equal(2, strPage1.Length - "first:".Length)
        ' An image button posts its click point as name.x and name.y. FieldName keeps the ".x" or
        ' ".y" after it finds the full name.
        Dim strPage2 As String = Shown(objBrowser.PostBack("ibtnForward.x", "5", "ibtnForward.y", "5"))
        Assert.Equal(1, strPage2.Length - "first:".Length)
        ' The picture on page 2 must not also appear on page 1.
        Assert.DoesNotContain(strPage2.Substring(6), strPage1)
        Assert.Equal(strPage1, Shown(objBrowser.PostBack("ibtnBack.x", "5", "ibtnBack.y", "5")))
    End Sub

    <Fact>
    Public Sub ImageShowsThePictureOfItsUrl()
        ' With show=image, the host page puts url into the session before it loads the image
        ' control.
        Dim strHtml As String = New Browser(objSite).Open("host.aspx?show=image&url=albums/first/2img.jpg")
        Assert.Matches("<img [^>]*src=""albums/first/2img.jpg""", strHtml)
    End Sub

    <Fact>
    Public Sub HelpRendersTheHelpText()
        Assert.Contains("Click a thumbnail to open the picture", New Browser(objSite).Open("host.aspx?show=help"))
    End Sub
End Class
