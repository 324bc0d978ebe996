Imports Microsoft.VisualBasic
Imports System.Web
Imports System
Imports System.Net
Imports System.Web.Security
Imports System.Web.UI
Imports UserRightService

''' <summary>
''' Base page whose Page_Load runs Secure on every load. A derived page that overrides Page_Load
''' must call MyBase.Page_Load, or the session and page-right checks never run.
''' </summary>
Public Class PageBase
    Inherits System.Web.UI.Page
    Protected Overridable Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        Secure()
    End Sub
    ''' <summary>
    ''' Restores lost session values from the forms ticket and logs out unauthenticated requests. It
    ''' then sends a session without RoleId to login, and a page right of 0 to the access-denied
    ''' page.
    ''' </summary>
    Private Sub Secure()

        Dim strPage As String
        Dim objLogger As Logger = Logger.GetInstance
        Dim CurrPage As String = HttpContext.Current.Request.RawUrl
        '-------------------CODE FOR SessionTimeOut---------------------------------
        If (HttpContext.Current.User.Identity.IsAuthenticated) Then

            objLogger.WriteToFile(CurrPage & " : Authenticated")
            ' An authenticated request whose session lacks UserId, as when the session ended but
            ' the forms cookie is still valid, gets its values rebuilt from the ticket's UserData.
            If (String.IsNullOrEmpty(Session("UserId"))) Then
                objLogger.WriteToFile(CurrPage & " : Session Empty : assigning from FAT")
                Dim ufi As FormsIdentity
                Dim ticket As FormsAuthenticationTicket
                Dim udata As String
                Dim urlMsg As URLMessage
                ' Assumes forms authentication: this implicit conversion throws when the identity
                ' is not a FormsIdentity.
                ufi = User.Identity
                ticket = ufi.Ticket
                udata = ticket.UserData
                urlMsg = New URLMessage(udata)

                ' GUID goes only to SessionManager, and UserId goes to both stores. Each value is
                ' stored as text, with -1 or an empty string as the fallback.
                SessionManager.GUID = urlMsg.GetParam("GUID", -1).ToString()
                Session("UserId") = urlMsg.GetParam("UserId", "").ToString()
                SessionManager.UserId = urlMsg.GetParam("UserId", "").ToString()
                Session("LogID") = urlMsg.GetParam("LogID", -1).ToString()
                Session("Modules") = urlMsg.GetParam("Modules", "").ToString()
                Session("LicenseKey") = urlMsg.GetParam("LicenseKey", "").ToString()
                Session("Currency") = urlMsg.GetParam("Currency", "").ToString()
                Session("username") = urlMsg.GetParam("UserName", "").ToString()
                Session("RoleId") = urlMsg.GetParam("RoleId", "").ToString()
                Session("RoleName") = urlMsg.GetParam("RoleName", "").ToString()
                Session("Group_Code") = urlMsg.GetParam("Group_Code", "").ToString()
                Session("BrowserFingerPrintKey") = urlMsg.GetParam("BrowserFingerPrintKey", "").ToString()
                Session("IPAddress") = urlMsg.GetParam("IPAddress", "").ToString()
                Session("MachineName") = urlMsg.GetParam("MachineName", "").ToString()
                Session("Browser") = urlMsg.GetParam("Browser", "").ToString()
            End If
        Else
            ' Set before Logout, which reads the flag to pick the session-timeout page. Logout
            ' does not end the response, so the RoleId check below still runs.
            objLogger.WriteToFile(CurrPage & " : Logout - Authentication Ticket Failed")
            Services.IsSessionExpire = True
            Services.Logout()
        End If



        Dim pageName As String
        If (Session("RoleId") Is Nothing) Then
            If (HttpContext.Current.Request.Url.Port.ToString() <> "") Then
                strPage = HttpContext.Current.Request.Url.Scheme & "://" & HttpContext.Current.Request.Url.Host.ToString() & ":" & HttpContext.Current.Request.Url.Port.ToString() & "/highrise/Login.aspx?"
                Response.Redirect(strPage, False)
            Else
                strPage = HttpContext.Current.Request.Url.Scheme & "://" & HttpContext.Current.Request.Url.Host.ToString() & "/highrise/Login.aspx?"
                Response.Redirect(strPage, False)
            End If
        Else


            If (My.User.IsAuthenticated) Then
                Dim strUserId As String
                strUserId = Session("UserId")

                Dim dtSecurity As DataTable
                Dim intModuleId As Integer = Constants.MODULE_ID
                ' Only the text after the last slash is kept, so /app/Admin/Users.aspx gives
                ' Users.aspx, the page name sent to the security lookup.
                Dim pageName1 As String = System.Web.HttpContext.Current.Request.ServerVariables("SCRIPT_NAME").ToString()
                pageName = pageName1.Substring(pageName1.LastIndexOf("/") + 1)

                If Not String.IsNullOrEmpty(strUserId) Then
                    dtSecurity = Services.GetPageSecurityByUserId(strUserId, intModuleId, pageName)
                    dtSecurity = dtSecurity.DefaultView.ToTable()
                    If (dtSecurity.Rows.Count > 0) Then
                        ' Only the first row's Right is checked, and no rows means access is
                        ' allowed. This one-argument Redirect ends the response.
                        If (dtSecurity.Rows(0).Item("Right") = 0) Then
                            Response.Redirect("~/AccessDenied.aspx?")
                        End If
                    End If
                End If
            Else
                If (HttpContext.Current.Request.Url.Port.ToString() <> "") Then
                    strPage = HttpContext.Current.Request.Url.Scheme & "://" & HttpContext.Current.Request.Url.Host.ToString() & ":" & HttpContext.Current.Request.Url.Port.ToString() & "/highrise/Login.aspx?"

                    Response.Redirect(strPage, False)
                Else
                    strPage = HttpContext.Current.Request.Url.Scheme & "://" & HttpContext.Current.Request.Url.Host.ToString() & "/highrise/Login.aspx?"
                    Response.Redirect(strPage, False)
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' True when the project is in the session user's project list. Page methods skip Page_Load,
    ''' so they call this before returning a project's data.
    ''' </summary>
    Protected Shared Function UserCanAccessProject(ByVal ProjNo As Integer) As Boolean
        ' Reads the session through HttpContext because a Shared method has no page instance. A
        ' missing session or UserId returns False without calling the project service.
        Dim objSession As SessionState.HttpSessionState = HttpContext.Current.Session
        If objSession Is Nothing OrElse objSession("UserId") Is Nothing Then
            Return False
        End If
        Dim dtProjects As Data.DataTable = New BusinessLogicLayer.ProjectBL().GetProjectList("", SessionManager.GUID, objSession("UserId").ToString())
        ' ProjNo is placed in the Select filter, so 42 gives ProjNo = 42. A Nothing table or no
        ' match returns False.
        Return dtProjects IsNot Nothing AndAlso dtProjects.Select("ProjNo = " & ProjNo).Length > 0
    End Function
End Class
