-- Tables, procedures and seed behind the web-service stand-ins (stubs/Services, stubs/ErrorLogService):
-- modules, organisation, role, user, menus and rights, login log, alert events, documents, error log.

CREATE TABLE IF NOT EXISTS Module_Master (
  Module_Id INT PRIMARY KEY,
  Module_Name VARCHAR(100) NOT NULL,
  Virtual_Directory VARCHAR(100) NOT NULL,
  Landing_Page VARCHAR(200) NULL
);

CREATE TABLE IF NOT EXISTS Organisation (
  GUID INT PRIMARY KEY,
  Org_Code VARCHAR(50) NOT NULL UNIQUE,
  Org_Name VARCHAR(200) NOT NULL,
  Currency VARCHAR(10) NOT NULL DEFAULT 'INR',
  InstallationId VARCHAR(100) NOT NULL DEFAULT '',
  LicenseKey VARCHAR(200) NOT NULL DEFAULT ''
);

CREATE TABLE IF NOT EXISTS Organisation_Module (
  GUID INT NOT NULL,
  Module_Id INT NOT NULL,
  PRIMARY KEY (GUID, Module_Id)
);

CREATE TABLE IF NOT EXISTS Role_Master (
  Role_Id CHAR(36) PRIMARY KEY,
  Role_Name VARCHAR(100) NOT NULL,
  GUID INT NOT NULL
);

CREATE TABLE IF NOT EXISTS User_Master (
  User_Id CHAR(36) PRIMARY KEY,
  User_Name VARCHAR(100) NOT NULL,
  Password VARCHAR(200) NOT NULL,
  Role_Id CHAR(36) NOT NULL,
  GUID INT NOT NULL,
  IsLockedOut TINYINT NOT NULL DEFAULT 0,
  TermsConditions TINYINT NOT NULL DEFAULT 1,
  UNIQUE (GUID, User_Name)
);

CREATE TABLE IF NOT EXISTS Menu_Master (
  Menu_Id INT PRIMARY KEY,
  Module_Id INT NOT NULL,
  Menu_Type INT NOT NULL,
  Menu_Caption VARCHAR(100) NOT NULL,
  Navigation_URL VARCHAR(300) NULL,
  Page_Name VARCHAR(200) NULL
);

CREATE TABLE IF NOT EXISTS Role_Menu_Right (
  Role_Id CHAR(36) NOT NULL,
  Menu_Id INT NOT NULL,
  Has_Right TINYINT NOT NULL DEFAULT 0,
  PRIMARY KEY (Role_Id, Menu_Id)
);

CREATE TABLE IF NOT EXISTS Role_Process_Right (
  Role_Id CHAR(36) NOT NULL,
  Process_Id INT NOT NULL,
  Action_Id INT NOT NULL,
  Ref_Id INT NOT NULL DEFAULT 0,
  Has_Right TINYINT NOT NULL DEFAULT 0,
  PRIMARY KEY (Role_Id, Process_Id, Action_Id, Ref_Id)
);

CREATE TABLE IF NOT EXISTS Login_Log (
  Log_Id INT AUTO_INCREMENT PRIMARY KEY,
  User_Id CHAR(36) NOT NULL,
  GUID INT NOT NULL,
  Module_Id INT NOT NULL,
  Login_Status TINYINT NOT NULL,
  IP_Address VARCHAR(100) NULL,
  Machine_Name VARCHAR(200) NULL,
  Browser VARCHAR(200) NULL,
  Operating_System VARCHAR(200) NULL,
  Remarks VARCHAR(500) NULL,
  Login_Time DATETIME NOT NULL,
  Logout_Time DATETIME NULL
);

CREATE TABLE IF NOT EXISTS Alert_Event (
  Event_No INT NOT NULL,
  Event_Name VARCHAR(200) NOT NULL,
  GUID INT NOT NULL,
  PRIMARY KEY (GUID, Event_No)
);

CREATE TABLE IF NOT EXISTS Document_Type (
  Doc_Type_Id INT PRIMARY KEY,
  Doc_Type VARCHAR(100) NOT NULL,
  Default_Location VARCHAR(300) NOT NULL
);

