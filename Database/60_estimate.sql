-- Estimates: edit reasons and the edit history of task estimates (EditEstimate, ReEstimate, EstimateChangeBrowse),
-- estimate versions made by approval (TaskEstimateApproval, EstimateVersionBrowse_), task locks (TaskLock), task
-- status (TaskStatus) and dependencies (ProjectSchedule); the procedures behind EditEstimateDL, ReEstimateDL,
-- EstimateChangeBrowseDL, CategoryBudgetDL, TaskEstimateApprovalDL, TaskLockDL, QCDL.QCRemove and the project-task
-- members of TaskDL and ProjectDL they use.
-- Estimated cost of a task = sum of its material, labour and equipment Qty_Required * Rate.

CREATE TABLE IF NOT EXISTS Estimate_Reason (
  Reason_Id INT PRIMARY KEY,
  Reason_Name VARCHAR(100) NOT NULL
);

-- Item_Type 1 task, 2 material, 3 labour, 4 equipment; Action I added, U changed, D removed, R re-estimated.
CREATE TABLE IF NOT EXISTS Estimate_Edit (
  Edit_Id INT AUTO_INCREMENT PRIMARY KEY,
  Task_No INT NOT NULL,
  Item_Type INT NOT NULL,
  Item_No INT NOT NULL,
  Action CHAR(1) NOT NULL,
  Qty DECIMAL(18,4) NOT NULL DEFAULT 0,
  Rate DECIMAL(18,2) NOT NULL DEFAULT 0,
  Reason_Id INT NOT NULL DEFAULT 0,
  Remark VARCHAR(500) NULL,
  User_Name VARCHAR(100) NULL,
  Comp_Name VARCHAR(200) NULL,
  Edit_Date DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,
  KEY (Task_No)
);

-- A version (1, 2, ... per project) is taken when tasks' estimates are approved: the tasks and their items then.
CREATE TABLE IF NOT EXISTS Estimate_Version (
  Version_Id INT AUTO_INCREMENT PRIMARY KEY,
  Projno INT NOT NULL,
  Version_No INT NOT NULL,
  Version_Date DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,
  Created_By VARCHAR(100) NULL,
  UNIQUE KEY (Projno, Version_No)
);

CREATE TABLE IF NOT EXISTS Estimate_Version_Task (
  Version_Id INT NOT NULL,
  Task_No INT NOT NULL,
  Qty DECIMAL(18,4) NOT NULL DEFAULT 0,
  Estimated_Cost DECIMAL(18,2) NOT NULL DEFAULT 0,
  PRIMARY KEY (Version_Id, Task_No)
);

CREATE TABLE IF NOT EXISTS Estimate_Version_Item (
  Version_Id INT NOT NULL,
  Task_No INT NOT NULL,
  Item_Type INT NOT NULL,
  Item_No INT NOT NULL,
  Qty DECIMAL(18,4) NOT NULL DEFAULT 0,
  Rate DECIMAL(18,2) NOT NULL DEFAULT 0,
  PRIMARY KEY (Version_Id, Task_No, Item_Type, Item_No)
);

CREATE TABLE IF NOT EXISTS Task_Estimate_Approval (
  Task_No INT PRIMARY KEY,
  Approve_Status TINYINT NOT NULL DEFAULT 0,
  Version_Id INT NULL,
  Approved_By VARCHAR(100) NULL,
  Approved_On DATETIME NULL,
  File_Name VARCHAR(500) NULL,
  Token_Id INT NULL,
  Transaction_Id INT NULL,
  Estimate_App_Id INT NULL,
  Comp_Name VARCHAR(200) NULL
);

-- Lock levels L0..L6 of a task (0 = unlocked).
CREATE TABLE IF NOT EXISTS Task_Lock (
  Task_No INT PRIMARY KEY,
  L0 TINYINT NOT NULL DEFAULT 0, L1 TINYINT NOT NULL DEFAULT 0, L2 TINYINT NOT NULL DEFAULT 0, L3 TINYINT NOT NULL DEFAULT 0,
  L4 TINYINT NOT NULL DEFAULT 0, L5 TINYINT NOT NULL DEFAULT 0, L6 TINYINT NOT NULL DEFAULT 0
);

-- Task_No depends on Dependancy (a task of the same project).
CREATE TABLE IF NOT EXISTS Task_Dependency (
  Task_No INT NOT NULL,
  Dependancy INT NOT NULL,
  PRIMARY KEY (Task_No, Dependancy)
);

-- A task's QC requirement gets its own id: EditEstimate removes one by the number its tree node carries.
ALTER TABLE Project_Task_QC ADD COLUMN IF NOT EXISTS Task_QC_Id INT NOT NULL AUTO_INCREMENT UNIQUE KEY,
  ADD COLUMN IF NOT EXISTS Mandatory VARCHAR(1) NULL, ADD COLUMN IF NOT EXISTS Remark VARCHAR(500) NULL,
  ADD COLUMN IF NOT EXISTS Checked_On DATETIME NULL, ADD COLUMN IF NOT EXISTS Checked VARCHAR(1) NULL, ADD COLUMN IF NOT EXISTS Checked_By VARCHAR(100) NULL;

-- Requisitions of a task's material (with the purchase order line that orders it) and work orders of a task's labour:
-- the purchase side writes them, no page of this module does.
CREATE TABLE IF NOT EXISTS Purchase_Order (
  PO_No INT PRIMARY KEY,
  Supp_Name VARCHAR(200) NULL,
  PO_Status VARCHAR(50) NULL
);

CREATE TABLE IF NOT EXISTS Material_Requisition (
  Requisition_Id INT AUTO_INCREMENT PRIMARY KEY,
  Requisition_Date DATETIME NULL,
  Task_No INT NOT NULL,
  Material_No INT NOT NULL,
  Qty DECIMAL(18,4) NOT NULL DEFAULT 0,
  PO_No INT NULL,
  Podetail_Id INT NULL,
  KEY (Task_No, Material_No)
);

CREATE TABLE IF NOT EXISTS Work_Order (
  WO_No INT PRIMARY KEY,
  WO_SrNo INT NOT NULL,
  Contractor_Name VARCHAR(200) NULL,
  Status VARCHAR(50) NULL
);

CREATE TABLE IF NOT EXISTS Work_Order_Detail (
  WODetail_Id INT AUTO_INCREMENT PRIMARY KEY,
  WO_No INT NOT NULL,
  Task_No INT NOT NULL,
  Labour_No INT NOT NULL,
  WODetail_Date DATETIME NOT NULL,
  Qty DECIMAL(18,4) NOT NULL DEFAULT 0,
  Conversion_Factor DECIMAL(18,4) NOT NULL DEFAULT 1,
  KEY (Task_No, Labour_No)
);

INSERT IGNORE INTO Estimate_Reason (Reason_Id, Reason_Name) VALUES
  (1, 'Initial estimate'), (2, 'Estimate revised'), (3, 'Design change'), (4, 'Site condition'), (5, 'Re-estimate cost'), (6, 'Re-estimate quantity');

DELIMITER //

-- ---------------------------------------------------------------- the project tree's requirement lists (TaskDL)

DROP PROCEDURE IF EXISTS SP_Web_Task_GetMaterialRequirementForTaskAndLibrary //
CREATE PROCEDURE SP_Web_Task_GetMaterialRequirementForTaskAndLibrary(IN p_TaskNo INT, IN p_LibNo INT)
BEGIN
  SELECT r.Material_No AS material_no, m.Material_Name AS Material_name, r.Qty_Required AS qty_required, IFNULL(u.Unit_Name, '') AS unit_name
  FROM Project_Task_Material r JOIN Material_Library m ON m.Material_No = r.Material_No LEFT JOIN Unit_Master u ON u.Unit_No = m.Unit_Technical
  WHERE r.Task_No = p_TaskNo ORDER BY m.Material_Name;
END //

DROP PROCEDURE IF EXISTS SP_Web_Task_GetLabourRequirementForTaskAndLibrary //
CREATE PROCEDURE SP_Web_Task_GetLabourRequirementForTaskAndLibrary(IN p_TaskNo INT, IN p_LibNo INT)
BEGIN
  SELECT r.Labour_No AS Labour_no, l.Labour_Name AS Labour_name, r.Qty_Required AS qty_required, IFNULL(u.Unit_Name, '') AS unit_name
  FROM Project_Task_Labour r JOIN Labour_Lib l ON l.Labour_No = r.Labour_No LEFT JOIN Unit_Lib u ON u.Unit_No = l.Unit_No
  WHERE r.Task_No = p_TaskNo ORDER BY l.Labour_Name;
END //

DROP PROCEDURE IF EXISTS SP_Web_Task_GetEquipmentRequirementForTaskAndLibrary //
CREATE PROCEDURE SP_Web_Task_GetEquipmentRequirementForTaskAndLibrary(IN p_TaskNo INT, IN p_LibNo INT)
BEGIN
  SELECT r.Equip_No AS Equip_no, e.Equip_Name AS Equip_name, r.Qty_Required AS qty_required, IFNULL(u.Unit_Name, '') AS unit_name
  FROM Project_Task_Equipment r JOIN Equipment_Lib e ON e.Equip_No = r.Equip_No LEFT JOIN Unit_Lib u ON u.Unit_No = e.Unit_No
  WHERE r.Task_No = p_TaskNo ORDER BY e.Equip_Name;
END //

-- QC_Lib_Id is the task's requirement id (Task_QC_Id), which QCRemove takes.
DROP PROCEDURE IF EXISTS SP_Web_Task_GetQCRequirementForTask //
CREATE PROCEDURE SP_Web_Task_GetQCRequirementForTask(IN p_TaskNo INT)
BEGIN
  SELECT q.QC_Name AS QC_name, r.Task_QC_Id AS QC_Lib_Id
  FROM Project_Task_QC r JOIN QC_Lib q ON q.QC_Lib_Id = r.QC_Lib_Id WHERE r.Task_No = p_TaskNo ORDER BY q.QC_Name;
END //

