''' <summary>
''' On each load, shows the picture at the URL an earlier request stored in session key imageUrl.
''' </summary>
Public Class image
    Inherits System.Web.UI.UserControl

    Protected WithEvents imgPicture As System.Web.UI.WebControls.Image

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        imgPicture.ImageUrl = CStr(Session("imageUrl"))
    End Sub

End Class