CREATE TABLE IF NOT EXISTS Document (
  Doc_Id INT AUTO_INCREMENT PRIMARY KEY,
  Doc_Type_Id INT NOT NULL,
  Doc_Ref_Id INT NOT NULL,
  Location VARCHAR(500) NOT NULL,
  Remark VARCHAR(500) NULL,
  GUID INT NOT NULL,
  Created_On DATETIME NOT NULL
);

CREATE TABLE IF NOT EXISTS Error_Log (
  Error_Log_Id INT AUTO_INCREMENT PRIMARY KEY,
  Error_Message_Description TEXT NULL,
  Product_Name VARCHAR(200) NULL,
  Product_Version VARCHAR(100) NULL,
  Module_Name VARCHAR(200) NULL,
  Module_Version VARCHAR(100) NULL,
  Error_Message_Date DATETIME NULL,
  Error_Host_Address VARCHAR(200) NULL,
  Logged_On DATETIME NOT NULL
);

DELIMITER //

-- UserRightService
DROP PROCEDURE IF EXISTS SP_Web_UserRight_GetMenuListByRoleId //
CREATE PROCEDURE SP_Web_UserRight_GetMenuListByRoleId(IN p_RoleId VARCHAR(36), IN p_ModuleId INT, IN p_MenuType INT)
BEGIN
  SELECT m.Menu_Id, COALESCE(r.Has_Right, 0) AS `Right`, m.Menu_Caption, m.Navigation_URL
  FROM Menu_Master m LEFT JOIN Role_Menu_Right r ON r.Menu_Id = m.Menu_Id AND r.Role_Id = p_RoleId
  WHERE m.Module_Id = p_ModuleId AND m.Menu_Type = p_MenuType
  ORDER BY m.Menu_Id;
END //

DROP PROCEDURE IF EXISTS SP_Web_UserRight_GetPageSecurity //
CREATE PROCEDURE SP_Web_UserRight_GetPageSecurity(IN p_UserId VARCHAR(36), IN p_ModuleId INT, IN p_PageName VARCHAR(200))
BEGIN
  SELECT m.Menu_Id, m.Page_Name, COALESCE(r.Has_Right, 0) AS `Right`
  FROM User_Master u JOIN Menu_Master m ON m.Module_Id = p_ModuleId AND m.Page_Name = p_PageName
  LEFT JOIN Role_Menu_Right r ON r.Menu_Id = m.Menu_Id AND r.Role_Id = u.Role_Id
  WHERE u.User_Id = p_UserId;
END //

DROP PROCEDURE IF EXISTS SP_Web_UserRight_GetProcessList //
CREATE PROCEDURE SP_Web_UserRight_GetProcessList(IN p_UserId VARCHAR(36), IN p_RoleId VARCHAR(36), IN p_ProcessId INT, IN p_RefId INT, IN p_ActionId INT)
BEGIN
  SELECT p.Has_Right AS `right`, p_UserId AS UserId, p.Role_Id, p.Process_Id, p.Action_Id, p.Ref_Id
  FROM Role_Process_Right p
  WHERE p.Role_Id = COALESCE(p_RoleId, (SELECT Role_Id FROM User_Master WHERE User_Id = p_UserId))
    AND p.Process_Id = p_ProcessId AND p.Action_Id = p_ActionId AND p.Ref_Id IN (p_RefId, 0)
  ORDER BY p.Ref_Id DESC;
END //

DROP PROCEDURE IF EXISTS SP_Web_UserRight_GetModuleList //
CREATE PROCEDURE SP_Web_UserRight_GetModuleList(IN p_UserId VARCHAR(36), IN p_RoleId VARCHAR(36), IN p_ModuleId INT)
BEGIN
  SELECT m.Module_Id, MAX(r.Has_Right) AS `right`
  FROM Menu_Master m JOIN Role_Menu_Right r ON r.Menu_Id = m.Menu_Id
  WHERE m.Module_Id = p_ModuleId
    AND r.Role_Id = COALESCE(p_RoleId, (SELECT Role_Id FROM User_Master WHERE User_Id = p_UserId))
  GROUP BY m.Module_Id;
