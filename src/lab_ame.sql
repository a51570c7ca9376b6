-- The database of the program: every table, view, procedure and function the code names, with the
-- settings rows the screens need. Run on a fresh server: mysql -uroot -h127.0.0.1 < src/lab_ame.sql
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

CREATE TABLE ame_mt_emp (var_id VARCHAR(50) PRIMARY KEY, var_name VARCHAR(255), tin_rep TINYINT DEFAULT 0, tin_inactive TINYINT DEFAULT 0, var_img VARCHAR(100));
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
  int_displayindex INT DEFAULT -1, tin_visible TINYINT(1) DEFAULT 1, tin_readonly TINYINT(1) DEFAULT 0,
  tin_showbutton TINYINT(1) DEFAULT 0, var_sys_module VARCHAR(50), int_currentcell INT, int_sortor INT,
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

-- stock on hand (MyLoadQOH) and payment terms (SysDueDate)
CREATE TABLE ame_ic_qoh (var_iteid VARCHAR(50), var_locid VARCHAR(50), dou_qty DOUBLE DEFAULT 0, dou_cost DOUBLE DEFAULT 0,
  PRIMARY KEY (var_iteid, var_locid));
CREATE TABLE ame_mt_term (var_id VARCHAR(50) PRIMARY KEY, var_name VARCHAR(100), int_days INT DEFAULT 0);

DELIMITER $$
CREATE PROCEDURE AME_PRO_SYS_TYPE(IN P1 VARCHAR(50))
BEGIN
  SELECT var_group, var_name FROM ame_sys_type WHERE var_key = P1 ORDER BY var_group, int_order;
END$$

-- the number of rows of table P1 whose primary key sorts before P2 (of refund side P3 in ame_refund)
CREATE PROCEDURE AME_PRO_ROW_NUM(IN P1 VARCHAR(64), IN P2 VARCHAR(100), IN P3 VARCHAR(64))
BEGIN
  DECLARE col VARCHAR(64);
  SELECT COLUMN_NAME INTO col FROM information_schema.KEY_COLUMN_USAGE
   WHERE TABLE_SCHEMA = DATABASE() AND TABLE_NAME = P1 AND CONSTRAINT_NAME = 'PRIMARY' ORDER BY ORDINAL_POSITION LIMIT 1;
  SET @row_id = P2;
  SET @row_sql = CONCAT('SELECT COUNT(0) FROM `', P1, '` WHERE `', COALESCE(col, 'var_id'), '` < ?', IF(P3 = '', '', CONCAT(' AND tin_type = ', P3 + 0)));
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

-- 1 when code P2 of master P1 (MT_ACC, MT_CLA) is used on a journal line
CREATE FUNCTION AME_FUN_SYS_USED(P1 VARCHAR(50), P2 VARCHAR(100)) RETURNS INT
READS SQL DATA
BEGIN
  RETURN CASE P1 WHEN 'MT_ACC' THEN EXISTS (SELECT 1 FROM ame_gl_je_det WHERE var_accid = P2)
                 WHEN 'MT_CLA' THEN EXISTS (SELECT 1 FROM ame_gl_je_det WHERE var_claid = P2) ELSE 0 END;
END$$

-- the due date of a document dated P2 under payment term P1
CREATE FUNCTION AME_FUN_DUE_DATE(P1 VARCHAR(50), P2 DATETIME) RETURNS DATETIME
READS SQL DATA
BEGIN
  RETURN DATE_ADD(P2, INTERVAL COALESCE((SELECT int_days FROM ame_mt_term WHERE var_id = P1), 0) DAY);
END$$
DELIMITER ;

-- == journal entry (GL_JE): entries, accounts, classes, currencies, rates, prefixes, dialogs ==
-- tin_def marks the home currency (TINYINT(1) reads as a Boolean)
CREATE TABLE ame_mt_cur (var_id VARCHAR(10) PRIMARY KEY, var_name VARCHAR(100), int_dec_amt INT DEFAULT 2,
  int_dec_rate INT DEFAULT 6, tin_def TINYINT(1) DEFAULT 0);
INSERT INTO ame_mt_cur VALUES ('USD', 'US Dollar', 2, 6, 1), ('EUR', 'Euro', 2, 6, 0), ('GBP', 'Pound', 2, 6, 0);
-- dou_rate: home currency for one unit of var_cur, in module var_mod (AP, AR, CB, GL), from dat_date on
CREATE TABLE ame_mt_exc_rat (var_cur VARCHAR(10), var_mod VARCHAR(10), dat_date DATE, dou_rate DOUBLE,
  PRIMARY KEY (var_cur, var_mod, dat_date));
INSERT INTO ame_mt_exc_rat VALUES ('EUR', 'GL', '2000-01-01', 1.1), ('GBP', 'GL', '2000-01-01', 1.3);
CREATE TABLE ame_mt_acc (var_id VARCHAR(50) PRIMARY KEY, var_name VARCHAR(255), var_cur VARCHAR(10), tin_inactive TINYINT DEFAULT 0);
INSERT INTO ame_mt_acc (var_id, var_name, var_cur) VALUES ('1000', 'Cash', 'USD'), ('1100', 'Bank EUR', 'EUR'), ('1200', 'Bank GBP', 'GBP'),
  ('4000', 'Sales', 'USD'), ('6000', 'Expenses', 'USD'), ('7900', 'Rounding Difference', 'USD');
CREATE TABLE ame_mt_cla (var_id VARCHAR(50) PRIMARY KEY, var_name VARCHAR(255), tin_inactive TINYINT DEFAULT 0);
INSERT INTO ame_mt_cla (var_id, var_name) VALUES ('HQ', 'Head Office');
INSERT INTO ame_sys_config VALUES ('GAINLOSS-ROU', '7900');

CREATE TABLE ame_gl_je (int_jid INT PRIMARY KEY, var_modid VARCHAR(20), var_doctype VARCHAR(50), var_docid VARCHAR(50),
  var_ref VARCHAR(100), var_desc VARCHAR(255), var_status VARCHAR(20) DEFAULT 'Open', dat_date DATETIME,
  var_prefix VARCHAR(20), var_acctype VARCHAR(10), var_cur VARCHAR(10), dou_rate DOUBLE, dou_rate1 DOUBLE,
  dou_tamt DOUBLE, dou_tnet DOUBLE, dou_funamt DOUBLE, dou_funnet DOUBLE, var_create VARCHAR(50), dat_create DATETIME,
  var_modify VARCHAR(50), dat_modify DATETIME, var_post VARCHAR(50), dat_post DATETIME);
-- amounts are signed: debit positive, credit negative
CREATE TABLE ame_gl_je_det (int_jid INT, int_line INT, var_accid VARCHAR(50), dat_date DATETIME, var_desc VARCHAR(255),
  var_rem VARCHAR(255), var_drcr VARCHAR(2), dou_amt DOUBLE, dou_funamt DOUBLE, var_claid VARCHAR(50),
  PRIMARY KEY (int_jid, int_line));
INSERT INTO ame_sys_adapter VALUES ('GL_JE', 'ame_gl_je_det', 1);

-- document numbers: one prefix per module
CREATE TABLE ame_sys_prefix (var_modid VARCHAR(20) PRIMARY KEY, var_format VARCHAR(20), int_next INT DEFAULT 1);
INSERT INTO ame_sys_prefix (var_modid, var_format) VALUES ('GL-JE', 'JE');

