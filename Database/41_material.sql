-- Material library (MaterialLibraryCopy): material categories 1-5, the library's groups and materials, brands and
-- their links (MaterialBrands, MaterialBrands_old), material quality checks (Master_Library_MaterialQualityCheck), the
-- material searches (searchpopup.ascx, search.aspx) and the library's Excel export, with the procedures behind
-- MaterialLibraryDL, MaterialBrandDL, MaterialQualityCheckDL and the SearchDL members those pages reach.
-- Tree ids: "<Lib_No>." for the library, then "<Material_No>." per level ("1.12.15."); Parent_No 0 = top level.

CREATE TABLE IF NOT EXISTS Material_Category (
  MCat_Id INT AUTO_INCREMENT PRIMARY KEY,
  MCat_Type INT NOT NULL,
  Mcat_Name VARCHAR(200) NOT NULL,
  HSN_SAC_Code VARCHAR(20) NULL,
  GUID INT NOT NULL
);

-- Lib_childpresent 1 = group, 0 = material; flags "1"/"0" ("" for a group).
CREATE TABLE IF NOT EXISTS Material_Library (
  Material_No INT AUTO_INCREMENT PRIMARY KEY,
  Lib_No INT NOT NULL,
  Material_Name VARCHAR(200) NOT NULL,
  Parent_No INT NOT NULL DEFAULT 0,
  Lib_childpresent INT NOT NULL DEFAULT 0,
  Tree_Id VARCHAR(500) NOT NULL DEFAULT '',
  Unit_Technical INT NULL,
  Price_Basic DECIMAL(18,2) NOT NULL DEFAULT 0,
  Tax_Scheme_Id INT NULL,
  Tax_Amt DECIMAL(18,2) NOT NULL DEFAULT 0,
  Price DECIMAL(18,2) NOT NULL DEFAULT 0,
  Transport_Charges DECIMAL(18,2) NOT NULL DEFAULT 0,
  Small_Ord_Qty DECIMAL(18,2) NOT NULL DEFAULT 0,
  Pay_Period INT NOT NULL DEFAULT 0,
  MCat1_Id INT NULL, MCat2_Id INT NULL, MCat3_Id INT NULL, MCat4_Id INT NULL, MCat5_Id INT NULL,
  Master_No INT NOT NULL DEFAULT 0,
  Material_Life INT NOT NULL DEFAULT 0,
  Lot_Control VARCHAR(1) NOT NULL DEFAULT '',
  Competitive_Bids INT NOT NULL DEFAULT 0,
  Reconciliation_Freq INT NOT NULL DEFAULT 0,
  QA_Cert_Required VARCHAR(1) NOT NULL DEFAULT '',
  Inspection_Required VARCHAR(1) NOT NULL DEFAULT '',
  QA_Procedures INT NOT NULL DEFAULT 0,
  Is_Hazardous VARCHAR(1) NOT NULL DEFAULT '',
  Created_By VARCHAR(100) NULL,
  Created_On DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,
  KEY (Lib_No, Parent_No)
);

CREATE TABLE IF NOT EXISTS Brand_Master (
  Brand_Id INT AUTO_INCREMENT PRIMARY KEY,
  Brand VARCHAR(200) NOT NULL,
  GUID INT NOT NULL,
  Created_By VARCHAR(100) NULL
);

CREATE TABLE IF NOT EXISTS Material_Brand (
  Mat_Tree_Id VARCHAR(500) NOT NULL,
  Brand_Id INT NOT NULL,
  PRIMARY KEY (Mat_Tree_Id, Brand_Id)
);

-- Status 1 = in use, 0 = deleted.
CREATE TABLE IF NOT EXISTS Material_Quality_Check (
  Test_Id INT AUTO_INCREMENT PRIMARY KEY,
  Test_Name VARCHAR(200) NOT NULL,
  Test_Desc VARCHAR(1000) NULL,
  Good_Min VARCHAR(50) NULL, Good_Max VARCHAR(50) NULL,
  Moderate_Min VARCHAR(50) NULL, Moderate_Max VARCHAR(50) NULL,
  Lib_No INT NOT NULL,
  Material_No INT NOT NULL,
  Unit_No INT NULL,
  Status INT NOT NULL DEFAULT 1,
  Created_By VARCHAR(100) NULL,
  Comp_Name VARCHAR(100) NULL
);

INSERT IGNORE INTO Material_Category (MCat_Id, MCat_Type, Mcat_Name, GUID) VALUES
  (1, 1, 'Cement', 1), (2, 1, 'Steel', 1), (3, 1, 'Aggregate', 1), (4, 2, 'Structural', 1), (5, 2, 'Finishing', 1);

DELIMITER //

