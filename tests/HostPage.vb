' The test host page (host.aspx): it begins behind the licence check and loads the control that
' show= names, as default.aspx.vb does after the check.
Public Class HostPage
    Inherits System.Web.UI.Page

    Protected WithEvents PH1 As System.Web.UI.WebControls.PlaceHolder

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Request.QueryString("show") = "image" Then Session.Add("imageUrl", Request.QueryString("url"))
        PH1.Controls.Add(LoadControl(Request.QueryString("show") & ".ascx"))
    End Sub

End Class
