-- RERA submissions (RERASubmission, RERASubmissionDetails) and the MS Project interface (MSPInterface):
-- the procedures behind RERASubmissionDL and MSPDL, on the project tasks of 50_project.sql.

-- Task identifications: Type 1 buildings (Project_Task.Identification1), Type 4 stages (Identification4).
CREATE TABLE IF NOT EXISTS Task_Identification (
  Id INT AUTO_INCREMENT PRIMARY KEY,
  Name VARCHAR(200) NOT NULL,
  Type INT NOT NULL,
  GUID INT NOT NULL,
  Sequence_No INT NOT NULL DEFAULT 0,
  Remark VARCHAR(500) NULL,
  Is_Building TINYINT NOT NULL DEFAULT 0
);

-- A submission of a project's progress by building and stage; Status 0 not approved, 1 approved.
CREATE TABLE IF NOT EXISTS RERA_Submission (
  Submission_Id INT AUTO_INCREMENT PRIMARY KEY,
  Project_No INT NOT NULL,
  Created_Date DATETIME NOT NULL,
  Created_By VARCHAR(100) NULL,
  Status TINYINT NOT NULL DEFAULT 0,
  Approved_By VARCHAR(100) NULL,
  Approved_Date DATETIME NULL,
  Submission_Date DATETIME NULL,
  KEY (Project_No)
);

CREATE TABLE IF NOT EXISTS RERA_Submission_Detail (
  Detail_Id INT AUTO_INCREMENT PRIMARY KEY,
  Submission_Id INT NOT NULL,
  Building_Name VARCHAR(200) NULL,
  Task_Identification_1 INT NOT NULL,
  Task_Identification_4 INT NOT NULL,
  Tasks_Count INT NOT NULL DEFAULT 0,
  Tasks_Completed INT NOT NULL DEFAULT 0,
  Cost_Estimated DECIMAL(18,2) NOT NULL DEFAULT 0,
  Cost_Incurred DECIMAL(18,2) NOT NULL DEFAULT 0,
  KEY (Submission_Id)
);

-- The tasks of a project's last MSP export (the subtree ExportToExl was given), in outline order.
CREATE TABLE IF NOT EXISTS MSP_Export (
  Projno INT NOT NULL,
  Task_No INT NOT NULL,
  Seq INT NOT NULL,
  Outline_Number VARCHAR(200) NOT NULL,
  Outline_Level INT NOT NULL,
  PRIMARY KEY (Projno, Task_No)
);

-- Rows of an imported .xlsx (MSPInterface), held per user until TaskEstDate_Update applies them.
CREATE TABLE IF NOT EXISTS Tasks_To_Highrise (
  Id INT AUTO_INCREMENT PRIMARY KEY,
  Task_No INT NOT NULL,
  Start_Date DATETIME NULL,
  Duration INT NULL,
  Finish_Date DATETIME NULL,
  GUID INT NOT NULL,
  User_Name VARCHAR(100) NULL,
  Host_Name VARCHAR(200) NULL
);

-- A task's duration as MS Project counts it (tenths of minutes, 4800 a working day); a dependency's type
-- (1 FS, 2 SS, 3 FF, 4 SF) and lag in days.
ALTER TABLE Project_Task ADD COLUMN IF NOT EXISTS Duration INT NULL;
ALTER TABLE Task_Dependency ADD COLUMN IF NOT EXISTS Reference INT NOT NULL DEFAULT 1;
ALTER TABLE Task_Dependency ADD COLUMN IF NOT EXISTS Lag INT NOT NULL DEFAULT 0;

-- The documents of a RERA submission (uploaded through uploaddoc.aspx).
INSERT IGNORE INTO Document_Type (Doc_Type_Id, Doc_Type, Default_Location) VALUES (55, 'RERA', 'Documents/RERA');

DELIMITER //

-- ---------------------------------------------------------------- RERASubmissionDL

