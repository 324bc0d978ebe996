-- Projects (project.aspx, the project master), their WBS/task tree and each task's estimated material, labour,
-- equipment and QC requirements, stores; the lookups of the project form; the procedures behind ProjectDL's project
-- members, ProjectSearchDL, TaskDL's tree list and TaskLockDL.GetTreeId.

-- Company_Master: Company_No, Name, GUID (the companies a project belongs to).
CREATE TABLE IF NOT EXISTS Company_Master (
  Company_No INT AUTO_INCREMENT PRIMARY KEY,
  Name VARCHAR(200) NOT NULL,
  GUID INT NOT NULL
);

-- Project_Category: ProjCat_Id, Cat_Type (1 = category 1, 2 = category 2), Category, GUID.
CREATE TABLE IF NOT EXISTS Project_Category (
  ProjCat_Id INT AUTO_INCREMENT PRIMARY KEY,
  Cat_Type INT NOT NULL,
  Category VARCHAR(200) NOT NULL,
  GUID INT NOT NULL
);

-- Project_Status_Master: ProjStatus_Id, ProjStatus.
CREATE TABLE IF NOT EXISTS Project_Status_Master (
  ProjStatus_Id INT PRIMARY KEY,
  ProjStatus VARCHAR(100) NOT NULL
);

-- Location_Master: Location_Id, Location_Name, GUID (local bodies).
CREATE TABLE IF NOT EXISTS Location_Master (
  Location_Id INT AUTO_INCREMENT PRIMARY KEY,
  Location_Name VARCHAR(200) NOT NULL,
  GUID INT NOT NULL
);

-- State_Master: State_ID, State.
CREATE TABLE IF NOT EXISTS State_Master (
  State_ID INT PRIMARY KEY,
  State VARCHAR(100) NOT NULL
);

-- Project_Master: Projno (key), Projnm (unique per GUID), Lib_No (library), Company_No, GUID, Use_BudgetLock.
CREATE TABLE IF NOT EXISTS Project_Master (
  Projno INT AUTO_INCREMENT PRIMARY KEY,
  Projnm VARCHAR(200) NOT NULL,
  Proj_ShortName VARCHAR(50) NULL,
  Use_BudgetLock TINYINT NOT NULL DEFAULT 0,
  Lib_No INT NOT NULL,
  Company_No INT NULL,
  Address VARCHAR(500) NULL,
  Engineer_In_Charge VARCHAR(200) NULL,
  Startdt DATETIME NULL,
  Level_Count INT NOT NULL DEFAULT 0,
  Architect1 VARCHAR(200) NULL,
  Structural1 VARCHAR(200) NULL,
  Legal_Adv VARCHAR(200) NULL,
  Proj_Status INT NULL,
  Legal_Address VARCHAR(500) NULL,
  Site_ContactNo VARCHAR(100) NULL,
  Plot_Specification VARCHAR(500) NULL,
  Job_No VARCHAR(100) NULL,
  CST_No VARCHAR(100) NULL,
  VAT_No VARCHAR(100) NULL,
  ECC_No VARCHAR(100) NULL,
  Builtup_Area DECIMAL(18,2) NOT NULL DEFAULT 0,
  Saleable_Area DECIMAL(18,2) NOT NULL DEFAULT 0,
  Carpet_Area DECIMAL(18,2) NOT NULL DEFAULT 0,
  TDR_Area DECIMAL(18,2) NOT NULL DEFAULT 0,
  ProjCat_Id1 INT NULL,
  ProjCat_Id2 INT NULL,
  Location_Id INT NULL,
  Plot_Area DECIMAL(18,2) NOT NULL DEFAULT 0,
  FSI DECIMAL(18,2) NOT NULL DEFAULT 0,
  ProjSanction_Date DATETIME NOT NULL DEFAULT '1900-01-01',
  ProjSanction_No VARCHAR(100) NULL,
  Finish_Date DATETIME NULL,
  State_Id INT NULL,
  RERA_RegNo VARCHAR(100) NULL,
  RERA_RegDate DATETIME NULL,
  GUID INT NOT NULL,
  Created_By VARCHAR(100) NULL,
  Created_On DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,
  Updated_By VARCHAR(100) NULL,
  Updated_On DATETIME NULL
);

