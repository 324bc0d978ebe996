Imports System.Text
Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>
''' Menu rights (MenuRights with its GridviewUsercontrol) and the change of the signed-in user's own password
''' (Transactions_Password at ChangePassword.aspx), each on a role or user of the test's own.
''' </summary>
Public Class RightsTests

    ''' <summary>
    ''' Prefix of controls inside the contentMain placeholder, used to build posted field names.
    ''' </summary>
    Private Const Form As String = "ctl00$contentMain$"

    ''' <summary>A user of its own (role given) with an open login, entered into the module.</summary>
    Private Shared Function EnterAsNewUser(ByVal strUserName As String, ByVal strUserId As String, ByVal strRoleId As String) As Browser
        ' Every user made here starts with the same stored password, which the password tests
        ' treat as the current one.
        Query("INSERT INTO User_Master (User_Id, User_Name, Password, Role_Id, GUID) VALUES (@User, @Name, 'aGlnaHJpc2U=', @Role, 1)",
              "@User", strUserId, "@Name", strUserName, "@Role", strRoleId)
        ' Adds an open login row (status 1) for module 103. LAST_INSERT_ID in the same command
        ' returns its id, and ModuleQuery builds the home page URL from that id together with the
        ' user's name, id and role, so the browser enters the module without the login form.
        Dim strLogId As String = CStr(Query("INSERT INTO Login_Log (User_Id, GUID, Module_Id, Login_Status, Login_Time) VALUES (@User, 1, 103, 1, NOW()); SELECT LAST_INSERT_ID()", "@User", strUserId).Rows(0)(0))
        Dim objBrowser As New Browser()
        objBrowser.Open("Master%20Library/Home.aspx" & ModuleQuery(strUserName, strUserId, strRoleId, strLogId))
        Return objBrowser
    End Function

    Private Shared Sub RemoveUser(ByVal strUserId As String)
        ' Login rows are deleted before the user row.
        Query("DELETE FROM Login_Log WHERE User_Id = @User; DELETE FROM User_Master WHERE User_Id = @User", "@User", strUserId)
    End Sub

    ''' <summary>The name of the role's drop-down in the row of the menu.</summary>
    Private Shared Function RightField(ByVal strBody As String, ByVal intMenuId As Integer, ByVal intColumn As Integer) As String
        ' Matches the table row whose first cell is the menu id and second cell any name, then
        ' takes the nearest following select whose name ends in GV$ddl_<n>_<column>. Singleline
        ' lets .*? cross line breaks. The result is an empty string when nothing matches.
        Return Regex.Match(strBody, "<td>" & intMenuId & "</td><td>[^<]*</td>.*?name=""([^""]*GV\$ddl_\d+_" & intColumn & ")""", RegexOptions.Singleline).Groups(1).Value
    End Function

    <Fact>
    Public Sub SavedMenuRightsOfARoleAreKeptByThePageGuard()
        ' Ticks make the role name unique per run, because its column is found by exact header
        ' text.
        Dim strRoleName As String = "Rights test " & DateTime.Now.Ticks
        Dim strRoleId As String = Guid.NewGuid().ToString()
        Dim strUserId As String = Guid.NewGuid().ToString()
        Query("INSERT INTO Role_Master (Role_Id, Role_Name, GUID) VALUES (@Role, @Name, 1)", "@Role", strRoleId, "@Name", strRoleName)
        Try
            Dim objAdmin As Browser = EnterModule()
            objAdmin.Open("Transactions/MenuRights.aspx")
            Dim arrHeads As String() = Regex.Matches(objAdmin.Body, "<th>([^<]*)</th>").Cast(Of Match)().Select(Function(m) m.Groups(1).Value).ToArray()
            Dim intColumn As Integer = Array.IndexOf(arrHeads, strRoleName)
            ' The index counts every th cell. A value above 1 puts the role past the menu id and
            ' menu name columns, and the same index is the drop-down's name suffix.
            Assert.True(intColumn > 1)
            Assert.Contains("<td>124</td><td>HsnSacCode</td>", objAdmin.Body)

            ' Posts 1 for menu 128 and 2 for menu 124. They are stored as Has_Right 1 and 0, the
            ' role ends with exactly one granted menu, and the page reshows 124 as N (value 2).
            objAdmin.PostBack(Form & "imgSaveRights", "", RightField(objAdmin.Body, 128, intColumn), "1", RightField(objAdmin.Body, 124, intColumn), "2")
            Assert.Equal(1, CInt(Query("SELECT Has_Right FROM Role_Menu_Right WHERE Role_Id = @Role AND Menu_Id = 128", "@Role", strRoleId).Rows(0)(0)))
            Assert.Equal(0, CInt(Query("SELECT Has_Right FROM Role_Menu_Right WHERE Role_Id = @Role AND Menu_Id = 124", "@Role", strRoleId).Rows(0)(0)))
            Assert.Equal(1, Query("SELECT Menu_Id FROM Role_Menu_Right WHERE Role_Id = @Role AND Has_Right = 1", "@Role", strRoleId).Rows.Count)
            Assert.Matches("selected=""selected"" value=""2"">N<", Regex.Match(objAdmin.Body, "name=""" & Regex.Escape(RightField(objAdmin.Body, 124, intColumn)) & """.*?</select>", RegexOptions.Singleline).Value)

            ' A user of the new role can stay on MenuRights, which menu 128 grants, while
            ' HsnSacCode (menu 124, refused) sends that user to AccessDenied.
            Dim objUser As Browser = EnterAsNewUser("rights" & DateTime.Now.Ticks, strUserId, strRoleId)
            objUser.Open("Transactions/MenuRights.aspx")
            Assert.EndsWith("/Transactions/MenuRights.aspx", objUser.Url)
            objUser.Open("Transactions/HsnSacCode.aspx")
            Assert.Contains("/AccessDenied.aspx", objUser.Url)

            ' Cancel returns to MenuRights on tab 4.
            objAdmin.PostBack(Form & "ImageCancel", "")
            Assert.EndsWith("/Transactions/MenuRights.aspx?tab=4", objAdmin.Url)
        Finally
            ' Cleanup always runs. The last statement grants every menu of module 103 to the role
            ' in RoleId, where ON DUPLICATE KEY sets existing rows to 1.
            RemoveUser(strUserId)
            Query("DELETE FROM Role_Menu_Right WHERE Role_Id = @Role; DELETE FROM Role_Master WHERE Role_Id = @Role", "@Role", strRoleId)
            Query("INSERT INTO Role_Menu_Right (Role_Id, Menu_Id, Has_Right) SELECT @Role, Menu_Id, 1 FROM Menu_Master WHERE Module_Id = 103 ON DUPLICATE KEY UPDATE Has_Right = 1", "@Role", RoleId)
        End Try
    End Sub

    <Fact>
    Public Sub PageGuardEndsAStrangersAndARefusedRolesRequest()
        ' The request is anonymous, and the redirect is not followed, so the first response itself
        ' must lack the save button.
        Dim objRequest As Net.HttpWebRequest = CType(Net.WebRequest.Create(Browser.Site & "Transactions/MenuRights.aspx"), Net.HttpWebRequest)
        objRequest.AllowAutoRedirect = False
        Using objResponse As Net.WebResponse = objRequest.GetResponse(), objReader As New IO.StreamReader(objResponse.GetResponseStream())
            Assert.DoesNotContain("imgSaveRights", objReader.ReadToEnd())
        End Using

        Dim objAdmin As Browser = EnterModule()
        objAdmin.Open("Transactions/MenuRights.aspx")
        Dim arrHeads As String() = Regex.Matches(objAdmin.Body, "<th>([^<]*)</th>").Cast(Of Match)().Select(Function(m) m.Groups(1).Value).ToArray()
        Dim strField As String = RightField(objAdmin.Body, 124, Array.IndexOf(arrHeads, "Engineer"))
        ' The stranger copies the admin's URL and form body but not the admin's session, so the
        ' same save post lands on the login page.
        Dim objStranger As New Browser() With {.Url = objAdmin.Url, .Body = objAdmin.Body}
        objStranger.PostBack(Form & "imgSaveRights", "", strField, "2")
        Assert.Contains("/highrise/Login.aspx", objStranger.Url)
        ' Taking menu 128 from the shared role turns the admin's identical post into AccessDenied;
        ' Finally restores the right.
        Query("UPDATE Role_Menu_Right SET Has_Right = 0 WHERE Role_Id = @Role AND Menu_Id = 128", "@Role", RoleId)
        Try
            objAdmin.PostBack(Form & "imgSaveRights", "", strField, "2")
            Assert.Contains("/AccessDenied.aspx", objAdmin.Url)
        Finally
            Query("UPDATE Role_Menu_Right SET Has_Right = 1 WHERE Role_Id = @Role AND Menu_Id = 128", "@Role", RoleId)
        End Try
        ' Neither refused post changed menu 124, which is still granted.
        Assert.Equal(1, CInt(Query("SELECT Has_Right FROM Role_Menu_Right WHERE Role_Id = @Role AND Menu_Id = 124", "@Role", RoleId).Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub SignedInUserChangesOwnPasswordFromTheMasterLink()
        Dim strUserId As String = Guid.NewGuid().ToString()
        Try
            Dim objBrowser As Browser = EnterAsNewUser("pwd" & DateTime.Now.Ticks, strUserId, RoleId)
            ' A postback from the master page's link lands on the change-password page.
            objBrowser.PostBack("ctl00$lnkChangePwd", "")
            Assert.Contains("/highrise/changepassword.aspx?", objBrowser.Url)

            ' The .x and .y coordinates make the image button count as clicked. An empty old
            ' password gets a prompt instead of a change.
            objBrowser.Post(Form & "txtOldPassword", "", Form & "txtNewPassword", "Site@2024", Form & "txtConfirmNewPassword", "Site@2024", Form & "imgBtnChangePassword.x", "1", Form & "imgBtnChangePassword.y", "1")
            Assert.Contains(">Enter old password<", objBrowser.Body)
            objBrowser.Post(Form & "txtOldPassword", "highrise", Form & "txtNewPassword", "Site@2024", Form & "txtConfirmNewPassword", "Site@2024", Form & "imgBtnChangePassword.x", "1", Form & "imgBtnChangePassword.y", "1")
            Assert.Contains(">Password changed successfully!<", objBrowser.Body)
            ' The new password is stored as base64 of its UTF-8 bytes.
            Assert.Equal(Convert.ToBase64String(Encoding.UTF8.GetBytes("Site@2024")), Query("SELECT Password FROM User_Master WHERE User_Id = @User", "@User", strUserId).Rows(0)(0))
        Finally
            RemoveUser(strUserId)
        End Try
    End Sub

    <Fact>
    Public Sub WrongOldPasswordAndMismatchedConfirmationAreRefused()
        Dim strUserId As String = Guid.NewGuid().ToString()
        Try
            Dim objBrowser As Browser = EnterAsNewUser("pwd" & DateTime.Now.Ticks, strUserId, RoleId)
            objBrowser.Open("ChangePassword.aspx")
            ' A wrong old password, and then a confirmation that differs from the new password,
            ' are both refused with their own messages.
            objBrowser.Post(Form & "txtOldPassword", "wrong", Form & "txtNewPassword", "Site@2024", Form & "txtConfirmNewPassword", "Site@2024", Form & "imgBtnChangePassword.x", "1", Form & "imgBtnChangePassword.y", "1")
            Assert.Contains(">Invalid password<", objBrowser.Body)
            objBrowser.Post(Form & "txtOldPassword", "highrise", Form & "txtNewPassword", "Site@2024", Form & "txtConfirmNewPassword", "Site@2025", Form & "imgBtnChangePassword.x", "1", Form & "imgBtnChangePassword.y", "1")
            Assert.Contains(">Password confirmation failed<", objBrowser.Body)
            ' After both refusals the stored password is still the one the user was created with.
            Assert.Equal("aGlnaHJpc2U=", Query("SELECT Password FROM User_Master WHERE User_Id = @User", "@User", strUserId).Rows(0)(0))
        Finally
            RemoveUser(strUserId)
        End Try
    End Sub

End Class
