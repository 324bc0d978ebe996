''' <summary>
''' Hands subscribed-menu reads and inserts, a membership user-info update and a user group lookup
''' to a new LicenseSubscriptionDL per call, and returns its results unchanged.
''' Membership_UpdateUserInfo forwards its nine login-tracking values in the order received,
''' including CurrentTimeUtc, so any time zone handling belongs to the caller. No state is kept
''' between calls.
''' </summary>
Public Class LicenseSubscriptionBL
    Public Function GetSubscribedMenu(ByVal ModuleID As Integer, ByVal key As String, ByVal MenuLevel As Integer) As DataTable
        Dim ObjLicenseSubscriptionDL As New DataAccessLayer.LicenseSubscriptionDL
        Return ObjLicenseSubscriptionDL.GetSubscribedMenu(ModuleID, key, MenuLevel)
    End Function
    Public Function SubscribedMenuInsert(ByVal ModuleID As Integer, ByVal key As String, ByVal MenuLevel As Integer, ByVal Menustring As String) As Integer
        Dim ObjLicenseSubscriptionDL As New DataAccessLayer.LicenseSubscriptionDL
        Return ObjLicenseSubscriptionDL.SubscribedMenuInsert(ModuleID, key, MenuLevel, Menustring)
    End Function
    Public Function Membership_UpdateUserInfo(ByVal ApplicationName As String, ByVal UserName As String, ByVal IsPasswordCorrect As Boolean, ByVal UpdateLastLoginActivityDate As Boolean, ByVal MaxInvalidPasswordAttempts As Integer, ByVal PasswordAttemptWindow As Integer, ByVal CurrentTimeUtc As DateTime, ByVal LastLoginDate As DateTime, ByVal LastActivityDate As DateTime) As Integer

        Dim ObjLicenseSubscriptionDL As New DataAccessLayer.LicenseSubscriptionDL

        Return ObjLicenseSubscriptionDL.Membership_UpdateUserInfo(ApplicationName, UserName, IsPasswordCorrect, UpdateLastLoginActivityDate, MaxInvalidPasswordAttempts, PasswordAttemptWindow, CurrentTimeUtc, LastLoginDate, LastActivityDate)

    End Function
    Public Function GetUserGroupInfo(ByVal GUID As Integer) As DataTable
        Dim ObjLicenseSubscriptionDL As New DataAccessLayer.LicenseSubscriptionDL
        Return ObjLicenseSubscriptionDL.GetUserGroupInfo(GUID)
    End Function
End Class
