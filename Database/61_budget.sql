-- Budgets: budget and release transactions of project tasks (budgetentry, BudgetFormTreeControl,
-- BudgetTransactionBrowse, categorybudgetdemo), the WBS budget report and its templates (WBS_Budget),
-- the budget lock of a project (SetBudgetLock) and the project-wise purchase control of library materials and
-- labour (PurchaseControl). A node's figures sum the tasks under it (tree id prefix); its estimate is the sum of
-- its tasks' material, labour and equipment Qty_Required * Rate. Nothing is expended here: purchase and site
-- consumption belong to other modules.

-- Trans_Type 1 budget, 2 release; Status 1 pending, 2 approved; Ref_Type a Budget_Ref_Type row.
CREATE TABLE IF NOT EXISTS WBS_Budget_Trans (
  WBTrans_Id INT AUTO_INCREMENT PRIMARY KEY,
  Task_No INT NOT NULL,
  Budget_Type INT NOT NULL DEFAULT 4,
  Trans_Type INT NOT NULL,
  Trans_Amt DECIMAL(18,2) NOT NULL,
  Ref_Type INT NOT NULL DEFAULT 0,
  Ref_Id INT NOT NULL DEFAULT 0,
  Remark VARCHAR(500) NULL,
  ValidTill_Date DATE NULL,
  Status INT NOT NULL DEFAULT 1,
  User_Name VARCHAR(100) NULL,
  Comp_Name VARCHAR(200) NULL,
  Entry_Date DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,
  Approved_By VARCHAR(100) NULL,
  Approved_On DATETIME NULL,
  KEY (Task_No)
);

CREATE TABLE IF NOT EXISTS Budget_Ref_Type (
  Ref_Type_Id INT PRIMARY KEY,
  Trans_Type INT NOT NULL,
  Ref_Type_Name VARCHAR(100) NOT NULL
);

-- Report templates of the WBS budget report (Report_Type 1 = budget by version) and the columns each shows.
CREATE TABLE IF NOT EXISTS WBS_Report (
  Report_Id INT AUTO_INCREMENT PRIMARY KEY,
  Report_Title VARCHAR(200) NOT NULL,
  Report_FileName VARCHAR(200) NULL,
  Report_Status INT NOT NULL DEFAULT 0,
  Report_Type INT NOT NULL,
  GUID INT NOT NULL,
  Proc_Name VARCHAR(200) NULL
);

CREATE TABLE IF NOT EXISTS WBS_Report_Field_Master (
  Field_Id INT PRIMARY KEY,
  Field_Caption VARCHAR(100) NOT NULL,
  Seq_No INT NOT NULL
);

CREATE TABLE IF NOT EXISTS WBS_Report_Field (
  Report_Id INT NOT NULL,
  Field_Id INT NOT NULL,
  PRIMARY KEY (Report_Id, Field_Id)
);

-- Rows of the estimate-version print (WBS_Budget), per user; the report viewer filters on User_Name.
CREATE TABLE IF NOT EXISTS TempTask_Version (
  Id INT AUTO_INCREMENT PRIMARY KEY,
  Item_No VARCHAR(50) NULL, Name VARCHAR(500) NULL, Row_Type VARCHAR(5) NULL,
  Ver1Qty VARCHAR(50), Ver1EstimatedCost VARCHAR(50), Ver1ActualCost VARCHAR(50), Ver1Spare VARCHAR(50),
  Ver2Qty VARCHAR(50), Ver2EstimatedCost VARCHAR(50), Ver2ActualCost VARCHAR(50), Ver2Spare VARCHAR(50),
  Ver3Qty VARCHAR(50), Ver3EstimatedCost VARCHAR(50), Ver3ActualCost VARCHAR(50), Ver3Spare VARCHAR(50),
  Ver4Qty VARCHAR(50), Ver4EstimatedCost VARCHAR(50), Ver4ActualCost VARCHAR(50), Ver4Spare VARCHAR(50),
  User_Name VARCHAR(100) NULL, Comp_Name VARCHAR(200) NULL, Tree_Id VARCHAR(200) NULL, Projno INT NULL, Spare VARCHAR(50) NULL
);

-- A project's own rate and tax of a library material / labour (PurchaseControl).
CREATE TABLE IF NOT EXISTS Purchase_Control (
  Projno INT NOT NULL,
  Material_No INT NOT NULL,
  Lib_No INT NOT NULL,
  Rate DECIMAL(18,2) NOT NULL DEFAULT 0,
  Tax_Scheme_Id INT NOT NULL DEFAULT 0,
  Tax_Amount DECIMAL(18,2) NOT NULL DEFAULT 0,
  Price_Including_Tax DECIMAL(18,2) NOT NULL DEFAULT 0,
  User_Name VARCHAR(100) NULL,
  Comp_Name VARCHAR(200) NULL,
  Entry_Date DATETIME NULL,
  PRIMARY KEY (Projno, Material_No)
);

CREATE TABLE IF NOT EXISTS Labour_Control (
  Projno INT NOT NULL,
  Labour_No INT NOT NULL,
  Rate DECIMAL(18,2) NOT NULL DEFAULT 0,
  Tax_Scheme_Id INT NOT NULL DEFAULT 0,
  Tax_Amount DECIMAL(18,2) NOT NULL DEFAULT 0,
  Price_Including_Tax DECIMAL(18,2) NOT NULL DEFAULT 0,
  User_Name VARCHAR(100) NULL,
  Comp_Name VARCHAR(200) NULL,
  Entry_Date DATETIME NULL,
  PRIMARY KEY (Projno, Labour_No)
);

