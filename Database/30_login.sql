-- The login's data side: DataAccessLayer/DataAccess.vb (Login, DordezoSupportDesk, CustomClasses for MainMaster),
-- LicenseSubscriptionDL.Membership_UpdateUserInfo (Login, Home) and LoginDL.GetUserPassword/UserPasswordUpdate
-- (Transactions_Password, ChangePassword.aspx).
-- Reads the tables of 20_services.sql (User_Master passwords are Base64 of UTF-8) and of 05_membership.sql.
-- Login_Log.Operating_System holds what the login passes in that place: the browser fingerprint (hdAuthKey).

DELIMITER //

-- Before a login: closes the login this browser session still holds (p_LogID; "0" when none) and returns how many
-- logins of the user (right password only) are still open from another IP address or browser.
DROP PROCEDURE IF EXISTS SP_Web_Login_CheckLoggedInUser //
CREATE PROCEDURE SP_Web_Login_CheckLoggedInUser(IN p_UserId VARCHAR(36), IN p_LogID VARCHAR(20), IN p_UserName VARCHAR(100),
  IN p_Password VARCHAR(200), IN p_OrgCode VARCHAR(50), IN p_IPAddress VARCHAR(100), IN p_MachineName VARCHAR(200), IN p_AuthKey VARCHAR(200))
BEGIN
  UPDATE Login_Log SET Login_Status = 0, Logout_Time = NOW(), Remarks = 'Logged in again'
  WHERE Log_Id = p_LogID AND User_Id = p_UserId AND Login_Status = 1;
  SELECT COUNT(*) AS Open_Logins
  FROM User_Master u JOIN Organisation o ON o.GUID = u.GUID
  JOIN Login_Log l ON l.User_Id = u.User_Id AND l.Login_Status = 1
  WHERE u.User_Name = p_UserName AND o.Org_Code = p_OrgCode AND BINARY u.Password = TO_BASE64(p_Password)
    AND NOT (l.IP_Address <=> p_IPAddress AND l.Machine_Name <=> p_MachineName AND l.Operating_System <=> p_AuthKey);
END //

-- No row = no such user in the organisation; locked out in User_Master or by the membership's failed-attempt count.
DROP PROCEDURE IF EXISTS SP_Web_Login_ValidateUser //
CREATE PROCEDURE SP_Web_Login_ValidateUser(IN p_UserName VARCHAR(100), IN p_OrgCode VARCHAR(50))
BEGIN
  SELECT GREATEST(u.IsLockedOut, COALESCE((SELECT MAX(m.IsLockedOut) FROM aspnet_Users au JOIN aspnet_Membership m ON m.UserId = au.UserId
                                           WHERE au.UserName = u.User_Name), 0)) AS IsLockedOut
  FROM User_Master u JOIN Organisation o ON o.GUID = u.GUID
  WHERE u.User_Name = p_UserName AND o.Org_Code = p_OrgCode;
END //

-- p_Password arrives Base64-encoded, as stored; no row = wrong password.
DROP PROCEDURE IF EXISTS SP_Web_Login_ValidateLogin //
CREATE PROCEDURE SP_Web_Login_ValidateLogin(IN p_UserName VARCHAR(100), IN p_Password VARCHAR(200), IN p_OrgCode VARCHAR(50))
BEGIN
  SELECT u.Role_Id AS RoleId, o.LicenseKey, o.GUID, o.InstallationId, r.Role_Name AS RoleName, u.User_Id AS UserId, o.Currency,
         u.TermsConditions
  FROM User_Master u JOIN Organisation o ON o.GUID = u.GUID JOIN Role_Master r ON r.Role_Id = u.Role_Id
  WHERE u.User_Name = p_UserName AND o.Org_Code = p_OrgCode AND BINARY u.Password = p_Password;
END //

DROP PROCEDURE IF EXISTS SP_Web_Login_GetModules //
CREATE PROCEDURE SP_Web_Login_GetModules()
BEGIN
  SELECT Module_Id, Module_Name, Virtual_Directory, Landing_Page FROM Module_Master ORDER BY Module_Id;
END //

-- Sets the user's password (User_Master, in every organisation, and the membership user) to p_NewPassword.
DROP PROCEDURE IF EXISTS SP_Web_Login_ResetPassword //
CREATE PROCEDURE SP_Web_Login_ResetPassword(IN p_UserName VARCHAR(100), IN p_NewPassword VARCHAR(200))
BEGIN
  DECLARE v_Rows INT;
  UPDATE User_Master SET Password = TO_BASE64(p_NewPassword) WHERE User_Name = p_UserName;
  SET v_Rows = ROW_COUNT();
  UPDATE aspnet_Membership m JOIN aspnet_Users u ON u.UserId = m.UserId
  SET m.Password = p_NewPassword, m.PasswordFormat = 0, m.LastPasswordChangedDate = UTC_TIMESTAMP()
  WHERE u.UserName = p_UserName;
  SELECT v_Rows AS Rows_Changed;
END //

