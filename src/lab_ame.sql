
-- == journal entry (GL_JE): entries, accounts, classes, currencies, rates, prefixes, dialogs ==
-- tin_def marks the home currency (TINYINT(1) reads as a Boolean)
CREATE TABLE ame_mt_cur (var_id VARCHAR(10) PRIMARY KEY, var_name VARCHAR(100), int_dec_amt INT DEFAULT 2,
  int_dec_rate INT DEFAULT 6, tin_def TINYINT(1) DEFAULT 0);
INSERT INTO ame_mt_cur VALUES ('USD', 'US Dollar', 2, 6, 1), ('EUR', 'Euro', 2, 6, 0);
-- dou_rate: home currency for one unit of var_cur, in module var_mod (AP, AR, CB, GL), from dat_date on
CREATE TABLE ame_mt_exc_rat (var_cur VARCHAR(10), var_mod VARCHAR(10), dat_date DATE, dou_rate DOUBLE,
  PRIMARY KEY (var_cur, var_mod, dat_date));
INSERT INTO ame_mt_exc_rat VALUES ('EUR', 'GL', '2000-01-01', 1.1);
CREATE TABLE ame_mt_acc (var_id VARCHAR(50) PRIMARY KEY, var_name VARCHAR(255), var_cur VARCHAR(10), tin_inactive TINYINT DEFAULT 0);
INSERT INTO ame_mt_acc (var_id, var_name, var_cur) VALUES ('1000', 'Cash', 'USD'), ('1100', 'Bank EUR', 'EUR'),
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
  ('AME_PRO_DIALOG_MT_ACC', 'Account Id;Account Name;Currency', ''), ('AME_PRO_DIALOG_MT_CLA', 'Class Id;Class Name', '');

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
