-- Task attachments (TaskAttachmentBrowse: documents of types 8 and 23 on project tasks) and the measurement
-- book (MeasurementBook.ascx, MeasurementBook.asmx): measurement rows and steel rows of a project task,
-- road sides, steel data of materials. Documents themselves are in Document/Document_Type (20_services.sql).

-- TaskMB: one measurement row of a task (Material_Id 0) or one steel row (Material_Id = material, Number = rod dia).
CREATE TABLE IF NOT EXISTS TaskMB (
  TaskMB_Id INT AUTO_INCREMENT PRIMARY KEY,
  Task_No INT NOT NULL,
  Description VARCHAR(500) NOT NULL,
  Number DECIMAL(18,3) NOT NULL DEFAULT 0,
  Length DECIMAL(18,3) NOT NULL DEFAULT 0,
  Breadth DECIMAL(18,3) NOT NULL DEFAULT 0,
  Depth DECIMAL(18,3) NOT NULL DEFAULT 0,
  Qty DECIMAL(18,3) NOT NULL DEFAULT 0,
  Remark VARCHAR(500) NULL,
  Status INT NOT NULL DEFAULT 0,
  Chainage_From VARCHAR(50) NULL,
  Chainage_To VARCHAR(50) NULL,
  Road_Side VARCHAR(50) NULL,
  Material_Id INT NOT NULL DEFAULT 0,
  Created_By VARCHAR(100) NULL,
  Comp_Name VARCHAR(200) NULL,
  Created_On DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,
  KEY (Task_No)
);

CREATE TABLE IF NOT EXISTS Road_Side (
  Road_Side VARCHAR(50) PRIMARY KEY,
  Seq_No INT NOT NULL
);

-- Steel data of a material of the material library: rod diameter (mm) and weight (kg per metre).
CREATE TABLE IF NOT EXISTS MB_Steel_Data (
  Material_No INT PRIMARY KEY,
  Dia_Of_Rod DECIMAL(10,2) NOT NULL,
  Unit_Weight DECIMAL(10,4) NOT NULL
);

INSERT IGNORE INTO Road_Side (Road_Side, Seq_No) VALUES ('LHS', 1), ('RHS', 2), ('Median', 3), ('Both Sides', 4);

DELIMITER //

-- TaskAttachmentBrowseDL
-- Mode 0 (group): every task under the tree id; 1 (task): the task of that tree id. Column 0 = total count.
DROP PROCEDURE IF EXISTS SP_Web_TaskAttachmentBrowse_GetAllTask //
CREATE PROCEDURE SP_Web_TaskAttachmentBrowse_GetAllTask(IN p_TreeId VARCHAR(200), IN p_PageIndex INT, IN p_PageSize INT, IN p_Mode INT,
  IN p_ProjectId INT, IN p_DocType1 INT, IN p_DocType2 INT)
BEGIN
  DECLARE v_Offset INT DEFAULT GREATEST(COALESCE(p_PageIndex, 0), 0) * COALESCE(p_PageSize, 0);
  SELECT COUNT(*) OVER () AS Total_Records, d.Doc_Id, d.Location, d.Remark, t.Task_No, t.TaskNm, t.Tree_Id, dt.Doc_Type
  FROM Document d JOIN Project_Task t ON t.Task_No = d.Doc_Ref_Id
  JOIN Document_Type dt ON dt.Doc_Type_Id = d.Doc_Type_Id
  WHERE d.Doc_Type_Id IN (p_DocType1, p_DocType2) AND t.Projno = p_ProjectId
    AND IF(p_Mode = 1, t.Tree_Id = p_TreeId, t.Tree_Id LIKE CONCAT(p_TreeId, '%'))
  ORDER BY t.Tree_Id, d.Doc_Id
  LIMIT v_Offset, p_PageSize;
END //

DROP PROCEDURE IF EXISTS SP_Web_TaskAttachmentBrowse_DeleteAttachment //
CREATE PROCEDURE SP_Web_TaskAttachmentBrowse_DeleteAttachment(IN p_DocId INT)
BEGIN
  DELETE FROM Document WHERE Doc_Id = p_DocId;
  SELECT ROW_COUNT() AS Removed;