INSERT IGNORE INTO Budget_Ref_Type (Ref_Type_Id, Trans_Type, Ref_Type_Name) VALUES
  (1, 1, 'Original budget'), (2, 1, 'Revised budget'), (3, 2, 'Material purchase'), (4, 2, 'Work order'), (5, 2, 'Site expense');

INSERT IGNORE INTO WBS_Report_Field_Master (Field_Id, Field_Caption, Seq_No) VALUES
  (1, 'Estimated Amount', 1), (2, 'Budget Amount', 2), (3, 'Approved Budget', 3), (4, 'Released Budget', 4),
  (5, 'Balance Budget', 5), (6, 'Expended Amount', 6);

DELIMITER //

-- tmp_BudgetNode: the nodes under p_Parent (0: the tasks down to depth p_Level) with their figures, transactions
-- counted when entered between p_From and p_To; Sort_Path orders them as the tree does.
DROP PROCEDURE IF EXISTS SP_Web_Budget_Nodes //
CREATE PROCEDURE SP_Web_Budget_Nodes(IN p_ProjNo INT, IN p_Parent INT, IN p_Level INT, IN p_From DATETIME, IN p_To DATETIME)
BEGIN
  DROP TEMPORARY TABLE IF EXISTS tmp_BudgetNode;
  CREATE TEMPORARY TABLE tmp_BudgetNode AS
  WITH RECURSIVE Tree AS (
    SELECT Task_No, CAST(CONCAT(LPAD(Seq_No, 6, '0'), LPAD(Task_No, 10, '0')) AS CHAR(2000)) AS Sort_Path
    FROM Project_Task WHERE Projno = p_ProjNo AND Parent = 0
    UNION ALL
    SELECT t.Task_No, CONCAT(r.Sort_Path, LPAD(t.Seq_No, 6, '0'), LPAD(t.Task_No, 10, '0'))
    FROM Project_Task t JOIN Tree r ON t.Parent = r.Task_No
  ),
  Own AS (
    SELECT t.Task_No, t.Tree_Id, t.Task_Type,
      IFNULL((SELECT SUM(Qty_Required * Rate) FROM Project_Task_Material WHERE Task_No = t.Task_No), 0)
      + IFNULL((SELECT SUM(Qty_Required * Rate) FROM Project_Task_Labour WHERE Task_No = t.Task_No), 0)
      + IFNULL((SELECT SUM(Qty_Required * Rate) FROM Project_Task_Equipment WHERE Task_No = t.Task_No), 0) AS Est,
      IFNULL((SELECT SUM(Trans_Amt) FROM WBS_Budget_Trans WHERE Task_No = t.Task_No AND Trans_Type = 1
        AND Entry_Date BETWEEN p_From AND p_To), 0) AS Bud,
      IFNULL((SELECT SUM(Trans_Amt) FROM WBS_Budget_Trans WHERE Task_No = t.Task_No AND Trans_Type = 1 AND Status = 2
        AND Entry_Date BETWEEN p_From AND p_To), 0) AS Appr,
      IFNULL((SELECT SUM(Trans_Amt) FROM WBS_Budget_Trans WHERE Task_No = t.Task_No AND Trans_Type = 2 AND Status = 2
        AND Entry_Date BETWEEN p_From AND p_To), 0) AS Rel
    FROM Project_Task t WHERE t.Projno = p_ProjNo
  )
  SELECT n.Task_No, n.TaskNm AS Task_Name, n.Tree_Id, n.Task_Type, n.Status AS Task_Status_Id, n.Lib_Task_No, n.Parent,
    n.Built_Up, n.VolOfWork, n.Identification1, n.Identification2, n.Identification3, n.Identification4, r.Sort_Path,
    ROUND(SUM(o.Est), 2) AS Est_Amount, SUM(o.Bud) AS Budget_Amt, SUM(o.Appr) AS Budget_Approved, SUM(o.Rel) AS Released,
    ROUND(SUM(CASE WHEN o.Task_Type = 4 AND o.Appr > 0 THEN o.Est ELSE 0 END), 2) AS Est_Allocated
  FROM Project_Task n JOIN Tree r ON r.Task_No = n.Task_No
  JOIN Own o ON o.Tree_Id LIKE CONCAT(n.Tree_Id, '%')
  WHERE n.Projno = p_ProjNo
    AND ((p_Parent <> 0 AND n.Parent = p_Parent)
      OR (p_Parent = 0 AND LENGTH(n.Tree_Id) - LENGTH(REPLACE(n.Tree_Id, '.', '')) - 1 <= GREATEST(IFNULL(p_Level, 1), 1)))
  GROUP BY n.Task_No;
END //

