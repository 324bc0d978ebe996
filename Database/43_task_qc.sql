-- Task library (TaskLibrary) and quality-check library (QualityCheckLibrary), with the procedures
-- behind TaskLibraryDL, TaskCategoriesDL and QCDL.

-- Task_Lib: Lib_Task_No; Lib_No, Lib_Parent_No (0 = top), Task_Type (31 group, 4 task), Unit_No (Unit_Lib), Tree_Id "<lib>.<no>.<no>."
CREATE TABLE IF NOT EXISTS Task_Lib (
  Lib_Task_No INT AUTO_INCREMENT PRIMARY KEY,
  Lib_No INT NOT NULL,
  Lib_Parent_No INT NOT NULL DEFAULT 0,
  Task_Name VARCHAR(500) NOT NULL,
  Task_Type INT NOT NULL,
  Unit_No INT NOT NULL DEFAULT 0,
  Category_Code INT NOT NULL DEFAULT 0,
  Category_Code2 INT NULL,
  Minimum_Qty DECIMAL(18,4) NOT NULL DEFAULT 0,
  Time_Unit_Vol DECIMAL(18,4) NOT NULL DEFAULT 0,
  Specification VARCHAR(4000) NOT NULL DEFAULT '',
  Tree_Id VARCHAR(400) NOT NULL DEFAULT '',
  Created_By VARCHAR(100) NULL,
  Created_On DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,
  Modified_By VARCHAR(100) NULL,
  KEY (Lib_No, Lib_Parent_No)
);

-- Task_Category: Category_Code; Lib_No, Cat_Type_Id (1 = category 1, 2 = category 2), Category_Name
CREATE TABLE IF NOT EXISTS Task_Category (
  Category_Code INT AUTO_INCREMENT PRIMARY KEY,
  Category_Name VARCHAR(200) NOT NULL,
  Lib_No INT NOT NULL,
  Cat_Type_Id INT NOT NULL,
  GUID INT NOT NULL,
  SAC_Code VARCHAR(20) NOT NULL DEFAULT '0'
);

-- Task_Lib_Material: (Lib_Task_No, Material_No); Lib_No, Qty_For_Unit_Volume per unit of the task
CREATE TABLE IF NOT EXISTS Task_Lib_Material (
  Lib_Task_No INT NOT NULL,
  Material_No INT NOT NULL,
  Lib_No INT NOT NULL,
  Qty_For_Unit_Volume DECIMAL(18,4) NOT NULL DEFAULT 0,
  Specification VARCHAR(4000) NOT NULL DEFAULT '',
  Created_By VARCHAR(100) NULL,
  PRIMARY KEY (Lib_Task_No, Material_No)
);

-- Task_Lib_Labour: (Lib_Task_No, Labour_No); Lib_No, Qty_For_Unit_Volume
CREATE TABLE IF NOT EXISTS Task_Lib_Labour (
  Lib_Task_No INT NOT NULL,
  Labour_No INT NOT NULL,
  Lib_No INT NOT NULL,
  Qty_For_Unit_Volume DECIMAL(18,4) NOT NULL DEFAULT 0,
  Specification VARCHAR(4000) NOT NULL DEFAULT '',
  Created_By VARCHAR(100) NULL,
  PRIMARY KEY (Lib_Task_No, Labour_No)
);

-- Task_Lib_Equipment: (Lib_Task_No, Equip_No); Lib_No, Qty_For_Unit_Volume
CREATE TABLE IF NOT EXISTS Task_Lib_Equipment (
  Lib_Task_No INT NOT NULL,
  Equip_No INT NOT NULL,
  Lib_No INT NOT NULL,
  Qty_For_Unit_Volume DECIMAL(18,4) NOT NULL DEFAULT 0,
  Specification VARCHAR(4000) NOT NULL DEFAULT '',
  Created_By VARCHAR(100) NULL,
  PRIMARY KEY (Lib_Task_No, Equip_No)
);

-- Task_Lib_QC: (Lib_Task_No, QC_Lib_Id); Lib_No
CREATE TABLE IF NOT EXISTS Task_Lib_QC (
  Lib_Task_No INT NOT NULL,
  QC_Lib_Id INT NOT NULL,
  Lib_No INT NOT NULL,
  Created_By VARCHAR(100) NULL,
  PRIMARY KEY (Lib_Task_No, QC_Lib_Id)
);

-- QC_Lib: QC_Lib_Id; GUID, QC_Parent_No (0 = top), QC_Type_Id (1 group, 0 check), QC_Name, QC_Desc, QC_Doc_Id
CREATE TABLE IF NOT EXISTS QC_Lib (
  QC_Lib_Id INT AUTO_INCREMENT PRIMARY KEY,
  GUID INT NOT NULL,
  QC_Parent_No INT NOT NULL DEFAULT 0,
  QC_Type_Id INT NOT NULL DEFAULT 0,
  QC_Name VARCHAR(500) NOT NULL,
  QC_Desc VARCHAR(4000) NOT NULL DEFAULT '',
  QC_Doc_Id VARCHAR(200) NOT NULL DEFAULT '',
  Created_By VARCHAR(100) NULL,
  Created_On DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,
  Modified_By VARCHAR(100) NULL,
  KEY (GUID, QC_Parent_No)
);

