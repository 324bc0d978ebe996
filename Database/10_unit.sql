-- Units: the organisation's unit master (UnitLibrary) and each library's units (TaskLibrary),
-- with the procedures behind DataAccessLayer/UnitLibraryDL.vb.

CREATE TABLE IF NOT EXISTS Unit_Master (
  Unit_No INT AUTO_INCREMENT PRIMARY KEY,
  Unit_Name VARCHAR(50) NOT NULL,
  Order_No INT NOT NULL DEFAULT 0,
  GUID INT NOT NULL,
  Created_By VARCHAR(100) NULL,
  Created_On DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP
);

-- Master_No: the unit master row a library unit was taken from (0 when added in the library itself).
CREATE TABLE IF NOT EXISTS Unit_Lib (
  Unit_No INT AUTO_INCREMENT PRIMARY KEY,
  Unit_Name VARCHAR(50) NOT NULL,
  Lib_No INT NOT NULL,
  Master_No INT NOT NULL DEFAULT 0,
  Created_By VARCHAR(100) NULL,
  Created_On DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP
);

INSERT INTO Unit_Master (Unit_Name, GUID, Created_By)
  SELECT u.Unit_Name, 1, 'admin' FROM (SELECT 'Nos' AS Unit_Name UNION ALL SELECT 'Kg' UNION ALL SELECT 'Cum' UNION ALL SELECT 'Sqm' UNION ALL SELECT 'Rmt') u
  WHERE NOT EXISTS (SELECT 1 FROM Unit_Master m WHERE m.GUID = 1 AND m.Unit_Name = u.Unit_Name);

DELIMITER //

-- Paged lists: T0 the page's rows (Unit_No, Unit_Name), T1 the total count. p_PageIndex is the 0-based page
-- index (UnitLibrary passes its page number less one); an empty or NULL p_UnitName lists every unit.
DROP PROCEDURE IF EXISTS SP_Web_UnitLibrary_GetUnitMaster //
CREATE PROCEDURE SP_Web_UnitLibrary_GetUnitMaster(IN p_UnitName VARCHAR(50), IN p_PageIndex INT, IN p_PageSize INT, IN p_GUID INT)
BEGIN
  DECLARE v_Offset INT DEFAULT GREATEST(p_PageIndex, 0) * p_PageSize;
  SELECT Unit_No, Unit_Name FROM Unit_Master
  WHERE GUID = p_GUID AND Unit_Name LIKE CONCAT('%', IFNULL(p_UnitName, ''), '%')
  ORDER BY Unit_Name LIMIT v_Offset, p_PageSize;
  SELECT COUNT(*) AS TotalRecords FROM Unit_Master
  WHERE GUID = p_GUID AND Unit_Name LIKE CONCAT('%', IFNULL(p_UnitName, ''), '%');
END //

DROP PROCEDURE IF EXISTS SP_Web_UnitLibrary_GetUnitFormUnitLIb //
CREATE PROCEDURE SP_Web_UnitLibrary_GetUnitFormUnitLIb(IN p_UnitName VARCHAR(50), IN p_PageIndex INT, IN p_PageSize INT, IN p_LibNo INT)
BEGIN
  DECLARE v_Offset INT DEFAULT GREATEST(p_PageIndex, 0) * p_PageSize;
  SELECT Unit_No, Unit_Name FROM Unit_Lib
  WHERE Lib_No = p_LibNo AND Unit_Name LIKE CONCAT('%', IFNULL(p_UnitName, ''), '%')
  ORDER BY Unit_Name LIMIT v_Offset, p_PageSize;
  SELECT COUNT(*) AS TotalRecords FROM Unit_Lib
  WHERE Lib_No = p_LibNo AND Unit_Name LIKE CONCAT('%', IFNULL(p_UnitName, ''), '%');
END //

-- p_LibNo carries the caller's order number (UnitLibrary passes 0). Returns the new Unit_No.
DROP PROCEDURE IF EXISTS SP_Web_UnitLibrary_UnitMasterInsert //
CREATE PROCEDURE SP_Web_UnitLibrary_UnitMasterInsert(IN p_Name VARCHAR(50), IN p_LibNo INT, IN p_GUID INT, IN p_UserName VARCHAR(100))
BEGIN
  IF EXISTS (SELECT 1 FROM Unit_Master WHERE GUID = p_GUID AND Unit_Name = TRIM(p_Name)) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'Unit already exists';
  END IF;
  INSERT INTO Unit_Master (Unit_Name, Order_No, GUID, Created_By) VALUES (TRIM(p_Name), IFNULL(p_LibNo, 0), p_GUID, p_UserName);
  SELECT LAST_INSERT_ID() AS Unit_No;
