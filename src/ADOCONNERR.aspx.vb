Public Class ADOCONNERR
    Inherits System.Web.UI.Page

    Protected WithEvents Label1 As System.Web.UI.WebControls.Label

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Shows the message that the page which could not reach the database left in ADOCONNERRCHAR.
        Label1.Text = ADOCONNERRCHAR
    End Sub
End Class
