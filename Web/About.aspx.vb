' Shows the module title, version and build number from HighriseVersionInfo in three labels when
' the page loads. Page_Init passes any caught exception to ExceptionHandler, which reports it
' through the error service and puts the returned text in the title label.
Public Partial Class About
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property

    Protected Sub Page_Init(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Init
        Try

        Catch ex As Exception
            ' Frame 0 of a new StackTrace is the current method, so the name passed along is
            ' Page_Init.
            ExceptionHandler(ex, New StackTrace().GetFrame(0).GetMethod().Name)
        End Try
    End Sub

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        lblTitle.Text = HighriseVersionInfo.Title
        lblVersion.Text = HighriseVersionInfo.ModuleVersion
        lblBuild.Text = HighriseVersionInfo.BuildNumber
    End Sub

    Private Sub ExceptionHandler(ex As Exception, Optional ByVal strAdditionalInfo As String = "")
        Try
            ' Overwrites the title label with whatever text the service returns.
            lblTitle.Text = Services.ErrorHandlingService(ex, strAdditionalInfo)
        Catch ex1 As Exception
            ' Reached only when the error service itself throws, so the second exception's full
            ' text is written straight into the response.
            Response.Write("<h1 style=""font-family: Arial, Helvetica, sans-serif; font-size: 14px; font-weight: bold; color: #FF0000"">Error in Application</h1> <br />" & _
                      ex1.ToString)


        End Try
    End Sub

End Class