DELIMITER //

-- Task tree: the children of p_ParentTaskNo (0 = top) in the library, groups first.
DROP PROCEDURE IF EXISTS SP_Web_TaskLibrary_GetTaskListFromTaskLibrary //
CREATE PROCEDURE SP_Web_TaskLibrary_GetTaskListFromTaskLibrary(IN p_LibNo INT, IN p_ParentTaskNo INT)
BEGIN
  SELECT Lib_Task_No, Task_Name, Task_Type, Tree_Id AS Tree_id FROM Task_Lib
  WHERE Lib_No = p_LibNo AND Lib_Parent_No = IFNULL(p_ParentTaskNo, 0)
  ORDER BY Task_Type DESC, Task_Name;
END //

DROP PROCEDURE IF EXISTS SP_Web_TaskLibrary_GetMaterialRequirementFromTaskLibrary //
CREATE PROCEDURE SP_Web_TaskLibrary_GetMaterialRequirementFromTaskLibrary(IN p_TaskNo INT, IN p_LibNo INT)
BEGIN
  SELECT r.Material_No AS material_no, m.Material_Name, r.Qty_For_Unit_Volume AS qty_for_unit_Volume, IFNULL(u.Unit_Name, '') AS unit_name
  FROM Task_Lib_Material r JOIN Material_Library m ON m.Material_No = r.Material_No
  LEFT JOIN Unit_Lib u ON u.Unit_No = m.Unit_Technical
  WHERE r.Lib_Task_No = p_TaskNo ORDER BY m.Material_Name;
END //

DROP PROCEDURE IF EXISTS SP_Web_TaskLibrary_GetLabourRequirementFromTaskLibrary //
CREATE PROCEDURE SP_Web_TaskLibrary_GetLabourRequirementFromTaskLibrary(IN p_TaskNo INT, IN p_LibNo INT)
BEGIN
  SELECT r.Labour_No AS Labour_no, l.Labour_Name AS Labour_name, r.Qty_For_Unit_Volume AS qty_for_unit_Volume, IFNULL(u.Unit_Name, '') AS unit_name
  FROM Task_Lib_Labour r JOIN Labour_Lib l ON l.Labour_No = r.Labour_No
  LEFT JOIN Unit_Lib u ON u.Unit_No = l.Unit_No
  WHERE r.Lib_Task_No = p_TaskNo ORDER BY l.Labour_Name;
END //

DROP PROCEDURE IF EXISTS SP_Web_TaskLibrary_GetEquipmentRequirementFromTaskLibrary //
CREATE PROCEDURE SP_Web_TaskLibrary_GetEquipmentRequirementFromTaskLibrary(IN p_TaskNo INT, IN p_LibNo INT)
BEGIN
  SELECT r.Equip_No AS Equip_no, e.Equip_Name AS Equip_name, r.Qty_For_Unit_Volume AS qty_for_unit_Volume, IFNULL(u.Unit_Name, '') AS unit_name
  FROM Task_Lib_Equipment r JOIN Equipment_Lib e ON e.Equip_No = r.Equip_No
  LEFT JOIN Unit_Lib u ON u.Unit_No = e.Unit_No
  WHERE r.Lib_Task_No = p_TaskNo ORDER BY e.Equip_Name;
END //

DROP PROCEDURE IF EXISTS SP_Web_TaskLibrary_GetQCRequirementFromTaskLibrary //
CREATE PROCEDURE SP_Web_TaskLibrary_GetQCRequirementFromTaskLibrary(IN p_TaskNo INT, IN p_LibNo INT)
BEGIN
  SELECT q.QC_Name AS QC_name, q.QC_Lib_Id FROM Task_Lib_QC r JOIN QC_Lib q ON q.QC_Lib_Id = r.QC_Lib_Id
  WHERE r.Lib_Task_No = p_TaskNo ORDER BY q.QC_Name;
END //

DROP PROCEDURE IF EXISTS SP_Web_TaskLibrary_GetTaskLibrary //
CREATE PROCEDURE SP_Web_TaskLibrary_GetTaskLibrary(IN p_LibTaskNo INT)
BEGIN
  SELECT Lib_Task_No, Task_Name, Task_Type, Lib_Parent_No, Category_Code, Category_Code2, Unit_No, Minimum_Qty, Specification, Tree_Id
  FROM Task_Lib WHERE Lib_Task_No = p_LibTaskNo;
END //

-- p_Name: 1 material, 2 labour, 3 equipment; p_No the item, p_TaskNo the library task.
DROP PROCEDURE IF EXISTS SP_Web_TaskLibrary_GetLinkages //
CREATE PROCEDURE SP_Web_TaskLibrary_GetLinkages(IN p_Name INT, IN p_No INT, IN p_LibNo INT, IN p_TaskNo INT)
BEGIN
  IF p_Name = 1 THEN
    SELECT Qty_For_Unit_Volume, Specification FROM Task_Lib_Material WHERE Lib_Task_No = p_TaskNo AND Material_No = p_No;
  ELSEIF p_Name = 2 THEN
    SELECT Qty_For_Unit_Volume, Specification FROM Task_Lib_Labour WHERE Lib_Task_No = p_TaskNo AND Labour_No = p_No;
  ELSE
    SELECT Qty_For_Unit_Volume, Specification FROM Task_Lib_Equipment WHERE Lib_Task_No = p_TaskNo AND Equip_No = p_No;
  END IF;
