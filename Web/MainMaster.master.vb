' Builds the shared frame for the site's pages. At Init it adds style and script tags to the page
' header from a resource list. At Load it checks the session in order (user name, license key,
' database login row, license usage) and calls Services.Logout as soon as one check fails. Only
' when all checks pass does it fill the user and organisation labels and hidden fields and build
' the module links. The menu methods keep only menu rows whose ids appear in the decrypted
' subscription list from LicenseSubscriptionBL. Handled errors go to ExceptionHandler, which shows
' the text from Services.ErrorHandlingService in lblMainMasterMessage.
Imports Microsoft.VisualBasic
Imports System.Security.Principal
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.Security
Imports BusinessLogicLayer
Imports System.Text
Public Class MainMaster
    Inherits System.Web.UI.MasterPage
    Private objUserRightService As New UserRightService.UserRightService
    ''' <summary>
    ''' SetMenuByRole resets this on each call and sets it to the Navigation_URL of the first item
    ''' it adds to the menu.
    ''' </summary>
    Private url As String = ""

#Region "Page Events"
    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        Try
            Dim oCollection As New List(Of ResourceURL)
            ' The list is handed to ResourceFactory and then walked, so only the entries it holds
            ' after construction are emitted.
            Dim oServerResource As New ResourceFactory(oCollection)
            For Each oResource As ResourceURL In oCollection
                ' Resource types other than "text/css" and "text/javascript" match neither branch
                ' and are skipped.
                If oResource.ResourceType = "text/css" Then
                    Dim oHtmlLink As New HtmlControls.HtmlLink
                    oHtmlLink.Href = oResource.ResourceHref
                    oHtmlLink.Attributes.Add("rel", oResource.ResourceRel)
                    oHtmlLink.Attributes.Add("type", oResource.ResourceType)
                    Page.Header.Controls.Add(oHtmlLink)
                End If
                If oResource.ResourceType = "text/javascript" Then
                    Dim oHtmlGenericControl As New HtmlControls.HtmlGenericControl("script")
                    oHtmlGenericControl.Attributes("type") = oResource.ResourceType
                    oHtmlGenericControl.Attributes("src") = oResource.ResourceHref
                    Page.Header.Controls.Add(oHtmlGenericControl)
                End If
            Next
        Catch ex As Exception
            'newly added Catch on 21 Jul, 2016
            ExceptionHandler(ex, New System.Diagnostics.StackTrace().GetFrame(0).GetMethod().Name)
        End Try
    End Sub

    Protected Sub MainMaster_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            ' Missing or blank user name ends the load here with IsSessionExpire False, before any
            ' other session value is read.
            If (Me.Session("username") Is Nothing) Or ("".Equals(Trim(Me.Session("username")))) Then
                Services.IsSessionExpire = False
                Services.Logout()
                Return

            End If

            ' The hidden field carries the user id to the client for the rest of the page.
            hdfUserId.Value = SessionManager.UserId

            'Added to fix "Expected object" error. when session expires
            If (Me.Session("LicenseKey") Is Nothing) Then
                Services.Logout()
                Return
            End If


            ' The label gets the session user name, which the first check already required to be
            ' non-blank.
            If (Me.Session("username") <> "" Or Me.Session("username") <> Nothing) Then
                lblUser.Text = Me.Session("username")
            End If
            'End
            SessionManager.BuildVersion = aBuildVersion.InnerHtml
            ' The message label is hidden and emptied on every load, so an error text lasts only
            ' for the request that set it.
            lblMainMasterMessage.Visible = False
            lblMainMasterMessage.InnerText = ""
            ' This runs only after the session checks, because SetModuleList reads
            ' Session("Modules") and the user id.
            SetModuleList()
            hdfGUID.Value = SessionManager.GUID 'Here Setting Session Id value into GUID.

            Dim log As Logger = Logger.GetInstance

            log.WriteToFile("MainMaster_Load  : Checking for Database Login Status")
            ' A session can look valid and still be refused: the database is asked for a login row
            ' for this user id.
            Dim dt As DataTable = Services.CheckLoginStatus(Session("UserId").ToString())

            ' No row means the database holds no active login, so the user is logged out even
            ' though the session exists.
            If dt.Rows.Count = 0 Then
                log.WriteToFile("MainMaster_Load  : Database Login Failed - Calling Services.Logout()")
                Services.Logout()
                Return
            End If

            lnkOrgCode.Text = "Organisation : " & Session("Group_Code").ToString()
            ' The "Dev" app setting is lowercased into a hidden field for client code; a missing
            ' setting throws here and ends up in ExceptionHandler.
            hdfdev.Value = System.Configuration.ConfigurationManager.AppSettings.Item("Dev").ToLower()
            ' License usage is checked against key, user, IP address and browser fingerprint; on
            ' failure IsSessionExpire is True and Logout gets True, unlike the earlier logouts.
            If (Not CustomClasses.License_Usage_Type1(Me.Session("LicenseKey"), Me.Session("username"), Me.Session("IPAddress"), Me.Session("BrowserFingerPrintKey"))) Then
                Services.IsSessionExpire = True
                Services.Logout(True)
                Return
            End If
            log.WriteToFile("MainMaster_Load  :MainMaster_Load End")
        Catch ex As Exception
            'newly added Catch on 21 Jul, 2016
            ExceptionHandler(ex, New System.Diagnostics.StackTrace().GetFrame(0).GetMethod().Name)
        End Try

    End Sub

    ''' <summary>
    ''' LoginStatus1_LoggedOut
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub LoginStatus1_LoggedOut(sender As Object, e As EventArgs) Handles LoginStatus1.LoggedOut
        Try
            Me.Session("username") = ""
            ' The session is cleared and abandoned before the membership update, so the code after
            ' this point must not read session values.
            Me.Session.Clear()
            Me.Session.Abandon()
            Dim MembershipUser As MembershipUser = Membership.GetUser(HttpContext.Current.User.Identity.Name)
            ' LastActivityDate is moved back by the online window (with a 20 minute window it
            ' becomes now minus 20 minutes), so Membership no longer counts the user as online.
            MembershipUser.LastActivityDate = DateTime.Now.AddMinutes(-Membership.UserIsOnlineTimeWindow)
            Membership.UpdateUser(MembershipUser)
            ' The forms ticket is removed last, after the membership record has been saved.
            FormsAuthentication.SignOut()
            Services.IsSessionExpire = False
            Services.Logout()
        Catch exp As Exception
            Dim strAdditionalInfo As New StringBuilder
            ' An empty extra-info string is passed, so only the "User=" part is logged.
            ExceptionHandler(exp, strAdditionalInfo.ToString())
        End Try
    End Sub

