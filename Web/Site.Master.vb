' Master page for login pages that builds a ResourceFactory with an empty list of extra resource
' URLs during Init, and shows any failure in the page's message label through ExceptionHandler.
Imports Microsoft.VisualBasic

Public Class LoginMaster
    Inherits System.Web.UI.MasterPage

    Protected WithEvents Link1 As System.Web.UI.HtmlControls.HtmlLink
    Protected WithEvents Head1 As System.Web.UI.HtmlControls.HtmlHead
    Protected WithEvents ScriptManager1 As System.Web.UI.ScriptManager
    Protected WithEvents lblMasterMsg As System.Web.UI.WebControls.Label
    Protected WithEvents contentLogin As System.Web.UI.WebControls.ContentPlaceHolder
    Protected WithEvents form1 As System.Web.UI.HtmlControls.HtmlForm

#Region "Methods"

    ''' <summary>
    ''' Shows the message returned by Services.ErrorHandlingService in lblMasterMsg. If that call or
    ''' the label assignment throws, it writes a red heading and the second exception's full text
    ''' straight into the response instead.
    ''' </summary>
    Private Sub ExceptionHandler(ByVal ex As Exception, Optional ByVal strAdditionalInfo As String = "")
        Try
            lblMasterMsg.Text = Services.ErrorHandlingService(ex, strAdditionalInfo)
        Catch ex2 As Exception
            Response.Write("<h1 style=""font-family: Arial, Helvetica, sans-serif; font-size: 14px; font-weight: bold; color: #FF0000"">Error in Application</h1> <br />" & ex2.ToString())
        End Try
    End Sub

#End Region

#Region "Event Handlers"

    Protected Sub Page_Init(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Init
        Try
            Dim lstExtra As New List(Of ResourceURL)
            ' The list is empty, so no extra resources are supplied, and the factory is not stored
            ' anywhere.
            Dim css As New ResourceFactory(lstExtra)
        Catch ex As Exception
            ' Frame 0 of a new stack trace is Page_Init itself, so its name is passed as the
            ' additional info.
            ExceptionHandler(ex, New System.Diagnostics.StackTrace().GetFrame(0).GetMethod().Name)
        End Try
    End Sub

    Protected Sub LoginMaster_Load(sender As Object, e As System.EventArgs) Handles Me.Load

    End Sub

#End Region 'Event Handlers

End Class
