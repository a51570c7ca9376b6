-- The database of the program: every table, view, procedure and function the code names, with the
-- settings rows the jobs need. Run on a fresh server: mysql -uroot -h127.0.0.1 < src/lab_ame.sql
DROP DATABASE IF EXISTS lab_ame;
CREATE DATABASE lab_ame CHARACTER SET utf8mb4;
USE lab_ame;

-- == base: settings, messages, users and permissions ==
CREATE TABLE ame_sys_config (var_id VARCHAR(50) PRIMARY KEY, var_name VARCHAR(255));
INSERT INTO ame_sys_config VALUES ('IMG_PATH', '/tmp/lab_ame_img'), ('CLASS', 'FALSE'), ('STOCK_NEGATIVE', 'FALSE'),
  ('HOME_CUR', 'USD'), ('DEC_AMT', '2'), ('DEC_QTY', '2'), ('DEC_PRICE', '2'), ('DEC_COST', '2'), ('DEC_RATE', '6');

CREATE TABLE ame_sys_msg (var_keyword VARCHAR(50) PRIMARY KEY, var_msg VARCHAR(500));
INSERT INTO ame_sys_msg VALUES
  ('INF_INS', 'The param1 param2 has been saved.'),
  ('INF_DEL', 'The param1 param2 has been deleted.'),
  ('INF_UPD', 'The param1 param2 has been updated.'),
  ('INF_POS', 'The transaction has been posted.'),
  ('INF_SUC', 'param1 completed successfully.'),
  ('QUE_DEL', 'Do you want to delete the param1 param2?'),
  ('QUE_POS', 'Do you want to post the selected transaction?'),
  ('QUE_POS_REV', 'Do you want to repost the selected transaction?'),
  ('QUE_POS_DEL', 'Do you want to delete the posted transaction?'),
  ('ERR_EXC', 'An error occurred: param1'),
  ('WAR_EXIST', 'param1 already exists.'),
  ('WAR_INVALID', 'Invalid param1.'),
  ('WAR_NOT_FOU', 'No matching record was found.'),
  ('WAR_PMT', 'The payment is more than the amount due.'),
  ('WAR_PMT_APP', 'The payment has been applied to another transaction.'),
  ('WAR_PMT_DATE', 'The payment date is before the transaction date.'),
  ('WAR_BLANK', 'param1 cannot be blank.'),
  ('WAR_BLANK_CODE', 'The code cannot be blank.'),
  ('WAR_BLANK_DESC', 'The description cannot be blank.'),
  ('WAR_INUSE', 'This record is in use and cannot be changed.'),
  ('WAR_PER', 'You don''t have permission to param1 this transaction.'),
  ('WAR_LOCK_PERIOD', 'The param1 param2 cannot be changed: the period of param3 is locked.'),
  ('STATUS', 'The status of this transaction does not allow this action.'),
  ('ZERO_AMT', 'The amount cannot be zero.'),
  ('WAR_BLANK_OPT', 'The field param1 is required.');

CREATE TABLE ame_mt_emp (var_id VARCHAR(50) PRIMARY KEY, var_name VARCHAR(255), tin_rep TINYINT DEFAULT 0, tin_inactive TINYINT DEFAULT 0);
CREATE TABLE ame_user (var_id VARCHAR(50) PRIMARY KEY, var_name VARCHAR(255), var_empid VARCHAR(50));
INSERT INTO ame_user VALUES ('ADMIN', 'Administrator', NULL);
CREATE TABLE ame_sys_role (int_id INT PRIMARY KEY, var_name VARCHAR(100), tin_inactive TINYINT DEFAULT 0);
CREATE TABLE ame_user_role (int_id INT, var_id VARCHAR(50), PRIMARY KEY (int_id, var_id));
CREATE TABLE ame_user_per_frm (int_id INT, var_modid VARCHAR(50), tin_per1 TINYINT DEFAULT 0, tin_per2 TINYINT DEFAULT 0,
  tin_per3 TINYINT DEFAULT 0, tin_per4 TINYINT DEFAULT 0, tin_per5 TINYINT DEFAULT 0, tin_per6 TINYINT DEFAULT 0,
  tin_per7 TINYINT DEFAULT 0, tin_per8 TINYINT DEFAULT 0, tin_per9 TINYINT DEFAULT 0, tin_per10 TINYINT DEFAULT 0,
  PRIMARY KEY (int_id, var_modid));