-- budgetentry/categorybudgetdemo/BudgetFormTreeControl: the children of p_TaskNo (0 = top level), in tree order or
-- (p_ByIdentification 1) by the tasks' identifications. Budget_Amt = budgets entered, Budget_Approved the approved
-- ones, Budget_Allocated = approved releases, Budget_Balance / Budget_UnAllocated = approved budget not released;
-- rates are per unit of a task's volume of work. WBSBudget_Id = the task (the id the balance methods take).
DROP PROCEDURE IF EXISTS SP_Web_Budget_TaskRows //
CREATE PROCEDURE SP_Web_Budget_TaskRows(IN p_ProjNo INT, IN p_TaskNo INT, IN p_ByIdentification INT)
BEGIN
  CALL SP_Web_Budget_Nodes(p_ProjNo, p_TaskNo, 1, '1900-01-01', '9999-12-31');
  SELECT Task_No, Task_Name, Tree_Id AS Tree_id, Task_Type AS Task_type, Task_Status_Id,
    ELT(Task_Status_Id, 'Tentative', 'Normal', 'Confirm', 'Started', 'Completed') AS Task_Status, Lib_Task_No AS LibTaskNo,
    Parent, Built_Up, IF(VolOfWork > 0, Budget_Amt / VolOfWork, NULL) AS Budget_Rate, Budget_Amt, Budget_Approved,
    Released AS Budget_Allocated, Budget_Approved - Released AS Budget_Balance,
    IF(VolOfWork > 0, Released / VolOfWork, NULL) AS BudgetAllocated_Rate,
    IF(VolOfWork > 0, Est_Allocated / VolOfWork, NULL) AS Est_Allocated_Rate, Est_Allocated,
    IF(VolOfWork > 0, (Budget_Approved - Released) / VolOfWork, NULL) AS BudgetUnAllocated_Rate,
    Budget_Approved - Released AS Budget_UnAllocated, IF(VolOfWork > 0, Est_Amount / VolOfWork, 0) AS Est_Rate, Est_Amount,
    CAST(0 AS DECIMAL(18,2)) AS Expended_Rate, CAST(0 AS DECIMAL(18,2)) AS Expended_Amount, Task_No AS WBSBudget_Id
  FROM tmp_BudgetNode
  ORDER BY IF(p_ByIdentification = 1, Identification1, 0), IF(p_ByIdentification = 1, Identification2, 0),
    IF(p_ByIdentification = 1, Identification3, 0), IF(p_ByIdentification = 1, Identification4, 0), Sort_Path;
END //

DROP PROCEDURE IF EXISTS SP_Web_Project_GetTaskBudgetDetails //
CREATE PROCEDURE SP_Web_Project_GetTaskBudgetDetails(IN p_ProjNo INT, IN p_TaskNo INT)
BEGIN
  CALL SP_Web_Budget_TaskRows(p_ProjNo, p_TaskNo, 0);
END //

DROP PROCEDURE IF EXISTS SP_Web_Project_GetTaskBudgetDetails_identification //
CREATE PROCEDURE SP_Web_Project_GetTaskBudgetDetails_identification(IN p_ProjNo INT, IN p_TaskNo INT)
BEGIN
  CALL SP_Web_Budget_TaskRows(p_ProjNo, p_TaskNo, 1);
END //

DROP PROCEDURE IF EXISTS SP_Web_Project_GetBudgetProcessDetails_Test //
CREATE PROCEDURE SP_Web_Project_GetBudgetProcessDetails_Test(IN p_ProjNo INT, IN p_Parent INT)
BEGIN
  CALL SP_Web_Project_GetTaskBudgetDetails(p_ProjNo, p_Parent);
END //

-- WBS_Budget's WBS budget report: Task_No, Task_Name, Tree_id, Task_type, then the columns of template p_ReportId (every
-- column when it has none), figures of the transactions entered between the dates.
DROP PROCEDURE IF EXISTS SP_Web_Project_GetBudgetProcessDetails //
CREATE PROCEDURE SP_Web_Project_GetBudgetProcessDetails(IN p_ProjNo INT, IN p_Parent INT, IN p_Type INT, IN p_Level INT,
  IN p_FromDate DATETIME, IN p_ToDate DATETIME, IN p_UserName VARCHAR(100), IN p_HostName VARCHAR(200), IN p_SelectType INT, IN p_ReportId INT)
BEGIN
  DECLARE v_Cols TEXT;
  CALL SP_Web_Budget_Nodes(p_ProjNo, p_Parent, p_Level, DATE(p_FromDate), DATE(p_ToDate) + INTERVAL 1 DAY - INTERVAL 1 SECOND);
  SELECT GROUP_CONCAT(CONCAT(', ', ELT(f.Field_Id, 'Est_Amount', 'Budget_Amt', 'Budget_Approved', 'Released',
      'Budget_Approved - Released', '0'), ' AS `', f.Field_Caption, '`') ORDER BY f.Seq_No SEPARATOR '') INTO v_Cols
  FROM WBS_Report_Field_Master f
  WHERE f.Field_Id IN (SELECT Field_Id FROM WBS_Report_Field WHERE Report_Id = p_ReportId)
    OR NOT EXISTS (SELECT 1 FROM WBS_Report_Field WHERE Report_Id = p_ReportId);
  SET @sqlBudget = CONCAT('SELECT Task_No, Task_Name, Tree_Id AS Tree_id, Task_Type AS Task_type', v_Cols,
    ' FROM tmp_BudgetNode ORDER BY Sort_Path');
  PREPARE stmtBudget FROM @sqlBudget;
  EXECUTE stmtBudget;
  DEALLOCATE PREPARE stmtBudget;
END //

DROP PROCEDURE IF EXISTS SP_Web_Project_LoadTemplates //
CREATE PROCEDURE SP_Web_Project_LoadTemplates(IN p_GUID INT)
BEGIN
  SELECT Report_Title, Report_Id AS Report_id FROM WBS_Report WHERE GUID = p_GUID AND Report_Type = 1 ORDER BY Report_Title;
END //

-- Every column a template can show, Selected = 1 for those template p_ReportId shows (0 = a new template).
DROP PROCEDURE IF EXISTS SP_Web_Project_LoadPopUpTemplateData //
CREATE PROCEDURE SP_Web_Project_LoadPopUpTemplateData(IN p_ReportId INT)
BEGIN
  SELECT f.Field_Id, f.Field_Caption, IF(r.Field_Id IS NULL, 0, 1) AS Selected
  FROM WBS_Report_Field_Master f LEFT JOIN WBS_Report_Field r ON r.Field_Id = f.Field_Id AND r.Report_Id = p_ReportId
  ORDER BY f.Seq_No;