DROP PROCEDURE IF EXISTS SP_Web_Task_GetRequisitionsForTaskAndMaterial //
CREATE PROCEDURE SP_Web_Task_GetRequisitionsForTaskAndMaterial(IN p_TaskNo INT, IN p_MaterialNo INT)
BEGIN
  SELECT r.Requisition_Id AS Requisition_id, r.Requisition_Date, r.Qty, r.PO_No AS po_no, IFNULL(o.Supp_Name, '') AS SuppNm,
    IFNULL(o.PO_Status, '') AS PO_Status, r.Podetail_Id
  FROM Material_Requisition r LEFT JOIN Purchase_Order o ON o.PO_No = r.PO_No
  WHERE r.Task_No = p_TaskNo AND r.Material_No = p_MaterialNo ORDER BY r.Requisition_Id;
END //

DROP PROCEDURE IF EXISTS SP_Web_Task_GetWorkOrdersForTaskAndLabour //
CREATE PROCEDURE SP_Web_Task_GetWorkOrdersForTaskAndLabour(IN p_TaskNo INT, IN p_LabourNo INT)
BEGIN
  SELECT w.WO_No AS WO_NO, w.WO_SrNo, IFNULL(w.Contractor_Name, '') AS ContNm, d.WODetail_Date, d.Qty, IFNULL(w.Status, '') AS Status, d.Conversion_Factor
  FROM Work_Order_Detail d JOIN Work_Order w ON w.WO_No = d.WO_No
  WHERE d.Task_No = p_TaskNo AND d.Labour_No = p_LabourNo ORDER BY d.WODetail_Date, w.WO_No;
END //

DROP PROCEDURE IF EXISTS SP_Web_Task_GetDependencies //
CREATE PROCEDURE SP_Web_Task_GetDependencies(IN p_TaskNo INT)
BEGIN
  SELECT d.Dependancy, t.TaskNm AS tasknm FROM Task_Dependency d JOIN Project_Task t ON t.Task_No = d.Dependancy
  WHERE d.Task_No = p_TaskNo ORDER BY t.Tree_Id;
END //

-- ---------------------------------------------------------------- task status (TaskStatus)

DROP PROCEDURE IF EXISTS SP_Web_Task_GetTaskDetails //
CREATE PROCEDURE SP_Web_Task_GetTaskDetails(IN p_TaskNo INT)
BEGIN
  SELECT Task_No, TaskNm, Tree_Id, Status, Start_Date, Finish_Date, ActualStart_Date, Completion_Date AS Completion_date
  FROM Project_Task WHERE Task_No = p_TaskNo;
END //

-- Status 1-3 set the planned start, 4 (started) the actual start, 5 (completed) the completion date.
DROP PROCEDURE IF EXISTS SP_Web_Task_UpdateTaskStatus //
CREATE PROCEDURE SP_Web_Task_UpdateTaskStatus(IN p_TaskNo INT, IN p_NewTaskStatus INT, IN p_Date DATETIME, IN p_UserName VARCHAR(100))
BEGIN
  UPDATE Project_Task SET Status = p_NewTaskStatus,
    Start_Date = IF(p_NewTaskStatus <= 3, p_Date, Start_Date),
    ActualStart_Date = IF(p_NewTaskStatus = 4, p_Date, ActualStart_Date),
    Completion_Date = IF(p_NewTaskStatus = 5, p_Date, Completion_Date)
  WHERE Task_No = p_TaskNo AND Task_Type = 4;
  SELECT ROW_COUNT() AS Result;
END //

-- Paged (p_PageIndex 0-based): T0 the project's tasks by planned start / finish, T1 the count.
DROP PROCEDURE IF EXISTS SP_Web_Task_GetStartDateWiseTasks //
CREATE PROCEDURE SP_Web_Task_GetStartDateWiseTasks(IN p_ProjectNo INT, IN p_PageIndex INT, IN p_PageSize INT)
BEGIN
  DECLARE v_Offset INT DEFAULT GREATEST(p_PageIndex, 0) * p_PageSize;
  SELECT Task_No, TaskNm, Tree_Id, Status, DATE_FORMAT(Start_Date, '%d/%m/%Y') AS Start_Date, DATE_FORMAT(Finish_Date, '%d/%m/%Y') AS Finish_Date
  FROM Project_Task WHERE Projno = p_ProjectNo AND Task_Type = 4 ORDER BY Project_Task.Start_Date IS NULL, Project_Task.Start_Date, Tree_Id LIMIT v_Offset, p_PageSize;
  SELECT COUNT(*) AS TotalRecords FROM Project_Task WHERE Projno = p_ProjectNo AND Task_Type = 4;
END //

DROP PROCEDURE IF EXISTS SP_Web_Task_GetFinishDateWiseTasks //
CREATE PROCEDURE SP_Web_Task_GetFinishDateWiseTasks(IN p_ProjectNo INT, IN p_PageIndex INT, IN p_PageSize INT)
BEGIN
  DECLARE v_Offset INT DEFAULT GREATEST(p_PageIndex, 0) * p_PageSize;
  SELECT Task_No, TaskNm, Tree_Id, Status, DATE_FORMAT(Start_Date, '%d/%m/%Y') AS Start_Date, DATE_FORMAT(Finish_Date, '%d/%m/%Y') AS Finish_Date
  FROM Project_Task WHERE Projno = p_ProjectNo AND Task_Type = 4 ORDER BY Project_Task.Finish_Date IS NULL, Project_Task.Finish_Date, Tree_Id LIMIT v_Offset, p_PageSize;
  SELECT COUNT(*) AS TotalRecords FROM Project_Task WHERE Projno = p_ProjectNo AND Task_Type = 4;
END //

-- ---------------------------------------------------------------- edit estimate (EditEstimate)

DROP PROCEDURE IF EXISTS SP_Web_EditEstimate_GetReason //
CREATE PROCEDURE SP_Web_EditEstimate_GetReason()
BEGIN
  SELECT Reason_Id, Reason_Name FROM Estimate_Reason ORDER BY Reason_Id;
END //

DROP PROCEDURE IF EXISTS SP_Web_EditEstimate_GetVersion //
CREATE PROCEDURE SP_Web_EditEstimate_GetVersion(IN p_ProjNo INT)
BEGIN
  SELECT CAST(Version_No AS CHAR) AS Version_No, DATE_FORMAT(Version_Date, '%d/%m/%Y') AS Version_Date FROM Estimate_Version
  WHERE p_ProjNo = 0 OR Projno = p_ProjNo ORDER BY Projno, Version_No;
END //

DROP PROCEDURE IF EXISTS SP_Web_EditEstimate_GetMaterialRequirement //
CREATE PROCEDURE SP_Web_EditEstimate_GetMaterialRequirement(IN p_MaterialNo INT, IN p_TaskNo INT)
BEGIN
  SELECT Qty_Required, Rate AS Price_expected FROM Project_Task_Material WHERE Material_No = p_MaterialNo AND Task_No = p_TaskNo;
END //

DROP PROCEDURE IF EXISTS SP_Web_EditEstimate_GetLabourRequirement //
CREATE PROCEDURE SP_Web_EditEstimate_GetLabourRequirement(IN p_LabourNo INT, IN p_TaskNo INT)
BEGIN
  SELECT Qty_Required, Rate AS Price_expected FROM Project_Task_Labour WHERE Labour_No = p_LabourNo AND Task_No = p_TaskNo;
END //

DROP PROCEDURE IF EXISTS SP_Web_EditEstimate_GetEquipmentRequirement //
CREATE PROCEDURE SP_Web_EditEstimate_GetEquipmentRequirement(IN p_EquipNo INT, IN p_TaskNo INT)
BEGIN
  SELECT Qty_Required, Rate AS Price_expected FROM Project_Task_Equipment WHERE Equip_No = p_EquipNo AND Task_No = p_TaskNo;
END //

-- One history row for an item of a task (its quantity and rate as they are now, or as they were when removed).
DROP PROCEDURE IF EXISTS SP_Web_EditEstimate_Log //
CREATE PROCEDURE SP_Web_EditEstimate_Log(IN p_TaskNo INT, IN p_ItemType INT, IN p_ItemNo INT, IN p_Action CHAR(1), IN p_Qty DECIMAL(18,4),
  IN p_Rate DECIMAL(18,2), IN p_ReasonId INT, IN p_Remark VARCHAR(500), IN p_UserName VARCHAR(100), IN p_CompName VARCHAR(200))
BEGIN
  INSERT INTO Estimate_Edit (Task_No, Item_Type, Item_No, Action, Qty, Rate, Reason_Id, Remark, User_Name, Comp_Name)
  VALUES (p_TaskNo, p_ItemType, p_ItemNo, p_Action, IFNULL(p_Qty, 0), IFNULL(p_Rate, 0), IFNULL(p_ReasonId, 0), p_Remark, p_UserName, p_CompName);
END //

DROP PROCEDURE IF EXISTS SP_Web_EditEstimate_MaterialInsert //
CREATE PROCEDURE SP_Web_EditEstimate_MaterialInsert(IN p_MaterialNo INT, IN p_TaskNo INT, IN p_Qty DECIMAL(18,4), IN p_ProjNo INT, IN p_ReasonId INT,
  IN p_Remark VARCHAR(500), IN p_UserName VARCHAR(100), IN p_CompName VARCHAR(200))
BEGIN
  DECLARE v_Rate DECIMAL(18,2) DEFAULT (SELECT Price FROM Material_Library WHERE Material_No = p_MaterialNo);
  IF EXISTS (SELECT 1 FROM Project_Task_Material WHERE Task_No = p_TaskNo AND Material_No = p_MaterialNo) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'Material already exists in the task';
  END IF;
  INSERT INTO Project_Task_Material (Task_No, Material_No, Qty_Required, Rate) VALUES (p_TaskNo, p_MaterialNo, p_Qty, IFNULL(v_Rate, 0));
  CALL SP_Web_EditEstimate_Log(p_TaskNo, 2, p_MaterialNo, 'I', p_Qty, v_Rate, p_ReasonId, p_Remark, p_UserName, p_CompName);
  SELECT 1 AS Result;
END //

