-- ASP.NET's SqlMembershipProvider (Mono 6.8) behind the site's Login control and Membership calls: the schema check,
-- GetUser, ValidateUser and UpdateUser. Ids are BINARY(16) (sent as uniqueidentifier); passwords are Clear; dates UTC.
-- p_ReturnValue is the procedure's RETURN value (sent as the TDS return status).

CREATE TABLE IF NOT EXISTS aspnet_SchemaVersions (
  Feature VARCHAR(128) NOT NULL,
  CompatibleSchemaVersion VARCHAR(128) NOT NULL,
  IsCurrentVersion TINYINT(1) NOT NULL,
  PRIMARY KEY (Feature, CompatibleSchemaVersion)
);

CREATE TABLE IF NOT EXISTS aspnet_Applications (
  ApplicationId BINARY(16) PRIMARY KEY,
  ApplicationName VARCHAR(256) NOT NULL UNIQUE
);

CREATE TABLE IF NOT EXISTS aspnet_Users (
  UserId BINARY(16) PRIMARY KEY,
  ApplicationId BINARY(16) NOT NULL,
  UserName VARCHAR(256) NOT NULL,
  LastActivityDate DATETIME NOT NULL,
  UNIQUE (ApplicationId, UserName)
);

CREATE TABLE IF NOT EXISTS aspnet_Membership (
  UserId BINARY(16) PRIMARY KEY,
  ApplicationId BINARY(16) NOT NULL,
  Password VARCHAR(128) NOT NULL,
  PasswordFormat INT NOT NULL DEFAULT 0,
  PasswordSalt VARCHAR(128) NOT NULL DEFAULT '',
  Email VARCHAR(256) NULL,
  PasswordQuestion VARCHAR(256) NULL,
  IsApproved TINYINT(1) NOT NULL,
  IsLockedOut TINYINT(1) NOT NULL,
  CreateDate DATETIME NOT NULL,
  LastLoginDate DATETIME NOT NULL,
  LastPasswordChangedDate DATETIME NOT NULL,
  LastLockoutDate DATETIME NOT NULL,
  FailedPasswordAttemptCount INT NOT NULL DEFAULT 0,
  FailedPasswordAttemptWindowStart DATETIME NOT NULL,
  FailedPasswordAnswerAttemptCount INT NOT NULL DEFAULT 0,
  Comment TEXT NULL
);

DELIMITER //

-- 0 when the feature's schema is compatible with the version the provider asks for, 1 when not.
DROP PROCEDURE IF EXISTS aspnet_CheckSchemaVersion //
CREATE PROCEDURE aspnet_CheckSchemaVersion(IN p_Feature VARCHAR(128), IN p_CompatibleSchemaVersion VARCHAR(128), OUT p_ReturnValue INT)
BEGIN
  SET p_ReturnValue = IF(EXISTS (SELECT 1 FROM aspnet_SchemaVersions
                                 WHERE Feature = p_Feature AND CompatibleSchemaVersion = p_CompatibleSchemaVersion), 0, 1);
END //

-- Columns in the order the provider reads them (Email … LastLockoutDate); no row = no such user.
DROP PROCEDURE IF EXISTS aspnet_Membership_GetUserByName //
CREATE PROCEDURE aspnet_Membership_GetUserByName(IN p_ApplicationName VARCHAR(256), IN p_UserName VARCHAR(256),
  IN p_CurrentTimeUtc DATETIME, IN p_UpdateLastActivity TINYINT(1))
BEGIN
  IF p_UpdateLastActivity = 1 THEN
    UPDATE aspnet_Users u JOIN aspnet_Applications a ON a.ApplicationId = u.ApplicationId
    SET u.LastActivityDate = p_CurrentTimeUtc
    WHERE a.ApplicationName = p_ApplicationName AND u.UserName = p_UserName;
  END IF;
  SELECT m.Email, m.PasswordQuestion, m.Comment, m.IsApproved, m.CreateDate, m.LastLoginDate, u.LastActivityDate,
         m.LastPasswordChangedDate, u.UserId, m.IsLockedOut, m.LastLockoutDate
  FROM aspnet_Applications a JOIN aspnet_Users u ON u.ApplicationId = a.ApplicationId
  JOIN aspnet_Membership m ON m.UserId = u.UserId
  WHERE a.ApplicationName = p_ApplicationName AND u.UserName = p_UserName;