END //

DROP PROCEDURE IF EXISTS SP_Web_TaskLibrary_GetUnit //
CREATE PROCEDURE SP_Web_TaskLibrary_GetUnit(IN p_LibNo INT)
BEGIN
  SELECT Unit_No, Unit_Name FROM Unit_Lib WHERE Lib_No = p_LibNo ORDER BY Unit_Name;
END //

DROP PROCEDURE IF EXISTS SP_Web_TaskLibrary_GetTaskLibrarCategories //
CREATE PROCEDURE SP_Web_TaskLibrary_GetTaskLibrarCategories(IN p_CatId INT, IN p_LibNo INT)
BEGIN
  SELECT Category_Code, Category_Name FROM Task_Category WHERE Cat_Type_Id = p_CatId AND Lib_No = p_LibNo ORDER BY Category_Name;
END //

-- p_TaskType 1 = group (stored 31), 2 = task (stored 4). p_LibParentNo is the node selected in the tree: a task there
-- (or no row of the library) puts the new row beside it / at the top. Returns the new Lib_Task_No.
DROP PROCEDURE IF EXISTS SP_Web_TaskLibrary_TaskLibInsert //
CREATE PROCEDURE SP_Web_TaskLibrary_TaskLibInsert(IN p_TaskName VARCHAR(500), IN p_TimeUnitVol DECIMAL(18,4), IN p_UnitNo INT, IN p_LibParentNo INT,
  IN p_LibChildNo INT, IN p_CategoryCode INT, IN p_MinQty DECIMAL(18,4), IN p_LibNo INT, IN p_TaskType INT, IN p_LibTaskNo INT,
  IN p_UserName VARCHAR(100), IN p_Specification VARCHAR(4000))
BEGIN
  DECLARE v_Parent INT DEFAULT 0;
  DECLARE v_Prefix VARCHAR(400) DEFAULT CONCAT(p_LibNo, '.');
  DECLARE v_No INT;
  SELECT IF(Task_Type = 31, Lib_Task_No, Lib_Parent_No) INTO v_Parent FROM Task_Lib WHERE Lib_Task_No = p_LibParentNo AND Lib_No = p_LibNo;
  SELECT Tree_Id INTO v_Prefix FROM Task_Lib WHERE Lib_Task_No = v_Parent;
  INSERT INTO Task_Lib (Lib_No, Lib_Parent_No, Task_Name, Task_Type, Unit_No, Category_Code, Minimum_Qty, Time_Unit_Vol, Specification, Created_By)
  VALUES (p_LibNo, v_Parent, TRIM(p_TaskName), IF(p_TaskType = 1, 31, 4), IFNULL(p_UnitNo, 0), IFNULL(p_CategoryCode, 0), IFNULL(p_MinQty, 0),
          IFNULL(p_TimeUnitVol, 0), IFNULL(p_Specification, ''), p_UserName);
  SET v_No = LAST_INSERT_ID();
  UPDATE Task_Lib SET Tree_Id = CONCAT(v_Prefix, v_No, '.') WHERE Lib_Task_No = v_No;
  SELECT v_No AS Lib_Task_No;
END //

-- The parent stays: moving is cut and paste's work.
DROP PROCEDURE IF EXISTS SP_Web_TaskLibrary_TaskLibUpdate //
CREATE PROCEDURE SP_Web_TaskLibrary_TaskLibUpdate(IN p_TaskName VARCHAR(500), IN p_UnitNo INT, IN p_LibParentNo INT, IN p_CategoryCode INT,
  IN p_MinQty DECIMAL(18,4), IN p_LibNo INT, IN p_CategoryCode2 INT, IN p_LibTaskNo INT, IN p_UserName VARCHAR(100))
BEGIN
  UPDATE Task_Lib SET Task_Name = TRIM(p_TaskName), Unit_No = IFNULL(p_UnitNo, 0), Category_Code = IFNULL(p_CategoryCode, 0),
    Category_Code2 = p_CategoryCode2, Minimum_Qty = IFNULL(p_MinQty, 0), Modified_By = p_UserName
  WHERE Lib_Task_No = p_LibTaskNo;
  SELECT ROW_COUNT() AS Rows_Changed;
END //

