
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
CREATE TABLE ame_mt_ite (var_id VARCHAR(30) PRIMARY KEY, var_name VARCHAR(100), dou_qoh DOUBLE DEFAULT 0);

-- Masters written by MT_ACC, MT_CLA and MT_EXC_RAT (the journal entry's own definitions come first)
CREATE TABLE IF NOT EXISTS ame_mt_acc (var_id VARCHAR(30) PRIMARY KEY, var_name VARCHAR(100),
  var_cur VARCHAR(10), tin_inactive TINYINT DEFAULT 0);
CREATE TABLE IF NOT EXISTS ame_mt_cla (var_id VARCHAR(30) PRIMARY KEY, var_name VARCHAR(100),
  tin_inactive TINYINT DEFAULT 0);
CREATE TABLE IF NOT EXISTS ame_mt_exc_rat (var_cur VARCHAR(10), var_mod VARCHAR(10), dat_date DATE,
  dou_rate DOUBLE, PRIMARY KEY (var_cur, var_mod, dat_date));