CREATE TABLE ame_user_per_rep (int_id INT, var_modid VARCHAR(50), tin_per1 TINYINT DEFAULT 0, PRIMARY KEY (int_id, var_modid));
CREATE TABLE ame_user_per_oth (int_id INT, var_modid VARCHAR(50), tin_per1 TINYINT DEFAULT 0, PRIMARY KEY (int_id, var_modid));
CREATE TABLE ame_user_log (int_id INT AUTO_INCREMENT PRIMARY KEY, var_id VARCHAR(50), var_modid VARCHAR(50),
  var_actiontype VARCHAR(50), var_uid VARCHAR(50), datt_date DATETIME DEFAULT CURRENT_TIMESTAMP);
CREATE TABLE ame_user_img (var_id VARCHAR(50), var_name VARCHAR(50), PRIMARY KEY (var_id, var_name));
CREATE TABLE ame_sys_lock (var_id VARCHAR(50), int_year INT, int_month INT, tin_lock TINYINT DEFAULT 0, PRIMARY KEY (int_year, int_month));

-- grid layout: var_id is the column's position in int_sortor order
CREATE TABLE ame_sys_grid (var_modid VARCHAR(50), var_type VARCHAR(50), var_id INT, var_desc VARCHAR(100),
  var_columntype VARCHAR(20) DEFAULT 'textbox', var_deckey VARCHAR(20) DEFAULT '-1', int_width INT DEFAULT 10,
  int_displayindex INT DEFAULT -1, tin_visible TINYINT DEFAULT 1, tin_readonly TINYINT DEFAULT 0,
  tin_showbutton TINYINT DEFAULT 0, var_sys_module VARCHAR(50), int_currentcell INT, int_sortor INT,
  PRIMARY KEY (var_modid, var_type, var_id));

-- lists of the combo boxes (LoadSysType: group, item)
CREATE TABLE ame_sys_type (var_key VARCHAR(50), var_group VARCHAR(50), var_name VARCHAR(100), int_order INT);
INSERT INTO ame_sys_type VALUES
  ('POST', 'DATE_RANGE', 'All', 1), ('POST', 'DATE_RANGE', 'Today', 2), ('POST', 'DATE_RANGE', 'This Period', 3),
  ('POST', 'DATE_RANGE', 'This Year', 4), ('POST', 'DATE_RANGE', 'Range', 5),
  ('POST', 'POST_ST', 'Open', 1), ('POST', 'POST_ST', 'Posted', 2),
  ('POST', 'POST_TT', 'GL-JE', 1), ('POST', 'POST_TT', 'AP-IN', 2), ('POST', 'POST_TT', 'AP-RET', 3),
  ('POST', 'POST_TT', 'AP-DN', 4), ('POST', 'POST_TT', 'AP-PY', 5), ('POST', 'POST_TT', 'AP-RF', 6),
  ('POST', 'POST_TT', 'AR-IN', 7), ('POST', 'POST_TT', 'AR-RET', 8), ('POST', 'POST_TT', 'AR-CN', 9),
  ('POST', 'POST_TT', 'AR-PY', 10), ('POST', 'POST_TT', 'AR-RF', 11), ('POST', 'POST_TT', 'IC-TF', 12),
  ('POST', 'POST_TT', 'IC-IU', 13), ('POST', 'POST_TT', 'IC-ICUOM', 14), ('POST', 'POST_TT', 'IC-IP', 15),
  ('POST', 'POST_TT', 'IC-IA', 16), ('POST', 'POST_TT', 'POS-AR-IN', 17), ('POST', 'POST_TT', 'POS-CARD-TRAN', 18);

