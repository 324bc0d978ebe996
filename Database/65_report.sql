-- Reports: the engineering reports page (EngineeringReports) and its Excel exports, the variance work table the
-- variance reports read (Rpt_taskvariance), the date types of its filter, the balance-cost project selection
-- (BalanceCostReport), the MIS planning rows (MisHome) and the cost breakup charts (HighchartService). Estimated
-- cost = Qty_Required * Rate of a task's material, labour and equipment; "original" = the same in the project's first
-- estimate version (60_estimate.sql); actual cost = approved budget releases (61_budget.sql) for material purchase
-- (material), work orders (labour) and site expense (equipment).

-- Date types of the report filter: Apply_Type 1 variance reports (13-16), 2 engineering reports (1-8).
CREATE TABLE IF NOT EXISTS Report_Date_Type (
  Apply_Type INT NOT NULL,
  Id INT NOT NULL,
  DateType VARCHAR(50) NOT NULL,
  PRIMARY KEY (Apply_Type, Id)
);

-- Columns of each Excel export (T3 of the export layout).
CREATE TABLE IF NOT EXISTS Report_Column (
  Report_File VARCHAR(50) NOT NULL,
  SeqNo INT NOT NULL,
  Column_Name VARCHAR(50) NOT NULL,
  Datatype VARCHAR(20) NOT NULL,
  DataFormat VARCHAR(20) NOT NULL DEFAULT '',
  Colwidth INT NOT NULL DEFAULT 0,
  PRIMARY KEY (Report_File, SeqNo)
);

-- Variance rows per user and machine (TaskVaraince_Insert): Type_Id 0 task category (Taskno = category code, as
-- the viewer filters), 1 material/labour/equipment category.
CREATE TABLE IF NOT EXISTS Rpt_taskvariance (
  Id INT AUTO_INCREMENT PRIMARY KEY,
  hostname VARCHAR(200) NOT NULL,
  login_name VARCHAR(100) NOT NULL,
  GUID INT NOT NULL,
  Type_Id INT NOT NULL,
  Projno INT NOT NULL,
  Taskno INT NOT NULL DEFAULT 0,
  Category_Name VARCHAR(200) NOT NULL DEFAULT '',
  Task_Name VARCHAR(300) NOT NULL DEFAULT '',
  Item_Type VARCHAR(20) NOT NULL DEFAULT '',
  Item_Name VARCHAR(200) NOT NULL DEFAULT '',
  Orig_Amount DECIMAL(18,2) NOT NULL DEFAULT 0,
  Est_Amount DECIMAL(18,2) NOT NULL DEFAULT 0,
  Amt_Without_Tax TINYINT NOT NULL DEFAULT 0,
  KEY (login_name, hostname)
);

-- The projects chosen for the balance-cost report of an organisation.
CREATE TABLE IF NOT EXISTS Rpt_BalanceCost_Project (
  GUID INT NOT NULL,
  Projno INT NOT NULL,
  Projnm VARCHAR(200) NOT NULL,
  PRIMARY KEY (GUID, Projno)
);

INSERT IGNORE INTO Report_Date_Type (Apply_Type, Id, DateType) VALUES
  (1, 1, 'Planned Start'), (1, 2, 'Planned Finish'), (1, 3, 'Actual Start'), (1, 4, 'Completion'),
  (2, 1, 'Planned Start'), (2, 2, 'Planned Finish'), (2, 3, 'Actual Start'), (2, 4, 'Completion');

