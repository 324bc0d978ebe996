Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Data
Imports System.Web.Security
Imports BusinessLogicLayer
Imports System.Configuration
Imports DataAccessLayer
Imports System.Text
Imports System.Web.Script.Serialization

Partial Class Login
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState
    ''' <summary>
    ''' Holds the JSON reply from CheckKey once JavaScriptSerializer deserializes it in
    ''' Login1_LoggingIn, so each public property name must match a key in that reply. Modules is
    ''' later split on ";" into module ids.
    ''' </summary>
    Public Class mesg
        Public Property valid As Boolean
        Public Property message As String
        Public Property Modules As String
        Public Property License_Type As Integer
        Public Property ConcurrencyCount As Integer
        ''' <summary>
        ''' The two-argument form leaves Modules as Nothing and both integer properties at zero.
        ''' </summary>
        Public Sub New(ByVal vald As Boolean, ByVal mesge As String)
            valid = vald
            message = mesge
        End Sub
        Public Sub New(ByVal vald As Boolean, ByVal mesge As String, ByVal mdls As String, ByVal LicType As Integer, ByVal ConCount As Integer)
            valid = vald
            message = mesge
            Modules = mdls
            License_Type = LicType
            ConcurrencyCount = ConCount
        End Sub

        ''' <summary>
        ''' JavaScriptSerializer.Deserialize needs this parameterless constructor to create the
        ''' instance before it fills the properties.
        ''' </summary>
        Public Sub New()
        End Sub
    End Class
    ''' <summary>
    ''' Builds a context string "User=&lt;session username&gt;" and appends "; Additional Info=..."
    ''' only when extra text is given. It then shows whatever Services.ErrorHandlingService returns
    ''' in Lblerror. Every caller in this file passes the text of an empty StringBuilder, so only
    ''' the User part is sent. If reporting itself throws, the raw exception text is written
    ''' straight into the response under a red heading.
    ''' </summary>
    Private Sub ExceptionHandler(ByVal ex As Exception, ByVal strAdditionalInfo As String)
        Try
            Dim strMsg As New StringBuilder
            strMsg.Append("User=" & Session("username"))
            If strAdditionalInfo.Length > 0 Then
                strMsg.Append("; Additional Info=" & strAdditionalInfo)
            End If
            Lblerror.Text = Services.ErrorHandlingService(ex, strMsg.ToString)
        Catch ex3 As Exception
            Response.Write("<h1 style=" & Chr(34) & "font-family: Arial, Helvetica, sans-serif; font-size: 14px; font-weight: bold; color: #FF0000" & Chr(34) & ">Error in Application</h1> <br />" & ex3.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Login1_LoggingIn always sets e.Cancel, so the Login control's own authentication is stopped
    ''' and all login handling happens in that handler.
    ''' </summary>
    Protected Sub Login1_LoggedIn(ByVal sender As Object, ByVal e As EventArgs) Handles Login1.LoggedIn

    End Sub
    ''' <summary>
    ''' Joins session values as name=value pairs separated by "&amp;" and returns the
    ''' URLMessage.Encrypt result, which RedirectToModules appends directly after the landing page.
    ''' RoleId, RoleName, LicenseKey and Currency are read with .ToString, so they must already be
    ''' in the session; Login1_LoggingIn sets them before any redirect. GUID comes from
    ''' SessionManager.GUID, not Session("GUID"). Time uses the server's current culture format.
    ''' </summary>
    Private Function GetModuleURLQueryString() As String
        Dim objUrlMessage As New URLMessage
        Dim str As String
        str = objUrlMessage.Encrypt("username=" & Session("UserName") & "&RoleId=" & Session("RoleId").ToString & "&RoleName=" & Session("RoleName").ToString & "&GUID=" & SessionManager.GUID & "&UserId=" & Session("UserId") & "&LogID=" & Session("LogID") & "&Modules=" & Session("Modules") & "&LicenseKey=" & Session("LicenseKey").ToString & "&Currency=" & Session("Currency").ToString + "&Time=" + DateTime.Now.ToString + "&Group_Code=" + Session("Group_Code") + "&BrowserFingerPrintKey=" + Session("BrowserFingerPrintKey") + "&IPAddress=" + Session("IPAddress") + "&MachineName=" + Session("MachineName") + "&Browser=" + Session("Browser"))
        Return str
    End Function
    ''' <summary>
    ''' Loop index for the licensed-module search in Login1_LoggingIn, reset to 0 before each
    ''' search. ASP.NET creates a new page instance per request, so it is not shared between
    ''' requests.
    ''' </summary>
    Private count As Integer = 0
    ''' <summary>
    ''' Runs the whole login check in a fixed order: record the attempt, find the user and lockout
    ''' state, check the password, then role, online license, licensed module, user module rights,
    ''' role module rights, and terms acceptance. Each failure redirects to
    ''' Login.aspx?Session=&lt;code&gt;, and Page_Load turns that code into a message. The one
    ''' exception is missing user module rights, which shows a client-side alert instead.
    ''' </summary>
    Protected Sub Login1_LoggingIn(ByVal sender As Object, _
  ByVal e As LoginCancelEventArgs) Handles Login1.LoggingIn
        ' Cancelling first keeps the Login control from running its own membership check, whatever
        ' path the code below takes.
        e.Cancel = True
        Try
            Dim dadal As New DataAccessLayer.DataAccess

            ' Existing session user and log ids are passed when both are present; otherwise the
            ' literal values "f" and "0" are passed in their place.
            If Session("LogID") IsNot Nothing And Session("UserId") IsNot Nothing Then
                dadal.CheckLoggedInUser(Session("UserId"), Session("LogID"), Login1.UserName, Login1.Password, txtOrgCode.Text.Trim(), hdIP.Value, hdMachineName.Value, hdAuthKey.Value)
            Else
                dadal.CheckLoggedInUser("f", "0", Login1.UserName, Login1.Password, txtOrgCode.Text.Trim(), hdIP.Value, hdMachineName.Value, hdAuthKey.Value)
            End If
            Dim validateuser As Data.DataTable
            ' The username and organisation code are looked up before the password is checked. No
            ' row leads to UnAuthenticated, and IsLockedOut True leads to UserLockedOut, so a
            ' locked account is reported without testing its password.
            validateuser = dadal.ValidateUser(Login1.UserName, txtOrgCode.Text.Trim())
            If validateuser.Rows.Count > 0 Then
                If Convert.ToBoolean(validateuser.Rows(0)("IsLockedOut")) = True Then
                    ' Response.Redirect with the default endResponse throws ThreadAbortException.
                    ' The empty Catch at the end swallows it, so Exit Sub is never reached.
                    Response.Redirect("Login.aspx?Session=UserLockedOut")
                    Exit Sub
                End If
            Else
                Response.Redirect("Login.aspx?Session=UnAuthenticated")
                Exit Sub
            End If
            ' ValidateLogin receives the password Base64-encoded, not as typed.
            Dim s_password As String = Base64.Base64Encode(Login1.Password)
            Dim ds As Data.DataTable
            ds = dadal.ValidateLogin(Login1.UserName, s_password, txtOrgCode.Text.Trim())
            ' An empty result means a wrong password. UpdateUserInfo(False) records the failed
            ' attempt before redirecting to UnAuthenticated.
            If ds.Rows.Count > 0 Then

                Dim s_roleid As String = ds.Rows(0)("RoleId").ToString
                ' ToString turns a DBNull RoleId into "", so a null role also fails here.
                If String.IsNullOrEmpty(s_roleid) Then
                    Response.Redirect("Login.aspx?Session=UnAuthenticateRole")
                    Exit Sub
                End If
                If CustomClasses.CheckForInternetConnection() Then
                    Dim LicenseKey = ds.Rows(0)("LicenseKey").ToString.Trim
                    Dim Guid = ds.Rows(0)("GUID").ToString.Trim
                    Dim InstallationId = ds.Rows(0)("InstallationId").ToString.Trim
                    Dim objGetFaith As New GetFaith.GetFaith
                    ' CheckKey returns a JSON string that is deserialized into mesg. When valid is
                    ' False, the login goes to InvalidKey. Otherwise Modules, License_Type and
                    ' ConcurrencyCount are kept in the session for later steps.
                    Dim res = objGetFaith.CheckKey(LicenseKey, Guid, InstallationId, 2)
                    Dim ser As New JavaScriptSerializer
                    Dim output As New Login.mesg()
                    output = ser.Deserialize(Of Login.mesg)(res)
                    If output.valid = False Then
                        Response.Redirect("Login.aspx?Session=InvalidKey")
                        Exit Sub
                    Else
                        Session("Modules") = output.Modules
                        Session("LicenseType") = output.License_Type
                        Session("ConcurrencyCount") = output.ConcurrencyCount
                    End If

                Else
                    Response.Redirect("Login.aspx?Session=ConnectInternet")
                    Exit Sub
                End If

                ' Example: Modules "1;3;7" gives {"1","3","7"}. A selected value of "3" matches at
                ' count = 1 and sets flag. A value of "4" runs count to 3, leaves flag False and
                ' leads to ModuleLicense. The match is exact text, so " 3" would not equal "3".
                Dim vmodules = Session("Modules").ToString()
                Dim modules() As [String] = vmodules.Split(";")

                Dim flag As Boolean = False
                count = 0
                While count <= modules.Length - 1
                    If modules(count).ToString() = ddlModule.SelectedValue.ToString() Then
                        flag = True
                        Exit While
                    End If
                    count = count + 1
                End While

                If flag = False Then
                    Response.Redirect("Login.aspx?Session=ModuleLicense")
                    Exit Sub
                End If
                ' The string SelectedValue is compared with 0 through VB's implicit numeric
                ' conversion. A positive id is kept for 360 days in the ModuleNo cookie, which
                ' Page_Load reads to preselect the module. Otherwise ModuleNo is 0 and no cookie
                ' is written.
                If ddlModule.SelectedValue > 0 Then
                    Session("ModuleNo") = ddlModule.SelectedValue
                    Dim modulecookie As New HttpCookie("ModuleNo")
                    modulecookie.Value = Session("ModuleNo")
                    modulecookie.Expires = DateTime.Now.AddDays(360)
                    Response.Cookies.Add(modulecookie)
                Else
                    Session("ModuleNo") = 0
                End If

                ' These session values feed GetModuleURLQueryString and lnkContinue_Click, so they
                ' must be set before either RedirectToModules call.
                Session("RoleName") = ds.Rows(0)("RoleName").ToString
                Session("RoleId") = s_roleid
                Session("UserName") = Login1.UserName
                Session("UserId") = ds.Rows(0)("UserId").ToString
                Session("GUID") = ds.Rows(0)("GUID").ToString
                Session("LicenseKey") = ds.Rows(0)("LicenseKey").ToString.Trim
                Session("Currency") = ds.Rows(0)("Currency").ToString
                Session("Group_Code") = txtOrgCode.Text.Trim()
                Session("BrowserFingerPrintKey") = hdAuthKey.Value
                Session("IPAddress") = hdIP.Value
                Session("MachineName") = hdMachineName.Value
                Session("Browser") = hdBrowser.Value
                Dim dt3 As New DataTable
                ' User-level module rights come first. With none, the page stays where it is and
                ' registers a startup script calling a client MsgBox function, instead of
                ' redirecting.
                dt3 = Services.GetModuleListByUserId(Session("UserId").ToString, ddlModule.SelectedValue)
                If dt3.Rows.Count = 0 Then            ' user and module access 
                    Login1.FailureText = String.Empty
                    Dim ss As String = ""
                    ss = ss + "MsgBox('error', 'You do not have rights for " + ddlModule.SelectedItem.Text.ToString + "!');"
                    ClientScript.RegisterStartupScript(Me.GetType(), "ModuleRights", ss, True)
                    Exit Sub
                End If

                dt3 = New DataTable
                ' Role-level rights come second. No row, or a "right" value of 0, leads to
                ' ModuleLogedinFailed, where Page_Load also clears the session and signs out.
                dt3 = Services.GetModuleListByRoleId(Session("RoleId").ToString, ddlModule.SelectedValue)
                If dt3.Rows.Count = 0 Then
                    Response.Redirect("Login.aspx?Session=ModuleLogedinFailed")
                    Exit Sub
                End If

                If dt3.Rows(0)("right") = 0 Then
                    Response.Redirect("Login.aspx?Session=ModuleLogedinFailed")
                    Exit Sub
                End If

                ' If terms are accepted, the login is recorded and the LogID returned by
                ' UpdateLogin is stored. CInt needs a numeric GUID. Otherwise CheckAgreement opens
                ' the agreement popup, and lnkContinue_Click later completes the same steps using
                ' the session set above.
                If CBool(ds.Rows(0)("TermsConditions")) Then
                    Session("LogID") = Services.UpdateLogin(Session("UserId").ToString(), True, CInt(Session("GUID")), hdIP.Value, hdMachineName.Value, hdBrowser.Value, hdAuthKey.Value, "", "0", Val(ddlModule.SelectedValue))
                    ' This cookie has no Expires, so it lasts only for the browser session.
                    ' Page_Load uses it to refill the organisation code.
                    Response.Cookies("Organisation")("Code") = txtOrgCode.Text.Trim
                    RedirectToModules(ddlModule.SelectedValue, Session("GUID").ToString())

                Else
                    Response.Redirect("Login.aspx?Session=CheckAgreement")
                    Exit Sub
                End If
            Else
                UpdateUserInfo(False)
                Response.Redirect("Login.aspx?Session=UnAuthenticated")
                Exit Sub
            End If

        Catch ex1 As System.Threading.ThreadAbortException
        Catch ex As Exception
            ' Reached for real failures only, because the ThreadAbortException thrown by each
            ' Redirect is caught by the empty Catch above.
            Dim strMsg As New System.Text.StringBuilder
            ExceptionHandler(ex, strMsg.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Clears and abandons the session, then moves the membership user's LastActivityDate back by
    ''' UserIsOnlineTimeWindow minutes so the user stops counting as online. With a 15-minute
    ''' window, it is set to 15 minutes ago. It then signs out of forms authentication and redirects
    ''' to the "Signout" app setting with endResponse False. The current identity must name an
    ''' existing membership user, or email is Nothing.
    ''' </summary>
    Private Sub LogOut()
        Session("username") = ""
        Session.Clear()
        Session.Abandon()
        Dim email As MembershipUser = Membership.GetUser(HttpContext.Current.User.Identity.Name)
        email.LastActivityDate = DateTime.Now.AddMinutes(-1 * Membership.UserIsOnlineTimeWindow)
        System.Web.Security.Membership.UpdateUser(email)
        FormsAuthentication.SignOut()
        Response.Cookies.Remove(FormsAuthentication.FormsCookieName)
        Dim siteIndex As String = ConfigurationManager.AppSettings("Signout").ToString
        Response.Redirect(siteIndex, False)

    End Sub
    ''' <summary>
    ''' Binding a DataTable uses its DefaultView, so the sort makes the dropdown list modules
    ''' alphabetically by Module_Name, with Module_Id as each value.
    ''' </summary>
    Private Sub BindModules()
        Dim datadal As New DataAccessLayer.DataAccess
        Dim Dt As New DataTable
        Dt = datadal.GetModules()
        Dt.DefaultView.Sort = "Module_Name asc"
        ddlModule.DataSource = Dt
        ddlModule.DataTextField = "Module_Name"
        ddlModule.DataValueField = "Module_Id"
        ddlModule.DataBind()

    End Sub
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Browser type and host name are refreshed from the request on every load. hdIP and
        ' hdAuthKey are not set here, so they keep the posted form values.
        hdBrowser.Value = Request.Browser.Type
        hdMachineName.Value = Request.UserHostName
        Try
            Lblerror.Text = String.Empty
            If Not IsPostBack Then
                ' The connection string is set on first load, before BindModules does any data
                ' access.
                DBConnectionBL.SetConnectionString = ConfigurationManager.ConnectionStrings("ApplicationServices").ToString()
                BindModules()
                If Request.Cookies("ModuleNo") IsNot Nothing Then
                    ' If the cookie holds an id that is not in the list, SelectedValue throws
                    ' ArgumentOutOfRangeException, which the outer Catch reports.
                    ddlModule.SelectedValue = Request.Cookies("ModuleNo").Value
                End If

                Dim objencrypt As New EncryptionBLL
                If Not Request.QueryString("ChangePWD") Is Nothing And Not Request.QueryString("ModuleID") Is Nothing Then
                    ' The decrypted text is used as a Boolean through implicit conversion, so only
                    ' "True" or "False" text works; anything else throws and is reported. ModuleID
                    ' must be an integer string. Redirect with False does not end the response, so
                    ' Exit Sub skips the message handling below.
                    Dim changepasswd As String = objencrypt.Decryptdata(Request.QueryString("ChangePWD"))
                    Dim moduleid As Integer = Request.QueryString("ModuleID")
                    If changepasswd Then
                        Response.Redirect("~/ChangePassword.aspx?ModuleID=" & moduleid, False)
                        Exit Sub
                    End If
                End If
            End If
            ' Turns the Session code from a redirect into a message. An absent or unknown code
            ' shows nothing. The UnAuthenticateRole, AdministrationFailed and ModuleLogedinFailed
            ' codes also end the session and forms login.
            If Request.QueryString("Session") = "Busy" Then
                Login1.FailureText = String.Empty
                Lblerror.Text = "User is already logged in with these credentials!!!!!!!!!"
            ElseIf Request.QueryString("Session") = "UnAuthenticated" Then
                Login1.FailureText = String.Empty
                Lblerror.Text = "Invalid Username Or Password"
                Trace.Warn("Login failed")
            ElseIf Request.QueryString("Session") = "UnAuthenticateRole" Then
                Login1.FailureText = String.Empty
                Lblerror.Text = "Role not defined for user"
                AuthenticationAuthorizationFailedLogOut()
            ElseIf Request.QueryString("Session") = "AdministrationFailed" Then
                Login1.FailureText = String.Empty
                Lblerror.Text = "Only Administrator can login to Admin Tool"
                AuthenticationAuthorizationFailedLogOut()
            ElseIf Request.QueryString("Session") = "ModuleLogedinFailed" Then
                Login1.FailureText = String.Empty
                ' On this redirected request the list has been rebound, so the name shown is the
                ' module restored from the ModuleNo cookie, or the first item.
                Lblerror.Text = "You don't have rights for " + ddlModule.SelectedItem.Text.ToString + "!"
                AuthenticationAuthorizationFailedLogOut()
            ElseIf Request.QueryString("Session") = "UserLockedOut" Then
                Login1.FailureText = String.Empty
                Lblerror.Text = "User is locked out.Please contact Administrator"
            ElseIf Request.QueryString("Session") = "DuplicateKey" Then
                Login1.FailureText = String.Empty
                Lblerror.Text = "Multiple users are using same key!"
            ElseIf Request.QueryString("Session") = "ConcurrentUsers" Then
                Login1.FailureText = String.Empty
                Lblerror.Text = "concurrent users limit for the license exceeds!"
            ElseIf Request.QueryString("Session") = "InvalidKey" Then
                Login1.FailureText = String.Empty
                Lblerror.Text = "License validation failed for the user!"
            ElseIf Request.QueryString("Session") = "LoggedIn" Then
                Login1.FailureText = String.Empty
                ' The Machine query value is HTML-encoded before it is shown.
                Lblerror.Text = "User already logged in from " + HttpUtility.HtmlEncode(Request.QueryString("Machine"))
            ElseIf Request.QueryString("Session") = "ModuleSubscription" Then
                Login1.FailureText = String.Empty
                Lblerror.Text = "Module not subcribed!"
            ElseIf Request.QueryString("Session") = "ModuleLicense" Then
                Login1.FailureText = String.Empty
                Lblerror.Text = "Module not subcribed for this license!"
            ElseIf Request.QueryString("Session") = "ConnectInternet" Then
                Login1.FailureText = String.Empty
                Lblerror.Text = "Please connect to internet for validating your license!"
            ElseIf Request.QueryString("Session") = "CheckAgreement" Then
                ' Shows the agreement popup. Accepting it is handled by lnkContinue_Click.
                mdlAgreement.Show()
            ElseIf Request.QueryString("Session") = "Expire" Then
                Login1.FailureText = String.Empty
                Services.Logout(False)
            ElseIf Request.QueryString("Session") = "ModuleConfig" Then
                Login1.FailureText = String.Empty
                Lblerror.Text = "Module is not configured.Please contact Administrator"
            End If
            ' The code is filled from the cookie only while the box is empty, so a value the user
            ' typed on postback is kept.
            If Request.Cookies("Organisation") IsNot Nothing And txtOrgCode.Text = "" Then
                If Request.Cookies("Organisation")("Code") IsNot Nothing Then
                    txtOrgCode.Text = Request.Cookies("Organisation")("Code")
                End If
            End If
        Catch ex As Exception
            Dim strMsg As New StringBuilder
            ExceptionHandler(ex, strMsg.ToString)
        End Try
    End Sub

    Private Sub RedirectToModules(ByVal intModuleNo As Integer, ByVal guid As String)
        Dim strVDir As String = ""
        Dim ObjAdminConfigService As New AdminConfigServiceProxy.AdminConfigService
        Dim dadal As New DataAccessLayer.DataAccess
        Dim LandingPage As String
        Dim Dt As New DataTable
        Dt = dadal.GetModules()
        Dim dr() As DataRow = Dt.Select("Module_Id=" & intModuleNo)
        Dim vdir As String = dr(0)("Virtual_Directory").ToString.Trim
        LandingPage = dr(0)("Landing_Page").ToString.Trim
        If intModuleNo = Constants.MODULE_ID Then
            strVDir = HttpContext.Current.Request.Url.Scheme + "://" + HttpContext.Current.Request.Url.Authority + "/" + vdir.Trim + "/Master%20Library/" + LandingPage + GetModuleURLQueryString()
        Else
            strVDir = HttpContext.Current.Request.Url.Scheme + "://" + HttpContext.Current.Request.Url.Authority + "/" + vdir.Trim + "/" + LandingPage + GetModuleURLQueryString()
        End If
        Services.IsSessionExpire = True
        ' A GUID of "0" only sets DestinationPageUrl, and no redirect is issued.
        If guid.Trim = "0" Then
            Login1.DestinationPageUrl = "Login.aspx?Session=UnAuthenticated"
        Else
            If strVDir <> String.Empty Then
                Login1.DestinationPageUrl = strVDir
            Else

                Login1.DestinationPageUrl = "Login.aspx?Session=ModuleConfig"
                Exit Sub
            End If
            ' endResponse False lets the request finish without ThreadAbortException, and the
            ' caller returns normally.
            Response.Redirect(strVDir, False)
        End If
    End Sub
    ''' <summary>
    ''' Unlike LogOut, this neither changes the membership activity date nor redirects, so Page_Load
    ''' goes on to render the error message.
    ''' </summary>
    Private Sub AuthenticationAuthorizationFailedLogOut()
        'Clears the session information and removes the cookie for authentication ticket
        Session("username") = ""
        Session.Clear()
        Session.Abandon()
        FormsAuthentication.SignOut()
        Response.Cookies.Remove(FormsAuthentication.FormsCookieName)
    End Sub

    Protected Sub lnkReset_Click(ByVal sender As Object, ByVal e As EventArgs) Handles lnkReset.Click
        ' The popup is opened again after every reset postback so it stays visible.
        ModalPopupResetPassword.Show()
    End Sub

    ''' <summary>
    ''' An empty name gets a prompt. For an existing membership user, the password is reset and the
    ''' "ResetPassword" app setting is shown as the new password. An unknown name reopens the popup
    ''' with no new message.
    ''' </summary>
    Protected Sub btnReset_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnReset.Click
        Dim datadal As New DataAccessLayer.DataAccess
        If txtUserName.Text.Trim = String.Empty Then
            lblErrorPopupMsg.Visible = True
            lblErrorPopupMsg.InnerText = "Enter User Name"
            ModalPopupResetPassword.Show()
            Exit Sub
        End If
        If Membership.GetUser(txtUserName.Text.Trim()) IsNot Nothing Then
            datadal.ResetPassword(txtUserName.Text.Trim())
            Dim NewPassword As String = ConfigurationManager.AppSettings("ResetPassword")
            lblErrorPopupMsg.Visible = True
            lblErrorPopupMsg.InnerText = "Your New Password is '" & NewPassword & "'"
        End If
        ModalPopupResetPassword.Show()
    End Sub

    ''' <summary>
    ''' Finishes a login that stopped at CheckAgreement. It depends on the session UserId and GUID
    ''' set by Login1_LoggingIn. Nothing happens unless the box is checked.
    ''' </summary>
    Protected Sub lnkContinue_Click(ByVal sender As Object, ByVal e As EventArgs) Handles lnkContinue.Click
        If chkAgree.Checked = True Then
            Try
                Session("LogID") = Services.UpdateLogin(Session("UserId").ToString(), True, CInt(Session("GUID")), hdIP.Value, hdMachineName.Value, hdBrowser.Value, hdOS.Value, "", "0", Val(ddlModule.SelectedValue))
                RedirectToModules(ddlModule.SelectedValue, Session("GUID").ToString())
            Catch ex As Exception
                Dim strMsg As New StringBuilder
                ExceptionHandler(ex, strMsg.ToString)
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Records a password attempt through Membership_UpdateUserInfo with ApplicationName "/" and
    ''' PasswordAttempted True, using the current membership dates. A missing app setting makes
    ''' Convert.ToInt32(Nothing) return 0.
    ''' </summary>
    Protected Sub UpdateUserInfo(ByVal IsPasswordCorrect As Boolean)
        Try
            Dim objlicsub As New LicenseSubscriptionBL
            Dim ApplicationName As String = "/"
            Dim UserName As String = Login1.UserName
            Dim PasswordAttempted As Boolean = True
            Dim MaxInvalidPasswordAttempts As Integer = Convert.ToInt32(ConfigurationManager.AppSettings("MaxInvalidPasswordAttempts"))
            Dim PWAttemptWindow As Integer = Convert.ToInt32(ConfigurationManager.AppSettings("PasswordAttemptWindow"))
            Dim CurrentTimeUtc As New DateTime
            Dim LastLoginDate, LastActivityDate As New DateTime
            CurrentTimeUtc = DateTime.UtcNow
            LastLoginDate = Membership.GetUser(Login1.UserName).LastLoginDate
            LastActivityDate = Membership.GetUser(Login1.UserName).LastActivityDate
            ' Errors are reported and swallowed, so Login1_LoggingIn still redirects to
            ' UnAuthenticated even when this update fails.
            objlicsub.Membership_UpdateUserInfo(ApplicationName, UserName, IsPasswordCorrect, PasswordAttempted, MaxInvalidPasswordAttempts, PWAttemptWindow, CurrentTimeUtc, LastLoginDate, LastActivityDate)
        Catch ex As Exception
            Dim strMsg As New StringBuilder
            ExceptionHandler(ex, strMsg.ToString)
            Exit Sub
        End Try
    End Sub

End Class
