' Access-denied page whose continue link redirects the user to the library home page.
Imports System.Web.UI


Partial Public Class AccessDenied
    Inherits System.Web.UI.Page

    Protected Sub lnkcontinue_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkcontinue.Click
        Response.Redirect("~\Master Library\Home.aspx")
    End Sub
End Class