-- Per-user licence: T0 the user's open logins under this licence key from another IP address, T1 those from this
-- IP address in another browser. Any row = the licence is in use elsewhere.
DROP PROCEDURE IF EXISTS SP_Web_Login_License_Usage_Type1 //
CREATE PROCEDURE SP_Web_Login_License_Usage_Type1(IN p_LicenseKey VARCHAR(200), IN p_UserName VARCHAR(100), IN p_IPAddress VARCHAR(100),
  IN p_BrowserFingerPrintKey VARCHAR(200))
BEGIN
  SELECT l.Log_Id, l.IP_Address, l.Machine_Name, l.Login_Time
  FROM Login_Log l JOIN User_Master u ON u.User_Id = l.User_Id JOIN Organisation o ON o.GUID = l.GUID
  WHERE o.LicenseKey = p_LicenseKey AND u.User_Name = p_UserName AND l.Login_Status = 1 AND l.IP_Address <> p_IPAddress;
  SELECT l.Log_Id, l.IP_Address, l.Machine_Name, l.Login_Time
  FROM Login_Log l JOIN User_Master u ON u.User_Id = l.User_Id JOIN Organisation o ON o.GUID = l.GUID
  WHERE o.LicenseKey = p_LicenseKey AND u.User_Name = p_UserName AND l.Login_Status = 1 AND l.IP_Address = p_IPAddress
    AND l.Operating_System <> '' AND l.Operating_System <> p_BrowserFingerPrintKey;
END //

-- Concurrent-user licence: the open logins under this licence key other than the user's own from this IP address.
DROP PROCEDURE IF EXISTS SP_Web_Login_License_Usage_Type2 //
CREATE PROCEDURE SP_Web_Login_License_Usage_Type2(IN p_LicenseKey VARCHAR(200), IN p_UserName VARCHAR(100), IN p_IPAddress VARCHAR(100))
BEGIN
  SELECT COUNT(*) AS License_Usage_Type2_Count
  FROM Login_Log l JOIN User_Master u ON u.User_Id = l.User_Id JOIN Organisation o ON o.GUID = l.GUID
  WHERE o.LicenseKey = p_LicenseKey AND l.Login_Status = 1 AND NOT (u.User_Name = p_UserName AND l.IP_Address <=> p_IPAddress);
END //

-- The membership provider's own update (05_membership.sql); selects its return value.
DROP PROCEDURE IF EXISTS SP_Web_LicenseSubscription_Membership_UpdateUserInfo //
CREATE PROCEDURE SP_Web_LicenseSubscription_Membership_UpdateUserInfo(IN p_ApplicationName VARCHAR(256), IN p_UserName VARCHAR(256),
  IN p_IsPasswordCorrect TINYINT(1), IN p_UpdateLastLoginActivityDate TINYINT(1), IN p_MaxInvalidPasswordAttempts INT,
  IN p_PasswordAttemptWindow INT, IN p_CurrentTimeUtc DATETIME, IN p_LastLoginDate DATETIME, IN p_LastActivityDate DATETIME)
BEGIN
  DECLARE v_Return INT;
  CALL aspnet_Membership_UpdateUserInfo(p_ApplicationName, p_UserName, p_IsPasswordCorrect, p_UpdateLastLoginActivityDate,
    p_MaxInvalidPasswordAttempts, p_PasswordAttemptWindow, p_CurrentTimeUtc, p_LastLoginDate, p_LastActivityDate, v_Return);
  SELECT v_Return AS ReturnValue;
END //

-- p_LoginId: the Log_Id of the user's login (Login_Log). T0 (0)(0) = the password as plain text.
DROP PROCEDURE IF EXISTS SP_Web_Login_GetUserPassword //
CREATE PROCEDURE SP_Web_Login_GetUserPassword(IN p_LoginId INT)
BEGIN
  SELECT CONVERT(FROM_BASE64(u.Password) USING utf8mb4) AS Password
  FROM Login_Log l JOIN User_Master u ON u.User_Id = l.User_Id
  WHERE l.Log_Id = p_LoginId;
END //

-- Sets the password of the login's user (User_Master and the membership user).
DROP PROCEDURE IF EXISTS SP_Web_Login_UserPasswordUpdate //
CREATE PROCEDURE SP_Web_Login_UserPasswordUpdate(IN p_Password VARCHAR(200), IN p_LoginId INT)
BEGIN
  DECLARE v_Rows INT;
  UPDATE User_Master u JOIN Login_Log l ON l.User_Id = u.User_Id
  SET u.Password = TO_BASE64(p_Password) WHERE l.Log_Id = p_LoginId;
  SET v_Rows = ROW_COUNT();
  UPDATE aspnet_Membership m JOIN aspnet_Users au ON au.UserId = m.UserId
  JOIN User_Master u ON u.User_Name = au.UserName JOIN Login_Log l ON l.User_Id = u.User_Id
  SET m.Password = p_Password, m.PasswordFormat = 0, m.LastPasswordChangedDate = UTC_TIMESTAMP()
  WHERE l.Log_Id = p_LoginId;
  SELECT v_Rows AS Rows_Changed;
END //

DELIMITER ;
