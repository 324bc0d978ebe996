-- Keys: Library_Master(Lib_No; GUID, Lib_Name), Tax_Scheme(Tax_Scheme_Id; GUID, Tax_Scheme_Name, Tax1_Rate..Tax8_Rate %),
-- HSN_SAC_Code(Code; Description, Code_Type 1 HSN / 2 SAC). Seed: library 1 (with the seed units in Unit_Lib) and tax
-- schemes 1-4 of organisation GUID 1.
-- Libraries (LibraryManager), tax schemes (TaxSchemeService, library pages) and HSN/SAC codes (HsnSacCode), with the
-- procedures behind LibraryManagerDL, TaxSchemeDL and HsnSacCodeDL.

CREATE TABLE IF NOT EXISTS Library_Master (
  Lib_No INT AUTO_INCREMENT PRIMARY KEY,
  Lib_Name VARCHAR(200) NOT NULL,
  GUID INT NOT NULL,
  Created_By VARCHAR(100) NULL,
  Created_On DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP
);

CREATE TABLE IF NOT EXISTS Tax_Scheme (
  Tax_Scheme_Id INT AUTO_INCREMENT PRIMARY KEY,
  Tax_Scheme_Name VARCHAR(100) NOT NULL,
  GUID INT NOT NULL,
  Tax1_Rate DECIMAL(9,4) NOT NULL DEFAULT 0, Tax2_Rate DECIMAL(9,4) NOT NULL DEFAULT 0,
  Tax3_Rate DECIMAL(9,4) NOT NULL DEFAULT 0, Tax4_Rate DECIMAL(9,4) NOT NULL DEFAULT 0,
  Tax5_Rate DECIMAL(9,4) NOT NULL DEFAULT 0, Tax6_Rate DECIMAL(9,4) NOT NULL DEFAULT 0,
  Tax7_Rate DECIMAL(9,4) NOT NULL DEFAULT 0, Tax8_Rate DECIMAL(9,4) NOT NULL DEFAULT 0
);

CREATE TABLE IF NOT EXISTS HSN_SAC_Code (
  Code VARCHAR(20) PRIMARY KEY,
  Description VARCHAR(500) NOT NULL,
  Code_Type INT NOT NULL
);

INSERT IGNORE INTO Library_Master (Lib_No, Lib_Name, GUID, Created_By) VALUES (1, 'Standard Library', 1, 'admin');
INSERT IGNORE INTO Tax_Scheme (Tax_Scheme_Id, Tax_Scheme_Name, GUID, Tax1_Rate, Tax2_Rate) VALUES
  (1, 'No Tax', 1, 0, 0), (2, 'GST 5%', 1, 2.5, 2.5), (3, 'GST 12%', 1, 6, 6), (4, 'GST 18%', 1, 9, 9);
INSERT INTO Unit_Lib (Unit_Name, Lib_No, Master_No, Created_By)
  SELECT m.Unit_Name, 1, m.Unit_No, 'admin' FROM Unit_Master m
  WHERE m.GUID = 1 AND m.Created_By = 'admin' AND NOT EXISTS (SELECT 1 FROM Unit_Lib l WHERE l.Lib_No = 1 AND l.Master_No = m.Unit_No);
INSERT IGNORE INTO HSN_SAC_Code (Code, Description, Code_Type) VALUES
  ('2523', 'Portland cement', 1), ('7214', 'Bars and rods of iron or non-alloy steel', 1), ('9954', 'Construction services', 2);

DELIMITER //

-- Paged list of the organisation's libraries: T0 Lib_No, Lib_Name of the 0-based page p_PageIndex, T1 the total.
DROP PROCEDURE IF EXISTS SP_Web_LibraryManager_GetLibraryManagerWithPaging //
CREATE PROCEDURE SP_Web_LibraryManager_GetLibraryManagerWithPaging(IN p_LibName VARCHAR(200), IN p_PageIndex INT, IN p_PageSize INT, IN p_GUID INT)
BEGIN
  DECLARE v_Offset INT DEFAULT GREATEST(p_PageIndex, 0) * p_PageSize;
  SELECT Lib_No, Lib_Name FROM Library_Master
  WHERE GUID = p_GUID AND Lib_Name LIKE CONCAT('%', IFNULL(p_LibName, ''), '%')
  ORDER BY Lib_Name LIMIT v_Offset, p_PageSize;
  SELECT COUNT(*) AS TotalRecords FROM Library_Master
  WHERE GUID = p_GUID AND Lib_Name LIKE CONCAT('%', IFNULL(p_LibName, ''), '%');
