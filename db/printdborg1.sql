-- Print template RPT\printdborg1.mdb (Jet .mdb stand-in: an SQLite file): the tables the program fills before it hands the
-- file to the report program. Make it with:  sqlite3 RPT/printdborg1.mdb < db/printdborg1.sql
-- [設定] receives the print request (Set1 1 print / 2 preview, Set2 report name, Set3 font, Set4 copies).
BEGIN;
CREATE TABLE [設定] (Set1 text(255), Set2 text(255), Set3 text(255), Set4 text(255));
CREATE TABLE snk_com (
  lp_key text(255),
  lp_wk text(255),
  lp_wk1 text(255),
  lp_wk2 text(255),
  lp_wk3 text(255),
  lp_wk4 text(255),
  lp_wk5 text(255),
  lp_wk6 text(255)
);
-- 二重登録通知書
CREATE TABLE snklp02new (
  lp_wkey text(255),
  lp_wk text(255),
  lp_sday text(255),
  lp_kday text(255),
  lp_sen text(255),
  lp_kanji text(255),
  lp_kana text(255),
  lp_bday text(255),
  lp_sex text(255),
  lp_ad text(255),
  lp_jday text(255),
  lp_mcity text(255),
  lp_yotei text(255),
  lp_tona text(255),
  lp_jr text(255),
  lp_ido0 text(255),
  lp_ido1 text(255),
  lp_tj text(255),
  lp_jrna text(255),
  lp_pj text(255),
  lp_muban text(255),
  lp_tenad text(255),
  lp_fkbn text(255),
  lp_sot text(255),
  lp_to text(255),
  lp_kojin text(255),
  lp_ju text(255)
);
-- 代理投票事務処理簿
CREATE TABLE TBL_SNKP211k (
  TP_PrnDay text(255),
  TP_TOKn text(255),
  TP_TOK text(255),
  TP_s_key text(255),
  TP_kana text(255),
  TP_kanji text(255),
  TP_sex text(255),
  TP_hoj1 text(255),
  TP_hoj2 text(255),
  TP_jiyu text(255),
  TP_SENK1 text(255),
  TP_SENK2 text(255),
  TP_SENK3 text(255),
  TP_SENK4 text(255),
  TP_SENK5 text(255),
  TP_SENK6 text(255),
  TP_SENK7 text(255)
);
COMMIT;