END //

DROP PROCEDURE IF EXISTS SP_Web_Project_WBSReport_InsertMultiple //
CREATE PROCEDURE SP_Web_Project_WBSReport_InsertMultiple(IN p_ReportTitle VARCHAR(200), IN p_ReportFileName VARCHAR(200), IN p_ReportStatus INT,
  IN p_ReportType INT, IN p_GUID INT, IN p_ProcName VARCHAR(200))
BEGIN
  INSERT INTO WBS_Report (Report_Title, Report_FileName, Report_Status, Report_Type, GUID, Proc_Name)
  VALUES (p_ReportTitle, p_ReportFileName, p_ReportStatus, p_ReportType, p_GUID, p_ProcName);
  SELECT LAST_INSERT_ID() AS Report_Id;
END //

-- p_FieldId = 'caption','caption', (or NULL): the template's columns become those.
DROP PROCEDURE IF EXISTS SP_Web_Project_WBSReportField_InsertMultiple //
CREATE PROCEDURE SP_Web_Project_WBSReportField_InsertMultiple(IN p_FieldId TEXT, IN p_ReportId INT)
BEGIN
  DELETE FROM WBS_Report_Field WHERE Report_Id = p_ReportId;
  INSERT INTO WBS_Report_Field (Report_Id, Field_Id)
  SELECT p_ReportId, Field_Id FROM WBS_Report_Field_Master WHERE LOCATE(CONCAT('''', Field_Caption, ''','), IFNULL(p_FieldId, '')) > 0;
  SELECT ROW_COUNT() AS Result;
END //

-- Budget (p_TransType 1) or release (2) of a task, pending approval; callers pass p_WBTranId 0 (a new one).
DROP PROCEDURE IF EXISTS SP_Web_Project_WBSBudgetTrans_InsertUpdate //
CREATE PROCEDURE SP_Web_Project_WBSBudgetTrans_InsertUpdate(IN p_WBTranId INT, IN p_TaskNo INT, IN p_BudgetType INT, IN p_BudgAmount DECIMAL(18,2),
  IN p_Remark VARCHAR(500), IN p_UserName VARCHAR(100), IN p_CompName VARCHAR(200), IN p_RefType INT, IN p_RefId INT, IN p_TransType INT,
  IN p_ValidTillDate VARCHAR(20))
BEGIN
  DECLARE v_Tree VARCHAR(200);
  DECLARE v_Balance DECIMAL(18,2);
  IF IFNULL(p_BudgAmount, 0) <= 0 THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'Budget amount must be greater than zero';
  END IF;
  IF p_TransType = 2 THEN
    SELECT Tree_Id INTO v_Tree FROM Project_Task WHERE Task_No = p_TaskNo;
    SELECT IFNULL(SUM(CASE WHEN b.Trans_Type = 1 AND b.Status = 2 THEN b.Trans_Amt WHEN b.Trans_Type = 2 THEN -b.Trans_Amt ELSE 0 END), 0)
      INTO v_Balance
    FROM Project_Task t JOIN WBS_Budget_Trans b ON b.Task_No = t.Task_No
    WHERE t.Tree_Id LIKE CONCAT(v_Tree, '%');
    IF p_BudgAmount > v_Balance THEN
      SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'Release amount exceeds the approved budget not yet released';
    END IF;
  END IF;
  INSERT INTO WBS_Budget_Trans (Task_No, Budget_Type, Trans_Type, Trans_Amt, Ref_Type, Ref_Id, Remark, ValidTill_Date, User_Name, Comp_Name)
  VALUES (p_TaskNo, p_BudgetType, p_TransType, p_BudgAmount, IFNULL(p_RefType, 0), IFNULL(p_RefId, 0), p_Remark,
    STR_TO_DATE(NULLIF(p_ValidTillDate, ''), '%d/%m/%Y'), p_UserName, p_CompName);
  SELECT CAST(LAST_INSERT_ID() AS CHAR) AS Result;
END //

-- A task's own transactions of one type, oldest first.
DROP PROCEDURE IF EXISTS SP_Web_Project_GetWBSTransaction //
CREATE PROCEDURE SP_Web_Project_GetWBSTransaction(IN p_TaskNo INT, IN p_TransType INT)
BEGIN
  SELECT b.WBTrans_Id, b.Trans_Amt, IFNULL(b.Remark, '') AS Remark, IF(b.Status = 2, 'Approved', 'Pending') AS Status_Name, b.Status,
    IF(t.VolOfWork > 0, b.Trans_Amt / t.VolOfWork, 0) AS Rate, t.VolOfWork AS Qty, DATE_FORMAT(b.Entry_Date, '%d/%m/%Y') AS Entry_Date,
    b.User_Name, IFNULL(b.Approved_By, '') AS Approved_By, IFNULL(p.Built_Up, 0) AS Parent_Built_up, b.Trans_Type,
    IFNULL(DATE_FORMAT(b.ValidTill_Date, '%d/%m/%Y'), '') AS ValidTill_Date
  FROM WBS_Budget_Trans b JOIN Project_Task t ON t.Task_No = b.Task_No LEFT JOIN Project_Task p ON p.Task_No = t.Parent
  WHERE b.Task_No = p_TaskNo AND b.Trans_Type = p_TransType
  ORDER BY b.WBTrans_Id;
END //

-- BudgetFormTreeControl: the transactions of one type on the task and the tasks under it, newest first.
DROP PROCEDURE IF EXISTS SP_Web_Project_LoadAllocateHistory //
CREATE PROCEDURE SP_Web_Project_LoadAllocateHistory(IN p_TaskNo INT, IN p_TransType INT)
BEGIN
  SELECT b.WBTrans_Id, t.Task_No, t.TaskNm AS Task_Name, b.Trans_Amt, IF(b.Status = 2, 'Approved', 'Pending') AS Status_Name,
    DATE_FORMAT(b.Entry_Date, '%d/%m/%Y') AS Entry_Date, b.User_Name, IFNULL(b.Approved_By, '') AS Approved_By, IFNULL(b.Remark, '') AS Remark
  FROM Project_Task n JOIN Project_Task t ON t.Projno = n.Projno AND t.Tree_Id LIKE CONCAT(n.Tree_Id, '%')
  JOIN WBS_Budget_Trans b ON b.Task_No = t.Task_No
  WHERE n.Task_No = p_TaskNo AND b.Trans_Type = p_TransType
  ORDER BY b.WBTrans_Id DESC;
END //

DROP PROCEDURE IF EXISTS SP_Web_Project_ApproveWbsTransaction //
CREATE PROCEDURE SP_Web_Project_ApproveWbsTransaction(IN p_WBTransId INT, IN p_UserName VARCHAR(100), IN p_CompName VARCHAR(200))
BEGIN
  UPDATE WBS_Budget_Trans SET Status = 2, Approved_By = p_UserName, Approved_On = NOW() WHERE WBTrans_Id = p_WBTransId AND Status = 1;
  SELECT CAST(ROW_COUNT() AS CHAR) AS Result;
END //

DROP PROCEDURE IF EXISTS SP_Web_Project_DeleteWbsTransaction //
CREATE PROCEDURE SP_Web_Project_DeleteWbsTransaction(IN p_WBTransId INT)
BEGIN
  IF EXISTS (SELECT 1 FROM WBS_Budget_Trans WHERE WBTrans_Id = p_WBTransId AND Status = 2) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'An approved budget transaction cannot be deleted';
  END IF;
  DELETE FROM WBS_Budget_Trans WHERE WBTrans_Id = p_WBTransId;
  SELECT CAST(ROW_COUNT() AS CHAR) AS Result;
END //

-- Balances of task p_WBId and the tasks under it.
DROP PROCEDURE IF EXISTS SP_Web_Project_GetWBSBudgetDetails //
CREATE PROCEDURE SP_Web_Project_GetWBSBudgetDetails(IN p_WBId INT)
BEGIN
  SELECT IFNULL(SUM(IF(b.Trans_Type = 1 AND b.Status = 2, b.Trans_Amt, 0)), 0) AS Approved_Budget,
    IFNULL(SUM(IF(b.Trans_Type = 2 AND b.Status = 2, b.Trans_Amt, 0)), 0) AS Release_Approved_Budget,
    IFNULL(SUM(IF(b.Status = 2, IF(b.Trans_Type = 1, b.Trans_Amt, -b.Trans_Amt), 0)), 0) AS Balance_to_Release_Budget,
    0 AS Consumed_Budget
  FROM Project_Task n JOIN Project_Task t ON t.Projno = n.Projno AND t.Tree_Id LIKE CONCAT(n.Tree_Id, '%')
  LEFT JOIN WBS_Budget_Trans b ON b.Task_No = t.Task_No
  WHERE n.Task_No = p_WBId;
END //

-- The task's last approved release and what of it is left (nothing is consumed here).
DROP PROCEDURE IF EXISTS SP_Web_Project_GetCloseWBSBudgetDetails //
CREATE PROCEDURE SP_Web_Project_GetCloseWBSBudgetDetails(IN p_WBId INT)
BEGIN
  SELECT IFNULL(MAX(Trans_Amt), 0) AS LastRelease, 0 AS Consumption, IFNULL(MAX(Trans_Amt), 0) AS Balance
  FROM WBS_Budget_Trans
  WHERE WBTrans_Id = (SELECT MAX(WBTrans_Id) FROM WBS_Budget_Trans WHERE Task_No = p_WBId AND Trans_Type = 2 AND Status = 2);
END //

DROP PROCEDURE IF EXISTS SP_Web_Project_GetReftypeMaster //
CREATE PROCEDURE SP_Web_Project_GetReftypeMaster(IN p_Type INT)
BEGIN
  SELECT Ref_Type_Id, Ref_Type_Name FROM Budget_Ref_Type WHERE Trans_Type = p_Type ORDER BY Ref_Type_Id;
END //

-- BudgetTransactionBrowse, paged (p_PageIndex 0-based): T0 the transactions of the project, under tree id
-- p_TreeNo ('' = all), of type, reference type and status (0 or '' = any), entered between the dates; T1 the total.
DROP PROCEDURE IF EXISTS SP_Web_Project_GetTranscationBrowseData //
CREATE PROCEDURE SP_Web_Project_GetTranscationBrowseData(IN p_ProjectNo INT, IN p_TreeNo VARCHAR(200), IN p_TransactionType VARCHAR(10),
  IN p_ConsumptionType VARCHAR(10), IN p_Status VARCHAR(10), IN p_FromDate DATETIME, IN p_ToDate DATETIME, IN p_PageIndex INT, IN p_PageSize VARCHAR(10))
BEGIN
  DECLARE v_Size INT DEFAULT IFNULL(NULLIF(p_PageSize, ''), 10);
  DECLARE v_Offset INT DEFAULT GREATEST(IFNULL(p_PageIndex, 0), 0) * v_Size;
  DROP TEMPORARY TABLE IF EXISTS tmp_BudgetBrowse;
  CREATE TEMPORARY TABLE tmp_BudgetBrowse AS
  SELECT b.WBTrans_Id AS transid, t.Projno, t.Task_No, t.TaskNm AS Task_Name, t.Tree_Id, b.Trans_Type,
    IF(b.Trans_Type = 1, 'Budget', 'Release') AS Trans_Type_Name, b.Ref_Type, IFNULL(r.Ref_Type_Name, '') AS Ref_Type_Name, b.Trans_Amt,
    b.Status, IF(b.Status = 2, 'Approved', 'Pending') AS Status_Name, DATE_FORMAT(b.Entry_Date, '%d/%m/%Y') AS Entry_Date,
    b.User_Name, IFNULL(b.Approved_By, '') AS Approved_By, IFNULL(DATE_FORMAT(b.ValidTill_Date, '%d/%m/%Y'), '') AS ValidTill_Date,
    IFNULL(b.Remark, '') AS Remark
  FROM WBS_Budget_Trans b JOIN Project_Task t ON t.Task_No = b.Task_No LEFT JOIN Budget_Ref_Type r ON r.Ref_Type_Id = b.Ref_Type
  WHERE t.Projno = p_ProjectNo AND t.Tree_Id LIKE CONCAT(IFNULL(p_TreeNo, ''), '%')
    AND (IFNULL(p_TransactionType, '') IN ('', '0') OR b.Trans_Type = CAST(p_TransactionType AS INT))
    AND (IFNULL(p_ConsumptionType, '') IN ('', '0') OR b.Ref_Type = CAST(p_ConsumptionType AS INT))
    AND (IFNULL(p_Status, '') IN ('', '0') OR b.Status = CAST(p_Status AS INT))
    AND b.Entry_Date >= DATE(p_FromDate) AND b.Entry_Date < DATE(p_ToDate) + INTERVAL 1 DAY
  ORDER BY b.WBTrans_Id DESC;
  SELECT * FROM tmp_BudgetBrowse LIMIT v_Offset, v_Size;
  SELECT COUNT(*) AS TotalRecords FROM tmp_BudgetBrowse;
END //

-- SetBudgetLock: the project's budget lock (4 = the budget pages list the project); the number of projects matched.
DROP PROCEDURE IF EXISTS SP_Web_Project_UpdateChkStatus //
CREATE PROCEDURE SP_Web_Project_UpdateChkStatus(IN p_ProjNo VARCHAR(20), IN p_UseBudgetLock VARCHAR(10), IN p_GUID VARCHAR(20),
  IN p_UserName VARCHAR(100), IN p_HostName VARCHAR(200))
BEGIN
  UPDATE Project_Master SET Use_BudgetLock = CAST(p_UseBudgetLock AS INT), Updated_By = p_UserName, Updated_On = NOW()
  WHERE Projno = CAST(p_ProjNo AS INT) AND GUID = CAST(p_GUID AS INT);
  SELECT COUNT(*) AS Result FROM Project_Master WHERE Projno = CAST(p_ProjNo AS INT) AND GUID = CAST(p_GUID AS INT);
END //

-- ---------------------------------------------------------------- estimate-version print (WBS_Budget)

DROP PROCEDURE IF EXISTS SP_Web_EstimateChangeBrowse_RptEstimateversion_Delete //
CREATE PROCEDURE SP_Web_EstimateChangeBrowse_RptEstimateversion_Delete(IN p_UserName VARCHAR(100), IN p_GUID INT)
BEGIN
  DELETE FROM TempTask_Version WHERE User_Name = p_UserName;
  SELECT ROW_COUNT() AS Result;
END //

DROP PROCEDURE IF EXISTS SP_Web_EstimateChangeBrowse_RptEstimateversion_Insert //
CREATE PROCEDURE SP_Web_EstimateChangeBrowse_RptEstimateversion_Insert(IN p_ItemNo VARCHAR(50), IN p_Name VARCHAR(500), IN p_RowType VARCHAR(5),
  IN p_Ver1Qty VARCHAR(50), IN p_Ver1EstimatedCost VARCHAR(50), IN p_Ver1ActualCost VARCHAR(50), IN p_Ver1Spare VARCHAR(50),
  IN p_Ver2Qty VARCHAR(50), IN p_Ver2EstimatedCost VARCHAR(50), IN p_Ver2ActualCost VARCHAR(50), IN p_Ver2Spare VARCHAR(50),
  IN p_Ver3Qty VARCHAR(50), IN p_Ver3EstimatedCost VARCHAR(50), IN p_Ver3ActualCost VARCHAR(50), IN p_Ver3Spare VARCHAR(50),
  IN p_Ver4Qty VARCHAR(50), IN p_Ver4EstimatedCost VARCHAR(50), IN p_Ver4ActualCost VARCHAR(50), IN p_Ver4Spare VARCHAR(50),
  IN p_UserName VARCHAR(100), IN p_CompName VARCHAR(200), IN p_TreeId VARCHAR(200), IN p_ProjNo INT, IN p_Spare VARCHAR(50))
BEGIN
  INSERT INTO TempTask_Version (Item_No, Name, Row_Type, Ver1Qty, Ver1EstimatedCost, Ver1ActualCost, Ver1Spare, Ver2Qty, Ver2EstimatedCost,
    Ver2ActualCost, Ver2Spare, Ver3Qty, Ver3EstimatedCost, Ver3ActualCost, Ver3Spare, Ver4Qty, Ver4EstimatedCost, Ver4ActualCost, Ver4Spare,
    User_Name, Comp_Name, Tree_Id, Projno, Spare)
  VALUES (p_ItemNo, p_Name, p_RowType, p_Ver1Qty, p_Ver1EstimatedCost, p_Ver1ActualCost, p_Ver1Spare, p_Ver2Qty, p_Ver2EstimatedCost,
    p_Ver2ActualCost, p_Ver2Spare, p_Ver3Qty, p_Ver3EstimatedCost, p_Ver3ActualCost, p_Ver3Spare, p_Ver4Qty, p_Ver4EstimatedCost, p_Ver4ActualCost,
    p_Ver4Spare, p_UserName, p_CompName, p_TreeId, p_ProjNo, p_Spare);
  SELECT ROW_COUNT() AS Result;
END //

-- ---------------------------------------------------------------- purchase control (PurchaseControl)

DROP PROCEDURE IF EXISTS SP_Web_PurchaseControl_GetProjectList //
CREATE PROCEDURE SP_Web_PurchaseControl_GetProjectList(IN p_LibNo INT, IN p_RoleId VARCHAR(50), IN p_UserId VARCHAR(50), IN p_GUID INT)
BEGIN
  SELECT Projnm AS ProjNM, Projno AS ProjNo FROM Project_Master WHERE GUID = p_GUID AND Lib_No = p_LibNo ORDER BY Projnm;
END //

-- Paged (0-based): T0 one row per project of the list p_ProjNo (",12,15") and material (p_MaterialNo, or every material
-- under group tree id p_TreeId), its project rate and tax or else the library's; T1 the total.
DROP PROCEDURE IF EXISTS SP_Web_PurchaseControl_Materials //
CREATE PROCEDURE SP_Web_PurchaseControl_Materials(IN p_ProjNo VARCHAR(4000), IN p_MaterialNo INT, IN p_TreeId VARCHAR(500), IN p_PageIndex INT, IN p_PageSize INT)
BEGIN
  DECLARE v_Offset INT DEFAULT GREATEST(IFNULL(p_PageIndex, 0), 0) * p_PageSize;
  DROP TEMPORARY TABLE IF EXISTS tmp_PurchaseControl;
  CREATE TEMPORARY TABLE tmp_PurchaseControl AS
  SELECT p.Projno AS ProjNo, p.Projnm AS ProjNM, m.Material_No, m.Material_Name AS Name, IFNULL(u.Unit_Name, '') AS Unit_Name,
    0 AS Inspection_Lead_Time, m.Price AS Library_Rate, IFNULL(c.Rate, m.Price_Basic) AS Rate,
    IFNULL(c.Tax_Scheme_Id, IFNULL(m.Tax_Scheme_Id, 0)) AS Tax_Scheme_Id, IFNULL(c.Tax_Amount, m.Tax_Amt) AS Tax_Amount,
    IFNULL(c.Price_Including_Tax, m.Price) AS Price_Including_Tax
  FROM Project_Master p JOIN Material_Library m ON m.Lib_No = p.Lib_No
  LEFT JOIN Unit_Lib u ON u.Unit_No = m.Unit_Technical
  LEFT JOIN Purchase_Control c ON c.Projno = p.Projno AND c.Material_No = m.Material_No
  WHERE FIND_IN_SET(CAST(p.Projno AS CHAR), IFNULL(p_ProjNo, '')) > 0 AND m.Lib_childpresent = 0
    AND (m.Material_No = p_MaterialNo OR (p_TreeId <> '' AND m.Tree_Id LIKE CONCAT(p_TreeId, '%')))
  ORDER BY p.Projnm, m.Material_Name;
  SELECT * FROM tmp_PurchaseControl LIMIT v_Offset, p_PageSize;
  SELECT COUNT(*) AS TotalRecords FROM tmp_PurchaseControl;
END //

DROP PROCEDURE IF EXISTS SP_Web_PurchaseControl_GetMaterialPurchaseControl //
CREATE PROCEDURE SP_Web_PurchaseControl_GetMaterialPurchaseControl(IN p_ProjNo VARCHAR(4000), IN p_MaterialNo INT, IN p_PageIndex INT, IN p_PageSize INT)
BEGIN
  CALL SP_Web_PurchaseControl_Materials(p_ProjNo, p_MaterialNo, '', p_PageIndex, p_PageSize);
END //

DROP PROCEDURE IF EXISTS SP_Web_PurchaseControl_GetMaterialGroupPurchaseControl //
CREATE PROCEDURE SP_Web_PurchaseControl_GetMaterialGroupPurchaseControl(IN p_ProjNo VARCHAR(4000), IN p_TreeId VARCHAR(500), IN p_PageIndex INT,
  IN p_PageSize INT, IN p_GUID INT)
BEGIN
  CALL SP_Web_PurchaseControl_Materials(p_ProjNo, 0, p_TreeId, p_PageIndex, p_PageSize);
END //

DROP PROCEDURE IF EXISTS SP_Web_PurchaseControl_Labours //
CREATE PROCEDURE SP_Web_PurchaseControl_Labours(IN p_ProjNo VARCHAR(4000), IN p_LabourNo INT, IN p_TreeId VARCHAR(500), IN p_PageIndex INT, IN p_PageSize INT)
BEGIN
  DECLARE v_Offset INT DEFAULT GREATEST(IFNULL(p_PageIndex, 0), 0) * p_PageSize;
  DROP TEMPORARY TABLE IF EXISTS tmp_LabourControl;
  CREATE TEMPORARY TABLE tmp_LabourControl AS
  SELECT p.Projno AS ProjNo, p.Projnm AS ProjNM, l.Labour_No, l.Labour_Name AS Name, IFNULL(u.Unit_Name, '') AS Unit_Name,
    l.Labour_Rate AS Library_Rate, IFNULL(c.Rate, l.LabourRate_Basic) AS Rate, IFNULL(c.Tax_Scheme_Id, l.Tax_Scheme_Id) AS Tax_Scheme_Id,
    IFNULL(c.Tax_Amount, l.Tax_Amt) AS Tax_Amount, IFNULL(c.Price_Including_Tax, l.Labour_Rate) AS Price_Including_Tax
  FROM Project_Master p JOIN Labour_Lib l ON l.Lib_No = p.Lib_No
  LEFT JOIN Unit_Lib u ON u.Unit_No = l.Unit_No
  LEFT JOIN Labour_Control c ON c.Projno = p.Projno AND c.Labour_No = l.Labour_No
  WHERE FIND_IN_SET(CAST(p.Projno AS CHAR), IFNULL(p_ProjNo, '')) > 0 AND l.Lib_Child_No = 0
    AND (l.Labour_No = p_LabourNo OR (p_TreeId <> '' AND l.Tree_Id LIKE CONCAT(p_TreeId, '%')))
  ORDER BY p.Projnm, l.Labour_Name;
  SELECT * FROM tmp_LabourControl LIMIT v_Offset, p_PageSize;
  SELECT COUNT(*) AS TotalRecords FROM tmp_LabourControl;
END //

DROP PROCEDURE IF EXISTS SP_Web_PurchaseControl_GetLabourPurchaseControl //
CREATE PROCEDURE SP_Web_PurchaseControl_GetLabourPurchaseControl(IN p_ProjNo VARCHAR(4000), IN p_LabourNo INT, IN p_PageIndex INT, IN p_PageSize INT)
BEGIN
  CALL SP_Web_PurchaseControl_Labours(p_ProjNo, p_LabourNo, '', p_PageIndex, p_PageSize);
END //

DROP PROCEDURE IF EXISTS SP_Web_PurchaseControl_GetLabourGroupPurchaseControl //
CREATE PROCEDURE SP_Web_PurchaseControl_GetLabourGroupPurchaseControl(IN p_ProjNo VARCHAR(4000), IN p_TreeId VARCHAR(500), IN p_PageIndex INT,
  IN p_PageSize INT, IN p_GUID INT)
BEGIN
  CALL SP_Web_PurchaseControl_Labours(p_ProjNo, 0, p_TreeId, p_PageIndex, p_PageSize);
END //

-- The page's other values (p_Value4 ... p_Value22: 1 and zeros) are not kept.
DROP PROCEDURE IF EXISTS SP_Web_PurchaseControl_InsertUpdatePurchaseControl //
CREATE PROCEDURE SP_Web_PurchaseControl_InsertUpdatePurchaseControl(IN p_NodeMaterialNo INT, IN p_LibNo INT, IN p_MaterialNo INT, IN p_ProjNo INT,
  IN p_Value4 INT, IN p_Value5 INT, IN p_Value6 INT, IN p_Value7 INT, IN p_Value8 INT, IN p_Value9 INT, IN p_Value10 INT, IN p_Value11 INT,
  IN p_UserName VARCHAR(100), IN p_CompName VARCHAR(200), IN p_EntryDate DATETIME, IN p_Value15 INT, IN p_PriceIncludingTax DECIMAL(18,2),
  IN p_Value17 INT, IN p_Value18 INT, IN p_Value19 INT, IN p_Value20 INT, IN p_Value21 INT, IN p_Value22 INT, IN p_Rate DECIMAL(18,2),
  IN p_TaxSchemeId INT, IN p_TaxAmount DECIMAL(18,2))
BEGIN
  INSERT INTO Purchase_Control (Projno, Material_No, Lib_No, Rate, Tax_Scheme_Id, Tax_Amount, Price_Including_Tax, User_Name, Comp_Name, Entry_Date)
  VALUES (p_ProjNo, p_MaterialNo, p_LibNo, p_Rate, p_TaxSchemeId, p_TaxAmount, p_PriceIncludingTax, p_UserName, p_CompName, p_EntryDate)
  ON DUPLICATE KEY UPDATE Rate = p_Rate, Tax_Scheme_Id = p_TaxSchemeId, Tax_Amount = p_TaxAmount, Price_Including_Tax = p_PriceIncludingTax,
    User_Name = p_UserName, Comp_Name = p_CompName, Entry_Date = p_EntryDate;
  SELECT ROW_COUNT() AS Result;
END //

DROP PROCEDURE IF EXISTS SP_Web_PurchaseControl_InsertUpdateLabourControl //
CREATE PROCEDURE SP_Web_PurchaseControl_InsertUpdateLabourControl(IN p_LabourNo INT, IN p_ProjNo INT, IN p_Value2 INT, IN p_Value3 INT, IN p_Value4 INT,
  IN p_PriceIncludingTax DECIMAL(18,2), IN p_UserName VARCHAR(100), IN p_CompName VARCHAR(200), IN p_EntryDate DATETIME, IN p_Rate DECIMAL(18,2),
  IN p_TaxSchemeId INT, IN p_TaxAmount DECIMAL(18,2))
BEGIN
  INSERT INTO Labour_Control (Projno, Labour_No, Rate, Tax_Scheme_Id, Tax_Amount, Price_Including_Tax, User_Name, Comp_Name, Entry_Date)
  VALUES (p_ProjNo, p_LabourNo, p_Rate, p_TaxSchemeId, p_TaxAmount, p_PriceIncludingTax, p_UserName, p_CompName, p_EntryDate)
  ON DUPLICATE KEY UPDATE Rate = p_Rate, Tax_Scheme_Id = p_TaxSchemeId, Tax_Amount = p_TaxAmount, Price_Including_Tax = p_PriceIncludingTax,
    User_Name = p_UserName, Comp_Name = p_CompName, Entry_Date = p_EntryDate;
  SELECT ROW_COUNT() AS Result;
END //

DELIMITER ;