-- A group that still holds tasks or groups is refused (the page's child count is 0 for a group never opened).
DROP PROCEDURE IF EXISTS SP_Web_TaskLibrary_TaskLibDelete //
CREATE PROCEDURE SP_Web_TaskLibrary_TaskLibDelete(IN p_LibNo INT, IN p_TaskNo INT, IN p_UserName VARCHAR(100))
BEGIN
  IF EXISTS (SELECT 1 FROM Task_Lib WHERE Lib_Parent_No = p_TaskNo AND p_TaskNo > 0) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'There are task or groups defined below this group. Cannot delete.';
  END IF;
  DELETE FROM Task_Lib_Material WHERE Lib_Task_No = p_TaskNo;
  DELETE FROM Task_Lib_Labour WHERE Lib_Task_No = p_TaskNo;
  DELETE FROM Task_Lib_Equipment WHERE Lib_Task_No = p_TaskNo;
  DELETE FROM Task_Lib_QC WHERE Lib_Task_No = p_TaskNo;
  DELETE FROM Task_Lib WHERE Lib_Task_No = p_TaskNo AND Lib_No = p_LibNo;
  SELECT ROW_COUNT() AS Rows_Deleted;
END //

DROP PROCEDURE IF EXISTS SP_Web_TaskLibrary_LinkageInsert //
CREATE PROCEDURE SP_Web_TaskLibrary_LinkageInsert(IN p_Name INT, IN p_LibNo INT, IN p_TaskNo INT, IN p_No INT, IN p_QtyUnitVol DECIMAL(18,4),
  IN p_UserName VARCHAR(100), IN p_Specification VARCHAR(4000))
BEGIN
  IF p_Name = 1 THEN
    INSERT INTO Task_Lib_Material (Lib_Task_No, Material_No, Lib_No, Qty_For_Unit_Volume, Specification, Created_By)
    VALUES (p_TaskNo, p_No, p_LibNo, IFNULL(p_QtyUnitVol, 0), IFNULL(p_Specification, ''), p_UserName);
  ELSEIF p_Name = 2 THEN
    INSERT INTO Task_Lib_Labour (Lib_Task_No, Labour_No, Lib_No, Qty_For_Unit_Volume, Specification, Created_By)
    VALUES (p_TaskNo, p_No, p_LibNo, IFNULL(p_QtyUnitVol, 0), IFNULL(p_Specification, ''), p_UserName);
  ELSE
    INSERT INTO Task_Lib_Equipment (Lib_Task_No, Equip_No, Lib_No, Qty_For_Unit_Volume, Specification, Created_By)
    VALUES (p_TaskNo, p_No, p_LibNo, IFNULL(p_QtyUnitVol, 0), IFNULL(p_Specification, ''), p_UserName);
  END IF;
  SELECT ROW_COUNT() AS Rows_Added;
END //

DROP PROCEDURE IF EXISTS SP_Web_TaskLibrary_LinkageUpdate //
CREATE PROCEDURE SP_Web_TaskLibrary_LinkageUpdate(IN p_Name INT, IN p_LibNo INT, IN p_TaskNo INT, IN p_No INT, IN p_QtyUnitVol DECIMAL(18,4),
  IN p_UserName VARCHAR(100), IN p_Specification VARCHAR(4000))
BEGIN
  IF p_Name = 1 THEN
    UPDATE Task_Lib_Material SET Qty_For_Unit_Volume = IFNULL(p_QtyUnitVol, 0), Specification = IFNULL(p_Specification, '')
    WHERE Lib_Task_No = p_TaskNo AND Material_No = p_No;
  ELSEIF p_Name = 2 THEN
    UPDATE Task_Lib_Labour SET Qty_For_Unit_Volume = IFNULL(p_QtyUnitVol, 0), Specification = IFNULL(p_Specification, '')
    WHERE Lib_Task_No = p_TaskNo AND Labour_No = p_No;
  ELSE
    UPDATE Task_Lib_Equipment SET Qty_For_Unit_Volume = IFNULL(p_QtyUnitVol, 0), Specification = IFNULL(p_Specification, '')
    WHERE Lib_Task_No = p_TaskNo AND Equip_No = p_No;
  END IF;
  SELECT ROW_COUNT() AS Rows_Changed;
END //

DROP PROCEDURE IF EXISTS SP_Web_TaskLibrary_LinkageDelete //
CREATE PROCEDURE SP_Web_TaskLibrary_LinkageDelete(IN p_Name INT, IN p_LibNo INT, IN p_TaskNo INT, IN p_No INT, IN p_UserName VARCHAR(100))
BEGIN
  IF p_Name = 1 THEN
    DELETE FROM Task_Lib_Material WHERE Lib_Task_No = p_TaskNo AND Material_No = p_No;
  ELSEIF p_Name = 2 THEN
    DELETE FROM Task_Lib_Labour WHERE Lib_Task_No = p_TaskNo AND Labour_No = p_No;
  ELSE
    DELETE FROM Task_Lib_Equipment WHERE Lib_Task_No = p_TaskNo AND Equip_No = p_No;
  END IF;
  SELECT ROW_COUNT() AS Rows_Deleted;
END //

DROP PROCEDURE IF EXISTS SP_Web_TaskLibrary_QCLinkageInsert //
CREATE PROCEDURE SP_Web_TaskLibrary_QCLinkageInsert(IN p_LibNo INT, IN p_LibTaskNo INT, IN p_QCLibId INT, IN p_UserName VARCHAR(100))
BEGIN
  INSERT IGNORE INTO Task_Lib_QC (Lib_Task_No, QC_Lib_Id, Lib_No, Created_By) VALUES (p_LibTaskNo, p_QCLibId, p_LibNo, p_UserName);
  SELECT ROW_COUNT() AS Rows_Added;
END //

DROP PROCEDURE IF EXISTS SP_Web_TaskLibrary_QCLinkageDelete //
CREATE PROCEDURE SP_Web_TaskLibrary_QCLinkageDelete(IN p_LibNo INT, IN p_LibTaskNo INT, IN p_QCLibId INT, IN p_UserName VARCHAR(100))
BEGIN
  DELETE FROM Task_Lib_QC WHERE Lib_Task_No = p_LibTaskNo AND QC_Lib_Id = p_QCLibId;
  SELECT ROW_COUNT() AS Rows_Deleted;
END //

DROP PROCEDURE IF EXISTS SP_Web_TaskLibrary_CheckTaskNameAlreadyExists //
CREATE PROCEDURE SP_Web_TaskLibrary_CheckTaskNameAlreadyExists(IN p_TaskName VARCHAR(500), IN p_LibNo INT)
BEGIN
  SELECT Lib_Task_No FROM Task_Lib WHERE Lib_No = p_LibNo AND Task_Name = TRIM(p_TaskName);
END //

DROP PROCEDURE IF EXISTS SP_Web_TaskLibrary_CheckMaterialInLibrary //
CREATE PROCEDURE SP_Web_TaskLibrary_CheckMaterialInLibrary(IN p_TaskNo INT, IN p_MaterialNo INT)
BEGIN
  SELECT Lib_Task_No FROM Task_Lib_Material WHERE Lib_Task_No = p_TaskNo AND Material_No = p_MaterialNo;
END //

DROP PROCEDURE IF EXISTS SP_Web_TaskLibrary_CheckLabourInLibrary //
CREATE PROCEDURE SP_Web_TaskLibrary_CheckLabourInLibrary(IN p_TaskNo INT, IN p_LabourNo INT)
BEGIN
  SELECT Lib_Task_No FROM Task_Lib_Labour WHERE Lib_Task_No = p_TaskNo AND Labour_No = p_LabourNo;
END //

DROP PROCEDURE IF EXISTS SP_Web_TaskLibrary_CheckEquipmentInLibrary //
CREATE PROCEDURE SP_Web_TaskLibrary_CheckEquipmentInLibrary(IN p_TaskNo INT, IN p_EquipNo INT)
BEGIN
  SELECT Lib_Task_No FROM Task_Lib_Equipment WHERE Lib_Task_No = p_TaskNo AND Equip_No = p_EquipNo;
END //

DROP PROCEDURE IF EXISTS SP_Web_TaskLibrary_CheckQualityInLibrary //
CREATE PROCEDURE SP_Web_TaskLibrary_CheckQualityInLibrary(IN p_TaskNo INT, IN p_QcId INT)
BEGIN
  SELECT Lib_Task_No FROM Task_Lib_QC WHERE Lib_Task_No = p_TaskNo AND QC_Lib_Id = p_QcId;
END //

-- Refusals shared by cut and copy: the source (a tree id) must exist, the target (a node number, 0 = the top of
-- the source's library) must be a group of the same library.
DROP PROCEDURE IF EXISTS SP_Web_TaskLibrary_PasteTarget //
CREATE PROCEDURE SP_Web_TaskLibrary_PasteTarget(IN p_DestinationTaskNo INT, IN p_SourceTreeId VARCHAR(400),
  OUT p_SourceNo INT, OUT p_LibNo INT, OUT p_DestTreeId VARCHAR(400))
BEGIN
  SET p_SourceNo = NULL;
  SELECT Lib_Task_No, Lib_No INTO p_SourceNo, p_LibNo FROM Task_Lib WHERE Tree_Id = TRIM(p_SourceTreeId);
  IF p_SourceNo IS NULL THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'Please select a node to ''Cut'' or ''Copy''.';
  END IF;
  SET p_DestTreeId = NULL;
  IF IFNULL(p_DestinationTaskNo, 0) = 0 THEN
    SET p_DestTreeId = CONCAT(p_LibNo, '.');
  ELSE
    SELECT Tree_Id INTO p_DestTreeId FROM Task_Lib WHERE Lib_Task_No = p_DestinationTaskNo AND Lib_No = p_LibNo AND Task_Type = 31;
  END IF;
  IF p_DestTreeId IS NULL THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'Please select a task group to ''paste'' into.';
  END IF;
END //

-- Moves the node with tree id p_SourceTreeId (and all below it) under p_DestinationTaskNo, rewriting the tree ids.
DROP PROCEDURE IF EXISTS SP_Web_TaskLibrary_CutPasteTreeNode //
CREATE PROCEDURE SP_Web_TaskLibrary_CutPasteTreeNode(IN p_DestinationTaskNo INT, IN p_SourceTreeId VARCHAR(400))
BEGIN
  DECLARE v_SourceNo, v_LibNo INT;
  DECLARE v_DestTreeId, v_NewTreeId VARCHAR(400);
  DECLARE v_OldTreeId VARCHAR(400) DEFAULT TRIM(p_SourceTreeId);
  CALL SP_Web_TaskLibrary_PasteTarget(p_DestinationTaskNo, p_SourceTreeId, v_SourceNo, v_LibNo, v_DestTreeId);
  IF v_DestTreeId LIKE CONCAT(v_OldTreeId, '%') THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'Please select a different node to ''paste'' into.';
  END IF;
  SET v_NewTreeId = CONCAT(v_DestTreeId, v_SourceNo, '.');
  UPDATE Task_Lib SET Lib_Parent_No = IFNULL(p_DestinationTaskNo, 0) WHERE Lib_Task_No = v_SourceNo;
  UPDATE Task_Lib SET Tree_Id = CONCAT(v_NewTreeId, SUBSTRING(Tree_Id, CHAR_LENGTH(v_OldTreeId) + 1))
  WHERE Lib_No = v_LibNo AND LEFT(Tree_Id, CHAR_LENGTH(v_OldTreeId)) = v_OldTreeId;
  SELECT v_SourceNo AS Lib_Task_No;
END //

-- Copies the node with tree id p_SourceTreeId, everything below it and their requirements under p_DestinationTaskNo.
DROP PROCEDURE IF EXISTS SP_Web_TaskLibrary_CopyPasteTreeNode //
CREATE PROCEDURE SP_Web_TaskLibrary_CopyPasteTreeNode(IN p_DestinationTaskNo INT, IN p_SourceTreeId VARCHAR(400), IN p_UserName VARCHAR(100))
BEGIN
  DECLARE v_SourceNo, v_LibNo, v_Old, v_New, v_Parent INT;
  DECLARE v_DestTreeId VARCHAR(400);
  CALL SP_Web_TaskLibrary_PasteTarget(p_DestinationTaskNo, p_SourceTreeId, v_SourceNo, v_LibNo, v_DestTreeId);
  DROP TEMPORARY TABLE IF EXISTS Tmp_Task_Copy;
  CREATE TEMPORARY TABLE Tmp_Task_Copy (Old_No INT PRIMARY KEY, New_No INT NOT NULL, Tree_Id VARCHAR(400) NOT NULL);
  SET v_Old = v_SourceNo, v_Parent = IFNULL(p_DestinationTaskNo, 0);
  WHILE v_Old IS NOT NULL DO
    INSERT INTO Task_Lib (Lib_No, Lib_Parent_No, Task_Name, Task_Type, Unit_No, Category_Code, Category_Code2, Minimum_Qty, Time_Unit_Vol, Specification, Created_By)
    SELECT Lib_No, v_Parent, Task_Name, Task_Type, Unit_No, Category_Code, Category_Code2, Minimum_Qty, Time_Unit_Vol, Specification, p_UserName
    FROM Task_Lib WHERE Lib_Task_No = v_Old;
    SET v_New = LAST_INSERT_ID();
    UPDATE Task_Lib SET Tree_Id = CONCAT(v_DestTreeId, v_New, '.') WHERE Lib_Task_No = v_New;
    INSERT INTO Tmp_Task_Copy VALUES (v_Old, v_New, CONCAT(v_DestTreeId, v_New, '.'));
    SET v_Old = NULL;
    SELECT t.Lib_Task_No, c.New_No, c.Tree_Id INTO v_Old, v_Parent, v_DestTreeId
    FROM Task_Lib t JOIN Tmp_Task_Copy c ON c.Old_No = t.Lib_Parent_No
    WHERE t.Lib_Task_No NOT IN (SELECT Old_No FROM Tmp_Task_Copy) AND t.Lib_Task_No NOT IN (SELECT New_No FROM Tmp_Task_Copy)
    ORDER BY t.Lib_Task_No LIMIT 1;
  END WHILE;
  INSERT INTO Task_Lib_Material (Lib_Task_No, Material_No, Lib_No, Qty_For_Unit_Volume, Specification, Created_By)
  SELECT c.New_No, r.Material_No, r.Lib_No, r.Qty_For_Unit_Volume, r.Specification, p_UserName FROM Task_Lib_Material r JOIN Tmp_Task_Copy c ON c.Old_No = r.Lib_Task_No;
  INSERT INTO Task_Lib_Labour (Lib_Task_No, Labour_No, Lib_No, Qty_For_Unit_Volume, Specification, Created_By)
  SELECT c.New_No, r.Labour_No, r.Lib_No, r.Qty_For_Unit_Volume, r.Specification, p_UserName FROM Task_Lib_Labour r JOIN Tmp_Task_Copy c ON c.Old_No = r.Lib_Task_No;
  INSERT INTO Task_Lib_Equipment (Lib_Task_No, Equip_No, Lib_No, Qty_For_Unit_Volume, Specification, Created_By)
  SELECT c.New_No, r.Equip_No, r.Lib_No, r.Qty_For_Unit_Volume, r.Specification, p_UserName FROM Task_Lib_Equipment r JOIN Tmp_Task_Copy c ON c.Old_No = r.Lib_Task_No;
  INSERT INTO Task_Lib_QC (Lib_Task_No, QC_Lib_Id, Lib_No, Created_By)
  SELECT c.New_No, r.QC_Lib_Id, r.Lib_No, p_UserName FROM Task_Lib_QC r JOIN Tmp_Task_Copy c ON c.Old_No = r.Lib_Task_No;
  SELECT New_No AS Lib_Task_No FROM Tmp_Task_Copy WHERE Old_No = v_SourceNo;
  DROP TEMPORARY TABLE Tmp_Task_Copy;
END //

-- Rebuilds every tree id of the library from the parent links, top level first.
DROP PROCEDURE IF EXISTS SP_Web_TaskLibrary_RegenerateTaskLibTreeId //
CREATE PROCEDURE SP_Web_TaskLibrary_RegenerateTaskLibTreeId(IN p_LibNo INT)
BEGIN
  DECLARE v_Done INT DEFAULT 0;
  DROP TEMPORARY TABLE IF EXISTS Tmp_Task_Tree;
  CREATE TEMPORARY TABLE Tmp_Task_Tree (Lib_Task_No INT PRIMARY KEY, Tree_Id VARCHAR(400) NOT NULL);
  INSERT INTO Tmp_Task_Tree SELECT Lib_Task_No, CONCAT(p_LibNo, '.', Lib_Task_No, '.') FROM Task_Lib WHERE Lib_No = p_LibNo AND Lib_Parent_No = 0;
  REPEAT
    INSERT INTO Tmp_Task_Tree SELECT t.Lib_Task_No, CONCAT(p.Tree_Id, t.Lib_Task_No, '.')
    FROM Task_Lib t JOIN Tmp_Task_Tree p ON p.Lib_Task_No = t.Lib_Parent_No
    WHERE t.Lib_No = p_LibNo AND t.Lib_Task_No NOT IN (SELECT Lib_Task_No FROM Tmp_Task_Tree);
    SET v_Done = (ROW_COUNT() = 0);
  UNTIL v_Done END REPEAT;
  UPDATE Task_Lib t JOIN Tmp_Task_Tree p ON p.Lib_Task_No = t.Lib_Task_No SET t.Tree_Id = p.Tree_Id;
  SELECT COUNT(*) AS Rows_Rebuilt FROM Tmp_Task_Tree;
  DROP TEMPORARY TABLE Tmp_Task_Tree;
END //

-- Excel export of the task library (TaskLibrary btnexcel, HighriseReports..SP_ENGG_ExpRpt_TaskLib):
-- T0 pages/file/logo, T1 heading, T2 the groups and tasks under p_TreeId ("<lib>." = whole library), T3 the columns.
DROP PROCEDURE IF EXISTS SP_ENGG_ExpRpt_TaskLib //
CREATE PROCEDURE SP_ENGG_ExpRpt_TaskLib(IN p_LibNo INT, IN p_TreeId VARCHAR(400), IN p_PageNo INT)
BEGIN
  SELECT 1 AS Total_Pages, 'TaskLibrary' AS ReportFileName, '' AS LogoFilePath;
  SELECT CONCAT('Task Library : ', Lib_Name) AS Heading FROM Library_Master WHERE Lib_No = p_LibNo;
  SELECT t.Tree_Id, t.Task_Name, IF(t.Task_Type = 31, 'Group', 'Task') AS Node_Type, IFNULL(u.Unit_Name, '') AS Unit,
    IFNULL(c.Category_Name, '') AS Category, t.Minimum_Qty, t.Specification
  FROM Task_Lib t LEFT JOIN Unit_Lib u ON u.Unit_No = t.Unit_No LEFT JOIN Task_Category c ON c.Category_Code = t.Category_Code
  WHERE t.Lib_No = p_LibNo AND LEFT(t.Tree_Id, CHAR_LENGTH(p_TreeId)) = p_TreeId ORDER BY t.Tree_Id;
  SELECT 'Tree_Id' AS Column_Name, 1 AS SeqNo, 'Text' AS Datatype, '' AS DataFormat, 15 AS Colwidth
  UNION ALL SELECT 'Task_Name', 2, 'Text', '', 40
  UNION ALL SELECT 'Node_Type', 3, 'Text', '', 10
  UNION ALL SELECT 'Unit', 4, 'Text', '', 10
  UNION ALL SELECT 'Category', 5, 'Text', '', 20
  UNION ALL SELECT 'Minimum_Qty', 6, 'Money', '', 14
  UNION ALL SELECT 'Specification', 7, 'Text', '', 40;
END //

-- Task categories (1 = category 1, 2 = category 2 of the task library page). Returns the new Category_Code.
DROP PROCEDURE IF EXISTS SP_Web_TaskCategories_TaskCategoriesInsert //
CREATE PROCEDURE SP_Web_TaskCategories_TaskCategoriesInsert(IN p_Name VARCHAR(200), IN p_LibNo INT, IN p_CatTypeId INT, IN p_GUID INT, IN p_SAC_Code VARCHAR(20))
BEGIN
  INSERT INTO Task_Category (Category_Name, Lib_No, Cat_Type_Id, GUID, SAC_Code) VALUES (TRIM(p_Name), p_LibNo, p_CatTypeId, p_GUID, IFNULL(p_SAC_Code, '0'));
  SELECT LAST_INSERT_ID() AS Category_Code;
END //

-- Quality-check library of the organisation: groups (QC_Type_Id 1) and checks (0).
DROP PROCEDURE IF EXISTS SP_Web_QC_GetQCLibraryDetails //
CREATE PROCEDURE SP_Web_QC_GetQCLibraryDetails(IN p_GUID INT, IN p_ParentNodeNo INT)
BEGIN
  SELECT QC_Lib_Id, QC_Name, QC_Type_Id, QC_Parent_No FROM QC_Lib
  WHERE GUID = p_GUID AND QC_Parent_No = IFNULL(p_ParentNodeNo, 0) ORDER BY QC_Type_Id DESC, QC_Name;
END //

DROP PROCEDURE IF EXISTS SP_Web_QC_GetQualityCheck //
CREATE PROCEDURE SP_Web_QC_GetQualityCheck(IN p_QCLibId INT)
BEGIN
  SELECT QC_Lib_Id, QC_Name, QC_Desc, QC_Doc_Id, QC_Type_Id, QC_Parent_No FROM QC_Lib WHERE QC_Lib_Id = p_QCLibId;
END //

DROP PROCEDURE IF EXISTS SP_Web_QC_CheckQualityAlreadyExists //
CREATE PROCEDURE SP_Web_QC_CheckQualityAlreadyExists(IN p_QualityName VARCHAR(500), IN p_GUID INT)
BEGIN
  SELECT QC_Lib_Id FROM QC_Lib WHERE GUID = p_GUID AND QC_Name = TRIM(p_QualityName);
END //

-- p_QCParentNo is the node selected in the tree: a check there puts the new row beside it. Returns the new QC_Lib_Id.
DROP PROCEDURE IF EXISTS SP_Web_QC_QCInsert //
CREATE PROCEDURE SP_Web_QC_QCInsert(IN p_QCName VARCHAR(500), IN p_Description VARCHAR(4000), IN p_DocumentId VARCHAR(200), IN p_QCTypeId INT,
  IN p_QCParentNo INT, IN p_UserName VARCHAR(100), IN p_GUID INT)
BEGIN
  DECLARE v_Parent INT DEFAULT 0;
  SELECT IF(QC_Type_Id = 1, QC_Lib_Id, QC_Parent_No) INTO v_Parent FROM QC_Lib WHERE QC_Lib_Id = p_QCParentNo AND GUID = p_GUID;
  INSERT INTO QC_Lib (GUID, QC_Parent_No, QC_Type_Id, QC_Name, QC_Desc, QC_Doc_Id, Created_By)
  VALUES (p_GUID, v_Parent, IFNULL(p_QCTypeId, 0), TRIM(p_QCName), IFNULL(p_Description, ''), IFNULL(p_DocumentId, ''), p_UserName);
  SELECT LAST_INSERT_ID() AS QC_Lib_Id;
END //

DROP PROCEDURE IF EXISTS SP_Web_QC_QCUpdate //
CREATE PROCEDURE SP_Web_QC_QCUpdate(IN p_QCLibId INT, IN p_QCName VARCHAR(500), IN p_Description VARCHAR(4000), IN p_DocumentId VARCHAR(200), IN p_UserName VARCHAR(100))
BEGIN
  UPDATE QC_Lib SET QC_Name = TRIM(p_QCName), QC_Desc = IFNULL(p_Description, ''), QC_Doc_Id = IFNULL(p_DocumentId, ''), Modified_By = p_UserName
  WHERE QC_Lib_Id = p_QCLibId;
  SELECT ROW_COUNT() AS Rows_Changed;
END //

-- A group that still holds groups or checks is refused (the page's child count is 0 for a group never opened).
DROP PROCEDURE IF EXISTS SP_Web_QC_QCDelete //
CREATE PROCEDURE SP_Web_QC_QCDelete(IN p_QCLibId INT, IN p_UserName VARCHAR(100))
BEGIN
  IF EXISTS (SELECT 1 FROM QC_Lib WHERE QC_Parent_No = p_QCLibId AND p_QCLibId > 0) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'There groups or checks defined below this group. Cannot delete.';
  END IF;
  DELETE FROM Task_Lib_QC WHERE QC_Lib_Id = p_QCLibId;
  DELETE FROM QC_Lib WHERE QC_Lib_Id = p_QCLibId;
  SELECT ROW_COUNT() AS Rows_Deleted;
END //

-- The task search pop-up of TaskLibrary (SearchPopup type 25, context key "<lib>|2": 1 = groups, 2 = tasks) and the tree id
-- of the task it picks.
DROP PROCEDURE IF EXISTS SP_Web_Search_GetTaskLibraryListUC //
CREATE PROCEDURE SP_Web_Search_GetTaskLibraryListUC(IN p_Name VARCHAR(500), IN p_LibNo INT, IN p_TaskType INT)
BEGIN
  SELECT Lib_Task_No AS Id, Task_Name AS Name FROM Task_Lib
  WHERE Lib_No = p_LibNo AND Task_Type = IF(p_TaskType = 1, 31, 4) AND Task_Name LIKE CONCAT('%', IFNULL(p_Name, ''), '%')
  ORDER BY Task_Name;
END //

DROP PROCEDURE IF EXISTS SP_Web_Search_GetTaskTreeIDUC //
CREATE PROCEDURE SP_Web_Search_GetTaskTreeIDUC(IN p_TaskNo INT)
BEGIN
  SELECT Tree_Id FROM Task_Lib WHERE Lib_Task_No = p_TaskNo;
END //

-- The task auto-complete of the same pop-up (DataService stand-in); replaces 20_services.sql's version, which
-- named a Task_Library table.
DROP PROCEDURE IF EXISTS SP_Web_DataService_GetTaskList //
CREATE PROCEDURE SP_Web_DataService_GetTaskList(IN p_PrefixText VARCHAR(200), IN p_LibNo INT)
BEGIN
  SELECT Lib_Task_No AS Task_No, Task_Name FROM Task_Lib
  WHERE Lib_No = p_LibNo AND Task_Type = 4 AND Task_Name LIKE CONCAT(p_PrefixText, '%') ORDER BY Task_Name;
END //

DELIMITER ;
