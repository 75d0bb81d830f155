-- Print template RPT\printdborg6.mdb (Jet .mdb stand-in: an SQLite file): the tables the program fills before it hands the
-- file to the report program. Make it with:  sqlite3 RPT/printdborg6.mdb < db/printdborg6.sql
-- [設定] receives the print request (Set1 1 print / 2 preview, Set2 report name, Set3 font, Set4 copies).
BEGIN;
CREATE TABLE [設定] (Set1 text(255), Set2 text(255), Set3 text(255), Set4 text(255));
-- 二重登録一括
CREATE TABLE TBL_NijuuTourokuIkkatu (
  lp_order text(255),
  lp_check text(255),
  lp_kubun text(255),
  lp_meibo text(255),
  lp_kojin text(255),
  lp_kana text(255),
  lp_kanji text(255),
  lp_sex text(255),
  lp_bday text(255),
  lp_ad1 text(255),
  lp_mad1 text(255),
  lp_sday text(255),
  lp_hdayw text(255),
  lp_mdayw text(255),
  lp_masshou text(255),
  lp_jichitai text(255),
  lp_kensuu text(255),
  lp_flg1 text(255)
);
COMMIT;
