Imports Microsoft.VisualBasic
Imports System.IO
Imports System.Web
Imports System.Collections.Generic
Imports System.Net
Imports System.Configuration

Namespace Global
''' <summary>
''' Shared-only helper for error logging with redirect, logout, paging a DataTable and building the
''' base URL. It also has thin wrappers that create a new UserRightService or AdminConfigService
''' proxy on every call.
''' </summary>
Public Class Services
    ''' <summary>
    ''' Being Shared, this is one value for every request and user in the application. PageBase sets
    ''' it to True before calling Logout, which reads it to choose between the session-timeout and
    ''' login pages.
    ''' </summary>
    Public Shared IsSessionExpire As Boolean
#Region "Error Handling Service"

    ''' <summary>
    ''' Private constructor, so the class is used only through its Shared members.
    ''' </summary>
    Private Sub New()
    End Sub


    ''' <summary>
    ''' Error Handling Service : Called from Catch section of the code
    ''' </summary>
    ''' <param name="ex">Current Exception Stack</param>
    ''' <param name="additionalInfo">Any additional information regarding place where exception raised</param>
    ''' <returns>AppError ( Current Exception Message to be displayed in Block/Alert Message on UI ), if Current exception is not raised by ThrowError then NULL will be return and based on NULL we can show generic Error messae on UI ) </returns>
    Public Shared Function ErrorHandlingService(ByVal ex As System.Exception, ByVal additionalInfo As String) As String
        ' Builds an ErrorMessage from the exception. For SQL Server errors numbered 50000 or
        ' above, it returns the first error's text without logging. Otherwise it logs the error,
        ' passes the description to the error page through Session("ErrorMessage") and redirects;
        ' every other path returns an empty string.
        Try
            'Define an instance of Error Logging Web Service
            Dim objELS As New ErrorLogService.ErrorLogService

            'Get HostName and IP Address of machine on which error is raised
            Dim strIPAddress As String
            Dim oIPHost() As System.Net.IPAddress
            ' These are the web server's own addresses, not the client's.
            oIPHost = Dns.GetHostAddresses(Dns.GetHostName)

            'There are some cases when HOst Address contains both IPV6 and IPV4, In that case there is a problem of exception is raised. 
            If oIPHost.Length > 1 Then
                ' With several addresses the second one is used, so its address family depends on
                ' the order GetHostAddresses returns.
                strIPAddress = oIPHost(1).ToString()
            Else
                strIPAddress = oIPHost(0).ToString()
            End If

            'Define an instance of ErrorMesage
            Dim objEM As New ErrorLogService.ErrorMessage

            objEM.ErrorMessageID = 0
            objEM.ErrorHostAddress = strIPAddress
            ' Now is the server's local time.
            objEM.ErrorMessageDate = Now
            ' The description format is [MSG:...]; [DEBUG_INFO:...]; [STACK_TRACE: ...]. It is
            ' rebuilt below for SQL errors once the procedure name is appended.
            objEM.ErrorMessageDescription = "[MSG:" & ex.Message.ToString.Trim() & "];  [DEBUG_INFO:" & additionalInfo & "]; [STACK_TRACE: " & ex.StackTrace.ToString.Trim() & "]"

            objEM.ModuleName = ConfigurationManager.AppSettings("ModuleName")
            ' Module version comes from SessionManager here, whereas ErrorHandlingServiceForPopup
            ' reads it from the ModuleVersion app setting.
            objEM.ModuleVersion = SessionManager.BuildVersion
            objEM.ProductName = ConfigurationManager.AppSettings("ProductName")
            objEM.ProductVersion = ConfigurationManager.AppSettings("ProductVersion")

            'This is below code is added because by default we are getting General Exception, So I need to find required exception which raised by 
            'SQL server by using RaisError and get its Number.

            If ex.GetType().Name.Trim().ToUpper() = "SQLEXCEPTION" Then
                ' The branch is chosen by the exception's simple type name compared
                ' case-insensitively, and this assignment is an implicit narrowing conversion.
                Dim sqlEx As System.Data.SqlClient.SqlException
                sqlEx = ex
                additionalInfo = additionalInfo & " ;SPName= " & sqlEx.Procedure

                objEM.ErrorMessageDescription = "[MSG:" & ex.Message.ToString.Trim() & "];  [DEBUG_INFO:" & additionalInfo & "]; [STACK_TRACE: " & ex.StackTrace.ToString.Trim() & "]"

                If (sqlEx IsNot Nothing) Then
                    ' A number of 50000 or more marks a user-defined RAISERROR message. Its text
                    ' is returned for the caller to show, instead of logging and redirecting.
                    If (sqlEx.Number >= 50000) Then

                        Return sqlEx.Errors(0).Message
                    End If
                End If
            End If

            'Now write this into the database
            If (objELS.WriteErrorLog(objEM, False)) Then
                ' Reached only when the log write succeeded. Redirect with False lets the current
                ' request finish before the browser moves to the error page.
                HttpContext.Current.Session("ErrorMessage") = Nothing
                HttpContext.Current.Session("ErrorMessage") = objEM.ErrorMessageDescription
                HttpContext.Current.Response.Redirect("~\DordezoSupportDesk.aspx", False)

            Else
                'Display generic error message if Error Handling Service failure
                HttpContext.Current.Response.Write("Error in Error Handling Service<br />" & HttpUtility.HtmlEncode(ex.ToString()))
            End If

            Return String.Empty

        Catch exp As Exception
            ' Any failure while logging writes the original exception, HTML-encoded, into the
            ' response rather than the one caught here.
            HttpContext.Current.Response.Write("Error in Error Handling Service<br />" & HttpUtility.HtmlEncode(ex.ToString()))
            Return String.Empty

        End Try

    End Function

    ''' <summary>
    ''' Same flow as ErrorHandlingService with three differences. The module version comes from app
    ''' settings, user-defined SQL errors are logged before their text is returned, and the redirect
    ''' goes to BusyPageForPopup.aspx.
    ''' </summary>
    Public Shared Function ErrorHandlingServiceForPopup(ByVal ex As System.Exception, ByVal additionalInfo As String) As String
        Try
            'Define an instance of Error Logging Web Service
            Dim objELS As New ErrorLogService.ErrorLogService

            'Get HostName and IP Address of machine on which error is raised
            Dim strIPAddress As String
            Dim oIPHost() As System.Net.IPAddress
            oIPHost = Dns.GetHostAddresses(Dns.GetHostName)

            'There are some cases when HOst Address contains both IPV6 and IPV4, In that case there is a problem of exception is raised. 
            If oIPHost.Length > 1 Then
                strIPAddress = oIPHost(1).ToString()
            Else
                strIPAddress = oIPHost(0).ToString()
            End If

            'Define an instance of ErrorMesage
            Dim objEM As New ErrorLogService.ErrorMessage

            objEM.ErrorMessageID = 0
            objEM.ErrorHostAddress = strIPAddress
            objEM.ErrorMessageDate = Now
            objEM.ErrorMessageDescription = "[MSG:" & ex.Message.ToString.Trim() & "];  [DEBUG_INFO:" & additionalInfo & "]; [STACK_TRACE: " & ex.StackTrace.ToString.Trim() & "]"

            objEM.ModuleName = ConfigurationManager.AppSettings("ModuleName")
            objEM.ModuleVersion = ConfigurationManager.AppSettings("ModuleVersion")
            objEM.ProductName = ConfigurationManager.AppSettings("ProductName")
            objEM.ProductVersion = ConfigurationManager.AppSettings("ProductVersion")

            'This is below code is added because by default we are getting General Exception, So I need to find required exception which raised by 
            'SQL server by using RaisError and get its Number.

            If ex.GetType().Name.Trim().ToUpper() = "SQLEXCEPTION" Then
                Dim sqlEx As System.Data.SqlClient.SqlException
                sqlEx = ex
                additionalInfo = additionalInfo & " ;SPName= " & sqlEx.Procedure

                objEM.ErrorMessageDescription = "[MSG:" & ex.Message.ToString.Trim() & "];  [DEBUG_INFO:" & additionalInfo & "]; [STACK_TRACE: " & ex.StackTrace.ToString.Trim() & "]"

                If (sqlEx IsNot Nothing) Then
                    If (sqlEx.Number >= 50000) Then
                        ' The write's result only decides whether the fallback message is written;
                        ' either way the RAISERROR text is returned.
                        If (objELS.WriteErrorLog(objEM, False)) Then
                        Else
                            'Display generic error message if Error Handling Service failure
                            HttpContext.Current.Response.Write("Error in Error Handling Service<br />" & HttpUtility.HtmlEncode(ex.ToString()))
                        End If


                        Return sqlEx.Errors(0).Message
                    End If
                End If
            End If

            'Now write this into the database
            If (objELS.WriteErrorLog(objEM, False)) Then
                HttpContext.Current.Session("ErrorMessage") = Nothing
                HttpContext.Current.Session("ErrorMessage") = objEM.ErrorMessageDescription
                ' This URL has no ~ prefix, so it resolves against the folder of the current
                ' request.
                HttpContext.Current.Response.Redirect("BusyPageForPopup.aspx", False)

            Else
                'Display generic error message if Error Handling Service failure
                HttpContext.Current.Response.Write("Error in Error Handling Service<br />" & HttpUtility.HtmlEncode(ex.ToString()))
            End If

            Return String.Empty

        Catch exp As Exception
            HttpContext.Current.Response.Write("Error in Error Handling Service<br />" & HttpUtility.HtmlEncode(ex.ToString()))
            Return String.Empty

        End Try

    End Function


    ''' <summary>
    ''' Clears and abandons the session, then asks the admin config service for the AdminTool
    ''' module's virtual directory. It redirects to SessionTimeout.aspx when IsSessionExpire is set,
    ''' or to Login.aspx otherwise. For example, base B and directory " admin " give
    ''' B/admin/Login.aspx? after trimming.
    ''' </summary>
    Public Shared Sub Logout(Optional ByVal LogKillSession As Boolean = False)
        Dim objLogger As Logger = Logger.GetInstance
        Dim strURL As String = String.Empty
        If IsSessionExpire Then
            objLogger.WriteToFile("Services.Logout - IsSessionExpire = True")
            HttpContext.Current.Session("username") = ""
            HttpContext.Current.Session.Clear()
            HttpContext.Current.Session.Abandon()

            Dim adminService As New AdminConfigServiceProxy.AdminConfigService
            Dim strModuleVirtualDir As String = adminService.GetModuleVirtualDirectory(Constants.MODULE_LIST.AdminTool)
            If Not LogKillSession Then
                strURL = GetBaseURL() + "/" + strModuleVirtualDir.Trim() + "/" & "SessionTimeout.aspx?"
            Else
                ' The Boolean is concatenated as text, so a kill-session logout appends
                ' LogKillSession=True. This argument is read only when IsSessionExpire is True.
                strURL = GetBaseURL() + "/" + strModuleVirtualDir.Trim() + "/" & "SessionTimeout.aspx?LogKillSession=" & LogKillSession
            End If
        Else
            objLogger.WriteToFile("Services.Logout - IsSessionExpire = False")
            HttpContext.Current.Session("username") = ""
            HttpContext.Current.Session.Clear()
            HttpContext.Current.Session.Abandon()

            Dim adminService As New AdminConfigServiceProxy.AdminConfigService
            Dim strModuleVirtualDir As String = adminService.GetModuleVirtualDirectory(Constants.MODULE_LIST.AdminTool)
            strURL = GetBaseURL() + "/" + strModuleVirtualDir.Trim() + "/" & "Login.aspx?"
        End If
        objLogger.WriteToFile("Services.Logout - Redirecting to " + strURL)
        ' False keeps the response running, so code after a Logout call still executes before the
        ' redirect reaches the browser.
        HttpContext.Current.Response.Redirect(strURL, False)

    End Sub