-- T0-T4 categories 1-5, T5 units, T6 tax schemes of the organisation.
DROP PROCEDURE IF EXISTS SP_Web_MaterialLibrary_GetMaterialMasterData //
CREATE PROCEDURE SP_Web_MaterialLibrary_GetMaterialMasterData(IN p_LibraryNo INT, IN p_GUID INT)
BEGIN
  SELECT MCat_Id, Mcat_Name FROM Material_Category WHERE GUID = p_GUID AND MCat_Type = 1 ORDER BY Mcat_Name;
  SELECT MCat_Id, Mcat_Name FROM Material_Category WHERE GUID = p_GUID AND MCat_Type = 2 ORDER BY Mcat_Name;
  SELECT MCat_Id, Mcat_Name FROM Material_Category WHERE GUID = p_GUID AND MCat_Type = 3 ORDER BY Mcat_Name;
  SELECT MCat_Id, Mcat_Name FROM Material_Category WHERE GUID = p_GUID AND MCat_Type = 4 ORDER BY Mcat_Name;
  SELECT MCat_Id, Mcat_Name FROM Material_Category WHERE GUID = p_GUID AND MCat_Type = 5 ORDER BY Mcat_Name;
  SELECT Unit_No, Unit_Name FROM Unit_Master WHERE GUID = p_GUID ORDER BY Unit_Name;
  SELECT Tax_Scheme_Id, Tax_Scheme_Name FROM Tax_Scheme WHERE GUID = p_GUID ORDER BY Tax_Scheme_Id;
END //

DROP PROCEDURE IF EXISTS SP_Web_MaterialLibrary_GetMaterialListLibraryWise //
CREATE PROCEDURE SP_Web_MaterialLibrary_GetMaterialListLibraryWise(IN p_LibraryNo INT, IN p_TypeNo INT)
BEGIN
  SELECT m.Material_Name, m.Material_No AS Material_no, m.Lib_childpresent, IFNULL(u.Unit_Name, '') AS Unit_name, m.Tree_Id
  FROM Material_Library m LEFT JOIN Unit_Master u ON u.Unit_No = m.Unit_Technical
  WHERE m.Lib_No = p_LibraryNo AND m.Parent_No = IFNULL(p_TypeNo, 0)
  ORDER BY m.Lib_childpresent DESC, m.Material_Name;
END //

DROP PROCEDURE IF EXISTS SP_Web_MaterialLibrary_GetMaterialLibraryDetails //
CREATE PROCEDURE SP_Web_MaterialLibrary_GetMaterialLibraryDetails(IN p_MaterialNo INT)
BEGIN
  SELECT Material_Name, Unit_Technical, Price_Basic, Transport_Charges, Pay_Period AS pay_period,
    MCat1_Id, MCat2_Id, MCat3_Id, MCat4_Id, MCat5_Id, Material_Life AS Material_life, Small_Ord_Qty AS small_Ord_Qty,
    Lot_Control AS Lot_control, Competitive_Bids AS Competitive_bids, Reconciliation_Freq AS Reconciliation_freq,
    QA_Cert_Required AS QA_cert_required, Inspection_Required AS Inspection_required, QA_Procedures AS QA_procedures,
    Is_Hazardous AS Is_hazardous, Tax_Scheme_Id, Tax_Amt, Price AS price, Tree_Id
  FROM Material_Library WHERE Material_No = p_MaterialNo;
END //

-- Any row: the name is taken in the library by another node than p_MaterialNo.
DROP PROCEDURE IF EXISTS SP_Web_MaterialLibrary_CheckMaterialAlreadyExists //
CREATE PROCEDURE SP_Web_MaterialLibrary_CheckMaterialAlreadyExists(IN p_MaterialName VARCHAR(200), IN p_MaterialNo INT, IN p_GUID INT, IN p_LibraryNo INT)
BEGIN
  SELECT Material_No FROM Material_Library
  WHERE Lib_No = p_LibraryNo AND Material_Name = TRIM(p_MaterialName) AND Material_No <> IFNULL(p_MaterialNo, 0);
END //