INSERT IGNORE INTO Report_Column (Report_File, SeqNo, Column_Name, Datatype, DataFormat, Colwidth) VALUES
  ('TaskDetails', 1, 'Tree Id', 'Text', '', 15), ('TaskDetails', 2, 'Task', 'Text', '', 40), ('TaskDetails', 3, 'Unit', 'Text', '', 10),
  ('TaskDetails', 4, 'Quantity', 'Money', '0.00', 12), ('TaskDetails', 5, 'Status', 'Text', '', 12),
  ('TaskDetails', 6, 'Start Date', 'DateTime', 'dd/MM/yyyy', 12), ('TaskDetails', 7, 'Finish Date', 'DateTime', 'dd/MM/yyyy', 12),
  ('MaterialRequirements', 1, 'Task', 'Text', '', 35), ('MaterialRequirements', 2, 'Material', 'Text', '', 35), ('MaterialRequirements', 3, 'Unit', 'Text', '', 10),
  ('MaterialRequirements', 4, 'Quantity', 'Money', '0.00', 12), ('MaterialRequirements', 5, 'Rate', 'Money', '0.00', 12), ('MaterialRequirements', 6, 'Amount', 'Money', '0.00', 14),
  ('LabourRequirements', 1, 'Task', 'Text', '', 35), ('LabourRequirements', 2, 'Labour', 'Text', '', 35), ('LabourRequirements', 3, 'Unit', 'Text', '', 10),
  ('LabourRequirements', 4, 'Quantity', 'Money', '0.00', 12), ('LabourRequirements', 5, 'Rate', 'Money', '0.00', 12), ('LabourRequirements', 6, 'Amount', 'Money', '0.00', 14),
  ('EquipmentRequirements', 1, 'Task', 'Text', '', 35), ('EquipmentRequirements', 2, 'Equipment', 'Text', '', 35), ('EquipmentRequirements', 3, 'Unit', 'Text', '', 10),
  ('EquipmentRequirements', 4, 'Quantity', 'Money', '0.00', 12), ('EquipmentRequirements', 5, 'Rate', 'Money', '0.00', 12), ('EquipmentRequirements', 6, 'Amount', 'Money', '0.00', 14),
  ('TotalEstimate', 1, 'Task', 'Text', '', 40), ('TotalEstimate', 2, 'Material Cost', 'Money', '0.00', 14), ('TotalEstimate', 3, 'Labour Cost', 'Money', '0.00', 14),
  ('TotalEstimate', 4, 'Equipment Cost', 'Money', '0.00', 14), ('TotalEstimate', 5, 'Total', 'Money', '0.00', 14),
  ('MaterialVariation', 1, 'Material', 'Text', '', 35), ('MaterialVariation', 2, 'Unit', 'Text', '', 10), ('MaterialVariation', 3, 'Original Quantity', 'Money', '0.00', 14),
  ('MaterialVariation', 4, 'Estimated Quantity', 'Money', '0.00', 14), ('MaterialVariation', 5, 'Variation', 'Money', '0.00', 14),
  ('ItemRate', 1, 'Task', 'Text', '', 40), ('ItemRate', 2, 'Unit', 'Text', '', 10), ('ItemRate', 3, 'Quantity', 'Money', '0.00', 12),
  ('ItemRate', 4, 'Rate', 'Money', '0.00', 12), ('ItemRate', 5, 'Amount', 'Money', '0.00', 14),
  ('Dependencies', 1, 'Task', 'Text', '', 40), ('Dependencies', 2, 'Depends On', 'Text', '', 40),
  ('MaterialConsumption', 1, 'Material', 'Text', '', 35), ('MaterialConsumption', 2, 'Unit', 'Text', '', 10), ('MaterialConsumption', 3, 'Quantity', 'Money', '0.00', 14),
  ('MaterialConsumption', 4, 'Quantity / Sft.', 'Money', '0.0000', 14),
  ('MaterialCostBreakup', 1, 'Material Category', 'Text', '', 35), ('MaterialCostBreakup', 2, 'Estimated Cost', 'Money', '0.00', 14), ('MaterialCostBreakup', 3, 'Estimated Cost / Sft.', 'Money', '0.00', 14),
  ('LabourCostBreakup', 1, 'Labour Category', 'Text', '', 35), ('LabourCostBreakup', 2, 'Estimated Cost', 'Money', '0.00', 14), ('LabourCostBreakup', 3, 'Estimated Cost / Sft.', 'Money', '0.00', 14),
  ('DirectCost', 1, 'Task', 'Text', '', 40), ('DirectCost', 2, 'Material Cost', 'Money', '0.00', 14), ('DirectCost', 3, 'Labour Cost', 'Money', '0.00', 14),
  ('DirectCost', 4, 'Equipment Cost', 'Money', '0.00', 14), ('DirectCost', 5, 'Total', 'Money', '0.00', 14), ('DirectCost', 6, 'Cost / Sft.', 'Money', '0.00', 14),
  ('TaskCategoryVariance', 1, 'Category', 'Text', '', 30), ('TaskCategoryVariance', 2, 'Task', 'Text', '', 35), ('TaskCategoryVariance', 3, 'Original Amount', 'Money', '0.00', 14),
  ('TaskCategoryVariance', 4, 'Estimated Amount', 'Money', '0.00', 14), ('TaskCategoryVariance', 5, 'Variance', 'Money', '0.00', 14),
  ('TaskCategoryVarianceSummary', 1, 'Category', 'Text', '', 30), ('TaskCategoryVarianceSummary', 2, 'Original Amount', 'Money', '0.00', 14),
  ('TaskCategoryVarianceSummary', 3, 'Estimated Amount', 'Money', '0.00', 14), ('TaskCategoryVarianceSummary', 4, 'Variance', 'Money', '0.00', 14),
  ('ResourceCategoryVariance', 1, 'Type', 'Text', '', 12), ('ResourceCategoryVariance', 2, 'Category', 'Text', '', 30), ('ResourceCategoryVariance', 3, 'Original Amount', 'Money', '0.00', 14),
  ('ResourceCategoryVariance', 4, 'Estimated Amount', 'Money', '0.00', 14), ('ResourceCategoryVariance', 5, 'Variance', 'Money', '0.00', 14),
  ('ResourceCategoryVarianceDetails', 1, 'Type', 'Text', '', 12), ('ResourceCategoryVarianceDetails', 2, 'Category', 'Text', '', 30), ('ResourceCategoryVarianceDetails', 3, 'Item', 'Text', '', 35),
  ('ResourceCategoryVarianceDetails', 4, 'Original Amount', 'Money', '0.00', 14), ('ResourceCategoryVarianceDetails', 5, 'Estimated Amount', 'Money', '0.00', 14),
  ('ResourceCategoryVarianceDetails', 6, 'Variance', 'Money', '0.00', 14);

DELIMITER //

-- ---------------------------------------------------------------- shared steps of the reports

-- Rpt_Task: the project's tasks under the tree id, of the statuses listed ("4,1,2,3,"; empty = all) and, for a date
-- type (1 planned start, 2 planned finish, 3 actual start, 4 completion; 0 = none), dated within the range.
DROP PROCEDURE IF EXISTS SP_Web_Report_Tasks //
CREATE PROCEDURE SP_Web_Report_Tasks(IN p_ProjNo INT, IN p_TreeId VARCHAR(200), IN p_DateType INT, IN p_FromDate DATETIME, IN p_ToDate DATETIME, IN p_StatusList VARCHAR(100))
BEGIN
  DROP TEMPORARY TABLE IF EXISTS Rpt_Task;
  CREATE TEMPORARY TABLE Rpt_Task AS
  SELECT t.Task_No, t.Projno, t.Tree_Id, t.Seq_No, t.TaskNm, t.Task_Type, t.Lib_Task_No, t.Unit_Code, t.VolOfWork, t.Status, t.Start_Date,
    t.Finish_Date, t.Est_Rate, t.Est_Amount
  FROM Project_Task t
  WHERE t.Projno = p_ProjNo AND t.Tree_Id LIKE CONCAT(IFNULL(p_TreeId, ''), '%')
    AND (IFNULL(p_StatusList, '') = '' OR FIND_IN_SET(t.Status, p_StatusList) > 0)
    AND (IFNULL(p_DateType, 0) = 0 OR DATE(ELT(p_DateType, t.Start_Date, t.Finish_Date, t.ActualStart_Date, t.Completion_Date)) BETWEEN DATE(p_FromDate) AND DATE(p_ToDate));
END //