#End Region

#Region "Get Menu List By Role Id"

    Public Shared Function GetMenuListByRoleId(roleId As String, rightType As Integer, menu_Type As Integer) As DataTable
        ' VB's = treats a Nothing string as empty, so both Nothing and an empty roleId return
        ' Nothing without calling the service.
        If (roleId = Nothing) Then
            Return Nothing
        End If
        Dim objUserRight As New UserRightService.UserRightService
        Return objUserRight.GetMenuListByRoleId(roleId, rightType, menu_Type)

    End Function
#End Region

#Region "Check Page Security"
    ''' <summary>
    ''' PageBase passes Constants.MODULE_ID as Right_Type and the page's file name as
    ''' PageSecurityName.
    ''' </summary>
    Public Shared Function GetPageSecurityByUserId(ByVal UserId As String, Right_Type As Integer, ByVal PageSecurityName As String) As DataTable
        Dim objUserRight As New UserRightService.UserRightService
        Return objUserRight.GetPageSecurityByUserId(UserId, Right_Type, PageSecurityName)

    End Function
#End Region

#Region "Get Role Id"
    ''' <summary>
    ''' Get Role Id
    ''' </summary>
    ''' <param name="roleName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetRoleIdForUser(roleName As String) As Guid
        Dim objUserRight As New UserRightService.UserRightService
        Return objUserRight.GetRoleIdForUser(roleName)

    End Function