DROP PROCEDURE IF EXISTS SP_Web_RERASubmission_GetProjectList //
CREATE PROCEDURE SP_Web_RERASubmission_GetProjectList(IN p_UserName VARCHAR(100), IN p_GUID INT, IN p_UserId VARCHAR(50))
BEGIN
  SELECT Projno AS ProjNo, Projnm AS ProjNM FROM Project_Master WHERE GUID = p_GUID ORDER BY Projnm;
END //

-- Status is column 3 once Submission_Id and Project_No are taken out (RERASubmission's Excel export).
DROP PROCEDURE IF EXISTS SP_Web_RERASubmission_GetRERA_Submission //
CREATE PROCEDURE SP_Web_RERASubmission_GetRERA_Submission(IN p_ProjId INT)
BEGIN
  SELECT s.Submission_Id, s.Project_No, s.Created_By,
    (SELECT IFNULL(SUM(d.Tasks_Count), 0) FROM RERA_Submission_Detail d WHERE d.Submission_Id = s.Submission_Id) AS Tasks_Count,
    s.Created_Date AS `Date`, s.Status, s.Approved_By, s.Approved_Date, s.Submission_Date
  FROM RERA_Submission s WHERE s.Project_No = p_ProjId ORDER BY s.Submission_Id;
END //

-- The project's tasks by building and stage: col 0 stage name, 1 Building_Id, 2 Stage_ID, counts, estimates,
-- building name, percent done; or one column (a message) when no task has a building and stage.
DROP PROCEDURE IF EXISTS SP_Web_RERASubmission_GetSubmitionDetails //
CREATE PROCEDURE SP_Web_RERASubmission_GetSubmitionDetails(IN p_ProjId INT)
BEGIN
  IF NOT EXISTS (SELECT 1 FROM Project_Task WHERE Projno = p_ProjId AND Task_Type = 4 AND Identification1 > 0 AND Identification4 > 0) THEN
    SELECT 'No task of this project has a building and a stage' AS Message;
  ELSE
    SELECT st.Name AS Stage, t.Identification1 AS Building_Id, t.Identification4 AS Stage_ID, COUNT(*) AS Task_Count,
      SUM(t.Status = 5) AS Task_Completed, SUM(t.Est_Amount) AS Estimation_Total, SUM(IF(t.Status = 5, t.Est_Amount, 0)) AS Estimation_Completed,
      b.Name AS Building_Name,
      CAST(IF(SUM(t.Est_Amount) = 0, 0, ROUND(SUM(IF(t.Status = 5, t.Est_Amount, 0)) * 100 / SUM(t.Est_Amount), 2)) AS CHAR) AS Work_Done
    FROM Project_Task t JOIN Task_Identification b ON b.Id = t.Identification1 JOIN Task_Identification st ON st.Id = t.Identification4
    WHERE t.Projno = p_ProjId AND t.Task_Type = 4
    GROUP BY t.Identification1, t.Identification4, b.Name, b.Sequence_No, st.Name, st.Sequence_No
    ORDER BY b.Sequence_No, t.Identification1, st.Sequence_No, t.Identification4;
  END IF;
END //

DROP PROCEDURE IF EXISTS SP_Web_RERASubmission_GetSubmitionTaskDetails //
CREATE PROCEDURE SP_Web_RERASubmission_GetSubmitionTaskDetails(IN p_ProjId INT, IN p_BuildingId INT, IN p_StageId INT)
BEGIN
  SELECT Task_No, TaskNm, Tree_Id, Status, Start_Date, Finish_Date, ActualStart_Date, Completion_Date, Est_Amount
  FROM Project_Task WHERE Projno = p_ProjId AND Task_Type = 4 AND Identification1 = p_BuildingId AND Identification4 = p_StageId
  ORDER BY Tree_Id;
END //

DROP PROCEDURE IF EXISTS SP_Web_RERASubmission_RERASubmissionHeaderInsert //
CREATE PROCEDURE SP_Web_RERASubmission_RERASubmissionHeaderInsert(IN p_ProjId INT, IN p_NowDate DATETIME, IN p_CreatedBy VARCHAR(100))
BEGIN
  INSERT INTO RERA_Submission (Project_No, Created_Date, Created_By) VALUES (p_ProjId, p_NowDate, p_CreatedBy);
  SELECT LAST_INSERT_ID() AS Submission_Id;
END //

DROP PROCEDURE IF EXISTS SP_Web_RERASubmission_RERASubmissionDetailInsert //
CREATE PROCEDURE SP_Web_RERASubmission_RERASubmissionDetailInsert(IN p_SubmissionId INT, IN p_BuildingName VARCHAR(200), IN p_TaskIdentification1 INT,
  IN p_TaskIdentification4 INT, IN p_TasksCount INT, IN p_TasksCompleted INT, IN p_CostEstimated VARCHAR(50), IN p_CostIncurred VARCHAR(50))
BEGIN
  INSERT INTO RERA_Submission_Detail (Submission_Id, Building_Name, Task_Identification_1, Task_Identification_4, Tasks_Count, Tasks_Completed, Cost_Estimated, Cost_Incurred)
  VALUES (p_SubmissionId, p_BuildingName, p_TaskIdentification1, p_TaskIdentification4, p_TasksCount, p_TasksCompleted,
    CAST(IFNULL(NULLIF(p_CostEstimated, ''), '0') AS DECIMAL(18,2)), CAST(IFNULL(NULLIF(p_CostIncurred, ''), '0') AS DECIMAL(18,2)));
  SELECT LAST_INSERT_ID() AS Detail_Id;
END //

-- A new submission of the project as it stands: one detail row per building and stage. Refusals come back as the message.
DROP PROCEDURE IF EXISTS SP_Web_RERASubmission_NewRERASubmission //
CREATE PROCEDURE SP_Web_RERASubmission_NewRERASubmission(IN p_ProjId INT, IN p_UserName VARCHAR(100))
proc: BEGIN
  DECLARE v_Id INT;
  IF EXISTS (SELECT 1 FROM RERA_Submission WHERE Project_No = p_ProjId AND Status = 0) THEN
    SELECT 'The last submission of this project is not approved yet' AS Message;
    LEAVE proc;
  END IF;
  IF NOT EXISTS (SELECT 1 FROM Project_Task WHERE Projno = p_ProjId AND Task_Type = 4 AND Identification1 > 0 AND Identification4 > 0) THEN
    SELECT 'No task of this project has a building and a stage' AS Message;
    LEAVE proc;
  END IF;
  INSERT INTO RERA_Submission (Project_No, Created_Date, Created_By) VALUES (p_ProjId, NOW(), p_UserName);
  SET v_Id = LAST_INSERT_ID();
  INSERT INTO RERA_Submission_Detail (Submission_Id, Building_Name, Task_Identification_1, Task_Identification_4, Tasks_Count, Tasks_Completed, Cost_Estimated, Cost_Incurred)
  SELECT v_Id, b.Name, t.Identification1, t.Identification4, COUNT(*), SUM(t.Status = 5), SUM(t.Est_Amount), SUM(IF(t.Status = 5, t.Est_Amount, 0))
  FROM Project_Task t JOIN Task_Identification b ON b.Id = t.Identification1
  WHERE t.Projno = p_ProjId AND t.Task_Type = 4 AND t.Identification4 > 0
  GROUP BY t.Identification1, t.Identification4, b.Name;
  SELECT CONCAT('Submission ', v_Id, ' created') AS Message;
END proc //

-- p_Status 1 approves (by p_ApprovedBy, today), 0 takes the approval back; a submitted submission stays as it is.
DROP PROCEDURE IF EXISTS SP_Web_RERASubmission_UpdateRERASubmissionStatus //
CREATE PROCEDURE SP_Web_RERASubmission_UpdateRERASubmissionStatus(IN p_SubmissionId INT, IN p_ApprovedBy VARCHAR(100), IN p_Status INT)
BEGIN
  UPDATE RERA_Submission SET Status = p_Status, Approved_By = IF(p_Status = 1, p_ApprovedBy, NULL), Approved_Date = IF(p_Status = 1, NOW(), NULL)
  WHERE Submission_Id = p_SubmissionId AND Submission_Date IS NULL;
  SELECT IF(ROW_COUNT() > 0, 'Status updated', 'A submitted submission cannot be changed') AS Message;
END //

DROP PROCEDURE IF EXISTS SP_Web_RERASubmission_SubmitRERA //
CREATE PROCEDURE SP_Web_RERASubmission_SubmitRERA(IN p_SubmissionId INT, IN p_SubmissionDate DATETIME)
BEGIN
  UPDATE RERA_Submission SET Submission_Date = p_SubmissionDate WHERE Submission_Id = p_SubmissionId AND Status = 1 AND Submission_Date IS NULL;
  SELECT IF(ROW_COUNT() > 0, 'Submitted successfully', 'Only an approved submission not yet submitted can be submitted') AS Message;
END //

-- ---------------------------------------------------------------- MSPDL

-- No MPD path is stored for a project here (SetMPDPath has no caller).
DROP PROCEDURE IF EXISTS SP_Web_MSP_GetMPDPath //
CREATE PROCEDURE SP_Web_MSP_GetMPDPath(IN p_ProjNo INT)
BEGIN
  SELECT NULL AS MPD_Path FROM Project_Master WHERE Projno = p_ProjNo;
END //

DROP PROCEDURE IF EXISTS SP_Web_MSP_GetDocumentType //
CREATE PROCEDURE SP_Web_MSP_GetDocumentType(IN p_DocTypeId INT)
BEGIN
  SELECT Doc_Type_Id, Doc_Type, Default_Location FROM Document_Type WHERE Doc_Type_Id = p_DocTypeId;
END //

-- Takes the tasks under p_TreeId ("<Projno>." for the whole project) as the project's export.
DROP PROCEDURE IF EXISTS SP_Web_MSP_ExportToExl //
CREATE PROCEDURE SP_Web_MSP_ExportToExl(IN p_TreeId VARCHAR(200), IN p_GUID INT, IN p_UserName VARCHAR(100), IN p_HostName VARCHAR(200))
BEGIN
  DECLARE v_ProjNo INT DEFAULT CAST(SUBSTRING_INDEX(p_TreeId, '.', 1) AS INT);
  DELETE FROM MSP_Export WHERE Projno = v_ProjNo;
  INSERT INTO MSP_Export (Projno, Task_No, Seq, Outline_Number, Outline_Level)
  SELECT v_ProjNo, Task_No, ROW_NUMBER() OVER (ORDER BY Tree_Id), SUBSTRING(Tree_Id, LENGTH(Projno) + 2),
    LENGTH(Tree_Id) - LENGTH(REPLACE(Tree_Id, '.', '')) - 1
  FROM Project_Task WHERE Projno = v_ProjNo AND Tree_Id LIKE CONCAT(p_TreeId, '%');
  SELECT ROW_COUNT() AS Tasks;
END //

-- ID (= UID in the XML) is the task number; Predecessors as "<task>FS+2d,<task>", Duration in tenths of minutes.
DROP PROCEDURE IF EXISTS SP_Web_MSP_GetMSPDetails //
CREATE PROCEDURE SP_Web_MSP_GetMSPDetails(IN p_ProjectId INT)
BEGIN
  SELECT t.Task_No AS ID, t.Task_No AS task_no, t.TaskNm AS Name, e.Outline_Number, e.Outline_Level,
    IFNULL((SELECT GROUP_CONCAT(d.Dependancy, ELT(d.Reference, 'FS', 'SS', 'FF', 'SF'), IF(d.Lag > 0, CONCAT('+', d.Lag, 'd'), IF(d.Lag < 0, CONCAT(d.Lag, 'd'), ''))
      ORDER BY d.Dependancy SEPARATOR ',') FROM Task_Dependency d WHERE d.Task_No = t.Task_No), '') AS Predecessors,
    IFNULL(t.Duration, (DATEDIFF(t.Finish_Date, t.Start_Date) + 1) * 4800) AS Duration, IF(t.Task_Type = 31, 1, 0) AS Summary
  FROM MSP_Export e JOIN Project_Task t ON t.Task_No = e.Task_No
  WHERE e.Projno = p_ProjectId ORDER BY e.Seq;
END //

-- One row per link of a predecessor text such as "12FS+2d,15": the task, MS Project's link type (0 FF, 1 FS,
-- 2 SF, 3 SS) and the lag in tenths of minutes.
DROP PROCEDURE IF EXISTS SP_Web_MSP_SP_webgetpredecessorlink //
CREATE PROCEDURE SP_Web_MSP_SP_webgetpredecessorlink(IN p_TaskNo INT, IN p_Predecessor VARCHAR(4000))
BEGIN
  WITH RECURSIVE n (i) AS (SELECT 1 UNION ALL SELECT i + 1 FROM n WHERE i <= LENGTH(p_Predecessor) - LENGTH(REPLACE(p_Predecessor, ',', '')))
  SELECT CAST(REGEXP_SUBSTR(l.Link, '^[0-9]+') AS INT) AS PredecessorUID,
    CASE REGEXP_SUBSTR(l.Link, '[A-Z]{2}') WHEN 'FF' THEN 0 WHEN 'SF' THEN 2 WHEN 'SS' THEN 3 ELSE 1 END AS Type,
    CAST(IFNULL(NULLIF(REGEXP_SUBSTR(l.Link, '[-+][0-9]+'), ''), '0') AS INT) * 4800 AS LinkLag
  FROM (SELECT TRIM(SUBSTRING_INDEX(SUBSTRING_INDEX(IFNULL(p_Predecessor, ''), ',', i), ',', -1)) AS Link FROM n) l
  WHERE l.Link REGEXP '^[0-9]+';