-- Project_Right: Role_Id, Projno (the roles given a project; project.aspx gives the creator's role its new project).
CREATE TABLE IF NOT EXISTS Project_Right (
  Role_Id CHAR(36) NOT NULL,
  Projno INT NOT NULL,
  Has_Right TINYINT NOT NULL DEFAULT 1,
  PRIMARY KEY (Role_Id, Projno)
);

-- Project_Task: Task_No (key), Projno, Parent (0 = top level), Tree_Id ("<Projno>.<n>.<n>."), Task_Type
-- (31 group, 4 task), Lib_Task_No (task library row), Status (1 tentative .. 5 completed), quantities and dates.
CREATE TABLE IF NOT EXISTS Project_Task (
  Task_No INT AUTO_INCREMENT PRIMARY KEY,
  Projno INT NOT NULL,
  Parent INT NOT NULL DEFAULT 0,
  Tree_Id VARCHAR(200) NOT NULL,
  Seq_No INT NOT NULL DEFAULT 0,
  TaskNm VARCHAR(300) NOT NULL,
  Task_Type INT NOT NULL,
  Lib_Task_No INT NOT NULL DEFAULT 0,
  Unit_Code INT NOT NULL DEFAULT 0,
  VolOfWork DECIMAL(18,4) NOT NULL DEFAULT 0,
  Unit_CodeLab INT NOT NULL DEFAULT 0,
  VolOfWorkLab DECIMAL(18,4) NOT NULL DEFAULT 0,
  Built_Up DECIMAL(18,2) NOT NULL DEFAULT 0,
  Status INT NOT NULL DEFAULT 1,
  Start_Date DATETIME NULL,
  Finish_Date DATETIME NULL,
  ActualStart_Date DATETIME NULL,
  Completion_Date DATETIME NULL,
  Est_Rate DECIMAL(18,2) NOT NULL DEFAULT 0,
  Est_Amount DECIMAL(18,2) NOT NULL DEFAULT 0,
  Identification1 INT NOT NULL DEFAULT 0,
  Identification2 INT NOT NULL DEFAULT 0,
  Identification3 INT NOT NULL DEFAULT 0,
  Identification4 INT NOT NULL DEFAULT 0,
  Created_By VARCHAR(100) NULL,
  Created_On DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,
  KEY (Projno, Parent),
  KEY (Tree_Id)
);

-- Project_Task_Material: Task_Material_Id, Task_No, Material_No (material library), Qty_Required, Rate, Store_No.
CREATE TABLE IF NOT EXISTS Project_Task_Material (
  Task_Material_Id INT AUTO_INCREMENT PRIMARY KEY,
  Task_No INT NOT NULL,
  Material_No INT NOT NULL,
  Qty_Required DECIMAL(18,4) NOT NULL DEFAULT 0,
  Rate DECIMAL(18,2) NOT NULL DEFAULT 0,
  Store_No INT NOT NULL DEFAULT 0,
  KEY (Task_No)
);

-- Project_Task_Labour: Task_Labour_Id, Task_No, Labour_No (labour library), Qty_Required, Rate.
CREATE TABLE IF NOT EXISTS Project_Task_Labour (
  Task_Labour_Id INT AUTO_INCREMENT PRIMARY KEY,
  Task_No INT NOT NULL,
  Labour_No INT NOT NULL,
  Qty_Required DECIMAL(18,4) NOT NULL DEFAULT 0,
  Rate DECIMAL(18,2) NOT NULL DEFAULT 0,
  KEY (Task_No)
);

-- Project_Task_Equipment: Task_Equip_Id, Task_No, Equip_No (equipment library), Qty_Required, Rate.
CREATE TABLE IF NOT EXISTS Project_Task_Equipment (
  Task_Equip_Id INT AUTO_INCREMENT PRIMARY KEY,
  Task_No INT NOT NULL,
  Equip_No INT NOT NULL,
  Qty_Required DECIMAL(18,4) NOT NULL DEFAULT 0,
  Rate DECIMAL(18,2) NOT NULL DEFAULT 0,
  KEY (Task_No)
);

-- Project_Task_QC: Task_No, QC_Lib_Id (QC library item).
CREATE TABLE IF NOT EXISTS Project_Task_QC (
  Task_No INT NOT NULL,
  QC_Lib_Id INT NOT NULL,
  PRIMARY KEY (Task_No, QC_Lib_Id)
);

-- Store_Master: Storeid, StoreName, Projno (the project's stores), GUID.
CREATE TABLE IF NOT EXISTS Store_Master (
  Storeid INT AUTO_INCREMENT PRIMARY KEY,
  StoreName VARCHAR(200) NOT NULL,
  Projno INT NOT NULL,
  GUID INT NOT NULL
);

INSERT IGNORE INTO Company_Master (Company_No, Name, GUID) VALUES (1, 'Highrise Constructions', 1), (2, 'Highrise Developers', 1);
INSERT IGNORE INTO Project_Category (ProjCat_Id, Cat_Type, Category, GUID) VALUES
  (1, 1, 'Residential', 1), (2, 1, 'Commercial', 1), (3, 2, 'High rise', 1), (4, 2, 'Low rise', 1);
INSERT IGNORE INTO Project_Status_Master (ProjStatus_Id, ProjStatus) VALUES (1, 'Planned'), (2, 'Ongoing'), (3, 'Completed');
INSERT IGNORE INTO Location_Master (Location_Id, Location_Name, GUID) VALUES (1, 'Municipal Corporation', 1), (2, 'Gram Panchayat', 1);
INSERT IGNORE INTO State_Master (State_ID, State) VALUES (1, 'Maharashtra'), (2, 'Karnataka'), (3, 'Gujarat');

DELIMITER //

-- project.aspx form lookups: T0 companies, T1 (not read: libraries), T2/T3 categories 1/2, T4 statuses, T5 local
-- bodies, T6 states.
DROP PROCEDURE IF EXISTS SP_Web_Project_GetProjectMasterData //
CREATE PROCEDURE SP_Web_Project_GetProjectMasterData(IN p_GUID INT)
BEGIN
  SELECT Company_No, Name FROM Company_Master WHERE GUID = p_GUID ORDER BY Name;
  SELECT Lib_No, Lib_Name FROM Library_Master WHERE GUID = p_GUID ORDER BY Lib_Name;
  SELECT ProjCat_Id, Category FROM Project_Category WHERE GUID = p_GUID AND Cat_Type = 1 ORDER BY Category;
  SELECT ProjCat_Id, Category FROM Project_Category WHERE GUID = p_GUID AND Cat_Type = 2 ORDER BY Category;
  SELECT ProjStatus_Id, ProjStatus FROM Project_Status_Master ORDER BY ProjStatus_Id;
  SELECT Location_Id, Location_Name FROM Location_Master WHERE GUID = p_GUID ORDER BY Location_Name;
  SELECT State_ID, State FROM State_Master ORDER BY State;
END //

DROP PROCEDURE IF EXISTS SP_Web_Project_GetLibrary //
CREATE PROCEDURE SP_Web_Project_GetLibrary(IN p_GUID INT)
BEGIN
  SELECT Lib_No, Lib_Name FROM Library_Master WHERE GUID = p_GUID ORDER BY Lib_Name;
END //

-- Paged: T0 ProjNo, ProjNM, Use_BudgetLock of the organisation (name filter), T1 the total. p_PageIndex is 0-based.
DROP PROCEDURE IF EXISTS SP_Web_Project_GetAllProjects //
CREATE PROCEDURE SP_Web_Project_GetAllProjects(IN p_RoleId VARCHAR(50), IN p_PageIndex INT, IN p_PageSize INT, IN p_ProjNM VARCHAR(200), IN p_GUID INT, IN p_UserId VARCHAR(50))
BEGIN
  DECLARE v_Offset INT DEFAULT GREATEST(p_PageIndex, 0) * p_PageSize;
  SELECT Projno AS ProjNo, Projnm AS ProjNM, Use_BudgetLock FROM Project_Master
  WHERE GUID = p_GUID AND Projnm LIKE CONCAT('%', IFNULL(p_ProjNM, ''), '%')
  ORDER BY Projnm LIMIT v_Offset, p_PageSize;
  SELECT COUNT(*) AS TotalRecords FROM Project_Master
  WHERE GUID = p_GUID AND Projnm LIKE CONCAT('%', IFNULL(p_ProjNM, ''), '%');
END //

DROP PROCEDURE IF EXISTS SP_Web_Project_GetAllProjectsWithPaging //
CREATE PROCEDURE SP_Web_Project_GetAllProjectsWithPaging(IN p_RoleId VARCHAR(50), IN p_PageIndex INT, IN p_PageSize INT, IN p_ProjNM VARCHAR(200), IN p_GUID INT, IN p_UserId VARCHAR(50))
BEGIN
  CALL SP_Web_Project_GetAllProjects(p_RoleId, p_PageIndex, p_PageSize, p_ProjNM, p_GUID, p_UserId);
END //

-- ProjNo (column 0), ProjNM (column 1): the organisation's projects.
DROP PROCEDURE IF EXISTS SP_Web_Project_GetProjectList //
CREATE PROCEDURE SP_Web_Project_GetProjectList(IN p_RoleId VARCHAR(50), IN p_GUID INT, IN p_UserId VARCHAR(50))
BEGIN
  SELECT Projno AS ProjNo, Projnm AS ProjNM FROM Project_Master WHERE GUID = p_GUID ORDER BY Projnm;
END //

DROP PROCEDURE IF EXISTS SP_Web_Project_GetProjectAsPerLibrary //
CREATE PROCEDURE SP_Web_Project_GetProjectAsPerLibrary(IN p_LibNo INT, IN p_RoleId VARCHAR(50), IN p_UserId VARCHAR(50), IN p_GUID INT)
BEGIN
  SELECT Projno AS ProjNo, Projnm AS ProjNM FROM Project_Master WHERE GUID = p_GUID AND Lib_No = p_LibNo ORDER BY Projnm;
END //

DROP PROCEDURE IF EXISTS SP_Web_Project_CheckProjectNameAvailable //
CREATE PROCEDURE SP_Web_Project_CheckProjectNameAvailable(IN p_ProjName VARCHAR(200), IN p_GUID INT)
BEGIN
  SELECT Projno FROM Project_Master WHERE GUID = p_GUID AND Projnm = TRIM(p_ProjName);
END //

DROP PROCEDURE IF EXISTS SP_Web_Project_GetProjectDetails //
CREATE PROCEDURE SP_Web_Project_GetProjectDetails(IN p_ProjectNo INT)
BEGIN
  SELECT Projno, Projnm, Proj_ShortName, Use_BudgetLock, Lib_No, IFNULL(Company_No, 0) AS Company_No, State_Id, Address, Engineer_In_Charge, Startdt,
    Architect1, Structural1, Legal_Adv, Proj_Status, Legal_Address, Site_ContactNo, Plot_Specification, Job_No, CST_No, VAT_No,
    ECC_No, Builtup_Area, Saleable_Area, Carpet_Area, TDR_Area, IFNULL(ProjCat_Id1, 0) AS ProjCat_Id1,
    IFNULL(ProjCat_Id2, 0) AS ProjCat_Id2, Location_Id, RERA_RegNo, RERA_RegDate,
    Plot_Area, FSI, ProjSanction_Date, ProjSanction_No, Finish_Date
  FROM Project_Master WHERE Projno = p_ProjectNo;
END //

-- Insert (p_ProjectNo 0) or update; p_IsCopyPrj 1 copies the WBS of p_CopyFromPrj (tasks and their requirements) into
-- the new project, tree ids renumbered from the new project no. Blank dates arrive as 1900-01-01 and are kept NULL.
DROP PROCEDURE IF EXISTS SP_Web_Project_InsertUpdateProject //
CREATE PROCEDURE SP_Web_Project_InsertUpdateProject(IN p_ProjectNo INT, IN p_ProjectName VARCHAR(200), IN p_ProjectShortName VARCHAR(50),
  IN p_IsBudgetLock INT, IN p_LibraryNo INT, IN p_CompanyNo INT, IN p_Address VARCHAR(500), IN p_EngineerInCharge VARCHAR(200),
  IN p_Startdt DATETIME, IN p_LevelCount INT, IN p_Architect1 VARCHAR(200), IN p_Structural1 VARCHAR(200), IN p_LegalAdv VARCHAR(200),
  IN p_ProjStatus INT, IN p_LegalAddress VARCHAR(500), IN p_SiteContactNo VARCHAR(100), IN p_PlotSpecification VARCHAR(500),
  IN p_JobNo VARCHAR(100), IN p_CSTNo VARCHAR(100), IN p_VATNo VARCHAR(100), IN p_ECCNo VARCHAR(100), IN p_BuiltupArea DECIMAL(18,2),
  IN p_SaleableArea DECIMAL(18,2), IN p_CarpetArea DECIMAL(18,2), IN p_TDRArea DECIMAL(18,2), IN p_ProjCatId1 INT, IN p_ProjCatId2 INT,
  IN p_LocationId INT, IN p_PlotArea DECIMAL(18,2), IN p_FSI DECIMAL(18,2), IN p_ProjSanctionDate DATETIME, IN p_ProjSanctionNo VARCHAR(100),
  IN p_FinishDate DATETIME, IN p_StateId INT, IN p_RERARegNo VARCHAR(100), IN p_RERARegDate DATETIME, IN p_UserName VARCHAR(100),
  IN p_GUID INT, IN p_IsCopyPrj INT, IN p_CopyFromPrj INT, IN p_CompNm VARCHAR(200))
BEGIN
  DECLARE v_ProjNo INT DEFAULT IFNULL(p_ProjectNo, 0);
  DECLARE v_Done INT DEFAULT 0;
  DECLARE v_OldTask, v_OldParent INT;
  DECLARE v_OldTree VARCHAR(200);
  DECLARE cur CURSOR FOR SELECT Task_No, Parent, Tree_Id FROM Project_Task WHERE Projno = p_CopyFromPrj ORDER BY Tree_Id;
  DECLARE CONTINUE HANDLER FOR NOT FOUND SET v_Done = 1;
  IF v_ProjNo = 0 THEN
    INSERT INTO Project_Master (Projnm, GUID, Lib_No, Created_By) VALUES (TRIM(p_ProjectName), p_GUID, p_LibraryNo, p_UserName);
    SET v_ProjNo = LAST_INSERT_ID();
  END IF;
  UPDATE Project_Master SET Projnm = TRIM(p_ProjectName), Proj_ShortName = p_ProjectShortName, Use_BudgetLock = IFNULL(p_IsBudgetLock, 0),
    Lib_No = p_LibraryNo, Company_No = p_CompanyNo, Address = p_Address, Engineer_In_Charge = p_EngineerInCharge,
    Startdt = NULLIF(p_Startdt, '1900-01-01'), Level_Count = IFNULL(p_LevelCount, 0), Architect1 = p_Architect1, Structural1 = p_Structural1,
    Legal_Adv = p_LegalAdv, Proj_Status = NULLIF(p_ProjStatus, 0), Legal_Address = p_LegalAddress, Site_ContactNo = p_SiteContactNo,
    Plot_Specification = p_PlotSpecification, Job_No = p_JobNo, CST_No = p_CSTNo, VAT_No = p_VATNo, ECC_No = p_ECCNo,
    Builtup_Area = IFNULL(p_BuiltupArea, 0), Saleable_Area = IFNULL(p_SaleableArea, 0), Carpet_Area = IFNULL(p_CarpetArea, 0),
    TDR_Area = IFNULL(p_TDRArea, 0), ProjCat_Id1 = NULLIF(p_ProjCatId1, 0), ProjCat_Id2 = NULLIF(p_ProjCatId2, 0),
    Location_Id = NULLIF(p_LocationId, 0), Plot_Area = IFNULL(p_PlotArea, 0), FSI = IFNULL(p_FSI, 0),
    ProjSanction_Date = IFNULL(p_ProjSanctionDate, '1900-01-01'), ProjSanction_No = p_ProjSanctionNo,
    Finish_Date = NULLIF(p_FinishDate, '1900-01-01'), State_Id = NULLIF(p_StateId, 0), RERA_RegNo = p_RERARegNo,
    RERA_RegDate = NULLIF(p_RERARegDate, '1900-01-01'), Updated_By = p_UserName, Updated_On = NOW()
  WHERE Projno = v_ProjNo;
  IF IFNULL(p_ProjectNo, 0) = 0 AND p_IsCopyPrj = 1 AND IFNULL(p_CopyFromPrj, 0) > 0 THEN
    CREATE TEMPORARY TABLE IF NOT EXISTS tmp_TaskMap (Old_Task INT PRIMARY KEY, New_Task INT NOT NULL);
    DELETE FROM tmp_TaskMap;
    OPEN cur;
    copy_loop: LOOP
      FETCH cur INTO v_OldTask, v_OldParent, v_OldTree;
      IF v_Done = 1 THEN LEAVE copy_loop; END IF;
      INSERT INTO Project_Task (Projno, Parent, Tree_Id, Seq_No, TaskNm, Task_Type, Lib_Task_No, Unit_Code, VolOfWork, Unit_CodeLab,
        VolOfWorkLab, Built_Up, Status, Start_Date, Finish_Date, Est_Rate, Est_Amount, Identification1, Identification2, Identification3,
        Identification4, Created_By)
      SELECT v_ProjNo, IFNULL((SELECT New_Task FROM tmp_TaskMap WHERE Old_Task = v_OldParent), 0),
        CONCAT(v_ProjNo, SUBSTRING(v_OldTree, LOCATE('.', v_OldTree))), Seq_No, TaskNm, Task_Type, Lib_Task_No, Unit_Code, VolOfWork,
        Unit_CodeLab, VolOfWorkLab, Built_Up, 1, Start_Date, Finish_Date, Est_Rate, Est_Amount, Identification1, Identification2,
        Identification3, Identification4, p_UserName
      FROM Project_Task WHERE Task_No = v_OldTask;
      INSERT INTO tmp_TaskMap VALUES (v_OldTask, LAST_INSERT_ID());
    END LOOP;
    CLOSE cur;
    INSERT INTO Project_Task_Material (Task_No, Material_No, Qty_Required, Rate, Store_No)
      SELECT m.New_Task, t.Material_No, t.Qty_Required, t.Rate, 0 FROM Project_Task_Material t JOIN tmp_TaskMap m ON m.Old_Task = t.Task_No;
    INSERT INTO Project_Task_Labour (Task_No, Labour_No, Qty_Required, Rate)
      SELECT m.New_Task, t.Labour_No, t.Qty_Required, t.Rate FROM Project_Task_Labour t JOIN tmp_TaskMap m ON m.Old_Task = t.Task_No;
    INSERT INTO Project_Task_Equipment (Task_No, Equip_No, Qty_Required, Rate)
      SELECT m.New_Task, t.Equip_No, t.Qty_Required, t.Rate FROM Project_Task_Equipment t JOIN tmp_TaskMap m ON m.Old_Task = t.Task_No;
    INSERT INTO Project_Task_QC (Task_No, QC_Lib_Id)
      SELECT m.New_Task, t.QC_Lib_Id FROM Project_Task_QC t JOIN tmp_TaskMap m ON m.Old_Task = t.Task_No;
    DROP TEMPORARY TABLE tmp_TaskMap;
  END IF;
  SELECT v_ProjNo AS ProjNo;
END //

-- project.aspx passes (0, RoleId, 1, 0, ProjNo, 1, ''): the role gets the project (p_RightId).
DROP PROCEDURE IF EXISTS SP_Web_Project_UserRightsInsertUpdate_ByRoleID //
CREATE PROCEDURE SP_Web_Project_UserRightsInsertUpdate_ByRoleID(IN p_UserRightId INT, IN p_RoleId VARCHAR(50), IN p_RightType INT,
  IN p_RefId INT, IN p_RightId INT, IN p_Right INT, IN p_Remark VARCHAR(500))
BEGIN
  INSERT INTO Project_Right (Role_Id, Projno, Has_Right) VALUES (p_RoleId, p_RightId, p_Right)
    ON DUPLICATE KEY UPDATE Has_Right = p_Right;
  SELECT ROW_COUNT() AS Result;
END //

DROP PROCEDURE IF EXISTS SP_Web_Project_CheckProjectIsUsed //
CREATE PROCEDURE SP_Web_Project_CheckProjectIsUsed(IN p_ProjectNo INT)
BEGIN
  SELECT Task_No FROM Project_Task WHERE Projno = p_ProjectNo LIMIT 1;
END //

DROP PROCEDURE IF EXISTS SP_Web_Project_DeleteProject //
CREATE PROCEDURE SP_Web_Project_DeleteProject(IN p_ProjectNo INT, IN p_RoleId VARCHAR(50), IN p_UserId VARCHAR(50))
BEGIN
  DELETE FROM Project_Right WHERE Projno = p_ProjectNo;
  DELETE FROM Store_Master WHERE Projno = p_ProjectNo;
  DELETE FROM Project_Master WHERE Projno = p_ProjectNo;
  SELECT ROW_COUNT() AS Result;
END //

-- Export layout of the project list (project.aspx btnexcel): T0 Total_Pages, ReportFileName, LogoFilePath; T1 header rows;
-- T2 the page's rows (p_PageNo 1-based, 1000 a page); T3 Column_Name, SeqNo, Datatype, DataFormat, Colwidth.
DROP PROCEDURE IF EXISTS SP_ENGG_ExpRpt_ProjectList //
CREATE PROCEDURE SP_ENGG_ExpRpt_ProjectList(IN p_GUID INT, IN p_SearchName VARCHAR(200), IN p_PageNo INT)
BEGIN
  DECLARE v_Offset INT DEFAULT (GREATEST(p_PageNo, 1) - 1) * 1000;
  SELECT GREATEST(CEILING(COUNT(*) / 1000), 1) AS Total_Pages, 'ProjectList' AS ReportFileName, '' AS LogoFilePath
  FROM Project_Master WHERE GUID = p_GUID AND Projnm LIKE CONCAT('%', IFNULL(p_SearchName, ''), '%');
  SELECT Org_Name AS Header FROM Organisation WHERE GUID = p_GUID UNION ALL SELECT 'Project List';
  SELECT p.Projno AS `Project No`, p.Projnm AS `Project Name`, l.Lib_Name AS `Library`, c.Name AS `Company`, p.Startdt AS `Start Date`
  FROM Project_Master p LEFT JOIN Library_Master l ON l.Lib_No = p.Lib_No LEFT JOIN Company_Master c ON c.Company_No = p.Company_No
  WHERE p.GUID = p_GUID AND p.Projnm LIKE CONCAT('%', IFNULL(p_SearchName, ''), '%')
  ORDER BY p.Projnm LIMIT v_Offset, 1000;
  SELECT 'Project No' AS Column_Name, 1 AS SeqNo, 'Integer' AS Datatype, '' AS DataFormat, 12 AS Colwidth
  UNION ALL SELECT 'Project Name', 2, 'Text', '', 40
  UNION ALL SELECT 'Library', 3, 'Text', '', 25
  UNION ALL SELECT 'Company', 4, 'Text', '', 25
  UNION ALL SELECT 'Start Date', 5, 'DateTime', 'dd/MM/yyyy', 14;
END //

-- ProjectSearch pop-up, paged: T0 ProjNo, ProjNM of the user's organisation (name filter), T1 the total;
-- p_PageIndex 0-based.
DROP PROCEDURE IF EXISTS SP_Web_ProjectSearch_GetProjectist //
CREATE PROCEDURE SP_Web_ProjectSearch_GetProjectist(IN p_ProjName VARCHAR(200), IN p_UserName VARCHAR(100), IN p_PageIndex INT, IN p_PageSize INT)
BEGIN
  DECLARE v_Offset INT DEFAULT GREATEST(p_PageIndex, 0) * p_PageSize;
  SELECT p.Projno AS ProjNo, p.Projnm AS ProjNM FROM Project_Master p
  WHERE p.GUID IN (SELECT GUID FROM User_Master WHERE User_Name = p_UserName) AND p.Projnm LIKE CONCAT('%', IFNULL(p_ProjName, ''), '%')
  ORDER BY p.Projnm LIMIT v_Offset, p_PageSize;
  SELECT COUNT(*) AS TotalRecords FROM Project_Master p
  WHERE p.GUID IN (SELECT GUID FROM User_Master WHERE User_Name = p_UserName) AND p.Projnm LIKE CONCAT('%', IFNULL(p_ProjName, ''), '%');
END //

-- Rows(0)(0) = the project's Lib_No (no row for an unknown project).
DROP PROCEDURE IF EXISTS SP_Web_Task_GetLibraryNoForProject //
CREATE PROCEDURE SP_Web_Task_GetLibraryNoForProject(IN p_ProjectNo INT, IN p_GUID INT)
BEGIN
  SELECT Lib_No FROM Project_Master WHERE Projno = p_ProjectNo;
END //

-- The children of p_ParentTaskNo (0 = top level) in the project's tree, in tree order.
DROP PROCEDURE IF EXISTS SP_Web_Task_GetTaskListFromTaskTbl //
CREATE PROCEDURE SP_Web_Task_GetTaskListFromTaskTbl(IN p_ProjectNo INT, IN p_ParentTaskNo INT)
BEGIN
  SELECT t.Task_No AS taskno, t.TaskNm AS tasknm, t.Task_Type, t.Parent, t.Status, t.Tree_Id, t.VolOfWork AS TASK_VolOfWork,
    IFNULL(u.Unit_Name, '') AS UnitOfWork
  FROM Project_Task t LEFT JOIN Unit_Lib u ON u.Unit_No = t.Unit_Code
  WHERE t.Projno = p_ProjectNo AND t.Parent = p_ParentTaskNo
  ORDER BY t.Seq_No, t.Task_No;
END //

DROP PROCEDURE IF EXISTS SP_Web_TaskLock_GetTreeId //
CREATE PROCEDURE SP_Web_TaskLock_GetTreeId(IN p_TaskNo INT)
BEGIN
  SELECT Tree_Id AS tree_id, VolOfWork AS VOLOFWORK FROM Project_Task WHERE Task_No = p_TaskNo;
END //

DELIMITER ;
