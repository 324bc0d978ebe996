-- Quality checks: spot categories and items, spot lists (QC_SpotList), QC lists (checks of the QC
-- library, 43_task_qc.sql), the checker/approver categories, QC triggers on project tasks (addQCTrigger,
-- QCTriggerBrowse) and the quality checks recorded from them (QualityCheckBrowse); procedures behind SpotListDL,
-- SpotItemDL.GetSpotCategoryByCatId, QcTriggerDL, QCTriggerBrowseDL and QualityCheckBrowseDL.
-- Trigger types (QCT_Type_No): 1 = task (QCT_Type_Id = the library task, Task_Lib), 2 = labour (QCT_Type_Id =
-- Labour_Lib.Labour_No). A filter argument of 0 (or '' for text) means "any".

-- Spot_Category: SpotCat_Id; CatType_Id 1-3 = the spot item's category 1, 2 or 3.
CREATE TABLE IF NOT EXISTS Spot_Category (
  SpotCat_Id INT AUTO_INCREMENT PRIMARY KEY,
  Category_Name VARCHAR(200) NOT NULL,
  CatType_Id INT NOT NULL,
  GUID INT NOT NULL,
  Created_By VARCHAR(100) NULL
);

-- Spot_Item: a place a check is made at (e.g. "Column C3"), with up to three categories (0 = none).
CREATE TABLE IF NOT EXISTS Spot_Item (
  Spot_Id INT AUTO_INCREMENT PRIMARY KEY,
  Spot_Name VARCHAR(200) NOT NULL,
  Spot_Description VARCHAR(1000) NOT NULL DEFAULT '',
  SpotCat1_Id INT NOT NULL DEFAULT 0,
  SpotCat2_Id INT NOT NULL DEFAULT 0,
  SpotCat3_Id INT NOT NULL DEFAULT 0,
  Status INT NOT NULL DEFAULT 0,
  GUID INT NOT NULL,
  Created_By VARCHAR(100) NULL,
  Host_Name VARCHAR(100) NULL,
  Created_On DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP
);

-- Spot_List: a named list of spot items (Spot_List_Item), unique name per organisation.
CREATE TABLE IF NOT EXISTS Spot_List (
  SpotList_Id INT AUTO_INCREMENT PRIMARY KEY,
  Spot_Name VARCHAR(200) NOT NULL,
  Spot_Description VARCHAR(1000) NOT NULL DEFAULT '',
  Status INT NOT NULL DEFAULT 0,
  GUID INT NOT NULL,
  Created_By VARCHAR(100) NULL,
  Host_Name VARCHAR(100) NULL,
  Created_On DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,
  Modified_By VARCHAR(100) NULL
);

CREATE TABLE IF NOT EXISTS Spot_List_Item (
  SpotList_Id INT NOT NULL,
  Spot_Id INT NOT NULL,
  Status INT NOT NULL DEFAULT 0,
  GUID INT NOT NULL,
  Created_By VARCHAR(100) NULL,
  Host_Name VARCHAR(100) NULL,
  PRIMARY KEY (SpotList_Id, Spot_Id)
);

-- QC_List: a named list of checks; QC_List_Item.QCItem_Id = QC_Lib.QC_Lib_Id (a check, QC_Type_Id 0).
CREATE TABLE IF NOT EXISTS QC_List (
  QCList_Id INT AUTO_INCREMENT PRIMARY KEY,
  QCL_Name VARCHAR(200) NOT NULL,
  QCL_Desc VARCHAR(1000) NOT NULL DEFAULT '',
  Status INT NOT NULL DEFAULT 0,
  GUID INT NOT NULL,
  Created_By VARCHAR(100) NULL
);

CREATE TABLE IF NOT EXISTS QC_List_Item (
  QCList_Id INT NOT NULL,
  QCItem_Id INT NOT NULL,
  PRIMARY KEY (QCList_Id, QCItem_Id)
);

-- QC_User_Category: who a trigger's checks are assigned to for checking and for approval (UCat_Id).
CREATE TABLE IF NOT EXISTS QC_User_Category (
  UCat_Id INT PRIMARY KEY,
  UCat_Name VARCHAR(100) NOT NULL,
  GUID INT NOT NULL
);

-- QC_Trigger: a QC list and spot list to be checked on a project task, by trigger type (see above).
CREATE TABLE IF NOT EXISTS QC_Trigger (
  QCT_Id INT AUTO_INCREMENT PRIMARY KEY,
  Project_Id INT NOT NULL,
  Task_No INT NOT NULL,
  QCList_Id INT NOT NULL,
  SpotList_Id INT NOT NULL DEFAULT 0,
  QCT_Type_No INT NOT NULL,
  QCT_Type_Id INT NOT NULL DEFAULT 0,
  QCMandatory_For INT NOT NULL DEFAULT 0,
  Due_Days INT NOT NULL DEFAULT 0,
  Expiry_in_Days INT NOT NULL DEFAULT 0,
  AssignTo_UCatId_Check INT NOT NULL DEFAULT 0,
  AssignTo_UCatId_App INT NOT NULL DEFAULT 0,
  Remarks VARCHAR(1000) NOT NULL DEFAULT '',
  Entry_Date DATETIME NOT NULL,
  Status INT NOT NULL DEFAULT 0,
  GUID INT NOT NULL,
  Created_By VARCHAR(100) NULL,
  Host_Name VARCHAR(100) NULL,
  KEY (Project_Id, Task_No)
);

-- Quality_Check: one check of a trigger's QC item at a spot item. QC_Stage_Status: 0 pending, 1 checked,
-- 2 approved, 3 rework, 4/5/6 pending/checked/approved after a rework. Check/approve status: 0 open, 1 OK, 2 not OK.
-- Trigger_Type 1 manual, 2 auto. Due_Date/Expiry_Date: QC_Date plus the trigger's days.
CREATE TABLE IF NOT EXISTS Quality_Check (
  QC_Id INT AUTO_INCREMENT PRIMARY KEY,
  QCT_Id INT NOT NULL DEFAULT 0,
  QC_Date DATETIME NOT NULL,
  QC_Name VARCHAR(500) NOT NULL DEFAULT '',
  QC_Desc VARCHAR(1000) NOT NULL DEFAULT '',
  Trigger_Type INT NOT NULL DEFAULT 0,
  Project_Id INT NOT NULL,
  QC_Type_No INT NOT NULL DEFAULT 0,
  QC_Type_RefNo INT NOT NULL DEFAULT 0,
  QC_Type_Id INT NOT NULL DEFAULT 0,
  Ref_Type INT NOT NULL DEFAULT 0,
  Ref_Id INT NOT NULL DEFAULT 0,
  QCItem_Id INT NOT NULL DEFAULT 0,
  SpotItem_Id INT NOT NULL DEFAULT 0,
  Description VARCHAR(1000) NOT NULL DEFAULT '',
  Observation VARCHAR(1000) NOT NULL DEFAULT '',
  QC_Stage_Status INT NOT NULL DEFAULT 0,
  AssignTo_CheckUCatId INT NOT NULL DEFAULT 0,
  Check_Remark VARCHAR(1000) NOT NULL DEFAULT '',
  Check_QC_Status_Id INT NOT NULL DEFAULT 0,
  Check_Status_Date DATETIME NULL,
  Check_User_Name VARCHAR(100) NULL,
  Check_Host_Name VARCHAR(100) NULL,
  AssignTo_AppUCatId INT NOT NULL DEFAULT 0,
  Approve_Remark VARCHAR(1000) NOT NULL DEFAULT '',
  Approve_QC_Status_Id INT NOT NULL DEFAULT 0,
  Approve_Status_Date DATETIME NULL,
  Approve_User_Name VARCHAR(100) NULL,
  Approve_Host_Name VARCHAR(100) NULL,
  Party_Id INT NOT NULL DEFAULT 0,
  PO_WO_No INT NOT NULL DEFAULT 0,
  Debit_Amount DECIMAL(18,2) NOT NULL DEFAULT 0,
  Due_Date DATETIME NULL,
  Expiry_Date DATETIME NULL,
  Status INT NOT NULL DEFAULT 0,
  GUID INT NOT NULL,
  Created_By VARCHAR(100) NULL,
  Host_Name VARCHAR(100) NULL,
  KEY (Project_Id, QC_Date)
);

