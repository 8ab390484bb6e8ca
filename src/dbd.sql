-- Schema of dbd.mdb, the program's database (an SQLite file read through the ADO stand-in in
-- stubs/Windows). Dates are stored as Julian day numbers. Rebuild the empty file with
-- sqlite3 dbd.mdb < dbd.sql
CREATE TABLE cjj (pmid INTEGER, spid INTEGER, pmlx TEXT, pmjssj DATETIME, cjj REAL, lsjj REAL, lsjjsj DATETIME, spname TEXT, syzt TEXT, spzt INTEGER, pmz TEXT, pmzid TEXT, lrsj DATETIME, bzwg TEXT, fjqd TEXT, yuanjia REAL, zhekou REAL, beijianid TEXT, sfgm TEXT);
CREATE INDEX cjj_pmid ON cjj (pmid);
CREATE INDEX cjj_spid ON cjj (spid);
CREATE TABLE zgcj (gjc TEXT, zgcj REAL, rq DATETIME);