END //

-- Return 1 = no such user, 99 = locked out (both without a row).
DROP PROCEDURE IF EXISTS aspnet_Membership_GetPasswordWithFormat //
CREATE PROCEDURE aspnet_Membership_GetPasswordWithFormat(IN p_ApplicationName VARCHAR(256), IN p_UserName VARCHAR(256),
  IN p_UpdateLastLoginActivityDate TINYINT(1), IN p_CurrentTimeUtc DATETIME, OUT p_ReturnValue INT)
BEGIN
  DECLARE v_UserId BINARY(16);
  DECLARE v_IsLockedOut TINYINT(1);
  SELECT u.UserId, m.IsLockedOut INTO v_UserId, v_IsLockedOut
  FROM aspnet_Applications a JOIN aspnet_Users u ON u.ApplicationId = a.ApplicationId
  JOIN aspnet_Membership m ON m.UserId = u.UserId
  WHERE a.ApplicationName = p_ApplicationName AND u.UserName = p_UserName;
  IF v_UserId IS NULL THEN
    SET p_ReturnValue = 1;
  ELSEIF v_IsLockedOut = 1 THEN
    SET p_ReturnValue = 99;
  ELSE
    SELECT m.Password, m.PasswordFormat, m.PasswordSalt, m.FailedPasswordAttemptCount, m.FailedPasswordAnswerAttemptCount,
           m.IsApproved, m.LastLoginDate, u.LastActivityDate
    FROM aspnet_Membership m JOIN aspnet_Users u ON u.UserId = m.UserId WHERE m.UserId = v_UserId;
    IF p_UpdateLastLoginActivityDate = 1 THEN
      UPDATE aspnet_Membership SET LastLoginDate = p_CurrentTimeUtc WHERE UserId = v_UserId AND IsApproved = 1;
      UPDATE aspnet_Users SET LastActivityDate = p_CurrentTimeUtc WHERE UserId = v_UserId;
    END IF;
    SET p_ReturnValue = 0;
  END IF;
END //

-- After a password check: a wrong one counts within the attempt window and locks the user out at the maximum,
-- a right one clears the count; the login and activity dates are set when asked. Return 1 = no such user.
DROP PROCEDURE IF EXISTS aspnet_Membership_UpdateUserInfo //
CREATE PROCEDURE aspnet_Membership_UpdateUserInfo(IN p_ApplicationName VARCHAR(256), IN p_UserName VARCHAR(256),
  IN p_IsPasswordCorrect TINYINT(1), IN p_UpdateLastLoginActivityDate TINYINT(1), IN p_MaxInvalidPasswordAttempts INT,
  IN p_PasswordAttemptWindow INT, IN p_CurrentTimeUtc DATETIME, IN p_LastLoginDate DATETIME, IN p_LastActivityDate DATETIME,
  OUT p_ReturnValue INT)
BEGIN
  DECLARE v_UserId BINARY(16);
  DECLARE v_IsLockedOut TINYINT(1);
  DECLARE v_Count INT;
  DECLARE v_WindowStart DATETIME;
  SELECT u.UserId, m.IsLockedOut, m.FailedPasswordAttemptCount, m.FailedPasswordAttemptWindowStart
  INTO v_UserId, v_IsLockedOut, v_Count, v_WindowStart
  FROM aspnet_Applications a JOIN aspnet_Users u ON u.ApplicationId = a.ApplicationId
  JOIN aspnet_Membership m ON m.UserId = u.UserId
  WHERE a.ApplicationName = p_ApplicationName AND u.UserName = p_UserName;
  IF v_UserId IS NULL THEN
    SET p_ReturnValue = 1;
  ELSE
    IF v_IsLockedOut = 0 THEN
      IF p_IsPasswordCorrect = 0 THEN
        SET v_Count = IF(p_CurrentTimeUtc > v_WindowStart + INTERVAL p_PasswordAttemptWindow MINUTE, 1, v_Count + 1);
        UPDATE aspnet_Membership
        SET FailedPasswordAttemptCount = v_Count, FailedPasswordAttemptWindowStart = p_CurrentTimeUtc,
            IsLockedOut = (v_Count >= p_MaxInvalidPasswordAttempts),
            LastLockoutDate = IF(v_Count >= p_MaxInvalidPasswordAttempts, p_CurrentTimeUtc, LastLockoutDate)
        WHERE UserId = v_UserId;
      ELSE
        UPDATE aspnet_Membership
        SET FailedPasswordAttemptCount = 0, FailedPasswordAttemptWindowStart = '1754-01-01', FailedPasswordAnswerAttemptCount = 0
        WHERE UserId = v_UserId;
      END IF;
      IF p_UpdateLastLoginActivityDate = 1 THEN
        UPDATE aspnet_Membership SET LastLoginDate = p_LastLoginDate WHERE UserId = v_UserId;
        UPDATE aspnet_Users SET LastActivityDate = p_LastActivityDate WHERE UserId = v_UserId;
      END IF;
    END IF;
    SET p_ReturnValue = 0;
  END IF;