DROP PROCEDURE IF EXISTS SP_Web_EditEstimate_LabourInsert //
CREATE PROCEDURE SP_Web_EditEstimate_LabourInsert(IN p_LabourNo INT, IN p_TaskNo INT, IN p_Qty DECIMAL(18,4), IN p_ProjNo INT, IN p_ReasonId INT,
  IN p_Remark VARCHAR(500), IN p_UserName VARCHAR(100), IN p_CompName VARCHAR(200))
BEGIN
  DECLARE v_Rate DECIMAL(18,2) DEFAULT (SELECT Labour_Rate FROM Labour_Lib WHERE Labour_No = p_LabourNo);
  IF EXISTS (SELECT 1 FROM Project_Task_Labour WHERE Task_No = p_TaskNo AND Labour_No = p_LabourNo) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'Labour already exists in the task';
  END IF;
  INSERT INTO Project_Task_Labour (Task_No, Labour_No, Qty_Required, Rate) VALUES (p_TaskNo, p_LabourNo, p_Qty, IFNULL(v_Rate, 0));
  CALL SP_Web_EditEstimate_Log(p_TaskNo, 3, p_LabourNo, 'I', p_Qty, v_Rate, p_ReasonId, p_Remark, p_UserName, p_CompName);
  SELECT 1 AS Result;
END //

DROP PROCEDURE IF EXISTS SP_Web_EditEstimate_EquipmentInsert //
CREATE PROCEDURE SP_Web_EditEstimate_EquipmentInsert(IN p_EquipNo INT, IN p_TaskNo INT, IN p_Qty DECIMAL(18,4), IN p_ProjNo INT, IN p_ReasonId INT,
  IN p_Remark VARCHAR(500), IN p_UserName VARCHAR(100), IN p_CompName VARCHAR(200))
BEGIN
  DECLARE v_Rate DECIMAL(18,2) DEFAULT (SELECT Hired_Cost FROM Equipment_Lib WHERE Equip_No = p_EquipNo);
  IF EXISTS (SELECT 1 FROM Project_Task_Equipment WHERE Task_No = p_TaskNo AND Equip_No = p_EquipNo) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'Equipment already exists in the task';
  END IF;
  INSERT INTO Project_Task_Equipment (Task_No, Equip_No, Qty_Required, Rate) VALUES (p_TaskNo, p_EquipNo, p_Qty, IFNULL(v_Rate, 0));
  CALL SP_Web_EditEstimate_Log(p_TaskNo, 4, p_EquipNo, 'I', p_Qty, v_Rate, p_ReasonId, p_Remark, p_UserName, p_CompName);
  SELECT 1 AS Result;
END //

DROP PROCEDURE IF EXISTS SP_Web_EditEstimate_QCInsert //
CREATE PROCEDURE SP_Web_EditEstimate_QCInsert(IN p_TaskNo INT, IN p_QCNo INT, IN p_Mandatory VARCHAR(1), IN p_Remark VARCHAR(500), IN p_CheckedOn DATETIME,
  IN p_Checked VARCHAR(1), IN p_CheckedBy VARCHAR(100))
BEGIN
  IF EXISTS (SELECT 1 FROM Project_Task_QC WHERE Task_No = p_TaskNo AND QC_Lib_Id = p_QCNo) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'Quality check already exists in the task';
  END IF;
  INSERT INTO Project_Task_QC (Task_No, QC_Lib_Id, Mandatory, Remark, Checked_On, Checked, Checked_By)
  VALUES (p_TaskNo, p_QCNo, p_Mandatory, p_Remark, p_CheckedOn, p_Checked, p_CheckedBy);
  SELECT 1 AS Result;
END //

DROP PROCEDURE IF EXISTS SP_Web_QC_QCRemove //
CREATE PROCEDURE SP_Web_QC_QCRemove(IN p_QCId INT, IN p_UserName VARCHAR(100))
BEGIN
  DELETE FROM Project_Task_QC WHERE Task_QC_Id = p_QCId;
  SELECT ROW_COUNT() AS Result;
END //

DROP PROCEDURE IF EXISTS SP_Web_EditEstimate_MaterialUpdate //
CREATE PROCEDURE SP_Web_EditEstimate_MaterialUpdate(IN p_MaterialNo INT, IN p_TaskNo INT, IN p_Qty DECIMAL(18,4), IN p_ReasonId INT,
  IN p_Remark VARCHAR(500), IN p_UserName VARCHAR(100), IN p_CompName VARCHAR(200))
BEGIN
  DECLARE v_Rows INT;
  UPDATE Project_Task_Material SET Qty_Required = p_Qty WHERE Task_No = p_TaskNo AND Material_No = p_MaterialNo;
  SET v_Rows = ROW_COUNT();
  CALL SP_Web_EditEstimate_Log(p_TaskNo, 2, p_MaterialNo, 'U', p_Qty, (SELECT Rate FROM Project_Task_Material WHERE Task_No = p_TaskNo AND Material_No = p_MaterialNo),
    p_ReasonId, p_Remark, p_UserName, p_CompName);
  SELECT v_Rows AS Result;
END //

DROP PROCEDURE IF EXISTS SP_Web_EditEstimate_LabourUpdate //
CREATE PROCEDURE SP_Web_EditEstimate_LabourUpdate(IN p_LabourNo INT, IN p_TaskNo INT, IN p_Qty DECIMAL(18,4), IN p_ReasonId INT,
  IN p_Remark VARCHAR(500), IN p_UserName VARCHAR(100), IN p_CompName VARCHAR(200))
BEGIN
  DECLARE v_Rows INT;
  UPDATE Project_Task_Labour SET Qty_Required = p_Qty WHERE Task_No = p_TaskNo AND Labour_No = p_LabourNo;
  SET v_Rows = ROW_COUNT();
  CALL SP_Web_EditEstimate_Log(p_TaskNo, 3, p_LabourNo, 'U', p_Qty, (SELECT Rate FROM Project_Task_Labour WHERE Task_No = p_TaskNo AND Labour_No = p_LabourNo),
    p_ReasonId, p_Remark, p_UserName, p_CompName);
  SELECT v_Rows AS Result;
END //

DROP PROCEDURE IF EXISTS SP_Web_EditEstimate_EquipmentUpdate //
CREATE PROCEDURE SP_Web_EditEstimate_EquipmentUpdate(IN p_EquipNo INT, IN p_TaskNo INT, IN p_Qty DECIMAL(18,4), IN p_ReasonId INT,
  IN p_Remark VARCHAR(500), IN p_UserName VARCHAR(100), IN p_CompName VARCHAR(200))
BEGIN
  DECLARE v_Rows INT;
  UPDATE Project_Task_Equipment SET Qty_Required = p_Qty WHERE Task_No = p_TaskNo AND Equip_No = p_EquipNo;
  SET v_Rows = ROW_COUNT();
  CALL SP_Web_EditEstimate_Log(p_TaskNo, 4, p_EquipNo, 'U', p_Qty, (SELECT Rate FROM Project_Task_Equipment WHERE Task_No = p_TaskNo AND Equip_No = p_EquipNo),
    p_ReasonId, p_Remark, p_UserName, p_CompName);
  SELECT v_Rows AS Result;
END //

DROP PROCEDURE IF EXISTS SP_Web_EditEstimate_MaterialDelete //
CREATE PROCEDURE SP_Web_EditEstimate_MaterialDelete(IN p_MaterialNo INT, IN p_TaskNo INT, IN p_ReasonId INT, IN p_Remark VARCHAR(500),
  IN p_UserName VARCHAR(100), IN p_CompName VARCHAR(200))
BEGIN
  CALL SP_Web_EditEstimate_Log(p_TaskNo, 2, p_MaterialNo, 'D', 0, (SELECT Rate FROM Project_Task_Material WHERE Task_No = p_TaskNo AND Material_No = p_MaterialNo),
    p_ReasonId, p_Remark, p_UserName, p_CompName);
  DELETE FROM Project_Task_Material WHERE Task_No = p_TaskNo AND Material_No = p_MaterialNo;
  SELECT ROW_COUNT() AS Result;
END //

DROP PROCEDURE IF EXISTS SP_Web_EditEstimate_LabourDelete //
CREATE PROCEDURE SP_Web_EditEstimate_LabourDelete(IN p_LabourNo INT, IN p_TaskNo INT, IN p_ReasonId INT, IN p_Remark VARCHAR(500),
  IN p_UserName VARCHAR(100), IN p_CompName VARCHAR(200))
BEGIN
  CALL SP_Web_EditEstimate_Log(p_TaskNo, 3, p_LabourNo, 'D', 0, (SELECT Rate FROM Project_Task_Labour WHERE Task_No = p_TaskNo AND Labour_No = p_LabourNo),
    p_ReasonId, p_Remark, p_UserName, p_CompName);
  DELETE FROM Project_Task_Labour WHERE Task_No = p_TaskNo AND Labour_No = p_LabourNo;
  SELECT ROW_COUNT() AS Result;
END //

DROP PROCEDURE IF EXISTS SP_Web_EditEstimate_EquipmentDelete //
CREATE PROCEDURE SP_Web_EditEstimate_EquipmentDelete(IN p_EquipNo INT, IN p_TaskNo INT, IN p_ReasonId INT, IN p_Remark VARCHAR(500),
  IN p_UserName VARCHAR(100), IN p_CompName VARCHAR(200))
BEGIN
  CALL SP_Web_EditEstimate_Log(p_TaskNo, 4, p_EquipNo, 'D', 0, (SELECT Rate FROM Project_Task_Equipment WHERE Task_No = p_TaskNo AND Equip_No = p_EquipNo),
    p_ReasonId, p_Remark, p_UserName, p_CompName);
  DELETE FROM Project_Task_Equipment WHERE Task_No = p_TaskNo AND Equip_No = p_EquipNo;
  SELECT ROW_COUNT() AS Result;
END //

-- ---------------------------------------------------------------- re-estimate (ReEstimate)