INSERT INTO ame_sys_grid (var_modid, var_type, var_id, var_desc, var_deckey, int_width, tin_readonly, tin_showbutton, int_sortor) VALUES
  ('GL-JE', 'GL-JE', 0, 'Account Id', '-1', 8, 0, 1, 0), ('GL-JE', 'GL-JE', 1, 'Account Name', '-1', 18, 1, 0, 1),
  ('GL-JE', 'GL-JE', 2, 'Date', '-1', 9, 0, 0, 2), ('GL-JE', 'GL-JE', 3, 'DR/CR', '-1', 5, 1, 0, 3),
  ('GL-JE', 'GL-JE', 4, 'Class Id', '-1', 7, 0, 1, 4), ('GL-JE', 'GL-JE', 5, 'Debit', 'DEC_AMT', 10, 0, 0, 5),
  ('GL-JE', 'GL-JE', 6, 'Credit', 'DEC_AMT', 10, 0, 0, 6), ('GL-JE', 'GL-JE', 7, 'Description', '-1', 18, 0, 0, 7),
  ('GL-JE', 'GL-JE', 8, 'Remark', '-1', 12, 0, 0, 8), ('GL-JE', 'GL-JE', 9, 'Debit (Fun. Currency)', 'DEC_AMT', 11, 1, 0, 9),
  ('GL-JE', 'GL-JE', 10, 'Credit (Fun. Currency)', 'DEC_AMT', 11, 1, 0, 10);

-- the search dialogs: the Search By list (;-separated) and whether a date range applies
CREATE TABLE ame_sys_dialog (var_id VARCHAR(64) PRIMARY KEY, var_column VARCHAR(255), var_range VARCHAR(10) DEFAULT '');
INSERT INTO ame_sys_dialog VALUES ('AME_PRO_DIALOG_GL_JE', 'Entry No;Reference;Description;Status', 'Y'),
  ('AME_PRO_DIALOG_GL_JE_1', 'Source Entry No;Source;Entry No', ''),
  ('AME_PRO_DIALOG_MT_ACC', 'Account Id;Account Name;Currency', ''), ('AME_PRO_DIALOG_MT_CLA', 'Class Id;Class Name', ''),
  ('AME_PRO_DIALOG_AP_IN', 'Document No;Vendor', '');

DELIMITER $$
-- P1 currency ('' = home) in module P2 on date P3: decimals, rate (home per unit) and whether it is the home currency
CREATE PROCEDURE AME_PRO_LOAD_CUR_RATE_DEC_NEW(IN P1 VARCHAR(10), IN P2 VARCHAR(10), IN P3 DATE)
BEGIN
  DECLARE r DOUBLE DEFAULT COALESCE((SELECT dou_rate FROM ame_mt_exc_rat WHERE var_cur = P1 AND var_mod = P2 AND dat_date <= P3
    ORDER BY dat_date DESC LIMIT 1), 1);
  SELECT var_id AS C_CUR, int_dec_amt AS C_DEC_AMT, int_dec_rate AS C_DEC_RATE, IF(tin_def, 1, r) AS C_RATE,
         IF(tin_def, 1, r) AS C_VALUE, 'Foreign To Home' AS C_TYPE, tin_def AS C_DEF
    FROM ame_mt_cur WHERE var_id = P1 OR (P1 = '' AND tin_def = 1);
END$$

CREATE PROCEDURE AME_PRO_SYS_PREFIX_CUSTOM()
BEGIN
  SELECT var_modid AS `Module Id`, var_format AS `Format` FROM ame_sys_prefix;
END$$

CREATE FUNCTION AME_FUN_PREFIX_CUSTOM_DEF(P1 VARCHAR(50), P2 VARCHAR(20)) RETURNS VARCHAR(20)
READS SQL DATA
BEGIN
  RETURN (SELECT var_modid FROM ame_sys_prefix WHERE var_modid = P2);
END$$

-- the next document number of prefix P1; P3 = 1 takes it
CREATE FUNCTION AME_FUN_PREFIX_CUSTOM(P1 VARCHAR(20), P2 VARCHAR(20), P3 INT) RETURNS VARCHAR(50)
MODIFIES SQL DATA
BEGIN
  DECLARE s VARCHAR(50);
  SELECT CONCAT(var_format, LPAD(int_next, 5, '0')) INTO s FROM ame_sys_prefix WHERE var_modid = P1;
  IF P3 = 1 THEN UPDATE ame_sys_prefix SET int_next = int_next + 1 WHERE var_modid = P1; END IF;
  RETURN s;
END$$

-- the lines of entry P3 in the grid's column order
CREATE PROCEDURE AME_PRO_LOAD_DETAIL(IN P1 VARCHAR(20), IN P2 VARCHAR(50), IN P3 INT)
BEGIN
  SELECT D.var_accid, A.var_name, D.dat_date, UPPER(D.var_drcr), D.var_claid, GREATEST(D.dou_amt, 0), GREATEST(-D.dou_amt, 0),
         D.var_desc, D.var_rem, GREATEST(D.dou_funamt, 0), GREATEST(-D.dou_funamt, 0)
    FROM ame_gl_je_det D LEFT JOIN ame_mt_acc A ON A.var_id = D.var_accid WHERE D.int_jid = P3 ORDER BY D.int_line;
END$$

CREATE PROCEDURE AME_LOAD_DEF_ACC(IN P1 VARCHAR(50))
BEGIN
  SELECT var_name FROM ame_sys_config WHERE var_id = P1;
END$$

CREATE PROCEDURE AME_PRO_POST_GL_JE_1(IN P1 INT, IN P2 VARCHAR(50))
BEGIN
  UPDATE ame_gl_je SET var_status = 'Posted', var_post = P2, dat_post = NOW() WHERE int_jid = P1 AND var_status = 'Open';
END$$

-- P3 = 1 reposts, P3 = 0 deletes the posting
CREATE PROCEDURE AME_PRO_POST_GL_JE_2(IN P1 INT, IN P2 VARCHAR(50), IN P3 INT)
BEGIN
  UPDATE ame_gl_je SET var_status = IF(P3 = 1, 'Posted', 'Open'), var_post = P2, dat_post = NOW()
   WHERE int_jid = P1 AND var_status = 'Posted';
END$$

-- 1: a line without an active account, 2: not in balance, 0: valid
CREATE FUNCTION AME_FUN_VALID_GL_JE(P1 INT) RETURNS INT
READS SQL DATA
BEGIN
  IF EXISTS (SELECT 0 FROM ame_gl_je_det D LEFT JOIN ame_mt_acc A ON A.var_id = D.var_accid AND A.tin_inactive = 0
             WHERE D.int_jid = P1 AND A.var_id IS NULL) THEN RETURN 1; END IF;
  IF (SELECT ROUND(COALESCE(SUM(dou_amt), 0), 6) FROM ame_gl_je_det WHERE int_jid = P1) <> 0 THEN RETURN 2; END IF;
  RETURN 0;
END$$

CREATE PROCEDURE AME_PRO_LOAD_DIALOG(IN P1 VARCHAR(64))
BEGIN
  SELECT var_column, var_range FROM ame_sys_dialog WHERE var_id = P1;
  SELECT MAKEDATE(YEAR(CURDATE()), 1), CURDATE();
END$$