-- adapters: the tables whose columns MySqlDataAdapter builds its commands from, per keyword
CREATE TABLE ame_sys_adapter (var_keyword VARCHAR(50), var_table VARCHAR(64), int_order INT);
INSERT INTO ame_sys_adapter VALUES ('MT_OPT_VAL_SAVE', 'ame_mt_of_value', 1);

-- optional (user-defined) fields
CREATE TABLE ame_mt_of (int_id INT AUTO_INCREMENT PRIMARY KEY, var_modid VARCHAR(50), var_name VARCHAR(100),
  var_type VARCHAR(20), var_par_type VARCHAR(50) DEFAULT '', tin_req TINYINT DEFAULT 0, int_order INT DEFAULT 0);
CREATE TABLE ame_mt_of_value (int_id INT AUTO_INCREMENT PRIMARY KEY, var_modid VARCHAR(50), var_num VARCHAR(50),
  int_ofid INT, var_value VARCHAR(255));
CREATE TABLE ame_mt_of_list (int_id INT AUTO_INCREMENT PRIMARY KEY, int_ofid INT, var_value VARCHAR(100), var_name VARCHAR(255));

-- stock on hand (MyLoadQOH) and what marks a code as used (SysInUsed)
CREATE TABLE ame_ic_qoh (var_iteid VARCHAR(50), var_locid VARCHAR(50), dou_qty DOUBLE DEFAULT 0, dou_cost DOUBLE DEFAULT 0,
  PRIMARY KEY (var_iteid, var_locid));
CREATE TABLE ame_sys_used (var_modid VARCHAR(50), var_table VARCHAR(64), var_column VARCHAR(64));
CREATE TABLE ame_mt_term (var_id VARCHAR(50) PRIMARY KEY, var_name VARCHAR(100), int_days INT DEFAULT 0);

DELIMITER $$
CREATE PROCEDURE AME_PRO_SYS_TYPE(IN P1 VARCHAR(50))
BEGIN
  SELECT var_group, var_name FROM ame_sys_type WHERE var_key = P1 ORDER BY var_group, int_order;
END$$

-- the number of rows of table P1 whose primary key sorts before P2
CREATE PROCEDURE AME_PRO_ROW_NUM(IN P1 VARCHAR(64), IN P2 VARCHAR(100), IN P3 VARCHAR(64))
BEGIN
  DECLARE col VARCHAR(64);
  SELECT COLUMN_NAME INTO col FROM information_schema.KEY_COLUMN_USAGE
   WHERE TABLE_SCHEMA = DATABASE() AND TABLE_NAME = P1 AND CONSTRAINT_NAME = 'PRIMARY' ORDER BY ORDINAL_POSITION LIMIT 1;
  SET @row_id = P2;
  SET @row_sql = CONCAT('SELECT COUNT(0) FROM `', P1, '` WHERE `', COALESCE(NULLIF(P3, ''), col), '` < ?');
  PREPARE s FROM @row_sql;
  EXECUTE s USING @row_id;
  DEALLOCATE PREPARE s;
END$$

-- one empty result per table of the keyword, so the columns can be read
CREATE PROCEDURE AME_PRO_LOAD_ADAPTER(IN P1 VARCHAR(50))
BEGIN
  DECLARE done INT DEFAULT 0;
  DECLARE t VARCHAR(64);
  DECLARE c CURSOR FOR SELECT var_table FROM ame_sys_adapter WHERE var_keyword = P1 ORDER BY int_order;
  DECLARE CONTINUE HANDLER FOR NOT FOUND SET done = 1;
  OPEN c;
  l: LOOP
    FETCH c INTO t;
    IF done THEN LEAVE l; END IF;
    SET @adapter_sql = CONCAT('SELECT * FROM `', t, '` LIMIT 0');
    PREPARE s FROM @adapter_sql;
    EXECUTE s;
    DEALLOCATE PREPARE s;
  END LOOP;
  CLOSE c;