INSERT IGNORE INTO QC_User_Category (UCat_Id, UCat_Name, GUID) VALUES (1, 'Site Engineer', 1), (2, 'QC Engineer', 1), (3, 'Project Manager', 1);

-- A trigger with the names the browse pages show: Lib_labTaskName (library task or labour), LibCat1-3 (its categories).
CREATE OR REPLACE VIEW VW_QC_Trigger AS
SELECT g.QCT_Id, g.Project_Id, g.Task_No, g.QCT_Type_No, g.QCT_Type_Id, g.QCList_Id, g.SpotList_Id, g.GUID,
  g.AssignTo_UCatId_Check AS Cat_Id1, g.AssignTo_UCatId_App AS Cat_Id2, g.Due_Days, g.Expiry_in_Days,
  IFNULL(t.TaskNm, '') AS TaskNm, IFNULL(t.Tree_Id, '') AS Tree_Id,
  IFNULL(IF(g.QCT_Type_No = 2, ll.Labour_Name, tl.Task_Name), '') AS Lib_labTaskName,
  IFNULL(IF(g.QCT_Type_No = 2, ll.LCat1, tl.Category_Code), 0) AS LibCat1,
  IFNULL(IF(g.QCT_Type_No = 2, ll.LCat2, tl.Category_Code2), 0) AS LibCat2,
  IFNULL(IF(g.QCT_Type_No = 2, ll.LCat3, 0), 0) AS LibCat3,
  IFNULL(ql.QCL_Name, '') AS QCL_Name, IFNULL(sl.Spot_Name, '') AS Spot_Name,
  IFNULL(c1.UCat_Name, '') AS Cat_Name1, IFNULL(c2.UCat_Name, '') AS Cat_Name2
FROM QC_Trigger g
LEFT JOIN Project_Task t ON t.Task_No = g.Task_No
LEFT JOIN Task_Lib tl ON g.QCT_Type_No <> 2 AND tl.Lib_Task_No = g.QCT_Type_Id
LEFT JOIN Labour_Lib ll ON g.QCT_Type_No = 2 AND ll.Labour_No = g.QCT_Type_Id
LEFT JOIN QC_List ql ON ql.QCList_Id = g.QCList_Id
LEFT JOIN Spot_List sl ON sl.SpotList_Id = g.SpotList_Id
LEFT JOIN QC_User_Category c1 ON c1.UCat_Id = g.AssignTo_UCatId_Check
LEFT JOIN QC_User_Category c2 ON c2.UCat_Id = g.AssignTo_UCatId_App;

DELIMITER //

-- ------------------------------------------------------------------ spot lists (QC_SpotList)

DROP PROCEDURE IF EXISTS SP_Web_SpotList_GetAllSpotList //
CREATE PROCEDURE SP_Web_SpotList_GetAllSpotList(IN p_GUID INT)
BEGIN
  SELECT l.SpotList_Id, l.Spot_Name, l.Spot_Description, l.Status,
    (SELECT COUNT(*) FROM Spot_List_Item i WHERE i.SpotList_Id = l.SpotList_Id) AS Item_Count
  FROM Spot_List l WHERE l.GUID = p_GUID ORDER BY l.Spot_Name;
END //

-- SpotList_Id 0 inserts (returns the new id), else updates that list (returns it); names are unique per organisation.
DROP PROCEDURE IF EXISTS SP_Web_SpotList_SpotListInsertUpdate //
CREATE PROCEDURE SP_Web_SpotList_SpotListInsertUpdate(IN p_SpotList_Id INT, IN p_Spot_Name VARCHAR(200), IN p_Spot_Description VARCHAR(1000), IN p_Status INT,
  IN p_GUID INT, IN p_UserName VARCHAR(100), IN p_HostName VARCHAR(100))
BEGIN
  IF EXISTS (SELECT 1 FROM Spot_List WHERE GUID = p_GUID AND Spot_Name = TRIM(p_Spot_Name) AND SpotList_Id <> IFNULL(p_SpotList_Id, 0)) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'Spot list name already exists';
  END IF;
  IF IFNULL(p_SpotList_Id, 0) = 0 THEN
    INSERT INTO Spot_List (Spot_Name, Spot_Description, Status, GUID, Created_By, Host_Name)
    VALUES (TRIM(p_Spot_Name), IFNULL(p_Spot_Description, ''), IFNULL(p_Status, 0), p_GUID, p_UserName, p_HostName);
    SELECT LAST_INSERT_ID() AS SpotList_Id;
  ELSE
    UPDATE Spot_List SET Spot_Name = TRIM(p_Spot_Name), Spot_Description = IFNULL(p_Spot_Description, ''), Status = IFNULL(p_Status, 0),
      Modified_By = p_UserName
    WHERE SpotList_Id = p_SpotList_Id AND GUID = p_GUID;
    SELECT p_SpotList_Id AS SpotList_Id;
  END IF;
END //

DROP PROCEDURE IF EXISTS SP_Web_SpotList_GetSpotItemBySpotList //
CREATE PROCEDURE SP_Web_SpotList_GetSpotItemBySpotList(IN p_GUID INT, IN p_SpotList_Id INT)
BEGIN
  SELECT i.SpotList_Id, s.Spot_Id, s.Spot_Name, s.Spot_Description
  FROM Spot_List_Item i JOIN Spot_Item s ON s.Spot_Id = i.Spot_Id
  WHERE i.SpotList_Id = p_SpotList_Id AND i.GUID = p_GUID ORDER BY s.Spot_Name;
END //

-- The organisation's spot items not in the list, of category p_SpotCatId (in any of the three slots; 0 = all).
DROP PROCEDURE IF EXISTS SP_Web_SpotList_GetNotLinkSpotItem //
CREATE PROCEDURE SP_Web_SpotList_GetNotLinkSpotItem(IN p_GUID INT, IN p_SpotList_Id INT, IN p_SpotCatId INT)
BEGIN
  SELECT s.Spot_Id, s.Spot_Name, s.Spot_Description, s.SpotCat1_Id, s.SpotCat2_Id, s.SpotCat3_Id, s.Status
  FROM Spot_Item s
  WHERE s.GUID = p_GUID
    AND (IFNULL(p_SpotCatId, 0) = 0 OR p_SpotCatId IN (s.SpotCat1_Id, s.SpotCat2_Id, s.SpotCat3_Id))
    AND NOT EXISTS (SELECT 1 FROM Spot_List_Item i WHERE i.SpotList_Id = p_SpotList_Id AND i.Spot_Id = s.Spot_Id)
  ORDER BY s.Spot_Name;
END //