END //

DROP PROCEDURE IF EXISTS SP_Web_MSP_GetProjectStartAndFinishDate //
CREATE PROCEDURE SP_Web_MSP_GetProjectStartAndFinishDate(IN p_ProjNo INT)
BEGIN
  SELECT IFNULL(MIN(t.Start_Date), p.Startdt) AS Start_Date, IFNULL(MAX(t.Finish_Date), p.Finish_Date) AS Finish_Date
  FROM Project_Master p LEFT JOIN Project_Task t ON t.Projno = p.Projno WHERE p.Projno = p_ProjNo GROUP BY p.Projno, p.Startdt, p.Finish_Date;
END //

-- p_Tasks: the sheet's rows as JSON objects; by position the task number, start_date, Duration (days), finish_date,
-- then GUID, UserName, HostName by name. Rows without a task number are left out.
DROP PROCEDURE IF EXISTS SP_Web_MSP_Insert_TasksToHighrise //
CREATE PROCEDURE SP_Web_MSP_Insert_TasksToHighrise(IN p_Tasks LONGTEXT)
BEGIN
  DECLARE i INT DEFAULT 0;
  DECLARE v_Row LONGTEXT;
  DECLARE v_Keys LONGTEXT;
  WHILE i < IFNULL(JSON_LENGTH(p_Tasks), 0) DO
    SET v_Row = JSON_EXTRACT(p_Tasks, CONCAT('$[', i, ']'));
    SET v_Keys = JSON_KEYS(v_Row);
    IF JSON_VALUE(v_Row, CONCAT('$."', JSON_VALUE(v_Keys, '$[0]'), '"')) REGEXP '^[0-9]+$' THEN
      INSERT INTO Tasks_To_Highrise (Task_No, Start_Date, Duration, Finish_Date, GUID, User_Name, Host_Name)
      VALUES (JSON_VALUE(v_Row, CONCAT('$."', JSON_VALUE(v_Keys, '$[0]'), '"')),
        NULLIF(JSON_VALUE(v_Row, CONCAT('$."', JSON_VALUE(v_Keys, '$[1]'), '"')), '1900-01-01'),
        IF(JSON_VALUE(v_Row, CONCAT('$."', JSON_VALUE(v_Keys, '$[2]'), '"')) REGEXP '^[0-9]+$', JSON_VALUE(v_Row, CONCAT('$."', JSON_VALUE(v_Keys, '$[2]'), '"')), NULL),
        NULLIF(JSON_VALUE(v_Row, CONCAT('$."', JSON_VALUE(v_Keys, '$[3]'), '"')), '1900-01-01'),
        JSON_VALUE(v_Row, '$.GUID'), JSON_VALUE(v_Row, '$.UserName'), JSON_VALUE(v_Row, '$.HostName'));
    END IF;
    SET i = i + 1;
  END WHILE;
  SELECT i AS Rows_Read;