END$$

-- decimal places of the number columns (DEC_DEF) from the settings
CREATE PROCEDURE AME_PRO_LOAD_CUR_RATE_DEC(IN P1 VARCHAR(50), IN P2 VARCHAR(50))
BEGIN
  SELECT MAX(IF(var_id = 'DEC_AMT', CAST(var_name AS SIGNED), NULL)) AS DEC_AMT,
         MAX(IF(var_id = 'DEC_QTY', CAST(var_name AS SIGNED), NULL)) AS DEC_QTY,
         MAX(IF(var_id = 'DEC_PRICE', CAST(var_name AS SIGNED), NULL)) AS DEC_PRICE,
         MAX(IF(var_id = 'DEC_COST', CAST(var_name AS SIGNED), NULL)) AS DEC_COST,
         MAX(IF(var_id = 'DEC_RATE', CAST(var_name AS SIGNED), NULL)) AS DEC_RATE
    FROM ame_sys_config;
END$$

CREATE PROCEDURE AME_PRO_LOAD_MT_OF(IN P1 VARCHAR(50))
BEGIN
  SELECT int_id, var_name, var_type, var_par_type, tin_req FROM ame_mt_of WHERE var_modid = P1 ORDER BY int_order, int_id;
END$$

CREATE PROCEDURE AME_PRO_LOAD_MT_OF_VAL(IN P1 VARCHAR(50), IN P2 VARCHAR(50))
BEGIN
  SELECT V.int_ofid, F.var_type, V.var_value FROM ame_mt_of_value V JOIN ame_mt_of F ON F.int_id = V.int_ofid
   WHERE V.var_modid = P1 AND V.var_num = P2;
END$$

-- one row when the list P2 (comma separated) holds a currency other than P1 and the home currency
CREATE PROCEDURE AME_PRO_DISALLOW_MULTI_CUR(IN P1 VARCHAR(50), IN P2 VARCHAR(1000))
BEGIN
  WITH RECURSIVE s (cur, rest) AS (
    SELECT SUBSTRING_INDEX(P2, ',', 1), IF(LOCATE(',', P2) > 0, SUBSTRING(P2, LOCATE(',', P2) + 1), '')
    UNION ALL
    SELECT SUBSTRING_INDEX(rest, ',', 1), IF(LOCATE(',', rest) > 0, SUBSTRING(rest, LOCATE(',', rest) + 1), '') FROM s WHERE rest <> '')
  SELECT DISTINCT TRIM(cur) AS var_cur FROM s
   WHERE TRIM(cur) NOT IN ('', P1, (SELECT var_name FROM ame_sys_config WHERE var_id = 'HOME_CUR')) LIMIT 1;
END$$

-- on hand of item P1: row 0 at location P2, row 1 at all locations; columns quantity and cost
CREATE PROCEDURE AME_PRO_LOAD_QOH(IN P1 VARCHAR(50), IN P2 VARCHAR(50), IN P3 VARCHAR(50))
BEGIN
  SELECT COALESCE(SUM(dou_qty), 0) AS dou_qty, COALESCE(SUM(dou_qty * dou_cost), 0) AS dou_cost FROM ame_ic_qoh WHERE var_iteid = P1 AND var_locid = P2
  UNION ALL
  SELECT COALESCE(SUM(dou_qty), 0), COALESCE(SUM(dou_qty * dou_cost), 0) FROM ame_ic_qoh WHERE var_iteid = P1;
END$$