DROP PROCEDURE IF EXISTS SP_Web_SpotList_GetSpotListBySpotListId //
CREATE PROCEDURE SP_Web_SpotList_GetSpotListBySpotListId(IN p_GUID INT, IN p_SpotList_Id INT)
BEGIN
  SELECT SpotList_Id, Spot_Name, Spot_Description, Status FROM Spot_List WHERE SpotList_Id = p_SpotList_Id AND GUID = p_GUID;
END //

DROP PROCEDURE IF EXISTS SP_Web_SpotList_AddItemInSpotList //
CREATE PROCEDURE SP_Web_SpotList_AddItemInSpotList(IN p_SpotList_Id INT, IN p_Spot_Id INT, IN p_Status INT, IN p_GUID INT, IN p_UserName VARCHAR(100), IN p_HostName VARCHAR(100))
BEGIN
  INSERT IGNORE INTO Spot_List_Item (SpotList_Id, Spot_Id, Status, GUID, Created_By, Host_Name)
  SELECT l.SpotList_Id, s.Spot_Id, IFNULL(p_Status, 0), p_GUID, p_UserName, p_HostName
  FROM Spot_List l JOIN Spot_Item s ON s.Spot_Id = p_Spot_Id AND s.GUID = p_GUID
  WHERE l.SpotList_Id = p_SpotList_Id AND l.GUID = p_GUID;
  SELECT ROW_COUNT() AS Added;
END //

DROP PROCEDURE IF EXISTS SP_Web_SpotList_RemoveItemFromSpotList //
CREATE PROCEDURE SP_Web_SpotList_RemoveItemFromSpotList(IN p_SpotList_Id VARCHAR(20), IN p_Spot_Id VARCHAR(20), IN p_GUID INT)
BEGIN
  DELETE FROM Spot_List_Item WHERE SpotList_Id = CAST(p_SpotList_Id AS SIGNED) AND Spot_Id = CAST(p_Spot_Id AS SIGNED) AND GUID = p_GUID;
  SELECT ROW_COUNT() AS Removed;
END //

-- Spot categories of category slot p_CatTypeId (1-3; 0 = all): QC_SpotList's category filter.
DROP PROCEDURE IF EXISTS SP_Web_SpotItem_GetSpotCategoryByCatId //
CREATE PROCEDURE SP_Web_SpotItem_GetSpotCategoryByCatId(IN p_GUID INT, IN p_CatTypeId INT)
BEGIN
  SELECT SpotCat_Id, Category_Name, CatType_Id FROM Spot_Category
  WHERE GUID = p_GUID AND (IFNULL(p_CatTypeId, 0) = 0 OR CatType_Id = p_CatTypeId) ORDER BY Category_Name;
END //

-- ------------------------------------------------------------------ addQCTrigger: filter lists

DROP PROCEDURE IF EXISTS SP_Web_QcTrigger_GetProjectList //
CREATE PROCEDURE SP_Web_QcTrigger_GetProjectList(IN p_UserName VARCHAR(100), IN p_GUID INT)
BEGIN
  SELECT Projno AS ProjNo, Projnm AS ProjNM, Lib_No FROM Project_Master WHERE GUID = p_GUID ORDER BY Projnm;
END //

DROP PROCEDURE IF EXISTS SP_Web_QcTrigger_GetAllSpotList //
CREATE PROCEDURE SP_Web_QcTrigger_GetAllSpotList(IN p_GUID INT)
BEGIN
  SELECT SpotList_Id, Spot_Name FROM Spot_List WHERE GUID = p_GUID ORDER BY Spot_Name;
END //

DROP PROCEDURE IF EXISTS SP_Web_QcTrigger_GetAllQcList //
CREATE PROCEDURE SP_Web_QcTrigger_GetAllQcList(IN p_GUID INT)
BEGIN
  SELECT QCList_Id, QCL_Name FROM QC_List WHERE GUID = p_GUID ORDER BY QCL_Name;
END //

DROP PROCEDURE IF EXISTS SP_Web_QcTrigger_GetAllUsers //
CREATE PROCEDURE SP_Web_QcTrigger_GetAllUsers()
BEGIN
  SELECT UCat_Id, UCat_Name FROM QC_User_Category ORDER BY UCat_Name;
END //

DROP PROCEDURE IF EXISTS SP_Web_QcTrigger_GetAllTaskCategory //
CREATE PROCEDURE SP_Web_QcTrigger_GetAllTaskCategory(IN p_ProjectLibId INT)
BEGIN
  SELECT Category_Code, Category_Name, Cat_Type_Id FROM Task_Category WHERE Lib_No = p_ProjectLibId ORDER BY Cat_Type_Id, Category_Name;
END //

DROP PROCEDURE IF EXISTS SP_Web_QcTrigger_GetAllTaskByCategory //
CREATE PROCEDURE SP_Web_QcTrigger_GetAllTaskByCategory(IN p_Category INT, IN p_ProjectLibId INT)
BEGIN
  SELECT Lib_Task_No, Task_Name FROM Task_Lib
  WHERE Lib_No = p_ProjectLibId AND Task_Type = 4 AND (IFNULL(p_Category, 0) = 0 OR p_Category IN (Category_Code, Category_Code2))
  ORDER BY Task_Name;
END //

DROP PROCEDURE IF EXISTS SP_Web_QcTrigger_GetAllLabourCategory //
CREATE PROCEDURE SP_Web_QcTrigger_GetAllLabourCategory(IN p_ProjectId INT)
BEGIN
  SELECT c.Cat_Id, c.Cat_Name, c.Cat_Level FROM Labour_Category c JOIN Project_Master p ON p.Lib_No = c.Lib_No
  WHERE p.Projno = p_ProjectId ORDER BY c.Cat_Level, c.Cat_Name;
END //

DROP PROCEDURE IF EXISTS SP_Web_QcTrigger_GetAllLabourByLabourCategory //
CREATE PROCEDURE SP_Web_QcTrigger_GetAllLabourByLabourCategory(IN p_Category INT, IN p_ProjectId INT)
BEGIN
  SELECT l.Labour_No, l.Labour_Name FROM Labour_Lib l JOIN Project_Master p ON p.Lib_No = l.Lib_No
  WHERE p.Projno = p_ProjectId AND l.Lib_Child_No = 0 AND (IFNULL(p_Category, 0) = 0 OR p_Category IN (l.LCat1, l.LCat2, l.LCat3))
  ORDER BY l.Labour_Name;
END //

DROP PROCEDURE IF EXISTS SP_Web_QcTrigger_GetAllTask //
CREATE PROCEDURE SP_Web_QcTrigger_GetAllTask()
BEGIN
  SELECT Task_No, TaskNm, Projno FROM Project_Task WHERE Task_Type = 4 ORDER BY Projno, Tree_Id;
END //

-- ------------------------------------------------------------------ addQCTrigger: candidates and saving

