' Stand-in for the UserRightService web-service client: roles' rights on menus, pages, modules and processes,
' read from and written to the site's database.
Imports System.Data
Imports ServiceStandIns

Namespace UserRightService

    Public Class UserRightService

        Public Function GetMenuListByRoleId(ByVal roleId As String, ByVal rightType As Integer, ByVal menu_Type As Integer) As DataTable
            Return GetTable("SP_Web_UserRight_GetMenuListByRoleId", "@RoleId", roleId, "@ModuleId", rightType, "@MenuType", menu_Type)
        End Function

        Public Function GetPageSecurityByUserId(ByVal UserId As String, ByVal Right_Type As Integer, ByVal PageSecurityName As String) As DataTable
            Return GetTable("SP_Web_UserRight_GetPageSecurity", "@UserId", UserId, "@ModuleId", Right_Type, "@PageName", PageSecurityName)
        End Function

        Public Function GetRoleIdForUser(ByVal roleName As String) As Guid
            Dim objRoleId As Object = GetValue("SP_Web_UserRight_GetRoleId", "@RoleName", roleName)
            If objRoleId Is Nothing OrElse IsDBNull(objRoleId) Then Return Guid.Empty
            Return New Guid(objRoleId.ToString())
        End Function

        Public Function GetProcessListByRoleId(ByVal roleId As String, ByVal Right_Type As Integer, ByVal Ref_Id As Integer, ByVal Right_Id As Integer) As DataTable
            Return GetTable("SP_Web_UserRight_GetProcessList", "@UserId", Nothing, "@RoleId", roleId, "@ProcessId", Right_Type, "@RefId", Ref_Id, "@ActionId", Right_Id)
        End Function

        Public Function GetProcessListByUserId(ByVal UserId As String, ByVal Right_Type As Integer, ByVal Ref_Id As Integer, ByVal Right_Id As Integer) As DataTable
            Return GetTable("SP_Web_UserRight_GetProcessList", "@UserId", UserId, "@RoleId", Nothing, "@ProcessId", Right_Type, "@RefId", Ref_Id, "@ActionId", Right_Id)
        End Function

        Public Function GetModuleListByRoleId(ByVal roleId As String, ByVal right_Id As Integer) As DataTable
            Return GetTable("SP_Web_UserRight_GetModuleList", "@UserId", Nothing, "@RoleId", roleId, "@ModuleId", right_Id)
        End Function

        Public Function GetModuleListByUserId(ByVal Userid As String, ByVal right_Id As Integer) As DataTable
            Return GetTable("SP_Web_UserRight_GetModuleList", "@UserId", Userid, "@RoleId", Nothing, "@ModuleId", right_Id)
        End Function

        Public Function LoadModuleWiseMenu(ByVal ModuleId As Integer, ByVal UserId As String, ByVal LicenseKey As String) As DataTable
            Return GetTable("SP_Web_UserRight_LoadModuleWiseMenu", "@ModuleId", ModuleId, "@UserId", UserId)
        End Function

        ' One row per menu of the module, one Y/N column per role.
        Public Function GetMenuPermissionsDetail(ByVal ModuleName As String) As DataTable
            Dim dtRights As DataTable = GetTable("SP_Web_UserRight_GetMenuPermissions", "@ModuleName", ModuleName)
            Dim dtMatrix As New DataTable()
            dtMatrix.Columns.Add("Menu_Id", GetType(Integer))
            dtMatrix.Columns.Add("Menu_Caption", GetType(String))
            For Each drRight As DataRow In dtRights.Rows
                If Not dtMatrix.Columns.Contains(drRight("Role_Name")) Then dtMatrix.Columns.Add(drRight("Role_Name"), GetType(String))
                Dim arrRows() As DataRow = dtMatrix.Select("Menu_Id = " & drRight("Menu_Id"))
                Dim drMenu As DataRow = If(arrRows.Length > 0, arrRows(0), dtMatrix.Rows.Add(drRight("Menu_Id"), drRight("Menu_Caption")))
                drMenu(drRight("Role_Name")) = drRight("Permission")
            Next
            Return dtMatrix
        End Function

        Public Function InsertUpdateMenuPermissions(ByVal dtPermissions As DataTable, ByVal ModuleName As String) As Integer
            Dim intSaved As Integer = 0
            For Each drMenu As DataRow In dtPermissions.Rows
                For intColumn As Integer = 2 To dtPermissions.Columns.Count - 1
                    intSaved += CInt(GetValue("SP_Web_UserRight_SaveMenuPermission", "@MenuId", drMenu("Menu_Id"), "@RoleName", dtPermissions.Columns(intColumn).ColumnName, "@Permission", drMenu(intColumn).ToString()))
                Next
            Next
            Return intSaved
        End Function

    End Class

End Namespace