#End Region

#Region "Exception Handling"

    ''' <summary>
    ''' Logs the error with the session user and shows the returned message. With user "ann" and
    ''' info "Page_Init" the text sent is "User=ann; Additional Info=Page_Init".
    ''' </summary>
    Private Sub ExceptionHandler(ByVal ex As Exception, ByVal strAdditionalInfo As String)
        Dim strRes As String
        Dim strAddInfo As New StringBuilder

        strAddInfo.Append("User=" & Session("username"))
        ' Empty extra info leaves out the "; Additional Info=" part completely.
        If strAdditionalInfo.Length > 0 Then
            strAddInfo.Append("; Additional Info=" & strAdditionalInfo)
        End If

        lblMainMasterMessage.Visible = True
        ' The label is shown before the service call, so it stays visible even when the returned
        ' text is empty.
        strRes = Services.ErrorHandlingService(ex, strAddInfo.ToString)
        lblMainMasterMessage.InnerText = strRes
    End Sub

#End Region

#Region "Menus"

    ''' <summary>
    ''' Load menu head
    ''' Move to Service layer to improve performance
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadTopLevelMenu()
        Dim dt As New DataTable
        Dim hasBlock As Boolean = False
        ' Menu type -1 is passed to ask for the menu heads rather than a single group's items.
        dt = Services.GetMenuListByRoleId(Me.Session("RoleId"), Constants.MODULE_ID, -1)
        Dim objLSBL As New BusinessLogicLayer.LicenseSubscriptionBL
        Dim dtlicsubs As New DataTable
        dtlicsubs = objLSBL.GetSubscribedMenu(103, Me.Session("LicenseKey"), -1)
        If (dtlicsubs.Rows.Count > 0) Then
            ' The subscription row's Menu column is decrypted into a comma list of menu ids such
            ' as "4,7,12".
            Dim mnuSub As String = EncryptionVB6.Decrypt(dtlicsubs.Rows(0).Item("Menu").ToString.Trim())
            Dim submenu() As String = mnuSub.Split(",")
            For Each topdr As DataRow In dt.Rows
                Dim Hasmenu As Boolean = False

                For subInd As Integer = 0 To submenu.Length - 1   'check hasmenu Id
                    ' Ids are matched as exact strings after the split, so "12" matches Menu_Id 12
                    ' but " 12" with a leading space does not.
                    If (submenu(subInd) = (topdr.Item("Menu_Id").ToString)) Then
                        Hasmenu = True
                        Exit For
                    End If
                Next
                If (Hasmenu = True) Then
                    ' Only rows with Right = 1 are used; a subscribed menu with another right
                    ' value is skipped.
                    If (topdr("Right") = 1) Then
                        Dim mnuItem = New System.Web.UI.WebControls.MenuItem()
                        mnuItem.Value = topdr("Menu_Id")
                        mnuItem.Text = topdr("Menu_Caption")

                        Dim HtmlListItem As New HtmlControls.HtmlGenericControl("li")
                        Dim linkbut As New LinkButton
                        linkbut.ID = topdr.Item("Menu_Id").ToString
                        linkbut.Text = topdr.Item("Menu_Caption").ToString

                        HtmlListItem.Controls.Add(linkbut)
                    End If
                End If

            Next
        Else
            ' When no subscription row comes back, a startup alert is registered under key "r" and
            ' no menu row is examined.
            Dim sb As String = "<script type='text/javascript'>alert('Please connect to internet for validating menu');</script>"
            Page.ClientScript.RegisterStartupScript(Me.GetType(), "r", sb)
        End If
    End Sub
    Private Sub HideShowMenu(ByVal mnuName As String)

        ' Each known name shows exactly one panel and loads its menu by index, e.g. "Tools" shows
        ' pnlTools and calls SetMenuByRole(3, mnuTools).
        Select Case mnuName
            Case "Projects"
                pnlProject.Visible = True
                pnlEngineering.Visible = False
                pnlPlanning.Visible = False
                pnlTools.Visible = False
                pnlLibrary.Visible = False
                pnlMaster.Visible = False
                pnlReports.Visible = False
                pnlQualityCheck.Visible = False
                SetMenuByRole(0, mnuProject)
            Case "Engineering"
                pnlProject.Visible = False
                pnlEngineering.Visible = True
                pnlPlanning.Visible = False
                pnlTools.Visible = False
                pnlLibrary.Visible = False
                pnlMaster.Visible = False
                pnlReports.Visible = False
                pnlQualityCheck.Visible = False
                SetMenuByRole(1, mnuEngineering)

            Case "Planning"
                pnlProject.Visible = False
                pnlEngineering.Visible = False
                pnlPlanning.Visible = True
                pnlTools.Visible = False
                pnlLibrary.Visible = False
                pnlMaster.Visible = False
                pnlReports.Visible = False
                pnlQualityCheck.Visible = False
                SetMenuByRole(2, mnuPlanning)

            Case "Tools"
                pnlProject.Visible = False
                pnlEngineering.Visible = False
                pnlPlanning.Visible = False
                pnlTools.Visible = True
                pnlLibrary.Visible = False
                pnlMaster.Visible = False
                pnlReports.Visible = False
                pnlQualityCheck.Visible = False
                SetMenuByRole(3, mnuTools)

            Case "Library"
                pnlProject.Visible = False
                pnlEngineering.Visible = False
                pnlPlanning.Visible = False
                pnlTools.Visible = False
                pnlLibrary.Visible = True
                pnlMaster.Visible = False
                pnlReports.Visible = False
                pnlQualityCheck.Visible = False
                SetMenuByRole(4, mnuLibrary)

            Case "Master"
                pnlProject.Visible = False
                pnlEngineering.Visible = False
                pnlPlanning.Visible = False
                pnlTools.Visible = False
                pnlLibrary.Visible = False
                pnlMaster.Visible = True
                pnlReports.Visible = False
                pnlQualityCheck.Visible = False
                SetMenuByRole(5, mnuMaster)

            Case "Reports"
                pnlProject.Visible = False
                pnlEngineering.Visible = False
                pnlPlanning.Visible = False
                pnlTools.Visible = False
                pnlLibrary.Visible = False
                pnlMaster.Visible = False
                pnlReports.Visible = True
                pnlQualityCheck.Visible = False
                SetMenuByRole(6, mnuReports)

            Case "Quality Check"
                pnlProject.Visible = False
                pnlEngineering.Visible = False
                pnlPlanning.Visible = False
                pnlTools.Visible = False
                pnlLibrary.Visible = False
                ' The visibility lines run in a different order here, but the result matches the
                ' other cases: only pnlQualityCheck stays visible.
                pnlQualityCheck.Visible = True
                pnlMaster.Visible = False
                pnlReports.Visible = False
                SetMenuByRole(7, mnuQualityCheck)
        End Select
        ' Session("mnuName") is stored even for a name no case matches, and then no panel or menu
        ' is changed.
        Me.Session("mnuName") = mnuName
    End Sub
    ''' <summary>
    ''' Load "Menu" items by role id
    ''' </summary>
    ''' <param name="Menu_Type">
    ''' <remarks>Top-Level 0 (Project),1 (Engineering),2 (Planning),3 (Tools),4 (library),5 (master);2 for bottom level menu</remarks>
    ''' <param name="mnu"></param>
    ''' <remarks>Menu control name</remarks>
    ''' <remarks></remarks>
    Private Sub SetMenuByRole(ByVal Menu_Type As Integer, ByVal mnu As System.Web.UI.WebControls.Menu)
        Dim dt As New DataTable
        Dim strRoleId As String = Me.Session("RoleId")
        Dim intModuleCode As Integer = Constants.MODULE_ID
        ' With no role id in session nothing happens: the menu keeps its items and url keeps its
        ' value.
        If (Me.Session("RoleId") = Nothing) Then
        Else
            dt = Services.GetMenuListByRoleId(strRoleId, intModuleCode, Menu_Type)
            ' Clearing first stops items from being duplicated when the method runs again for the
            ' same menu.
            mnu.Items.Clear()
            url = ""
            Dim objLSBL As New BusinessLogicLayer.LicenseSubscriptionBL
            Dim dtlicsubs As New DataTable
            ' The subscription lookup uses the same Menu_Type as the role query, so both lists
            ' cover the same menu group.
            dtlicsubs = objLSBL.GetSubscribedMenu(103, Me.Session("LicenseKey"), Menu_Type)
            If (dtlicsubs.Rows.Count > 0) Then
                Dim mnuSub As String = EncryptionVB6.Decrypt(dtlicsubs.Rows(0).Item("Menu").ToString.Trim())
                Dim submenu() As String = mnuSub.Split(",")

                For Each dr As DataRow In dt.Rows
                    Dim Hasmenu As Boolean = False

                    For subInd As Integer = 0 To submenu.Length - 1   'check hasmenu Id
                        If (submenu(subInd) = (dr.Item("Menu_Id").ToString)) Then
                            Hasmenu = True
                            Exit For
                        End If
                    Next
                    If (Hasmenu = True) Then
                        'dr("Right") = 0 dosen't mean that Right is not there at all
                        'Add if you want non-clickable menu
                        If (dr("Right") = 1) Then
                            Dim mnuItem = New System.Web.UI.WebControls.MenuItem()
                            mnuItem.Value = dr("Menu_Id")
                            mnuItem.Text = dr("Menu_Caption")
                            'Appending Menu Name into Url along with Site Home Page Name
                            'and QueryString (QueryString is not a part of Navigation URL in database)
                            If (Not IsDBNull(dr("Navigation_URL"))) Then
                                ' The current request's Menu value is appended, e.g.
                                ' "Projects.aspx" with Menu=Tools becomes
                                ' "Projects.aspx?Menu=Tools"; a row with a null URL gets a menu
                                ' item with no link.
                                mnuItem.NavigateUrl = dr("Navigation_URL") + "?Menu=" + Request.QueryString("Menu")
                            End If
                            mnu.Items.Add(mnuItem)
                            ' Only the first item added sets url, and it stores the raw database
                            ' value without the query string.
                            If (url = "") Then
                                url = dr("Navigation_URL").ToString()
                            End If
                        End If
                    End If

                Next
            Else
                Dim sb As String = "<script type='text/javascript'>alert('No Menu found!');</script>"
                ' The alert uses key "r", the same key as in LoadTopLevelMenu, so both register as
                ' one startup script.
                Page.ClientScript.RegisterStartupScript(Me.GetType(), "r", sb)
            End If
        End If
    End Sub
#End Region
    Private Function GetModuleURLQueryString() As String
        Dim objurlmssg As New URLMessage
        Dim Currency As String
        ' The Currency variable also carries the "Time=" pair, so the currency value is followed
        ' by "&Time=" and the current time.
        Currency = Me.Session("Currency").ToString() + "&" + "Time=" + DateTime.Now.ToString()
        ' The session values are joined as name=value pairs and the whole string is encrypted with
        ' URLMessage. A missing Currency, RoleId, RoleName or LicenseKey entry throws at its
        ' ToString call.
        Return objurlmssg.Encrypt("username=" & Session("UserName") & "&RoleId=" & Me.Session("RoleId").ToString() & "&RoleName=" & Me.Session("RoleName").ToString() & "&GUID=" & SessionManager.GUID & "&UserId=" & Session("UserId") & "&LogID=" & Session("LogID") & "&Modules=" & Session("Modules") & "&LicenseKey=" & Me.Session("LicenseKey").ToString() & "&Currency=" & Currency + "&" + "Group_Code=" + Session("Group_Code") + "&" + "BrowserFingerPrintKey=" + Session("BrowserFingerPrintKey") + "&" + "IPAddress=" + Session("IPAddress") + "&" + "MachineName=" + Session("MachineName") + "&" + "Browser=" + Session("Browser"))
    End Function
    ''' <summary>
    ''' Returns True only when the first module row for the role has a right value other than 0. No
    ''' rows or right = 0 returns False and shows the message.
    ''' </summary>
    Private Function CheckModuleRights(ByVal ModuleId As Integer) As Boolean
        Dim dt As New DataTable
        ' The message is reset first, so a successful check hides an earlier refusal.
        lblMainMasterMessage.Visible = False
        lblMainMasterMessage.InnerText = ""
        dt = Services.GetModuleListByRoleId(Me.Session("RoleId").ToString, ModuleId)
        If dt.Rows.Count = 0 Then
            lblMainMasterMessage.Visible = True
            lblMainMasterMessage.InnerText = "You are not authorized person"
            Return False
        Else
            If dt.Rows(0).Item("right") = 0 Then
                lblMainMasterMessage.Visible = True
                lblMainMasterMessage.InnerText = "You are not authorized person"
                Return False
            Else
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' GetURL : this function return the url address of selected modules
    ''' </summary>
    ''' <param name="ModuleIdentity"></param>
    ''' <param name="Landing_Page"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetURL(ByVal ModuleIdentity As Integer, ByVal Landing_Page As String) As String
        Dim objAdminConfiService As New AdminConfigServiceProxy.AdminConfigService
        ' The virtual directory is looked up per module id through the admin config service.
        Dim virtualDirName As String = objAdminConfiService.GetModuleVirtualDirectory(ModuleIdentity)
        ' For the module id in Constants.MODULE_ID the path gets an extra "Master%20Library/"
        ' segment (%20 is an encoded space), e.g. Base/Eng/Master%20Library/Home.aspx followed by
        ' the query string.
        If ModuleIdentity = Constants.MODULE_ID Then '103 is the Engineering module; its pages sit under Master Library
            Return (Services.GetBaseURL + "/" + virtualDirName.Trim + "/" + "Master%20Library/" + Landing_Page + GetModuleURLQueryString)
        Else
            ' Other modules use Base/<directory>/<landing page> followed directly by the encrypted
            ' query string.
            Return (Services.GetBaseURL + "/" + virtualDirName.Trim + "/" + Landing_Page + GetModuleURLQueryString)
        End If
    End Function

    ''' <summary>
    ''' Get user authorized modules.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetModuleList()
        Try
            Dim dt As New DataTable
            ' The modules come from the user's subscriptions, and Session("Modules") narrows them
            ' further.
            dt = Services.GetSubscribedModulesByUserId(SessionManager.UserId)

            ' Session("Modules") is a semicolon list such as "101;103"; a module is shown only if
            ' its id is in that list.
            Dim auModules() As String = Me.Session("Modules").ToString.Split(";")
            'Added for code refinement
            'Read the datatable and display based on it.

            Try
                For Each dr As DataRow In dt.Rows
                    Try
                        Dim HasPermissionModule As Boolean = False
                        For Indx As Integer = 0 To auModules.Length - 1
                            If (auModules(Indx).ToString = dr("Module_Id").ToString) Then
                                HasPermissionModule = True
                                Exit For
                            End If
                        Next
                        ' Modules without permission are skipped before any control is built.
                        If (Not HasPermissionModule) Then
                            Continue For
                        End If
                        'End of code added for code refinment


                        If Not IsDBNull(dr("Landing_Page")) Then
                            Dim HtmlListItem As New HtmlControls.HtmlGenericControl
                            ' IDs and the CSS class come from the module name with spaces replaced
                            ' by hyphens, e.g. "Quality Check" gives li "Quality-Check" and anchor
                            ' "Quality-Checka".
                            HtmlListItem.ID = dr("Module_Name").ToString.Replace(" ", "-")
                            HtmlListItem.TagName = "li"
                            HtmlListItem.Attributes.Add("runat", "server")
                            ' GetURL adds the encrypted session query string, so each link carries
                            ' the current session values.
                            Dim URL As String = GetURL(dr("Module_Id").ToString.Trim, dr("Landing_Page").ToString)
                            Dim Hanchor As New HtmlControls.HtmlGenericControl
                            Hanchor.ID = dr("Module_Name").ToString.Replace(" ", "-") + "a"
                            Hanchor.Attributes.Add("href", URL)
                            Hanchor.TagName = "a"
                            Hanchor.InnerText = dr("Module_Name").ToString()
                            Hanchor.Attributes.Add("runat", "server")
                            Hanchor.Attributes.Add("class", dr("Module_Name").ToString.Replace(" ", "-"))
                            HtmlListItem.Controls.Add(Hanchor)
                            ModulePanel.Controls.Add(HtmlListItem)
                        End If
                    Catch ex As Exception

                    End Try

                Next
            Catch ex As Exception
                Dim strAdditionalInfo As New StringBuilder
                ExceptionHandler(ex, strAdditionalInfo.ToString)
            End Try
        Catch ex As Exception

        End Try

    End Sub


    Protected Sub lnkChangePwd_Click(sender As Object, e As EventArgs) Handles lnkChangePwd.Click
        Try
            Dim objEncryptionBLL As New BusinessLogicLayer.EncryptionBLL
            Dim action As String
            Dim ChangePasswordURL As String
            Dim PostMessage As String
            action = "Active"
            Dim objAdminConfiService As New AdminConfigServiceProxy.AdminConfigService
            ' The password page lives in the virtual directory registered for module id 101.
            Dim virtualDirName As String = objAdminConfiService.GetModuleVirtualDirectory(101)
            Dim objurlmssg As New URLMessage
            ' The action and module id are encrypted and placed after "changepassword.aspx?" as
            ' the whole query string.
            PostMessage = objurlmssg.Encrypt("AC=" + action + "&" + "M=" + CStr(Constants.MODULE_ID))
            ChangePasswordURL = Services.GetBaseURL + "/" + virtualDirName.Trim + "/" + "changepassword.aspx?" + PostMessage
            ' Passing False to Redirect lets the request finish without ending the response at
            ' once, so the catch below is not hit by the redirect.
            HttpContext.Current.Response.Redirect(ChangePasswordURL, False)

        Catch ex As Exception
            Dim strAdditionalInfo As New StringBuilder
            ExceptionHandler(ex, strAdditionalInfo.ToString)
        End Try

    End Sub