END //

DROP PROCEDURE IF EXISTS SP_Web_LibraryManager_GetLibraryList //
CREATE PROCEDURE SP_Web_LibraryManager_GetLibraryList(IN p_GUID INT)
BEGIN
  SELECT Lib_No, Lib_Name FROM Library_Master WHERE GUID = p_GUID ORDER BY Lib_Name;
END //

DROP PROCEDURE IF EXISTS SP_Web_LibraryManager_GetLibraryManager //
CREATE PROCEDURE SP_Web_LibraryManager_GetLibraryManager(IN p_GUID INT)
BEGIN
  SELECT Lib_No, Lib_Name FROM Library_Master WHERE GUID = p_GUID ORDER BY Lib_No;
END //

DROP PROCEDURE IF EXISTS SP_Web_LibraryManager_CheckLibFileExistance //
CREATE PROCEDURE SP_Web_LibraryManager_CheckLibFileExistance(IN p_LibName VARCHAR(200), IN p_GUID INT)
BEGIN
  SELECT Lib_No, Lib_Name FROM Library_Master WHERE GUID = p_GUID AND Lib_Name = TRIM(p_LibName);
END //

DROP PROCEDURE IF EXISTS SP_Web_LibraryManager_CheckLibNameExists //
CREATE PROCEDURE SP_Web_LibraryManager_CheckLibNameExists(IN p_LibName VARCHAR(200))
BEGIN
  SELECT Lib_No, Lib_Name, GUID FROM Library_Master WHERE Lib_Name = TRIM(p_LibName);
END //

-- Rows mean the library holds items (its units).
DROP PROCEDURE IF EXISTS SP_Web_LibraryManager_CheckLibraryManager //
CREATE PROCEDURE SP_Web_LibraryManager_CheckLibraryManager(IN p_LibNo INT)
BEGIN
  SELECT Unit_No, Unit_Name FROM Unit_Lib WHERE Lib_No = p_LibNo;
END //

-- Returns the new Lib_No.
DROP PROCEDURE IF EXISTS SP_Web_LibraryManager_LibraryManagerInsert //
CREATE PROCEDURE SP_Web_LibraryManager_LibraryManagerInsert(IN p_LibName VARCHAR(200), IN p_GUID INT, IN p_UserName VARCHAR(100))
BEGIN
  IF EXISTS (SELECT 1 FROM Library_Master WHERE GUID = p_GUID AND Lib_Name = TRIM(p_LibName)) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'Library Name Already Exists';
  END IF;
  INSERT INTO Library_Master (Lib_Name, GUID, Created_By) VALUES (TRIM(p_LibName), p_GUID, p_UserName);
  SELECT LAST_INSERT_ID() AS Lib_No;
END //

DROP PROCEDURE IF EXISTS SP_Web_LibraryManager_LibraryManagerUpdate //
CREATE PROCEDURE SP_Web_LibraryManager_LibraryManagerUpdate(IN p_LibNo INT, IN p_LibName VARCHAR(200))
BEGIN
  IF EXISTS (SELECT 1 FROM Library_Master m JOIN Library_Master l ON l.GUID = m.GUID
             WHERE l.Lib_No = p_LibNo AND m.Lib_No <> p_LibNo AND m.Lib_Name = TRIM(p_LibName)) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'Library Name Already Exists';
  END IF;
  UPDATE Library_Master SET Lib_Name = TRIM(p_LibName) WHERE Lib_No = p_LibNo;
  SELECT ROW_COUNT() AS Rows_Changed;
END //