-- The project's tasks (library task category/task, under tree id p_TreeId) to trigger QC on. T0 is paged (0-based
-- p_PageIndex), with empty text columns the page fills with its choices; T1 the total.
DROP PROCEDURE IF EXISTS SP_Web_QcTrigger_GetTaskForQCTrigger //
CREATE PROCEDURE SP_Web_QcTrigger_GetTaskForQCTrigger(IN p_ProjectId INT, IN p_TaskCategory INT, IN p_Task INT, IN p_TreeId VARCHAR(200), IN p_PageIndex INT, IN p_PageSize INT)
BEGIN
  DECLARE v_Offset INT DEFAULT GREATEST(p_PageIndex, 0) * p_PageSize;
  SELECT t.Task_No, t.TaskNm, t.Lib_Task_No, t.Tree_Id, '' AS QcListName, '' AS SpotListname, '' AS CheckedBy, '' AS ApprovedBy,
    '' AS DueDays, '' AS ExpiryDays, '' AS QcTypeNo
  FROM Project_Task t LEFT JOIN Task_Lib l ON l.Lib_Task_No = t.Lib_Task_No
  WHERE t.Projno = p_ProjectId AND t.Task_Type = 4
    AND (IFNULL(p_TaskCategory, 0) = 0 OR p_TaskCategory IN (l.Category_Code, l.Category_Code2))
    AND (IFNULL(p_Task, 0) = 0 OR t.Lib_Task_No = p_Task)
    AND (IFNULL(p_TreeId, '') = '' OR t.Tree_Id LIKE CONCAT(p_TreeId, '%'))
  ORDER BY t.Tree_Id LIMIT v_Offset, p_PageSize;
  SELECT COUNT(*) AS TotalRecords
  FROM Project_Task t LEFT JOIN Task_Lib l ON l.Lib_Task_No = t.Lib_Task_No
  WHERE t.Projno = p_ProjectId AND t.Task_Type = 4
    AND (IFNULL(p_TaskCategory, 0) = 0 OR p_TaskCategory IN (l.Category_Code, l.Category_Code2))
    AND (IFNULL(p_Task, 0) = 0 OR t.Lib_Task_No = p_Task)
    AND (IFNULL(p_TreeId, '') = '' OR t.Tree_Id LIKE CONCAT(p_TreeId, '%'));
END //

-- As GetTaskForQCTrigger, one row per task and estimated labour (Project_Task_Labour) of the labour list p_LabourId
-- (comma separated; '' or '0' = all); Lib_Task_No carries the Labour_No.
DROP PROCEDURE IF EXISTS SP_Web_QcTrigger_GetLabourForQCTrigger //
CREATE PROCEDURE SP_Web_QcTrigger_GetLabourForQCTrigger(IN p_ProjectId INT, IN p_TaskCategory INT, IN p_Task INT, IN p_TreeId VARCHAR(200), IN p_LabourId VARCHAR(1000),
  IN p_PageIndex INT, IN p_PageSize INT)
BEGIN
  DECLARE v_Offset INT DEFAULT GREATEST(p_PageIndex, 0) * p_PageSize;
  DECLARE v_Labour VARCHAR(1000) DEFAULT REPLACE(IFNULL(p_LabourId, ''), ' ', '');
  SELECT t.Task_No, t.TaskNm, pl.Labour_No AS Lib_Task_No, ll.Labour_Name, t.Tree_Id, '' AS QcListName, '' AS SpotListname, '' AS CheckedBy,
    '' AS ApprovedBy, '' AS DueDays, '' AS ExpiryDays, '' AS QcTypeNo
  FROM Project_Task t JOIN Project_Task_Labour pl ON pl.Task_No = t.Task_No JOIN Labour_Lib ll ON ll.Labour_No = pl.Labour_No
  LEFT JOIN Task_Lib l ON l.Lib_Task_No = t.Lib_Task_No
  WHERE t.Projno = p_ProjectId AND t.Task_Type = 4
    AND (v_Labour IN ('', '0') OR FIND_IN_SET(pl.Labour_No, v_Labour) > 0)
    AND (IFNULL(p_TaskCategory, 0) = 0 OR p_TaskCategory IN (l.Category_Code, l.Category_Code2))
    AND (IFNULL(p_Task, 0) = 0 OR t.Lib_Task_No = p_Task)
    AND (IFNULL(p_TreeId, '') = '' OR t.Tree_Id LIKE CONCAT(p_TreeId, '%'))
  ORDER BY t.Tree_Id, ll.Labour_Name LIMIT v_Offset, p_PageSize;
  SELECT COUNT(*) AS TotalRecords
  FROM Project_Task t JOIN Project_Task_Labour pl ON pl.Task_No = t.Task_No JOIN Labour_Lib ll ON ll.Labour_No = pl.Labour_No
  LEFT JOIN Task_Lib l ON l.Lib_Task_No = t.Lib_Task_No
  WHERE t.Projno = p_ProjectId AND t.Task_Type = 4
    AND (v_Labour IN ('', '0') OR FIND_IN_SET(pl.Labour_No, v_Labour) > 0)
    AND (IFNULL(p_TaskCategory, 0) = 0 OR p_TaskCategory IN (l.Category_Code, l.Category_Code2))
    AND (IFNULL(p_Task, 0) = 0 OR t.Lib_Task_No = p_Task)
    AND (IFNULL(p_TreeId, '') = '' OR t.Tree_Id LIKE CONCAT(p_TreeId, '%'));
END //

DROP PROCEDURE IF EXISTS SP_Web_QcTrigger_QcTriggerInsert //
CREATE PROCEDURE SP_Web_QcTrigger_QcTriggerInsert(IN p_QCTId INT, IN p_ProjectId INT, IN p_TaskNo INT, IN p_QCListId INT, IN p_SpotListId INT, IN p_QCTTypeNo INT,
  IN p_QCTTypeId INT, IN p_DueDays INT, IN p_ExpiryInDays INT, IN p_AssignToUCatIdCheck INT, IN p_AssignToUCatIdApp INT, IN p_Remarks VARCHAR(1000),
  IN p_EntryDate DATETIME, IN p_Status INT, IN p_GUID INT, IN p_UserName VARCHAR(100), IN p_HostName VARCHAR(100))
BEGIN
  INSERT INTO QC_Trigger (Project_Id, Task_No, QCList_Id, SpotList_Id, QCT_Type_No, QCT_Type_Id, Due_Days, Expiry_in_Days, AssignTo_UCatId_Check,
    AssignTo_UCatId_App, Remarks, Entry_Date, Status, GUID, Created_By, Host_Name)
  VALUES (p_ProjectId, p_TaskNo, p_QCListId, IFNULL(p_SpotListId, 0), p_QCTTypeNo, IFNULL(p_QCTTypeId, 0), IFNULL(p_DueDays, 0), IFNULL(p_ExpiryInDays, 0),
    IFNULL(p_AssignToUCatIdCheck, 0), IFNULL(p_AssignToUCatIdApp, 0), IFNULL(p_Remarks, ''), IFNULL(p_EntryDate, NOW()), IFNULL(p_Status, 0), p_GUID,
    p_UserName, p_HostName);
  SELECT LAST_INSERT_ID() AS QCT_Id;
END //

DROP PROCEDURE IF EXISTS SP_Web_QcTrigger_CheckDuplicateForTrigger //
CREATE PROCEDURE SP_Web_QcTrigger_CheckDuplicateForTrigger(IN p_ProjectId INT, IN p_TriggerType INT, IN p_Task INT, IN p_QcList INT)
BEGIN
  SELECT QCT_Id FROM QC_Trigger WHERE Project_Id = p_ProjectId AND QCT_Type_No = p_TriggerType AND Task_No = p_Task AND QCList_Id = p_QcList;
END //

-- The checks due from the project's triggers: one row per trigger, QC item of its QC list and spot item of its spot
-- list (SpotItem_Id 0 when the spot list is empty). Paged as above.
DROP PROCEDURE IF EXISTS SP_Web_QcTrigger_GetManualForQCTrigger //
CREATE PROCEDURE SP_Web_QcTrigger_GetManualForQCTrigger(IN p_ProjectId INT, IN p_TriggerType INT, IN p_LabourId INT, IN p_Task INT, IN p_QcListId INT,
  IN p_SpotListId INT, IN p_PageIndex INT, IN p_PageSize INT)