END //

DROP PROCEDURE IF EXISTS SP_Web_UserRight_LoadModuleWiseMenu //
CREATE PROCEDURE SP_Web_UserRight_LoadModuleWiseMenu(IN p_ModuleId INT, IN p_UserId VARCHAR(36))
BEGIN
  SELECT m.Menu_Id, m.Menu_Type, m.Menu_Caption, m.Navigation_URL, r.Has_Right AS `Right`
  FROM User_Master u JOIN Role_Menu_Right r ON r.Role_Id = u.Role_Id AND r.Has_Right = 1
  JOIN Menu_Master m ON m.Menu_Id = r.Menu_Id AND m.Module_Id = p_ModuleId
  WHERE u.User_Id = p_UserId
  ORDER BY m.Menu_Type, m.Menu_Id;
END //

DROP PROCEDURE IF EXISTS SP_Web_UserRight_GetRoleId //
CREATE PROCEDURE SP_Web_UserRight_GetRoleId(IN p_RoleName VARCHAR(100))
BEGIN
  SELECT Role_Id FROM Role_Master WHERE Role_Name = p_RoleName;
END //

DROP PROCEDURE IF EXISTS SP_Web_UserRight_GetMenuPermissions //
CREATE PROCEDURE SP_Web_UserRight_GetMenuPermissions(IN p_ModuleName VARCHAR(100))
BEGIN
  SELECT m.Menu_Id, m.Menu_Caption, ro.Role_Name, IF(COALESCE(r.Has_Right, 0) = 1, 'Y', 'N') AS Permission
  FROM Module_Master mo JOIN Menu_Master m ON m.Module_Id = mo.Module_Id
  CROSS JOIN Role_Master ro
  LEFT JOIN Role_Menu_Right r ON r.Menu_Id = m.Menu_Id AND r.Role_Id = ro.Role_Id
  WHERE mo.Module_Name = p_ModuleName
  ORDER BY m.Menu_Id, ro.Role_Name;
END //

DROP PROCEDURE IF EXISTS SP_Web_UserRight_SaveMenuPermission //
CREATE PROCEDURE SP_Web_UserRight_SaveMenuPermission(IN p_MenuId INT, IN p_RoleName VARCHAR(100), IN p_Permission VARCHAR(10))
BEGIN
  INSERT INTO Role_Menu_Right (Role_Id, Menu_Id, Has_Right)
  SELECT Role_Id, p_MenuId, IF(p_Permission IN ('Y', '1'), 1, 0) FROM Role_Master WHERE Role_Name = p_RoleName
  ON DUPLICATE KEY UPDATE Has_Right = VALUES(Has_Right);
  SELECT ROW_COUNT() AS Saved;
END //

-- AdminConfigService
DROP PROCEDURE IF EXISTS SP_Web_AdminConfig_GetModuleVirtualDirectory //
CREATE PROCEDURE SP_Web_AdminConfig_GetModuleVirtualDirectory(IN p_ModuleId INT)
BEGIN
  SELECT Virtual_Directory FROM Module_Master WHERE Module_Id = p_ModuleId;
END //

DROP PROCEDURE IF EXISTS SP_Web_AdminConfig_UpdateLoginStatus //
CREATE PROCEDURE SP_Web_AdminConfig_UpdateLoginStatus(IN p_UserId VARCHAR(36), IN p_LoginStatus TINYINT, IN p_GUID INT,
  IN p_IpAddress VARCHAR(100), IN p_MachineName VARCHAR(200), IN p_Browser VARCHAR(200), IN p_OperatingSystem VARCHAR(200),
  IN p_Remarks VARCHAR(500), IN p_LogID VARCHAR(20), IN p_ModuleId INT)
