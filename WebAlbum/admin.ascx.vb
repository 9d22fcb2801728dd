''' <summary>
''' An admin-only user control that changes the admin's password, adds users and deletes users, all
''' stored in a "Users" table in an XML file. Each handler reads the whole file into a fresh
''' DataSet, edits rows and writes the file back with its schema, so no data is kept between
''' requests. Page_Load blocks other session users and clears the three message labels. The user
''' drop-down is bound on first load and rebound after each delete.
''' </summary>
Public Class admin
    Inherits System.Web.UI.UserControl

    Protected WithEvents Label8 As System.Web.UI.WebControls.Label
    Protected WithEvents Label7 As System.Web.UI.WebControls.Label
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents hlLogout As System.Web.UI.WebControls.HyperLink
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents Label4 As System.Web.UI.WebControls.Label
    Protected WithEvents btnDelete As System.Web.UI.WebControls.Button
    Protected WithEvents Label5 As System.Web.UI.WebControls.Label
    Protected WithEvents Label6 As System.Web.UI.WebControls.Label
    Protected WithEvents Label9 As System.Web.UI.WebControls.Label
    Protected WithEvents Label10 As System.Web.UI.WebControls.Label
    Protected WithEvents btnSave As System.Web.UI.WebControls.Button
    Protected WithEvents txtOldPassword As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNewPassword As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtConfirm As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtUserName As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblMsg1 As System.Web.UI.WebControls.Label
    Protected WithEvents lblMsg2 As System.Web.UI.WebControls.Label
    Protected WithEvents lblMsg3 As System.Web.UI.WebControls.Label
    Protected WithEvents btnAdd As System.Web.UI.WebControls.Button
    Protected WithEvents txtPassword As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtConfirm1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents HyperLink1 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents HyperLink2 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents HyperLink3 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents ddlUsers As System.Web.UI.WebControls.DropDownList

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here

        If Not (CStr(Session("User")) = "admin") Then Response.Redirect("default.aspx?show=album")
        lblMsg1.Text = ""
        lblMsg2.Text = ""
        lblMsg3.Text = ""

        ' On postback the list comes back from view state. Rebinding here would reset the
        ' selection before btnDelete_Click reads it.
        If Not Page.IsPostBack Then FillUsers()

    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        ' The old password must match before any new one is written, even though the session
        ' already proves the admin is logged in.
        If functions.CheckUser(Session("User"), txtOldPassword.Text) Then
            If txtNewPassword.Text = txtConfirm.Text Then
                ' ChangePassword returns True once the file is written, so this message shows
                ' whenever the two entries match.
                If ChangePassword(txtNewPassword.Text) Then
                    lblMsg1.Text = "Password changed successfully!"
                End If
            Else
                lblMsg1.Text = "Passwords doesn't match!"
            End If
        Else
            lblMsg1.Text = "Wrong <I>Old password</I>!"
        End If
    End Sub

    Private Function ChangePassword(ByVal strPasswordIn As String) As Boolean
        Dim dsUsers As New DataSet
        dsUsers.ReadXml(functions.g_strUsersFile)

        Dim dviUsers As DataView = dsUsers.Tables("Users").DefaultView

        ' Doubling single quotes keeps the filter valid: O'Neil becomes 'O''Neil'.
        dviUsers.RowFilter = "username='" & Replace(CStr(Session("User")), "'", "''") & "'"
        ' A nonzero Count converts to True. With no matching row, the file is rewritten unchanged.
        If dviUsers.Count Then
            dviUsers.Item(0).Item("password") = functions.HashPassword(strPasswordIn)
        End If

        ' Writing the schema inline lets the next ReadXml restore the same columns.
        dsUsers.WriteXml(functions.g_strUsersFile, XmlWriteMode.WriteSchema)
        dsUsers = Nothing
        dviUsers = Nothing
        Return True

    End Function

    Private Function AddUser() As Boolean
        Dim dsUsers As New DataSet
        dsUsers.ReadXml(functions.g_strUsersFile)

        ' A nonempty result array means the name is taken. DataSet comparisons ignore case by
        ' default, so "Bob" also blocks "bob".
        If dsUsers.Tables("Users").Select("username='" & Replace(txtUserName.Text, "'", "''") & "'").Length Then
            lblMsg2.Text = "Username already exists!"
            Return False
        End If

        Dim drUsers As DataRow
        drUsers = dsUsers.Tables("Users").NewRow
        ' The raw text is stored, so leading or trailing spaces become part of the name.
        drUsers("username") = txtUserName.Text
        drUsers("password") = functions.HashPassword(txtPassword.Text)
        dsUsers.Tables("Users").Rows.Add(drUsers)
        dsUsers.WriteXml(functions.g_strUsersFile, XmlWriteMode.WriteSchema)
        dsUsers = Nothing
        drUsers = Nothing
        Return True
    End Function

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        ' LTrim only rejects blank input such as "   ". A name like " bob" passes this check.
        If LTrim(txtUserName.Text) = "" Then
            lblMsg2.Text = "Enter correct username!"
            Exit Sub
        End If

        ' LCase blocks "Admin" and "ADMIN" too, which keeps the admin account unique.
        If LCase(txtUserName.Text) = "admin" Then
            lblMsg2.Text = "Username <I>admin</I> is not allowed!"
            Exit Sub
        End If

        If txtPassword.Text <> txtConfirm1.Text Then
            lblMsg2.Text = "Passwords doesn't match!"
            Exit Sub
        End If

        If AddUser() Then
            lblMsg2.Text = "User added successfully!"
        End If
    End Sub

    Private Sub FillUsers()
        Dim dsUsers As New DataSet
        dsUsers.ReadXml(functions.g_strUsersFile)

        Dim dviUsers As DataView = dsUsers.Tables("Users").DefaultView
        ' The admin row is left out of the list, so it can never be chosen for deletion.
        dviUsers.RowFilter = "username <> 'admin'"

        ddlUsers.DataSource = dviUsers
        ddlUsers.DataValueField = "username"
        ddlUsers.DataTextField = "username"
        ddlUsers.DataBind()
        dsUsers = Nothing
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        ' SelectedIndex is -1 when the list has no items.
        If ddlUsers.SelectedIndex = -1 Then Exit Sub

        Dim dsUsers As New DataSet
        dsUsers.ReadXml(functions.g_strUsersFile)

        Dim dviUsers As DataView = dsUsers.Tables("Users").DefaultView

        ' The drop-down value is the username, because DataValueField is set in FillUsers.
        dviUsers.RowFilter = "username = '" & Replace(ddlUsers.SelectedItem.Value, "'", "''") & "'"

        ' Deleting through the filtered view removes the first row matching the exact name.
        If dviUsers.Count Then dviUsers.Delete(0)

        dsUsers.WriteXml(functions.g_strUsersFile, XmlWriteMode.WriteSchema)

        ' Rebinding from the written file makes the deleted name disappear from the list.
        FillUsers()
    End Sub

End Class