-- Rpt_Item: the material (2), labour (3) and equipment (4) rows of the Rpt_Task tasks, with the category and unit of
-- the library item, the current estimate and the quantity and rate in the project's first estimate version.
DROP PROCEDURE IF EXISTS SP_Web_Report_Items //
CREATE PROCEDURE SP_Web_Report_Items(IN p_ProjNo INT)
BEGIN
  DECLARE v_Version INT DEFAULT (SELECT Version_Id FROM Estimate_Version WHERE Projno = p_ProjNo ORDER BY Version_No LIMIT 1);
  DROP TEMPORARY TABLE IF EXISTS Rpt_Item;
  CREATE TEMPORARY TABLE Rpt_Item AS
  SELECT m.Task_No, 2 AS Item_Type, m.Material_No AS Item_No, l.Material_Name AS Item_Name, IFNULL(c.Mcat_Name, '') AS Category,
    IFNULL(u.Unit_Name, '') AS Unit, m.Qty_Required AS Qty, m.Rate
  FROM Project_Task_Material m JOIN Rpt_Task t ON t.Task_No = m.Task_No JOIN Material_Library l ON l.Material_No = m.Material_No
  LEFT JOIN Material_Category c ON c.MCat_Id = l.MCat1_Id LEFT JOIN Unit_Lib u ON u.Unit_No = l.Unit_Technical
  UNION ALL
  SELECT b.Task_No, 3, b.Labour_No, l.Labour_Name, IFNULL(c.Cat_Name, ''), IFNULL(u.Unit_Name, ''), b.Qty_Required, b.Rate
  FROM Project_Task_Labour b JOIN Rpt_Task t ON t.Task_No = b.Task_No JOIN Labour_Lib l ON l.Labour_No = b.Labour_No
  LEFT JOIN Labour_Category c ON c.Cat_Id = l.LCat1 LEFT JOIN Unit_Lib u ON u.Unit_No = l.Unit_No
  UNION ALL
  SELECT e.Task_No, 4, e.Equip_No, l.Equip_Name, '', IFNULL(u.Unit_Name, ''), e.Qty_Required, e.Rate
  FROM Project_Task_Equipment e JOIN Rpt_Task t ON t.Task_No = e.Task_No JOIN Equipment_Lib l ON l.Equip_No = e.Equip_No
  LEFT JOIN Unit_Lib u ON u.Unit_No = l.Unit_No;
  ALTER TABLE Rpt_Item ADD COLUMN Orig_Qty DECIMAL(18,4) NOT NULL DEFAULT 0, ADD COLUMN Orig_Rate DECIMAL(18,2) NOT NULL DEFAULT 0;
  UPDATE Rpt_Item i JOIN Estimate_Version_Item v ON v.Version_Id = v_Version AND v.Task_No = i.Task_No AND v.Item_Type = i.Item_Type AND v.Item_No = i.Item_No
  SET i.Orig_Qty = v.Qty, i.Orig_Rate = v.Rate;
END //

-- The 4-table export layout of the rows in Rpt_Rows (Row_No gives the order): T0 Total_Pages, ReportFileName,
-- LogoFilePath; T1 the organisation, the title and the captions given; T2 the page's rows (1000 a page);
-- T3 the report's columns.
DROP PROCEDURE IF EXISTS SP_Web_Report_Page //
CREATE PROCEDURE SP_Web_Report_Page(IN p_File VARCHAR(50), IN p_GUID INT, IN p_Title VARCHAR(300), IN p_Caption1 VARCHAR(500), IN p_Caption2 VARCHAR(500), IN p_PageNo INT)
BEGIN
  DECLARE v_Offset INT DEFAULT (GREATEST(IFNULL(p_PageNo, 1), 1) - 1) * 1000;
  SELECT GREATEST(CEILING(COUNT(*) / 1000), 1) AS Total_Pages, p_File AS ReportFileName, '' AS LogoFilePath FROM Rpt_Rows;
  SELECT Org_Name AS Header FROM Organisation WHERE GUID = p_GUID
  UNION ALL SELECT p_Title FROM DUAL
  UNION ALL SELECT p_Caption1 FROM DUAL WHERE IFNULL(p_Caption1, '') <> ''
  UNION ALL SELECT p_Caption2 FROM DUAL WHERE IFNULL(p_Caption2, '') <> '';
  SELECT * FROM Rpt_Rows ORDER BY Row_No LIMIT v_Offset, 1000;
  SELECT Column_Name, SeqNo, Datatype, DataFormat, Colwidth FROM Report_Column WHERE Report_File = p_File ORDER BY SeqNo;
END //

-- ---------------------------------------------------------------- ReportsDL

-- Stores each task's estimated amount (its items; a group sums the tasks under it) and rate per unit of work.
DROP PROCEDURE IF EXISTS SP_Web_Reports_UpdateEstimatedCost //
CREATE PROCEDURE SP_Web_Reports_UpdateEstimatedCost(IN p_ProjectId INT)
BEGIN
  UPDATE Project_Task t SET t.Est_Amount =
    IFNULL((SELECT SUM(m.Qty_Required * m.Rate) FROM Project_Task_Material m JOIN Project_Task s ON s.Task_No = m.Task_No WHERE s.Projno = t.Projno AND s.Tree_Id LIKE CONCAT(t.Tree_Id, '%')), 0)
    + IFNULL((SELECT SUM(b.Qty_Required * b.Rate) FROM Project_Task_Labour b JOIN Project_Task s ON s.Task_No = b.Task_No WHERE s.Projno = t.Projno AND s.Tree_Id LIKE CONCAT(t.Tree_Id, '%')), 0)
    + IFNULL((SELECT SUM(e.Qty_Required * e.Rate) FROM Project_Task_Equipment e JOIN Project_Task s ON s.Task_No = e.Task_No WHERE s.Projno = t.Projno AND s.Tree_Id LIKE CONCAT(t.Tree_Id, '%')), 0)
  WHERE t.Projno = p_ProjectId;
  UPDATE Project_Task SET Est_Rate = IF(VolOfWork > 0, Est_Amount / VolOfWork, 0) WHERE Projno = p_ProjectId;
  SELECT COUNT(*) AS Updated FROM Project_Task WHERE Projno = p_ProjectId;
END //

DROP PROCEDURE IF EXISTS SP_Web_Reports_GetCategoryListLibraryWise //
CREATE PROCEDURE SP_Web_Reports_GetCategoryListLibraryWise(IN p_LibNo INT)
BEGIN
  SELECT Category_Name, Category_Code FROM Task_Category WHERE Lib_No = p_LibNo AND Cat_Type_Id = 1 ORDER BY Category_Name;
END //

DROP PROCEDURE IF EXISTS SP_Web_Reports_GetOnApply //
CREATE PROCEDURE SP_Web_Reports_GetOnApply(IN p_Type INT)
BEGIN
  SELECT Id, DateType FROM Report_Date_Type WHERE Apply_Type = p_Type ORDER BY Id;
END //

DROP PROCEDURE IF EXISTS SP_Web_Reports_GetTaskName //
CREATE PROCEDURE SP_Web_Reports_GetTaskName(IN p_TaskNo INT)
BEGIN
  SELECT TaskNm FROM Project_Task WHERE Task_No = p_TaskNo;
END //

-- Replaces the user's variance rows on this machine with those of the task (0 = the whole project) and the tasks under
-- it that pass the filter: per task with its task category (type 0), or per material/labour/equipment item with
-- its category (type 1); original = first estimate version.
DROP PROCEDURE IF EXISTS SP_Web_Reports_TaskVaraince_Insert //
CREATE PROCEDURE SP_Web_Reports_TaskVaraince_Insert(IN p_TaskNo INT, IN p_LoginName VARCHAR(100), IN p_TypeId INT, IN p_ProjectId INT,
  IN p_HostName VARCHAR(200), IN p_Status VARCHAR(100), IN p_DateType INT, IN p_FromDate DATETIME, IN p_ToDate DATETIME, IN p_GUID INT, IN p_AmtWithoutTax INT)
