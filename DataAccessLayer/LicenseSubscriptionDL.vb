Imports System.Data

Public Class LicenseSubscriptionDL
    ''' <summary>
    ''' One SQLHelper per instance serves all four methods, each of which is a single
    ''' stored-procedure call.
    ''' </summary>
    Private objSQLHelper As New SQLHelper

    Public Function GetSubscribedMenu(ByVal ModuleID As Integer, ByVal key As String, ByVal MenuLevel As Integer) As DataTable
        ' The module id, license key and menu level form the lookup, and they are the same three
        ' values SubscribedMenuInsert sends with a menu string.
        Return objSQLHelper.ExecuteDataTable("SP_Web_LicenseSubscription_GetSubscribedMenu", SQLHelper.Param("@ModuleId", ModuleID), SQLHelper.Param("@LicenseKey", key),
                                             SQLHelper.Param("@MenuLevel", MenuLevel))
    End Function

    Public Function SubscribedMenuInsert(ByVal ModuleID As Integer, ByVal key As String, ByVal MenuLevel As Integer, ByVal Menustring As String) As Integer
        ' The menu is sent as one string in @Menu. Its format is whatever the caller builds and
        ' the procedure reads.
        Return objSQLHelper.ExecuteInteger("SP_Web_LicenseSubscription_SubscribedMenuInsert", SQLHelper.Param("@ModuleId", ModuleID), SQLHelper.Param("@LicenseKey", key),
                                           SQLHelper.Param("@MenuLevel", MenuLevel), SQLHelper.Param("@Menu", Menustring))
    End Function

    Public Function Membership_UpdateUserInfo(ByVal ApplicationName As String, ByVal UserName As String, ByVal IsPasswordCorrect As Boolean, ByVal UpdateLastLoginActivityDate As Boolean, ByVal MaxInvalidPasswordAttempts As Integer, ByVal PasswordAttemptWindow As Integer, ByVal CurrentTimeUtc As DateTime, ByVal LastLoginDate As DateTime, ByVal LastActivityDate As DateTime) As Integer
        ' All nine values go through unchanged, including CurrentTimeUtc, LastLoginDate and
        ' LastActivityDate. The caller supplies every time, and this method reads no clock. The
        ' two Booleans decide what the procedure is told about the password check and about the
        ' login activity update.
        Return objSQLHelper.ExecuteInteger("SP_Web_LicenseSubscription_Membership_UpdateUserInfo", SQLHelper.Param("@ApplicationName", ApplicationName),
                                           SQLHelper.Param("@UserName", UserName), SQLHelper.Param("@IsPasswordCorrect", IsPasswordCorrect),
                                           SQLHelper.Param("@UpdateLastLoginActivityDate", UpdateLastLoginActivityDate), SQLHelper.Param("@MaxInvalidPasswordAttempts", MaxInvalidPasswordAttempts),
                                           SQLHelper.Param("@PasswordAttemptWindow", PasswordAttemptWindow), SQLHelper.Param("@CurrentTimeUtc", CurrentTimeUtc),
                                           SQLHelper.Param("@LastLoginDate", LastLoginDate), SQLHelper.Param("@LastActivityDate", LastActivityDate))
    End Function

    Public Function GetUserGroupInfo(ByVal GUID As Integer) As DataTable
        ' Only GUID is sent, and the user group information comes back as table rows.
        Return objSQLHelper.ExecuteDataTable("SP_Web_LicenseSubscription_GetUserGroupInfo", SQLHelper.Param("@GUID", GUID))
    End Function
End Class