DROP PROCEDURE IF EXISTS SP_Web_MaterialLibrary_MaterialLibraryInsert //
CREATE PROCEDURE SP_Web_MaterialLibrary_MaterialLibraryInsert(IN p_LibraryNo INT, IN p_MaterialNo INT, IN p_MaterialName VARCHAR(200),
  IN p_TypeNo INT, IN p_LibChildPresent INT, IN p_UnitTechnical INT, IN p_Price DECIMAL(18,2), IN p_TransportCharges DECIMAL(18,2),
  IN p_SmallOrdQty DECIMAL(18,2), IN p_PayPeriod INT, IN p_MCat1Id INT, IN p_MCat2Id INT, IN p_MCat3Id INT, IN p_MCat4Id INT,
  IN p_MCat5Id INT, IN p_MasterNo INT, IN p_Mode INT, IN p_MaterialLife INT, IN p_LotControl VARCHAR(1), IN p_CompetitiveBids INT,
  IN p_ReconciliationFreq INT, IN p_QACertRequired VARCHAR(1), IN p_InspectionRequired VARCHAR(1), IN p_QAProcedures INT,
  IN p_IsHazardous VARCHAR(1), IN p_TreeId VARCHAR(500), IN p_PriceBasic DECIMAL(18,2), IN p_TaxSchemeId INT, IN p_TaxAmt DECIMAL(18,2),
  IN p_UserName VARCHAR(100))
BEGIN
  DECLARE v_No INT;
  DECLARE v_ParentTree VARCHAR(500);
  SELECT Tree_Id INTO v_ParentTree FROM Material_Library WHERE Material_No = p_TypeNo AND Lib_No = p_LibraryNo;
  INSERT INTO Material_Library (Lib_No, Material_Name, Parent_No, Lib_childpresent, Unit_Technical, Price_Basic, Tax_Scheme_Id, Tax_Amt,
    Price, Transport_Charges, Small_Ord_Qty, Pay_Period, MCat1_Id, MCat2_Id, MCat3_Id, MCat4_Id, MCat5_Id, Master_No, Material_Life,
    Lot_Control, Competitive_Bids, Reconciliation_Freq, QA_Cert_Required, Inspection_Required, QA_Procedures, Is_Hazardous, Created_By)
  VALUES (p_LibraryNo, TRIM(p_MaterialName), IF(v_ParentTree IS NULL, 0, p_TypeNo), p_LibChildPresent, NULLIF(p_UnitTechnical, 0),
    IFNULL(p_PriceBasic, 0), NULLIF(p_TaxSchemeId, 0), IFNULL(p_TaxAmt, 0), IFNULL(p_Price, 0), IFNULL(p_TransportCharges, 0),
    IFNULL(p_SmallOrdQty, 0), IFNULL(p_PayPeriod, 0), NULLIF(p_MCat1Id, 0), NULLIF(p_MCat2Id, 0), NULLIF(p_MCat3Id, 0),
    NULLIF(p_MCat4Id, 0), NULLIF(p_MCat5Id, 0), IFNULL(p_MasterNo, 0), IFNULL(p_MaterialLife, 0), IFNULL(p_LotControl, ''),
    IFNULL(p_CompetitiveBids, 0), IFNULL(p_ReconciliationFreq, 0), IFNULL(p_QACertRequired, ''), IFNULL(p_InspectionRequired, ''),
    IFNULL(p_QAProcedures, 0), IFNULL(p_IsHazardous, ''), p_UserName);
  SET v_No = LAST_INSERT_ID();
  UPDATE Material_Library SET Tree_Id = CONCAT(IFNULL(v_ParentTree, CONCAT(p_LibraryNo, '.')), v_No, '.') WHERE Material_No = v_No;
  SELECT Material_No, Tree_Id FROM Material_Library WHERE Material_No = v_No;
END //

-- The node keeps its place in the tree; a group keeps its group fields.
DROP PROCEDURE IF EXISTS SP_Web_MaterialLibrary_MaterialLibraryUpdate //
CREATE PROCEDURE SP_Web_MaterialLibrary_MaterialLibraryUpdate(IN p_LibraryNo INT, IN p_MaterialNo INT, IN p_MaterialName VARCHAR(200),
  IN p_TypeNo INT, IN p_LibChildPresent INT, IN p_UnitTechnical INT, IN p_Price DECIMAL(18,2), IN p_TransportCharges DECIMAL(18,2),
  IN p_SmallOrdQty DECIMAL(18,2), IN p_PayPeriod INT, IN p_MCat1Id INT, IN p_MCat2Id INT, IN p_MCat3Id INT, IN p_MCat4Id INT,
  IN p_MCat5Id INT, IN p_MasterNo INT, IN p_Mode INT, IN p_MaterialLife INT, IN p_LotControl VARCHAR(1), IN p_CompetitiveBids INT,
  IN p_ReconciliationFreq INT, IN p_QACertRequired VARCHAR(1), IN p_InspectionRequired VARCHAR(1), IN p_QAProcedures INT,
  IN p_IsHazardous VARCHAR(1), IN p_TreeId VARCHAR(500), IN p_PriceBasic DECIMAL(18,2), IN p_TaxSchemeId INT, IN p_TaxAmt DECIMAL(18,2),
  IN p_UserName VARCHAR(100))