BEGIN
  IF p_LoginStatus = 1 THEN
    INSERT INTO Login_Log (User_Id, GUID, Module_Id, Login_Status, IP_Address, Machine_Name, Browser, Operating_System, Remarks, Login_Time)
    VALUES (p_UserId, p_GUID, p_ModuleId, 1, p_IpAddress, p_MachineName, p_Browser, p_OperatingSystem, p_Remarks, NOW());
    SELECT LAST_INSERT_ID() AS LogID;
  ELSE
    UPDATE Login_Log SET Login_Status = 0, Logout_Time = NOW(), Remarks = p_Remarks
    WHERE Log_Id = p_LogID AND User_Id = p_UserId;
    SELECT p_LogID AS LogID;
  END IF;
END //

DROP PROCEDURE IF EXISTS SP_Web_AdminConfig_CheckLoginStatus //
CREATE PROCEDURE SP_Web_AdminConfig_CheckLoginStatus(IN p_UserId VARCHAR(36))
BEGIN
  SELECT Log_Id, User_Id, GUID, Module_Id, IP_Address, Machine_Name, Browser, Login_Time
  FROM Login_Log WHERE User_Id = p_UserId AND Login_Status = 1;
END //

DROP PROCEDURE IF EXISTS SP_Web_AdminConfig_GetModuleList //
CREATE PROCEDURE SP_Web_AdminConfig_GetModuleList()
BEGIN
  SELECT Module_Id, Module_Name, Virtual_Directory, Landing_Page FROM Module_Master ORDER BY Module_Id;
END //

DROP PROCEDURE IF EXISTS SP_Web_AdminConfig_GetSubscribedModules //
CREATE PROCEDURE SP_Web_AdminConfig_GetSubscribedModules(IN p_GUID INT, IN p_UserId VARCHAR(36), IN p_RoleId VARCHAR(36), IN p_ModuleId INT)
BEGIN
  SELECT m.Module_Id, m.Module_Name, m.Virtual_Directory, m.Landing_Page, s.GUID
  FROM Organisation_Module s JOIN Module_Master m ON m.Module_Id = s.Module_Id
  WHERE s.GUID = COALESCE(p_GUID, (SELECT GUID FROM User_Master WHERE User_Id = p_UserId))
    AND (p_ModuleId IS NULL OR m.Module_Id = p_ModuleId)
    AND (p_RoleId IS NULL OR EXISTS (SELECT 1 FROM Menu_Master mm JOIN Role_Menu_Right r ON r.Menu_Id = mm.Menu_Id
                                     WHERE mm.Module_Id = m.Module_Id AND r.Role_Id = p_RoleId AND r.Has_Right = 1))
  ORDER BY m.Module_Id;
END //

-- AlertService
DROP PROCEDURE IF EXISTS SP_Web_Alert_GetEventList //
CREATE PROCEDURE SP_Web_Alert_GetEventList(IN p_GUID INT)
BEGIN
  SELECT GROUP_CONCAT(Event_No ORDER BY Event_No SEPARATOR ',') AS EventList FROM Alert_Event WHERE GUID = p_GUID;
END //

-- DataService (auto-complete lists: value, text); reads the library tables of the engineering schema
DROP PROCEDURE IF EXISTS SP_Web_DataService_GetMaterialList //
CREATE PROCEDURE SP_Web_DataService_GetMaterialList(IN p_PrefixText VARCHAR(200), IN p_LibNo INT)
BEGIN
  SELECT Material_No, Material_Name FROM Material_Library
  WHERE Lib_No = p_LibNo AND Material_Name LIKE CONCAT(p_PrefixText, '%') ORDER BY Material_Name;
END //

DROP PROCEDURE IF EXISTS SP_Web_DataService_GetLabourList //
CREATE PROCEDURE SP_Web_DataService_GetLabourList(IN p_PrefixText VARCHAR(200), IN p_LibNo INT)
BEGIN
  SELECT Labour_No, Labour_Name FROM Labour_Library
  WHERE Lib_No = p_LibNo AND Labour_Name LIKE CONCAT(p_PrefixText, '%') ORDER BY Labour_Name;
END //