BEGIN
  DECLARE v_Offset INT DEFAULT GREATEST(p_PageIndex, 0) * p_PageSize;
  DROP TEMPORARY TABLE IF EXISTS tmp_QCManual;
  CREATE TEMPORARY TABLE tmp_QCManual AS
  SELECT v.QCT_Id, v.Task_No, v.TaskNm, v.Spot_Name AS SpotList_Name, IFNULL(q.QC_Name, '') AS QC_Item_Name, IFNULL(s.Spot_Name, '') AS Spot_Item_Name,
    v.QCT_Type_No, v.QCT_Type_Id, qi.QCItem_Id, IFNULL(si.Spot_Id, 0) AS SpotItem_Id, v.Cat_Id1 AS AssignTo_UCatId_Check, v.Cat_Id2 AS AssignTo_UCatId_App,
    v.Cat_Name1, v.Cat_Name2, v.Due_Days, v.Expiry_in_Days, v.Tree_Id
  FROM VW_QC_Trigger v
  JOIN QC_List_Item qi ON qi.QCList_Id = v.QCList_Id
  LEFT JOIN QC_Lib q ON q.QC_Lib_Id = qi.QCItem_Id
  LEFT JOIN Spot_List_Item si ON si.SpotList_Id = v.SpotList_Id
  LEFT JOIN Spot_Item s ON s.Spot_Id = si.Spot_Id
  WHERE v.Project_Id = p_ProjectId AND (IFNULL(p_TriggerType, 0) = 0 OR v.QCT_Type_No = p_TriggerType)
    AND (IFNULL(p_LabourId, 0) = 0 OR v.QCT_Type_Id = p_LabourId) AND (IFNULL(p_Task, 0) = 0 OR v.Task_No = p_Task)
    AND (IFNULL(p_QcListId, 0) = 0 OR v.QCList_Id = p_QcListId) AND (IFNULL(p_SpotListId, 0) = 0 OR v.SpotList_Id = p_SpotListId);
  SELECT * FROM tmp_QCManual ORDER BY Tree_Id, QCT_Id, QC_Item_Name, Spot_Item_Name LIMIT v_Offset, p_PageSize;
  SELECT COUNT(*) AS TotalRecords FROM tmp_QCManual;
  DROP TEMPORARY TABLE tmp_QCManual;
END //

-- Records one quality check (stage 0); @DueDate/@ExpiryDate are day counts after @QCDate.
DROP PROCEDURE IF EXISTS SP_Web_QcTrigger_QualityCheckInsert //
CREATE PROCEDURE SP_Web_QcTrigger_QualityCheckInsert(IN p_QCId INT, IN p_QCTId INT, IN p_QCDate DATETIME, IN p_QCName VARCHAR(500), IN p_QCDesc VARCHAR(1000),
  IN p_TriggerType INT, IN p_ProjectId INT, IN p_QCTypeNo INT, IN p_QCTypeRefNo INT, IN p_QCTypeId INT, IN p_RefType INT, IN p_RefId INT, IN p_QCItemId INT,
  IN p_SpotItemId INT, IN p_Description VARCHAR(1000), IN p_Observation VARCHAR(1000), IN p_AssignToCheckUCatId INT, IN p_CheckRemark VARCHAR(1000),
  IN p_CheckQCStatusId INT, IN p_CheckUserName VARCHAR(100), IN p_CheckHostName VARCHAR(100), IN p_AssignToAppUCatId INT, IN p_ApproveRemark VARCHAR(1000),
  IN p_ApproveQCStatusId INT, IN p_ApproveUserName VARCHAR(100), IN p_ApproveHostName VARCHAR(100), IN p_PartyId INT, IN p_POWONo INT,
  IN p_DebitAmount DECIMAL(18,2), IN p_DueDate INT, IN p_ExpiryDate INT, IN p_Status INT, IN p_GUID INT, IN p_UserName VARCHAR(100), IN p_HostName VARCHAR(100))
BEGIN
  DECLARE v_Date DATETIME DEFAULT IFNULL(p_QCDate, NOW());
  INSERT INTO Quality_Check (QCT_Id, QC_Date, QC_Name, QC_Desc, Trigger_Type, Project_Id, QC_Type_No, QC_Type_RefNo, QC_Type_Id, Ref_Type, Ref_Id,
    QCItem_Id, SpotItem_Id, Description, Observation, AssignTo_CheckUCatId, Check_Remark, Check_QC_Status_Id, Check_User_Name, Check_Host_Name,
    AssignTo_AppUCatId, Approve_Remark, Approve_QC_Status_Id, Approve_User_Name, Approve_Host_Name, Party_Id, PO_WO_No, Debit_Amount, Due_Date,
    Expiry_Date, Status, GUID, Created_By, Host_Name)
  VALUES (IFNULL(p_QCTId, 0), v_Date, IFNULL(p_QCName, ''), IFNULL(p_QCDesc, ''), IFNULL(p_TriggerType, 0), p_ProjectId, IFNULL(p_QCTypeNo, 0),
    IFNULL(p_QCTypeRefNo, 0), IFNULL(p_QCTypeId, 0), IFNULL(p_RefType, 0), IFNULL(p_RefId, 0), IFNULL(p_QCItemId, 0), IFNULL(p_SpotItemId, 0),
    IFNULL(p_Description, ''), IFNULL(p_Observation, ''), IFNULL(p_AssignToCheckUCatId, 0), IFNULL(p_CheckRemark, ''), IFNULL(p_CheckQCStatusId, 0),
    p_CheckUserName, p_CheckHostName, IFNULL(p_AssignToAppUCatId, 0), IFNULL(p_ApproveRemark, ''), IFNULL(p_ApproveQCStatusId, 0), p_ApproveUserName,
    p_ApproveHostName, IFNULL(p_PartyId, 0), IFNULL(p_POWONo, 0), IFNULL(p_DebitAmount, 0), DATE_ADD(v_Date, INTERVAL IFNULL(p_DueDate, 0) DAY),
    DATE_ADD(v_Date, INTERVAL IFNULL(p_ExpiryDate, 0) DAY), IFNULL(p_Status, 0), p_GUID, p_UserName, p_HostName);
  SELECT LAST_INSERT_ID() AS QC_Id;
END //

-- ------------------------------------------------------------------ QCTriggerBrowse

-- Categories for the task/labour category filter: p_TriggerType 1 = the project library's task categories,
-- 2 = its labour categories; p_Type = the category slot (task 1-2, labour 1-3; 0 = all).
DROP PROCEDURE IF EXISTS SP_Web_QCTriggerBrowse_GetQcTaskCategory //
CREATE PROCEDURE SP_Web_QCTriggerBrowse_GetQcTaskCategory(IN p_ProjectId INT, IN p_TriggerType INT, IN p_Type INT)
BEGIN
  IF p_TriggerType = 2 THEN
    SELECT c.Cat_Id AS Category_Id, c.Cat_Name AS Category_Name FROM Labour_Category c JOIN Project_Master p ON p.Lib_No = c.Lib_No
    WHERE p.Projno = p_ProjectId AND (IFNULL(p_Type, 0) = 0 OR c.Cat_Level = p_Type) ORDER BY c.Cat_Name;
  ELSE
    SELECT c.Category_Code AS Category_Id, c.Category_Name FROM Task_Category c JOIN Project_Master p ON p.Lib_No = c.Lib_No
    WHERE p.Projno = p_ProjectId AND (IFNULL(p_Type, 0) = 0 OR c.Cat_Type_Id = p_Type) ORDER BY c.Category_Name;
  END IF;