#End Region

#Region "Templates"

    ''' <summary>
    ''' The role-based and user-based variants pass the same right type, reference ID and right ID
    ''' to the user-right service.
    ''' </summary>
    Public Shared Function GetProcessListByRoleId(roleId As String, Right_Type As Integer, Ref_Id As Integer, Right_Id As Integer) As DataTable
        Dim objUserRight As New UserRightService.UserRightService
        Return objUserRight.GetProcessListByRoleId(roleId, Right_Type, Ref_Id, Right_Id)
    End Function

    Public Shared Function GetProcessListByUserId(UserId As String, Right_Type As Integer, Ref_Id As Integer, Right_Id As Integer) As DataTable
        Dim objUserRight As New UserRightService.UserRightService
        Return objUserRight.GetProcessListByUserId(UserId, Right_Type, Ref_Id, Right_Id)
    End Function

#End Region

#Region "Get Module List By Role Id"

    Public Shared Function GetModuleListByRoleId(roleId As String, right_Id As Integer) As DataTable
        Dim objUserRight As New UserRightService.UserRightService
        Return objUserRight.GetModuleListByRoleId(roleId, right_Id)
    End Function
#End Region

#Region "Filter Data Page wise"

    ''' <summary>
    ''' Returns a DataSet whose first table holds one page of dt, using a zero-based page index. Its
    ''' second table has one RecordCount row with dt's total row count. For example, 25 rows, size
    ''' 10 and index 2 skip 20 and take 5, with RecordCount 25.
    ''' </summary>
    Public Shared Function FilterDataPageWise(dt As DataTable, intCurrentPageIndex As Integer, intPageSize As Integer) As DataSet
        Dim dtRecordCount As New DataTable()
        Dim dsResult As New DataSet
        Dim tb As DataTable
        ' The query is deferred, so Count and CopyToDataTable each run it over dt.
        Dim ReturnedRows = From row In dt Skip intCurrentPageIndex * intPageSize Take intPageSize
        If ReturnedRows.Count > 0 Then
            dsResult.Tables.Add(ReturnedRows.CopyToDataTable())
            dtRecordCount.Columns.Add("RecordCount", GetType(Integer))
            dtRecordCount.Rows.Add(dt.Rows.Count)
            dsResult.Tables.Add(dtRecordCount)
            dsResult.AcceptChanges()
        Else
            ' An empty page returns a full copy of dt instead, because CopyToDataTable cannot take
            ' an empty sequence. This happens with an index past the last page, a page size of 0
            ' or an empty dt.
            tb = New DataTable
            tb = dt.Copy()
            dsResult.Tables.Add(tb)
            dtRecordCount.Columns.Add("RecordCount", GetType(Integer))
            dtRecordCount.Rows.Add(dt.Rows.Count)
            dsResult.Tables.Add(dtRecordCount)
            dsResult.AcceptChanges()

        End If
        Return dsResult

    End Function


#End Region

#Region "Get Base URL"
    ''' <summary>
    ''' A Dev app setting equal to true in any letter case returns a fixed development host.
    ''' Otherwise the result is the scheme plus the request's authority, which includes the port
    ''' only when it is not the scheme's default.
    ''' </summary>
    Public Shared Function GetBaseURL() As String
        If ConfigurationManager.AppSettings("Dev") IsNot Nothing Then
            If ConfigurationManager.AppSettings("Dev").ToLower() = "True".ToLower() Then
                Return "http://devhost.example:85"
            Else
                Return HttpContext.Current.Request.Url.Scheme + "://" + HttpContext.Current.Request.Url.Authority
            End If

        Else
            Return HttpContext.Current.Request.Url.Scheme + "://" + HttpContext.Current.Request.Url.Authority

        End If

    End Function