-- 1 when code P2 of master P1 is used in a table listed in ame_sys_used
CREATE FUNCTION AME_FUN_SYS_USED(P1 VARCHAR(50), P2 VARCHAR(100)) RETURNS INT
READS SQL DATA
BEGIN
  DECLARE done INT DEFAULT 0;
  DECLARE t, c VARCHAR(64);
  DECLARE n INT DEFAULT 0;
  DECLARE cur CURSOR FOR SELECT var_table, var_column FROM ame_sys_used WHERE var_modid = P1;
  DECLARE CONTINUE HANDLER FOR NOT FOUND SET done = 1;
  OPEN cur;
  l: LOOP
    FETCH cur INTO t, c;
    IF done THEN LEAVE l; END IF;
    IF t = 'ame_gl_je_det' AND c = 'var_accid' THEN
      SELECT COUNT(0) INTO n FROM ame_gl_je_det WHERE var_accid = P2;
    END IF;
    IF n > 0 THEN RETURN 1; END IF;
  END LOOP;
  CLOSE cur;
  RETURN 0;
END$$

-- the due date of a document dated P2 under payment term P1
CREATE FUNCTION AME_FUN_DUE_DATE(P1 VARCHAR(50), P2 DATETIME) RETURNS DATETIME
READS SQL DATA
BEGIN
  RETURN DATE_ADD(P2, INTERVAL COALESCE((SELECT int_days FROM ame_mt_term WHERE var_id = P1), 0) DAY);
END$$
DELIMITER ;

-- ---------------------------------------------------------------------------------------------
-- Controls and library dialogs: vendor/customer/item/employee finders (DIALOG, SHOW), the order
-- picker SYS_GEN, and MyTree's favorites.
-- ---------------------------------------------------------------------------------------------
CREATE TABLE ame_mt_ven (var_id VARCHAR(50) PRIMARY KEY, var_name VARCHAR(200), tin_inactive TINYINT DEFAULT 0);
CREATE TABLE ame_mt_cus (var_id VARCHAR(50) PRIMARY KEY, var_name VARCHAR(200), tin_inactive TINYINT DEFAULT 0);
CREATE TABLE ame_mt_ite (var_id VARCHAR(50) PRIMARY KEY, var_name VARCHAR(200), tin_inactive TINYINT DEFAULT 0);
INSERT INTO ame_mt_ven VALUES ('V001', 'Angkor Paper Supply', 0), ('V002', 'Mekong Office Furniture', 0), ('V003', 'Old Print House', 1);
INSERT INTO ame_mt_cus VALUES ('C001', 'Riverside Hotel', 0), ('C002', 'Golden Bakery', 0);
INSERT INTO ame_mt_ite VALUES ('I001', 'A4 Paper Box', 0), ('I002', 'Office Chair', 0), ('I003', 'Desk Lamp', 0);

CREATE TABLE ame_ap_po (var_id VARCHAR(50) PRIMARY KEY, dat_date DATETIME, var_ven VARCHAR(50), var_status VARCHAR(30), dou_total DOUBLE);
CREATE TABLE ame_ar_so (var_id VARCHAR(50) PRIMARY KEY, dat_date DATETIME, var_cus VARCHAR(50), var_status VARCHAR(30), dou_total DOUBLE);
CREATE TABLE IF NOT EXISTS ame_ar_in (var_id VARCHAR(50) PRIMARY KEY, dat_date DATETIME, var_cus VARCHAR(50), var_status VARCHAR(30), dou_total DOUBLE);
INSERT INTO ame_ap_po VALUES ('PO-0001', CURDATE() - INTERVAL 20 DAY, 'V001', 'Open', 450),
  ('PO-0002', CURDATE() - INTERVAL 5 DAY, 'V001', 'Open', 1200.5), ('PO-0003', CURDATE() - INTERVAL 40 DAY, 'V001', 'Fully Received', 300),
  ('PO-0004', CURDATE(), 'V002', 'Open', 2500);
INSERT INTO ame_ar_so VALUES ('SO-0001', CURDATE() - INTERVAL 3 DAY, 'C001', 'Open', 980), ('SO-0002', CURDATE(), 'C002', 'Close - Won', 150);

