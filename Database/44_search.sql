-- The search pop-ups' labour, equipment, task library and project WBS searches: search.aspx PageType 3, 4, 6,
-- 7, 8 (paged by 0-based p_PageIndex: T0 Id, Name; T1 the total) and searchpopup.ascx (unpaged: WbsTask 26 with
-- context key "<ProjNo>|<TaskType>", Projects 1). Task types as 43_task_qc.sql reads them: 1 = groups (Task_Type 31),
-- else tasks (4). The material searches are in 41_material.sql.

DELIMITER //

DROP PROCEDURE IF EXISTS SP_Web_Search_GetLabourMasterSearchPaging //
CREATE PROCEDURE SP_Web_Search_GetLabourMasterSearchPaging(IN p_Name VARCHAR(200), IN p_PageIndex INT, IN p_PageSize INT)
BEGIN
  DECLARE v_Offset INT DEFAULT GREATEST(IFNULL(p_PageIndex, 0), 0) * p_PageSize;
  SELECT Labour_No AS Id, Labour_Name AS Name FROM Labour_Lib
  WHERE Lib_Child_No = 0 AND Labour_Name LIKE CONCAT('%', IFNULL(p_Name, ''), '%') ORDER BY Labour_Name LIMIT v_Offset, p_PageSize;
  SELECT COUNT(*) AS TotalRecords FROM Labour_Lib WHERE Lib_Child_No = 0 AND Labour_Name LIKE CONCAT('%', IFNULL(p_Name, ''), '%');
END //

DROP PROCEDURE IF EXISTS SP_Web_Search_GetLabourLibrarySearchPaging //
CREATE PROCEDURE SP_Web_Search_GetLabourLibrarySearchPaging(IN p_Name VARCHAR(200), IN p_LibNo INT, IN p_PageIndex INT, IN p_PageSize INT)
BEGIN
  DECLARE v_Offset INT DEFAULT GREATEST(IFNULL(p_PageIndex, 0), 0) * p_PageSize;
  SELECT Labour_No AS Id, Labour_Name AS Name FROM Labour_Lib
  WHERE Lib_No = p_LibNo AND Lib_Child_No = 0 AND Labour_Name LIKE CONCAT('%', IFNULL(p_Name, ''), '%')
  ORDER BY Labour_Name LIMIT v_Offset, p_PageSize;
  SELECT COUNT(*) AS TotalRecords FROM Labour_Lib
  WHERE Lib_No = p_LibNo AND Lib_Child_No = 0 AND Labour_Name LIKE CONCAT('%', IFNULL(p_Name, ''), '%');
END //

DROP PROCEDURE IF EXISTS SP_Web_Search_GetEquipmentLibrarySearchPaging //
CREATE PROCEDURE SP_Web_Search_GetEquipmentLibrarySearchPaging(IN p_Name VARCHAR(200), IN p_LibNo INT, IN p_PageIndex INT, IN p_PageSize INT)
BEGIN
  DECLARE v_Offset INT DEFAULT GREATEST(IFNULL(p_PageIndex, 0), 0) * p_PageSize;
  SELECT Equip_No AS Id, Equip_Name AS Name FROM Equipment_Lib
  WHERE Lib_No = p_LibNo AND Lib_Child_No = 0 AND Equip_Name LIKE CONCAT('%', IFNULL(p_Name, ''), '%')
  ORDER BY Equip_Name LIMIT v_Offset, p_PageSize;
  SELECT COUNT(*) AS TotalRecords FROM Equipment_Lib
  WHERE Lib_No = p_LibNo AND Lib_Child_No = 0 AND Equip_Name LIKE CONCAT('%', IFNULL(p_Name, ''), '%');
END //

-- PageType 7: p_TaskNo carries the TaskType query value.
DROP PROCEDURE IF EXISTS SP_Web_Search_GetWBSTaskList //
CREATE PROCEDURE SP_Web_Search_GetWBSTaskList(IN p_Name VARCHAR(300), IN p_TaskNo INT, IN p_ProjNo INT, IN p_PageIndex INT, IN p_PageSize INT)
BEGIN
  DECLARE v_Offset INT DEFAULT GREATEST(IFNULL(p_PageIndex, 0), 0) * p_PageSize;
  SELECT Task_No AS Id, TaskNm AS Name FROM Project_Task
  WHERE Projno = p_ProjNo AND Task_Type = IF(p_TaskNo = 1, 31, 4) AND TaskNm LIKE CONCAT('%', IFNULL(p_Name, ''), '%')
  ORDER BY TaskNm LIMIT v_Offset, p_PageSize;
  SELECT COUNT(*) AS TotalRecords FROM Project_Task
  WHERE Projno = p_ProjNo AND Task_Type = IF(p_TaskNo = 1, 31, 4) AND TaskNm LIKE CONCAT('%', IFNULL(p_Name, ''), '%');
END //

DROP PROCEDURE IF EXISTS SP_Web_Search_GetTaskLibraryTaskList //
CREATE PROCEDURE SP_Web_Search_GetTaskLibraryTaskList(IN p_Name VARCHAR(500), IN p_LibNo INT, IN p_TaskType INT, IN p_PageIndex INT, IN p_PageSize INT)
BEGIN
  DECLARE v_Offset INT DEFAULT GREATEST(IFNULL(p_PageIndex, 0), 0) * p_PageSize;
  SELECT Lib_Task_No AS Id, Task_Name AS Name FROM Task_Lib
  WHERE Lib_No = p_LibNo AND Task_Type = IF(p_TaskType = 1, 31, 4) AND Task_Name LIKE CONCAT('%', IFNULL(p_Name, ''), '%')
  ORDER BY Task_Name LIMIT v_Offset, p_PageSize;
  SELECT COUNT(*) AS TotalRecords FROM Task_Lib
  WHERE Lib_No = p_LibNo AND Task_Type = IF(p_TaskType = 1, 31, 4) AND Task_Name LIKE CONCAT('%', IFNULL(p_Name, ''), '%');
END //

DROP PROCEDURE IF EXISTS SP_Web_Search_GetWBSTaskListUC //
CREATE PROCEDURE SP_Web_Search_GetWBSTaskListUC(IN p_Name VARCHAR(300), IN p_TaskType INT, IN p_ProjNo INT)
BEGIN
  SELECT Task_No AS Id, TaskNm AS Name FROM Project_Task
  WHERE Projno = p_ProjNo AND Task_Type = IF(p_TaskType = 1, 31, 4) AND TaskNm LIKE CONCAT('%', IFNULL(p_Name, ''), '%')
  ORDER BY TaskNm;
END //

DROP PROCEDURE IF EXISTS SP_Web_Search_GetWBSTaskTreeIDUC //
CREATE PROCEDURE SP_Web_Search_GetWBSTaskTreeIDUC(IN p_TaskNo INT)
BEGIN
  SELECT Tree_Id FROM Project_Task WHERE Task_No = p_TaskNo;
END //

DROP PROCEDURE IF EXISTS SP_Web_Search_GetLibraryNo //
CREATE PROCEDURE SP_Web_Search_GetLibraryNo(IN p_ProjNo INT)
BEGIN
  SELECT Lib_No FROM Project_Master WHERE Projno = p_ProjNo;
END //

DELIMITER ;