#End Region

#Region "Get Module List "
    Public Shared Function GetModuleList() As DataTable
        Dim adminService As New AdminConfigServiceProxy.AdminConfigService
        Return adminService.GetModuleList()
    End Function
#End Region


#Region "Get Subscribed Modules"
    Public Shared Function GetSubscribedModules(guid As Integer, RoleId As String) As DataTable
        Dim adminService As New AdminConfigServiceProxy.AdminConfigService
        Return adminService.GetSubscribedModules(guid, RoleId)
    End Function
#End Region


#Region "Update Login"
    Public Shared Function UpdateLogin(UserId As String,
                                       LoginStatus As Boolean,
                                       GUID As Integer,
                                       IpAddress As String,
                                       MachineName As String,
                                       Browser As String,
                                       OperatingSystem As String,
                                       Remarks As String,
                                       LogID As String,
                                       MODULE_ID As Integer) As String

        Dim adminService As New AdminConfigServiceProxy.AdminConfigService
        Return adminService.UpdateLoginStatus(UserId, LoginStatus, GUID, IpAddress, MachineName, Browser, OperatingSystem, Remarks, LogID, 103)
    End Function
#End Region

    ''' <summary>
    ''' Looks first for the report in a folder named after the session GUID; for example, GUID 7 and
    ''' Inv.rpt check ~/Reports/7/Inv.rpt. It falls back to ~/Reports/Inv.rpt without checking that
    ''' this file exists.
    ''' </summary>
    Public Shared Function ReportCall(ByVal strReportName As String) As String
        Dim GUID As Integer = SessionManager.GUID
        Dim strPathDireactory As String = HttpContext.Current.Server.MapPath("~/Reports/" & GUID & "/" & strReportName)
        If (File.Exists(strPathDireactory)) Then
            Return HttpContext.Current.Server.MapPath("~/Reports/" & GUID & "/" & strReportName)
        Else
            Return HttpContext.Current.Server.MapPath("~/Reports/" & strReportName)
        End If

    End Function

#Region "Check Login Status"
    Public Shared Function CheckLoginStatus(UserID As String) As DataTable
        Dim adminService As New AdminConfigServiceProxy.AdminConfigService
        Return adminService.CheckLoginStatus(UserID)
    End Function
#End Region

#Region "Get Module Subscription By Guid"
    Public Shared Function GetModuleSubscriptionByGUID(GUID As Integer, moduleID As Integer) As DataTable
        Dim adminService As New AdminConfigServiceProxy.AdminConfigService
        Return adminService.GetModuleSubscriptionByGUID(GUID, moduleID)
    End Function
#End Region

#Region "Events Security"
    Public Shared Function CheckVaildEvent(EventNo As String) As Boolean
        Dim VaildEvents As String = SessionManager.EventList.Trim()
        Dim Events As String()
        Dim IsExists As Boolean
        Dim i As Integer
        ' EventList is split on commas and each entry is compared exactly with EventNo,
        ' case-sensitively and without trimming. The list "12, 15" therefore matches "12" but not
        ' "15".
        Events = VaildEvents.Split(",")
        IsExists = False

        For i = 0 To Events.Length - 1
            If Events(i) = EventNo.ToString() Then
                IsExists = True
                Exit For
            End If
        Next
        Return IsExists
    End Function
#End Region

#Region "Get Module List By UserId"

    Public Shared Function GetModuleListByUserId(Userid As String, right_Id As Integer) As DataTable
        Dim objUserRight As New UserRightService.UserRightService
        Return objUserRight.GetModuleListByUserId(Userid, right_Id)
    End Function

#End Region

#Region "Get Subscribed Modules By UserId"
    Public Shared Function GetSubscribedModulesByUserId(UserId As String) As DataTable
        Dim adminService As New AdminConfigServiceProxy.AdminConfigService
        Return adminService.GetSubscribedModulesByUserId(UserId)
    End Function
#End Region

#Region "Get Subscribed Modules By UserId"
    ''' <summary>
    ''' This overload calls the user-right service's GetProcessListByRoleId, so for the same
    ''' arguments it returns what GetProcessListByRoleId above returns.
    ''' </summary>
    Public Shared Function GetSubscribedModulesByUserId(roleId As String, Right_Type As Integer, Ref_Id As Integer, Right_Id As Integer) As DataTable
        Dim objUserRight As New UserRightService.UserRightService
        Return objUserRight.GetProcessListByRoleId(roleId, Right_Type, Ref_Id, Right_Id)
    End Function
#End Region

End Class
End Namespace