DROP PROCEDURE IF EXISTS SP_Web_LibraryManager_LibraryManagerDelete //
CREATE PROCEDURE SP_Web_LibraryManager_LibraryManagerDelete(IN p_LibNo INT)
BEGIN
  DELETE b FROM Material_Brand b JOIN Material_Library m ON m.Tree_Id = b.Mat_Tree_Id WHERE m.Lib_No = p_LibNo;
  DELETE FROM Material_Quality_Check WHERE Lib_No = p_LibNo;
  DELETE FROM Material_Library WHERE Lib_No = p_LibNo;
  DELETE FROM Labour_Lib WHERE Lib_No = p_LibNo;
  DELETE FROM Labour_Category WHERE Lib_No = p_LibNo;
  DELETE FROM Equipment_Lib WHERE Lib_No = p_LibNo;
  DELETE FROM Task_Lib_Material WHERE Lib_No = p_LibNo;
  DELETE FROM Task_Lib_Labour WHERE Lib_No = p_LibNo;
  DELETE FROM Task_Lib_Equipment WHERE Lib_No = p_LibNo;
  DELETE FROM Task_Lib_QC WHERE Lib_No = p_LibNo;
  DELETE FROM Task_Lib WHERE Lib_No = p_LibNo;
  DELETE FROM Task_Category WHERE Lib_No = p_LibNo;
  DELETE FROM Unit_Lib WHERE Lib_No = p_LibNo;
  DELETE FROM Library_Master WHERE Lib_No = p_LibNo;
  SELECT ROW_COUNT() AS Rows_Deleted;
END //

-- A new library p_LibName with the units of library p_LibNo; each area's library items follow through its
-- procedure SP_Web_LibraryManager_CopyLibrary_<Area>(IN p_FromLibNo INT, IN p_ToLibNo INT), called here if loaded.
-- Returns the new Lib_No.
DROP PROCEDURE IF EXISTS SP_Web_LibraryManager_LibraryManagerCopy //
CREATE PROCEDURE SP_Web_LibraryManager_LibraryManagerCopy(IN p_LibNo INT, IN p_LibName VARCHAR(200), IN p_GUID INT)
BEGIN
  DECLARE v_NewLibNo INT;
  DECLARE v_Proc VARCHAR(64);
  DECLARE v_Done INT DEFAULT 0;
  DECLARE curAreas CURSOR FOR SELECT ROUTINE_NAME FROM information_schema.ROUTINES
    WHERE ROUTINE_SCHEMA = DATABASE() AND ROUTINE_NAME LIKE 'SP\_Web\_LibraryManager\_CopyLibrary\_%' ORDER BY ROUTINE_NAME;
  DECLARE CONTINUE HANDLER FOR NOT FOUND SET v_Done = 1;
  IF EXISTS (SELECT 1 FROM Library_Master WHERE GUID = p_GUID AND Lib_Name = TRIM(p_LibName)) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'Library Name Already Exists';
  END IF;
  INSERT INTO Library_Master (Lib_Name, GUID, Created_By) VALUES (TRIM(p_LibName), p_GUID, NULL);
  SET v_NewLibNo = LAST_INSERT_ID();
  INSERT INTO Unit_Lib (Unit_Name, Lib_No, Master_No, Created_By)
    SELECT Unit_Name, v_NewLibNo, Master_No, Created_By FROM Unit_Lib WHERE Lib_No = p_LibNo ORDER BY Unit_No;
  OPEN curAreas;
  copy_areas: LOOP
    FETCH curAreas INTO v_Proc;
    IF v_Done = 1 THEN LEAVE copy_areas; END IF;
    SET @v_CopySql = CONCAT('CALL ', v_Proc, '(?, ?)'), @v_From = p_LibNo, @v_To = v_NewLibNo;
    PREPARE stmtCopy FROM @v_CopySql;
    EXECUTE stmtCopy USING @v_From, @v_To;
    DEALLOCATE PREPARE stmtCopy;
  END LOOP;
  CLOSE curAreas;
  SELECT v_NewLibNo AS Lib_No;
END //

DROP PROCEDURE IF EXISTS SP_Web_TaxScheme_GetTaxSchemeName //
CREATE PROCEDURE SP_Web_TaxScheme_GetTaxSchemeName(IN p_GUID INT)
BEGIN
  SELECT Tax_Scheme_Id, Tax_Scheme_Name FROM Tax_Scheme WHERE GUID = p_GUID ORDER BY Tax_Scheme_Id;