END //

-- Applies the user's imported rows to the project's tasks (dates, duration in days) and clears them.
DROP PROCEDURE IF EXISTS SP_Web_MSP_TaskEstDate_Update //
CREATE PROCEDURE SP_Web_MSP_TaskEstDate_Update(IN p_ProjectId INT, IN p_UserName VARCHAR(100), IN p_HostName VARCHAR(200), IN p_GUID INT)
BEGIN
  DECLARE v_Count INT;
  UPDATE Project_Task t JOIN Tasks_To_Highrise s ON s.Task_No = t.Task_No AND s.GUID = p_GUID AND s.User_Name = p_UserName
  SET t.Start_Date = IFNULL(s.Start_Date, t.Start_Date), t.Finish_Date = IFNULL(s.Finish_Date, t.Finish_Date), t.Duration = IFNULL(s.Duration * 4800, t.Duration)
  WHERE t.Projno = p_ProjectId;
  SET v_Count = ROW_COUNT();
  DELETE FROM Tasks_To_Highrise WHERE GUID = p_GUID AND User_Name = p_UserName;
  SELECT v_Count AS Tasks;
END //

-- The tasks under p_TreeId with their progress: WC is the quantity measured in the measurement book; an actual start
-- not yet reached is 1900-01-01, a completion not yet reached NULL.
DROP PROCEDURE IF EXISTS SP_Web_MSP_GetScheduleforMSPUpdate //
CREATE PROCEDURE SP_Web_MSP_GetScheduleforMSPUpdate(IN p_TreeId VARCHAR(200))
BEGIN
  SELECT t.Task_No AS TaskNo, t.VolOfWork AS VOLOFWORK,
    (SELECT IFNULL(SUM(m.Qty), 0) FROM TaskMB m WHERE m.Task_No = t.Task_No AND m.Material_Id = 0) AS WC,
    IFNULL(t.Duration / 4800, IFNULL(DATEDIFF(t.Finish_Date, t.Start_Date) + 1, 0)) AS DaysReqd,
    IFNULL(t.ActualStart_Date, TIMESTAMP '1900-01-01 00:00:00') AS actualstart_date, t.Completion_Date AS Completion_date,
    IF(t.Status = 5, 1, 0) AS is_Completed, t.Status, IF(t.Status >= 4, 'Y', 'N') AS is_started
  FROM Project_Task t WHERE p_TreeId <> '' AND t.Tree_Id LIKE CONCAT(p_TreeId, '%') AND t.Task_Type = 4 ORDER BY t.Tree_Id;
END //

DELIMITER ;