DROP PROCEDURE IF EXISTS SP_Web_DataService_GetEquipmentList //
CREATE PROCEDURE SP_Web_DataService_GetEquipmentList(IN p_PrefixText VARCHAR(200), IN p_LibNo INT)
BEGIN
  SELECT Equip_No, Equip_Name FROM Equipment_Library
  WHERE Lib_No = p_LibNo AND Equip_Name LIKE CONCAT(p_PrefixText, '%') ORDER BY Equip_Name;
END //

DROP PROCEDURE IF EXISTS SP_Web_DataService_GetTaskList //
CREATE PROCEDURE SP_Web_DataService_GetTaskList(IN p_PrefixText VARCHAR(200), IN p_LibNo INT)
BEGIN
  SELECT Task_No, Task_Name FROM Task_Library
  WHERE Lib_No = p_LibNo AND Task_Name LIKE CONCAT(p_PrefixText, '%') ORDER BY Task_Name;
END //

-- DocumentManagementService
DROP PROCEDURE IF EXISTS SP_Web_Document_GetPath //
CREATE PROCEDURE SP_Web_Document_GetPath(IN p_DocTypeId INT)
BEGIN
  SELECT Doc_Type_Id, Doc_Type, Default_Location AS Document_Path, Default_Location
  FROM Document_Type WHERE Doc_Type_Id = p_DocTypeId;
END //

DROP PROCEDURE IF EXISTS SP_Web_Document_GetDetails //
CREATE PROCEDURE SP_Web_Document_GetDetails(IN p_DocType VARCHAR(100), IN p_RefId INT, IN p_GUID INT)
BEGIN
  SELECT d.Doc_Id, t.Doc_Type, d.Location, d.Remark, d.Doc_Type_Id, d.Doc_Ref_Id
  FROM Document d JOIN Document_Type t ON t.Doc_Type_Id = d.Doc_Type_Id
  WHERE (t.Doc_Type_Id = IF(TRIM(p_DocType) REGEXP '^[0-9]+$', TRIM(p_DocType), NULL) OR t.Doc_Type = TRIM(p_DocType))
    AND d.Doc_Ref_Id = p_RefId AND d.GUID = p_GUID
  ORDER BY d.Doc_Id;
END //

DROP PROCEDURE IF EXISTS SP_Web_Document_Save //
CREATE PROCEDURE SP_Web_Document_Save(IN p_DocId INT, IN p_DocTypeId INT, IN p_RefId INT, IN p_Location VARCHAR(500), IN p_Remark VARCHAR(500), IN p_GUID INT)
BEGIN
  IF COALESCE(p_DocId, 0) = 0 THEN
    INSERT INTO Document (Doc_Type_Id, Doc_Ref_Id, Location, Remark, GUID, Created_On)
    VALUES (p_DocTypeId, p_RefId, p_Location, p_Remark, p_GUID, NOW());
    SELECT LAST_INSERT_ID() AS Doc_Id;
  ELSE
    UPDATE Document SET Doc_Type_Id = p_DocTypeId, Doc_Ref_Id = p_RefId, Location = p_Location, Remark = p_Remark
    WHERE Doc_Id = p_DocId AND GUID = p_GUID;
    SELECT IF(EXISTS (SELECT 1 FROM Document WHERE Doc_Id = p_DocId AND GUID = p_GUID), p_DocId, 0) AS Doc_Id;
  END IF;
END //

DROP PROCEDURE IF EXISTS SP_Web_Document_Remove //
CREATE PROCEDURE SP_Web_Document_Remove(IN p_DocId INT, IN p_GUID INT)
BEGIN
  DELETE FROM Document WHERE Doc_Id = p_DocId AND GUID = p_GUID;
  SELECT ROW_COUNT() AS Removed;
END //

-- ErrorLogService
DROP PROCEDURE IF EXISTS SP_Web_ErrorLog_Write //
CREATE PROCEDURE SP_Web_ErrorLog_Write(IN p_ErrorMessageDescription TEXT, IN p_ProductName VARCHAR(200), IN p_ProductVersion VARCHAR(100),
  IN p_ModuleName VARCHAR(200), IN p_ModuleVersion VARCHAR(100), IN p_ErrorMessageDate DATETIME, IN p_ErrorHostAddress VARCHAR(200))
