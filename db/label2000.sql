-- Print template RPT\label2000.mdb (Jet .mdb stand-in: an SQLite file): the tables the program fills before it hands the
-- file to the report program. Make it with:  sqlite3 RPT/label2000.mdb < db/label2000.sql
-- [設定] receives the print request (Set1 1 print / 2 preview, Set2 report name, Set3 font, Set4 copies).
BEGIN;
CREATE TABLE [設定] (Set1 text(255), Set2 text(255), Set3 text(255), Set4 text(255));
-- あて名 (post, two address lines of two parts, name)
CREATE TABLE atena_sheet (
  post text(255),
  add1_1 text(255),
  add1_2 text(255),
  add2_1 text(255),
  add2_2 text(255),
  na1 text(255)
);
-- ラベル (SORT is the print order)
CREATE TABLE label_sheet (SORT INTEGER,
  SORT2 text(255),
  L_key0 text(255),
  L_key1 text(255),
  L_key2 text(255),
  L_key3 text(255),
  L_key4 text(255),
  L_key5 text(255),
  L_key6 text(255)
);
COMMIT;