DELIMITER $$
-- The four finders share one body: rows of var_tbl matching P1 (in the Search By column, or in
-- id and name for All), active ones only when P2 is TRUE, 50 to a page. tin_count 1 and 2 give
-- page 1, 3 the page int_offset, 4 the last page. First result: row to preselect, page shown.
CREATE PROCEDURE AME_PRO_DIALOG_MT(IN var_tbl VARCHAR(30), IN var_label VARCHAR(30), IN int_offset INT, IN tin_count TINYINT, IN var_column VARCHAR(100), IN P1 VARCHAR(200), IN P2 VARCHAR(10))
BEGIN
  DECLARE n, pg INT;
  DROP TEMPORARY TABLE IF EXISTS tmp_dialog_mt;
  SET @q = CONCAT('CREATE TEMPORARY TABLE tmp_dialog_mt AS SELECT var_id, var_name, tin_inactive FROM ', var_tbl);
  PREPARE st FROM @q; EXECUTE st; DEALLOCATE PREPARE st;
  SET P1 = CONCAT('%', IFNULL(P1, ''), '%');
  DELETE FROM tmp_dialog_mt WHERE (P2 = 'TRUE' AND tin_inactive = 1) OR NOT (CASE
    WHEN var_column LIKE '% Id' THEN var_id LIKE P1 WHEN var_column LIKE '% Name' THEN var_name LIKE P1
    ELSE var_id LIKE P1 OR var_name LIKE P1 END);
  SELECT COUNT(*) INTO n FROM tmp_dialog_mt;
  SET pg = CASE WHEN n = 0 THEN 0 WHEN tin_count = 4 THEN CEIL(n / 50) WHEN tin_count = 3 THEN LEAST(GREATEST(int_offset, 1), CEIL(n / 50)) ELSE 1 END;
  SELECT -1 AS tin_row, pg AS int_page;
  SET @q = CONCAT('SELECT var_id AS `', var_label, ' Id`, var_name AS `', var_label, ' Name` FROM tmp_dialog_mt ORDER BY var_id LIMIT ', (GREATEST(pg, 1) - 1) * 50, ', 50');
  PREPARE st FROM @q; EXECUTE st; DEALLOCATE PREPARE st;
END$$
CREATE PROCEDURE AME_PRO_DIALOG_MT_VEN(IN int_offset INT, IN tin_count TINYINT, IN var_column VARCHAR(100), IN P1 VARCHAR(200), IN P2 VARCHAR(10))
  CALL AME_PRO_DIALOG_MT('ame_mt_ven', 'Vendor', int_offset, tin_count, var_column, P1, P2)$$
CREATE PROCEDURE AME_PRO_DIALOG_MT_CUS(IN int_offset INT, IN tin_count TINYINT, IN var_column VARCHAR(100), IN P1 VARCHAR(200), IN P2 VARCHAR(10))
  CALL AME_PRO_DIALOG_MT('ame_mt_cus', 'Customer', int_offset, tin_count, var_column, P1, P2)$$
CREATE PROCEDURE AME_PRO_DIALOG_MT_ITE(IN int_offset INT, IN tin_count TINYINT, IN var_column VARCHAR(100), IN P1 VARCHAR(200), IN P2 VARCHAR(10), IN P3 VARCHAR(10))
  CALL AME_PRO_DIALOG_MT('ame_mt_ite', 'Item', int_offset, tin_count, var_column, P1, P2)$$
CREATE PROCEDURE AME_PRO_DIALOG_MT_EMP(IN int_offset INT, IN tin_count TINYINT, IN var_column VARCHAR(100), IN P1 VARCHAR(200), IN P2 VARCHAR(10), IN P3 VARCHAR(10))
  CALL AME_PRO_DIALOG_MT('ame_mt_emp', 'Employee', int_offset, tin_count, var_column, P1, P2)$$