DROP PROCEDURE IF EXISTS SP_Web_ReEstimate_GetMaterialLibListForReEstimate //
CREATE PROCEDURE SP_Web_ReEstimate_GetMaterialLibListForReEstimate(IN p_LibNo INT)
BEGIN
  SELECT Material_No AS ItemNo, Material_Name AS ItemName FROM Material_Library WHERE Lib_No = p_LibNo AND Lib_childpresent = 0 ORDER BY Material_Name;
END //

DROP PROCEDURE IF EXISTS SP_Web_ReEstimate_GetLabourLibListForReEstimate //
CREATE PROCEDURE SP_Web_ReEstimate_GetLabourLibListForReEstimate(IN p_LibNo INT)
BEGIN
  SELECT Labour_No AS ItemNo, Labour_Name AS ItemName FROM Labour_Lib WHERE Lib_No = p_LibNo AND Lib_Child_No = 0 ORDER BY Labour_Name;
END //

DROP PROCEDURE IF EXISTS SP_Web_ReEstimate_GetEquipmentLibListForReEstimate //
CREATE PROCEDURE SP_Web_ReEstimate_GetEquipmentLibListForReEstimate(IN p_LibNo INT)
BEGIN
  SELECT Equip_No AS ItemNo, Equip_Name AS ItemName FROM Equipment_Lib WHERE Lib_No = p_LibNo AND Lib_Child_No = 0 ORDER BY Equip_Name;
END //

DROP PROCEDURE IF EXISTS SP_Web_ReEstimate_GetTaskLibraryList //
CREATE PROCEDURE SP_Web_ReEstimate_GetTaskLibraryList(IN p_ProjNo INT)
BEGIN
  SELECT DISTINCT l.Task_Name, l.Lib_Task_No FROM Project_Task t JOIN Task_Lib l ON l.Lib_Task_No = t.Lib_Task_No
  WHERE t.Projno = p_ProjNo ORDER BY l.Task_Name;
END //

-- 1 when the project has material rates of its own (Purchase_Control, kept by PurchaseControl.aspx), else 0.
DROP PROCEDURE IF EXISTS SP_Web_ReEstimate_GetProjectWiseRate //
CREATE PROCEDURE SP_Web_ReEstimate_GetProjectWiseRate(IN p_ProjNo INT)
BEGIN
  SELECT IF(EXISTS (SELECT 1 FROM Purchase_Control WHERE Projno = p_ProjNo), 1, 0) AS Project_Wise_Rate;
END //

-- Rows = the user may re-estimate started and completed tasks (process 14, action 80).
DROP PROCEDURE IF EXISTS SP_Web_ReEstimate_GetUserRightsReEstimateStartedTasks //
CREATE PROCEDURE SP_Web_ReEstimate_GetUserRightsReEstimateStartedTasks(IN p_UserName VARCHAR(100), IN p_UserId VARCHAR(36))
BEGIN
  SELECT p.Has_Right FROM Role_Process_Right p JOIN User_Master u ON u.Role_Id = p.Role_Id
  WHERE u.User_Id = p_UserId AND p.Process_Id = 14 AND p.Action_Id = 80 AND p.Ref_Id = 0 AND p.Has_Right = 1;
END //

-- The leaf tasks re-estimated: under tree id p_TreeId ("<ProjNo>." = the project), of library task p_LibTaskNo (0 = any),
-- not yet started unless p_All = 1.
DROP PROCEDURE IF EXISTS SP_Web_ReEstimate_Scope //
CREATE PROCEDURE SP_Web_ReEstimate_Scope(IN p_TreeId VARCHAR(200), IN p_LibTaskNo INT, IN p_All INT)
BEGIN
  DROP TEMPORARY TABLE IF EXISTS tmp_ReEstTask;
  CREATE TEMPORARY TABLE tmp_ReEstTask (Task_No INT PRIMARY KEY, Lib_Task_No INT, VolOfWork DECIMAL(18,4));
  INSERT INTO tmp_ReEstTask SELECT Task_No, Lib_Task_No, VolOfWork FROM Project_Task
  WHERE Tree_Id LIKE CONCAT(p_TreeId, '%') AND Task_Type = 4 AND (IFNULL(p_LibTaskNo, 0) = 0 OR Lib_Task_No = p_LibTaskNo)
    AND (p_All = 1 OR Status < 4);
END //

-- Quantity = task volume * the library task's quantity per unit volume; p_AddMissing 'Y' adds the library task's items the
-- task lacks, p_RemoveExtra 'Y' removes items the library task does not have. p_ItemNo 0 = every item of the kind.
DROP PROCEDURE IF EXISTS SP_Web_ReEstimate_ReEstimateMaterialQty //
CREATE PROCEDURE SP_Web_ReEstimate_ReEstimateMaterialQty(IN p_TreeId VARCHAR(200), IN p_MaterialNo INT, IN p_AddMissing VARCHAR(1), IN p_RemoveExtra VARCHAR(1),
  IN p_ReasonId INT, IN p_Remark VARCHAR(500), IN p_UserName VARCHAR(100), IN p_CompName VARCHAR(200), IN p_LibTaskNo INT, IN p_TypeNo INT)
BEGIN
  CALL SP_Web_ReEstimate_Scope(p_TreeId, p_LibTaskNo, p_TypeNo);
  UPDATE Project_Task_Material r JOIN tmp_ReEstTask t ON t.Task_No = r.Task_No
    JOIN Task_Lib_Material l ON l.Lib_Task_No = t.Lib_Task_No AND l.Material_No = r.Material_No
  SET r.Qty_Required = t.VolOfWork * l.Qty_For_Unit_Volume WHERE p_MaterialNo = 0 OR r.Material_No = p_MaterialNo;
  IF p_AddMissing = 'Y' THEN
    INSERT INTO Project_Task_Material (Task_No, Material_No, Qty_Required, Rate)
    SELECT t.Task_No, l.Material_No, t.VolOfWork * l.Qty_For_Unit_Volume, m.Price FROM tmp_ReEstTask t
      JOIN Task_Lib_Material l ON l.Lib_Task_No = t.Lib_Task_No JOIN Material_Library m ON m.Material_No = l.Material_No
    WHERE (p_MaterialNo = 0 OR l.Material_No = p_MaterialNo)
      AND NOT EXISTS (SELECT 1 FROM Project_Task_Material x WHERE x.Task_No = t.Task_No AND x.Material_No = l.Material_No);
  END IF;
  IF p_RemoveExtra = 'Y' THEN
    DELETE r FROM Project_Task_Material r JOIN tmp_ReEstTask t ON t.Task_No = r.Task_No
    WHERE t.Lib_Task_No > 0 AND (p_MaterialNo = 0 OR r.Material_No = p_MaterialNo)
      AND NOT EXISTS (SELECT 1 FROM Task_Lib_Material l WHERE l.Lib_Task_No = t.Lib_Task_No AND l.Material_No = r.Material_No);
  END IF;
  INSERT INTO Estimate_Edit (Task_No, Item_Type, Item_No, Action, Qty, Rate, Reason_Id, Remark, User_Name, Comp_Name)
  SELECT r.Task_No, 2, r.Material_No, 'R', r.Qty_Required, r.Rate, p_ReasonId, p_Remark, p_UserName, p_CompName
  FROM Project_Task_Material r JOIN tmp_ReEstTask t ON t.Task_No = r.Task_No WHERE p_MaterialNo = 0 OR r.Material_No = p_MaterialNo;
  SELECT ROW_COUNT() AS Result;
END //

DROP PROCEDURE IF EXISTS SP_Web_ReEstimate_ReEstimateLabourQty //
CREATE PROCEDURE SP_Web_ReEstimate_ReEstimateLabourQty(IN p_TreeId VARCHAR(200), IN p_LabourNo INT, IN p_AddMissing VARCHAR(1), IN p_RemoveExtra VARCHAR(1),
  IN p_ReasonId INT, IN p_Remark VARCHAR(500), IN p_UserName VARCHAR(100), IN p_CompName VARCHAR(200), IN p_LibTaskNo INT, IN p_TypeNo INT)
BEGIN
  CALL SP_Web_ReEstimate_Scope(p_TreeId, p_LibTaskNo, p_TypeNo);
  UPDATE Project_Task_Labour r JOIN tmp_ReEstTask t ON t.Task_No = r.Task_No
    JOIN Task_Lib_Labour l ON l.Lib_Task_No = t.Lib_Task_No AND l.Labour_No = r.Labour_No
  SET r.Qty_Required = t.VolOfWork * l.Qty_For_Unit_Volume WHERE p_LabourNo = 0 OR r.Labour_No = p_LabourNo;
  IF p_AddMissing = 'Y' THEN
    INSERT INTO Project_Task_Labour (Task_No, Labour_No, Qty_Required, Rate)
    SELECT t.Task_No, l.Labour_No, t.VolOfWork * l.Qty_For_Unit_Volume, b.Labour_Rate FROM tmp_ReEstTask t
      JOIN Task_Lib_Labour l ON l.Lib_Task_No = t.Lib_Task_No JOIN Labour_Lib b ON b.Labour_No = l.Labour_No
    WHERE (p_LabourNo = 0 OR l.Labour_No = p_LabourNo)
      AND NOT EXISTS (SELECT 1 FROM Project_Task_Labour x WHERE x.Task_No = t.Task_No AND x.Labour_No = l.Labour_No);
  END IF;
  IF p_RemoveExtra = 'Y' THEN
    DELETE r FROM Project_Task_Labour r JOIN tmp_ReEstTask t ON t.Task_No = r.Task_No
    WHERE t.Lib_Task_No > 0 AND (p_LabourNo = 0 OR r.Labour_No = p_LabourNo)
      AND NOT EXISTS (SELECT 1 FROM Task_Lib_Labour l WHERE l.Lib_Task_No = t.Lib_Task_No AND l.Labour_No = r.Labour_No);
  END IF;
  INSERT INTO Estimate_Edit (Task_No, Item_Type, Item_No, Action, Qty, Rate, Reason_Id, Remark, User_Name, Comp_Name)
  SELECT r.Task_No, 3, r.Labour_No, 'R', r.Qty_Required, r.Rate, p_ReasonId, p_Remark, p_UserName, p_CompName
  FROM Project_Task_Labour r JOIN tmp_ReEstTask t ON t.Task_No = r.Task_No WHERE p_LabourNo = 0 OR r.Labour_No = p_LabourNo;
  SELECT ROW_COUNT() AS Result;