END //

-- One row Tax1..Tax8: each rate of the scheme on the total of the basic amounts, to 2 places.
DROP PROCEDURE IF EXISTS SP_Web_TaxScheme_CalculatePOTax //
CREATE PROCEDURE SP_Web_TaxScheme_CalculatePOTax(IN p_TaxSchemeId INT, IN p_Basic0 DECIMAL(18,4), IN p_Basic1 DECIMAL(18,4),
  IN p_Basic2 DECIMAL(18,4), IN p_Basic3 DECIMAL(18,4), IN p_Basic4 DECIMAL(18,4), IN p_Basic5 DECIMAL(18,4),
  IN p_Basic6 DECIMAL(18,4), IN p_Basic7 DECIMAL(18,4), IN p_Basic8 DECIMAL(18,4))
BEGIN
  DECLARE v_Base DECIMAL(18,4) DEFAULT IFNULL(p_Basic0, 0) + IFNULL(p_Basic1, 0) + IFNULL(p_Basic2, 0) + IFNULL(p_Basic3, 0)
    + IFNULL(p_Basic4, 0) + IFNULL(p_Basic5, 0) + IFNULL(p_Basic6, 0) + IFNULL(p_Basic7, 0) + IFNULL(p_Basic8, 0);
  SELECT ROUND(v_Base * Tax1_Rate / 100, 2) AS Tax1, ROUND(v_Base * Tax2_Rate / 100, 2) AS Tax2,
         ROUND(v_Base * Tax3_Rate / 100, 2) AS Tax3, ROUND(v_Base * Tax4_Rate / 100, 2) AS Tax4,
         ROUND(v_Base * Tax5_Rate / 100, 2) AS Tax5, ROUND(v_Base * Tax6_Rate / 100, 2) AS Tax6,
         ROUND(v_Base * Tax7_Rate / 100, 2) AS Tax7, ROUND(v_Base * Tax8_Rate / 100, 2) AS Tax8
  FROM Tax_Scheme WHERE Tax_Scheme_Id = p_TaxSchemeId;
END //

-- p_CodeType 0 lists every code.
DROP PROCEDURE IF EXISTS SP_Web_HsnSacCode_GetHSNSAC_Code //
CREATE PROCEDURE SP_Web_HsnSacCode_GetHSNSAC_Code(IN p_CodeType INT)
BEGIN
  SELECT Code, Description, Code_Type FROM HSN_SAC_Code WHERE IFNULL(p_CodeType, 0) = 0 OR Code_Type = p_CodeType ORDER BY Code;
END //

-- p_Mode 1 adds p_Code, 2 changes the code p_PrevCode; the message goes back to the page's script.
DROP PROCEDURE IF EXISTS SP_Web_HsnSacCode_HSNSACCode_InsertUpdate //
CREATE PROCEDURE SP_Web_HsnSacCode_HSNSACCode_InsertUpdate(IN p_Code VARCHAR(20), IN p_Description VARCHAR(500), IN p_CodeType INT, IN p_Mode INT, IN p_PrevCode VARCHAR(20))
BEGIN
  IF TRIM(IFNULL(p_Code, '')) = '' OR TRIM(IFNULL(p_Description, '')) = '' THEN
    SELECT 'Please enter the code and its description' AS Message;
  ELSEIF EXISTS (SELECT 1 FROM HSN_SAC_Code WHERE Code = TRIM(p_Code) AND (p_Mode = 1 OR Code <> p_PrevCode)) THEN
    SELECT 'HSN/SAC Code already exists' AS Message;
  ELSEIF p_Mode = 1 THEN
    INSERT INTO HSN_SAC_Code (Code, Description, Code_Type) VALUES (TRIM(p_Code), TRIM(p_Description), p_CodeType);
    SELECT 'Record saved successfully' AS Message;
  ELSE
    UPDATE HSN_SAC_Code SET Code = TRIM(p_Code), Description = TRIM(p_Description), Code_Type = p_CodeType WHERE Code = p_PrevCode;
    SELECT 'Record updated successfully' AS Message;
  END IF;
END //

DELIMITER ;
