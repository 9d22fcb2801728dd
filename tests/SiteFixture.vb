Imports System.IO
Imports System.Net
Imports System.Net.Http
Imports System.Net.Sockets
Imports System.Text.RegularExpressions
Imports Xunit

' Serves a temporary copy of the built site, with host.aspx, through start.sh on free loopback ports.
Public Class SiteFixture
    Implements IDisposable

    ''' <summary>
    ''' A random folder under the temp path, so each fixture starts from its own copy of the site
    ''' and its users.xml.
    ''' </summary>
    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Public ReadOnly Url As String
    Private ReadOnly objServer As Process

    Public Sub New()
        Dim strRepo As String = AppDomain.CurrentDomain.BaseDirectory
        ' Walks up from the test binary's folder to the first folder holding start.sh. TrimEnd
        ' makes GetDirectoryName go up one level, for example from "/r/tests/bin/" to "/r/tests".
        Do Until File.Exists(Path.Combine(strRepo, "start.sh"))
            strRepo = Path.GetDirectoryName(strRepo.TrimEnd("/"c))
        Loop
        ' Root does not exist yet, so cp -r creates it as the copy. Waiting lets the copies below
        ' find its bin folder.
        Process.Start("cp", "-r " & Path.Combine(strRepo, "WebAlbum") & " " & Root).WaitForExit()
        File.Copy(Path.Combine(strRepo, "tests/host.aspx"), Path.Combine(Root, "host.aspx"))
        ' Copying the test assembly into bin lets host.aspx find its HostPage class.
        File.Copy(GetType(SiteFixture).Assembly.Location, Path.Combine(Root, "bin/WebAlbumTests.dll"))

        Dim intPort As Integer = FreePort()
        Url = "http://127.0.0.1:" & intPort & "/"
        ' setsid makes start.sh the leader of a new process group, so Dispose can stop it with
        ' everything it started. A second free port is passed as well.
        objServer = Process.Start("setsid", Path.Combine(strRepo, "start.sh") & " " & Root & " " & intPort & " " & FreePort())
        Dim objBrowser As New Browser(Me)
        ' Retries up to 120 times, 500 ms apart, which is about a minute. A refused connection
        ' surfaces from .Result as an AggregateException and is only retried.
        For intTry As Integer = 1 To 120
            Try
                objBrowser.Open("default.aspx")
                If objBrowser.Response.StatusCode = HttpStatusCode.OK Then Exit Sub
            Catch ex As AggregateException
            End Try
            Threading.Thread.Sleep(500)
        Next
        Throw New Exception("the site did not start")
    End Sub

    Private Shared Function FreePort() As Integer
        ' Port 0 lets the OS pick a free port. The port is released at once, so the server binds
        ' it later.
        Dim objListener As New TcpListener(IPAddress.Loopback, 0)
        objListener.Start()
        FreePort = CType(objListener.LocalEndpoint, IPEndPoint).Port
        objListener.Stop()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' "-- -Id" names the whole process group instead of the single process.
        Process.Start("kill", "-TERM -- -" & objServer.Id).WaitForExit()
        Directory.Delete(Root, True)
    End Sub
End Class

''' <summary>
''' Binds the name "site" to SiteFixture. xUnit creates it once for all classes in that collection
''' and disposes it after them.
''' </summary>
<CollectionDefinition("site")>
Public Class SiteCollection
    Implements ICollectionFixture(Of SiteFixture)
End Class

' One user's session on the site: keeps its cookies and the last page, and posts that page back.
Public Class Browser
    Public ReadOnly Cookies As New CookieContainer
    Public Response As HttpResponseMessage
    Public Html As String
    Private ReadOnly objClient As HttpClient
    Private strPath As String

    Public Sub New(ByVal objSite As SiteFixture)
        ' Redirects are not followed, so tests can inspect 302 responses. The shared
        ' CookieContainer carries the session and Login cookies between requests.
        objClient = New HttpClient(New HttpClientHandler With {.CookieContainer = Cookies, .AllowAutoRedirect = False})
        objClient.BaseAddress = New Uri(objSite.Url)
    End Sub

    Public Function Open(ByVal strPathIn As String) As String
        ' Remembers the path so that PostBack submits back to the page last opened.
        strPath = strPathIn
        Return Read(objClient.GetAsync(strPath).Result)
    End Function

    Public Function LogIn(ByVal strUser As String, ByVal strPassword As String) As Browser
        Open("host.aspx?show=login")
        PostBack("txtUserName", strUser, "txtPassword", strPassword, "btnLogin", "Login")
        Return Me
    End Function

    ' Each field is named by the end of its name, then its value; the hidden fields go back as they came.
    Public Function PostBack(ByVal ParamArray arrFields() As String) As String
        Dim dicForm As New Dictionary(Of String, String)
        ' Carries back the hidden fields of the last page, such as view state, HTML-decoded
        ' because attribute values arrive encoded. The pattern expects type before name and value
        ' after it.
        For Each objMatch As Match In Regex.Matches(Html, "<input type=""hidden"" name=""([^""]*)""[^>]*value=""([^""]*)""")
            dicForm(objMatch.Groups(1).Value) = WebUtility.HtmlDecode(objMatch.Groups(2).Value)
        Next
        For intIdx As Integer = 0 To arrFields.Length - 1 Step 2
            ' Arguments come in name/value pairs, so index i is a name and i + 1 is its value.
            dicForm(FieldName(arrFields(intIdx))) = arrFields(intIdx + 1)
        Next
        Return Read(objClient.PostAsync(strPath, New FormUrlEncodedContent(dicForm)).Result)
    End Function

    ' Chooses a value in a list that posts back when it changes.
    Public Function Change(ByVal strList As String, ByVal strValue As String) As String
        ' Fails the test at once if the list does not post back on change.
        Assert.Matches("name=""" & Regex.Escape(FieldName(strList)) & """ onchange=""[^""]*__doPostBack", Html)
        ' __EVENTTARGET holds the list's full name, so the server raises that list's change event.
        Return PostBack("__EVENTTARGET", FieldName(strList), strList, strValue)
    End Function

    Public Function FieldName(ByVal strEnd As String) As String
        Dim arrParts() As String = strEnd.Split("."c)
        ' \b anchors the short name at a word start, and the closing quote makes it end the name.
        ' For example, "txtConfirm" does not match "txtConfirm1". The first match wins, and a name
        ' not found, such as "__EVENTTARGET", is returned as given.
        Dim objMatch As Match = Regex.Match(Html, "name=""([^""]*\b" & arrParts(0) & ")""")
        If Not objMatch.Success Then Return strEnd
        Return objMatch.Groups(1).Value & strEnd.Substring(arrParts(0).Length)
    End Function

    Private Function Read(ByVal objResponse As HttpResponseMessage) As String
        Response = objResponse
        ' .Result blocks until the whole body is read, so Html is complete when callers inspect
        ' it.
        Html = objResponse.Content.ReadAsStringAsync().Result
        Return Html
    End Function
End Class