BEGIN
  UPDATE Material_Library SET Material_Name = TRIM(p_MaterialName) WHERE Material_No = p_MaterialNo;
  UPDATE Material_Library SET Unit_Technical = NULLIF(p_UnitTechnical, 0), Price_Basic = IFNULL(p_PriceBasic, 0),
    Tax_Scheme_Id = NULLIF(p_TaxSchemeId, 0), Tax_Amt = IFNULL(p_TaxAmt, 0), Price = IFNULL(p_Price, 0),
    Transport_Charges = IFNULL(p_TransportCharges, 0), Small_Ord_Qty = IFNULL(p_SmallOrdQty, 0), Pay_Period = IFNULL(p_PayPeriod, 0),
    MCat1_Id = NULLIF(p_MCat1Id, 0), MCat2_Id = NULLIF(p_MCat2Id, 0), MCat3_Id = NULLIF(p_MCat3Id, 0), MCat4_Id = NULLIF(p_MCat4Id, 0),
    MCat5_Id = NULLIF(p_MCat5Id, 0), Material_Life = IFNULL(p_MaterialLife, 0), Lot_Control = IFNULL(p_LotControl, ''),
    Competitive_Bids = IFNULL(p_CompetitiveBids, 0), Reconciliation_Freq = IFNULL(p_ReconciliationFreq, 0),
    QA_Cert_Required = IFNULL(p_QACertRequired, ''), Inspection_Required = IFNULL(p_InspectionRequired, ''),
    QA_Procedures = IFNULL(p_QAProcedures, 0), Is_Hazardous = IFNULL(p_IsHazardous, '')
  WHERE Material_No = p_MaterialNo AND Lib_childpresent = 0;
  SELECT COUNT(*) AS Rows_Changed FROM Material_Library WHERE Material_No = p_MaterialNo;
END //

DROP PROCEDURE IF EXISTS SP_Web_MaterialLibrary_MaterialLibraryDelete //
CREATE PROCEDURE SP_Web_MaterialLibrary_MaterialLibraryDelete(IN p_MaterialNo INT)
BEGIN
  IF EXISTS (SELECT 1 FROM Material_Library WHERE Parent_No = p_MaterialNo) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'There are materials or groups defined below this group. Cannot delete.';
  END IF;
  DELETE FROM Material_Library WHERE Material_No = p_MaterialNo;
  SELECT ROW_COUNT() AS Rows_Deleted;
END //

-- Moves the node of tree id p_SourceTreeId (and all below it) under group p_DestinationNo (0 = top level).
DROP PROCEDURE IF EXISTS SP_Web_MaterialLibrary_CutPasteTreeNode //
CREATE PROCEDURE SP_Web_MaterialLibrary_CutPasteTreeNode(IN p_DestinationNo INT, IN p_SourceTreeId VARCHAR(500), IN p_ToLibraryNo INT)
BEGIN
  DECLARE v_No INT;
  DECLARE v_DestTree VARCHAR(500);
  DECLARE v_NewTree VARCHAR(500);
  SELECT Material_No INTO v_No FROM Material_Library WHERE Tree_Id = p_SourceTreeId AND Lib_No = p_ToLibraryNo;
  IF IFNULL(p_DestinationNo, 0) = 0 THEN
    SET v_DestTree = CONCAT(p_ToLibraryNo, '.');
  ELSE
    SELECT Tree_Id INTO v_DestTree FROM Material_Library WHERE Material_No = p_DestinationNo AND Lib_No = p_ToLibraryNo AND Lib_childpresent = 1;
  END IF;
  IF v_No IS NULL OR v_DestTree IS NULL OR v_DestTree LIKE CONCAT(p_SourceTreeId, '%') THEN
    SELECT 0 AS Moved;
  ELSE
    SET v_NewTree = CONCAT(v_DestTree, v_No, '.');
    UPDATE Material_Brand SET Mat_Tree_Id = CONCAT(v_NewTree, SUBSTRING(Mat_Tree_Id, CHAR_LENGTH(p_SourceTreeId) + 1))
    WHERE Mat_Tree_Id LIKE CONCAT(p_SourceTreeId, '%');
    UPDATE Material_Library SET Tree_Id = CONCAT(v_NewTree, SUBSTRING(Tree_Id, CHAR_LENGTH(p_SourceTreeId) + 1))
    WHERE Lib_No = p_ToLibraryNo AND Tree_Id LIKE CONCAT(p_SourceTreeId, '%');
    UPDATE Material_Library SET Parent_No = IFNULL(p_DestinationNo, 0) WHERE Material_No = v_No;
    SELECT 1 AS Moved;
  END IF;
END //

