Imports System.Configuration
Imports System.Data

Public Class DataAccess
    Private objSQLHelper As New SQLHelper

    ''' <summary>
    ''' Eight values go to SP_Web_Login_CheckLoggedInUser, each under its own parameter name. The
    ''' procedure's integer is returned without being read here.
    ''' </summary>
    Public Function CheckLoggedInUser(ByVal UserId As String, ByVal LogID As String, ByVal UserName As String, ByVal Password As String, ByVal OrgCode As String, ByVal IPAddress As String, ByVal MachineName As String, ByVal AuthKey As String) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_Login_CheckLoggedInUser", SQLHelper.Param("@UserId", UserId), SQLHelper.Param("@LogID", LogID),
                                           SQLHelper.Param("@UserName", UserName), SQLHelper.Param("@Password", Password), SQLHelper.Param("@OrgCode", OrgCode),
                                           SQLHelper.Param("@IPAddress", IPAddress), SQLHelper.Param("@MachineName", MachineName), SQLHelper.Param("@AuthKey", AuthKey))
    End Function

    Public Function ValidateUser(ByVal UserName As String, ByVal OrgCode As String) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_Login_ValidateUser", SQLHelper.Param("@UserName", UserName), SQLHelper.Param("@OrgCode", OrgCode))
    End Function

    Public Function ValidateLogin(ByVal UserName As String, ByVal Password As String, ByVal OrgCode As String) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_Login_ValidateLogin", SQLHelper.Param("@UserName", UserName), SQLHelper.Param("@Password", Password),
                                             SQLHelper.Param("@OrgCode", OrgCode))
    End Function

    ''' <summary>
    ''' This is the only parameterless call in the class, so nothing in the request identifies the
    ''' caller.
    ''' </summary>
    Public Function GetModules() As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_Login_GetModules")
    End Function

    Public Function ResetPassword(ByVal UserName As String) As Integer
        ' The login page tells the user that the new password is this setting.
        Return objSQLHelper.ExecuteInteger("SP_Web_Login_ResetPassword", SQLHelper.Param("@UserName", UserName),
                                           SQLHelper.Param("@NewPassword", ConfigurationManager.AppSettings("ResetPassword")))
    End Function

    Public Function License_Usage_Type1(ByVal License_Key As String, ByVal User_Name As String, ByVal IPAddress As String, ByVal BrowserFingerPrintKey As String) As DataSet
        Return objSQLHelper.ExecuteDataset("SP_Web_Login_License_Usage_Type1", SQLHelper.Param("@LicenseKey", License_Key), SQLHelper.Param("@UserName", User_Name),
                                           SQLHelper.Param("@IPAddress", IPAddress), SQLHelper.Param("@BrowserFingerPrintKey", BrowserFingerPrintKey))
    End Function

    Public Function License_Usage_Type2(ByVal License_Key As String, ByVal User_Name As String, ByVal IPAddress As String) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_Login_License_Usage_Type2", SQLHelper.Param("@LicenseKey", License_Key), SQLHelper.Param("@UserName", User_Name),
                                             SQLHelper.Param("@IPAddress", IPAddress))
    End Function
End Class
