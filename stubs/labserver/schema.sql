-- schema.sql: tables of the lab web service stand-in (written for this project); run once on a new db.
CREATE TABLE users(userid TEXT PRIMARY KEY, password TEXT, pcucode TEXT);
CREATE TABLE pcu(pcucode TEXT PRIMARY KEY, pcuname TEXT);
CREATE TABLE pttype(pttype TEXT PRIMARY KEY, name TEXT);
CREATE TABLE patient(hn TEXT PRIMARY KEY, cid TEXT, pname TEXT, fname TEXT, lname TEXT, pttype TEXT, male TEXT, brthdate TEXT);
CREATE TABLE lab(labcode TEXT PRIMARY KEY, labname TEXT, typelab TEXT);
CREATE TABLE labroutein(typelab TEXT, labcode TEXT);
CREATE TABLE setting(name TEXT PRIMARY KEY, value TEXT);
CREATE TABLE ovst(vn INTEGER PRIMARY KEY AUTOINCREMENT, hn TEXT, vstdttm TEXT, cln TEXT, pttype TEXT, register TEXT, bw TEXT, height TEXT, labtype TEXT, ga TEXT, pcucode TEXT, userid TEXT);
CREATE TABLE oday(tablename TEXT, vn INTEGER, hn TEXT, fname TEXT, lname TEXT, male TEXT, age TEXT, pttype TEXT, vsttime TEXT);
CREATE TABLE lbbk(ln INTEGER PRIMARY KEY AUTOINCREMENT, labcode TEXT, vn INTEGER, hn TEXT, vstdttm TEXT, requestby TEXT, reportby TEXT, senddate TEXT, sendtime TEXT, pttype TEXT, labgroup TEXT);
CREATE TABLE labresult(ln INTEGER, item TEXT, result TEXT);
CREATE INDEX ovst_hn ON ovst(hn, vstdttm);
CREATE INDEX lbbk_vn ON lbbk(vn);
CREATE INDEX lbbk_hn ON lbbk(hn);
CREATE INDEX labresult_ln ON labresult(ln);