END //

-- Library tasks (p_Type 1) or labour (p_Type 2) of category p_Category.
DROP PROCEDURE IF EXISTS SP_Web_QCTriggerBrowse_GetQcTaskLibByCategory //
CREATE PROCEDURE SP_Web_QCTriggerBrowse_GetQcTaskLibByCategory(IN p_Category INT, IN p_Type INT)
BEGIN
  IF p_Type = 2 THEN
    SELECT Labour_No AS Lib_Labour_Task_Id, Labour_Name AS Lib_labTaskName FROM Labour_Lib
    WHERE Lib_Child_No = 0 AND p_Category IN (LCat1, LCat2, LCat3) ORDER BY Labour_Name;
  ELSE
    SELECT Lib_Task_No AS Lib_Labour_Task_Id, Task_Name AS Lib_labTaskName FROM Task_Lib
    WHERE Task_Type = 4 AND p_Category IN (Category_Code, Category_Code2) ORDER BY Task_Name;
  END IF;
END //

-- The checker (p_Type 1) or approver (p_Type 2) categories the project's triggers use.
DROP PROCEDURE IF EXISTS SP_Web_QCTriggerBrowse_GetQCApprover_Checker //
CREATE PROCEDURE SP_Web_QCTriggerBrowse_GetQCApprover_Checker(IN p_ProjectId INT, IN p_Type INT)
BEGIN
  SELECT DISTINCT c.UCat_Id, c.UCat_Name FROM QC_Trigger g
  JOIN QC_User_Category c ON c.UCat_Id = IF(p_Type = 2, g.AssignTo_UCatId_App, g.AssignTo_UCatId_Check)
  WHERE g.Project_Id = p_ProjectId ORDER BY c.UCat_Name;
END //

-- Project tasks that have triggers, of trigger type p_CategoryId and library task/labour p_LabourLibTaskId.
DROP PROCEDURE IF EXISTS SP_Web_QCTriggerBrowse_GetQcTask //
CREATE PROCEDURE SP_Web_QCTriggerBrowse_GetQcTask(IN p_CategoryId INT, IN p_LabourLibTaskId INT)
BEGIN
  SELECT DISTINCT v.Task_No, v.TaskNm, v.Project_Id FROM VW_QC_Trigger v
  WHERE (IFNULL(p_CategoryId, 0) = 0 OR v.QCT_Type_No = p_CategoryId) AND (IFNULL(p_LabourLibTaskId, 0) = 0 OR v.QCT_Type_Id = p_LabourLibTaskId)
  ORDER BY v.TaskNm;
END //

-- Fills tmp_QCTrigger with the triggers that pass the browse filters (helper of the two browse procedures).
DROP PROCEDURE IF EXISTS SP_Web_QCTriggerBrowse_FilterTriggers //
CREATE PROCEDURE SP_Web_QCTriggerBrowse_FilterTriggers(IN p_ProjectId INT, IN p_QcTriggerType INT, IN p_Task INT, IN p_LibLabourTask INT, IN p_QcList INT,
  IN p_SpotList INT, IN p_CheckedBy INT, IN p_ApprovedBy INT, IN p_TreeId VARCHAR(200))
BEGIN
  DROP TEMPORARY TABLE IF EXISTS tmp_QCTrigger;
  CREATE TEMPORARY TABLE tmp_QCTrigger AS
  SELECT v.* FROM VW_QC_Trigger v
  WHERE (IFNULL(p_ProjectId, 0) = 0 OR v.Project_Id = p_ProjectId) AND (IFNULL(p_QcTriggerType, 0) = 0 OR v.QCT_Type_No = p_QcTriggerType)
    AND (IFNULL(p_Task, 0) = 0 OR v.Task_No = p_Task) AND (IFNULL(p_LibLabourTask, 0) = 0 OR v.QCT_Type_Id = p_LibLabourTask)
    AND (IFNULL(p_QcList, 0) = 0 OR v.QCList_Id = p_QcList) AND (IFNULL(p_SpotList, 0) = 0 OR v.SpotList_Id = p_SpotList)
    AND (IFNULL(p_CheckedBy, 0) = 0 OR v.Cat_Id1 = p_CheckedBy) AND (IFNULL(p_ApprovedBy, 0) = 0 OR v.Cat_Id2 = p_ApprovedBy)
    AND (IFNULL(p_TreeId, '') IN ('', '-1') OR v.Tree_Id LIKE CONCAT(p_TreeId, '%'));
END //

-- T0 the page (0-based p_PageIndex) for the grid, T1 the total, T2 every row (export; called with 0, 0).
DROP PROCEDURE IF EXISTS SP_Web_QCTriggerBrowse_GetQCTriggerBrowse //
CREATE PROCEDURE SP_Web_QCTriggerBrowse_GetQCTriggerBrowse(IN p_ProjectId INT, IN p_QcTriggerType INT, IN p_Task INT, IN p_LibLabourTask INT, IN p_QcList INT,
  IN p_SpotList INT, IN p_CheckedBy INT, IN p_ApprovedBy INT, IN p_TreeId VARCHAR(200), IN p_PageIndex INT, IN p_PageSize INT)
BEGIN
  DECLARE v_Offset INT DEFAULT GREATEST(p_PageIndex, 0) * p_PageSize;
  CALL SP_Web_QCTriggerBrowse_FilterTriggers(p_ProjectId, p_QcTriggerType, p_Task, p_LibLabourTask, p_QcList, p_SpotList, p_CheckedBy, p_ApprovedBy, p_TreeId);
  DROP TEMPORARY TABLE IF EXISTS tmp_QCTBrowse;
  CREATE TEMPORARY TABLE tmp_QCTBrowse AS
  SELECT ROW_NUMBER() OVER (ORDER BY Tree_Id, QCT_Id) AS ROW_NUM, QCT_Id, Task_No, QCT_Type_No, QCList_Id, SpotList_Id, Cat_Id1, Cat_Id2,
    Lib_labTaskName, TaskNm, QCL_Name, Spot_Name, Cat_Name1, Cat_Name2, Due_Days, Expiry_in_Days
  FROM tmp_QCTrigger;
  SELECT QCT_Id, ROW_NUM, Lib_labTaskName, TaskNm, QCL_Name, Spot_Name, Cat_Name1, Cat_Name2, Due_Days, Expiry_in_Days
  FROM tmp_QCTBrowse ORDER BY ROW_NUM LIMIT v_Offset, p_PageSize;
  SELECT COUNT(*) AS TotalRecords FROM tmp_QCTBrowse;
  SELECT QCT_Id, Task_No, QCT_Type_No, QCList_Id, SpotList_Id, Cat_Id1, Cat_Id2, ROW_NUM, Lib_labTaskName, TaskNm, QCL_Name, Spot_Name, Cat_Name1,
    Cat_Name2, Due_Days, Expiry_in_Days FROM tmp_QCTBrowse ORDER BY ROW_NUM;
  DROP TEMPORARY TABLE tmp_QCTBrowse;
  DROP TEMPORARY TABLE tmp_QCTrigger;
END //