BEGIN
  DECLARE v_TreeId VARCHAR(200) DEFAULT IFNULL((SELECT Tree_Id FROM Project_Task WHERE Task_No = p_TaskNo AND Projno = p_ProjectId), CONCAT(p_ProjectId, '.'));
  CALL SP_Web_Report_Tasks(p_ProjectId, v_TreeId, p_DateType, p_FromDate, p_ToDate, p_Status);
  CALL SP_Web_Report_Items(p_ProjectId);
  DELETE FROM Rpt_taskvariance WHERE login_name = p_LoginName AND hostname = p_HostName AND GUID = p_GUID;
  IF p_TypeId = 0 THEN
    INSERT INTO Rpt_taskvariance (hostname, login_name, GUID, Type_Id, Projno, Taskno, Category_Name, Task_Name, Orig_Amount, Est_Amount, Amt_Without_Tax)
    SELECT p_HostName, p_LoginName, p_GUID, 0, p_ProjectId, IFNULL(c.Category_Code, 0), IFNULL(c.Category_Name, ''), t.TaskNm,
      IFNULL(SUM(i.Orig_Qty * i.Orig_Rate), 0), IFNULL(SUM(i.Qty * i.Rate), 0), p_AmtWithoutTax
    FROM Rpt_Task t LEFT JOIN Task_Lib l ON l.Lib_Task_No = t.Lib_Task_No LEFT JOIN Task_Category c ON c.Category_Code = l.Category_Code
    LEFT JOIN Rpt_Item i ON i.Task_No = t.Task_No
    WHERE t.Task_Type = 4 GROUP BY t.Task_No, c.Category_Code, c.Category_Name, t.TaskNm;
  ELSE
    INSERT INTO Rpt_taskvariance (hostname, login_name, GUID, Type_Id, Projno, Category_Name, Task_Name, Item_Type, Item_Name, Orig_Amount, Est_Amount, Amt_Without_Tax)
    SELECT p_HostName, p_LoginName, p_GUID, 1, p_ProjectId, i.Category, t.TaskNm, ELT(i.Item_Type - 1, 'Material', 'Labour', 'Equipment'), i.Item_Name,
      i.Orig_Qty * i.Orig_Rate, i.Qty * i.Rate, p_AmtWithoutTax
    FROM Rpt_Item i JOIN Rpt_Task t ON t.Task_No = i.Task_No;
  END IF;
  SELECT COUNT(*) AS Inserted FROM Rpt_taskvariance WHERE login_name = p_LoginName AND hostname = p_HostName AND GUID = p_GUID;
END //

-- ---------------------------------------------------------------- Excel exports of reports 1-8 (TaskDL.SP_ExportEngineering_Reports)

DROP PROCEDURE IF EXISTS SP_ENGG_ExpRpt_TaskDetail //
CREATE PROCEDURE SP_ENGG_ExpRpt_TaskDetail(IN p_ProjNo INT, IN p_TreeId VARCHAR(200), IN p_DateType INT, IN p_FromDate DATETIME, IN p_ToDate DATETIME, IN p_StatusList VARCHAR(100), IN p_PageNo INT)
BEGIN
  CALL SP_Web_Report_Tasks(p_ProjNo, p_TreeId, p_DateType, p_FromDate, p_ToDate, p_StatusList);
  DROP TEMPORARY TABLE IF EXISTS Rpt_Rows;
  CREATE TEMPORARY TABLE Rpt_Rows (Row_No INT AUTO_INCREMENT PRIMARY KEY)
  SELECT t.Tree_Id AS `Tree Id`, t.TaskNm AS `Task`, IFNULL(u.Unit_Name, '') AS `Unit`, t.VolOfWork AS `Quantity`,
    ELT(t.Status, 'Tentative', 'Normal', 'Confirmed', 'Started', 'Completed') AS `Status`, t.Start_Date AS `Start Date`, t.Finish_Date AS `Finish Date`
  FROM Rpt_Task t LEFT JOIN Unit_Lib u ON u.Unit_No = t.Unit_Code ORDER BY t.Tree_Id;
  CALL SP_Web_Report_Page('TaskDetails', (SELECT GUID FROM Project_Master WHERE Projno = p_ProjNo), 'Task Details', (SELECT Projnm FROM Project_Master WHERE Projno = p_ProjNo), '', p_PageNo);
END //

DROP PROCEDURE IF EXISTS SP_Web_Report_Requirements //
CREATE PROCEDURE SP_Web_Report_Requirements(IN p_ItemType INT, IN p_File VARCHAR(50), IN p_Title VARCHAR(100), IN p_ProjNo INT, IN p_TreeId VARCHAR(200), IN p_DateType INT,
  IN p_FromDate DATETIME, IN p_ToDate DATETIME, IN p_StatusList VARCHAR(100), IN p_PageNo INT)
BEGIN
  CALL SP_Web_Report_Tasks(p_ProjNo, p_TreeId, p_DateType, p_FromDate, p_ToDate, p_StatusList);
  CALL SP_Web_Report_Items(p_ProjNo);
  DROP TEMPORARY TABLE IF EXISTS Rpt_Rows;
  CREATE TEMPORARY TABLE Rpt_Rows (Row_No INT AUTO_INCREMENT PRIMARY KEY)
  SELECT t.TaskNm AS `Task`, i.Item_Name AS `Material`, i.Item_Name AS `Labour`, i.Item_Name AS `Equipment`, i.Unit AS `Unit`, i.Qty AS `Quantity`,
    i.Rate AS `Rate`, ROUND(i.Qty * i.Rate, 2) AS `Amount`
  FROM Rpt_Item i JOIN Rpt_Task t ON t.Task_No = i.Task_No WHERE i.Item_Type = p_ItemType ORDER BY t.Tree_Id, i.Item_Name;
  CALL SP_Web_Report_Page(p_File, (SELECT GUID FROM Project_Master WHERE Projno = p_ProjNo), p_Title, (SELECT Projnm FROM Project_Master WHERE Projno = p_ProjNo), '', p_PageNo);
END //

