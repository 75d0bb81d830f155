-- Print template RPT\tellacp2K.mdb (Jet .mdb stand-in: an SQLite file): the tables the program fills before it hands the
-- file to the report program. Make it with:  sqlite3 RPT/tellacp2K.mdb < db/tellacp2K.sql
-- [設定] receives the print request (Set1 1 print / 2 preview, Set2 report name, Set3 font, Set4 copies).
BEGIN;
CREATE TABLE [設定] (Set1 text(255), Set2 text(255), Set3 text(255), Set4 text(255));
-- 入場券再発行 (TP_s_sen_se1.. hold the election names; one more column than elections is looked for)
CREATE TABLE TBL_SNKP210a (
  TP_SORT text(255),
  TP_s_key text(255),
  TP_d_TOHYO text(255),
  TP_d_BOS text(255),
  TP_d_PAGE text(255),
  TP_d_GYO text(255),
  TP_d_CHIKU_CD text(255),
  TP_d_CHIKU text(255),
  TP_d_kana text(255),
  TP_d_kanji text(255),
  TP_d_bday text(255),
  TP_d_sex text(255),
  TP_d_ad1 text(255),
  TP_d_ad2 text(255),
  TP_d_post text(255),
  TP_d_Setai text(255),
  TP_THO text(255),
  TP_THO_ad1 text(255),
  TP_THO_ad2 text(255),
  TP_SYO_YMD text(255),
  TP_PRINT_YMD text(255),
  TP_JITI text(255),
  TP_s_sen_se1 text(255),
  TP_s_sen_se2 text(255),
  TP_s_sen_se3 text(255),
  TP_s_sen_se4 text(255),
  TP_s_sen_se5 text(255),
  TP_s_sen_se6 text(255),
  TP_s_sen_se7 text(255),
  TP_s_sen_se8 text(255),
  TP_s_sen_se9 text(255),
  TP_s_sen_se10 text(255)
);
COMMIT;
