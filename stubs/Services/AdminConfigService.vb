' Stand-in for the AdminConfigServiceProxy web-service client: modules, subscriptions and the login log,
' kept in the site's database.
Imports System.Data
Imports ServiceStandIns

Namespace AdminConfigServiceProxy

    Public Class AdminConfigService

        Public Function GetModuleVirtualDirectory(ByVal ModuleId As Integer) As String
            Return Convert.ToString(GetValue("SP_Web_AdminConfig_GetModuleVirtualDirectory", "@ModuleId", ModuleId))
        End Function

        Public Function UpdateLoginStatus(ByVal UserId As String, ByVal LoginStatus As Boolean, ByVal GUID As Integer, ByVal IpAddress As String, ByVal MachineName As String, ByVal Browser As String, ByVal OperatingSystem As String, ByVal Remarks As String, ByVal LogID As String, ByVal MODULE_ID As Integer) As String
            Return Convert.ToString(GetValue("SP_Web_AdminConfig_UpdateLoginStatus", "@UserId", UserId, "@LoginStatus", LoginStatus, "@GUID", GUID, "@IpAddress", IpAddress, "@MachineName", MachineName, "@Browser", Browser, "@OperatingSystem", OperatingSystem, "@Remarks", Remarks, "@LogID", LogID, "@ModuleId", MODULE_ID))
        End Function

        Public Function CheckLoginStatus(ByVal UserID As String) As DataTable
            Return GetTable("SP_Web_AdminConfig_CheckLoginStatus", "@UserId", UserID)
        End Function

        Public Function GetModuleList() As DataTable
            Return GetTable("SP_Web_AdminConfig_GetModuleList")
        End Function

        Public Function GetSubscribedModulesByUserId(ByVal UserId As String) As DataTable
            Return GetTable("SP_Web_AdminConfig_GetSubscribedModules", "@GUID", Nothing, "@UserId", UserId, "@RoleId", Nothing, "@ModuleId", Nothing)
        End Function

        Public Function GetSubscribedModules(ByVal guid As Integer, ByVal RoleId As String) As DataTable
            Return GetTable("SP_Web_AdminConfig_GetSubscribedModules", "@GUID", guid, "@UserId", Nothing, "@RoleId", RoleId, "@ModuleId", Nothing)
        End Function

        Public Function GetModuleSubscriptionByGUID(ByVal GUID As Integer, ByVal moduleID As Integer) As DataTable
            Return GetTable("SP_Web_AdminConfig_GetSubscribedModules", "@GUID", GUID, "@UserId", Nothing, "@RoleId", Nothing, "@ModuleId", moduleID)
        End Function

    End Class

End Namespace