DROP PROCEDURE IF EXISTS SP_ENGG_ExpRpt_MatReqTaskwise //
CREATE PROCEDURE SP_ENGG_ExpRpt_MatReqTaskwise(IN p_ProjNo INT, IN p_TreeId VARCHAR(200), IN p_DateType INT, IN p_FromDate DATETIME, IN p_ToDate DATETIME, IN p_StatusList VARCHAR(100), IN p_PageNo INT)
BEGIN
  CALL SP_Web_Report_Requirements(2, 'MaterialRequirements', 'Material Requirements Taskwise', p_ProjNo, p_TreeId, p_DateType, p_FromDate, p_ToDate, p_StatusList, p_PageNo);
END //

DROP PROCEDURE IF EXISTS SP_ENGG_ExpRpt_LabReqTaskwise //
CREATE PROCEDURE SP_ENGG_ExpRpt_LabReqTaskwise(IN p_ProjNo INT, IN p_TreeId VARCHAR(200), IN p_DateType INT, IN p_FromDate DATETIME, IN p_ToDate DATETIME, IN p_StatusList VARCHAR(100), IN p_PageNo INT)
BEGIN
  CALL SP_Web_Report_Requirements(3, 'LabourRequirements', 'Labour Requirements Taskwise', p_ProjNo, p_TreeId, p_DateType, p_FromDate, p_ToDate, p_StatusList, p_PageNo);
END //

DROP PROCEDURE IF EXISTS SP_ENGG_ExpRpt_EqpReqTaskwise //
CREATE PROCEDURE SP_ENGG_ExpRpt_EqpReqTaskwise(IN p_ProjNo INT, IN p_TreeId VARCHAR(200), IN p_DateType INT, IN p_FromDate DATETIME, IN p_ToDate DATETIME, IN p_StatusList VARCHAR(100), IN p_PageNo INT)
BEGIN
  CALL SP_Web_Report_Requirements(4, 'EquipmentRequirements', 'Equipment Requirements Taskwise', p_ProjNo, p_TreeId, p_DateType, p_FromDate, p_ToDate, p_StatusList, p_PageNo);
END //

DROP PROCEDURE IF EXISTS SP_ENGG_ExpRpt_TotEstTaskwise //
CREATE PROCEDURE SP_ENGG_ExpRpt_TotEstTaskwise(IN p_ProjNo INT, IN p_TreeId VARCHAR(200), IN p_DateType INT, IN p_FromDate DATETIME, IN p_ToDate DATETIME, IN p_StatusList VARCHAR(100), IN p_PageNo INT)
BEGIN
  CALL SP_Web_Report_Tasks(p_ProjNo, p_TreeId, p_DateType, p_FromDate, p_ToDate, p_StatusList);
  CALL SP_Web_Report_Items(p_ProjNo);
  DROP TEMPORARY TABLE IF EXISTS Rpt_Rows;
  CREATE TEMPORARY TABLE Rpt_Rows (Row_No INT AUTO_INCREMENT PRIMARY KEY)
  SELECT t.TaskNm AS `Task`, SUM(IF(i.Item_Type = 2, i.Qty * i.Rate, 0)) AS `Material Cost`, SUM(IF(i.Item_Type = 3, i.Qty * i.Rate, 0)) AS `Labour Cost`,
    SUM(IF(i.Item_Type = 4, i.Qty * i.Rate, 0)) AS `Equipment Cost`, IFNULL(SUM(i.Qty * i.Rate), 0) AS `Total`
  FROM Rpt_Task t LEFT JOIN Rpt_Item i ON i.Task_No = t.Task_No WHERE t.Task_Type = 4 GROUP BY t.Task_No, t.TaskNm, t.Tree_Id ORDER BY t.Tree_Id;
  CALL SP_Web_Report_Page('TotalEstimate', (SELECT GUID FROM Project_Master WHERE Projno = p_ProjNo), 'Total Estimate Taskwise', (SELECT Projnm FROM Project_Master WHERE Projno = p_ProjNo), '', p_PageNo);
END //

DROP PROCEDURE IF EXISTS SP_ENGG_ExpRpt_MatVariation //
CREATE PROCEDURE SP_ENGG_ExpRpt_MatVariation(IN p_ProjNo INT, IN p_TreeId VARCHAR(200), IN p_DateType INT, IN p_FromDate DATETIME, IN p_ToDate DATETIME, IN p_StatusList VARCHAR(100), IN p_PageNo INT)
BEGIN
  CALL SP_Web_Report_Tasks(p_ProjNo, p_TreeId, p_DateType, p_FromDate, p_ToDate, p_StatusList);
  CALL SP_Web_Report_Items(p_ProjNo);
  DROP TEMPORARY TABLE IF EXISTS Rpt_Rows;
  CREATE TEMPORARY TABLE Rpt_Rows (Row_No INT AUTO_INCREMENT PRIMARY KEY)
  SELECT i.Item_Name AS `Material`, i.Unit AS `Unit`, SUM(i.Orig_Qty) AS `Original Quantity`, SUM(i.Qty) AS `Estimated Quantity`, SUM(i.Qty - i.Orig_Qty) AS `Variation`
  FROM Rpt_Item i WHERE i.Item_Type = 2 GROUP BY i.Item_No, i.Item_Name, i.Unit ORDER BY i.Item_Name;
  CALL SP_Web_Report_Page('MaterialVariation', (SELECT GUID FROM Project_Master WHERE Projno = p_ProjNo), 'Material Variation', (SELECT Projnm FROM Project_Master WHERE Projno = p_ProjNo), '', p_PageNo);
END //

DROP PROCEDURE IF EXISTS SP_ENGG_ExpRpt_ItemRate //
CREATE PROCEDURE SP_ENGG_ExpRpt_ItemRate(IN p_ProjNo INT, IN p_TreeId VARCHAR(200), IN p_DateType INT, IN p_FromDate DATETIME, IN p_ToDate DATETIME, IN p_StatusList VARCHAR(100), IN p_PageNo INT)
BEGIN
  CALL SP_Web_Report_Tasks(p_ProjNo, p_TreeId, p_DateType, p_FromDate, p_ToDate, p_StatusList);
  DROP TEMPORARY TABLE IF EXISTS Rpt_Rows;
  CREATE TEMPORARY TABLE Rpt_Rows (Row_No INT AUTO_INCREMENT PRIMARY KEY)
  SELECT t.TaskNm AS `Task`, IFNULL(u.Unit_Name, '') AS `Unit`, t.VolOfWork AS `Quantity`, t.Est_Rate AS `Rate`, t.Est_Amount AS `Amount`
  FROM Rpt_Task t LEFT JOIN Unit_Lib u ON u.Unit_No = t.Unit_Code WHERE t.Task_Type = 4 ORDER BY t.Tree_Id;
  CALL SP_Web_Report_Page('ItemRate', (SELECT GUID FROM Project_Master WHERE Projno = p_ProjNo), 'Item Rate', (SELECT Projnm FROM Project_Master WHERE Projno = p_ProjNo), '', p_PageNo);