-- Excel export (MaterialLibraryCopy btnexcel): T0 page info, T1 heading rows, T2 data (page p_PageNo of 5000 rows), T3
-- columns; p_TreeId "<lib>." = whole library.
DROP PROCEDURE IF EXISTS SP_ENGG_ExpRpt_MatLib //
CREATE PROCEDURE SP_ENGG_ExpRpt_MatLib(IN p_LibNo INT, IN p_TreeId VARCHAR(500), IN p_PageNo INT)
BEGIN
  DECLARE v_Offset INT DEFAULT (GREATEST(IFNULL(p_PageNo, 1), 1) - 1) * 5000;
  SELECT GREATEST(CEILING(COUNT(*) / 5000), 1) AS Total_Pages, 'MaterialLibrary' AS ReportFileName, '' AS LogoFilePath
  FROM Material_Library WHERE Lib_No = p_LibNo AND Tree_Id LIKE CONCAT(p_TreeId, '%');
  SELECT CONCAT('Material Library : ', Lib_Name) AS Heading FROM Library_Master WHERE Lib_No = p_LibNo;
  SELECT m.Tree_Id, m.Material_Name, IF(m.Lib_childpresent = 1, 'Group', 'Material') AS Node_Type, IFNULL(u.Unit_Name, '') AS Unit,
    m.Price_Basic, m.Tax_Amt, m.Price
  FROM Material_Library m LEFT JOIN Unit_Master u ON u.Unit_No = m.Unit_Technical
  WHERE m.Lib_No = p_LibNo AND m.Tree_Id LIKE CONCAT(p_TreeId, '%') ORDER BY m.Tree_Id LIMIT v_Offset, 5000;
  SELECT 'Tree_Id' AS Column_Name, 1 AS SeqNo, 'Text' AS Datatype, '' AS DataFormat, 15 AS Colwidth
  UNION ALL SELECT 'Material_Name', 2, 'Text', '', 40
  UNION ALL SELECT 'Node_Type', 3, 'Text', '', 12
  UNION ALL SELECT 'Unit', 4, 'Text', '', 10
  UNION ALL SELECT 'Price_Basic', 5, 'Money', '', 14
  UNION ALL SELECT 'Tax_Amt', 6, 'Money', '', 14
  UNION ALL SELECT 'Price', 7, 'Money', '', 14;
END //

-- Brands. p_Status: 0 all, 1 linked to the material, 2 not linked; Material_No "0" = not linked.
DROP PROCEDURE IF EXISTS SP_Web_MaterialBrand_GetBrandList //
CREATE PROCEDURE SP_Web_MaterialBrand_GetBrandList(IN p_MaterialNo INT, IN p_Status INT, IN p_BrandName VARCHAR(200), IN p_GUID INT)
BEGIN
  SELECT b.Brand_Id, b.Brand, CAST(IF(l.Brand_Id IS NULL, 0, p_MaterialNo) AS CHAR) AS Material_No
  FROM Brand_Master b
  LEFT JOIN Material_Library m ON m.Material_No = p_MaterialNo
  LEFT JOIN Material_Brand l ON l.Brand_Id = b.Brand_Id AND l.Mat_Tree_Id = m.Tree_Id
  WHERE b.GUID = p_GUID AND b.Brand LIKE CONCAT('%', IFNULL(p_BrandName, ''), '%')
    AND (IFNULL(p_Status, 0) = 0 OR (p_Status = 1 AND l.Brand_Id IS NOT NULL) OR (p_Status = 2 AND l.Brand_Id IS NULL))
  ORDER BY b.Brand;
END //

DROP PROCEDURE IF EXISTS SP_Web_MaterialBrand_GetMaterialBrand //
CREATE PROCEDURE SP_Web_MaterialBrand_GetMaterialBrand()
BEGIN
  SELECT Brand, Brand_Id FROM Brand_Master ORDER BY Brand;
END //

DROP PROCEDURE IF EXISTS SP_Web_MaterialBrand_GetMaterialBrandforMaterial //
CREATE PROCEDURE SP_Web_MaterialBrand_GetMaterialBrandforMaterial(IN p_MaterialNo INT)
BEGIN
  SELECT l.Brand_Id AS Brand FROM Material_Brand l JOIN Material_Library m ON m.Tree_Id = l.Mat_Tree_Id WHERE m.Material_No = p_MaterialNo;
END //

DROP PROCEDURE IF EXISTS SP_Web_MaterialBrand_MaterialBrandInsert //
CREATE PROCEDURE SP_Web_MaterialBrand_MaterialBrandInsert(IN p_MatTreeId VARCHAR(500), IN p_BrandId INT)
BEGIN
  INSERT IGNORE INTO Material_Brand (Mat_Tree_Id, Brand_Id) VALUES (TRIM(p_MatTreeId), p_BrandId);
  SELECT ROW_COUNT() AS Rows_Added;
END //