END //

DROP PROCEDURE IF EXISTS SP_Web_UnitLibrary_UnitLibInsert //
CREATE PROCEDURE SP_Web_UnitLibrary_UnitLibInsert(IN p_Name VARCHAR(50), IN p_LibNo INT, IN p_MasterNo INT, IN p_UserName VARCHAR(100))
BEGIN
  IF EXISTS (SELECT 1 FROM Unit_Lib WHERE Lib_No = p_LibNo AND Unit_Name = TRIM(p_Name)) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'Unit already exists';
  END IF;
  INSERT INTO Unit_Lib (Unit_Name, Lib_No, Master_No, Created_By) VALUES (TRIM(p_Name), p_LibNo, IFNULL(p_MasterNo, 0), p_UserName);
  SELECT LAST_INSERT_ID() AS Unit_No;
END //

DROP PROCEDURE IF EXISTS SP_Web_UnitLibrary_UnitMasterUpdate //
CREATE PROCEDURE SP_Web_UnitLibrary_UnitMasterUpdate(IN p_Id INT, IN p_Name VARCHAR(50))
BEGIN
  IF EXISTS (SELECT 1 FROM Unit_Master m JOIN Unit_Master u ON u.GUID = m.GUID
             WHERE u.Unit_No = p_Id AND m.Unit_No <> p_Id AND m.Unit_Name = TRIM(p_Name)) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'Unit already exists';
  END IF;
  UPDATE Unit_Master SET Unit_Name = TRIM(p_Name) WHERE Unit_No = p_Id;
  SELECT ROW_COUNT() AS Rows_Changed;
END //

DROP PROCEDURE IF EXISTS SP_Web_UnitLibrary_UnitLibUpdate //
CREATE PROCEDURE SP_Web_UnitLibrary_UnitLibUpdate(IN p_Id INT, IN p_Name VARCHAR(50))
BEGIN
  IF EXISTS (SELECT 1 FROM Unit_Lib l JOIN Unit_Lib u ON u.Lib_No = l.Lib_No
             WHERE u.Unit_No = p_Id AND l.Unit_No <> p_Id AND l.Unit_Name = TRIM(p_Name)) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'Unit already exists';
  END IF;
  UPDATE Unit_Lib SET Unit_Name = TRIM(p_Name) WHERE Unit_No = p_Id;
  SELECT ROW_COUNT() AS Rows_Changed;
END //

DROP PROCEDURE IF EXISTS SP_Web_UnitLibrary_UnitMasterDelete //
CREATE PROCEDURE SP_Web_UnitLibrary_UnitMasterDelete(IN p_Id INT)
BEGIN
  DELETE FROM Unit_Master WHERE Unit_No = p_Id;
  SELECT ROW_COUNT() AS Rows_Deleted;
END //

DROP PROCEDURE IF EXISTS SP_Web_UnitLibrary_UnitLibDelete //
CREATE PROCEDURE SP_Web_UnitLibrary_UnitLibDelete(IN p_Id INT)
BEGIN
  DELETE FROM Unit_Lib WHERE Unit_No = p_Id;
  SELECT ROW_COUNT() AS Rows_Deleted;
END //

-- A row in any of the three sets means the master unit is in use: T0 library units taken from it, T1 library
-- units carrying its name, T2 the materials measured in it (materials take the master's units).
DROP PROCEDURE IF EXISTS SP_Web_UnitLibrary_CheckUnitMaster //
CREATE PROCEDURE SP_Web_UnitLibrary_CheckUnitMaster(IN p_UnitNo INT)
BEGIN
  SELECT Unit_No, Lib_No FROM Unit_Lib WHERE Master_No = p_UnitNo;
  SELECT l.Unit_No, l.Lib_No FROM Unit_Lib l JOIN Unit_Master m ON m.Unit_Name = l.Unit_Name WHERE m.Unit_No = p_UnitNo;
  SELECT Unit_Technical AS Unit_No, Lib_No FROM Material_Library WHERE Unit_Technical = p_UnitNo;
END //

DELIMITER ;