-- As GetQCTriggerBrowse, one row per trigger, QC item and spot item ("list / item" in QCL_Name and Spot_Name).
DROP PROCEDURE IF EXISTS SP_Web_QCTriggerBrowse_GetQCTriggerBrowseDetails //
CREATE PROCEDURE SP_Web_QCTriggerBrowse_GetQCTriggerBrowseDetails(IN p_ProjectId INT, IN p_QcTriggerType INT, IN p_Task INT, IN p_LibLabourTask INT, IN p_QcList INT,
  IN p_SpotList INT, IN p_CheckedBy INT, IN p_ApprovedBy INT, IN p_TreeId VARCHAR(200), IN p_PageIndex INT, IN p_PageSize INT)
BEGIN
  DECLARE v_Offset INT DEFAULT GREATEST(p_PageIndex, 0) * p_PageSize;
  CALL SP_Web_QCTriggerBrowse_FilterTriggers(p_ProjectId, p_QcTriggerType, p_Task, p_LibLabourTask, p_QcList, p_SpotList, p_CheckedBy, p_ApprovedBy, p_TreeId);
  DROP TEMPORARY TABLE IF EXISTS tmp_QCTBrowse;
  CREATE TEMPORARY TABLE tmp_QCTBrowse AS
  SELECT ROW_NUMBER() OVER (ORDER BY v.Tree_Id, v.QCT_Id, q.QC_Name, s.Spot_Name) AS ROW_NUM, v.QCT_Id, v.Task_No, v.QCT_Type_No, v.QCList_Id,
    v.SpotList_Id, v.Cat_Id1, v.Cat_Id2, v.Lib_labTaskName, v.TaskNm, CONCAT(v.QCL_Name, ' / ', IFNULL(q.QC_Name, '')) AS QCL_Name,
    CONCAT(v.Spot_Name, ' / ', IFNULL(s.Spot_Name, '')) AS Spot_Name, v.Cat_Name1, v.Cat_Name2, v.Due_Days, v.Expiry_in_Days
  FROM tmp_QCTrigger v
  LEFT JOIN QC_List_Item qi ON qi.QCList_Id = v.QCList_Id LEFT JOIN QC_Lib q ON q.QC_Lib_Id = qi.QCItem_Id
  LEFT JOIN Spot_List_Item si ON si.SpotList_Id = v.SpotList_Id LEFT JOIN Spot_Item s ON s.Spot_Id = si.Spot_Id;
  SELECT QCT_Id, ROW_NUM, Lib_labTaskName, TaskNm, QCL_Name, Spot_Name, Cat_Name1, Cat_Name2, Due_Days, Expiry_in_Days
  FROM tmp_QCTBrowse ORDER BY ROW_NUM LIMIT v_Offset, p_PageSize;
  SELECT COUNT(*) AS TotalRecords FROM tmp_QCTBrowse;
  SELECT QCT_Id, Task_No, QCT_Type_No, QCList_Id, SpotList_Id, Cat_Id1, Cat_Id2, ROW_NUM, Lib_labTaskName, TaskNm, QCL_Name, Spot_Name, Cat_Name1,
    Cat_Name2, Due_Days, Expiry_in_Days FROM tmp_QCTBrowse ORDER BY ROW_NUM;
  DROP TEMPORARY TABLE tmp_QCTBrowse;
  DROP TEMPORARY TABLE tmp_QCTrigger;
END //

DROP PROCEDURE IF EXISTS SP_Web_QCTriggerBrowse_QcTriggerDelete //
CREATE PROCEDURE SP_Web_QCTriggerBrowse_QcTriggerDelete(IN p_QCTId INT, IN p_GUID INT)
BEGIN
  DELETE FROM QC_Trigger WHERE QCT_Id = p_QCTId AND GUID = p_GUID;
  SELECT ROW_COUNT() AS Deleted;
END //

-- Copies the triggers of the source project's tasks under p_TreeId (of library task/labour p_LibLabourTask; 0 = all)
-- to the target project's tasks under p_ToTreeId that have the same library task (task triggers) or estimate the same
-- labour (labour triggers), skipping a trigger the target task already has. Returns the number copied.
DROP PROCEDURE IF EXISTS SP_Web_QCTriggerBrowse_SaveQCData //
CREATE PROCEDURE SP_Web_QCTriggerBrowse_SaveQCData(IN p_ProjectId INT, IN p_TreeId VARCHAR(200), IN p_ToProjectId INT, IN p_ToTreeId VARCHAR(200),
  IN p_LibLabourTask INT, IN p_UserName VARCHAR(100), IN p_HostName VARCHAR(100))
BEGIN
  IF IFNULL(p_ToProjectId, 0) = 0 THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'Please select the project to copy to';
  END IF;
  INSERT INTO QC_Trigger (Project_Id, Task_No, QCList_Id, SpotList_Id, QCT_Type_No, QCT_Type_Id, Due_Days, Expiry_in_Days, AssignTo_UCatId_Check,
    AssignTo_UCatId_App, Remarks, Entry_Date, Status, GUID, Created_By, Host_Name)
  SELECT p_ToProjectId, t2.Task_No, g.QCList_Id, g.SpotList_Id, g.QCT_Type_No, g.QCT_Type_Id, g.Due_Days, g.Expiry_in_Days, g.AssignTo_UCatId_Check,
    g.AssignTo_UCatId_App, g.Remarks, NOW(), 0, g.GUID, p_UserName, p_HostName
  FROM QC_Trigger g
  JOIN Project_Task t ON t.Task_No = g.Task_No
  JOIN Project_Task t2 ON t2.Projno = p_ToProjectId AND t2.Task_Type = 4
  WHERE g.Project_Id = p_ProjectId
    AND (IFNULL(p_TreeId, '') IN ('', '-1') OR t.Tree_Id LIKE CONCAT(p_TreeId, '%'))
    AND (IFNULL(p_ToTreeId, '') IN ('', '-1') OR t2.Tree_Id LIKE CONCAT(p_ToTreeId, '%'))
    AND (IFNULL(p_LibLabourTask, 0) = 0 OR g.QCT_Type_Id = p_LibLabourTask)
    AND ((g.QCT_Type_No <> 2 AND t2.Lib_Task_No <> 0 AND t2.Lib_Task_No = g.QCT_Type_Id)
      OR (g.QCT_Type_No = 2 AND EXISTS (SELECT 1 FROM Project_Task_Labour pl WHERE pl.Task_No = t2.Task_No AND pl.Labour_No = g.QCT_Type_Id)))
    AND NOT EXISTS (SELECT 1 FROM QC_Trigger d WHERE d.Project_Id = p_ToProjectId AND d.Task_No = t2.Task_No AND d.QCT_Type_No = g.QCT_Type_No
      AND d.QCT_Type_Id = g.QCT_Type_Id AND d.QCList_Id = g.QCList_Id)
  GROUP BY t2.Task_No, g.QCT_Type_No, g.QCT_Type_Id, g.QCList_Id;
  SELECT ROW_COUNT() AS Copied;
END //

-- ------------------------------------------------------------------ QualityCheckBrowse

DROP PROCEDURE IF EXISTS SP_Web_QualityCheckBrowse_GetQCBrowse_QcList //
CREATE PROCEDURE SP_Web_QualityCheckBrowse_GetQCBrowse_QcList(IN p_ProjectId INT)
BEGIN
  SELECT DISTINCT l.QCList_Id, l.QCL_Name FROM QC_Trigger g JOIN QC_List l ON l.QCList_Id = g.QCList_Id
  WHERE g.Project_Id = p_ProjectId ORDER BY l.QCL_Name;
END //