DROP PROCEDURE IF EXISTS SP_Web_MaterialBrand_MaterialBrandDelete //
CREATE PROCEDURE SP_Web_MaterialBrand_MaterialBrandDelete(IN p_MatTreeId VARCHAR(500), IN p_BrandId INT)
BEGIN
  DELETE FROM Material_Brand WHERE Mat_Tree_Id = TRIM(p_MatTreeId) AND Brand_Id = p_BrandId;
  SELECT ROW_COUNT() AS Rows_Deleted;
END //

DROP PROCEDURE IF EXISTS SP_Web_MaterialBrand_BrandInsertUpdate //
CREATE PROCEDURE SP_Web_MaterialBrand_BrandInsertUpdate(IN p_Id INT, IN p_Brand VARCHAR(200), IN p_GUID INT, IN p_UserName VARCHAR(100))
BEGIN
  IF TRIM(IFNULL(p_Brand, '')) = '' THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'Please enter brand name';
  END IF;
  IF EXISTS (SELECT 1 FROM Brand_Master WHERE GUID = p_GUID AND Brand = TRIM(p_Brand) AND Brand_Id <> IFNULL(p_Id, 0)) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'Brand already exists';
  END IF;
  IF IFNULL(p_Id, 0) = 0 THEN
    INSERT INTO Brand_Master (Brand, GUID, Created_By) VALUES (TRIM(p_Brand), p_GUID, p_UserName);
    SELECT LAST_INSERT_ID() AS Brand_Id;
  ELSE
    UPDATE Brand_Master SET Brand = TRIM(p_Brand) WHERE Brand_Id = p_Id AND GUID = p_GUID;
    SELECT p_Id AS Brand_Id;
  END IF;
END //

-- Quality checks of a material: col 0 the count, then the grid's fields.
DROP PROCEDURE IF EXISTS SP_Web_MaterialQualityCheck_GetMaterialQualityCheck //
CREATE PROCEDURE SP_Web_MaterialQualityCheck_GetMaterialQualityCheck(IN p_LibNo INT, IN p_MaterialNo INT)
BEGIN
  SELECT (SELECT COUNT(*) FROM Material_Quality_Check WHERE Lib_No = p_LibNo AND Material_No = p_MaterialNo AND Status = 1) AS Total_Records,
    Test_Id, Test_Name, Test_Desc, Unit_No, Good_Max, Good_Min, Moderate_Max, Moderate_Min, CAST(Status AS CHAR) AS Status
  FROM Material_Quality_Check WHERE Lib_No = p_LibNo AND Material_No = p_MaterialNo AND Status = 1 ORDER BY Test_Name;
END //

DROP PROCEDURE IF EXISTS SP_Web_MaterialQualityCheck_GetMaterialQualityCheck_Deleted //
CREATE PROCEDURE SP_Web_MaterialQualityCheck_GetMaterialQualityCheck_Deleted(IN p_LibNo INT, IN p_MaterialNo INT)
BEGIN
  SELECT (SELECT COUNT(*) FROM Material_Quality_Check WHERE Lib_No = p_LibNo AND Material_No = p_MaterialNo AND Status = 0) AS Total_Records,
    Test_Id, Test_Name, Test_Desc, Unit_No, Good_Max, Good_Min, Moderate_Max, Moderate_Min, CAST(Status AS CHAR) AS Status
  FROM Material_Quality_Check WHERE Lib_No = p_LibNo AND Material_No = p_MaterialNo AND Status = 0 ORDER BY Test_Name;
END //

DROP PROCEDURE IF EXISTS SP_Web_MaterialQualityCheck_GetMaterialQualSelected //
CREATE PROCEDURE SP_Web_MaterialQualityCheck_GetMaterialQualSelected(IN p_LibNo INT, IN p_MaterialNo INT, IN p_TestId INT)
BEGIN
  SELECT Test_Name, Test_Desc AS test_DESC, Good_Max AS Good_max, Good_Min AS Good_min, Moderate_Max, Moderate_Min, Status, Unit_No
  FROM Material_Quality_Check WHERE Test_Id = p_TestId AND Lib_No = p_LibNo AND Material_No = p_MaterialNo;
END //

-- Any row: another live test of the organisation's libraries has the name.
DROP PROCEDURE IF EXISTS SP_Web_MaterialQualityCheck_CheckMaterialTestNameAvailable //
CREATE PROCEDURE SP_Web_MaterialQualityCheck_CheckMaterialTestNameAvailable(IN p_TestName VARCHAR(200), IN p_TestId INT, IN p_GUID INT)
BEGIN
  SELECT q.Test_Id FROM Material_Quality_Check q JOIN Library_Master l ON l.Lib_No = q.Lib_No
  WHERE l.GUID = p_GUID AND q.Status = 1 AND q.Test_Name = TRIM(p_TestName) AND q.Test_Id <> IFNULL(p_TestId, 0);
