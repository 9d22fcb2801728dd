Imports System.Drawing
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports WebAlbumClass
''' <summary>
''' Serves the site's sections from one page, picking a user control by the show query value and
''' placing it in PH1 or PH2.
''' </summary>
Public Class _default
    Inherits System.Web.UI.Page

    Private objButton As ImageButton
    Private strSQLStavek As String
    Private strDataBaseName As String

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents hlLogout As System.Web.UI.WebControls.HyperLink
    Protected WithEvents hlAdmin As System.Web.UI.WebControls.HyperLink
    Protected WithEvents hlAlbum As System.Web.UI.WebControls.HyperLink
    Protected WithEvents hlHelp As System.Web.UI.WebControls.HyperLink
    Protected WithEvents Table1 As System.Web.UI.HtmlControls.HtmlTable
    Protected WithEvents Table2 As System.Web.UI.HtmlControls.HtmlTable
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents PH1 As System.Web.UI.WebControls.PlaceHolder
    Protected WithEvents PH2 As System.Web.UI.WebControls.PlaceHolder
    Protected WithEvents Process1 As System.Diagnostics.Process

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        Dim mainObj As clsMain
        ' Table2 holds the navigation links; it stays hidden for the register, login and logout
        ' views, which all return before it is made visible again.
        Dim objTable As HtmlTable = Me.FindControl("Table2")

        objTable.Visible = False

        mainObj = New clsMain

        ' The site goes on only when the MD5 hash of the GUID setting from clsMain equals the
        ' RegKey app setting; otherwise just the register control is shown.
        If System.Web.Security.FormsAuthentication.HashPasswordForStoringInConfigFile(mainObj.GetSettings("GUID"), "MD5") <> _
           System.Configuration.ConfigurationSettings.AppSettings.Item("RegKey") Then
            PH1.Controls.Add(LoadControl("register.ascx"))
            Exit Sub
        End If

        ' A missing show value, and any section other than login or logout requested without a
        ' User in the session, both send the browser to the login view.
        If Request.QueryString("show") = "" Then Response.Redirect("default.aspx?show=login")
        If Request.QueryString("show") <> "login" And Request.QueryString("show") <> "logout" Then
            If CStr(Session("User")) = "" Then
                Response.Redirect("default.aspx?show=login")
            End If
        End If

        Dim objCookie As HttpCookie

        ' Album, admin and image controls go into PH2 and help into PH1, and the chosen section's
        ' link is shaded dark gray; for image the url query value is also kept in the session
        ' under imageUrl.
        Select Case Request.QueryString("show")
            Case "login"
                PH1.Controls.Add(LoadControl("login.ascx"))
                Exit Sub
            Case "logout"
                PH1.Controls.Add(LoadControl("login.ascx"))

                ' Delete cookies and end the login
                Session.Remove("User")
                ' Logging out also expires the Login cookie by sending it back dated one day in
                ' the past, which makes the browser delete it.
                objCookie = Request.Cookies("Login")
                If Not IsNothing(objCookie) Then
                    objCookie.Expires = Now.AddDays(-1)
                    Response.AppendCookie(objCookie)
                End If
                Exit Sub
            Case "album"
                hlAlbum.BackColor = Color.DarkGray

                PH2.Controls.Add(LoadControl("album.ascx"))

            Case "admin"
                hlAdmin.BackColor = Color.DarkGray
                PH2.Controls.Add(LoadControl("admin.ascx"))

            Case "help"
                hlHelp.BackColor = Color.DarkGray
                PH1.Controls.Add(LoadControl("help.ascx"))

            Case "image"
                PH2.Controls.Add(LoadControl("image.ascx"))
                Session.Add("imageUrl", Request.QueryString("url"))
        End Select

        hlAlbum.NavigateUrl = "default.aspx?show=album"
        hlAdmin.NavigateUrl = "default.aspx?show=admin"
        hlHelp.NavigateUrl = "default.aspx?show=help"
        hlLogout.NavigateUrl = "default.aspx?show=logout"

        objTable.Visible = True

        ' Users other than admin do not see the third and fourth cells of the first row of Table2.
        If CStr(Session("User")) <> "admin" Then
            objTable.Rows(0).Cells(2).Visible = False
            objTable.Rows(0).Cells(3).Visible = False
        End If

    End Sub
End Class