-- pages the rows a dialog procedure put in t_dialog (n: row number, k: key), 20 a page. tin_count 1: the
-- page of key P1, 2: search, 3: page int_offset, 4: last page. First result: row to select, page.
CREATE PROCEDURE ame_dialog_page(IN int_offset INT, IN tin_count INT, IN P1 VARCHAR(100))
BEGIN
  DECLARE cnt, pos, pg INT;
  SELECT COUNT(0), COALESCE(MIN(IF(k = P1, n, NULL)), 0) INTO cnt, pos FROM t_dialog;
  SET pg = CASE tin_count WHEN 1 THEN CEIL(pos / 20) WHEN 3 THEN int_offset WHEN 4 THEN CEIL(cnt / 20) ELSE 1 END;
  SET pg = LEAST(GREATEST(pg, 1), GREATEST(CEIL(cnt / 20), 1));
  SELECT IF(tin_count = 1 AND pos > 0, (pos - 1) % 20, -1) AS tin_row, pg AS int_page;
  DELETE FROM t_dialog WHERE n <= (pg - 1) * 20 OR n > pg * 20;
  ALTER TABLE t_dialog DROP COLUMN n, DROP COLUMN k;
  SELECT * FROM t_dialog;
END$$

CREATE PROCEDURE AME_PRO_DIALOG_GL_JE(IN int_offset INT, IN tin_count INT, IN var_column VARCHAR(50), IN var_range VARCHAR(50),
  IN dat_df DATE, IN dat_dt DATE, IN P1 VARCHAR(100))
BEGIN
  DROP TEMPORARY TABLE IF EXISTS t_dialog;
  CREATE TEMPORARY TABLE t_dialog AS
  SELECT ROW_NUMBER() OVER (ORDER BY int_jid) AS n, CAST(int_jid AS CHAR) AS k, CAST(int_jid AS CHAR) AS `Entry No`,
         dat_date AS `Date`, var_modid AS `Source`, var_docid AS `Source Entry No`, var_ref AS `Reference`,
         var_desc AS `Description`, var_status AS `Status`, dou_tamt AS `Amount`
    FROM ame_gl_je
   WHERE (var_range = 'All' OR DATE(dat_date) BETWEEN dat_df AND dat_dt)
     AND (tin_count = 1 OR CASE var_column WHEN 'Reference' THEN var_ref WHEN 'Description' THEN var_desc
          WHEN 'Status' THEN var_status ELSE int_jid END LIKE CONCAT('%', P1, '%'));
  CALL ame_dialog_page(int_offset, tin_count, P1);
END$$

-- entries that come from the documents of other modules
CREATE PROCEDURE AME_PRO_DIALOG_GL_JE_1(IN int_offset INT, IN tin_count INT, IN var_column VARCHAR(50), IN P1 VARCHAR(100))
BEGIN
  DROP TEMPORARY TABLE IF EXISTS t_dialog;
  CREATE TEMPORARY TABLE t_dialog AS
  SELECT ROW_NUMBER() OVER (ORDER BY int_jid) AS n, CAST(int_jid AS CHAR) AS k, CAST(int_jid AS CHAR) AS `Entry No`,
         var_docid AS `Source Entry No`, var_modid AS `Source`, dat_date AS `Date`, var_status AS `Status`, dou_tamt AS `Amount`
    FROM ame_gl_je
   WHERE var_modid <> 'GL-JE' AND (tin_count = 1 OR CASE var_column WHEN 'Source' THEN var_modid
          WHEN 'Entry No' THEN int_jid ELSE var_docid END LIKE CONCAT('%', P1, '%'));
  CALL ame_dialog_page(int_offset, tin_count, P1);
END$$

CREATE PROCEDURE AME_PRO_DIALOG_MT_ACC(IN int_offset INT, IN tin_count INT, IN var_column VARCHAR(50), IN P1 VARCHAR(100))
BEGIN
  DROP TEMPORARY TABLE IF EXISTS t_dialog;
  CREATE TEMPORARY TABLE t_dialog AS
  SELECT ROW_NUMBER() OVER (ORDER BY var_id) AS n, var_id AS k, var_id AS `Account Id`, var_name AS `Account Name`,
         var_cur AS `Currency`
    FROM ame_mt_acc
   WHERE tin_inactive = 0 AND (tin_count = 1 OR CASE var_column WHEN 'Account Name' THEN var_name
          WHEN 'Currency' THEN var_cur ELSE var_id END LIKE CONCAT('%', P1, '%'));
  CALL ame_dialog_page(int_offset, tin_count, P1);
END$$

-- purchases (ame_ap_in) for Copy From
CREATE PROCEDURE AME_PRO_DIALOG_AP_IN(IN int_offset INT, IN tin_count INT, IN var_column VARCHAR(50), IN P1 VARCHAR(100))
BEGIN
  DROP TEMPORARY TABLE IF EXISTS t_dialog;
  CREATE TEMPORARY TABLE t_dialog AS
  SELECT ROW_NUMBER() OVER (ORDER BY var_id) AS n, var_id AS k, var_id AS `Document No`, dat_date AS `Date`,
         var_ven_cus AS `Vendor`, var_cur AS `Currency`, dou_amt AS `Amount`, var_status AS `Status`
    FROM ame_ap_in
   WHERE tin_count = 1 OR IF(var_column = 'Vendor', var_ven_cus, var_id) LIKE CONCAT('%', P1, '%');
  CALL ame_dialog_page(int_offset, tin_count, P1);
END$$

CREATE PROCEDURE AME_PRO_DIALOG_MT_CLA(IN int_offset INT, IN tin_count INT, IN var_column VARCHAR(50), IN P1 VARCHAR(100))
BEGIN
  DROP TEMPORARY TABLE IF EXISTS t_dialog;
  CREATE TEMPORARY TABLE t_dialog AS
  SELECT ROW_NUMBER() OVER (ORDER BY var_id) AS n, var_id AS k, var_id AS `Class Id`, var_name AS `Class Name`
    FROM ame_mt_cla
   WHERE tin_inactive = 0 AND (tin_count = 1 OR IF(var_column = 'Class Name', var_name, var_id) LIKE CONCAT('%', P1, '%'));
  CALL ame_dialog_page(int_offset, tin_count, P1);
END$$
DELIMITER ;

-- ============================================================================================
-- Sibling module documents (stand-ins of Lib1..Lib4, POS; read by GL_JE's source documents,
-- POST and the posting procedures): one layout for every document table, status Open / Posted /
-- Deleted, var_post/dat_post stamp the posting; var_ref is the document this one was made from
-- or applies to. Supplier (tin_type 0) and customer (1) refunds share ame_refund.
-- ============================================================================================
CREATE TABLE ame_ap_in (var_id VARCHAR(30) PRIMARY KEY, dat_date DATETIME, var_type VARCHAR(50),
  var_ven_cus VARCHAR(30), var_ref VARCHAR(30), var_cur VARCHAR(10), dou_amt DOUBLE DEFAULT 0,
  var_remark VARCHAR(255), var_status VARCHAR(10) DEFAULT 'Open', var_create VARCHAR(30),
  dat_create DATETIME, var_post VARCHAR(30), dat_post DATETIME);
CREATE TABLE ame_ap_ret LIKE ame_ap_in;
CREATE TABLE ame_ap_dn LIKE ame_ap_in;
CREATE TABLE ame_ap_py LIKE ame_ap_in;
CREATE TABLE ame_ar_in LIKE ame_ap_in;
CREATE TABLE ame_ar_ret LIKE ame_ap_in;
CREATE TABLE ame_ar_cn LIKE ame_ap_in;
CREATE TABLE ame_ar_py LIKE ame_ap_in;
CREATE TABLE ame_ic_tf LIKE ame_ap_in;
CREATE TABLE ame_ic_iu LIKE ame_ap_in;
CREATE TABLE ame_ic_icuom LIKE ame_ap_in;
CREATE TABLE ame_ic_ip LIKE ame_ap_in;
CREATE TABLE ame_ic_ia LIKE ame_ap_in;
CREATE TABLE ame_cb_car LIKE ame_ap_in;
CREATE TABLE ame_cb_cac LIKE ame_ap_in;
CREATE TABLE pos_ar_in LIKE ame_ap_in;
CREATE TABLE pos_card_tran LIKE ame_ap_in;
ALTER TABLE pos_card_tran CHANGE dat_date datt_date DATETIME;
CREATE TABLE ame_refund LIKE ame_ap_in;
ALTER TABLE ame_refund ADD tin_type TINYINT DEFAULT 0;
CREATE VIEW ame_ap_rf AS SELECT * FROM ame_refund WHERE tin_type = 0;
CREATE VIEW ame_ar_rf AS SELECT * FROM ame_refund WHERE tin_type = 1;

