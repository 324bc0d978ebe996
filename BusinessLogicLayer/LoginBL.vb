' Exposes login, rights, menu and password operations by forwarding them to
' DataAccessLayer.LoginDL. The String constructor writes the connection string to
' SQLHelper.strConnectionString, a shared value reached through the type rather than this object,
' and then builds a new LoginDL. Authenticate and the rights, menu and category calls use the
' field instance. The two password methods create their own.
Imports Microsoft.VisualBasic
Imports System.Data

Public Class LoginBL

    Private objLoginDL As New DataAccessLayer.LoginDL

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Sets the shared connection string before building a new LoginDL, which replaces the instance
    ''' made by the field initializer.
    ''' </summary>
    Public Sub New(ByVal strConnectionString As String)

        DataAccessLayer.SQLHelper.strConnectionString = strConnectionString

        objLoginDL = New DataAccessLayer.LoginDL()

    End Sub

    Public Function Authenticate(ByVal strUserName As String, ByVal strPassword As String) As DataSet
        Return objLoginDL.Authenticate(strUserName, strPassword)
    End Function

    Public Function CheckUserRight(ByVal intRightID As Integer, ByVal strPCUserId As String, ByVal intRightType As Integer, ByVal intRight As Integer) As DataTable
        Return objLoginDL.CheckUserRight(intRightID, strPCUserId, intRightType, intRight)
    End Function

    Public Function GetMenuList(ByVal intParentId As Integer) As DataTable
        Return objLoginDL.GetMenuList(intParentId)
    End Function

    Public Function GetUserCategory(ByVal intUserId As Integer) As Integer
        Return objLoginDL.GetUserCategory(intUserId)
    End Function

    Public Function GetMenuRights(ByVal CatId As Integer) As DataTable
        Return objLoginDL.GetMenuRights(CatId)
    End Function

    Public Function GetUserPassword(ByVal intLoginId As Integer) As DataSet
        Dim objLoginDL As New DataAccessLayer.LoginDL
        Return objLoginDL.GetUserPassword(intLoginId)
    End Function

    Public Function UserPasswordUpdate(ByVal strPassword As String, ByVal intLoginID As Integer) As Integer
        Dim objLoginDL As New DataAccessLayer.LoginDL
        Return objLoginDL.UserPasswordUpdate(strPassword, intLoginID)
    End Function

End Class