BEGIN
  INSERT INTO Error_Log (Error_Message_Description, Product_Name, Product_Version, Module_Name, Module_Version, Error_Message_Date, Error_Host_Address, Logged_On)
  VALUES (p_ErrorMessageDescription, p_ProductName, p_ProductVersion, p_ModuleName, p_ModuleVersion, p_ErrorMessageDate, p_ErrorHostAddress, NOW());
  SELECT LAST_INSERT_ID() AS Error_Log_Id;
END //

DELIMITER ;

-- Seed: modules 101 (administration: login, session timeout) and 103 (engineering), one organisation,
-- one role with every right of module 103, one user (password "highrise", stored Base64 as Login sends it).
INSERT IGNORE INTO Module_Master (Module_Id, Module_Name, Virtual_Directory, Landing_Page) VALUES
(101, 'Administration', 'highrise', 'Login.aspx'),
(103, 'Engineering', 'highrise', 'Home.aspx');

INSERT IGNORE INTO Organisation (GUID, Org_Code, Org_Name, Currency) VALUES (1, 'HR01', 'Highrise Demo Builders', 'INR');
INSERT IGNORE INTO Organisation_Module (GUID, Module_Id) VALUES (1, 101), (1, 103);
INSERT IGNORE INTO Role_Master (Role_Id, Role_Name, GUID) VALUES ('6f0e1c9a-3b7d-4e52-9a41-0c2d5e8f1a03', 'Engineer', 1);
INSERT IGNORE INTO User_Master (User_Id, User_Name, Password, Role_Id, GUID, IsLockedOut, TermsConditions) VALUES
('2b8d4f60-7c1e-4a93-b5d2-9e3f0a6c4b17', 'engineer', 'aGlnaHJpc2U=', '6f0e1c9a-3b7d-4e52-9a41-0c2d5e8f1a03', 1, 0, 1);
INSERT IGNORE INTO Alert_Event (Event_No, Event_Name, GUID) VALUES (1, 'Estimate Approval', 1), (2, 'Budget Approval', 1);