-- Item lines of the documents that move stock (var_mod is the module id, AP-IN ... POS-AR-IN);
-- dou_qty is the stock change the posting makes: + in, - out. dou_qoh is the quantity on hand.
CREATE TABLE ame_doc_det (var_mod VARCHAR(20), var_id VARCHAR(30), int_line INT, var_item VARCHAR(30),
  dou_qty DOUBLE DEFAULT 0, PRIMARY KEY (var_mod, var_id, int_line));
CREATE TABLE ame_mt_ite (var_id VARCHAR(30) PRIMARY KEY, var_name VARCHAR(100), dou_qoh DOUBLE DEFAULT 0, var_img VARCHAR(100));

-- == alert server: reminders ==
-- what waits for user P1: the Open documents of every type POST lists (the alert server's REM count)
DELIMITER $$
CREATE PROCEDURE AME_PRO_ALERT_REM(P1 VARCHAR(50))
BEGIN
  SELECT SUM(n) FROM (SELECT COUNT(0) AS n FROM ame_gl_je WHERE var_status = 'Open'
    UNION ALL SELECT COUNT(0) FROM ame_ap_in WHERE var_status = 'Open'
    UNION ALL SELECT COUNT(0) FROM ame_ap_ret WHERE var_status = 'Open'
    UNION ALL SELECT COUNT(0) FROM ame_ap_dn WHERE var_status = 'Open'
    UNION ALL SELECT COUNT(0) FROM ame_ap_py WHERE var_status = 'Open'
    UNION ALL SELECT COUNT(0) FROM ame_refund WHERE var_status = 'Open'
    UNION ALL SELECT COUNT(0) FROM ame_ar_in WHERE var_status = 'Open'
    UNION ALL SELECT COUNT(0) FROM ame_ar_ret WHERE var_status = 'Open'
    UNION ALL SELECT COUNT(0) FROM ame_ar_cn WHERE var_status = 'Open'
    UNION ALL SELECT COUNT(0) FROM ame_ar_py WHERE var_status = 'Open'
    UNION ALL SELECT COUNT(0) FROM ame_ic_tf WHERE var_status = 'Open'
    UNION ALL SELECT COUNT(0) FROM ame_ic_iu WHERE var_status = 'Open'
    UNION ALL SELECT COUNT(0) FROM ame_ic_icuom WHERE var_status = 'Open'
    UNION ALL SELECT COUNT(0) FROM ame_ic_ip WHERE var_status = 'Open'
    UNION ALL SELECT COUNT(0) FROM ame_ic_ia WHERE var_status = 'Open'
    UNION ALL SELECT COUNT(0) FROM pos_ar_in WHERE var_status = 'Open'
    UNION ALL SELECT COUNT(0) FROM pos_card_tran WHERE var_status = 'Open'
  ) T;
END$$
DELIMITER ;

-- == batch posting (POST): list, post, repost and delete posted of every type in POST_TT ==
-- payment status of the invoices (AME_PRO_UPDATE_PMT_STATUS) and the balance of the POS cards
ALTER TABLE ame_ap_in ADD var_pmt VARCHAR(10) DEFAULT 'Unpaid';
ALTER TABLE ame_ar_in ADD var_pmt VARCHAR(10) DEFAULT 'Unpaid';
CREATE TABLE pos_card (var_id VARCHAR(30) PRIMARY KEY, dou_bal DOUBLE DEFAULT 0);

-- sample documents to post: invoices with item lines, a payment applied to PI-0001, a usage, a POS sale, a card top-up
INSERT INTO ame_mt_ite (var_id, var_name, dou_qoh) VALUES ('ITEM-A', 'Widget', 5), ('ITEM-B', 'Bolt', 0);
INSERT INTO ame_ap_in (var_id, dat_date, var_type, var_ven_cus, var_cur, dou_amt, var_remark) VALUES
  ('PI-0001', CURDATE(), 'Purchase Inventory', 'V001', 'USD', 100, 'Widgets'),
  ('PI-0002', CURDATE(), 'Purchase Inventory', 'V001', 'USD', 40, 'Bolts');
INSERT INTO ame_ap_py (var_id, dat_date, var_type, var_ven_cus, var_ref, var_cur, dou_amt, var_remark) VALUES
  ('PY-0001', CURDATE(), 'Payment', 'V001', 'PI-0001', 'USD', 50, 'Part payment');
INSERT INTO ame_ar_in (var_id, dat_date, var_type, var_ven_cus, var_cur, dou_amt, var_remark) VALUES
  ('SI-0001', CURDATE(), 'General Item Sale', 'C001', 'USD', 30, '3 widgets'),
  ('SI-0002', CURDATE(), 'General Item Sale', 'C001', 'USD', 50, '10 bolts');
INSERT INTO ame_ic_iu (var_id, dat_date, var_type, var_remark) VALUES ('IU-0001', CURDATE(), 'Internal Usage', 'Workshop');
INSERT INTO pos_ar_in (var_id, dat_date, var_type, var_ven_cus, var_cur, dou_amt, var_remark) VALUES
  ('PS-0001', CURDATE(), 'POS Sale', 'C001', 'USD', 10, 'Counter sale');
INSERT INTO pos_card_tran (var_id, datt_date, var_type, var_ven_cus, var_cur, dou_amt, var_remark) VALUES
  ('CT-0001', NOW(), 'Top Up', 'CARD-01', 'USD', 20, 'Card top-up');
INSERT INTO ame_doc_det VALUES ('AP-IN', 'PI-0001', 1, 'ITEM-A', 10), ('AP-IN', 'PI-0002', 1, 'ITEM-B', 4),
  ('AR-IN', 'SI-0001', 1, 'ITEM-A', -3), ('AR-IN', 'SI-0002', 1, 'ITEM-B', -10),
  ('IC-IU', 'IU-0001', 1, 'ITEM-A', -2), ('POS-AR-IN', 'PS-0001', 1, 'ITEM-A', -1);

DELIMITER $$
-- the table of POST type P1 (AP-IN -> ame_ap_in, POS-AR-IN -> pos_ar_in); NULL for a type not in POST_TT
CREATE FUNCTION AME_FUN_POST_TABLE(P1 VARCHAR(20)) RETURNS VARCHAR(64)
READS SQL DATA
BEGIN
  IF NOT EXISTS (SELECT 0 FROM ame_sys_type WHERE var_key = 'POST' AND var_group = 'POST_TT' AND var_name = P1) THEN RETURN NULL; END IF;
  RETURN LOWER(REPLACE(IF(P1 = 'GL-JE' OR P1 LIKE 'POS-%', P1, CONCAT('ame-', P1)), '-', '_'));
END$$

-- the rows POST lists for type P1 (without the tick column)
CREATE FUNCTION AME_FUN_POST_SQL(P1 VARCHAR(20)) RETURNS VARCHAR(1000)
READS SQL DATA
BEGIN
  IF P1 = 'GL-JE' THEN
    RETURN 'SELECT int_jid AS `Entry No`, DATE(dat_date) AS `Date`, var_status AS `Status`, var_desc AS `Description`,
      var_doctype AS `Source`, var_cur AS `Currency`, dou_tamt AS `Amount`, var_ref AS `Remark` FROM ame_gl_je';
  END IF;
  RETURN CONCAT('SELECT var_id AS `Entry No`, DATE(', IF(P1 = 'POS-CARD-TRAN', 'datt_date', 'dat_date'), ') AS `Date`,
    var_status AS `Status`, var_ven_cus AS `Vendor / Customer`, var_type AS `Type`, var_ref AS `Reference`,
    var_cur AS `Currency`, dou_amt AS `Amount`, var_remark AS `Remark` FROM ', AME_FUN_POST_TABLE(P1));
END$$

-- rows of type P1 in status P2, column P3 ('All': any) holding P4, dated P6..P7 unless range P5 is 'All'
CREATE PROCEDURE AME_PRO_LOAD_POST(IN P1 VARCHAR(20), IN P2 VARCHAR(20), IN P3 VARCHAR(64), IN P4 VARCHAR(100),
  IN P5 VARCHAR(20), IN P6 DATE, IN P7 DATE)
BEGIN
  SET @post_st = P2, @post_val = CONCAT('%', P4, '%'), @post_f = P6, @post_t = P7;
  SET @post_sql = CONCAT('SELECT 0 AS `Tick`, T.* FROM (', AME_FUN_POST_SQL(P1), ') T WHERE `Status` = ?',
    IF(P3 IN ('', 'All') OR P4 = '', ' AND ? <> ''''', CONCAT(' AND `', REPLACE(P3, '`', ''), '` LIKE ?')),
    IF(P5 = 'All', ' AND ? IS NOT NULL AND ? IS NOT NULL', ' AND `Date` BETWEEN ? AND ?'), ' ORDER BY `Entry No`');
  PREPARE s FROM @post_sql;
  EXECUTE s USING @post_st, @post_val, @post_f, @post_t;
  DEALLOCATE PREPARE s;
END$$

-- the search columns of type P1: 'All', then the listed columns
CREATE PROCEDURE AME_PRO_LOAD_POST_SEARCH(IN P1 VARCHAR(20))
BEGIN
  SET @post_sql = CONCAT('SELECT NULL AS `All`, T.* FROM (', AME_FUN_POST_SQL(P1), ') T LIMIT 0');
  PREPARE s FROM @post_sql;
  EXECUTE s;
  DEALLOCATE PREPARE s;
END$$

-- the posting of document P1 of type M by user P2: P3 = 2 posts (Open -> Posted), 1 reposts (stays
-- Posted), 0 deletes the posting (Posted -> Open); posting adds the item lines to the stock on hand,
-- deleting it takes them off again
CREATE PROCEDURE AME_PRO_POST_DOC(IN M VARCHAR(20), IN P1 VARCHAR(30), IN P2 VARCHAR(50), IN P3 INT)
BEGIN
  DECLARE n INT;
  SET @doc_new = IF(P3 = 0, 'Open', 'Posted'), @doc_old = IF(P3 = 2, 'Open', 'Posted'), @doc_uid = P2, @doc_id = P1;
  SET @doc_sql = CONCAT('UPDATE ', AME_FUN_POST_TABLE(M), ' SET var_status = ?, var_post = ?, dat_post = NOW() WHERE var_id = ? AND var_status = ?');
  PREPARE s FROM @doc_sql;
  EXECUTE s USING @doc_new, @doc_uid, @doc_id, @doc_old;
  SET n = ROW_COUNT();
  DEALLOCATE PREPARE s;
  IF n > 0 AND P3 <> 1 THEN
    UPDATE ame_mt_ite I JOIN (SELECT var_item, SUM(dou_qty) AS q FROM ame_doc_det WHERE var_mod = M AND var_id = P1 GROUP BY var_item) D
        ON D.var_item = I.var_id
       SET I.dou_qoh = I.dou_qoh + IF(P3 = 2, D.q, -D.q);
  END IF;
END$$

CREATE PROCEDURE AME_PRO_POST_AP_IN_1(IN P1 VARCHAR(30), IN P2 VARCHAR(50), IN P3 INT, IN P4 INT, IN P5 INT, IN P6 INT, IN P7 INT) CALL AME_PRO_POST_DOC('AP-IN', P1, P2, 2)$$
CREATE PROCEDURE AME_PRO_POST_AP_IN_2(IN P1 VARCHAR(30), IN P2 VARCHAR(50), IN P3 INT) CALL AME_PRO_POST_DOC('AP-IN', P1, P2, P3)$$
CREATE PROCEDURE AME_PRO_POST_AP_RET_1(IN P1 VARCHAR(30), IN P2 VARCHAR(50), IN P3 INT, IN P4 INT, IN P5 INT, IN P6 INT, IN P7 INT) CALL AME_PRO_POST_DOC('AP-RET', P1, P2, 2)$$
CREATE PROCEDURE AME_PRO_POST_AP_RET_2(IN P1 VARCHAR(30), IN P2 VARCHAR(50), IN P3 INT) CALL AME_PRO_POST_DOC('AP-RET', P1, P2, P3)$$
CREATE PROCEDURE AME_PRO_POST_AP_DN_1(IN P1 VARCHAR(30), IN P2 VARCHAR(50), IN P3 INT, IN P4 INT, IN P5 INT, IN P6 INT, IN P7 INT) CALL AME_PRO_POST_DOC('AP-DN', P1, P2, 2)$$
CREATE PROCEDURE AME_PRO_POST_AP_DN_2(IN P1 VARCHAR(30), IN P2 VARCHAR(50), IN P3 INT) CALL AME_PRO_POST_DOC('AP-DN', P1, P2, P3)$$
CREATE PROCEDURE AME_PRO_POST_AP_PY_1(IN P1 VARCHAR(30), IN P2 VARCHAR(50), IN P3 INT, IN P4 INT) CALL AME_PRO_POST_DOC('AP-PY', P1, P2, 2)$$
CREATE PROCEDURE AME_PRO_POST_AP_PY_2(IN P1 VARCHAR(30), IN P2 VARCHAR(50), IN P3 INT) CALL AME_PRO_POST_DOC('AP-PY', P1, P2, P3)$$
CREATE PROCEDURE AME_PRO_POST_AR_IN_1(IN P1 VARCHAR(30), IN P2 VARCHAR(50), IN P3 INT, IN P4 INT, IN P5 INT, IN P6 INT) CALL AME_PRO_POST_DOC('AR-IN', P1, P2, 2)$$
CREATE PROCEDURE AME_PRO_POST_AR_IN_2(IN P1 VARCHAR(30), IN P2 VARCHAR(50), IN P3 INT) CALL AME_PRO_POST_DOC('AR-IN', P1, P2, P3)$$
CREATE PROCEDURE AME_PRO_POST_AR_RET_1(IN P1 VARCHAR(30), IN P2 VARCHAR(50), IN P3 INT, IN P4 INT, IN P5 INT, IN P6 INT, IN P7 INT) CALL AME_PRO_POST_DOC('AR-RET', P1, P2, 2)$$
CREATE PROCEDURE AME_PRO_POST_AR_RET_2(IN P1 VARCHAR(30), IN P2 VARCHAR(50), IN P3 INT) CALL AME_PRO_POST_DOC('AR-RET', P1, P2, P3)$$
CREATE PROCEDURE AME_PRO_POST_AR_CN_1(IN P1 VARCHAR(30), IN P2 VARCHAR(50), IN P3 INT, IN P4 INT, IN P5 INT, IN P6 INT, IN P7 INT) CALL AME_PRO_POST_DOC('AR-CN', P1, P2, 2)$$
CREATE PROCEDURE AME_PRO_POST_AR_CN_2(IN P1 VARCHAR(30), IN P2 VARCHAR(50), IN P3 INT) CALL AME_PRO_POST_DOC('AR-CN', P1, P2, P3)$$
CREATE PROCEDURE AME_PRO_POST_AR_PY_1(IN P1 VARCHAR(30), IN P2 VARCHAR(50), IN P3 INT, IN P4 INT) CALL AME_PRO_POST_DOC('AR-PY', P1, P2, 2)$$
CREATE PROCEDURE AME_PRO_POST_AR_PY_2(IN P1 VARCHAR(30), IN P2 VARCHAR(50), IN P3 INT) CALL AME_PRO_POST_DOC('AR-PY', P1, P2, P3)$$
-- refunds: P5 / P4 tell the supplier (0, AP-RF) from the customer (1, AR-RF) side of ame_refund
CREATE PROCEDURE AME_PRO_POST_REFUND_1(IN P1 VARCHAR(30), IN P2 VARCHAR(50), IN P3 INT, IN P4 INT, IN P5 INT) CALL AME_PRO_POST_DOC(IF(P5 = 1, 'AR-RF', 'AP-RF'), P1, P2, 2)$$
CREATE PROCEDURE AME_PRO_POST_REFUND_2(IN P1 VARCHAR(30), IN P2 VARCHAR(50), IN P3 INT, IN P4 VARCHAR(20)) CALL AME_PRO_POST_DOC(P4, P1, P2, P3)$$
CREATE PROCEDURE AME_PRO_POST_IC_TF_1(IN P1 VARCHAR(30), IN P2 VARCHAR(50), IN P3 INT, IN P4 INT, IN P5 INT) CALL AME_PRO_POST_DOC('IC-TF', P1, P2, 2)$$
CREATE PROCEDURE AME_PRO_POST_IC_TF_2(IN P1 VARCHAR(30), IN P2 VARCHAR(50), IN P3 INT) CALL AME_PRO_POST_DOC('IC-TF', P1, P2, P3)$$
CREATE PROCEDURE AME_PRO_POST_IC_IU_1(IN P1 VARCHAR(30), IN P2 VARCHAR(50), IN P3 INT, IN P4 INT, IN P5 INT) CALL AME_PRO_POST_DOC('IC-IU', P1, P2, 2)$$
CREATE PROCEDURE AME_PRO_POST_IC_IU_2(IN P1 VARCHAR(30), IN P2 VARCHAR(50), IN P3 INT) CALL AME_PRO_POST_DOC('IC-IU', P1, P2, P3)$$
CREATE PROCEDURE AME_PRO_POST_IC_ICUOM_1(IN P1 VARCHAR(30), IN P2 VARCHAR(50), IN P3 INT, IN P4 INT, IN P5 INT, IN P6 INT) CALL AME_PRO_POST_DOC('IC-ICUOM', P1, P2, 2)$$
CREATE PROCEDURE AME_PRO_POST_IC_ICUOM_2(IN P1 VARCHAR(30), IN P2 VARCHAR(50), IN P3 INT) CALL AME_PRO_POST_DOC('IC-ICUOM', P1, P2, P3)$$
CREATE PROCEDURE AME_PRO_POST_IC_IP_1(IN P1 VARCHAR(30), IN P2 VARCHAR(50), IN P3 INT, IN P4 INT, IN P5 INT, IN P6 INT) CALL AME_PRO_POST_DOC('IC-IP', P1, P2, 2)$$
CREATE PROCEDURE AME_PRO_POST_IC_IP_2(IN P1 VARCHAR(30), IN P2 VARCHAR(50), IN P3 INT) CALL AME_PRO_POST_DOC('IC-IP', P1, P2, P3)$$
CREATE PROCEDURE AME_PRO_POST_IC_IA_1(IN P1 VARCHAR(30), IN P2 VARCHAR(50), IN P3 INT, IN P4 INT, IN P5 INT, IN P6 INT) CALL AME_PRO_POST_DOC('IC-IA', P1, P2, 2)$$
CREATE PROCEDURE AME_PRO_POST_IC_IA_2(IN P1 VARCHAR(30), IN P2 VARCHAR(50), IN P3 INT) CALL AME_PRO_POST_DOC('IC-IA', P1, P2, P3)$$
CREATE PROCEDURE POS_PRO_POST_AR_IN_1(IN P1 VARCHAR(30), IN P2 VARCHAR(50), IN P3 INT, IN P4 INT, IN P5 INT, IN P6 INT) CALL AME_PRO_POST_DOC('POS-AR-IN', P1, P2, 2)$$
CREATE PROCEDURE POS_PRO_POST_AR_IN_2(IN P1 VARCHAR(30), IN P2 VARCHAR(50), IN P3 INT) CALL AME_PRO_POST_DOC('POS-AR-IN', P1, P2, P3)$$
CREATE PROCEDURE POS_PRO_POST_CARD_TRAN_2(IN P1 VARCHAR(30), IN P2 VARCHAR(50), IN P3 INT) CALL AME_PRO_POST_DOC('POS-CARD-TRAN', P1, P2, P3)$$

-- posting a card transaction adds its amount to the card's balance
CREATE PROCEDURE POS_PRO_POST_CARD_TRAN_1(IN P1 VARCHAR(30), IN P2 VARCHAR(50), IN P3 INT, IN P4 INT, IN P5 INT, IN P6 INT)
BEGIN
  IF EXISTS (SELECT 0 FROM pos_card_tran WHERE var_id = P1 AND var_status = 'Open') THEN
    CALL AME_PRO_POST_DOC('POS-CARD-TRAN', P1, P2, 2);
    INSERT INTO pos_card (var_id, dou_bal) SELECT var_ven_cus, dou_amt FROM pos_card_tran WHERE var_id = P1
      ON DUPLICATE KEY UPDATE dou_bal = pos_card.dou_bal + VALUES(dou_bal);
  END IF;
END$$

-- P2 = 0 takes card transaction P1 off its card's balance (1 puts it back)
CREATE PROCEDURE POS_PRO_CARD_TRAN_REVERSE(IN P1 VARCHAR(30), IN P2 INT)
BEGIN
  UPDATE pos_card C JOIN pos_card_tran T ON T.var_ven_cus = C.var_id
     SET C.dou_bal = C.dou_bal + IF(P2 = 1, T.dou_amt, -T.dou_amt) WHERE T.var_id = P1;
END$$

-- the payment status of the invoice: P2 itself (AP-IN, AR-IN) or the invoice the return P2 applies to;
-- Paid / Partial / Unpaid by the posted payments, returns and notes in currency P3 applied to it
CREATE PROCEDURE AME_PRO_UPDATE_PMT_STATUS(IN P1 VARCHAR(20), IN P2 VARCHAR(30), IN P3 VARCHAR(10))
BEGIN
  DECLARE inv VARCHAR(30);
  DECLARE paid DOUBLE;
  IF P1 LIKE 'AP-%' THEN
    SET inv = IF(P1 = 'AP-IN', P2, (SELECT var_ref FROM ame_ap_ret WHERE var_id = P2));
    SELECT COALESCE(SUM(dou_amt), 0) INTO paid FROM (SELECT var_ref, var_status, var_cur, dou_amt FROM ame_ap_py
      UNION ALL SELECT var_ref, var_status, var_cur, dou_amt FROM ame_ap_ret UNION ALL SELECT var_ref, var_status, var_cur, dou_amt FROM ame_ap_dn) D
     WHERE var_ref = inv AND var_status = 'Posted' AND var_cur = P3;
    UPDATE ame_ap_in SET var_pmt = IF(var_status <> 'Posted' OR paid = 0, 'Unpaid', IF(paid >= dou_amt, 'Paid', 'Partial')) WHERE var_id = inv;
  ELSE
    SET inv = IF(P1 = 'AR-IN', P2, (SELECT var_ref FROM ame_ar_ret WHERE var_id = P2));
    SELECT COALESCE(SUM(dou_amt), 0) INTO paid FROM (SELECT var_ref, var_status, var_cur, dou_amt FROM ame_ar_py
      UNION ALL SELECT var_ref, var_status, var_cur, dou_amt FROM ame_ar_ret UNION ALL SELECT var_ref, var_status, var_cur, dou_amt FROM ame_ar_cn) D
     WHERE var_ref = inv AND var_status = 'Posted' AND var_cur = P3;
    UPDATE ame_ar_in SET var_pmt = IF(var_status <> 'Posted' OR paid = 0, 'Unpaid', IF(paid >= dou_amt, 'Paid', 'Partial')) WHERE var_id = inv;
  END IF;
END$$

-- the documents (not Deleted) that apply to document P2, one a line; '' when none
CREATE FUNCTION AME_FUN_EDIT_VEN_CUS(P1 VARCHAR(20), P2 VARCHAR(30), P3 VARCHAR(30), P4 INT) RETURNS VARCHAR(2000)
READS SQL DATA
BEGIN
  RETURN COALESCE((SELECT GROUP_CONCAT(CONCAT(M, ' ', var_id) SEPARATOR '\r\n') FROM (
      SELECT 'AP-RET' AS M, var_id, var_ref, var_status FROM ame_ap_ret UNION ALL SELECT 'AP-DN', var_id, var_ref, var_status FROM ame_ap_dn
      UNION ALL SELECT 'AP-PY', var_id, var_ref, var_status FROM ame_ap_py UNION ALL SELECT 'AR-RET', var_id, var_ref, var_status FROM ame_ar_ret
      UNION ALL SELECT 'AR-CN', var_id, var_ref, var_status FROM ame_ar_cn UNION ALL SELECT 'AR-PY', var_id, var_ref, var_status FROM ame_ar_py
      UNION ALL SELECT IF(tin_type = 1, 'AR-RF', 'AP-RF'), var_id, var_ref, var_status FROM ame_refund) D
    WHERE var_ref = P2 AND var_status <> 'Deleted'), '');
END$$

-- the items that posting (P3 POST, *_SAVE_POST) or deleting the posting (DELETEPOST) of document P2 of
-- type P1 takes below zero: '' when none, or when STOCK_NEGATIVE allows it; P3 *_SAVE_POST answers
-- "message;flag" (flag 0 refuses, 1 asks) and also when negative stock is allowed
CREATE FUNCTION AME_FUN_ITEM_NEG(P1 VARCHAR(20), P2 VARCHAR(30), P3 VARCHAR(30)) RETURNS VARCHAR(2000)
READS SQL DATA
BEGIN
  DECLARE msg VARCHAR(2000);
  DECLARE allow INT DEFAULT NOT EXISTS (SELECT 0 FROM ame_sys_config WHERE var_id = 'STOCK_NEGATIVE' AND var_name = 'FALSE');
  SELECT GROUP_CONCAT(CONCAT(I.var_id, ' ', I.var_name, ': on hand ', I.dou_qoh, ', after ', I.dou_qoh + IF(P3 = 'DELETEPOST', -D.q, D.q)) SEPARATOR '\r\n')
    INTO msg FROM ame_mt_ite I JOIN (SELECT var_item, SUM(dou_qty) AS q FROM ame_doc_det WHERE var_mod = P1 AND var_id = P2 GROUP BY var_item) D
      ON D.var_item = I.var_id
   WHERE I.dou_qoh + IF(P3 = 'DELETEPOST', -D.q, D.q) < 0;
  IF msg IS NULL THEN RETURN ''; END IF;
  SET msg = CONCAT('These items would go below zero:\r\n', msg, '\r\n');
  IF P3 LIKE '%_SAVE_POST' THEN RETURN CONCAT(msg, ';', allow); END IF;
  RETURN IF(allow, '', msg);
END$$
DELIMITER ;

-- ============================================================================================
-- Controls and library dialogs: vendor/customer/item/employee finders (DIALOG, SHOW), the order
-- picker SYS_GEN (AP-PO, AR-SO and AR-IN orders), MyTree's favorites and the menu they come from.
-- ============================================================================================
CREATE TABLE ame_mt_ven (var_id VARCHAR(30) PRIMARY KEY, var_name VARCHAR(100), tin_inactive TINYINT DEFAULT 0, var_img VARCHAR(100));
CREATE TABLE ame_mt_cus LIKE ame_mt_ven;
INSERT INTO ame_mt_ven VALUES ('V001', 'Angkor Paper Supply', 0, 'V001.png'), ('V002', 'Mekong Office Furniture', 0, NULL), ('V003', 'Old Print House', 1, NULL);
INSERT INTO ame_mt_cus VALUES ('C001', 'Riverside Hotel', 0, NULL), ('C002', 'Golden Bakery', 0, NULL);
INSERT INTO ame_mt_ite (var_id, var_name) VALUES ('I001', 'A4 Paper Box'), ('I002', 'Office Chair'), ('I003', 'Desk Lamp');
INSERT INTO ame_mt_of (var_modid, var_name, var_type, tin_req, int_order) VALUES ('MT_VEN', 'Contact Person', 'TEXT', 1, 1),
  ('MT_VEN', 'Credit Limit', 'NUMBER', 0, 2), ('MT_VEN', 'Vendor Since', 'DATE', 0, 3),
  ('MT_VEN', 'Payment Method', 'LIST', 0, 4), ('MT_VEN', 'Region', 'PARENT LIST', 0, 5);
INSERT INTO ame_mt_of_list (int_ofid, var_value, var_name) VALUES (4, 'CASH', 'Cash'), (4, 'CHQ', 'Cheque'),
  (4, 'TT', 'Bank Transfer'), (5, 'PP', 'Phnom Penh'), (5, 'SR', 'Siem Reap'), (5, 'BB', 'Battambang');
INSERT INTO ame_sys_dialog VALUES ('AME_PRO_DIALOG_MT_VEN', 'Vendor Id;Vendor Name', ''), ('AME_PRO_DIALOG_MT_CUS', 'Customer Id;Customer Name', ''),
  ('AME_PRO_DIALOG_MT_ITE', 'Item Id;Item Name', ''), ('AME_PRO_DIALOG_MT_EMP', 'Employee Id;Employee Name', '');

-- purchase and sales orders (statuses as SYS_GEN lists them)
CREATE TABLE ame_ap_po (var_id VARCHAR(30) PRIMARY KEY, dat_date DATETIME, var_ven_cus VARCHAR(30), dou_amt DOUBLE DEFAULT 0,
  var_status VARCHAR(30) DEFAULT 'Open');
CREATE TABLE ame_ar_so LIKE ame_ap_po;
INSERT INTO ame_ap_po VALUES ('PO-0001', CURDATE() - INTERVAL 20 DAY, 'V001', 450, 'Open'),
  ('PO-0002', CURDATE() - INTERVAL 5 DAY, 'V001', 1200.5, 'Open'), ('PO-0003', CURDATE() - INTERVAL 40 DAY, 'V001', 300, 'Fully Received'),
  ('PO-0004', CURDATE(), 'V002', 2500, 'Open');
INSERT INTO ame_ar_so VALUES ('SO-0001', CURDATE() - INTERVAL 3 DAY, 'C001', 980, 'Open'), ('SO-0002', CURDATE(), 'C002', 150, 'Close - Won');

DELIMITER $$
-- P2 TRUE: active ones only
CREATE PROCEDURE AME_PRO_DIALOG_MT_VEN(IN int_offset INT, IN tin_count INT, IN var_column VARCHAR(50), IN P1 VARCHAR(100), IN P2 VARCHAR(10))
BEGIN
  DROP TEMPORARY TABLE IF EXISTS t_dialog;
  CREATE TEMPORARY TABLE t_dialog AS
  SELECT ROW_NUMBER() OVER (ORDER BY var_id) AS n, var_id AS k, var_id AS `Vendor Id`, var_name AS `Vendor Name`, var_img AS `Image Name`
    FROM ame_mt_ven
   WHERE (P2 <> 'TRUE' OR tin_inactive = 0) AND (tin_count = 1 OR IF(var_column = 'Vendor Name', var_name, var_id) LIKE CONCAT('%', P1, '%'));
  CALL ame_dialog_page(int_offset, tin_count, P1);
END$$

CREATE PROCEDURE AME_PRO_DIALOG_MT_CUS(IN int_offset INT, IN tin_count INT, IN var_column VARCHAR(50), IN P1 VARCHAR(100), IN P2 VARCHAR(10))
BEGIN
  DROP TEMPORARY TABLE IF EXISTS t_dialog;
  CREATE TEMPORARY TABLE t_dialog AS
  SELECT ROW_NUMBER() OVER (ORDER BY var_id) AS n, var_id AS k, var_id AS `Customer Id`, var_name AS `Customer Name`, var_img AS `Image Name`
    FROM ame_mt_cus
   WHERE (P2 <> 'TRUE' OR tin_inactive = 0) AND (tin_count = 1 OR IF(var_column = 'Customer Name', var_name, var_id) LIKE CONCAT('%', P1, '%'));
  CALL ame_dialog_page(int_offset, tin_count, P1);
END$$

CREATE PROCEDURE AME_PRO_DIALOG_MT_ITE(IN int_offset INT, IN tin_count INT, IN var_column VARCHAR(50), IN P1 VARCHAR(100), IN P2 VARCHAR(10), IN P3 VARCHAR(10))
BEGIN
  DROP TEMPORARY TABLE IF EXISTS t_dialog;
  CREATE TEMPORARY TABLE t_dialog AS
  SELECT ROW_NUMBER() OVER (ORDER BY var_id) AS n, var_id AS k, var_id AS `Item Id`, var_name AS `Item Name`, dou_qoh AS `On Hand`, var_img AS `Image Name`
    FROM ame_mt_ite
   WHERE tin_count = 1 OR IF(var_column = 'Item Name', var_name, var_id) LIKE CONCAT('%', P1, '%');
  CALL ame_dialog_page(int_offset, tin_count, P1);
END$$

CREATE PROCEDURE AME_PRO_DIALOG_MT_EMP(IN int_offset INT, IN tin_count INT, IN var_column VARCHAR(50), IN P1 VARCHAR(100), IN P2 VARCHAR(10), IN P3 VARCHAR(10))
BEGIN
  DROP TEMPORARY TABLE IF EXISTS t_dialog;
  CREATE TEMPORARY TABLE t_dialog AS
  SELECT ROW_NUMBER() OVER (ORDER BY var_id) AS n, var_id AS k, var_id AS `Employee Id`, var_name AS `Employee Name`, var_img AS `Image Name`
    FROM ame_mt_emp
   WHERE (P2 <> 'TRUE' OR tin_inactive = 0) AND (tin_count = 1 OR IF(var_column = 'Employee Name', var_name, var_id) LIKE CONCAT('%', P1, '%'));
  CALL ame_dialog_page(int_offset, tin_count, P1);
END$$

-- SYS_GEN: orders of module P1 for vendor/customer P2 with status P3 (All: any), inside dat_df..dat_dt
-- unless var_range is All; the first column is the tick box.
CREATE PROCEDURE AME_PRO_DIALOG_ORDER(IN var_column VARCHAR(50), IN var_range VARCHAR(50), IN dat_df DATETIME, IN dat_dt DATETIME,
  IN P1 VARCHAR(10), IN P2 VARCHAR(30), IN P3 VARCHAR(30), IN P4 VARCHAR(30))
BEGIN
  SELECT 0 AS tin_pick, var_id AS `Order No`, dat_date AS `Date`, var_status AS `Status`, dou_amt AS `Amount`
    FROM (SELECT 'AP-PO' AS var_mod, var_id, dat_date, var_ven_cus, var_status, dou_amt FROM ame_ap_po
          UNION ALL SELECT 'AR-SO', var_id, dat_date, var_ven_cus, var_status, dou_amt FROM ame_ar_so
          UNION ALL SELECT 'AR-IN', var_id, dat_date, var_ven_cus, var_status, dou_amt FROM ame_ar_in) o
   WHERE var_mod = P1 AND var_ven_cus = P2 AND (P3 = 'All' OR var_status = P3)
     AND (var_range = 'All' OR DATE(dat_date) BETWEEN DATE(dat_df) AND DATE(dat_dt))
   ORDER BY dat_date, var_id;
END$$
DELIMITER ;

-- the screens of the menu, and each user's favorites among them (int_sort: place in its group)
CREATE TABLE ame_sys_menu (var_cat VARCHAR(20), var_name VARCHAR(50), var_text VARCHAR(100), var_tag VARCHAR(50),
  var_status VARCHAR(30), int_sort INT, PRIMARY KEY (var_name, var_tag));
INSERT INTO ame_sys_menu VALUES ('GL', 'GL_JE', 'Make Journal Entry', 'GL_JE', 'Transactions', 1),
  ('GL', 'POST', 'Post Transactions', 'POST', 'Transactions', 2), ('GL', 'MT_ACC', 'Chart of Accounts', 'MT_ACC', 'Maintain', 3),
  ('GL', 'MT_CLA', 'Classes', 'MT_CLA', 'Maintain', 4), ('GL', 'GL_SET', 'GL Settings', 'GL_SET', 'Setting', 5),
  ('AP', 'AP_IN', 'Vendor Invoice', 'AP_IN', 'Transactions', 6), ('AP', 'AP_PY', 'Vendor Payment', 'AP_PY', 'Transactions', 7),
  ('AP', 'MT_VEN', 'Vendors', 'MT_VEN', 'Maintain', 8);
CREATE TABLE ame_sys_menu_fev (var_name VARCHAR(50), var_uid VARCHAR(50), var_text VARCHAR(100), int_sort INT, var_tag VARCHAR(50),
  var_status VARCHAR(30), PRIMARY KEY (var_uid, var_name, var_tag));
INSERT INTO ame_sys_adapter VALUES ('SYS_FEV', 'ame_sys_menu_fev', 1);

DELIMITER $$
-- screen P1 (tag P2) at the end of user P3's favorites of its group
CREATE PROCEDURE AME_PRO_SYS_ADD_FEV(IN P1 VARCHAR(50), IN P2 VARCHAR(50), IN P3 VARCHAR(50))
BEGIN
  INSERT IGNORE INTO ame_sys_menu_fev (var_name, var_uid, var_text, int_sort, var_tag, var_status)
  SELECT var_name, P3, var_text, (SELECT COALESCE(MAX(f.int_sort), 0) + 1 FROM ame_sys_menu_fev f WHERE f.var_uid = P3 AND f.var_status = m.var_status),
         var_tag, var_status
    FROM ame_sys_menu m WHERE var_name = P1 AND var_tag = P2;
END$$
DELIMITER ;
