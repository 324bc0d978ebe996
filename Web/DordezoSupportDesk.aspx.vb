' The page shows a stored error message on load and, when the login-again link is clicked, sends
' the user on to a module's landing page. Page_Init adds stylesheet and script references to the
' header from a list that ResourceFactory fills. RedirectToModules finds the module row by id,
' builds an absolute URL from the current request's scheme and authority, and appends an encrypted
' string built from session values by GetModuleURLQueryString. Errors during init go through
' ExceptionHandler, which shows the error service's text, or writes a plain error heading if that
' service throws.
Imports System.Web.UI.WebControls
Imports System.Web
Imports System.Web.SessionState

Imports System.Net
Imports System.Net.Dns
Imports System.Web.UI.HtmlControls
Imports DataAccessLayer

Partial Public Class DordezoSupportDesk
    Inherits PageBase
    Implements IRequiresSessionState

    ''' <summary>
    ''' Home Redirect Button
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub lbtnLoginAgain_Click(ByVal sender As Object, ByVal e As EventArgs) Handles lbtnLoginAgain.Click
        RedirectToModules(Constants.MODULE_ID)

    End Sub

    Private Function GetModuleURLQueryString() As String
        Dim objUrlMsg As New URLMessage
        ' Session entries read with ToString() must exist, or a NullReferenceException is raised
        ' before encryption. The encrypted result is appended directly after the landing page
        ' name, and no separator is added here.
        Return objUrlMsg.Encrypt("username=" & Me.Session("UserName") & "&RoleId=" & Me.Session("RoleId").ToString() & "&RoleName=" & Me.Session("RoleName").ToString & "&GUID=" & SessionManager.GUID & "&UserId=" & Me.Session("UserId") & "&LogID=" & Me.Session("LogID") & "&Modules=" & Me.Session("Modules") & "&LicenseKey=" & Me.Session("LicenseKey").ToString() & "&Currency=" & Me.Session("Currency").ToString() + "&Time=" + (Date.Now).ToString() + "&Group_Code=" + Session("Group_Code") + "&BrowserFingerPrintKey=" + Me.Session("BrowserFingerPrintKey").ToString() + "&IPAddress=" + Me.Session("IPAddress").ToString() + "&MachineName=" + Me.Session("MachineName").ToString() + "&Browser=" + Me.Session("Browser").ToString())
    End Function

    Private Sub RedirectToModules(ByVal intModuleNo As Integer)
        Dim foundModule() As DataRow
        Dim strModuleName As String
        Dim strRedirectUrl As String = ""
        Dim objCloud = New AdminConfigServiceProxy.AdminConfigService
        Dim dcAdminconfig As New DataAccessLayer.DataAccess
        Dim dtModules As New DataTable()
        dtModules = dcAdminconfig.GetModules()
        ' If no row has this Module_Id, foundModule is empty and the indexing on the next line
        ' throws.
        foundModule = dtModules.Select("Module_Id=" & intModuleNo)
        strModuleName = foundModule(0)("Virtual_Directory").ToString().Trim
        Dim strLandingPageUrl As String = foundModule(0)("Landing_Page").ToString().Trim
        If intModuleNo = Constants.MODULE_ID Then  'Dordezo Modules
            strRedirectUrl = HttpContext.Current.Request.Url.Scheme & "://" & HttpContext.Current.Request.Url.Authority & "/" & strModuleName.Trim & "/Master%20Library/" & strLandingPageUrl & GetModuleURLQueryString()
        Else
            strRedirectUrl = HttpContext.Current.Request.Url.Scheme & "://" & HttpContext.Current.Request.Url.Authority & "/" & strModuleName.Trim & "/" & strLandingPageUrl & GetModuleURLQueryString()
        End If
        ' Passing False means the current response is not ended, so the rest of the page lifecycle
        ' still runs after the redirect is set.
        Response.Redirect(strRedirectUrl, False)


    End Sub


    ''' <summary>
    '''  Page Load Function for Dordezo Support Desk
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The label is cleared on every load so that a message from an earlier request is not
        ' shown again.
        lbllblErrorMessge.Text = ""
        Dim strComputerName As String = Dns.GetHostName()
        Dim arrIPAddresses As IPAddress() = Dns.GetHostAddresses(strComputerName)
        Dim strIp As String
        ' The second address is chosen when the host reports more than one, otherwise the first.
        ' An empty list would make index 0 throw.
        If (arrIPAddresses.Length > 1) Then
            strIp = arrIPAddresses(1).ToString()
        Else
            strIp = arrIPAddresses(0).ToString()
        End If


        ' The ErrorLogInfo setting must exist and convert to Boolean, for example "True", or this
        ' line throws before the session message is read.
        If CType(System.Configuration.ConfigurationManager.AppSettings("ErrorLogInfo").ToString(), Boolean) Then
            If System.Web.HttpContext.Current.Session("ErrorMessage") IsNot Nothing Then
                lbllblErrorMessge.Text = System.Web.HttpContext.Current.Session("ErrorMessage")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Dynamic Reference Binding Function
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub Page_Init(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Init
        Try
            Dim lstResourceURL As New List(Of ResourceURL)
            ' lstResourceURL is filled only through the ResourceFactory constructor; if it adds nothing, the
            ' header gets no entries.
            Dim objResourceFactory As New ResourceFactory(lstResourceURL)
            For Each RU As ResourceURL In lstResourceURL
                If (RU.ResourceType = "text/css") Then
                    Dim objHtmlLink As New HtmlLink
                    objHtmlLink.Href = RU.ResourceHref
                    objHtmlLink.Attributes.Add("rel", RU.ResourceRel)
                    objHtmlLink.Attributes.Add("type", RU.ResourceType)
                    Page.Header.Controls.Add(objHtmlLink)
                End If

                If (RU.ResourceType = "text/javascript") Then
                    Dim script As New HtmlGenericControl("script")
                    script.Attributes("type") = RU.ResourceType
                    script.Attributes("src") = RU.ResourceHref
                    Page.Header.Controls.Add(script)
                End If
            Next
        Catch ex As Exception
            ' Frame 0 of a new stack trace is this method, so "Page_Init" is passed as the
            ' additional info.
            ExceptionHandler(ex, New StackTrace().GetFrame(0).GetMethod().Name)
        End Try
    End Sub

    Private Sub ExceptionHandler(ByVal ex As Exception, Optional ByVal strAdditionalInfo As String = "")
        Try
            lbllblErrorMessge.Text = Services.ErrorHandlingService(ex, strAdditionalInfo)
        Catch exp As Exception
            ' Reached only when the error service itself fails. The exception text is written
            ' straight into the response.
            Me.Response.Write("<h1 style=""font-family: Arial, Helvetica, sans-serif; font-size: 14px; font-weight: bold; color: #FF0000"">Error in Application</h1> <br />" & exp.ToString)

        End Try
    End Sub
End Class