-- Menus of module 103: the menu heads (Menu_Type -1) and one page menu per page; Page_Name is the file name PageBase checks.
INSERT IGNORE INTO Menu_Master (Menu_Id, Module_Id, Menu_Type, Menu_Caption, Navigation_URL, Page_Name) VALUES
(1, 103, -1, 'Projects', NULL, NULL),
(2, 103, -1, 'Engineering', NULL, NULL),
(3, 103, -1, 'Planning', NULL, NULL),
(4, 103, -1, 'Tools', NULL, NULL),
(5, 103, -1, 'Library', NULL, NULL),
(6, 103, -1, 'Master', NULL, NULL),
(7, 103, -1, 'Reports', NULL, NULL),
(8, 103, -1, 'Quality Check', NULL, NULL),
(101, 103, 6, 'BuiltUpReports', '~/ReportPages/BuiltUpReports.aspx', 'BuiltUpReports.aspx'),
(102, 103, 1, 'EditEstimate', '~/Transactions/EditEstimate.aspx', 'EditEstimate.aspx'),
(103, 103, 4, 'EquipmentLibrary', '~/Master Library/EquipmentLibrary.aspx', 'EquipmentLibrary.aspx'),
(104, 103, 1, 'EstimateChangeBrowse', '~/Transactions/EstimateChangeBrowse.aspx', 'EstimateChangeBrowse.aspx'),
(105, 103, 4, 'MaterialLibraryCopy', '~/Master Library/MaterialLibraryCopy.aspx', 'MaterialLibraryCopy.aspx'),
(106, 103, 1, 'MergeDuplicates', '~/Transactions/MergeDuplicates.aspx', 'MergeDuplicates.aspx'),
(107, 103, 4, 'Project', '~/Master Library/project.aspx', 'project.aspx'),
(108, 103, 1, 'ProjectSchedule', '~/Transactions/ProjectSchedule.aspx', 'ProjectSchedule.aspx'),
(109, 103, 1, 'ReEstimate', '~/Transactions/ReEstimate.aspx', 'ReEstimate.aspx'),
(110, 103, 3, 'ReportViewer', '~/ReportViewer.aspx', 'ReportViewer.aspx'),
(112, 103, 4, 'TaskLibrary', '~/Master Library/TaskLibrary.aspx', 'TaskLibrary.aspx'),
(113, 103, 6, 'TaskVarianceReport', '~/ReportPages/TaskVarianceReport.aspx', 'TaskVarianceReport.aspx'),
(114, 103, 3, 'ViewReport', '~/ReportPages/ViewReport.aspx', 'ViewReport.aspx'),
(115, 103, 1, 'WBS_Budget', '~/Transactions/WBS_Budget.aspx', 'WBS_Budget.aspx'),
(117, 103, 7, 'SpotList', '~/QC/QC_SpotList.aspx', 'QC_SpotList.aspx'),
(118, 103, 4, 'LibraryManager', '~/Master Library/LibraryManager.aspx', 'LibraryManager.aspx'),
(119, 103, 3, 'EngineeringReportViewer', '~/EngineeringReportViewer.aspx', 'EngineeringReportViewer.aspx'),
(120, 103, 1, 'TaskEstimateApproval', '~/Transactions/TaskEstimateApproval.aspx', 'TaskEstimateApproval.aspx'),
(121, 103, 1, 'TaskAttachmentBrowse', '~/Transactions/TaskAttachmentBrowse.aspx', 'TaskAttachmentBrowse.aspx'),
(122, 103, 7, 'QualityCheckBrowse', '~/QC/QualityCheckBrowse.aspx', 'QualityCheckBrowse.aspx'),
(123, 103, 7, 'addQCTrigger', '~/QC/addQCTrigger.aspx', 'addQCTrigger.aspx'),
(124, 103, 1, 'HsnSacCode', '~/Transactions/HsnSacCode.aspx', 'HsnSacCode.aspx'),
(125, 103, 1, 'BudgetTransactionBrowse', '~/Transactions/BudgetTransactionBrowse.aspx', 'BudgetTransactionBrowse.aspx'),
(126, 103, 4, 'CategoryBudgetDemo', '~/Master Library/categorybudgetdemo.aspx', 'categorybudgetdemo.aspx'),
(127, 103, 1, 'EstimateVersionBrowse', '~/Transactions/EstimateVersionBrowse_.aspx', 'EstimateVersionBrowse_.aspx'),
(128, 103, 1, 'MenuRights', '~/Transactions/MenuRights.aspx', 'MenuRights.aspx'),
(129, 103, 4, 'QualityCheckLibrary', '~/Master Library/QualityCheckLibrary.aspx', 'QualityCheckLibrary.aspx'),
(130, 103, 4, 'MaterialQualityCheck', '~/Master Library/Master_Library_MaterialQualityCheck.aspx', 'Master_Library_MaterialQualityCheck.aspx'),
(131, 103, 4, 'ProjectSearch', '~/Master Library/ProjectSearch.aspx', 'ProjectSearch.aspx'),
(132, 103, 4, 'MaterialBrands', '~/Master Library/MaterialBrands.aspx', 'MaterialBrands.aspx'),
(133, 103, 3, 'UpdateLibraryRate', '~/Tools/UpdateLibraryRate.aspx', 'UpdateLibraryRate.aspx'),
(134, 103, 1, 'RERASubmissionDetails', '~/Transactions/RERASubmissionDetails.aspx', 'RERASubmissionDetails.aspx'),
(135, 103, 6, 'MisHome', '~/MIS/MisHome.aspx', 'MisHome.aspx'),
(136, 103, 7, 'QCTriggerBrowse', '~/QC/QCTriggerBrowse.aspx', 'QCTriggerBrowse.aspx'),
(137, 103, 3, 'DordezoSupportDesk', '~/DordezoSupportDesk.aspx', 'DordezoSupportDesk.aspx'),
(138, 103, 4, 'UnitLibrary', '~/Master Library/UnitLibrary.aspx', 'UnitLibrary.aspx'),
(139, 103, 4, 'LabourLibrary', '~/Master Library/LabourLibrary.aspx', 'LabourLibrary.aspx'),
(140, 103, 1, 'BudgetEntry', '~/Transactions/budgetentry.aspx', 'budgetentry.aspx'),
(142, 103, 6, 'BalanceCostReport', '~/ReportPages/BalanceCostReport.aspx', 'BalanceCostReport.aspx'),
(144, 103, 3, 'TaskLock', '~/Tools/TaskLock.aspx', 'TaskLock.aspx'),
(145, 103, 1, 'TaskStatus', '~/Transactions/TaskStatus.aspx', 'TaskStatus.aspx'),
(146, 103, 3, 'RERASubmission', '~/RERASubmission.aspx', 'RERASubmission.aspx'),
(147, 103, 1, 'PurchaseControl', '~/Transactions/PurchaseControl.aspx', 'PurchaseControl.aspx'),
(148, 103, 1, 'SetBudgetLock', '~/Transactions/SetBudgetLock.aspx', 'SetBudgetLock.aspx'),
(149, 103, 1, 'MSPInterface', '~/Transactions/MSPInterface.aspx', 'MSPInterface.aspx'),
(150, 103, 1, 'BudgetFormTreeControl', '~/Transactions/BudgetFormTreeControl.aspx', 'BudgetFormTreeControl.aspx'),
(151, 103, 4, 'MaterialBrands_Old', '~/Master Library/MaterialBrands_old.aspx', 'MaterialBrands_old.aspx'),
(152, 103, 3, 'MIS', '~/ReportPages/MIS.aspx', 'MIS.aspx'),
(153, 103, 3, 'TasksTreeviewPopup', '~/TasksTreeviewPopup.aspx', 'TasksTreeviewPopup.aspx'),
(154, 103, 6, 'EngineeringReports', '~/ReportPages/EngineeringReports.aspx', 'EngineeringReports.aspx'),
(155, 103, 1, 'BudgetCostChart', '~/Transactions/BudgetCostChart.aspx', 'BudgetCostChart.aspx');

