Imports System.Collections.Generic
Imports System.Text
Imports Xunit

''' <summary>
''' The site from its start (scripts/start): the login, the module entry behind the licence check, the masters,
''' the page guard, logout and the support desk.
''' </summary>
Public Class SiteStartTests

    ''' <summary>
    ''' Posts the login form for module 103 (Engineering in the login page's list) and returns the
    ''' browser wherever the redirects ended, so callers judge the outcome by Url and Body.
    ''' </summary>
    Private Shared Function LogIn(ByVal strOrgCode As String, ByVal strUser As String, ByVal strPassword As String) As Browser
        Dim objBrowser As New Browser()
        objBrowser.Open("Login.aspx")
        objBrowser.Post("txtOrgCode", strOrgCode, "ddlModule", "103", "Login1$UserName", strUser, "Login1$Password", strPassword, "Login1$LoginButton", "Log In")
        Return objBrowser
    End Function

    ''' <summary>
    ''' Each option's value is the module id read from the database; 103 is the id LogIn posts.
    ''' </summary>
    <Fact>
    Public Sub LoginPageListsTheModulesFromTheDatabase()
        Dim objBrowser As New Browser()
        objBrowser.Open("Login.aspx")
        Assert.Contains("<option value=""103"">Engineering</option>", objBrowser.Body)
        Assert.Contains("<option value=""101"">Administration</option>", objBrowser.Body)
    End Sub

    <Fact>
    Public Sub WrongPasswordAndEmptyOrganisationAreRefused()
        ' Both tries, a wrong password and an empty organisation code, must end on the same
        ' unauthenticated marker and message, so the page does not say which field was wrong.
        For Each objTry As String() In {New String() {"HR01", "engineer", "wrong"}, New String() {"", "engineer", "highrise"}}
            Dim objBrowser As Browser = LogIn(objTry(0), objTry(1), objTry(2))
            Assert.Contains("Session=UnAuthenticated", objBrowser.Url)
            Assert.Contains("Invalid Username Or Password", objBrowser.Body)
        Next
    End Sub

    <Fact>
    Public Sub RightPasswordStopsAtTheLicenceCheck()
        ' Counting Login_Log rows before and after shows that stopping at the licence check writes
        ' no login row. Either licence outcome is accepted, a service that cannot be reached or a
        ' key that fails, and no redirect on the way may pass through Home.aspx.
        Dim intLogins As Integer = Query("SELECT Log_Id FROM Login_Log").Rows.Count
        Dim objBrowser As Browser = LogIn("HR01", "engineer", "highrise")
        Assert.True(objBrowser.Url.Contains("Session=ConnectInternet") OrElse objBrowser.Url.Contains("Session=InvalidKey"), objBrowser.Url)
        Assert.True(objBrowser.Body.Contains("Please connect to internet for validating your license!") OrElse objBrowser.Body.Contains("License validation failed for the user!"))
        Assert.DoesNotContain("Home.aspx", String.Join(" ", objBrowser.Redirects))
        Assert.Equal(intLogins, Query("SELECT Log_Id FROM Login_Log").Rows.Count)
    End Sub

    <Fact>
    Public Sub EnteringTheModuleSetsSessionAndTicketAndShowsHome()
        ' After module entry the home page shows user, organisation and module, and the forms
        ' ticket cookie .MONOAUTH must be set for the site.
        Dim objBrowser As Browser = EnterModule()
        Assert.EndsWith("/highrise/Master Library/Home.aspx", objBrowser.Url)
        Assert.Contains(">engineer</span>", objBrowser.Body)
        Assert.Contains("Organisation : HR01", objBrowser.Body)
        Assert.Contains(">Engineering</a>", objBrowser.Body)
        Assert.NotNull(objBrowser.Cookies.GetCookies(New Uri(Browser.Site))(".MONOAUTH"))
    End Sub

    <Fact>
    Public Sub PlainQueryEntrySignsNobodyInAndKeepsAnEnteredSession()
        ' The query string carries user, role and log id. A browser with no cookies that opens it
        ' is sent to login and gets no ticket, so query values alone sign nobody in; a browser
        ' that has entered keeps its own session on the same URL.
        Dim strPlain As String = "Master%20Library/Home.aspx?UserId=" & UserId & "&GUID=1&UserName=engineer&RoleId=" & RoleId & "&RoleName=Engineer&LogID=1"
        Dim objStranger As New Browser()
        objStranger.Open(strPlain)
        Assert.Contains("/Login.aspx", objStranger.Url)
        Assert.Null(objStranger.Cookies.GetCookies(New Uri(Browser.Site))(".MONOAUTH"))

        Dim objBrowser As Browser = EnterModule()
        objBrowser.Open(strPlain)
        Assert.Contains("/highrise/Master Library/Home.aspx", objBrowser.Url)
        Assert.Contains(">engineer</span>", objBrowser.Body)
    End Sub

    <Fact>
    Public Sub PageGuardSendsStrangersToLoginAndRoleWithoutRightToAccessDenied()
        Dim objStranger As New Browser()
        objStranger.Open("Transactions/HsnSacCode.aspx")
        Assert.Contains("/highrise/Login.aspx", objStranger.Url)

        Dim objBrowser As Browser = EnterModule()
        objBrowser.Open("Transactions/HsnSacCode.aspx")
        Assert.EndsWith("/Transactions/HsnSacCode.aspx", objBrowser.Url)
        Assert.Contains("gvHSNSACCode", objBrowser.Body)

        Query("UPDATE Role_Menu_Right SET Has_Right = 0 WHERE Role_Id = @Role AND Menu_Id = 124", "@Role", RoleId)
        Try
            objBrowser.Open("Transactions/HsnSacCode.aspx")
            Assert.Contains("/AccessDenied.aspx", objBrowser.Url)
        Finally
            ' The right is put back in Finally so a failed assertion does not leave the shared
            ' role without it for the other tests.
            Query("UPDATE Role_Menu_Right SET Has_Right = 1 WHERE Role_Id = @Role AND Menu_Id = 124", "@Role", RoleId)
        End Try
    End Sub

    <Fact>
    Public Sub SessionIsRestoredFromTheFormsTicket()
        ' Only the ticket cookie is copied into a new browser that has no session of its own; the
        ' page still shows user and organisation, so the session values are rebuilt from the
        ' ticket.
        Dim objBrowser As Browser = EnterModule()
        Dim objTicketOnly As New Browser()
        objTicketOnly.Cookies.Add(objBrowser.Cookies.GetCookies(New Uri(Browser.Site))(".MONOAUTH"))
        objTicketOnly.Open("Transactions/HsnSacCode.aspx")
        Assert.EndsWith("/Transactions/HsnSacCode.aspx", objTicketOnly.Url)
        Assert.Contains(">engineer</span>", objTicketOnly.Body)
        Assert.Contains("Organisation : HR01", objTicketOnly.Body)
    End Sub

    <Fact>
    Public Sub LogoutClosesTheLoginAndEndsTheSession()
        ' An open login row (Login_Status 1) is inserted and its id passed on entry. Logout must
        ' set that row's status to 0, finish within 20 seconds, land on login, and leave the
        ' guarded page closed afterwards.
        Dim strLogId As String = CStr(Query("INSERT INTO Login_Log (User_Id, GUID, Module_Id, Login_Status, Login_Time) VALUES (@User, 1, 103, 1, NOW()); SELECT LAST_INSERT_ID()", "@User", UserId).Rows(0)(0))
        Dim objBrowser As New Browser()
        objBrowser.Open("Master%20Library/Home.aspx" & ModuleQuery(strLogId:=strLogId))
        Dim objWatch As Diagnostics.Stopwatch = Diagnostics.Stopwatch.StartNew()
        objBrowser.PostBack("ctl00$LoginStatus1$ctl00", "")
        Assert.InRange(objWatch.Elapsed.TotalSeconds, 0, 20)
        Assert.Contains("/highrise/Login.aspx", objBrowser.Url)
        Assert.Equal(0, CInt(Query("SELECT Login_Status FROM Login_Log WHERE Log_Id = @Log", "@Log", CInt(strLogId)).Rows(0)(0)))
        objBrowser.Open("Transactions/HsnSacCode.aspx")
        Assert.Contains("/highrise/Login.aspx", objBrowser.Url)
    End Sub

    <Fact>
    Public Sub UnexpectedErrorIsLoggedAndShownOnTheSupportDesk()
        ' A ChangePWD value that cannot be decrypted raises an error the page does not handle; it
        ' must land on the support desk page showing a "[MSG:" text and add exactly one Error_Log
        ' row.
        Dim intLogged As Integer = Query("SELECT Error_Log_Id FROM Error_Log").Rows.Count
        Dim objBrowser As New Browser()
        objBrowser.Open("Login.aspx?ChangePWD=not-a-cipher&ModuleID=103")
        Assert.EndsWith("/DordezoSupportDesk.aspx", objBrowser.Url)
        Assert.Contains("[MSG:", objBrowser.Body)
        Assert.Equal(intLogged + 1, Query("SELECT Error_Log_Id FROM Error_Log").Rows.Count)
    End Sub

    <Fact>
    Public Sub AboutShowsTheVersionAndTheOtherPagesLeadHome()
        ' About must show the version string; the AccessDenied continue link and the
        ' under-construction Back button must both lead to the module home.
        Dim objBrowser As Browser = EnterModule()
        objBrowser.Open("About.aspx")
        Assert.Contains("14.0.17", objBrowser.Body)
        objBrowser.Open("AccessDenied.aspx")
        objBrowser.PostBack("lnkcontinue", "")
        Assert.EndsWith("/Master Library/Home.aspx", objBrowser.Url)
        objBrowser.Open("underconstration.aspx")
        objBrowser.Post("btnBack", "Back")
        Assert.EndsWith("/Master Library/Home.aspx", objBrowser.Url)
    End Sub

    <Fact>
    Public Sub HomeMenuOpensEachPageTheRoleMayOpen()
        ' The home page builds its menu from the LoadModuleWiseMenu page method, called here with
        ' an empty JSON body. The URLs come JSON-escaped inside a string, so the pattern matches
        ' \" around key and value, drops the leading "~/", and ends each captured URL at the next
        ' backslash.
        Dim objBrowser As Browser = EnterModule()
        Assert.Contains("PageMethods.LoadModuleWiseMenu", objBrowser.Body)
        Dim strJson As String = PostJson(objBrowser, "Master%20Library/Home.aspx/LoadModuleWiseMenu", "{}")
        Dim arrUrls As String() = Text.RegularExpressions.Regex.Matches(strJson, "Navigation_URL\\"":\\""~/([^\\]*)").Cast(Of Text.RegularExpressions.Match)().Select(Function(m) m.Groups(1).Value).ToArray()
        Assert.Contains("Transactions/HsnSacCode.aspx", arrUrls)
        Assert.DoesNotContain("uploaddoc.aspx", arrUrls)
        Assert.DoesNotContain("uploadimage.aspx", arrUrls)
        Query("INSERT INTO Project_Master (Projnm, Lib_No, GUID) VALUES ('Menu test', 1, 1)")
        Dim lstFailed As New List(Of String)
        For Each strUrl As String In arrUrls
            ' Spaces in paths such as "Master Library/..." are encoded before opening. A page
            ' fails when its status is not 200 or the final URL, with the query cut off, no longer
            ' ends in the menu path, as after a redirect to login or AccessDenied; failures are
            ' gathered so one run reports every page.
            objBrowser.Open(strUrl.Replace(" ", "%20"))
            If objBrowser.Status <> 200 OrElse Not objBrowser.Url.Split("?"c)(0).EndsWith(strUrl) Then lstFailed.Add(strUrl & " -> " & objBrowser.Status & " " & objBrowser.Url)
        Next
        Assert.Empty(lstFailed)

        ' With the right for menu 124 cleared, the rebuilt menu must leave the HsnSacCode entry
        ' out; Finally restores the right.
        Query("UPDATE Role_Menu_Right SET Has_Right = 0 WHERE Role_Id = @Role AND Menu_Id = 124", "@Role", RoleId)
        Try
            objBrowser.Open("Master%20Library/Home.aspx")
            Assert.DoesNotContain("HsnSacCode", PostJson(objBrowser, "Master%20Library/Home.aspx/LoadModuleWiseMenu", "{}"))
        Finally
            Query("UPDATE Role_Menu_Right SET Has_Right = 1 WHERE Role_Id = @Role AND Menu_Id = 124", "@Role", RoleId)
        End Try
    End Sub

    <Fact>
    Public Sub ResetPasswordShowsTheNewPassword()
        ' Reset with an empty user name only prompts for one. With a user name the new password is
        ' shown; apostrophes are turned into &#39; so either encoding of the quotes matches, and
        ' User_Master must then hold the Base64 of the shown password's UTF-8 bytes.
        Dim objBrowser As New Browser()
        objBrowser.Open("Login.aspx")
        objBrowser.Post("btnReset", "Reset", "txtUserName", "")
        Assert.Contains("Enter User Name", objBrowser.Body)
        Try
            objBrowser.Post("btnReset", "Reset", "txtUserName", "engineer")
            Assert.Contains("Your New Password is &#39;Reset@123&#39;", objBrowser.Body.Replace("'", "&#39;"))
            Assert.Equal(Convert.ToBase64String(Encoding.UTF8.GetBytes("Reset@123")), Query("SELECT Password FROM User_Master WHERE User_Id = @User", "@User", UserId).Rows(0)(0))
        Finally
            ' The stored password is written back in both User_Master and aspnet_Membership so
            ' later logins in other tests keep working.
            Query("UPDATE User_Master SET Password = @Password WHERE User_Id = @User", "@Password", "aGlnaHJpc2U=", "@User", UserId)
            Query("UPDATE aspnet_Membership SET Password = 'highrise' WHERE Password = 'Reset@123'")
        End Try
    End Sub

End Class
