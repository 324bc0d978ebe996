Imports System.Data

Public Class LoginDL
    ''' <summary>
    ''' One SQLHelper is held per instance and used by every method here. Each method makes a single
    ''' stored-procedure call.
    ''' </summary>
    Private objSQLHelper As New SQLHelper

    Public Function Authenticate(ByVal strUserName As String, ByVal strPassword As String) As DataSet
        ' The user name and password go to the procedure exactly as received, and this method does
        ' not change the password string. A whole DataSet comes back, so the caller reads the
        ' login result from its tables.
        Return objSQLHelper.ExecuteDataset("SP_Web_Login_Authenticate", SQLHelper.Param("@UserName", strUserName), SQLHelper.Param("@Password", strPassword))
    End Function

    Public Function CheckUserRight(ByVal intRightID As Integer, ByVal strPCUserId As String, ByVal intRightType As Integer, ByVal intRight As Integer) As DataTable
        ' The right id, the PC user id string, the right type and the right value are all sent.
        ' Whether the right is held is read from the returned table's rows.
        Return objSQLHelper.ExecuteDataTable("SP_Web_Login_CheckUserRight", SQLHelper.Param("@RightId", intRightID), SQLHelper.Param("@PCUserId", strPCUserId),
                                             SQLHelper.Param("@RightType", intRightType), SQLHelper.Param("@Right", intRight))
    End Function

    Public Function GetMenuList(ByVal intParentId As Integer) As DataTable
        ' The parent id selects which menu level is listed, and each call returns one level as a
        ' table.
        Return objSQLHelper.ExecuteDataTable("SP_Web_Login_GetMenuList", SQLHelper.Param("@ParentId", intParentId))
    End Function

    Public Function GetUserCategory(ByVal intUserId As Integer) As Integer
        ' This returns ExecuteInteger's result as the user's category, sent as @UserId.
        Return objSQLHelper.ExecuteInteger("SP_Web_Login_GetUserCategory", SQLHelper.Param("@UserId", intUserId))
    End Function

    Public Function GetMenuRights(ByVal CatId As Integer) As DataTable
        ' The category id is the only input, and the rights come back as table rows.
        Return objSQLHelper.ExecuteDataTable("SP_Web_Login_GetMenuRights", SQLHelper.Param("@CatId", CatId))
    End Function

    Public Function GetUserPassword(ByVal intLoginId As Integer) As DataSet
        ' The login id picks the user, and the result is a DataSet rather than a single value.
        Return objSQLHelper.ExecuteDataset("SP_Web_Login_GetUserPassword", SQLHelper.Param("@LoginId", intLoginId))
    End Function

    Public Function UserPasswordUpdate(ByVal strPassword As String, ByVal intLoginID As Integer) As Integer
        ' The password string is stored as given, with no transformation here, so it must be in
        ' the same form Authenticate later receives.
        Return objSQLHelper.ExecuteInteger("SP_Web_Login_UserPasswordUpdate", SQLHelper.Param("@Password", strPassword), SQLHelper.Param("@LoginId", intLoginID))
    End Function
End Class