INSERT IGNORE INTO Role_Menu_Right (Role_Id, Menu_Id, Has_Right)
SELECT '6f0e1c9a-3b7d-4e52-9a41-0c2d5e8f1a03', Menu_Id, 1 FROM Menu_Master WHERE Module_Id = 103;

-- Process 14 (budget) actions 80 (re-estimate), 140 (save budget), 175 (approve budget) on every project (Ref_Id 0).
INSERT IGNORE INTO Role_Process_Right (Role_Id, Process_Id, Action_Id, Ref_Id, Has_Right) VALUES
('6f0e1c9a-3b7d-4e52-9a41-0c2d5e8f1a03', 14, 80, 0, 1),
('6f0e1c9a-3b7d-4e52-9a41-0c2d5e8f1a03', 14, 140, 0, 1),
('6f0e1c9a-3b7d-4e52-9a41-0c2d5e8f1a03', 14, 175, 0, 1);

-- The user's open login (LogID 1), as the login hands it over to module 103.
INSERT IGNORE INTO Login_Log (Log_Id, User_Id, GUID, Module_Id, Login_Status, IP_Address, Machine_Name, Browser, Remarks, Login_Time) VALUES
(1, '2b8d4f60-7c1e-4a93-b5d2-9e3f0a6c4b17', 1, 103, 1, '127.0.0.1', 'localhost', 'Seed', '', NOW());

-- Document folders, relative to the site root.
INSERT IGNORE INTO Document_Type (Doc_Type_Id, Doc_Type, Default_Location) VALUES
(8, 'Instrument Book', 'Documents/InstrumentBook'),
(19, 'Equipment', 'Documents/Equipment'),
(20, 'Material', 'Documents/Material'),
(21, 'MSPXML', 'Documents/MSPXML'),
(23, 'Engineering Task', 'Documents/EngineeringTask'),
(50, 'QCCompletion', 'Documents/QCCompletion'),
(54, 'Logo', 'Documents/Logo');