END //

-- Return 1 = no such user, 7 = the e-mail belongs to another user while unique e-mails are required.
DROP PROCEDURE IF EXISTS aspnet_Membership_UpdateUser //
CREATE PROCEDURE aspnet_Membership_UpdateUser(IN p_ApplicationName VARCHAR(256), IN p_UserName VARCHAR(256), IN p_Email VARCHAR(256),
  IN p_Comment TEXT, IN p_IsApproved TINYINT(1), IN p_LastLoginDate DATETIME, IN p_LastActivityDate DATETIME,
  IN p_UniqueEmail TINYINT(1), IN p_CurrentTimeUtc DATETIME, OUT p_ReturnValue INT)
BEGIN
  DECLARE v_UserId BINARY(16);
  DECLARE v_ApplicationId BINARY(16);
  SELECT u.UserId, a.ApplicationId INTO v_UserId, v_ApplicationId
  FROM aspnet_Applications a JOIN aspnet_Users u ON u.ApplicationId = a.ApplicationId
  WHERE a.ApplicationName = p_ApplicationName AND u.UserName = p_UserName;
  IF v_UserId IS NULL THEN
    SET p_ReturnValue = 1;
  ELSEIF p_UniqueEmail = 1 AND EXISTS (SELECT 1 FROM aspnet_Membership WHERE ApplicationId = v_ApplicationId
                                       AND UserId <> v_UserId AND Email = p_Email) THEN
    SET p_ReturnValue = 7;
  ELSE
    UPDATE aspnet_Users SET LastActivityDate = p_LastActivityDate WHERE UserId = v_UserId;
    UPDATE aspnet_Membership SET Email = p_Email, Comment = p_Comment, IsApproved = p_IsApproved, LastLoginDate = p_LastLoginDate
    WHERE UserId = v_UserId;
    SET p_ReturnValue = 0;
  END IF;
END //

DELIMITER ;

-- Seed: the schema version the provider checks, application "/" and the membership user engineer (password highrise,
-- the same as in User_Master).
INSERT IGNORE INTO aspnet_SchemaVersions (Feature, CompatibleSchemaVersion, IsCurrentVersion) VALUES
('membership', '1', 1);
INSERT IGNORE INTO aspnet_Applications (ApplicationId, ApplicationName) VALUES (UNHEX('5e1b0a4c2d9f4c6e8a3b7f1d0c2e4a61'), '/');
INSERT IGNORE INTO aspnet_Users (UserId, ApplicationId, UserName, LastActivityDate) VALUES
(UNHEX('9c4e2a7b1f3d4b8a9e6c0d5f2a1b3c47'), UNHEX('5e1b0a4c2d9f4c6e8a3b7f1d0c2e4a61'), 'engineer', UTC_TIMESTAMP());
INSERT IGNORE INTO aspnet_Membership (UserId, ApplicationId, Password, PasswordFormat, PasswordSalt, Email, IsApproved, IsLockedOut,
  CreateDate, LastLoginDate, LastPasswordChangedDate, LastLockoutDate, FailedPasswordAttemptWindowStart) VALUES
(UNHEX('9c4e2a7b1f3d4b8a9e6c0d5f2a1b3c47'), UNHEX('5e1b0a4c2d9f4c6e8a3b7f1d0c2e4a61'), 'highrise', 0, '', 'engineer@localhost', 1, 0,
 UTC_TIMESTAMP(), UTC_TIMESTAMP(), UTC_TIMESTAMP(), '1754-01-01', '1754-01-01');