DROP PROCEDURE IF EXISTS SP_Web_QualityCheckBrowse_GetQCBrowse_SpotList //
CREATE PROCEDURE SP_Web_QualityCheckBrowse_GetQCBrowse_SpotList(IN p_ProjectId INT)
BEGIN
  SELECT DISTINCT l.SpotList_Id, l.Spot_Name FROM QC_Trigger g JOIN Spot_List l ON l.SpotList_Id = g.SpotList_Id
  WHERE g.Project_Id = p_ProjectId ORDER BY l.Spot_Name;
END //

DROP PROCEDURE IF EXISTS SP_Web_QualityCheckBrowse_GetQcBrowse_TaskCategory //
CREATE PROCEDURE SP_Web_QualityCheckBrowse_GetQcBrowse_TaskCategory(IN p_ProjectId INT, IN p_TriggerType INT, IN p_Type INT)
BEGIN
  CALL SP_Web_QCTriggerBrowse_GetQcTaskCategory(p_ProjectId, p_TriggerType, p_Type);
END //

-- As QCTriggerBrowse's GetQcTaskLibByCategory, within the project's library.
DROP PROCEDURE IF EXISTS SP_Web_QualityCheckBrowse_GetQcBrowse_TaskLibByCategory //
CREATE PROCEDURE SP_Web_QualityCheckBrowse_GetQcBrowse_TaskLibByCategory(IN p_Category INT, IN p_Type INT, IN p_ProjectId INT)
BEGIN
  IF p_Type = 2 THEN
    SELECT l.Labour_No AS Lib_Labour_Task_Id, l.Labour_Name AS Lib_labTaskName FROM Labour_Lib l JOIN Project_Master p ON p.Lib_No = l.Lib_No
    WHERE p.Projno = p_ProjectId AND l.Lib_Child_No = 0 AND p_Category IN (l.LCat1, l.LCat2, l.LCat3) ORDER BY l.Labour_Name;
  ELSE
    SELECT l.Lib_Task_No AS Lib_Labour_Task_Id, l.Task_Name AS Lib_labTaskName FROM Task_Lib l JOIN Project_Master p ON p.Lib_No = l.Lib_No
    WHERE p.Projno = p_ProjectId AND l.Task_Type = 4 AND p_Category IN (l.Category_Code, l.Category_Code2) ORDER BY l.Task_Name;
  END IF;
END //

-- Quality checks by project, trigger type, library task/labour, QC list, spot list, task status (comma list of
-- Project_Task.Status; '' = all), stage (comma list of QC_Stage_Status; '' = all) and QC date. T0 the page
-- (0-based), T1 the total, T2 every row for the export; Doc_Count = the check's attachments (document type 50).
DROP PROCEDURE IF EXISTS SP_Web_QualityCheckBrowse_GetQCBrowse //
CREATE PROCEDURE SP_Web_QualityCheckBrowse_GetQCBrowse(IN p_ProjectId INT, IN p_QcTriggerType INT, IN p_LibLabourTask INT, IN p_QcList INT, IN p_SpotList INT,
  IN p_TaskStatus VARCHAR(100), IN p_QCStageStatus VARCHAR(100), IN p_FromDate DATETIME, IN p_ToDate DATETIME, IN p_PageIndex INT, IN p_PageSize INT)
BEGIN
  DECLARE v_Offset INT DEFAULT GREATEST(p_PageIndex, 0) * p_PageSize;
  DECLARE v_TaskStatus VARCHAR(100) DEFAULT REPLACE(IFNULL(p_TaskStatus, ''), ' ', '');
  DECLARE v_Stage VARCHAR(100) DEFAULT REPLACE(IFNULL(p_QCStageStatus, ''), ' ', '');
  DROP TEMPORARY TABLE IF EXISTS tmp_QCBrowse;
  CREATE TEMPORARY TABLE tmp_QCBrowse AS
  SELECT ROW_NUMBER() OVER (ORDER BY q.QC_Date DESC, q.QC_Id) AS ROW_NUM, q.QC_Id,
    IFNULL(IF(q.QC_Type_No = 2, ll.Labour_Name, tl.Task_Name), '') AS Lib_labTaskName,
    IFNULL(ql.QC_Name, q.QC_Name) AS QC_Name, IFNULL(s.Spot_Name, '') AS SpotItem, IFNULL(t.TaskNm, '') AS TaskNm, IFNULL(q.Created_By, '') AS User_Name,
    q.QC_Date, q.Check_Remark,
    CASE q.Check_QC_Status_Id WHEN 1 THEN 'OK' WHEN 2 THEN 'Not OK' ELSE 'Pending' END AS CheckStatus,
    IFNULL(q.Check_User_Name, '') AS Check_User_Name, q.Check_Status_Date, q.Approve_Remark,
    CASE q.Approve_QC_Status_Id WHEN 1 THEN 'Approved' WHEN 2 THEN 'Rejected' ELSE 'Pending' END AS ApproveStatus,
    IFNULL(q.Approve_User_Name, '') AS Approve_User_Name, q.Approve_Status_Date,
    (SELECT COUNT(*) FROM Document d WHERE d.Doc_Type_Id = 50 AND d.Doc_Ref_Id = q.QC_Id) AS Doc_Count
  FROM Quality_Check q
  LEFT JOIN QC_Trigger g ON g.QCT_Id = q.QCT_Id
  LEFT JOIN Project_Task t ON t.Task_No = q.QC_Type_RefNo
  LEFT JOIN Task_Lib tl ON q.QC_Type_No <> 2 AND tl.Lib_Task_No = q.QC_Type_Id
  LEFT JOIN Labour_Lib ll ON q.QC_Type_No = 2 AND ll.Labour_No = q.QC_Type_Id
  LEFT JOIN QC_Lib ql ON ql.QC_Lib_Id = q.QCItem_Id
  LEFT JOIN Spot_Item s ON s.Spot_Id = q.SpotItem_Id
  WHERE (IFNULL(p_ProjectId, 0) = 0 OR q.Project_Id = p_ProjectId) AND (IFNULL(p_QcTriggerType, 0) = 0 OR q.QC_Type_No = p_QcTriggerType)
    AND (IFNULL(p_LibLabourTask, 0) = 0 OR q.QC_Type_Id = p_LibLabourTask)
    AND (IFNULL(p_QcList, 0) = 0 OR g.QCList_Id = p_QcList) AND (IFNULL(p_SpotList, 0) = 0 OR g.SpotList_Id = p_SpotList)
    AND (v_TaskStatus IN ('', '0') OR FIND_IN_SET(t.Status, v_TaskStatus) > 0)
    AND (v_Stage = '' OR FIND_IN_SET(q.QC_Stage_Status, v_Stage) > 0)
    AND DATE(q.QC_Date) BETWEEN DATE(p_FromDate) AND DATE(p_ToDate);
  SELECT * FROM tmp_QCBrowse ORDER BY ROW_NUM LIMIT v_Offset, p_PageSize;
  SELECT COUNT(*) AS TotalRecords FROM tmp_QCBrowse;
  SELECT ROW_NUM, Lib_labTaskName, QC_Name, SpotItem, TaskNm, User_Name, QC_Date, Check_Remark, CheckStatus, Check_User_Name, Check_Status_Date,
    Approve_Remark, ApproveStatus, Approve_User_Name, Approve_Status_Date FROM tmp_QCBrowse ORDER BY ROW_NUM;
  DROP TEMPORARY TABLE tmp_QCBrowse;
END //

DELIMITER ;