END //

DROP PROCEDURE IF EXISTS SP_ENGG_ExpRpt_Dependencies //
CREATE PROCEDURE SP_ENGG_ExpRpt_Dependencies(IN p_ProjNo INT, IN p_TreeId VARCHAR(200), IN p_DateType INT, IN p_FromDate DATETIME, IN p_ToDate DATETIME, IN p_StatusList VARCHAR(100), IN p_PageNo INT)
BEGIN
  CALL SP_Web_Report_Tasks(p_ProjNo, p_TreeId, p_DateType, p_FromDate, p_ToDate, p_StatusList);
  DROP TEMPORARY TABLE IF EXISTS Rpt_Rows;
  CREATE TEMPORARY TABLE Rpt_Rows (Row_No INT AUTO_INCREMENT PRIMARY KEY)
  SELECT t.TaskNm AS `Task`, d.TaskNm AS `Depends On`
  FROM Rpt_Task t JOIN Task_Dependency x ON x.Task_No = t.Task_No JOIN Project_Task d ON d.Task_No = x.Dependancy ORDER BY t.Tree_Id, d.Tree_Id;
  CALL SP_Web_Report_Page('Dependencies', (SELECT GUID FROM Project_Master WHERE Projno = p_ProjNo), 'Dependencies', (SELECT Projnm FROM Project_Master WHERE Projno = p_ProjNo), '', p_PageNo);
END //

-- ---------------------------------------------------------------- Excel exports of reports 9-12 (TaskDL.SP_ExportEngineeringCostBreakUp_Reports)

DROP PROCEDURE IF EXISTS SP_Web_Report_CostBreakup //
CREATE PROCEDURE SP_Web_Report_CostBreakup(IN p_File VARCHAR(50), IN p_Title VARCHAR(100), IN p_ProjectId INT, IN p_TreeId VARCHAR(200), IN p_BuiltUpArea DECIMAL(18,2), IN p_PageNo INT)
BEGIN
  CALL SP_Web_Report_Tasks(p_ProjectId, p_TreeId, 0, NULL, NULL, '');
  CALL SP_Web_Report_Items(p_ProjectId);
  DROP TEMPORARY TABLE IF EXISTS Rpt_Rows;
  IF p_File = 'MaterialConsumption' THEN
    CREATE TEMPORARY TABLE Rpt_Rows (Row_No INT AUTO_INCREMENT PRIMARY KEY)
    SELECT i.Item_Name AS `Material`, i.Unit AS `Unit`, SUM(i.Qty) AS `Quantity`, SUM(i.Qty) / NULLIF(p_BuiltUpArea, 0) AS `Quantity / Sft.`
    FROM Rpt_Item i WHERE i.Item_Type = 2 GROUP BY i.Item_No, i.Item_Name, i.Unit ORDER BY i.Item_Name;
  ELSEIF p_File = 'DirectCost' THEN
    CREATE TEMPORARY TABLE Rpt_Rows (Row_No INT AUTO_INCREMENT PRIMARY KEY)
    SELECT t.TaskNm AS `Task`, SUM(IF(i.Item_Type = 2, i.Qty * i.Rate, 0)) AS `Material Cost`, SUM(IF(i.Item_Type = 3, i.Qty * i.Rate, 0)) AS `Labour Cost`,
      SUM(IF(i.Item_Type = 4, i.Qty * i.Rate, 0)) AS `Equipment Cost`, SUM(i.Qty * i.Rate) AS `Total`, SUM(i.Qty * i.Rate) / NULLIF(p_BuiltUpArea, 0) AS `Cost / Sft.`
    FROM Rpt_Task t JOIN Rpt_Item i ON i.Task_No = t.Task_No GROUP BY t.Task_No, t.TaskNm, t.Tree_Id ORDER BY t.Tree_Id;
  ELSE
    CREATE TEMPORARY TABLE Rpt_Rows (Row_No INT AUTO_INCREMENT PRIMARY KEY)
    SELECT i.Category AS `Material Category`, i.Category AS `Labour Category`, SUM(i.Qty * i.Rate) AS `Estimated Cost`,
      SUM(i.Qty * i.Rate) / NULLIF(p_BuiltUpArea, 0) AS `Estimated Cost / Sft.`
    FROM Rpt_Item i WHERE i.Item_Type = IF(p_File = 'MaterialCostBreakup', 2, 3) GROUP BY i.Category ORDER BY i.Category;
  END IF;
  CALL SP_Web_Report_Page(p_File, (SELECT GUID FROM Project_Master WHERE Projno = p_ProjectId), p_Title, (SELECT Projnm FROM Project_Master WHERE Projno = p_ProjectId),
    CONCAT('Built-up area: ', p_BuiltUpArea, ' Sft.'), p_PageNo);
END //

DROP PROCEDURE IF EXISTS SP_ENGG_ExpRpt_MatConsBUAreaWise //
CREATE PROCEDURE SP_ENGG_ExpRpt_MatConsBUAreaWise(IN p_ProjectId INT, IN p_TreeId VARCHAR(200), IN p_BuiltUpArea DECIMAL(18,2), IN p_PageNo INT)
BEGIN
  CALL SP_Web_Report_CostBreakup('MaterialConsumption', 'Material Consumption BuiltUp Area Wise', p_ProjectId, p_TreeId, p_BuiltUpArea, p_PageNo);
END //

DROP PROCEDURE IF EXISTS SP_ENGG_ExpRpt_MatCostBreakup //
CREATE PROCEDURE SP_ENGG_ExpRpt_MatCostBreakup(IN p_ProjectId INT, IN p_TreeId VARCHAR(200), IN p_BuiltUpArea DECIMAL(18,2), IN p_PageNo INT)
BEGIN
  CALL SP_Web_Report_CostBreakup('MaterialCostBreakup', 'Material Cost Breakup', p_ProjectId, p_TreeId, p_BuiltUpArea, p_PageNo);
END //

DROP PROCEDURE IF EXISTS SP_ENGG_ExpRpt_DirectCost //
CREATE PROCEDURE SP_ENGG_ExpRpt_DirectCost(IN p_ProjectId INT, IN p_TreeId VARCHAR(200), IN p_BuiltUpArea DECIMAL(18,2), IN p_PageNo INT)
BEGIN
  CALL SP_Web_Report_CostBreakup('DirectCost', 'Direct Cost Breakup for various Tasks', p_ProjectId, p_TreeId, p_BuiltUpArea, p_PageNo);