END //

-- Test_Id 0 + Status 1 inserts, an id + Status 1 updates, Status 0 marks the test deleted.
DROP PROCEDURE IF EXISTS SP_Web_MaterialQualityCheck_MaterialLibChkDelete //
CREATE PROCEDURE SP_Web_MaterialQualityCheck_MaterialLibChkDelete(IN p_Test_Id INT, IN p_Test_Name VARCHAR(200), IN p_Test_Desc VARCHAR(1000),
  IN p_Good_Min VARCHAR(50), IN p_Good_Max VARCHAR(50), IN p_Moderate_Min VARCHAR(50), IN p_Moderate_Max VARCHAR(50), IN p_Lib_No INT,
  IN p_Material_No INT, IN p_Unit_No INT, IN p_Status INT, IN p_User_Name VARCHAR(100), IN p_Comp_Name VARCHAR(100))
BEGIN
  IF p_Status = 0 THEN
    UPDATE Material_Quality_Check SET Status = 0 WHERE Test_Id = p_Test_Id;
  ELSEIF IFNULL(p_Test_Id, 0) = 0 THEN
    INSERT INTO Material_Quality_Check (Test_Name, Test_Desc, Good_Min, Good_Max, Moderate_Min, Moderate_Max, Lib_No, Material_No, Unit_No,
      Status, Created_By, Comp_Name)
    VALUES (TRIM(p_Test_Name), p_Test_Desc, p_Good_Min, p_Good_Max, p_Moderate_Min, p_Moderate_Max, p_Lib_No, p_Material_No,
      NULLIF(p_Unit_No, 0), 1, p_User_Name, p_Comp_Name);
  ELSE
    UPDATE Material_Quality_Check SET Test_Name = TRIM(p_Test_Name), Test_Desc = p_Test_Desc, Good_Min = p_Good_Min, Good_Max = p_Good_Max,
      Moderate_Min = p_Moderate_Min, Moderate_Max = p_Moderate_Max, Unit_No = NULLIF(p_Unit_No, 0), Status = 1
    WHERE Test_Id = p_Test_Id;
  END IF;
  SELECT ROW_COUNT() AS Rows_Changed;
END //

-- Search pop-up (searchpopup.ascx): materials of the library whose name holds the text (Id, Name), and a material's
-- tree id.
DROP PROCEDURE IF EXISTS SP_Web_Search_GetMaterialListUC //
CREATE PROCEDURE SP_Web_Search_GetMaterialListUC(IN p_MaterialName VARCHAR(200), IN p_LibNo INT)
BEGIN
  SELECT Material_No AS Id, Material_Name AS Name FROM Material_Library
  WHERE Lib_No = p_LibNo AND Lib_childpresent = 0 AND Material_Name LIKE CONCAT('%', IFNULL(p_MaterialName, ''), '%')
  ORDER BY Material_Name;
END //

DROP PROCEDURE IF EXISTS SP_Web_Search_GetMaterialTreeIDUC //
CREATE PROCEDURE SP_Web_Search_GetMaterialTreeIDUC(IN p_MaterialNo INT)
BEGIN
  SELECT Tree_Id FROM Material_Library WHERE Material_No = p_MaterialNo;
END //