END //

DROP PROCEDURE IF EXISTS SP_Web_ReEstimate_ReEstimateEquipmentQty //
CREATE PROCEDURE SP_Web_ReEstimate_ReEstimateEquipmentQty(IN p_TreeId VARCHAR(200), IN p_EquipmentNo INT, IN p_AddMissing VARCHAR(1), IN p_RemoveExtra VARCHAR(1),
  IN p_ReasonId INT, IN p_Remark VARCHAR(500), IN p_UserName VARCHAR(100), IN p_CompName VARCHAR(200), IN p_LibTaskNo INT, IN p_TypeNo INT)
BEGIN
  CALL SP_Web_ReEstimate_Scope(p_TreeId, p_LibTaskNo, p_TypeNo);
  UPDATE Project_Task_Equipment r JOIN tmp_ReEstTask t ON t.Task_No = r.Task_No
    JOIN Task_Lib_Equipment l ON l.Lib_Task_No = t.Lib_Task_No AND l.Equip_No = r.Equip_No
  SET r.Qty_Required = t.VolOfWork * l.Qty_For_Unit_Volume WHERE p_EquipmentNo = 0 OR r.Equip_No = p_EquipmentNo;
  IF p_AddMissing = 'Y' THEN
    INSERT INTO Project_Task_Equipment (Task_No, Equip_No, Qty_Required, Rate)
    SELECT t.Task_No, l.Equip_No, t.VolOfWork * l.Qty_For_Unit_Volume, e.Hired_Cost FROM tmp_ReEstTask t
      JOIN Task_Lib_Equipment l ON l.Lib_Task_No = t.Lib_Task_No JOIN Equipment_Lib e ON e.Equip_No = l.Equip_No
    WHERE (p_EquipmentNo = 0 OR l.Equip_No = p_EquipmentNo)
      AND NOT EXISTS (SELECT 1 FROM Project_Task_Equipment x WHERE x.Task_No = t.Task_No AND x.Equip_No = l.Equip_No);
  END IF;
  IF p_RemoveExtra = 'Y' THEN
    DELETE r FROM Project_Task_Equipment r JOIN tmp_ReEstTask t ON t.Task_No = r.Task_No
    WHERE t.Lib_Task_No > 0 AND (p_EquipmentNo = 0 OR r.Equip_No = p_EquipmentNo)
      AND NOT EXISTS (SELECT 1 FROM Task_Lib_Equipment l WHERE l.Lib_Task_No = t.Lib_Task_No AND l.Equip_No = r.Equip_No);
  END IF;
  INSERT INTO Estimate_Edit (Task_No, Item_Type, Item_No, Action, Qty, Rate, Reason_Id, Remark, User_Name, Comp_Name)
  SELECT r.Task_No, 4, r.Equip_No, 'R', r.Qty_Required, r.Rate, p_ReasonId, p_Remark, p_UserName, p_CompName
  FROM Project_Task_Equipment r JOIN tmp_ReEstTask t ON t.Task_No = r.Task_No WHERE p_EquipmentNo = 0 OR r.Equip_No = p_EquipmentNo;
  SELECT ROW_COUNT() AS Result;
END //

DROP PROCEDURE IF EXISTS SP_Web_ReEstimate_ReEstimateAllQty //
CREATE PROCEDURE SP_Web_ReEstimate_ReEstimateAllQty(IN p_TreeId VARCHAR(200), IN p_AddMissing VARCHAR(1), IN p_RemoveExtra VARCHAR(1), IN p_ReasonId INT,
  IN p_Remark VARCHAR(500), IN p_UserName VARCHAR(100), IN p_CompName VARCHAR(200), IN p_LibTaskNo INT, IN p_TypeNo INT)
BEGIN
  CALL SP_Web_ReEstimate_ReEstimateMaterialQty(p_TreeId, 0, p_AddMissing, p_RemoveExtra, p_ReasonId, p_Remark, p_UserName, p_CompName, p_LibTaskNo, p_TypeNo);
  CALL SP_Web_ReEstimate_ReEstimateLabourQty(p_TreeId, 0, p_AddMissing, p_RemoveExtra, p_ReasonId, p_Remark, p_UserName, p_CompName, p_LibTaskNo, p_TypeNo);
  CALL SP_Web_ReEstimate_ReEstimateEquipmentQty(p_TreeId, 0, p_AddMissing, p_RemoveExtra, p_ReasonId, p_Remark, p_UserName, p_CompName, p_LibTaskNo, p_TypeNo);
END //

-- Rate = the library rate now (p_TypeNo: +1 started and completed tasks too, +2 the project's own material rate in
-- Purchase_Control where it holds one).
DROP PROCEDURE IF EXISTS SP_Web_ReEstimate_ReEstimateMaterialCost //
CREATE PROCEDURE SP_Web_ReEstimate_ReEstimateMaterialCost(IN p_TreeId VARCHAR(200), IN p_MaterialNo INT, IN p_ReasonId INT, IN p_Remark VARCHAR(500),
  IN p_AllTasks INT, IN p_UserName VARCHAR(100), IN p_CompName VARCHAR(200), IN p_LibTaskNo INT, IN p_TypeNo INT)
BEGIN
  CALL SP_Web_ReEstimate_Scope(p_TreeId, p_LibTaskNo, p_TypeNo & 1);
  UPDATE Project_Task_Material r JOIN tmp_ReEstTask t ON t.Task_No = r.Task_No JOIN Material_Library m ON m.Material_No = r.Material_No
  JOIN Project_Task p ON p.Task_No = r.Task_No LEFT JOIN Purchase_Control c ON c.Projno = p.Projno AND c.Material_No = r.Material_No AND (p_TypeNo & 2) = 2
  SET r.Rate = IFNULL(c.Price_Including_Tax, m.Price) WHERE p_MaterialNo = 0 OR r.Material_No = p_MaterialNo;
  INSERT INTO Estimate_Edit (Task_No, Item_Type, Item_No, Action, Qty, Rate, Reason_Id, Remark, User_Name, Comp_Name)
  SELECT r.Task_No, 2, r.Material_No, 'R', r.Qty_Required, r.Rate, p_ReasonId, p_Remark, p_UserName, p_CompName
  FROM Project_Task_Material r JOIN tmp_ReEstTask t ON t.Task_No = r.Task_No WHERE p_MaterialNo = 0 OR r.Material_No = p_MaterialNo;
  SELECT ROW_COUNT() AS Result;
END //

DROP PROCEDURE IF EXISTS SP_Web_ReEstimate_ReEstimateLabourCost //
CREATE PROCEDURE SP_Web_ReEstimate_ReEstimateLabourCost(IN p_TreeId VARCHAR(200), IN p_LabourNo INT, IN p_ReasonId INT, IN p_Remark VARCHAR(500),
  IN p_AllTasks INT, IN p_UserName VARCHAR(100), IN p_CompName VARCHAR(200), IN p_LibTaskNo INT, IN p_TypeNo INT)
BEGIN
  CALL SP_Web_ReEstimate_Scope(p_TreeId, p_LibTaskNo, p_TypeNo & 1);
  UPDATE Project_Task_Labour r JOIN tmp_ReEstTask t ON t.Task_No = r.Task_No JOIN Labour_Lib b ON b.Labour_No = r.Labour_No
  SET r.Rate = b.Labour_Rate WHERE p_LabourNo = 0 OR r.Labour_No = p_LabourNo;
  INSERT INTO Estimate_Edit (Task_No, Item_Type, Item_No, Action, Qty, Rate, Reason_Id, Remark, User_Name, Comp_Name)
  SELECT r.Task_No, 3, r.Labour_No, 'R', r.Qty_Required, r.Rate, p_ReasonId, p_Remark, p_UserName, p_CompName
  FROM Project_Task_Labour r JOIN tmp_ReEstTask t ON t.Task_No = r.Task_No WHERE p_LabourNo = 0 OR r.Labour_No = p_LabourNo;
  SELECT ROW_COUNT() AS Result;
END //

DROP PROCEDURE IF EXISTS SP_Web_ReEstimate_ReEstimateEquipmentCost //
CREATE PROCEDURE SP_Web_ReEstimate_ReEstimateEquipmentCost(IN p_TreeId VARCHAR(200), IN p_EquipmentNo INT, IN p_ReasonId INT, IN p_Remark VARCHAR(500),
  IN p_AllTasks INT, IN p_UserName VARCHAR(100), IN p_CompName VARCHAR(200), IN p_LibTaskNo INT, IN p_TypeNo INT)
BEGIN
  CALL SP_Web_ReEstimate_Scope(p_TreeId, p_LibTaskNo, p_TypeNo & 1);
  UPDATE Project_Task_Equipment r JOIN tmp_ReEstTask t ON t.Task_No = r.Task_No JOIN Equipment_Lib e ON e.Equip_No = r.Equip_No
  SET r.Rate = e.Hired_Cost WHERE p_EquipmentNo = 0 OR r.Equip_No = p_EquipmentNo;
  INSERT INTO Estimate_Edit (Task_No, Item_Type, Item_No, Action, Qty, Rate, Reason_Id, Remark, User_Name, Comp_Name)
  SELECT r.Task_No, 4, r.Equip_No, 'R', r.Qty_Required, r.Rate, p_ReasonId, p_Remark, p_UserName, p_CompName
  FROM Project_Task_Equipment r JOIN tmp_ReEstTask t ON t.Task_No = r.Task_No WHERE p_EquipmentNo = 0 OR r.Equip_No = p_EquipmentNo;
  SELECT ROW_COUNT() AS Result;
END //

-- ---------------------------------------------------------------- estimate change browse (EstimateChangeBrowse)