END //

DROP PROCEDURE IF EXISTS SP_ENGG_ExpRpt_LabCostBreakup //
CREATE PROCEDURE SP_ENGG_ExpRpt_LabCostBreakup(IN p_ProjectId INT, IN p_TreeId VARCHAR(200), IN p_BuiltUpArea DECIMAL(18,2), IN p_PageNo INT)
BEGIN
  CALL SP_Web_Report_CostBreakup('LabourCostBreakup', 'Labour Cost Breakup', p_ProjectId, p_TreeId, p_BuiltUpArea, p_PageNo);
END //

-- ---------------------------------------------------------------- Excel exports of reports 13-16 (TaskDL.SP_ExportEngineeringVariance_Reports):
-- the user's Rpt_taskvariance rows on this machine, as TaskVaraince_Insert left them.

DROP PROCEDURE IF EXISTS SP_Web_Report_Variance //
CREATE PROCEDURE SP_Web_Report_Variance(IN p_File VARCHAR(50), IN p_Title VARCHAR(100), IN p_ProjectName VARCHAR(200), IN p_TaskName VARCHAR(300), IN p_FilterCaption VARCHAR(500),
  IN p_ShowBasicCaption VARCHAR(500), IN p_UserName VARCHAR(100), IN p_CompName VARCHAR(200), IN p_GUID INT, IN p_PageNo INT)
BEGIN
  DROP TEMPORARY TABLE IF EXISTS Rpt_Rows;
  CREATE TEMPORARY TABLE Rpt_Rows (Row_No INT AUTO_INCREMENT PRIMARY KEY)
  SELECT v.Item_Type AS `Type`, v.Category_Name AS `Category`, v.Task_Name AS `Task`, v.Item_Name AS `Item`, SUM(v.Orig_Amount) AS `Original Amount`,
    SUM(v.Est_Amount) AS `Estimated Amount`, SUM(v.Est_Amount - v.Orig_Amount) AS `Variance`
  FROM Rpt_taskvariance v WHERE v.login_name = p_UserName AND v.hostname = p_CompName AND v.GUID = p_GUID
  GROUP BY v.Item_Type, v.Category_Name, IF(p_File IN ('TaskCategoryVarianceSummary', 'ResourceCategoryVariance'), '', v.Task_Name),
    IF(p_File = 'ResourceCategoryVarianceDetails', v.Item_Name, '')
  ORDER BY v.Item_Type, v.Category_Name, MIN(v.Id);
  CALL SP_Web_Report_Page(p_File, p_GUID, p_Title, CONCAT(p_ProjectName, IF(IFNULL(p_TaskName, '') = '', '', CONCAT(' - ', p_TaskName))),
    TRIM(CONCAT(IFNULL(p_FilterCaption, ''), ' ', IFNULL(p_ShowBasicCaption, ''))), p_PageNo);
END //

DROP PROCEDURE IF EXISTS SP_ENGG_ExpRpt_TaskCatgVar //
CREATE PROCEDURE SP_ENGG_ExpRpt_TaskCatgVar(IN p_ProjectName VARCHAR(200), IN p_TaskName VARCHAR(300), IN p_FilterCaption VARCHAR(500), IN p_ShowBasicCaption VARCHAR(500),
  IN p_UserName VARCHAR(100), IN p_CompName VARCHAR(200), IN p_GUID INT, IN p_PageNo INT)
BEGIN
  CALL SP_Web_Report_Variance('TaskCategoryVariance', 'Task Category Variance', p_ProjectName, p_TaskName, p_FilterCaption, p_ShowBasicCaption, p_UserName, p_CompName, p_GUID, p_PageNo);
END //

DROP PROCEDURE IF EXISTS SP_ENGG_ExpRpt_TaskCatgVarSumm //
CREATE PROCEDURE SP_ENGG_ExpRpt_TaskCatgVarSumm(IN p_ProjectName VARCHAR(200), IN p_TaskName VARCHAR(300), IN p_FilterCaption VARCHAR(500), IN p_ShowBasicCaption VARCHAR(500),
  IN p_UserName VARCHAR(100), IN p_CompName VARCHAR(200), IN p_GUID INT, IN p_PageNo INT)
BEGIN
  CALL SP_Web_Report_Variance('TaskCategoryVarianceSummary', 'Task Category Variance - Summary', p_ProjectName, p_TaskName, p_FilterCaption, p_ShowBasicCaption, p_UserName, p_CompName, p_GUID, p_PageNo);
END //

DROP PROCEDURE IF EXISTS SP_ENGG_ExpRpt_MLCatgVarSumm //
CREATE PROCEDURE SP_ENGG_ExpRpt_MLCatgVarSumm(IN p_ProjectName VARCHAR(200), IN p_TaskName VARCHAR(300), IN p_FilterCaption VARCHAR(500), IN p_ShowBasicCaption VARCHAR(500),
  IN p_UserName VARCHAR(100), IN p_CompName VARCHAR(200), IN p_GUID INT, IN p_PageNo INT)
BEGIN
  CALL SP_Web_Report_Variance('ResourceCategoryVariance', 'Material / Labour Category Variance', p_ProjectName, p_TaskName, p_FilterCaption, p_ShowBasicCaption, p_UserName, p_CompName, p_GUID, p_PageNo);
END //

DROP PROCEDURE IF EXISTS SP_ENGG_ExpRpt_MLCatgVarDetails //
CREATE PROCEDURE SP_ENGG_ExpRpt_MLCatgVarDetails(IN p_ProjectName VARCHAR(200), IN p_TaskName VARCHAR(300), IN p_FilterCaption VARCHAR(500), IN p_ShowBasicCaption VARCHAR(500),
  IN p_UserName VARCHAR(100), IN p_CompName VARCHAR(200), IN p_GUID INT, IN p_PageNo INT)
BEGIN
  CALL SP_Web_Report_Variance('ResourceCategoryVarianceDetails', 'Material / Labour Category Variance Details', p_ProjectName, p_TaskName, p_FilterCaption, p_ShowBasicCaption, p_UserName, p_CompName, p_GUID, p_PageNo);
END //

-- ---------------------------------------------------------------- BalanceCostRepDL (BalanceCostReport)

DROP PROCEDURE IF EXISTS SP_Web_BalanceCostRep_GetProjectist //
CREATE PROCEDURE SP_Web_BalanceCostRep_GetProjectist(IN p_RoleId VARCHAR(50), IN p_GUID INT, IN p_UserId VARCHAR(50))
BEGIN
  SELECT Projno AS ProjNo, Projnm AS ProjNM FROM Project_Master WHERE GUID = p_GUID ORDER BY Projnm;
