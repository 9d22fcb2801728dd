''' <summary>
''' When functions.CheckUser accepts the typed username and password, stores the name in session key
''' User and in the Username value of the Login cookie, then redirects to the album view. Otherwise
''' it only shows an error message and sets neither.
''' </summary>
Public Class login
    Inherits System.Web.UI.UserControl

    Protected WithEvents txtUserName As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPassword As System.Web.UI.WebControls.TextBox
    Protected WithEvents btnLogin As System.Web.UI.WebControls.Button
    Protected WithEvents lblMsg As System.Web.UI.WebControls.Label

    Private Sub btnLogin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLogin.Click
        If functions.CheckUser(txtUserName.Text, txtPassword.Text) Then
            Session("User") = txtUserName.Text
            Response.Cookies("Login")("Username") = txtUserName.Text
            Response.Redirect("default.aspx?show=album")
        Else
            lblMsg.Text = "Wrong username or password!"
        End If
    End Sub

End Class
