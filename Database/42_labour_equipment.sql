-- Labour and equipment libraries (LabourLibrary, EquipmentLibrary), their lookups (employment types, labour
-- categories 1-3), the labour page's mandatory-field settings, the rate lists and report staging of
-- UpdateLibraryRate, and MergeDuplicates; procedures behind LabourLibraryDL, EquipmentLibraryDL,
-- UpdateLibraryRateDL, MaterialLibraryDL.MergeMaterialLabourTask and ProjectDL.GetLibrary.
-- Tree ids: "<Lib_No>." for the library, then each node's number and a dot ("1.5.12."), so a node's subtree is every
-- row whose Tree_Id starts with its own. Parent 0 = top level; Lib_Child_No 1 = group, 0 = item.

CREATE TABLE IF NOT EXISTS Labour_Lib (
  Labour_No INT AUTO_INCREMENT PRIMARY KEY,
  Lib_No INT NOT NULL,
  Labour_Name VARCHAR(200) NOT NULL,
  Parent INT NOT NULL DEFAULT 0,
  Lib_Child_No INT NOT NULL DEFAULT 0,
  Tree_Id VARCHAR(500) NOT NULL DEFAULT '',
  Unit_No INT NOT NULL DEFAULT 0,
  Type_of_Emp INT NOT NULL DEFAULT 0,
  Minimum_Work_Qty DECIMAL(18,4) NOT NULL DEFAULT 0,
  LabourRate_Basic DECIMAL(18,4) NOT NULL DEFAULT 0,
  Tax_Scheme_Id INT NOT NULL DEFAULT 0,
  Tax_Amt DECIMAL(18,4) NOT NULL DEFAULT 0,
  Labour_Rate DECIMAL(18,4) NOT NULL DEFAULT 0,
  LCat1 INT NOT NULL DEFAULT 0, LCat2 INT NOT NULL DEFAULT 0, LCat3 INT NOT NULL DEFAULT 0,
  Master_No INT NOT NULL DEFAULT 0,
  Created_By VARCHAR(100) NULL,
  Created_On DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,
  Modified_By VARCHAR(100) NULL,
  KEY (Lib_No, Parent), KEY (Tree_Id)
);

CREATE TABLE IF NOT EXISTS Employment_Type (
  Emp_Type_Id INT AUTO_INCREMENT PRIMARY KEY,
  Emp_Type_Name VARCHAR(100) NOT NULL,
  GUID INT NOT NULL
);

-- Cat_Level 1, 2, 3: the labour page's category lists 1-3 of a library.
CREATE TABLE IF NOT EXISTS Labour_Category (
  Cat_Id INT AUTO_INCREMENT PRIMARY KEY,
  Lib_No INT NOT NULL,
  Cat_Level INT NOT NULL,
  Cat_Name VARCHAR(100) NOT NULL
);

CREATE TABLE IF NOT EXISTS Equipment_Lib (
  Equip_No INT AUTO_INCREMENT PRIMARY KEY,
  Lib_No INT NOT NULL,
  Equip_Name VARCHAR(200) NOT NULL,
  Parent INT NOT NULL DEFAULT 0,
  Lib_Child_No INT NOT NULL DEFAULT 0,
  Tree_Id VARCHAR(500) NOT NULL DEFAULT '',
  Unit_No INT NOT NULL DEFAULT 0,
  Minimum_Qty DECIMAL(18,4) NOT NULL DEFAULT 0,
  Equip_Cost DECIMAL(18,4) NOT NULL DEFAULT 0,
  Run_Cost DECIMAL(18,4) NOT NULL DEFAULT 0,
  HiredCost_Basic DECIMAL(18,4) NOT NULL DEFAULT 0,
  Hired_Cost DECIMAL(18,4) NOT NULL DEFAULT 0,
  Tax_Scheme_Id INT NOT NULL DEFAULT 0,
  Tax_Amt DECIMAL(18,4) NOT NULL DEFAULT 0,
  Created_By VARCHAR(100) NULL,
  Created_On DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,
  Modified_By VARCHAR(100) NULL,
  KEY (Lib_No, Parent), KEY (Tree_Id)
);