END //

DROP PROCEDURE IF EXISTS SP_Web_BalanceCostRep_SelectedProjectList //
CREATE PROCEDURE SP_Web_BalanceCostRep_SelectedProjectList(IN p_ProjectList VARCHAR(4000), IN p_GUID INT)
BEGIN
  DELETE FROM Rpt_BalanceCost_Project WHERE GUID = p_GUID;
  INSERT INTO Rpt_BalanceCost_Project (GUID, Projno, Projnm)
  SELECT p_GUID, Projno, Projnm FROM Project_Master WHERE GUID = p_GUID AND FIND_IN_SET(Projno, p_ProjectList) > 0;
  SELECT ROW_COUNT() AS Stored;
END //

-- ---------------------------------------------------------------- QcTriggerDL.GetTaskForPlanning (MisHome)

-- The project's tasks under the parent tree id (empty = all) as planning rows; start/end in milliseconds since 1970.
DROP PROCEDURE IF EXISTS SP_Web_QcTrigger_GetTaskForPlanning //
CREATE PROCEDURE SP_Web_QcTrigger_GetTaskForPlanning(IN p_ProjId INT, IN p_ParentTreeId VARCHAR(200), IN p_UserName VARCHAR(100), IN p_HostName VARCHAR(200))
BEGIN
  SELECT t.Task_No AS ID, t.TaskNm AS Name, '' AS Description, t.Tree_Id AS Code, IF(t.Status = 5, 100, 0) AS Progress,
    LENGTH(t.Tree_Id) - LENGTH(REPLACE(t.Tree_Id, '.', '')) - 2 AS Level,
    ELT(GREATEST(t.Status - 2, 1), 'STATUS_UNDEFINED', 'STATUS_ACTIVE', 'STATUS_DONE') AS Status, '' AS Depends,
    UNIX_TIMESTAMP(IFNULL(t.Start_Date, t.Created_On)) * 1000 AS Start, UNIX_TIMESTAMP(IFNULL(t.Finish_Date, IFNULL(t.Start_Date, t.Created_On))) * 1000 AS End,
    IFNULL(DATEDIFF(t.Finish_Date, t.Start_Date), 0) + 1 AS Duration, 0 AS StartIsMilestone, 0 AS EndIsMilestone, 1 AS CanWrite,
    t.Task_Type = 31 AS HasChild, 0 AS progressByWorklog, 0 AS relevance, '' AS type, '' AS typeId, 0 AS collapsed
  FROM Project_Task t WHERE t.Projno = p_ProjId AND t.Tree_Id LIKE CONCAT(IFNULL(p_ParentTreeId, ''), '%') ORDER BY t.Tree_Id;
END //

-- ---------------------------------------------------------------- HighchartService (AdminToolSpace): cost breakup of the task in Session("TaskNo")

-- Per task at or under it: estimated material, labour and equipment cost.
DROP PROCEDURE IF EXISTS SP_Web_G1_GetEstCostBreakup //
CREATE PROCEDURE SP_Web_G1_GetEstCostBreakup(IN p_TaskNo VARCHAR(20))
BEGIN
  SELECT t.TaskNm AS `Task Name`,
    IFNULL((SELECT SUM(Qty_Required * Rate) FROM Project_Task_Material WHERE Task_No = t.Task_No), 0) AS `Material Cost`,
    IFNULL((SELECT SUM(Qty_Required * Rate) FROM Project_Task_Labour WHERE Task_No = t.Task_No), 0) AS `Labour Cost`,
    IFNULL((SELECT SUM(Qty_Required * Rate) FROM Project_Task_Equipment WHERE Task_No = t.Task_No), 0) AS `Equipment Cost`
  FROM Project_Task p JOIN Project_Task t ON t.Projno = p.Projno AND t.Tree_Id LIKE CONCAT(p.Tree_Id, '%') AND t.Task_Type = 4
  WHERE p.Task_No = CAST(p_TaskNo AS SIGNED) ORDER BY t.Tree_Id;
END //

-- Per task at or under it: approved releases for material purchase, work orders and site expense.
DROP PROCEDURE IF EXISTS SP_Web_G2_GetActCostBreakup //
CREATE PROCEDURE SP_Web_G2_GetActCostBreakup(IN p_TaskNo VARCHAR(20))
BEGIN
  SELECT t.TaskNm AS `Task Name`,
    IFNULL(SUM(IF(b.Ref_Type = 3, b.Trans_Amt, 0)), 0) AS `Material Cost`,
    IFNULL(SUM(IF(b.Ref_Type = 4, b.Trans_Amt, 0)), 0) AS `Labour Cost`,
    IFNULL(SUM(IF(b.Ref_Type = 5, b.Trans_Amt, 0)), 0) AS `Equipment Cost`
  FROM Project_Task p JOIN Project_Task t ON t.Projno = p.Projno AND t.Tree_Id LIKE CONCAT(p.Tree_Id, '%') AND t.Task_Type = 4
  LEFT JOIN WBS_Budget_Trans b ON b.Task_No = t.Task_No AND b.Trans_Type = 2 AND b.Status = 2
  WHERE p.Task_No = CAST(p_TaskNo AS SIGNED) GROUP BY t.Task_No, t.TaskNm, t.Tree_Id ORDER BY t.Tree_Id;
END //

DELIMITER ;

-- Menu rows of the report pages at the paths their classes give; the engineering reports page had none.
UPDATE Menu_Master SET Navigation_URL = '~/ReportViewer.aspx', Page_Name = 'ReportViewer.aspx' WHERE Menu_Id = 110;
UPDATE Menu_Master SET Navigation_URL = '~/ReportPages/ViewReport.aspx' WHERE Menu_Id = 114;
UPDATE Menu_Master SET Navigation_URL = '~/MIS/MisHome.aspx', Page_Name = 'MisHome.aspx' WHERE Menu_Id = 135;
UPDATE Menu_Master SET Navigation_URL = '~/ReportPages/MIS.aspx', Page_Name = 'MIS.aspx' WHERE Menu_Id = 152;
INSERT IGNORE INTO Menu_Master (Menu_Id, Module_Id, Menu_Type, Menu_Caption, Navigation_URL, Page_Name) VALUES
(180, 103, 6, 'EngineeringReports', '~/ReportPages/EngineeringReports.aspx', 'EngineeringReports.aspx');
INSERT IGNORE INTO Role_Menu_Right (Role_Id, Menu_Id, Has_Right) VALUES ('6f0e1c9a-3b7d-4e52-9a41-0c2d5e8f1a03', 180, 1);