-- Direct children of p_TaskNo (0 = top-level tasks of the organisation's projects).
DROP PROCEDURE IF EXISTS SP_Web_EstimateChangeBrowse_GetParentTask //
CREATE PROCEDURE SP_Web_EstimateChangeBrowse_GetParentTask(IN p_TaskNo INT, IN p_GUID INT)
BEGIN
  SELECT t.Task_No AS TaskNo, t.TaskNm AS tasknm, t.Task_Type AS task_type FROM Project_Task t JOIN Project_Master p ON p.Projno = t.Projno
  WHERE t.Parent = p_TaskNo AND p.GUID = p_GUID ORDER BY t.Tree_Id;
END //

-- The task's current volume and estimated cost, in the columns of GetTaskDetails.
DROP PROCEDURE IF EXISTS SP_Web_EstimateChangeBrowse_GetAllTaskDetails //
CREATE PROCEDURE SP_Web_EstimateChangeBrowse_GetAllTaskDetails(IN p_TaskNo INT)
BEGIN
  SELECT t.Task_No AS taskno, t.TaskNm AS tasknm, CAST(NULL AS CHAR(20)) AS ER_date, t.VolOfWork AS VOLOFWORK,
    IFNULL((SELECT SUM(Qty_Required * Rate) FROM Project_Task_Material WHERE Task_No = t.Task_No), 0)
    + IFNULL((SELECT SUM(Qty_Required * Rate) FROM Project_Task_Labour WHERE Task_No = t.Task_No), 0)
    + IFNULL((SELECT SUM(Qty_Required * Rate) FROM Project_Task_Equipment WHERE Task_No = t.Task_No), 0) AS estimated_cost,
    '' AS ER_Name, '' AS ER_Remark, '' AS Usr_Name, '' AS Comp_Name
  FROM Project_Task t WHERE t.Task_No = p_TaskNo;
END //

DROP PROCEDURE IF EXISTS SP_Web_EstimateChangeBrowse_GetTaskDetails //
CREATE PROCEDURE SP_Web_EstimateChangeBrowse_GetTaskDetails(IN p_TaskNo INT, IN p_FromDate DATETIME, IN p_ToDate DATETIME, IN p_ReasonId INT)
BEGIN
  SELECT e.Task_No AS taskno, t.TaskNm AS tasknm, DATE_FORMAT(e.Edit_Date, '%d/%m/%Y') AS ER_date, e.Qty AS VOLOFWORK, e.Qty * e.Rate AS estimated_cost,
    IFNULL(r.Reason_Name, '') AS ER_Name, IFNULL(e.Remark, '') AS ER_Remark, IFNULL(e.User_Name, '') AS Usr_Name, IFNULL(e.Comp_Name, '') AS Comp_Name
  FROM Estimate_Edit e JOIN Project_Task t ON t.Task_No = e.Task_No LEFT JOIN Estimate_Reason r ON r.Reason_Id = e.Reason_Id
  WHERE e.Task_No = p_TaskNo AND e.Item_Type = 1 AND e.Edit_Date BETWEEN p_FromDate AND p_ToDate AND (IFNULL(p_ReasonId, 0) = 0 OR e.Reason_Id = p_ReasonId)
  ORDER BY e.Edit_Id;
END //

DROP PROCEDURE IF EXISTS SP_Web_EstimateChangeBrowse_GetMaterialDetails //
CREATE PROCEDURE SP_Web_EstimateChangeBrowse_GetMaterialDetails(IN p_TaskNo INT, IN p_MaterialNo INT, IN p_FromDate DATETIME, IN p_ToDate DATETIME, IN p_ReasonId INT)
BEGIN
  SELECT e.Task_No, e.Item_No AS Material_No, m.Material_Name, e.Edit_Date AS ER_date, e.Qty AS qty_required, 1.0 AS conversion_factor, e.Rate AS price_expected,
    IFNULL(r.Reason_Name, '') AS ER_Name, IFNULL(e.Remark, '') AS ER_Remark, IFNULL(e.User_Name, '') AS Usr_Name, IFNULL(e.Comp_Name, '') AS Comp_Name
  FROM Estimate_Edit e JOIN Material_Library m ON m.Material_No = e.Item_No LEFT JOIN Estimate_Reason r ON r.Reason_Id = e.Reason_Id
  WHERE e.Task_No = p_TaskNo AND e.Item_Type = 2 AND (IFNULL(p_MaterialNo, 0) = 0 OR e.Item_No = p_MaterialNo)
    AND e.Edit_Date BETWEEN p_FromDate AND p_ToDate AND (IFNULL(p_ReasonId, 0) = 0 OR e.Reason_Id = p_ReasonId)
  ORDER BY e.Item_No, e.Edit_Id;
END //

DROP PROCEDURE IF EXISTS SP_Web_EstimateChangeBrowse_GetLabourDetails //
CREATE PROCEDURE SP_Web_EstimateChangeBrowse_GetLabourDetails(IN p_TaskNo INT, IN p_LabourNo INT, IN p_FromDate DATETIME, IN p_ToDate DATETIME, IN p_ReasonId INT)
BEGIN
  SELECT e.Task_No, e.Item_No AS Labour_No, l.Labour_Name, e.Edit_Date AS ER_date, e.Qty AS qty_required, e.Rate AS price_expected,
    IFNULL(r.Reason_Name, '') AS ER_Name, IFNULL(e.Remark, '') AS ER_Remark, IFNULL(e.User_Name, '') AS Usr_Name, IFNULL(e.Comp_Name, '') AS Comp_Name
  FROM Estimate_Edit e JOIN Labour_Lib l ON l.Labour_No = e.Item_No LEFT JOIN Estimate_Reason r ON r.Reason_Id = e.Reason_Id
  WHERE e.Task_No = p_TaskNo AND e.Item_Type = 3 AND (IFNULL(p_LabourNo, 0) = 0 OR e.Item_No = p_LabourNo)
    AND e.Edit_Date BETWEEN p_FromDate AND p_ToDate AND (IFNULL(p_ReasonId, 0) = 0 OR e.Reason_Id = p_ReasonId)
  ORDER BY e.Item_No, e.Edit_Id;
END //

DROP PROCEDURE IF EXISTS SP_Web_EstimateChangeBrowse_GeEquipmentDetails //
CREATE PROCEDURE SP_Web_EstimateChangeBrowse_GeEquipmentDetails(IN p_TaskNo INT, IN p_EquipmentNo INT, IN p_FromDate DATETIME, IN p_ToDate DATETIME, IN p_ReasonId INT)
BEGIN
  SELECT e.Task_No, e.Item_No AS Equip_No, q.Equip_Name, e.Edit_Date AS ER_date, e.Qty AS qty_required, e.Rate AS price_expected,
    IFNULL(r.Reason_Name, '') AS ER_Name, IFNULL(e.Remark, '') AS ER_Remark, IFNULL(e.User_Name, '') AS Usr_Name, IFNULL(e.Comp_Name, '') AS Comp_Name
  FROM Estimate_Edit e JOIN Equipment_Lib q ON q.Equip_No = e.Item_No LEFT JOIN Estimate_Reason r ON r.Reason_Id = e.Reason_Id
  WHERE e.Task_No = p_TaskNo AND e.Item_Type = 4 AND (IFNULL(p_EquipmentNo, 0) = 0 OR e.Item_No = p_EquipmentNo)
    AND e.Edit_Date BETWEEN p_FromDate AND p_ToDate AND (IFNULL(p_ReasonId, 0) = 0 OR e.Reason_Id = p_ReasonId)
  ORDER BY e.Item_No, e.Edit_Id;
END //

-- ---------------------------------------------------------------- versions (EstimateVersionBrowse_) and approval (TaskEstimateApproval)

DROP PROCEDURE IF EXISTS SP_Web_EstimateChangeBrowse_GetVersionCountProjectwise //
CREATE PROCEDURE SP_Web_EstimateChangeBrowse_GetVersionCountProjectwise(IN p_ProjNo INT)
BEGIN
  SELECT COUNT(*) AS Version_Count FROM Estimate_Version WHERE Projno = p_ProjNo;
END //

DROP PROCEDURE IF EXISTS SP_Web_EstimateChangeBrowse_GetProjectVersionList //
CREATE PROCEDURE SP_Web_EstimateChangeBrowse_GetProjectVersionList(IN p_ProjNo INT)
BEGIN
  SELECT CONCAT('Version ', Version_No, ' ', DATE_FORMAT(Version_Date, '%d/%m/%Y')) AS Version_Name, Version_No FROM Estimate_Version
  WHERE Projno = p_ProjNo ORDER BY Version_No;
END //

-- Tasks under p_ParentId (0: the task whose tree id is p_TreeId, else the top level), with each version's quantity and
-- estimated cost (a group's cost sums its tasks'); numeric Ver{i}Qty, Ver{i}EstimatedCost, Ver{i}ActualCost (no actuals here).
DROP PROCEDURE IF EXISTS SP_Web_EstimateChangeBrowse_GetEstVersionBrowseDetails //
CREATE PROCEDURE SP_Web_EstimateChangeBrowse_GetEstVersionBrowseDetails(IN p_ProjNo INT, IN p_TreeId VARCHAR(200), IN p_ParentId INT)
BEGIN
  SET @v_Cols = (SELECT IFNULL(GROUP_CONCAT(CONCAT(
    ', CAST(IFNULL((SELECT vt.Qty FROM Estimate_Version_Task vt WHERE vt.Version_Id = ', Version_Id, ' AND vt.Task_No = t.Task_No), 0) AS DECIMAL(18,4)) AS Ver', Version_No, 'Qty',
    ', CAST(IFNULL((SELECT SUM(vt.Estimated_Cost) FROM Estimate_Version_Task vt JOIN Project_Task d ON d.Task_No = vt.Task_No WHERE vt.Version_Id = ', Version_Id,
    ' AND d.Tree_Id LIKE CONCAT(t.Tree_Id, ''%'')), 0) AS DECIMAL(18,2)) AS Ver', Version_No, 'EstimatedCost',
    ', CAST(0 AS DECIMAL(18,2)) AS Ver', Version_No, 'ActualCost') ORDER BY Version_No SEPARATOR ''), '')
    FROM Estimate_Version WHERE Projno = p_ProjNo);
  SET @v_ProjNo = p_ProjNo, @v_Parent = IFNULL(p_ParentId, 0), @v_TreeId = IFNULL(p_TreeId, '');
  SET @v_Sql = CONCAT('SELECT t.Task_No AS Taskno, t.Tree_Id AS Tree_id, t.TaskNm AS name, t.Task_Type AS task_type, IFNULL(u.Unit_Name, '''') AS unit_name, ',
    't.VolOfWork AS volofwork, t.Parent AS Parent1', @v_Cols, ' FROM Project_Task t LEFT JOIN Unit_Lib u ON u.Unit_No = t.Unit_Code ',
    'WHERE t.Projno = ? AND IF(? = 0 AND EXISTS (SELECT 1 FROM Project_Task s WHERE s.Projno = t.Projno AND s.Tree_Id = ?), t.Tree_Id = ?, t.Parent = ?) ',
    'ORDER BY t.Seq_No, t.Tree_Id');
  PREPARE v_Stmt FROM @v_Sql;
  EXECUTE v_Stmt USING @v_ProjNo, @v_Parent, @v_TreeId, @v_TreeId, @v_Parent;
  DEALLOCATE PREPARE v_Stmt;
END //

-- Items (p_CategoryId 0 material, 1 labour, 2 equipment) whose library tree id begins p_TreeId, over the project's
-- tasks under task tree p_VerTreeId ('' = all), with each version's quantity and cost.
DROP PROCEDURE IF EXISTS SP_Web_EstimateChangeBrowse_GetMatLabEqpEstVersionBrowse //
CREATE PROCEDURE SP_Web_EstimateChangeBrowse_GetMatLabEqpEstVersionBrowse(IN p_ProjNo INT, IN p_TreeId VARCHAR(500), IN p_CategoryId INT, IN p_VerTreeId VARCHAR(200))
BEGIN
  SET @v_Cols = (SELECT IFNULL(GROUP_CONCAT(CONCAT(
    ', CAST(IFNULL((SELECT SUM(vi.Qty) FROM Estimate_Version_Item vi JOIN Project_Task d ON d.Task_No = vi.Task_No WHERE vi.Version_Id = ', Version_Id,
    ' AND vi.Item_Type = ', p_CategoryId + 2, ' AND vi.Item_No = i.Item_No AND d.Tree_Id LIKE CONCAT(@v_Scope, ''%'')), 0) AS DECIMAL(18,4)) AS Ver', Version_No, 'Qty',
    ', CAST(IFNULL((SELECT SUM(vi.Qty * vi.Rate) FROM Estimate_Version_Item vi JOIN Project_Task d ON d.Task_No = vi.Task_No WHERE vi.Version_Id = ', Version_Id,
    ' AND vi.Item_Type = ', p_CategoryId + 2, ' AND vi.Item_No = i.Item_No AND d.Tree_Id LIKE CONCAT(@v_Scope, ''%'')), 0) AS DECIMAL(18,2)) AS Ver', Version_No, 'EstimatedCost',
    ', CAST(0 AS DECIMAL(18,2)) AS Ver', Version_No, 'ActualCost') ORDER BY Version_No SEPARATOR ''), '')
    FROM Estimate_Version WHERE Projno = p_ProjNo);
  SET @v_ProjNo = p_ProjNo, @v_Scope = IF(IFNULL(p_VerTreeId, '') = '', CONCAT(p_ProjNo, '.'), p_VerTreeId), @v_ItemTree = IFNULL(p_TreeId, ''), @v_Type = p_CategoryId + 2;
  SET @v_Sql = CONCAT('SELECT i.Item_No AS MaterialNo, i.Name, i.Tree_Id', @v_Cols, ' FROM (',
    'SELECT Material_No AS Item_No, Material_Name AS Name, Tree_Id, 2 AS Item_Type FROM Material_Library WHERE Lib_childpresent = 0 UNION ALL ',
    'SELECT Labour_No, Labour_Name, Tree_Id, 3 FROM Labour_Lib WHERE Lib_Child_No = 0 UNION ALL ',
    'SELECT Equip_No, Equip_Name, Tree_Id, 4 FROM Equipment_Lib WHERE Lib_Child_No = 0) i ',
    'WHERE i.Item_Type = ? AND i.Tree_Id LIKE CONCAT(?, ''%'') AND EXISTS (SELECT 1 FROM Estimate_Version_Item vi JOIN Estimate_Version v ON v.Version_Id = vi.Version_Id ',
    'WHERE v.Projno = @v_ProjNo AND vi.Item_Type = i.Item_Type AND vi.Item_No = i.Item_No) ORDER BY i.Name');
  PREPARE v_Stmt FROM @v_Sql;
  EXECUTE v_Stmt USING @v_Type, @v_ItemTree;
  DEALLOCATE PREPARE v_Stmt;
END //

-- EstimateVersionBrowse_'s page method GetAllData: the rows under node p_TaskNo as above.
DROP PROCEDURE IF EXISTS SP_Web_Project_GetEstimateVersionDetails //
CREATE PROCEDURE SP_Web_Project_GetEstimateVersionDetails(IN p_ProjNo INT, IN p_TaskNo INT, IN p_SelectType INT, IN p_LibItemNo INT)
BEGIN
  CALL SP_Web_EstimateChangeBrowse_GetEstVersionBrowseDetails(p_ProjNo, '', p_TaskNo);
END //

-- EstimateVersionBrowse_ asks for the project's MS Project file path on project change (value unused); MS Project
-- data belongs to 62_rera_msp.sql (loaded later, it redefines this): no path here.
DROP PROCEDURE IF EXISTS SP_Web_MSP_GetMPDPath //
CREATE PROCEDURE SP_Web_MSP_GetMPDPath(IN p_ProjNo INT)
BEGIN
  SELECT '' AS MPD_Path;
END //

DROP PROCEDURE IF EXISTS SP_Web_Project_GetProjectWBS //
CREATE PROCEDURE SP_Web_Project_GetProjectWBS(IN p_ProjNo INT, IN p_Parent INT)
BEGIN
  SELECT Task_No AS TaskNo, TaskNm, Task_Type, Tree_Id, Parent, VolOfWork, Status FROM Project_Task
  WHERE Projno = p_ProjNo AND Parent = IFNULL(p_Parent, 0) ORDER BY Seq_No, Tree_Id;
END //

-- A task's items (EstimateVersionBrowse_, WBS_Budget): p_Type 1 as last approved (the task's latest estimate version),
-- else as estimated now.
DROP PROCEDURE IF EXISTS SP_Web_CategoryBudget_GetMaterialDetails //
CREATE PROCEDURE SP_Web_CategoryBudget_GetMaterialDetails(IN p_Type INT, IN p_TaskNo INT, IN p_ProjNo INT)
BEGIN
  SELECT r.Material_No, m.Material_Name AS Material_name, IFNULL(u.Unit_Name, '') AS unit_name, r.Qty_Required AS v_qty_required, r.Rate AS v_price_expected
  FROM (SELECT Material_No, Qty_Required, Rate FROM Project_Task_Material WHERE p_Type <> 1 AND Task_No = p_TaskNo UNION ALL
    SELECT Item_No, Qty, Rate FROM Estimate_Version_Item WHERE p_Type = 1 AND Task_No = p_TaskNo AND Item_Type = 2
      AND Version_Id = (SELECT MAX(Version_Id) FROM Estimate_Version_Task WHERE Task_No = p_TaskNo)) r
  JOIN Material_Library m ON m.Material_No = r.Material_No LEFT JOIN Unit_Master u ON u.Unit_No = m.Unit_Technical
  ORDER BY m.Material_Name;
END //

DROP PROCEDURE IF EXISTS SP_Web_CategoryBudget_GetLabourDetails //
CREATE PROCEDURE SP_Web_CategoryBudget_GetLabourDetails(IN p_Type INT, IN p_TaskNo INT, IN p_ProjNo INT)
BEGIN
  SELECT r.Labour_No, l.Labour_Name AS labour_name, IFNULL(u.Unit_Name, '') AS unit_name, r.Qty_Required AS v_qty_required, r.Rate AS v_price_expected
  FROM (SELECT Labour_No, Qty_Required, Rate FROM Project_Task_Labour WHERE p_Type <> 1 AND Task_No = p_TaskNo UNION ALL
    SELECT Item_No, Qty, Rate FROM Estimate_Version_Item WHERE p_Type = 1 AND Task_No = p_TaskNo AND Item_Type = 3
      AND Version_Id = (SELECT MAX(Version_Id) FROM Estimate_Version_Task WHERE Task_No = p_TaskNo)) r
  JOIN Labour_Lib l ON l.Labour_No = r.Labour_No LEFT JOIN Unit_Lib u ON u.Unit_No = l.Unit_No
  ORDER BY l.Labour_Name;
END //

DROP PROCEDURE IF EXISTS SP_Web_CategoryBudget_GetEquipmetDetails //
CREATE PROCEDURE SP_Web_CategoryBudget_GetEquipmetDetails(IN p_Type INT, IN p_TaskNo INT, IN p_ProjNo INT)
BEGIN
  SELECT r.Equip_No, e.Equip_Name AS equip_name, IFNULL(u.Unit_Name, '') AS unit_name, r.Qty_Required AS v_qty_required, r.Rate AS v_price_expected
  FROM (SELECT Equip_No, Qty_Required, Rate FROM Project_Task_Equipment WHERE p_Type <> 1 AND Task_No = p_TaskNo UNION ALL
    SELECT Item_No, Qty, Rate FROM Estimate_Version_Item WHERE p_Type = 1 AND Task_No = p_TaskNo AND Item_Type = 4
      AND Version_Id = (SELECT MAX(Version_Id) FROM Estimate_Version_Task WHERE Task_No = p_TaskNo)) r
  JOIN Equipment_Lib e ON e.Equip_No = r.Equip_No LEFT JOIN Unit_Lib u ON u.Unit_No = e.Unit_No
  ORDER BY e.Equip_Name;
END //

-- Paged (p_PageIndex 0-based): the leaf tasks under p_TreeId ('' = the project) with their estimate and approval;
-- TotalRecords on every row.
DROP PROCEDURE IF EXISTS SP_Web_TaskEstimateApproval_GetTaskEstimateApproval //
CREATE PROCEDURE SP_Web_TaskEstimateApproval_GetTaskEstimateApproval(IN p_ProjNo INT, IN p_TreeId VARCHAR(200), IN p_PageIndex INT, IN p_PageSize INT)
BEGIN
  DECLARE v_Tree VARCHAR(200) DEFAULT IF(IFNULL(p_TreeId, '') IN ('', '0'), CONCAT(p_ProjNo, '.'), p_TreeId);
  DECLARE v_Offset INT DEFAULT GREATEST(p_PageIndex, 0) * p_PageSize;
  SELECT t.Task_No AS TaskNo, t.Tree_Id, t.TaskNm, t.VolOfWork, IFNULL(u.Unit_Name, '') AS Unit_Name,
    IFNULL((SELECT SUM(Qty_Required * Rate) FROM Project_Task_Material WHERE Task_No = t.Task_No), 0)
    + IFNULL((SELECT SUM(Qty_Required * Rate) FROM Project_Task_Labour WHERE Task_No = t.Task_No), 0)
    + IFNULL((SELECT SUM(Qty_Required * Rate) FROM Project_Task_Equipment WHERE Task_No = t.Task_No), 0) AS Estimated_Cost,
    IFNULL(a.Approve_Status, 0) AS Approve_Status, IFNULL(a.Approved_By, '') AS Approved_By, DATE_FORMAT(a.Approved_On, '%d/%m/%Y') AS Approved_On,
    (SELECT COUNT(*) FROM Project_Task c WHERE c.Projno = p_ProjNo AND c.Task_Type = 4 AND c.Tree_Id LIKE CONCAT(v_Tree, '%')) AS TotalRecords
  FROM Project_Task t LEFT JOIN Unit_Lib u ON u.Unit_No = t.Unit_Code LEFT JOIN Task_Estimate_Approval a ON a.Task_No = t.Task_No
  WHERE t.Projno = p_ProjNo AND t.Task_Type = 4 AND t.Tree_Id LIKE CONCAT(v_Tree, '%')
  ORDER BY t.Tree_Id LIMIT v_Offset, p_PageSize;
END //

-- p_EstimateLockStatus 1 approves the listed tasks (comma list) and takes the project's next estimate version with
-- them; 0 unapproves. The approver is p_UserId; the caller's file, token, transaction, approval id and host are kept
-- with each task's approval. Returns the number of tasks changed.
DROP PROCEDURE IF EXISTS SP_Web_TaskEstimateApproval_ApproveUnapprove //
CREATE PROCEDURE SP_Web_TaskEstimateApproval_ApproveUnapprove(IN p_TaskNos VARCHAR(4000), IN p_ProjNo INT, IN p_UserId INT, IN p_FileName VARCHAR(500),
  IN p_Tokenid INT, IN p_TransactionId INT, IN p_HostName VARCHAR(200), IN p_EstimateLockStatus INT, IN p_EstimateAppId INT)
BEGIN
  DECLARE v_Version INT DEFAULT NULL;
  DECLARE v_Count INT;
  SET v_Count = (SELECT COUNT(*) FROM Project_Task WHERE Projno = p_ProjNo AND Task_Type = 4 AND FIND_IN_SET(Task_No, REPLACE(IFNULL(p_TaskNos, ''), ' ', '')) > 0);
  IF v_Count = 0 THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'Please select at least one task';
  END IF;
  IF p_EstimateLockStatus = 1 THEN
    INSERT INTO Estimate_Version (Projno, Version_No, Created_By)
      VALUES (p_ProjNo, IFNULL((SELECT MAX(Version_No) FROM Estimate_Version WHERE Projno = p_ProjNo), 0) + 1, p_UserId);
    SET v_Version = LAST_INSERT_ID();
    INSERT INTO Estimate_Version_Item (Version_Id, Task_No, Item_Type, Item_No, Qty, Rate)
      SELECT v_Version, r.Task_No, 2, r.Material_No, r.Qty_Required, r.Rate FROM Project_Task_Material r JOIN Project_Task t ON t.Task_No = r.Task_No
      WHERE t.Projno = p_ProjNo AND FIND_IN_SET(t.Task_No, REPLACE(p_TaskNos, ' ', '')) > 0
      UNION ALL SELECT v_Version, r.Task_No, 3, r.Labour_No, r.Qty_Required, r.Rate FROM Project_Task_Labour r JOIN Project_Task t ON t.Task_No = r.Task_No
      WHERE t.Projno = p_ProjNo AND FIND_IN_SET(t.Task_No, REPLACE(p_TaskNos, ' ', '')) > 0
      UNION ALL SELECT v_Version, r.Task_No, 4, r.Equip_No, r.Qty_Required, r.Rate FROM Project_Task_Equipment r JOIN Project_Task t ON t.Task_No = r.Task_No
      WHERE t.Projno = p_ProjNo AND FIND_IN_SET(t.Task_No, REPLACE(p_TaskNos, ' ', '')) > 0;
    INSERT INTO Estimate_Version_Task (Version_Id, Task_No, Qty, Estimated_Cost)
      SELECT v_Version, t.Task_No, t.VolOfWork, IFNULL((SELECT SUM(i.Qty * i.Rate) FROM Estimate_Version_Item i WHERE i.Version_Id = v_Version AND i.Task_No = t.Task_No), 0)
      FROM Project_Task t WHERE t.Projno = p_ProjNo AND t.Task_Type = 4 AND FIND_IN_SET(t.Task_No, REPLACE(p_TaskNos, ' ', '')) > 0;
  END IF;
  INSERT INTO Task_Estimate_Approval (Task_No, Approve_Status, Version_Id, Approved_By, Approved_On, File_Name, Token_Id, Transaction_Id, Estimate_App_Id, Comp_Name)
    SELECT Task_No, IF(p_EstimateLockStatus = 1, 1, 0), v_Version, p_UserId, IF(p_EstimateLockStatus = 1, NOW(), NULL), p_FileName, p_Tokenid, p_TransactionId,
      p_EstimateAppId, p_HostName FROM Project_Task
    WHERE Projno = p_ProjNo AND Task_Type = 4 AND FIND_IN_SET(Task_No, REPLACE(p_TaskNos, ' ', '')) > 0
  ON DUPLICATE KEY UPDATE Approve_Status = VALUES(Approve_Status), Version_Id = VALUES(Version_Id), Approved_By = VALUES(Approved_By), Approved_On = VALUES(Approved_On),
    File_Name = VALUES(File_Name), Token_Id = VALUES(Token_Id), Transaction_Id = VALUES(Transaction_Id), Estimate_App_Id = VALUES(Estimate_App_Id), Comp_Name = VALUES(Comp_Name);
  SELECT CAST(v_Count AS CHAR) AS Result;
END //

-- ---------------------------------------------------------------- task locks (TaskLock)

-- Sets lock level p_Lock (0-6) on (p_Type 1) or off (0) for the task with tree id p_TreeId and every task under it.
DROP PROCEDURE IF EXISTS SP_Web_TaskLock_TaskLock //
CREATE PROCEDURE SP_Web_TaskLock_TaskLock(IN p_TreeId VARCHAR(200), IN p_Lock INT, IN p_Type INT)
BEGIN
  INSERT IGNORE INTO Task_Lock (Task_No) SELECT Task_No FROM Project_Task WHERE Tree_Id LIKE CONCAT(p_TreeId, '%');
  UPDATE Task_Lock l JOIN Project_Task t ON t.Task_No = l.Task_No
  SET l.L0 = IF(p_Lock = 0, p_Type, l.L0), l.L1 = IF(p_Lock = 1, p_Type, l.L1), l.L2 = IF(p_Lock = 2, p_Type, l.L2), l.L3 = IF(p_Lock = 3, p_Type, l.L3),
    l.L4 = IF(p_Lock = 4, p_Type, l.L4), l.L5 = IF(p_Lock = 5, p_Type, l.L5), l.L6 = IF(p_Lock = 6, p_Type, l.L6)
  WHERE t.Tree_Id LIKE CONCAT(p_TreeId, '%');
  SELECT ROW_COUNT() AS Result;
END //

-- Every lock level on (p_Type 1) or off (0) for all tasks under p_TreeId ("<ProjNo>.").
DROP PROCEDURE IF EXISTS SP_Web_TaskLock_ResetTaskLock //
CREATE PROCEDURE SP_Web_TaskLock_ResetTaskLock(IN p_TreeId VARCHAR(200), IN p_Type INT)
BEGIN
  INSERT IGNORE INTO Task_Lock (Task_No) SELECT Task_No FROM Project_Task WHERE Tree_Id LIKE CONCAT(p_TreeId, '%');
  UPDATE Task_Lock l JOIN Project_Task t ON t.Task_No = l.Task_No
  SET l.L0 = p_Type, l.L1 = p_Type, l.L2 = p_Type, l.L3 = p_Type, l.L4 = p_Type, l.L5 = p_Type, l.L6 = p_Type
  WHERE t.Tree_Id LIKE CONCAT(p_TreeId, '%');
  SELECT ROW_COUNT() AS Result;
END //

DROP PROCEDURE IF EXISTS SP_Web_TaskLock_GetTaskLock //
CREATE PROCEDURE SP_Web_TaskLock_GetTaskLock(IN p_TaskNo INT)
BEGIN
  SELECT IFNULL(l.L0, 0) AS L0, IFNULL(l.L1, 0) AS L1, IFNULL(l.L2, 0) AS L2, IFNULL(l.L3, 0) AS L3, IFNULL(l.L4, 0) AS L4,
    IFNULL(l.L5, 0) AS L5, IFNULL(l.L6, 0) AS L6
  FROM Project_Task t LEFT JOIN Task_Lock l ON l.Task_No = t.Task_No WHERE t.Task_No = p_TaskNo;
END //

DELIMITER ;