-- Mandatory-field settings of a page (LabourLibrary's page methods): the pages, their controls, and each
-- organisation's flags.
CREATE TABLE IF NOT EXISTS Page_List (
  Page_No INT PRIMARY KEY,
  Page_Name VARCHAR(100) NOT NULL
);
CREATE TABLE IF NOT EXISTS Page_Control (
  CId INT PRIMARY KEY,
  Page_No INT NOT NULL,
  Control_Id VARCHAR(100) NOT NULL,
  Control_Label VARCHAR(100) NOT NULL
);
CREATE TABLE IF NOT EXISTS Page_Control_Setting (
  CId INT NOT NULL,
  GUID INT NOT NULL,
  IsMandatory TINYINT(1) NOT NULL DEFAULT 0,
  PRIMARY KEY (CId, GUID)
);

-- Rate lists of a library (UpdateLibraryRate's ddlRateList): Item_Type 0 material, 1 labour; each line one item's rate
-- on a date.
CREATE TABLE IF NOT EXISTS Rate_List (
  RM_Id INT AUTO_INCREMENT PRIMARY KEY,
  RM_Name VARCHAR(200) NOT NULL,
  Lib_No INT NOT NULL,
  Item_Type INT NOT NULL
);
CREATE TABLE IF NOT EXISTS Rate_List_Detail (
  Rmdetail_id INT AUTO_INCREMENT PRIMARY KEY,
  RM_Id INT NOT NULL,
  Item_No INT NOT NULL,
  Rate_Date DATE NOT NULL,
  Net_Rate DECIMAL(18,4) NOT NULL,
  Discount DECIMAL(9,4) NOT NULL DEFAULT 0,
  Conversion_Factor DECIMAL(18,4) NOT NULL DEFAULT 1,
  Tax_Scheme_Id INT NOT NULL DEFAULT 0
);
-- The rows of the rate report UpdateLibraryRate prints, per user and host.
CREATE TABLE IF NOT EXISTS MatLab_Lib_Rate (
  Id INT AUTO_INCREMENT PRIMARY KEY,
  Lib_No INT NOT NULL, Item_No INT NOT NULL, Item_Name VARCHAR(200) NOT NULL,
  Latest_Rate DECIMAL(18,4), Lowest_Rate DECIMAL(18,4), Highest_Rate DECIMAL(18,4),
  Library_Rate DECIMAL(18,4), Selected_Rate DECIMAL(18,4),
  User_Name VARCHAR(100) NOT NULL, Comp_Name VARCHAR(100) NOT NULL
);

INSERT IGNORE INTO Employment_Type (Emp_Type_Id, Emp_Type_Name, GUID) VALUES (1, 'Permanent', 1), (2, 'Contract', 1), (3, 'Daily Wages', 1);
INSERT IGNORE INTO Labour_Category (Cat_Id, Lib_No, Cat_Level, Cat_Name) VALUES
  (1, 1, 1, 'Skilled'), (2, 1, 1, 'Unskilled'), (3, 1, 2, 'Civil'), (4, 1, 2, 'Electrical'), (5, 1, 3, 'Site'), (6, 1, 3, 'Workshop');
INSERT IGNORE INTO Page_List (Page_No, Page_Name) VALUES (4, 'Labour Library');
INSERT IGNORE INTO Page_Control (CId, Page_No, Control_Id, Control_Label) VALUES
  (1, 4, 'txtLabourName', 'Labour Name'), (2, 4, 'ddlUnit', 'Unit'), (3, 4, 'txtLabourRate', 'Rate'),
  (4, 4, 'ddlTaxScheme', 'Tax Scheme'), (5, 4, 'ddlEmploymentType', 'Employment Type'), (6, 4, 'txtEOQ', 'Minimum Work Quantity'),
  (7, 4, 'ddlCategory1', 'Category 1'), (8, 4, 'ddlCategory2', 'Category 2'), (9, 4, 'ddlCategory3', 'Category 3');

DELIMITER //

-- ---------------------------------------------------------------- labour library (LabourLibraryDL)

DROP PROCEDURE IF EXISTS SP_Web_LabourLibrary_GetLabourNodeListFromLabourLib //
CREATE PROCEDURE SP_Web_LabourLibrary_GetLabourNodeListFromLabourLib(IN p_LibraryNo INT, IN p_ParentNodeNo INT)
BEGIN
  SELECT l.Labour_Name, l.Labour_No, l.Lib_Child_No, u.Unit_Name AS Unit_name, l.Tree_Id, l.Parent
  FROM Labour_Lib l LEFT JOIN Unit_Lib u ON u.Unit_No = l.Unit_No
  WHERE l.Lib_No = p_LibraryNo AND l.Parent = IFNULL(p_ParentNodeNo, 0)
  ORDER BY l.Lib_Child_No DESC, l.Labour_Name;
END //

DROP PROCEDURE IF EXISTS SP_Web_LabourLibrary_GetLabourLibraryLookupsData //
CREATE PROCEDURE SP_Web_LabourLibrary_GetLabourLibraryLookupsData(IN p_LibraryNo INT, IN p_GUID INT)
BEGIN
  SELECT Emp_Type_Id, Emp_Type_Name FROM Employment_Type WHERE GUID = p_GUID ORDER BY Emp_Type_Name;
  SELECT Unit_No, Unit_Name FROM Unit_Lib WHERE Lib_No = p_LibraryNo ORDER BY Unit_Name;
  SELECT Cat_Id, Cat_Name FROM Labour_Category WHERE Lib_No = p_LibraryNo AND Cat_Level = 1 ORDER BY Cat_Name;
  SELECT Cat_Id, Cat_Name FROM Labour_Category WHERE Lib_No = p_LibraryNo AND Cat_Level = 2 ORDER BY Cat_Name;
  SELECT Cat_Id, Cat_Name FROM Labour_Category WHERE Lib_No = p_LibraryNo AND Cat_Level = 3 ORDER BY Cat_Name;
  SELECT Tax_Scheme_Id, Tax_Scheme_Name FROM Tax_Scheme WHERE GUID = p_GUID ORDER BY Tax_Scheme_Id;
END //

DROP PROCEDURE IF EXISTS SP_Web_LabourLibrary_GetLabourLibraryDetails //
CREATE PROCEDURE SP_Web_LabourLibrary_GetLabourLibraryDetails(IN p_LabourNo INT, IN p_LibraryNo INT)
BEGIN
  SELECT Labour_Name AS Labour_name, LabourRate_Basic, Tax_Scheme_Id, Tax_Amt, Labour_Rate, Minimum_Work_Qty, Type_of_Emp,
         Unit_No, LCat1, LCat2, LCat3
  FROM Labour_Lib WHERE Labour_No = p_LabourNo AND Lib_No = p_LibraryNo;
END //

DROP PROCEDURE IF EXISTS SP_Web_LabourLibrary_GetLabourNoForLabourNameAndLibNo //
CREATE PROCEDURE SP_Web_LabourLibrary_GetLabourNoForLabourNameAndLibNo(IN p_LabourName VARCHAR(200), IN p_LibraryNo INT)
BEGIN
  SELECT Labour_No FROM Labour_Lib WHERE Lib_No = p_LibraryNo AND Labour_Name = TRIM(p_LabourName);
END //

-- Adds the node under p_LabourTypeNo (0 = top) with its tree id; the page then writes the details with the updates.
DROP PROCEDURE IF EXISTS SP_Web_LabourLibrary_AddNewLabourAndDetails //
CREATE PROCEDURE SP_Web_LabourLibrary_AddNewLabourAndDetails(IN p_LabourName VARCHAR(200), IN p_LabourTypeNo INT, IN p_LabourChildNo INT,
  IN p_MinimumWorkQty DECIMAL(18,4), IN p_TypeOfEmp INT, IN p_LibraryNo INT, IN p_LabourRate DECIMAL(18,4), IN p_UnitNo INT, IN p_MasterNo INT,
  IN p_LabourNo INT, IN p_TreeId VARCHAR(500), IN p_LabourRateBasic DECIMAL(18,4), IN p_TaxSchemeId INT, IN p_TaxAmt DECIMAL(18,4),
  IN p_UserName VARCHAR(100), OUT p_Labour_No INT, OUT p_Tree_ID VARCHAR(500))
BEGIN
  DECLARE v_ParentTree VARCHAR(500) DEFAULT CONCAT(p_LibraryNo, '.');
  IF IFNULL(p_LabourTypeNo, 0) <> 0 THEN
    SELECT Tree_Id INTO v_ParentTree FROM Labour_Lib WHERE Labour_No = p_LabourTypeNo;
  END IF;
  INSERT INTO Labour_Lib (Lib_No, Labour_Name, Parent, Lib_Child_No, Unit_No, Type_of_Emp, Minimum_Work_Qty, LabourRate_Basic, Tax_Scheme_Id,
                          Tax_Amt, Labour_Rate, Master_No, Created_By)
  VALUES (p_LibraryNo, TRIM(p_LabourName), IFNULL(p_LabourTypeNo, 0), IFNULL(p_LabourChildNo, 0), IFNULL(p_UnitNo, 0), IFNULL(p_TypeOfEmp, 0),
          IFNULL(p_MinimumWorkQty, 0), IFNULL(p_LabourRateBasic, 0), IFNULL(p_TaxSchemeId, 0), IFNULL(p_TaxAmt, 0), IFNULL(p_LabourRate, 0),
          IFNULL(p_MasterNo, 0), p_UserName);
  SET p_Labour_No = LAST_INSERT_ID();
  SET p_Tree_ID = CONCAT(v_ParentTree, p_Labour_No, '.');
  UPDATE Labour_Lib SET Tree_Id = p_Tree_ID WHERE Labour_No = p_Labour_No;
END //

-- Both updates answer the number of rows matched, so saving unchanged values still counts as saved.
DROP PROCEDURE IF EXISTS SP_Web_LabourLibrary_UpdateLabourLibraryDetails //
CREATE PROCEDURE SP_Web_LabourLibrary_UpdateLabourLibraryDetails(IN p_LibraryNo INT, IN p_LabourNo INT, IN p_LabourName VARCHAR(200),
  IN p_MinimumWorkQty DECIMAL(18,4), IN p_LabourRate DECIMAL(18,4), IN p_UnitNo INT, IN p_TypeOfEmp INT, IN p_LCat1 INT, IN p_LCat2 INT,
  IN p_LCat3 INT, IN p_LabourRateBasic DECIMAL(18,4), IN p_TaxSchemeId INT, IN p_TaxAmt DECIMAL(18,4), IN p_UserName VARCHAR(100))
BEGIN
  IF EXISTS (SELECT 1 FROM Labour_Lib WHERE Lib_No = p_LibraryNo AND Labour_No <> p_LabourNo AND Labour_Name = TRIM(p_LabourName)) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'Name already exists.';
  END IF;
  UPDATE Labour_Lib SET Labour_Name = TRIM(p_LabourName), Minimum_Work_Qty = IFNULL(p_MinimumWorkQty, 0), Labour_Rate = IFNULL(p_LabourRate, 0),
         Unit_No = IFNULL(p_UnitNo, 0), Type_of_Emp = IFNULL(p_TypeOfEmp, 0), LabourRate_Basic = IFNULL(p_LabourRateBasic, 0),
         Tax_Scheme_Id = IFNULL(p_TaxSchemeId, 0), Tax_Amt = IFNULL(p_TaxAmt, 0), Modified_By = p_UserName
  WHERE Labour_No = p_LabourNo AND Lib_No = p_LibraryNo;
  SELECT COUNT(*) FROM Labour_Lib WHERE Labour_No = p_LabourNo AND Lib_No = p_LibraryNo;
END //

DROP PROCEDURE IF EXISTS SP_Web_LabourLibrary_UpdateLabourCategoryDetails //
CREATE PROCEDURE SP_Web_LabourLibrary_UpdateLabourCategoryDetails(IN p_LibraryNo INT, IN p_LabourNo INT, IN p_LCat1 INT, IN p_LCat2 INT,
  IN p_LCat3 INT, IN p_UserName VARCHAR(100))
BEGIN
  UPDATE Labour_Lib SET LCat1 = IFNULL(p_LCat1, 0), LCat2 = IFNULL(p_LCat2, 0), LCat3 = IFNULL(p_LCat3, 0), Modified_By = p_UserName
  WHERE Labour_No = p_LabourNo AND Lib_No = p_LibraryNo;
  SELECT COUNT(*) FROM Labour_Lib WHERE Labour_No = p_LabourNo AND Lib_No = p_LibraryNo;
END //

DROP PROCEDURE IF EXISTS SP_Web_LabourLibrary_GetSimilarTreeIDs //
CREATE PROCEDURE SP_Web_LabourLibrary_GetSimilarTreeIDs(IN p_TreeId VARCHAR(500))
BEGIN
  SELECT COUNT(*) AS NumOfLikeTreeIDs FROM Labour_Lib WHERE Tree_Id LIKE CONCAT(p_TreeId, '%');
END //

DROP PROCEDURE IF EXISTS SP_Web_LabourLibrary_DeleteLabour //
CREATE PROCEDURE SP_Web_LabourLibrary_DeleteLabour(IN p_LabourNo INT, IN p_UserName VARCHAR(100))
BEGIN
  DELETE FROM Labour_Lib WHERE Labour_No = p_LabourNo;
  SELECT ROW_COUNT() AS Rows_Deleted;
END //

DROP PROCEDURE IF EXISTS SP_Web_LabourLibrary_CutPasteTreeNode //
CREATE PROCEDURE SP_Web_LabourLibrary_CutPasteTreeNode(IN p_DestinationNo INT, IN p_SourceTreeId VARCHAR(500), IN p_ToLibraryNo INT,
  IN p_UserName VARCHAR(100))
BEGIN
  DECLARE v_NodeNo INT;
  DECLARE v_DestTree VARCHAR(500) DEFAULT CONCAT(p_ToLibraryNo, '.');
  SELECT Labour_No INTO v_NodeNo FROM Labour_Lib WHERE Tree_Id = p_SourceTreeId;
  IF IFNULL(p_DestinationNo, 0) <> 0 THEN
    SELECT Tree_Id INTO v_DestTree FROM Labour_Lib WHERE Labour_No = p_DestinationNo;
  END IF;
  IF v_DestTree LIKE CONCAT(p_SourceTreeId, '%') THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'A node cannot be pasted into itself.';
  END IF;
  UPDATE Labour_Lib SET Parent = IFNULL(p_DestinationNo, 0) WHERE Labour_No = v_NodeNo;
  UPDATE Labour_Lib SET Tree_Id = CONCAT(v_DestTree, v_NodeNo, '.', SUBSTRING(Tree_Id, CHAR_LENGTH(p_SourceTreeId) + 1)), Modified_By = p_UserName
  WHERE Tree_Id LIKE CONCAT(p_SourceTreeId, '%');
  SELECT ROW_COUNT() AS Rows_Moved;
END //

DROP PROCEDURE IF EXISTS SP_Web_LabourLibrary_GetPageList //
CREATE PROCEDURE SP_Web_LabourLibrary_GetPageList(IN p_ModuleId INT)
BEGIN
  -- p_ModuleId carries the page the caller names (LabourLibrary passes enmWebPageNames.LABOURLIBRARY = 4).
  SELECT Page_No, Page_Name FROM Page_List WHERE Page_No = p_ModuleId;
END //

DROP PROCEDURE IF EXISTS SP_Web_LabourLibrary_GetControlsList //
CREATE PROCEDURE SP_Web_LabourLibrary_GetControlsList(IN p_PageNo INT, IN p_GUID INT)
BEGIN
  SELECT c.CId, c.Control_Id, c.Control_Label, IFNULL(s.IsMandatory, 0) = 1 AS IsMandatory
  FROM Page_Control c LEFT JOIN Page_Control_Setting s ON s.CId = c.CId AND s.GUID = p_GUID
  WHERE c.Page_No = p_PageNo ORDER BY c.CId;
END //

-- p_Controls: JSON array of {"CId": n, "IsMandatory": true|false}. Answers the number of controls saved.
DROP PROCEDURE IF EXISTS SP_Web_LabourLibrary_SaveControls //
CREATE PROCEDURE SP_Web_LabourLibrary_SaveControls(IN p_Controls LONGTEXT, IN p_GUID INT)
BEGIN
  INSERT INTO Page_Control_Setting (CId, GUID, IsMandatory)
  SELECT j.CId, p_GUID, IF(j.IsMandatory = 'true', 1, 0)
  FROM JSON_TABLE(p_Controls, '$[*]' COLUMNS (CId INT PATH '$.CId', IsMandatory VARCHAR(5) PATH '$.IsMandatory')) j
  JOIN Page_Control c ON c.CId = j.CId
  ON DUPLICATE KEY UPDATE IsMandatory = VALUES(IsMandatory);
  SELECT JSON_LENGTH(p_Controls) AS Saved;
END //

-- ---------------------------------------------------------------- equipment library (EquipmentLibraryDL)

DROP PROCEDURE IF EXISTS SP_Web_EquipmentLibrary_GetEquipmentsFromLibrary //
CREATE PROCEDURE SP_Web_EquipmentLibrary_GetEquipmentsFromLibrary(IN p_LibraryNo INT, IN p_ParentNodeNo INT)
BEGIN
  SELECT Equip_No, Equip_Name, Lib_Child_No, Tree_Id FROM Equipment_Lib
  WHERE Lib_No = p_LibraryNo AND Parent = IFNULL(p_ParentNodeNo, 0)
  ORDER BY Lib_Child_No DESC, Equip_Name;
END //

DROP PROCEDURE IF EXISTS SP_Web_EquipmentLibrary_GetEquipmentDetailsFromLibrary //
CREATE PROCEDURE SP_Web_EquipmentLibrary_GetEquipmentDetailsFromLibrary(IN p_EquipNo INT)
BEGIN
  SELECT Equip_Name, Unit_No, HiredCost_Basic, Hired_Cost, Tax_Amt, Tax_Scheme_Id, Run_Cost, Equip_Cost AS Equip_cost, Minimum_Qty
  FROM Equipment_Lib WHERE Equip_No = p_EquipNo;
END //

DROP PROCEDURE IF EXISTS SP_Web_EquipmentLibrary_GetEquipmentUnits //
CREATE PROCEDURE SP_Web_EquipmentLibrary_GetEquipmentUnits(IN p_LibraryNo INT)
BEGIN
  SELECT Unit_No, Unit_Name FROM Unit_Lib WHERE Lib_No = p_LibraryNo ORDER BY Unit_Name;
END //

DROP PROCEDURE IF EXISTS SP_Web_EquipmentLibrary_CheckEquipmentAlreadyExists //
CREATE PROCEDURE SP_Web_EquipmentLibrary_CheckEquipmentAlreadyExists(IN p_EquipName VARCHAR(200), IN p_GUID INT)
BEGIN
  SELECT e.Equip_No FROM Equipment_Lib e JOIN Library_Master m ON m.Lib_No = e.Lib_No
  WHERE m.GUID = p_GUID AND e.Equip_Name = TRIM(p_EquipName);
END //

DROP PROCEDURE IF EXISTS SP_Web_EquipmentLibrary_AddEquipmentDetails //
CREATE PROCEDURE SP_Web_EquipmentLibrary_AddEquipmentDetails(IN p_EquipName VARCHAR(200), IN p_EquipTypeNo INT, IN p_LibChildNo INT,
  IN p_MinimumQty DECIMAL(18,4), IN p_LibNo INT, IN p_EquipCost DECIMAL(18,4), IN p_RunCost DECIMAL(18,4), IN p_HiredCost DECIMAL(18,4),
  IN p_UnitNo INT, IN p_HiredCostBasic DECIMAL(18,4), IN p_TaxSchemeId INT, IN p_TaxAmt DECIMAL(18,4), IN p_UserName VARCHAR(100),
  OUT p_NewEquipID INT, OUT p_NewTreeId VARCHAR(200))
BEGIN
  DECLARE v_ParentTree VARCHAR(500) DEFAULT CONCAT(p_LibNo, '.');
  IF IFNULL(p_EquipTypeNo, 0) <> 0 THEN
    SELECT Tree_Id INTO v_ParentTree FROM Equipment_Lib WHERE Equip_No = p_EquipTypeNo;
  END IF;
  INSERT INTO Equipment_Lib (Lib_No, Equip_Name, Parent, Lib_Child_No, Unit_No, Minimum_Qty, Equip_Cost, Run_Cost, HiredCost_Basic, Hired_Cost,
                             Tax_Scheme_Id, Tax_Amt, Created_By)
  VALUES (p_LibNo, TRIM(p_EquipName), IFNULL(p_EquipTypeNo, 0), IFNULL(p_LibChildNo, 0), IFNULL(p_UnitNo, 0), IFNULL(p_MinimumQty, 0),
          IFNULL(p_EquipCost, 0), IFNULL(p_RunCost, 0), IFNULL(p_HiredCostBasic, 0), IFNULL(p_HiredCost, 0), IFNULL(p_TaxSchemeId, 0),
          IFNULL(p_TaxAmt, 0), p_UserName);
  SET p_NewEquipID = LAST_INSERT_ID();
  SET p_NewTreeId = CONCAT(v_ParentTree, p_NewEquipID, '.');
  UPDATE Equipment_Lib SET Tree_Id = p_NewTreeId WHERE Equip_No = p_NewEquipID;
END //

-- The node keeps its place (the page passes the node itself as p_EquipTypeNo); answers the rows matched.
DROP PROCEDURE IF EXISTS SP_Web_EquipmentLibrary_UpdateEquipmentLibrary //
CREATE PROCEDURE SP_Web_EquipmentLibrary_UpdateEquipmentLibrary(IN p_EquipNo INT, IN p_EquipName VARCHAR(200), IN p_EquipTypeNo INT,
  IN p_LibChildNo INT, IN p_MinimumQty DECIMAL(18,4), IN p_LibNo INT, IN p_EquipCost DECIMAL(18,4), IN p_RunCost DECIMAL(18,4),
  IN p_HiredCost DECIMAL(18,4), IN p_UnitNo INT, IN p_HiredCostBasic DECIMAL(18,4), IN p_TaxSchemeId INT, IN p_TaxAmt DECIMAL(18,4),
  IN p_UserName VARCHAR(100))
BEGIN
  IF EXISTS (SELECT 1 FROM Equipment_Lib WHERE Lib_No = p_LibNo AND Equip_No <> p_EquipNo AND Equip_Name = TRIM(p_EquipName)) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'Name already exists.';
  END IF;
  UPDATE Equipment_Lib SET Equip_Name = TRIM(p_EquipName), Minimum_Qty = IFNULL(p_MinimumQty, 0), Equip_Cost = IFNULL(p_EquipCost, 0),
         Run_Cost = IFNULL(p_RunCost, 0), Hired_Cost = IFNULL(p_HiredCost, 0), Unit_No = IFNULL(p_UnitNo, 0),
         HiredCost_Basic = IFNULL(p_HiredCostBasic, 0), Tax_Scheme_Id = IFNULL(p_TaxSchemeId, 0), Tax_Amt = IFNULL(p_TaxAmt, 0),
         Modified_By = p_UserName
  WHERE Equip_No = p_EquipNo AND Lib_No = p_LibNo;
  SELECT COUNT(*) FROM Equipment_Lib WHERE Equip_No = p_EquipNo AND Lib_No = p_LibNo;
END //

DROP PROCEDURE IF EXISTS SP_Web_EquipmentLibrary_DeleteEquipmentDetails //
CREATE PROCEDURE SP_Web_EquipmentLibrary_DeleteEquipmentDetails(IN p_EquipNo INT, IN p_UserName VARCHAR(100))
BEGIN
  DELETE FROM Equipment_Lib WHERE Equip_No = p_EquipNo;
  SELECT ROW_COUNT() AS Rows_Deleted;
END //

DROP PROCEDURE IF EXISTS SP_Web_EquipmentLibrary_CutPasteTreeNode //
CREATE PROCEDURE SP_Web_EquipmentLibrary_CutPasteTreeNode(IN p_DestinationNo INT, IN p_SourceTreeId VARCHAR(500), IN p_ToLibraryNo INT,
  IN p_UserName VARCHAR(100))
BEGIN
  DECLARE v_NodeNo INT;
  DECLARE v_DestTree VARCHAR(500) DEFAULT CONCAT(p_ToLibraryNo, '.');
  SELECT Equip_No INTO v_NodeNo FROM Equipment_Lib WHERE Tree_Id = p_SourceTreeId;
  IF IFNULL(p_DestinationNo, 0) <> 0 THEN
    SELECT Tree_Id INTO v_DestTree FROM Equipment_Lib WHERE Equip_No = p_DestinationNo;
  END IF;
  IF v_DestTree LIKE CONCAT(p_SourceTreeId, '%') THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'A node cannot be pasted into itself.';
  END IF;
  UPDATE Equipment_Lib SET Parent = IFNULL(p_DestinationNo, 0) WHERE Equip_No = v_NodeNo;
  UPDATE Equipment_Lib SET Tree_Id = CONCAT(v_DestTree, v_NodeNo, '.', SUBSTRING(Tree_Id, CHAR_LENGTH(p_SourceTreeId) + 1)), Modified_By = p_UserName
  WHERE Tree_Id LIKE CONCAT(p_SourceTreeId, '%');
  SELECT ROW_COUNT() AS Rows_Moved;
END //

-- 0 = not used (the page lets it go), else the number of task-library and project-task rows that use it.
DROP PROCEDURE IF EXISTS SP_Web_LabourLibrary_GetLabourStatus //
CREATE PROCEDURE SP_Web_LabourLibrary_GetLabourStatus(IN p_LabourNo INT, IN p_UserName VARCHAR(100))
BEGIN
  SELECT (SELECT COUNT(*) FROM Task_Lib_Labour WHERE Labour_No = p_LabourNo)
       + (SELECT COUNT(*) FROM Project_Task_Labour WHERE Labour_No = p_LabourNo) AS Labour_Status;
END //

-- Excel exports (LabourLibrary, EquipmentLibrary btnexcel): T0 page info, T1 heading rows, T2 data, T3 columns;
-- p_TreeId "<lib>." = whole library.
DROP PROCEDURE IF EXISTS SP_ENGG_ExpRpt_LabLib //
CREATE PROCEDURE SP_ENGG_ExpRpt_LabLib(IN p_LibNo INT, IN p_TreeId VARCHAR(500), IN p_PageNo INT)
BEGIN
  SELECT 1 AS Total_Pages, 'LabourLibrary' AS ReportFileName, '' AS LogoFilePath;
  SELECT CONCAT('Labour Library : ', Lib_Name) AS Heading FROM Library_Master WHERE Lib_No = p_LibNo;
  SELECT l.Tree_Id, l.Labour_Name, IF(l.Lib_Child_No = 1, 'Group', 'Labour') AS Node_Type, IFNULL(u.Unit_Name, '') AS Unit,
    l.LabourRate_Basic, l.Tax_Amt, l.Labour_Rate, l.Minimum_Work_Qty
  FROM Labour_Lib l LEFT JOIN Unit_Lib u ON u.Unit_No = l.Unit_No
  WHERE l.Lib_No = p_LibNo AND l.Tree_Id LIKE CONCAT(p_TreeId, '%') ORDER BY l.Tree_Id;
  SELECT 'Tree_Id' AS Column_Name, 1 AS SeqNo, 'Text' AS Datatype, '' AS DataFormat, 15 AS Colwidth
  UNION ALL SELECT 'Labour_Name', 2, 'Text', '', 40
  UNION ALL SELECT 'Node_Type', 3, 'Text', '', 12
  UNION ALL SELECT 'Unit', 4, 'Text', '', 10
  UNION ALL SELECT 'LabourRate_Basic', 5, 'Money', '', 14
  UNION ALL SELECT 'Tax_Amt', 6, 'Money', '', 14
  UNION ALL SELECT 'Labour_Rate', 7, 'Money', '', 14
  UNION ALL SELECT 'Minimum_Work_Qty', 8, 'Money', '', 14;
END //

DROP PROCEDURE IF EXISTS SP_ENGG_ExpRpt_EqpLib //
CREATE PROCEDURE SP_ENGG_ExpRpt_EqpLib(IN p_LibNo INT, IN p_TreeId VARCHAR(500), IN p_PageNo INT)
BEGIN
  SELECT 1 AS Total_Pages, 'EquipmentLibrary' AS ReportFileName, '' AS LogoFilePath;
  SELECT CONCAT('Equipment Library : ', Lib_Name) AS Heading FROM Library_Master WHERE Lib_No = p_LibNo;
  SELECT e.Tree_Id, e.Equip_Name, IF(e.Lib_Child_No = 1, 'Group', 'Equipment') AS Node_Type, IFNULL(u.Unit_Name, '') AS Unit,
    e.HiredCost_Basic, e.Tax_Amt, e.Hired_Cost, e.Run_Cost, e.Equip_Cost, e.Minimum_Qty
  FROM Equipment_Lib e LEFT JOIN Unit_Lib u ON u.Unit_No = e.Unit_No
  WHERE e.Lib_No = p_LibNo AND e.Tree_Id LIKE CONCAT(p_TreeId, '%') ORDER BY e.Tree_Id;
  SELECT 'Tree_Id' AS Column_Name, 1 AS SeqNo, 'Text' AS Datatype, '' AS DataFormat, 15 AS Colwidth
  UNION ALL SELECT 'Equip_Name', 2, 'Text', '', 40
  UNION ALL SELECT 'Node_Type', 3, 'Text', '', 12
  UNION ALL SELECT 'Unit', 4, 'Text', '', 10
  UNION ALL SELECT 'HiredCost_Basic', 5, 'Money', '', 14
  UNION ALL SELECT 'Tax_Amt', 6, 'Money', '', 14
  UNION ALL SELECT 'Hired_Cost', 7, 'Money', '', 14
  UNION ALL SELECT 'Run_Cost', 8, 'Money', '', 14
  UNION ALL SELECT 'Equip_Cost', 9, 'Money', '', 14
  UNION ALL SELECT 'Minimum_Qty', 10, 'Money', '', 14;
END //

-- ---------------------------------------------------------------- UpdateLibraryRate (UpdateLibraryRateDL)

-- Rate lists of the library (p_LibType carries the library number): column 0 id, column 1 name.
DROP PROCEDURE IF EXISTS SP_Web_UpdateLibraryRate_GetMaterialMasterRate //
CREATE PROCEDURE SP_Web_UpdateLibraryRate_GetMaterialMasterRate(IN p_LibType INT)
BEGIN
  SELECT RM_Id, RM_Name FROM Rate_List WHERE Lib_No = p_LibType AND Item_Type = 0 ORDER BY RM_Name;
END //

DROP PROCEDURE IF EXISTS SP_Web_UpdateLibraryRate_GetLabourMasterRate //
CREATE PROCEDURE SP_Web_UpdateLibraryRate_GetLabourMasterRate(IN p_LibType INT)
BEGIN
  SELECT RM_Id, RM_Name FROM Rate_List WHERE Lib_No = p_LibType AND Item_Type = 1 ORDER BY RM_Name;
END //

-- The materials (not groups) under tree id p_TreeId ("<lib>." = the whole library), paged from page index 0.
DROP PROCEDURE IF EXISTS SP_Web_UpdateLibraryRate_GetMaterialLibraryRate //
CREATE PROCEDURE SP_Web_UpdateLibraryRate_GetMaterialLibraryRate(IN p_TreeId VARCHAR(500), IN p_PageIndex INT, IN p_PageSize INT)
BEGIN
  DECLARE v_Offset INT DEFAULT GREATEST(IFNULL(p_PageIndex, 0), 0) * p_PageSize;
  SELECT Material_No, Material_Name AS material_name, Price AS price FROM Material_Library
  WHERE Lib_childpresent = 0 AND Tree_Id LIKE CONCAT(p_TreeId, '%')
  ORDER BY Material_Name LIMIT v_Offset, p_PageSize;
  SELECT COUNT(*) AS TotalRecords FROM Material_Library
  WHERE Lib_childpresent = 0 AND Tree_Id LIKE CONCAT(p_TreeId, '%');
END //

DROP PROCEDURE IF EXISTS SP_Web_UpdateLibraryRate_GetLabourLibraryRate //
CREATE PROCEDURE SP_Web_UpdateLibraryRate_GetLabourLibraryRate(IN p_TreeId VARCHAR(500), IN p_PageIndex INT, IN p_PageSize INT)
BEGIN
  DECLARE v_Offset INT DEFAULT GREATEST(IFNULL(p_PageIndex, 0), 0) * p_PageSize;
  SELECT Labour_No, Labour_Name AS Labour_name, Labour_Rate FROM Labour_Lib
  WHERE Lib_Child_No = 0 AND Tree_Id LIKE CONCAT(p_TreeId, '%')
  ORDER BY Labour_Name LIMIT v_Offset, p_PageSize;
  SELECT COUNT(*) AS TotalRecords FROM Labour_Lib
  WHERE Lib_Child_No = 0 AND Tree_Id LIKE CONCAT(p_TreeId, '%');
END //

-- The material's rate line dated within the range, of rate list p_RMId (0 = any): p_Type 1 latest, 2 lowest, 3 highest
-- net unit rate. No line gives no row.
DROP PROCEDURE IF EXISTS SP_Web_UpdateLibraryRate_GetRateMaterialMasterDetails //
CREATE PROCEDURE SP_Web_UpdateLibraryRate_GetRateMaterialMasterDetails(IN p_MaterialNo INT, IN p_Type INT, IN p_FromDate DATETIME,
  IN p_ToDate DATETIME, IN p_RMId INT)
BEGIN
  SELECT d.Rmdetail_id, d.Discount, d.Net_Rate, d.Conversion_Factor AS conversion_factor
  FROM Rate_List_Detail d JOIN Rate_List r ON r.RM_Id = d.RM_Id
  WHERE r.Item_Type = 0 AND d.Item_No = p_MaterialNo AND d.Rate_Date BETWEEN DATE(p_FromDate) AND DATE(p_ToDate)
    AND (IFNULL(p_RMId, 0) = 0 OR d.RM_Id = p_RMId)
  ORDER BY CASE p_Type WHEN 1 THEN -DATEDIFF(d.Rate_Date, '2000-01-01') WHEN 2 THEN d.Net_Rate * (100 - d.Discount) / d.Conversion_Factor
           ELSE -d.Net_Rate * (100 - d.Discount) / d.Conversion_Factor END, d.Rmdetail_id DESC
  LIMIT 1;
END //

-- Tax of a rate line: its discounted rate under the line's tax scheme (sum of the scheme's rates, %).
DROP PROCEDURE IF EXISTS SP_Web_UpdateLibraryRate_CalculateMaterialRateTax //
CREATE PROCEDURE SP_Web_UpdateLibraryRate_CalculateMaterialRateTax(IN p_RmdetailId INT, IN p_Type INT)
BEGIN
  SELECT IFNULL(ROUND(d.Net_Rate * (100 - d.Discount) / 100 * (t.Tax1_Rate + t.Tax2_Rate + t.Tax3_Rate + t.Tax4_Rate + t.Tax5_Rate
         + t.Tax6_Rate + t.Tax7_Rate + t.Tax8_Rate) / 100, 2), 0) AS Tax_Amount
  FROM Rate_List_Detail d LEFT JOIN Tax_Scheme t ON t.Tax_Scheme_Id = d.Tax_Scheme_Id
  WHERE d.Rmdetail_id = p_RmdetailId;
END //

DROP PROCEDURE IF EXISTS SP_Web_UpdateLibraryRate_GetLatestLabourRate //
CREATE PROCEDURE SP_Web_UpdateLibraryRate_GetLatestLabourRate(IN p_LabourNo INT, IN p_FromDate DATETIME, IN p_ToDate DATETIME, IN p_RMId INT)
BEGIN
  SELECT d.Net_Rate FROM Rate_List_Detail d JOIN Rate_List r ON r.RM_Id = d.RM_Id
  WHERE r.Item_Type = 1 AND d.Item_No = p_LabourNo AND d.Rate_Date BETWEEN DATE(p_FromDate) AND DATE(p_ToDate)
    AND (IFNULL(p_RMId, 0) = 0 OR d.RM_Id = p_RMId)
  ORDER BY d.Rate_Date DESC, d.Rmdetail_id DESC LIMIT 1;
END //

DROP PROCEDURE IF EXISTS SP_Web_UpdateLibraryRate_GetLowestLabourRate //
CREATE PROCEDURE SP_Web_UpdateLibraryRate_GetLowestLabourRate(IN p_LabourNo INT, IN p_FromDate DATETIME, IN p_ToDate DATETIME, IN p_RMId INT)
BEGIN
  SELECT MIN(d.Net_Rate) AS Net_Rate FROM Rate_List_Detail d JOIN Rate_List r ON r.RM_Id = d.RM_Id
  WHERE r.Item_Type = 1 AND d.Item_No = p_LabourNo AND d.Rate_Date BETWEEN DATE(p_FromDate) AND DATE(p_ToDate)
    AND (IFNULL(p_RMId, 0) = 0 OR d.RM_Id = p_RMId);
END //

DROP PROCEDURE IF EXISTS SP_Web_UpdateLibraryRate_GetHighestLabourRate //
CREATE PROCEDURE SP_Web_UpdateLibraryRate_GetHighestLabourRate(IN p_LabourNo INT, IN p_FromDate DATETIME, IN p_ToDate DATETIME, IN p_RMId INT)
BEGIN
  SELECT MAX(d.Net_Rate) AS Net_Rate FROM Rate_List_Detail d JOIN Rate_List r ON r.RM_Id = d.RM_Id
  WHERE r.Item_Type = 1 AND d.Item_No = p_LabourNo AND d.Rate_Date BETWEEN DATE(p_FromDate) AND DATE(p_ToDate)
    AND (IFNULL(p_RMId, 0) = 0 OR d.RM_Id = p_RMId);
END //

-- The new library rate (including tax) of a material or labour item; answers the rows changed.
DROP PROCEDURE IF EXISTS SP_Web_UpdateLibraryRate_UpdateMaterialRateMaster //
CREATE PROCEDURE SP_Web_UpdateLibraryRate_UpdateMaterialRateMaster(IN p_MaterialRate DECIMAL(18,4), IN p_MaterialNo INT)
BEGIN
  UPDATE Material_Library SET Price = p_MaterialRate WHERE Material_No = p_MaterialNo;
  SELECT ROW_COUNT() AS Rows_Changed;
END //

DROP PROCEDURE IF EXISTS SP_Web_UpdateLibraryRate_UpdateLabourRateMaster //
CREATE PROCEDURE SP_Web_UpdateLibraryRate_UpdateLabourRateMaster(IN p_LabourRate DECIMAL(18,4), IN p_LabourNo INT)
BEGIN
  UPDATE Labour_Lib SET Labour_Rate = p_LabourRate WHERE Labour_No = p_LabourNo;
  SELECT ROW_COUNT() AS Rows_Changed;
END //

DROP PROCEDURE IF EXISTS SP_Web_UpdateLibraryRate_MatLabLibRateDelete //
CREATE PROCEDURE SP_Web_UpdateLibraryRate_MatLabLibRateDelete(IN p_UserName VARCHAR(100), IN p_CompName VARCHAR(100))
BEGIN
  DELETE FROM MatLab_Lib_Rate WHERE User_Name = p_UserName AND Comp_Name = p_CompName;
  SELECT ROW_COUNT() AS Rows_Deleted;
END //

DROP PROCEDURE IF EXISTS SP_Web_UpdateLibraryRate_MatLabLibRateInsert //
CREATE PROCEDURE SP_Web_UpdateLibraryRate_MatLabLibRateInsert(IN p_LibNo INT, IN p_ItemNo INT, IN p_Name VARCHAR(200),
  IN p_LatestRate DECIMAL(18,4), IN p_LowestRate DECIMAL(18,4), IN p_HighestRate DECIMAL(18,4), IN p_LibraryRate DECIMAL(18,4),
  IN p_SelectedRate DECIMAL(18,4), IN p_UserName VARCHAR(100), IN p_CompName VARCHAR(100))
BEGIN
  INSERT INTO MatLab_Lib_Rate (Lib_No, Item_No, Item_Name, Latest_Rate, Lowest_Rate, Highest_Rate, Library_Rate, Selected_Rate, User_Name, Comp_Name)
  VALUES (p_LibNo, p_ItemNo, p_Name, p_LatestRate, p_LowestRate, p_HighestRate, p_LibraryRate, p_SelectedRate, p_UserName, p_CompName);
  SELECT ROW_COUNT() AS Rows_Added;
END //

-- ---------------------------------------------------------------- MergeDuplicates

-- Merges item p_OldNo (the left tree's pick) into p_NewNo: task-library requirements, project-task estimates and rate
-- lines move to p_NewNo (a requirement the task already has for p_NewNo is kept), then p_OldNo is deleted.
DROP PROCEDURE IF EXISTS SP_Web_MaterialLibrary_MergeMaterialLabourTask //
CREATE PROCEDURE SP_Web_MaterialLibrary_MergeMaterialLabourTask(IN p_OldNo INT, IN p_NewNo INT, IN p_NodeType VARCHAR(20))
BEGIN
  IF p_OldNo = p_NewNo THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'Please select two different items to merge.';
  END IF;
  IF p_NodeType = 'Material' THEN
    UPDATE IGNORE Task_Lib_Material SET Material_No = p_NewNo WHERE Material_No = p_OldNo;
    DELETE FROM Task_Lib_Material WHERE Material_No = p_OldNo;
    UPDATE Project_Task_Material SET Material_No = p_NewNo WHERE Material_No = p_OldNo;
    UPDATE Material_Quality_Check SET Material_No = p_NewNo WHERE Material_No = p_OldNo;
    UPDATE Rate_List_Detail d JOIN Rate_List r ON r.RM_Id = d.RM_Id SET d.Item_No = p_NewNo WHERE r.Item_Type = 0 AND d.Item_No = p_OldNo;
    DELETE FROM Material_Brand WHERE Mat_Tree_Id = (SELECT Tree_Id FROM Material_Library WHERE Material_No = p_OldNo);
    DELETE FROM Material_Library WHERE Material_No = p_OldNo;
  ELSEIF p_NodeType = 'Labour' THEN
    UPDATE IGNORE Task_Lib_Labour SET Labour_No = p_NewNo WHERE Labour_No = p_OldNo;
    DELETE FROM Task_Lib_Labour WHERE Labour_No = p_OldNo;
    UPDATE Project_Task_Labour SET Labour_No = p_NewNo WHERE Labour_No = p_OldNo;
    UPDATE Rate_List_Detail d JOIN Rate_List r ON r.RM_Id = d.RM_Id SET d.Item_No = p_NewNo WHERE r.Item_Type = 1 AND d.Item_No = p_OldNo;
    DELETE FROM Labour_Lib WHERE Labour_No = p_OldNo;
  ELSEIF p_NodeType = 'Task' THEN
    UPDATE Project_Task SET Lib_Task_No = p_NewNo WHERE Lib_Task_No = p_OldNo;
    DELETE FROM Task_Lib_Material WHERE Lib_Task_No = p_OldNo;
    DELETE FROM Task_Lib_Labour WHERE Lib_Task_No = p_OldNo;
    DELETE FROM Task_Lib_Equipment WHERE Lib_Task_No = p_OldNo;
    DELETE FROM Task_Lib_QC WHERE Lib_Task_No = p_OldNo;
    DELETE FROM Task_Lib WHERE Lib_Task_No = p_OldNo;
  END IF;
  SELECT ROW_COUNT() AS Rows_Deleted;
END //

-- ---------------------------------------------------------------- tree search pop-ups (searchpopup.ascx: labour type 17, equipment 24)

-- Labour / equipment of the library whose name holds the text (Id, Name), and an item's tree id.
DROP PROCEDURE IF EXISTS SP_Web_Search_GetLabourListUC //
CREATE PROCEDURE SP_Web_Search_GetLabourListUC(IN p_LibNo INT, IN p_LabourName VARCHAR(200))
BEGIN
  SELECT Labour_No AS Id, Labour_Name AS Name FROM Labour_Lib
  WHERE Lib_No = p_LibNo AND Lib_Child_No = 0 AND Labour_Name LIKE CONCAT('%', IFNULL(p_LabourName, ''), '%')
  ORDER BY Labour_Name;
END //

DROP PROCEDURE IF EXISTS SP_Web_Search_GetEquipmentLibraryUC //
CREATE PROCEDURE SP_Web_Search_GetEquipmentLibraryUC(IN p_Name VARCHAR(200), IN p_LibNo INT)
BEGIN
  SELECT Equip_No AS Id, Equip_Name AS Name FROM Equipment_Lib
  WHERE Lib_No = p_LibNo AND Lib_Child_No = 0 AND Equip_Name LIKE CONCAT('%', IFNULL(p_Name, ''), '%')
  ORDER BY Equip_Name;
END //

DROP PROCEDURE IF EXISTS SP_Web_Search_GetLabourTreeIDUC //
CREATE PROCEDURE SP_Web_Search_GetLabourTreeIDUC(IN p_LabourNo INT)
BEGIN
  SELECT Tree_Id FROM Labour_Lib WHERE Labour_No = p_LabourNo;
END //

DROP PROCEDURE IF EXISTS SP_Web_Search_GetEquipTreeIDUC //
CREATE PROCEDURE SP_Web_Search_GetEquipTreeIDUC(IN p_EquipNo INT)
BEGIN
  SELECT Tree_Id FROM Equipment_Lib WHERE Equip_No = p_EquipNo;
END //

-- The auto-complete of the same pop-ups (DataService stand-in); replace 20_services.sql's versions, which named
-- Labour_Library and Equipment_Library tables.
DROP PROCEDURE IF EXISTS SP_Web_DataService_GetLabourList //
CREATE PROCEDURE SP_Web_DataService_GetLabourList(IN p_PrefixText VARCHAR(200), IN p_LibNo INT)
BEGIN
  SELECT Labour_No, Labour_Name FROM Labour_Lib
  WHERE Lib_No = p_LibNo AND Lib_Child_No = 0 AND Labour_Name LIKE CONCAT(p_PrefixText, '%') ORDER BY Labour_Name;
END //

DROP PROCEDURE IF EXISTS SP_Web_DataService_GetEquipmentList //
CREATE PROCEDURE SP_Web_DataService_GetEquipmentList(IN p_PrefixText VARCHAR(200), IN p_LibNo INT)
BEGIN
  SELECT Equip_No, Equip_Name FROM Equipment_Lib
  WHERE Lib_No = p_LibNo AND Lib_Child_No = 0 AND Equip_Name LIKE CONCAT(p_PrefixText, '%') ORDER BY Equip_Name;
END //

-- ---------------------------------------------------------------- LibraryManager's copy (40_library.sql)

-- The labour groups and labour of library p_FromLibNo (and its labour categories) as new nodes of library p_ToLibNo,
-- parents before children; units and categories go to the new library's ones of the same name.
DROP PROCEDURE IF EXISTS SP_Web_LibraryManager_CopyLibrary_Labour //
CREATE PROCEDURE SP_Web_LibraryManager_CopyLibrary_Labour(IN p_FromLibNo INT, IN p_ToLibNo INT)
BEGIN
  DECLARE v_Done INT DEFAULT 0;
  DECLARE v_OldNo, v_ParentNo, v_NewNo INT;
  DECLARE v_NewTree VARCHAR(500);
  DECLARE curItems CURSOR FOR SELECT Labour_No, Parent FROM Labour_Lib WHERE Lib_No = p_FromLibNo
    ORDER BY CHAR_LENGTH(Tree_Id) - CHAR_LENGTH(REPLACE(Tree_Id, '.', '')), Labour_No;
  DECLARE CONTINUE HANDLER FOR NOT FOUND SET v_Done = 1;
  INSERT INTO Labour_Category (Lib_No, Cat_Level, Cat_Name)
    SELECT p_ToLibNo, Cat_Level, Cat_Name FROM Labour_Category WHERE Lib_No = p_FromLibNo ORDER BY Cat_Id;
  DROP TEMPORARY TABLE IF EXISTS tmp_LabourCopy;
  CREATE TEMPORARY TABLE tmp_LabourCopy (Old_No INT PRIMARY KEY, New_No INT, New_Tree VARCHAR(500));
  OPEN curItems;
  copy_items: LOOP
    FETCH curItems INTO v_OldNo, v_ParentNo;
    IF v_Done = 1 THEN LEAVE copy_items; END IF;
    INSERT INTO Labour_Lib (Lib_No, Labour_Name, Parent, Lib_Child_No, Unit_No, Type_of_Emp, Minimum_Work_Qty, LabourRate_Basic, Tax_Scheme_Id,
      Tax_Amt, Labour_Rate, LCat1, LCat2, LCat3, Master_No, Created_By)
    SELECT p_ToLibNo, l.Labour_Name, IFNULL((SELECT New_No FROM tmp_LabourCopy WHERE Old_No = v_ParentNo), 0), l.Lib_Child_No,
      IFNULL((SELECT n.Unit_No FROM Unit_Lib o JOIN Unit_Lib n ON n.Lib_No = p_ToLibNo AND n.Unit_Name = o.Unit_Name WHERE o.Unit_No = l.Unit_No LIMIT 1), 0),
      l.Type_of_Emp, l.Minimum_Work_Qty, l.LabourRate_Basic, l.Tax_Scheme_Id, l.Tax_Amt, l.Labour_Rate,
      IFNULL((SELECT n.Cat_Id FROM Labour_Category o JOIN Labour_Category n ON n.Lib_No = p_ToLibNo AND n.Cat_Level = o.Cat_Level AND n.Cat_Name = o.Cat_Name WHERE o.Cat_Id = l.LCat1 LIMIT 1), 0),
      IFNULL((SELECT n.Cat_Id FROM Labour_Category o JOIN Labour_Category n ON n.Lib_No = p_ToLibNo AND n.Cat_Level = o.Cat_Level AND n.Cat_Name = o.Cat_Name WHERE o.Cat_Id = l.LCat2 LIMIT 1), 0),
      IFNULL((SELECT n.Cat_Id FROM Labour_Category o JOIN Labour_Category n ON n.Lib_No = p_ToLibNo AND n.Cat_Level = o.Cat_Level AND n.Cat_Name = o.Cat_Name WHERE o.Cat_Id = l.LCat3 LIMIT 1), 0),
      l.Master_No, l.Created_By
    FROM Labour_Lib l WHERE l.Labour_No = v_OldNo;
    SET v_NewNo = LAST_INSERT_ID();
    SET v_NewTree = CONCAT(IFNULL((SELECT New_Tree FROM tmp_LabourCopy WHERE Old_No = v_ParentNo), CONCAT(p_ToLibNo, '.')), v_NewNo, '.');
    INSERT INTO tmp_LabourCopy (Old_No, New_No, New_Tree) VALUES (v_OldNo, v_NewNo, v_NewTree);
    UPDATE Labour_Lib SET Tree_Id = v_NewTree WHERE Labour_No = v_NewNo;
  END LOOP;
  CLOSE curItems;
  DROP TEMPORARY TABLE tmp_LabourCopy;
END //

DROP PROCEDURE IF EXISTS SP_Web_LibraryManager_CopyLibrary_Equipment //
CREATE PROCEDURE SP_Web_LibraryManager_CopyLibrary_Equipment(IN p_FromLibNo INT, IN p_ToLibNo INT)
BEGIN
  DECLARE v_Done INT DEFAULT 0;
  DECLARE v_OldNo, v_ParentNo, v_NewNo INT;
  DECLARE v_NewTree VARCHAR(500);
  DECLARE curItems CURSOR FOR SELECT Equip_No, Parent FROM Equipment_Lib WHERE Lib_No = p_FromLibNo
    ORDER BY CHAR_LENGTH(Tree_Id) - CHAR_LENGTH(REPLACE(Tree_Id, '.', '')), Equip_No;
  DECLARE CONTINUE HANDLER FOR NOT FOUND SET v_Done = 1;
  DROP TEMPORARY TABLE IF EXISTS tmp_EquipmentCopy;
  CREATE TEMPORARY TABLE tmp_EquipmentCopy (Old_No INT PRIMARY KEY, New_No INT, New_Tree VARCHAR(500));
  OPEN curItems;
  copy_items: LOOP
    FETCH curItems INTO v_OldNo, v_ParentNo;
    IF v_Done = 1 THEN LEAVE copy_items; END IF;
    INSERT INTO Equipment_Lib (Lib_No, Equip_Name, Parent, Lib_Child_No, Unit_No, Minimum_Qty, Equip_Cost, Run_Cost, HiredCost_Basic, Hired_Cost,
      Tax_Scheme_Id, Tax_Amt, Created_By)
    SELECT p_ToLibNo, e.Equip_Name, IFNULL((SELECT New_No FROM tmp_EquipmentCopy WHERE Old_No = v_ParentNo), 0), e.Lib_Child_No,
      IFNULL((SELECT n.Unit_No FROM Unit_Lib o JOIN Unit_Lib n ON n.Lib_No = p_ToLibNo AND n.Unit_Name = o.Unit_Name WHERE o.Unit_No = e.Unit_No LIMIT 1), 0),
      e.Minimum_Qty, e.Equip_Cost, e.Run_Cost, e.HiredCost_Basic, e.Hired_Cost, e.Tax_Scheme_Id, e.Tax_Amt, e.Created_By
    FROM Equipment_Lib e WHERE e.Equip_No = v_OldNo;
    SET v_NewNo = LAST_INSERT_ID();
    SET v_NewTree = CONCAT(IFNULL((SELECT New_Tree FROM tmp_EquipmentCopy WHERE Old_No = v_ParentNo), CONCAT(p_ToLibNo, '.')), v_NewNo, '.');
    INSERT INTO tmp_EquipmentCopy (Old_No, New_No, New_Tree) VALUES (v_OldNo, v_NewNo, v_NewTree);
    UPDATE Equipment_Lib SET Tree_Id = v_NewTree WHERE Equip_No = v_NewNo;
  END LOOP;
  CLOSE curItems;
  DROP TEMPORARY TABLE tmp_EquipmentCopy;
END //

DELIMITER ;