-- SYS_GEN: orders of module P1 (AP-PO, AR-SO, AR-IN) for vendor/customer P2 with status P3 (All
-- for any), inside dat_df..dat_dt unless var_range is All. The first column is the tick box.
CREATE PROCEDURE AME_PRO_DIALOG_ORDER(IN var_column VARCHAR(100), IN var_range VARCHAR(30), IN dat_df DATETIME, IN dat_dt DATETIME, IN P1 VARCHAR(10), IN P2 VARCHAR(50), IN P3 VARCHAR(30), IN P4 VARCHAR(50))
BEGIN
  SELECT 0 AS tin_pick, var_id AS `Order No`, dat_date AS `Date`, var_status AS `Status`, dou_total AS `Amount`
  FROM (SELECT 'AP-PO' AS var_mod, var_id, dat_date, var_ven AS var_people, var_status, dou_total FROM ame_ap_po
        UNION ALL SELECT 'AR-SO', var_id, dat_date, var_cus, var_status, dou_total FROM ame_ar_so
        UNION ALL SELECT 'AR-IN', var_id, dat_date, var_cus, var_status, dou_total FROM ame_ar_in) o
  WHERE var_mod = P1 AND var_people = P2 AND (P3 = 'All' OR var_status = P3)
    AND (var_range = 'All' OR DATE(dat_date) BETWEEN DATE(dat_df) AND DATE(dat_dt))
  ORDER BY dat_date, var_id;
END$$
DELIMITER ;

-- MyTree favorites: one row per user and screen, int_sort is the place in its group.
INSERT INTO ame_sys_adapter VALUES ('SYS_FEV', 'ame_sys_menu_fev', 1);
CREATE TABLE ame_sys_menu_fev (var_name VARCHAR(50), var_uid VARCHAR(50), var_text VARCHAR(100), int_sort INT, var_tag VARCHAR(50), var_status VARCHAR(30), PRIMARY KEY (var_uid, var_name, var_tag));
-- The screens a user can add to favorites (the example's MyTree and ctrHome list them).
CREATE TABLE ame_sys_menu (var_cat VARCHAR(20), var_name VARCHAR(50), var_text VARCHAR(100), var_tag VARCHAR(50), var_status VARCHAR(30), int_sort INT, PRIMARY KEY (var_name, var_tag));
INSERT INTO ame_sys_menu VALUES ('GL', 'GL_JE', 'Make Journal Entry', 'GL_JE', 'Transactions', 1),
  ('GL', 'POST', 'Post Transactions', 'POST', 'Transactions', 2), ('GL', 'MT_ACC', 'Chart of Accounts', 'MT_ACC', 'Maintain', 3),
  ('GL', 'MT_CLA', 'Classes', 'MT_CLA', 'Maintain', 4), ('GL', 'GL_SET', 'GL Settings', 'GL_SET', 'Setting', 5),
  ('AP', 'AP_IN', 'Vendor Invoice', 'AP_IN', 'Transactions', 6), ('AP', 'AP_PY', 'Vendor Payment', 'AP_PY', 'Transactions', 7),
  ('AP', 'MT_VEN', 'Vendors', 'MT_VEN', 'Maintain', 8);
DELIMITER $$
-- Adds screen P1/P2 at the end of user P3's favorites of its group.
CREATE PROCEDURE AME_PRO_SYS_ADD_FEV(IN P1 VARCHAR(50), IN P2 VARCHAR(50), IN P3 VARCHAR(50))
  INSERT IGNORE INTO ame_sys_menu_fev (var_name, var_uid, var_text, int_sort, var_tag, var_status)
  SELECT var_name, P3, var_text, (SELECT COUNT(*) + 1 FROM ame_sys_menu_fev f WHERE f.var_uid = P3 AND f.var_status = m.var_status), var_tag, var_status
  FROM ame_sys_menu m WHERE var_name = P1 AND var_tag = P2$$
DELIMITER ;
INSERT INTO ame_mt_of (var_modid, var_name, var_type, tin_req, int_order) VALUES ('MT_VEN', 'Contact Person', 'TEXT', 1, 1),
  ('MT_VEN', 'Credit Limit', 'NUMBER', 0, 2), ('MT_VEN', 'Vendor Since', 'DATE', 0, 3);