-- search.aspx, paged by 0-based p_PageIndex: T0 Id, Name; T1 the total. PageType 1 material master (every
-- library's materials), 2 material library.
DROP PROCEDURE IF EXISTS SP_Web_Search_GetMaterialMasterSearchPaging //
CREATE PROCEDURE SP_Web_Search_GetMaterialMasterSearchPaging(IN p_Name VARCHAR(200), IN p_PageIndex INT, IN p_PageSize INT)
BEGIN
  DECLARE v_Offset INT DEFAULT GREATEST(IFNULL(p_PageIndex, 0), 0) * p_PageSize;
  SELECT Material_No AS Id, Material_Name AS Name FROM Material_Library
  WHERE Lib_childpresent = 0 AND Material_Name LIKE CONCAT('%', IFNULL(p_Name, ''), '%') ORDER BY Material_Name LIMIT v_Offset, p_PageSize;
  SELECT COUNT(*) AS TotalRecords FROM Material_Library WHERE Lib_childpresent = 0 AND Material_Name LIKE CONCAT('%', IFNULL(p_Name, ''), '%');
END //

DROP PROCEDURE IF EXISTS SP_Web_Search_GetMaterialLibrarySearchPaging //
CREATE PROCEDURE SP_Web_Search_GetMaterialLibrarySearchPaging(IN p_Name VARCHAR(200), IN p_LibNo INT, IN p_PageIndex INT, IN p_PageSize INT)
BEGIN
  DECLARE v_Offset INT DEFAULT GREATEST(IFNULL(p_PageIndex, 0), 0) * p_PageSize;
  SELECT Material_No AS Id, Material_Name AS Name FROM Material_Library
  WHERE Lib_No = p_LibNo AND Lib_childpresent = 0 AND Material_Name LIKE CONCAT('%', IFNULL(p_Name, ''), '%')
  ORDER BY Material_Name LIMIT v_Offset, p_PageSize;
  SELECT COUNT(*) AS TotalRecords FROM Material_Library
  WHERE Lib_No = p_LibNo AND Lib_childpresent = 0 AND Material_Name LIKE CONCAT('%', IFNULL(p_Name, ''), '%');
END //

-- LibraryManager's copy (40_library.sql): the groups and materials of library p_FromLibNo, with their brand links, as
-- new nodes of library p_ToLibNo, parents before children.
DROP PROCEDURE IF EXISTS SP_Web_LibraryManager_CopyLibrary_Material //
CREATE PROCEDURE SP_Web_LibraryManager_CopyLibrary_Material(IN p_FromLibNo INT, IN p_ToLibNo INT)
BEGIN
  DECLARE v_Done INT DEFAULT 0;
  DECLARE v_OldNo, v_ParentNo, v_NewParent, v_NewNo INT;
  DECLARE v_OldTree, v_NewTree VARCHAR(500);
  DECLARE curItems CURSOR FOR SELECT Material_No, Parent_No, Tree_Id FROM Material_Library WHERE Lib_No = p_FromLibNo
    ORDER BY CHAR_LENGTH(Tree_Id) - CHAR_LENGTH(REPLACE(Tree_Id, '.', '')), Material_No;
  DECLARE CONTINUE HANDLER FOR NOT FOUND SET v_Done = 1;
  DROP TEMPORARY TABLE IF EXISTS tmp_MaterialCopy;
  CREATE TEMPORARY TABLE tmp_MaterialCopy (Old_No INT PRIMARY KEY, New_No INT, Old_Tree VARCHAR(500), New_Tree VARCHAR(500));
  OPEN curItems;
  copy_items: LOOP
    FETCH curItems INTO v_OldNo, v_ParentNo, v_OldTree;
    IF v_Done = 1 THEN LEAVE copy_items; END IF;
    SET v_NewParent = (SELECT New_No FROM tmp_MaterialCopy WHERE Old_No = v_ParentNo);
    INSERT INTO Material_Library (Lib_No, Material_Name, Parent_No, Lib_childpresent, Unit_Technical, Price_Basic, Tax_Scheme_Id, Tax_Amt,
      Price, Transport_Charges, Small_Ord_Qty, Pay_Period, MCat1_Id, MCat2_Id, MCat3_Id, MCat4_Id, MCat5_Id, Master_No, Material_Life,
      Lot_Control, Competitive_Bids, Reconciliation_Freq, QA_Cert_Required, Inspection_Required, QA_Procedures, Is_Hazardous, Created_By)
    SELECT p_ToLibNo, Material_Name, IFNULL(v_NewParent, 0), Lib_childpresent, Unit_Technical, Price_Basic, Tax_Scheme_Id, Tax_Amt,
      Price, Transport_Charges, Small_Ord_Qty, Pay_Period, MCat1_Id, MCat2_Id, MCat3_Id, MCat4_Id, MCat5_Id, Master_No, Material_Life,
      Lot_Control, Competitive_Bids, Reconciliation_Freq, QA_Cert_Required, Inspection_Required, QA_Procedures, Is_Hazardous, Created_By
    FROM Material_Library WHERE Material_No = v_OldNo;
    SET v_NewNo = LAST_INSERT_ID();
    SET v_NewTree = CONCAT(IFNULL((SELECT New_Tree FROM tmp_MaterialCopy WHERE Old_No = v_ParentNo), CONCAT(p_ToLibNo, '.')), v_NewNo, '.');
    UPDATE Material_Library SET Tree_Id = v_NewTree WHERE Material_No = v_NewNo;
    INSERT INTO tmp_MaterialCopy (Old_No, New_No, Old_Tree, New_Tree) VALUES (v_OldNo, v_NewNo, v_OldTree, v_NewTree);
  END LOOP;
  CLOSE curItems;
  INSERT IGNORE INTO Material_Brand (Mat_Tree_Id, Brand_Id)
    SELECT t.New_Tree, b.Brand_Id FROM Material_Brand b JOIN tmp_MaterialCopy t ON t.Old_Tree = b.Mat_Tree_Id;
  DROP TEMPORARY TABLE tmp_MaterialCopy;
END //

DELIMITER ;
