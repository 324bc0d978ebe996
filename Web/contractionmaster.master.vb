' Master page that sends exceptions from its init hook to a handler, which shows a message in a
' label or, failing that, writes a red error heading.
Imports System
Imports System.Web
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.WebParts
Imports System.Web.UI.HtmlControls

Partial Class ContractionMaster
    Inherits System.Web.UI.MasterPage

    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        Try

        Catch ex As Exception
            ' Frame 0 of a new stack trace is Page_Init itself, so its name becomes the additional
            ' info.
            ExceptionHandler(ex, New Diagnostics.StackTrace().GetFrame(0).GetMethod.Name)
        End Try

    End Sub


    Private Sub ExceptionHandler(ByVal ex As Exception, Optional ByVal strAdditionalInfo As String = "")

        Try
            lbllblErrorMessge.Text = Services.ErrorHandlingService(ex, strAdditionalInfo)

        Catch exHandleError As Exception
            ' Runs when the error service or label fails; Chr(34) supplies the style attribute's
            ' quotes.
            Response.Write("<h1 style=" + Chr(34) + "font-family: Arial, Helvetica, sans-serif; font-size: 14px; font-weight: bold; color: #FF0000" + Chr(34) + ">Error in Application</h1> <br />" + exHandleError.ToString)

        End Try

    End Sub


End Class