#Region "Logout"
    Protected Sub LoginStatus1_LoggingOut(sender As Object, e As LoginCancelEventArgs) Handles LoginStatus1.LoggingOut
        ' LoggingOut fires before LoggedOut clears the session, so the session values are still
        ' there; the logout is recorded as "Manual Logout" only when a browser fingerprint key
        ' exists.
        If Session("BrowserFingerPrintKey") IsNot Nothing Then
            Services.UpdateLogin(Session("UserId").ToString(), False, Session("GUID"), Session("IPAddress"), Session("MachineName"), Session("Browser"), Session("BrowserFingerPrintKey"), "Manual Logout", Session("LogID"), 103)
        End If
    End Sub
#End Region

#Region "Set Logo"
    ''' <summary>
    ''' SetClientLogo : Sets the logo based on Organization id
    ''' </summary> 
    ''' <remarks></remarks>
    Protected Sub SetClientLogo() 'Set Logo has changed due to Document Management.
        Try
            Dim ObjDocumentServiceProxy As New DocumentManagementService.DocumentManagementService
            Dim ds As DataSet
            ' The document service is asked for the storage path of the organisation logo document
            ' type, using the session GUID.
            ds = ObjDocumentServiceProxy.GetDocumentPath(Constants.OrgasationLogo, SessionManager.GUID)
            If ds.Tables.Count > 0 Then
                Dim dt As DataTable = ds.Tables(0)
                Dim ModulePath As String
                Dim ImagePath As String = "logo.jpg"
                ' If no table or row comes back, the logo image keeps its existing src.
                If dt.Rows.Count > 0 Then
                    ModulePath = dt.Rows(0).Item("Default_Location").ToString.Trim()
                    ' The image src goes through GetImageHandler.ashx with the fixed name
                    ' logo.jpg, the stored Default_Location as Type, and the session GUID.
                    imglogo.Attributes.Add("src", "GetImageHandler.ashx?ImageName=logo.jpg&Type=" & ModulePath & "&GUID=" & SessionManager.GUID.ToString())
                End If
            End If

        Catch exp As Exception
            Dim strAdditionalInfo As New StringBuilder
            ExceptionHandler(exp, strAdditionalInfo.ToString())
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Clear all the Application's cached objects 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub lnkClearCache_Click(sender As Object, e As EventArgs)
        Try
            ' Every entry in the application cache is walked and removed by key, so all users lose
            ' the cached data, not only this one.
            Dim CacheEnum As IDictionaryEnumerator = HttpContext.Current.Cache.GetEnumerator()
            While CacheEnum.MoveNext()
                HttpContext.Current.Cache.Remove(CacheEnum.Key.ToString())
            End While
            ' After clearing, the browser is sent back to the referring page; any failure, in
            ' removal or in the redirect, is swallowed by the empty catch.
            Response.Redirect(Request.UrlReferrer.AbsoluteUri)
        Catch exp As Exception
        End Try
    End Sub

End Class