END //

-- MeasurementBookDL
DROP PROCEDURE IF EXISTS SP_Web_MeasurementBook_GetTaskMeasurements //
CREATE PROCEDURE SP_Web_MeasurementBook_GetTaskMeasurements(IN p_TaskNo INT)
BEGIN
  SELECT TaskMB_Id, Description, Number, Length, Breadth, Depth, Qty, Remark, Chainage_From, Chainage_To, Road_Side
  FROM TaskMB WHERE Task_No = p_TaskNo AND Material_Id = 0 ORDER BY TaskMB_Id;
  SELECT TaskMB_Id, Description, Number, Length, Breadth, Depth, Qty, Material_Id
  FROM TaskMB WHERE Task_No = p_TaskNo AND Material_Id <> 0 ORDER BY TaskMB_Id;
END //

DROP PROCEDURE IF EXISTS SP_Web_MeasurementBook_SaveMeasurements //
CREATE PROCEDURE SP_Web_MeasurementBook_SaveMeasurements(IN p_TaskMBId INT, IN p_TaskNo INT, IN p_Description VARCHAR(500),
  IN p_Number DECIMAL(18,3), IN p_Length DECIMAL(18,3), IN p_Breadth DECIMAL(18,3), IN p_Depth DECIMAL(18,3), IN p_Qty DECIMAL(18,3),
  IN p_Remark VARCHAR(500), IN p_Status INT, IN p_ChainageFrom VARCHAR(50), IN p_ChainageTo VARCHAR(50), IN p_RoadSide VARCHAR(50),
  IN p_MaterialId INT, IN p_UserName VARCHAR(100), IN p_CompName VARCHAR(200))
BEGIN
  IF COALESCE(p_TaskMBId, 0) = 0 THEN
    INSERT INTO TaskMB (Task_No, Description, Number, Length, Breadth, Depth, Qty, Remark, Status, Chainage_From, Chainage_To,
      Road_Side, Material_Id, Created_By, Comp_Name)
    VALUES (p_TaskNo, p_Description, p_Number, p_Length, p_Breadth, p_Depth, p_Qty, p_Remark, COALESCE(p_Status, 0), p_ChainageFrom,
      p_ChainageTo, p_RoadSide, COALESCE(p_MaterialId, 0), p_UserName, p_CompName);
    SELECT LAST_INSERT_ID() AS TaskMB_Id;
  ELSE
    UPDATE TaskMB SET Description = p_Description, Number = p_Number, Length = p_Length, Breadth = p_Breadth, Depth = p_Depth,
      Qty = p_Qty, Remark = p_Remark, Status = COALESCE(p_Status, 0), Chainage_From = p_ChainageFrom, Chainage_To = p_ChainageTo,
      Road_Side = p_RoadSide, Material_Id = COALESCE(p_MaterialId, 0)
    WHERE TaskMB_Id = p_TaskMBId AND Task_No = p_TaskNo;
    SELECT p_TaskMBId AS TaskMB_Id;
  END IF;
END //

DROP PROCEDURE IF EXISTS SP_Web_MeasurementBook_GetSide //
CREATE PROCEDURE SP_Web_MeasurementBook_GetSide()
BEGIN
  SELECT Road_Side AS road_side FROM Road_Side ORDER BY Seq_No;
END //

DROP PROCEDURE IF EXISTS SP_Web_MeasurementBook_GetMaterial //
CREATE PROCEDURE SP_Web_MeasurementBook_GetMaterial()
BEGIN
  SELECT m.Material_No AS Material_Id, m.Material_Name
  FROM MB_Steel_Data s JOIN Material_Library m ON m.Material_No = s.Material_No
  ORDER BY m.Material_Name;
END //

DROP PROCEDURE IF EXISTS SP_Web_MeasurementBook_GetMBSteelData //
CREATE PROCEDURE SP_Web_MeasurementBook_GetMBSteelData(IN p_MaterialId INT)
BEGIN
  SELECT Material_No AS Material_Id, Dia_Of_Rod, Unit_Weight FROM MB_Steel_Data WHERE Material_No = p_MaterialId;
END //

DELIMITER ;
