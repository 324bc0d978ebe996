Imports BusinessLogicLayer
Imports System.Text
Imports System.Web.UI
Imports System.Data
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Net
Imports System.Net.NetworkInformation
Imports System.Web.Services
Imports Newtonsoft.Json
Imports System.Web.Security
Imports System.Configuration

Partial Class Master_Library_Home
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Page_Load gets its login state from the URL parameters that URLMessage exposes. When the
    ''' full set is present, it builds a forms-authentication cookie, copies the values into Session
    ''' and SessionManager, and records the login. On every load, it then clears the whole
    ''' application cache.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' The login branch runs only when every listed parameter is non-empty and LogID and
            ' GUID differ from -1. VB's And does not short-circuit, so every GetParam call in the
            ' condition runs each time.
            Dim Param As New URLMessage
            '  Logged By Admin
            If Param.GetParam("UserId", "") <> "" And Param.GetParam("LogID", -1) <> -1 And Param.GetParam("GUID", -1) <> -1 And Param.GetParam("UserName", "") <> "" And Param.GetParam("RoleId", "") <> "" And Param.GetParam("RoleName", "") <> "" And Param.GetParam("Modules", "") <> "" And Param.GetParam("LicenseKey", "") <> "" And Param.GetParam("GUID", -1) <> -1 Then
                Dim streamkey As String = System.Configuration.ConfigurationManager.AppSettings("TokenEndTime").ToString()
                ' A blank TokenEndTime falls back to 20 minutes, and a setting of "30" makes the
                ' ticket expire 30 minutes from now. If the key is missing, ToString throws, and
                ' the general Catch below handles the error.
                Dim Endtime = If(streamkey <> "", System.Convert.ToInt32(streamkey), 20)
                ' The ticket's user data carries the entire raw query string. The ticket is
                ' non-persistent, and its cookie path is the configured forms path.
                Dim Mytick As New Web.Security.FormsAuthenticationTicket(1, Param.GetParam("UserName", "").ToString(), DateTime.Now, DateTime.Now.AddMinutes(Endtime), False, Request.QueryString.ToString, FormsAuthentication.FormsCookiePath)
                Response.Cookies.Add(New HttpCookie(FormsAuthentication.FormsCookieName, FormsAuthentication.Encrypt(Mytick)))
                Session("username") = Param.GetParam("UserName", "").ToString()
                Session("RoleId") = Param.GetParam("RoleId", "").ToString()
                Session("RoleName") = Param.GetParam("RoleName", "").ToString()
                SessionManager.GUID = Param.GetParam("GUID", -1).ToString()
                Session("UserId") = Param.GetParam("UserId", "").ToString()
                Session("LogID") = Param.GetParam("LogID", -1).ToString()
                Session("LicenseKey") = Param.GetParam("LicenseKey", "").ToString()
                Session("Currency") = Param.GetParam("Currency", -1).ToString()
                Session("Modules") = Param.GetParam("Modules", "").ToString()
                Session("userLoggedInAt") = DateTime.UtcNow
                Session("Group_Code") = Param.GetParam("Group_Code", "").ToString()
                Session("BrowserFingerPrintKey") = Param.GetParam("BrowserFingerPrintKey", "").ToString()
                Session("IPAddress") = Param.GetParam("IPAddress", "").ToString()
                Session("MachineName") = Param.GetParam("MachineName", "").ToString()
                Session("Browser") = Param.GetParam("Browser", "").ToString()
                SessionManager.UserId = Param.GetParam("UserId", "").ToString()
                SessionManager.RoleId = Param.GetParam("RoleId", "").ToString()
                SessionManager.LicenseKey = Param.GetParam("LicenseKey", "").ToString()
                Dim LogBL As LoginBL = New LoginBL(System.Configuration.ConfigurationManager.ConnectionStrings("ApplicationServices").ToString())
                ' Passing False to Redirect sets the redirect without ending the response, so the
                ' lines after it still run in this request.
                Response.Redirect("~\Home.aspx", False)
                Dim CompName As String
                ' When the host has more than one address, the second address is used, otherwise
                ' the first. A host with no addresses makes the index throw, and ExceptionHandler
                ' reports it.
                Dim CompIP As IPAddress() = Dns.GetHostAddresses(Dns.GetHostName())
                CompName = ""
                If CompIP.Length > 1 Then
                    CompName = CompIP(1).ToString()
                Else
                    CompName = CompIP(0).ToString()
                End If
                Session("CompName") = CompName
                BusinessLogicLayer.DBConnectionBL.SetConnectionString = System.Configuration.ConfigurationManager.ConnectionStrings("HighriseEnggWebConnectionString").ToString()
                Session("mnuName") = "Project"
                Response.Redirect("~/Master Library/Home.aspx", False)
                ' True is reported as a correct password for the user name just stored in Session.
                UpdateUserInfo(True)
            End If
            ' The connection string is set only on the first request, not on postbacks. The login
            ' branch above may already have set it.
            If Not IsPostBack Then
                BusinessLogicLayer.DBConnectionBL.SetConnectionString = System.Configuration.ConfigurationManager.ConnectionStrings("HighriseEnggWebConnectionString").ToString()
            End If
            ' Every cache entry is removed on each load, including the per-user menu tables that
            ' LoadModuleWiseMenu stores. As a result, the next menu request after any load of this
            ' page goes back to the service.
            Services.IsSessionExpire = True
            Dim enumerator As System.Collections.IDictionaryEnumerator = System.Web.HttpContext.Current.Cache.GetEnumerator
            While enumerator.MoveNext
                System.Web.HttpContext.Current.Cache.Remove(enumerator.Key.ToString)
            End While
        Catch threadAbort As System.Threading.ThreadAbortException
        Catch ex As Exception
            ExceptionHandler(ex, "Default Page Loading Error")
        End Try
    End Sub

    ''' <summary>
    ''' ExceptionHandler adds the session user, company and project to the message, then shows the
    ''' text returned by Services.ErrorHandlingService in lblMessage. If that reporting itself
    ''' throws, a raw red error heading and the secondary exception are written straight to the
    ''' response.
    ''' </summary>
    Private Sub ExceptionHandler(ByVal ex As Exception, ByVal strAdditionalInfo As String)
        Try
            Dim comments As New StringBuilder
            comments.Append("User=" & Session("username"))
            comments.Append("; CurrentCompany=" & Session("CurrentCompany"))
            comments.Append("; CurrentProject=" & Session("CurrentProject"))
            If strAdditionalInfo.Length > 0 Then comments.Append("; Additional Info=" & strAdditionalInfo)
            lblMessage.Text = Services.ErrorHandlingService(ex, comments.ToString())
        Catch exE As Exception
            Response.Write("<h1 style=""font-family: Arial, Helvetica, sans-serif; font-size: 14px; font-weight: bold; color: #FF0000"">Error in Application</h1> <br />" + exE.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Page_PreInit runs before Page_Load and uses a looser check: it only requires the six
    ''' parameters to be non-Nothing, so empty values still pass. It issues a persistent auth cookie
    ''' through SetAuthCookie rather than a custom ticket.
    ''' </summary>
    Protected Sub Page_PreInit(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreInit
        Dim Param As New URLMessage
        If Not Param.GetParam("UserId", Nothing) Is Nothing And Not Param.GetParam("GUID", Nothing) Is Nothing And Not Param.GetParam("UserName", Nothing) Is Nothing And Not Param.GetParam("RoleId", Nothing) Is Nothing And Not Param.GetParam("RoleName", Nothing) Is Nothing And Not Param.GetParam("LogID", Nothing) Is Nothing Then
            Web.Security.FormsAuthentication.SetAuthCookie(Param.GetParam("UserName", Nothing).ToString(), True)
            SessionManager.GUID = Param.GetParam("GUID", Nothing).ToString()
            Session("UserId") = Param.GetParam("UserId", Nothing).ToString()
            Session("LogID") = Param.GetParam("LogID", Nothing).ToString()
            Session("username") = Param.GetParam("UserName", Nothing).ToString()
            Session("RoleId") = Param.GetParam("RoleId", Nothing).ToString()
            Session("RoleName") = Param.GetParam("RoleName", Nothing).ToString()
            Dim objService As New AlertService.Service1
            Dim objDt As New DataTable
            ' The GUID is read from Session("GUID") and passed to the alert service. When the
            ' result has no rows, SessionManager.EventList keeps its previous value.
            objDt = objService.Get_EventList(Session("GUID"))
            If objDt.Rows.Count > 0 Then
                SessionManager.EventList = objDt.Rows(0)("EventList").ToString()
            End If
            ' Because the response is not ended, Page_Load still runs after this redirect is set.
            Response.Redirect("~\Master Library\Home.aspx", False)
        End If
    End Sub

    ''' <summary>
    ''' UpdateUserInfo sends the membership update with application name "/", locked-out set to True
    ''' and the current UTC time for all three dates. The attempt limits come from configuration,
    ''' and a missing setting converts to 0.
    ''' </summary>
    Protected Sub UpdateUserInfo(ByVal IsPasswordCorrect As Boolean)
        Try
            Dim objLicenseSubscriptionBL As New BusinessLogicLayer.LicenseSubscriptionBL()
            Dim ApplicationName As String = "/"
            ' If no username is in Session, ToString throws. The Catch below then reports the
            ' error with empty additional info, so only the session context is logged.
            Dim UserName As String = Session("username").ToString()
            Dim IsUserLockedOut As Boolean = True
            Dim MaxInvalidPasswordAttempts As Int32 = System.Convert.ToInt32(System.Configuration.ConfigurationManager.AppSettings("MaxInvalidPasswordAttempts"))
            Dim PasswordAttemptWindowStart As Int32 = System.Convert.ToInt32(System.Configuration.ConfigurationManager.AppSettings("PasswordAttemptWindow"))
            Dim CurrentTime As DateTime = System.DateTime.UtcNow
            Dim LastPasswordChangedDate As DateTime = System.DateTime.UtcNow
            Dim LastLoginDate As DateTime = System.DateTime.UtcNow
            objLicenseSubscriptionBL.Membership_UpdateUserInfo(ApplicationName, UserName, IsPasswordCorrect, IsUserLockedOut, MaxInvalidPasswordAttempts, PasswordAttemptWindowStart, CurrentTime, LastPasswordChangedDate, LastLoginDate)
        Catch ex As Exception
            Dim comments As New StringBuilder
            ExceptionHandler(ex, comments.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' LoadModuleWiseMenu is a page web method called from script. It returns the current user's
    ''' menu rows as JSON.
    ''' </summary>
    <WebMethod()> _
    Public Shared Function LoadModuleWiseMenu() As String
        ' Logout happens only when username, RoleId and RoleName are all missing or blank. If any
        ' one of them has a value, the menu is still loaded.
        If (HttpContext.Current.Session("username") Is Nothing Or "".Equals(Trim(HttpContext.Current.Session("username")))) And (HttpContext.Current.Session("RoleId") Is Nothing Or "".Equals(Trim(HttpContext.Current.Session("RoleId")))) And (HttpContext.Current.Session("RoleName") Is Nothing Or "".Equals(Trim(HttpContext.Current.Session("RoleName")))) Then
            Services.Logout(False)
            Return String.Empty
        Else
            Dim objDt As New DataTable
            Dim objservice As New UserRightService.UserRightService
            ' The cache key is per user. A cached entry lives for one absolute hour with no
            ' sliding renewal, although Page_Load can clear it earlier.
            If IsNothing(TryCast(HttpContext.Current.Cache("EngineeringModule_LoadModuleWiseMenu_" + SessionManager.UserId.ToString()), DataTable)) Then
                objDt = objservice.LoadModuleWiseMenu(103, SessionManager.UserId.ToString(), SessionManager.LicenseKey)
                HttpContext.Current.Cache.Insert("EngineeringModule_LoadModuleWiseMenu_" + SessionManager.UserId.ToString, objDt, Nothing, System.DateTime.Now.AddHours(1), System.Web.Caching.Cache.NoSlidingExpiration)
            Else
                objDt = TryCast(HttpContext.Current.Cache("EngineeringModule_LoadModuleWiseMenu_" + SessionManager.UserId.ToString()), DataTable)
            End If
            ' The DataTable is serialized by Json.NET as an array of row objects keyed by column
            ' name.
            Return JsonConvert.SerializeObject(objDt)
        End If
    End Function
End Class
