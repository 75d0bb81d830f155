-- The empty main database (Jet .mdb stand-in: an SQLite file) with the base tables and saved queries (views) that
-- the program reads and does not create itself. Make it with:  sqlite3 <name>.mdb < db/main.sql
-- Types are Jet's names (text(n), byte, short, INTEGER = Jet Long, date ...); the OleDb stand-in returns Jet's CLR
-- types for them. Text compares without regard to case, as in Jet (COLLATE NOCASE).
-- Tables the program creates or rebuilds itself at login are not here: 投票区情報, 開票区情報, 選挙区情報, 受付場所情報,
-- 行政区情報, 選挙区内開票区情報, 行政区内開票区情報, 受付可能開票区情報, 共通投票所情報, 共通投票所投票区情報,
-- 選挙人属性管理情報, 一括登録４抹情報; nor the views it creates on every kind: 入場券再発行理由マスタ, 自治体情報マスタ,
-- 執行日別施設別不在交付件数, 自治会マスタ. The column 投票情報.引続き証明持参者 is added by the program too.
BEGIN;

CREATE TABLE 汎用マスタ (
  ID text(5) COLLATE NOCASE NOT NULL, 設定端末 text(20) COLLATE NOCASE, CodeI byte, CodeS text(20) COLLATE NOCASE,
  DataI short, DataS text(255) COLLATE NOCASE, DataD date, UpdateTime date, UpdateUser text(20) COLLATE NOCASE);
CREATE INDEX IX_汎用マスタ ON 汎用マスタ (ID, CodeI, CodeS);

CREATE TABLE TORMEDEX (
  c_id text(2) COLLATE NOCASE NOT NULL, c_key text(20) COLLATE NOCASE, c_skey text(20) COLLATE NOCASE, c_data text(255) COLLATE NOCASE,
  c_wk text(255) COLLATE NOCASE, c_swk text(255) COLLATE NOCASE, c_ad text(255) COLLATE NOCASE, c_seki text(255) COLLATE NOCASE,
  c_scd text(20) COLLATE NOCASE, c_ad1 text(255) COLLATE NOCASE, c_ad2 text(255) COLLATE NOCASE);
CREATE INDEX IX_TORMEDEX ON TORMEDEX (c_id, c_key, c_skey);

CREATE TABLE ホスト連携情報 (
  c_id text(2) COLLATE NOCASE NOT NULL, c_key text(20) COLLATE NOCASE, c_skey text(20) COLLATE NOCASE, c_data text(255) COLLATE NOCASE,
  c_wk text(255) COLLATE NOCASE, c_swk text(255) COLLATE NOCASE, c_ad text(255) COLLATE NOCASE, c_seki text(255) COLLATE NOCASE,
  c_scd text(20) COLLATE NOCASE, c_ad1 text(255) COLLATE NOCASE, c_ad2 text(255) COLLATE NOCASE);

CREATE TABLE 選挙人台帳 (
  個人番号 decimal(19,0) NOT NULL, 名簿区分 text(14) COLLATE NOCASE NOT NULL, 執行日 date NOT NULL,
  投票区コード text(10) COLLATE NOCASE, 簿冊番号 INTEGER, 頁番号 INTEGER, 行番号 INTEGER, 性別 byte,
  カナ氏名 text(100) COLLATE NOCASE, 漢字氏名 text(100) COLLATE NOCASE, 通称名 text(100) COLLATE NOCASE, 通称名カナ text(100) COLLATE NOCASE,
  生年月日 INTEGER, 郵便番号 text(7) COLLATE NOCASE, 住所コード text(20) COLLATE NOCASE, 現住所１ text(120) COLLATE NOCASE,
  現住所２ text(120) COLLATE NOCASE, 世帯コード text(20) COLLATE NOCASE, 世帯主名 text(100) COLLATE NOCASE, 続柄コード text(10) COLLATE NOCASE,
  住定事由コード text(10) COLLATE NOCASE, 消除事由コード text(10) COLLATE NOCASE, 国籍区分 text(10) COLLATE NOCASE, 資格区分 text(10) COLLATE NOCASE,
  登録日 INTEGER, 転入日 INTEGER, 転入届出日 INTEGER, 再転入回復日 INTEGER,
  前住所自治体コード text(10) COLLATE NOCASE, 前住所郵便番号 text(7) COLLATE NOCASE, 前住所１ text(120) COLLATE NOCASE, 前住所２ text(120) COLLATE NOCASE,
  異動先自治体コード text(10) COLLATE NOCASE, 異動先郵便番号 text(7) COLLATE NOCASE, 異動先住所１ text(120) COLLATE NOCASE, 異動先住所２ text(120) COLLATE NOCASE,
  選挙人属性 text(14) COLLATE NOCASE, 特定外字フラグ text(1) COLLATE NOCASE, バーコード text(50) COLLATE NOCASE,
  在宅代理補助者氏名 text(100) COLLATE NOCASE, 在外選挙人証番号 text(50) COLLATE NOCASE, 在外選挙人証画像パス text(255) COLLATE NOCASE,
  修正日 date, 修正理由 text(14) COLLATE NOCASE, メモ memo COLLATE NOCASE,
  予備１ text(200) COLLATE NOCASE, 予備２ text(200) COLLATE NOCASE, 予備３ text(200) COLLATE NOCASE, 予備４ text(200) COLLATE NOCASE,
  UpdateTime date, UpdateUser text(20) COLLATE NOCASE,
  PRIMARY KEY (個人番号, 名簿区分, 執行日));
CREATE INDEX IX_選挙人台帳 ON 選挙人台帳 (執行日, 投票区コード, 簿冊番号, 頁番号, 行番号);

CREATE TABLE 選挙人台帳付帯情報 (
  個人番号 decimal(19,0) NOT NULL, 名簿区分 text(14) COLLATE NOCASE NOT NULL, 執行日 date NOT NULL,
  項目１ text(255) COLLATE NOCASE, 項目２ text(255) COLLATE NOCASE, 項目３ text(255) COLLATE NOCASE, 項目４ text(255) COLLATE NOCASE,
  項目５ text(255) COLLATE NOCASE, 項目６ text(255) COLLATE NOCASE, 項目７ text(255) COLLATE NOCASE, 項目８ text(255) COLLATE NOCASE,
  項目９ text(255) COLLATE NOCASE, 項目１０ text(255) COLLATE NOCASE, UpdateTime date, UpdateUser text(20) COLLATE NOCASE,
  PRIMARY KEY (個人番号, 名簿区分, 執行日));

CREATE TABLE 選挙人異動情報 (
  個人番号 decimal(19,0) NOT NULL, 名簿区分 text(14) COLLATE NOCASE NOT NULL, 執行日 date NOT NULL,
  異動日 INTEGER, 異動事由種別 byte, 異動事由コード INTEGER, 異動届出日 INTEGER, 異動処理日 date, 異動修正区分 text(1) COLLATE NOCASE,
  UpdateTime date, UpdateUser text(20) COLLATE NOCASE);
CREATE INDEX IX_選挙人異動情報 ON 選挙人異動情報 (個人番号, 名簿区分, 執行日);

CREATE TABLE 入場券返送情報 (
  個人番号 decimal(19,0) NOT NULL, 名簿区分 text(14) COLLATE NOCASE NOT NULL, 執行日 date NOT NULL,
  入場券返送理由 text(14) COLLATE NOCASE, 入場券返送日 date, 問い合わせ日 date, 入場券再発行理由 text(14) COLLATE NOCASE, 入場券再発行日 date,
  UpdateTime date, UpdateUser text(20) COLLATE NOCASE);
CREATE INDEX IX_入場券返送情報 ON 入場券返送情報 (個人番号, 名簿区分, 執行日);

CREATE TABLE 選挙情報 (
  ID INTEGER NOT NULL PRIMARY KEY, 執行日 date, 選挙種別 text(14) COLLATE NOCASE, 選挙正式名称 text(200) COLLATE NOCASE,
  選挙名称 text(100) COLLATE NOCASE, 選挙略称 text(20) COLLATE NOCASE, 公示告示日 date, 在外交付開始日 date, 交付開始日 date, 交付終了日 date,
  受理開始日 date, 期日前開始日 date, 登録基準日 date, 執行日満年齢 INTEGER, UpdateTime date, UpdateUser text(20) COLLATE NOCASE);

CREATE TABLE 投票情報 (
  個人番号 decimal(19,0) NOT NULL, 名簿区分 text(14) COLLATE NOCASE NOT NULL, 執行日 date NOT NULL, 選挙ID INTEGER NOT NULL,
  処理ID INTEGER, 取消日時 date, 受付区分 text(2) COLLATE NOCASE, 投票状態 text(2) COLLATE NOCASE, 投票事由 text(2) COLLATE NOCASE,
  名簿対照処理日時 date, 名簿対照処理端末 text(20) COLLATE NOCASE, 投票日 date, 投票方法 text(1) COLLATE NOCASE, 投票結果 text(1) COLLATE NOCASE,
  投票場所 text(10) COLLATE NOCASE, 投票処理日時 date, 投票処理端末 text(20) COLLATE NOCASE,
  不在請求日 date, 不在請求方法 text(1) COLLATE NOCASE, 不在請求者区分 text(1) COLLATE NOCASE,
  不在交付日 date, 不在交付方法 text(1) COLLATE NOCASE, 不在交付場所 text(10) COLLATE NOCASE, 不在交付処理日時 date, 不在交付処理端末 text(20) COLLATE NOCASE,
  不在受理日 date, 不在受理方法 text(1) COLLATE NOCASE, 不在受理結果 text(1) COLLATE NOCASE, 不在受理場所 text(10) COLLATE NOCASE,
  不在受理処理日時 date, 不在受理処理端末 text(20) COLLATE NOCASE, 不在証明書発行 text(1) COLLATE NOCASE,
  投票立会人１ text(64) COLLATE NOCASE, 投票立会人２ text(64) COLLATE NOCASE, 代理事由 text(2) COLLATE NOCASE,
  代理補助者氏名１ text(64) COLLATE NOCASE, 代理補助者氏名２ text(64) COLLATE NOCASE,
  返票事由 text(2) COLLATE NOCASE, 返票受付日 date, 返票受付場所 text(10) COLLATE NOCASE, 返票受付処理日時 date, 返票受付処理端末 text(20) COLLATE NOCASE,
  拒否理由 text(1) COLLATE NOCASE, 不在施設番号 text(7) COLLATE NOCASE,
  不在交付一括処理ID INTEGER, 不在受理一括処理ID INTEGER, 不在返票一括処理ID INTEGER, カウンタ INTEGER,
  滞在地転送先郵便番号 text(7) COLLATE NOCASE, 滞在地転送先住所１ text(64) COLLATE NOCASE, 滞在地転送先住所２ text(64) COLLATE NOCASE,
  UpdateTime date, UpdateUser text(20) COLLATE NOCASE);
CREATE INDEX IX_投票情報 ON 投票情報 (個人番号, 名簿区分, 執行日, 選挙ID);

CREATE TABLE 署名簿情報 (
  個人番号 decimal(19,0) NOT NULL, 名簿区分 text(14) COLLATE NOCASE NOT NULL, 執行日 date NOT NULL,
  簿冊番号 INTEGER, 頁番号 INTEGER, 行番号 INTEGER, 照合 INTEGER, 署名簿受付日 date, 受付場所 text(10) COLLATE NOCASE, 署名簿記入日 date,
  処理ID INTEGER, 署名簿処理端末 text(20) COLLATE NOCASE, UpdateTime date, UpdateUser text(20) COLLATE NOCASE);

CREATE TABLE 照合マスタ (
  ID text(5) COLLATE NOCASE, CodeI byte NOT NULL, CodeS text(100) COLLATE NOCASE, UpdateTime date, UpdateUser text(20) COLLATE NOCASE);

CREATE TABLE ユーザー情報 (
  ID text(20) COLLATE NOCASE NOT NULL PRIMARY KEY, パスワード text(20), グループ text(20) COLLATE NOCASE,
  担当者コード text(20) COLLATE NOCASE, 担当者名 text(40) COLLATE NOCASE, 組織コード text(20) COLLATE NOCASE, 組織名 text(40) COLLATE NOCASE,
  役職コード text(20) COLLATE NOCASE, 役職名 text(40) COLLATE NOCASE, 設定端末 text(20) COLLATE NOCASE, UpdateTime date, UpdateUser text(20) COLLATE NOCASE);

-- One short column per control field of UserAccount.getGroupTableControlFieldNames, as the program itself builds it.
CREATE TABLE グループ情報 (
  グループ text(20) COLLATE NOCASE NOT NULL PRIMARY KEY, レベル byte NOT NULL,
  [R期日前受付] short NOT NULL, [R期日前代理登録] short NOT NULL, [R期日前入場券再発行] short NOT NULL, [R期日前返票] short NOT NULL,
  [R期日前投票状況] short NOT NULL, [R期日前日別集計総括表] short NOT NULL, [R当日投票受付] short NOT NULL, [R当日代理登録] short NOT NULL,
  [R当日入場券再発行] short NOT NULL, [R当日返票] short NOT NULL, [R入場券返戻] short NOT NULL, [R入場券返戻世帯] short NOT NULL,
  [R入場券返戻一括] short NOT NULL, [R不在受付] short NOT NULL, [R不在交付滞在地] short NOT NULL, [R不在交付施設] short NOT NULL,
  [R不在交付施設一括] short NOT NULL, [R不在交付郵便] short NOT NULL, [R不在交付船員（登録地）] short NOT NULL, [R不在交付船員（指定港）] short NOT NULL,
  [R不在交付国外] short NOT NULL, [R不在一般受理] short NOT NULL, [R不在受理施設一括] short NOT NULL, [R不在受理船員（指定港）] short NOT NULL,
  [R不在受理船員（洋上）] short NOT NULL, [R不在受理南極] short NOT NULL, [R不在返票] short NOT NULL, [R情報修正] short NOT NULL,
  [Rマスタ登録] short NOT NULL, [Rホスト連携] short NOT NULL, [Rサーバー管理] short NOT NULL, [R帳票] short NOT NULL,
  [Rバーコード設計] short NOT NULL, [Rラベル設計] short NOT NULL, [Rメッセージ設定] short NOT NULL, [R受付画面制御] short NOT NULL,
  [Rアカウント設定] short NOT NULL, [R動作区分] short NOT NULL, [R詳細設定] short NOT NULL, [R端末情報登録] short NOT NULL,
  [R期日前受付場所別投票状況] short NOT NULL,
  UpdateTime date, UpdateUser text(20) COLLATE NOCASE);

CREATE TABLE メッセージマスタ (
  ID short NOT NULL, 画面種別 byte NOT NULL, 表示状態 byte, メッセージ memo, アイコン種別 byte, アイコンファイルパス text(255),
  フラッシュ回数 byte, フラッシュ間隔 short, フラッシュ色1 INTEGER, フラッシュ色2 INTEGER, 音声種別 byte, 音声ファイルパス text(255),
  ボックスタイトル text(255), ボックス背景色 INTEGER, ボックス文字色 INTEGER, UpdateTime date, UpdateUser text(20) COLLATE NOCASE,
  PRIMARY KEY (ID, 画面種別));

CREATE TABLE KEN_add (
  ID INTEGER, f1 INTEGER, f2 text(5) COLLATE NOCASE, f3 text(7) COLLATE NOCASE, f4 text(255) COLLATE NOCASE,
  f5 text(255) COLLATE NOCASE, f6 text(255) COLLATE NOCASE, f7 text(255) COLLATE NOCASE, f8 text(255) COLLATE NOCASE, f9 text(255) COLLATE NOCASE,
  f10 INTEGER, f11 INTEGER, f12 INTEGER, f13 INTEGER, f14 INTEGER, f15 INTEGER);
CREATE TABLE KEN_add2 (
  h1 text(20) COLLATE NOCASE, h2 text(255) COLLATE NOCASE, h3 text(255) COLLATE NOCASE, h4 text(255) COLLATE NOCASE,
  h5 text(255) COLLATE NOCASE, h6 text(255) COLLATE NOCASE, h7 text(255) COLLATE NOCASE);
CREATE TABLE 銀行マスタ (
  銀行コード text(4) COLLATE NOCASE, 支店コード text(3) COLLATE NOCASE, 銀行名 text(100) COLLATE NOCASE, 支店名 text(100) COLLATE NOCASE,
  銀行名カナ text(100) COLLATE NOCASE, 支店名カナ text(100) COLLATE NOCASE);

CREATE TABLE ホスト取込設定情報 (
  レイアウト番号 INTEGER, 項目コード text(10) COLLATE NOCASE, DataI INTEGER, DataS text(255), DataD date, UpdateTime date, UpdateUser text(20) COLLATE NOCASE);
CREATE TABLE ホスト取込項目情報 (
  レイアウト番号 INTEGER, 項目コード text(10) COLLATE NOCASE, 型詳細コード text(10) COLLATE NOCASE, 開始位置 INTEGER, 桁数 INTEGER,
  フラグ事項 text(255), UpdateTime date, UpdateUser text(20) COLLATE NOCASE);
CREATE TABLE ホスト転送設定情報 (
  レイアウト番号 INTEGER, 項目コード INTEGER, DataI INTEGER, DataS text(255), DataD date, UpdateTime date, UpdateUser text(20) COLLATE NOCASE);
CREATE TABLE ホスト転送項目情報 (
  レイアウト番号 INTEGER, 項目ID INTEGER, 変換区分 text(10) COLLATE NOCASE, 桁数 INTEGER, 選挙番号 INTEGER, フィールド名 text(255),
  フラグ text(255), フラグON値 text(255), フラグOFF値 text(255), UpdateTime date, UpdateUser text(20) COLLATE NOCASE);
CREATE TABLE 外字変換マスタ (
  外字ID INTEGER, 外字 text(10), 外字コード text(20) COLLATE NOCASE, 正字 text(10), 正字コード text(20) COLLATE NOCASE, メモ text(255),
  UpdateTime date, UpdateUser text(20) COLLATE NOCASE);

CREATE TABLE 投票立会人情報 (
  選挙ID INTEGER, 投票日 date, 投票場所 text(10) COLLATE NOCASE, 立会人ID INTEGER, 立会人名 text(64) COLLATE NOCASE, 選任種別 INTEGER,
  選任年月日 date, 党派名 text(64) COLLATE NOCASE, 立会開始 date, 立会終了 date, 参会時刻 date, 辞職時刻 date, 辞職事由 text(255),
  UpdateTime date, UpdateUser text(20) COLLATE NOCASE);
CREATE TABLE 投票者数情報 (
  選挙ID INTEGER, 投票日 date, 投票場所 text(10) COLLATE NOCASE, 選挙区コード text(5) COLLATE NOCASE, 種別 INTEGER, 性別 byte, 投票者数 INTEGER,
  UpdateTime date, UpdateUser text(20) COLLATE NOCASE);
CREATE TABLE 投票録情報 (
  選挙ID INTEGER, 投票日 date, 投票場所 text(10) COLLATE NOCASE, 開設場所 text(255), 投票開始 date, 投票終了 date,
  従事者数選管 INTEGER, 従事者数職員 INTEGER, 従事者数他 INTEGER, 従事者数計 INTEGER, 確認者住所 text(255), 確認者氏名 text(64),
  UpdateTime date, UpdateUser text(20) COLLATE NOCASE);
CREATE TABLE 投票録投票者情報 (
  選挙ID INTEGER, 投票日 date, 投票場所 text(10) COLLATE NOCASE, 項目ID INTEGER, 投票者ID INTEGER, 投票区コード text(10) COLLATE NOCASE,
  簿冊番号 INTEGER, 頁番号 INTEGER, 行番号 INTEGER, 氏名 text(100), 事由 text(255), 補助者１ text(64), 補助者２ text(64),
  UpdateTime date, UpdateUser text(20) COLLATE NOCASE);
CREATE TABLE 投票録集計情報 (
  選挙ID INTEGER, 投票日 date, 投票場所 text(10) COLLATE NOCASE, 項目ID INTEGER, 集計数男 INTEGER, 集計数女 INTEGER,
  UpdateTime date, UpdateUser text(20) COLLATE NOCASE);

CREATE TABLE 前日補正情報 (
  ID text(2) COLLATE NOCASE, 項目1 text(255) COLLATE NOCASE, 項目2 text(255) COLLATE NOCASE, 項目3 text(255) COLLATE NOCASE,
  UpdateTime date, UpdateUser text(20) COLLATE NOCASE);
CREATE TABLE 施設情報 (
  施設コード text(10) COLLATE NOCASE, 施設名 text(200) COLLATE NOCASE, 投票所名 text(200) COLLATE NOCASE, 開設時間帯 text(80) COLLATE NOCASE,
  住所 text(200) COLLATE NOCASE, 電話番号 text(20) COLLATE NOCASE, FAX番号 text(20) COLLATE NOCASE, 開票区コード text(5) COLLATE NOCASE,
  指定施設 byte, 検索時背景色 INTEGER, UpdateTime date, UpdateUser text(20) COLLATE NOCASE);

-- Saved queries over TORMEDEX (by c_id); the program writes through some of them.
CREATE VIEW 目次マスタ AS SELECT * FROM TORMEDEX WHERE c_id = '00';
CREATE VIEW 投票方法マスタ AS SELECT * FROM TORMEDEX WHERE c_id = '03';
CREATE VIEW 投票事由マスタ AS SELECT * FROM TORMEDEX WHERE c_id = '04';
CREATE VIEW 施設分類マスタ AS SELECT * FROM TORMEDEX WHERE c_id = '07';
CREATE VIEW 施設マスタ AS SELECT * FROM TORMEDEX WHERE c_id = '08';
CREATE VIEW 請求区分マスタ AS SELECT * FROM TORMEDEX WHERE c_id = '09';
CREATE VIEW 投票状態マスタ AS SELECT * FROM TORMEDEX WHERE c_id = '12';
CREATE VIEW 入場券返送理由マスタ AS SELECT * FROM TORMEDEX WHERE c_id = '13';
CREATE VIEW 修正理由マスタ AS SELECT * FROM TORMEDEX WHERE c_id = '14';
CREATE VIEW 選挙人属性マスタ AS SELECT * FROM TORMEDEX WHERE c_id = '15';
CREATE VIEW 施設区分マスタ AS SELECT * FROM TORMEDEX WHERE c_id = '16';
CREATE VIEW 選挙区分マスタ AS SELECT * FROM TORMEDEX WHERE c_id = '21';
CREATE VIEW 名簿区分マスタ AS SELECT * FROM TORMEDEX WHERE c_id = '25';
CREATE VIEW 不在受理結果マスタ AS SELECT * FROM TORMEDEX WHERE c_id = '31';
CREATE VIEW 代理事由マスタ AS SELECT * FROM TORMEDEX WHERE c_id = '37';
CREATE VIEW 和暦マスタ AS SELECT * FROM TORMEDEX WHERE c_id = '38';
CREATE VIEW 続柄コードマスタ AS SELECT * FROM TORMEDEX WHERE c_id = 'A1';
CREATE VIEW 町丁目マスタ AS SELECT * FROM TORMEDEX WHERE c_id = 'A5';
CREATE VIEW 国籍区分マスタ AS SELECT * FROM TORMEDEX WHERE c_id = 'R1';
CREATE VIEW 選挙種別マスタ AS SELECT * FROM TORMEDEX WHERE c_id = 'R2';
CREATE VIEW 拒否理由マスタ AS SELECT * FROM TORMEDEX WHERE c_id = 'R3';
CREATE VIEW 不在請求者区分マスタ AS SELECT * FROM TORMEDEX WHERE c_id = 'R4';
CREATE VIEW 不在交付方法マスタ AS SELECT * FROM TORMEDEX WHERE c_id = 'R5';
CREATE VIEW 不在受理方法マスタ AS SELECT * FROM TORMEDEX WHERE c_id = 'R6';
CREATE VIEW 受付区分マスタ AS SELECT * FROM TORMEDEX WHERE c_id = 'R7';
CREATE VIEW 返票事由マスタ AS SELECT * FROM TORMEDEX WHERE c_id = 'R8';

-- Saved queries over 汎用マスタ (by ID).
CREATE VIEW 執行日IDマスタ AS SELECT * FROM 汎用マスタ WHERE ID = 'EXD00';
CREATE VIEW 管理マスタ AS SELECT * FROM 汎用マスタ WHERE ID = 'SET00';
CREATE VIEW 不可能選挙マスタ AS SELECT * FROM 汎用マスタ WHERE ID = 'ELT00';
CREATE VIEW バーコード設計マスタ AS SELECT * FROM 汎用マスタ WHERE ID = 'BCD00';
CREATE VIEW ラベルレイアウトマスタ AS SELECT * FROM 汎用マスタ WHERE ID = 'LBL00';
CREATE VIEW ラベル項目マスタ AS SELECT * FROM 汎用マスタ WHERE ID = 'LBM00';
CREATE VIEW 帳票レイアウトマスタ AS SELECT * FROM 汎用マスタ WHERE ID = 'PLY00';
CREATE VIEW 年代マスタ AS SELECT * FROM 汎用マスタ WHERE ID = 'AGE10';
CREATE VIEW 投票状態抄本表記マスタ AS SELECT * FROM 汎用マスタ WHERE ID = 'TJO00';
CREATE VIEW 速報集計時刻マスタ AS SELECT * FROM 汎用マスタ WHERE ID = 'TIM10';
CREATE VIEW 速報集計時刻当日マスタ AS SELECT * FROM 汎用マスタ WHERE ID = 'TIM20';
CREATE VIEW F表記期日前マスタ AS SELECT * FROM 汎用マスタ WHERE ID = 'FNC10';
CREATE VIEW F表記当日マスタ AS SELECT * FROM 汎用マスタ WHERE ID = 'FNC20';
CREATE VIEW 期日前帳票リスト関連マスタ AS SELECT * FROM 汎用マスタ WHERE ID = 'PBT01';
CREATE VIEW 期日前帳票統計関連マスタ AS SELECT * FROM 汎用マスタ WHERE ID = 'PBT02';
CREATE VIEW 期日前帳票提出書類関連マスタ AS SELECT * FROM 汎用マスタ WHERE ID = 'PBT03';
CREATE VIEW 期日前帳票その他関連マスタ AS SELECT * FROM 汎用マスタ WHERE ID = 'PBT04';
CREATE VIEW 期日前帳票カスタマイズ関連マスタ AS SELECT * FROM 汎用マスタ WHERE ID = 'PBT05';
CREATE VIEW 当日帳票状況関連マスタ AS SELECT * FROM 汎用マスタ WHERE ID = 'PBT11';
CREATE VIEW 当日帳票投票数関連マスタ AS SELECT * FROM 汎用マスタ WHERE ID = 'PBT12';
CREATE VIEW 期日前代理補助者マスタ AS SELECT * FROM 汎用マスタ WHERE ID = 'PVH11';
CREATE VIEW 当日不在者代理補助者マスタ AS SELECT * FROM 汎用マスタ WHERE ID = 'PVH21';
CREATE VIEW 当日代理補助者マスタ AS SELECT * FROM 汎用マスタ WHERE ID = 'PVH22';
CREATE VIEW ホスト変換投票事由マスタ AS SELECT * FROM 汎用マスタ WHERE ID = 'SCH04';
CREATE VIEW ホスト変換投票状態マスタ AS SELECT * FROM 汎用マスタ WHERE ID = 'SCH12';
CREATE VIEW ホスト変換選挙人属性マスタ AS SELECT * FROM 汎用マスタ WHERE ID = 'SCH15';
CREATE VIEW ホスト変換名簿区分マスタ AS SELECT * FROM 汎用マスタ WHERE ID = 'SCH25';
CREATE VIEW ホスト変換受付区分マスタ AS SELECT * FROM 汎用マスタ WHERE ID = 'SCHR7';
CREATE VIEW 異動事由住基マスタ AS SELECT * FROM 汎用マスタ WHERE ID = 'CHR00';
CREATE VIEW 異動事由一般マスタ AS SELECT * FROM 汎用マスタ WHERE ID = 'CHR01';
CREATE VIEW 異動事由農業マスタ AS SELECT * FROM 汎用マスタ WHERE ID = 'CHR11';
CREATE VIEW 異動事由海区マスタ AS SELECT * FROM 汎用マスタ WHERE ID = 'CHR21';
CREATE VIEW 異動事由財産マスタ AS SELECT * FROM 汎用マスタ WHERE ID = 'CHR31';
CREATE VIEW 異動事由土地マスタ AS SELECT * FROM 汎用マスタ WHERE ID = 'CHR41';
CREATE VIEW 異動事由国民マスタ AS SELECT * FROM 汎用マスタ WHERE ID = 'CHR91';
CREATE VIEW 異動事由短縮マスタ AS SELECT * FROM 汎用マスタ WHERE ID = 'CHS00';
CREATE VIEW 異動事由抄本表記マスタ AS SELECT * FROM 汎用マスタ WHERE ID = 'CHT00';
CREATE VIEW 異動事由マスタ AS SELECT * FROM 汎用マスタ WHERE ID LIKE 'CHR%';

-- The reasons of change by roll kind: CHR00 (住基, 異動事由種別 0) serves every roll kind, CHR<名簿区分>1 (種別 1) its own;
-- short names (CHS00) and extract texts (CHT00) are keyed by that ID in CodeS.
CREATE VIEW 異動事由コードマスタ AS
  SELECT k.名簿区分 AS 名簿区分, CASE WHEN r.ID = 'CHR00' THEN 0 ELSE 1 END AS 異動事由種別, r.CodeI AS 異動事由コード,
         r.DataS AS 名称, s.DataS AS 短縮名, t.DataS AS 抄本表記, r.DataI AS 優先順位
  FROM 汎用マスタ r
  INNER JOIN (SELECT DISTINCT substr(ID, 4, 1) AS 名簿区分 FROM 汎用マスタ WHERE ID LIKE 'CHR_1') k
     ON r.ID = 'CHR00' OR r.ID = 'CHR' || k.名簿区分 || '1'
  LEFT JOIN 汎用マスタ s ON s.ID = 'CHS00' AND s.CodeS = r.ID AND s.CodeI = r.CodeI
  LEFT JOIN 汎用マスタ t ON t.ID = 'CHT00' AND t.CodeS = r.ID AND t.CodeI = r.CodeI;

-- The old master names, in the form the program gives them over its new tables (Constituency.ChangeoverData; Jet has
-- no ALTER VIEW, so the program cannot redefine them itself). 投票区情報, 受付場所情報 and 共通投票所情報 are created by
-- the program at login.
CREATE VIEW 投票区マスタ AS
  SELECT [投票区コード] AS [c_key], [投票区名] AS [c_data], [開票区コード] AS [c_swk], [開設時間帯] AS [c_ad],
         ([住所] || ',' || [電話番号] || ',' || [FAX番号]) AS [c_seki], [投票所名] AS [c_ad2] FROM 投票区情報;
CREATE VIEW 受付場所マスタ AS SELECT [受付場所コード] AS [c_key], [受付場所名] AS [c_data] FROM 受付場所情報;
CREATE VIEW 投票区_共通投票所マスタ AS
  SELECT 投票区コード, 投票区名 FROM 投票区情報 UNION ALL SELECT 共通投票所コード, 共通投票所名 FROM 共通投票所情報;

-- The Japanese eras before 令和 (the program adds 令和 itself); dates of other eras cannot be shown or read without them.
INSERT INTO TORMEDEX (c_id, c_key, c_skey, c_data, c_wk) VALUES ('38', '1', '18680908', '明治', 'M');
INSERT INTO TORMEDEX (c_id, c_key, c_skey, c_data, c_wk) VALUES ('38', '2', '19120730', '大正', 'T');
INSERT INTO TORMEDEX (c_id, c_key, c_skey, c_data, c_wk) VALUES ('38', '3', '19261225', '昭和', 'S');
INSERT INTO TORMEDEX (c_id, c_key, c_skey, c_data, c_wk) VALUES ('38', '4', '19890108', '平成', 'H');

-- The municipality (SystemSetting reads the other settings only once both rows are there): c_id 17 the prefecture,
-- c_id 18 the municipality, name in c_data and code in c_wk (2 digits; 6 digits, the first two the prefecture's).
-- The office puts its own name and code here (README).
INSERT INTO TORMEDEX (c_id, c_key, c_skey, c_data, c_wk) VALUES ('17', '1', '0', '○○県', '00');
INSERT INTO TORMEDEX (c_id, c_key, c_skey, c_data, c_wk) VALUES ('18', '1', '0', '○○市', '000000');

-- The check states of a signature: 0 valid, the invalid states that the reports count as 照合 = n (name the same
-- codes in the 汎用マスタ SGJ00 reasons), and 未登録, which the signature screens select first.
INSERT INTO 照合マスタ (ID, CodeI, CodeS) VALUES
 ('SGN00', 0, '有効'), ('SGN00', 1, '名簿不登載'), ('SGN00', 2, '重複署名'), ('SGN00', 3, '自署でない'),
 ('SGN00', 4, '記載不備'), ('SGN00', 99, '未登録');

-- The host import items (ホスト連携情報 Z2: roll data, Z3: change data; c_skey 0 = ordinary rolls) as the import code
-- reads them: c_key item code, c_data name, c_wk attribute (number = length, n number, z full-width, c<master> code,
-- date/dateI, jiyu reason), c_swk reason kind (0 住基, 1 選管) or code length, c_ad display order, c_seki 1 = required.
-- Z4 holds the date formats the layout grid offers (c_data name, c_wk example, c_swk format).
INSERT INTO ホスト連携情報 (c_id, c_key, c_skey, c_data, c_wk, c_swk, c_ad, c_seki) VALUES
 ('Z2','001','0','個人番号','15','','001','1'), ('Z2','003','0','バーコード','18','','003',''),
 ('Z2','021','0','投票区','c02','','021',''), ('Z2','022','0','簿冊番号','5','','022',''),
 ('Z2','023','0','頁番号','5','','023',''), ('Z2','024','0','行番号','5','','024',''),
 ('Z2','026','0','名簿登録日','dateI','','026',''), ('Z2','041','0','性別','1','','041',''),
 ('Z2','042','0','カナ氏名','100','','042',''), ('Z2','043','0','漢字氏名','z50','','043',''),
 ('Z2','044','0','生年月日','dateI','','044',''), ('Z2','061','0','世帯コード','15','','061',''),
 ('Z2','062','0','続柄コード','cA1','','062',''), ('Z2','063','0','世帯主名','z50','','063',''),
 ('Z2','082','0','住所コード','cA5','','082',''), ('Z2','101','0','郵便番号','7','','101',''),
 ('Z2','102','0','現住所１','z60','','102',''), ('Z2','103','0','現住所２','z60','','103',''),
 ('Z2','121','0','転入届出日','dateI','','121',''), ('Z2','122','0','転入日','dateI','','122',''),
 ('Z2','141','0','異動日','dateI','','141',''), ('Z2','142','0','異動届出日','dateI','','142',''),
 ('Z2','201','0','選挙人属性','c15','','201',''), ('Z2','221','0','異動先自治体コード','6','','221',''),
 ('Z2','223','0','異動先住所１','z80','','223',''),
 ('Z2','311','0','異動事由：国外転出','jiyu','0','400',''), ('Z2','312','0','異動事由：県外転出','jiyu','0','401',''),
 ('Z2','313','0','異動事由：県内転出','jiyu','0','402',''), ('Z2','314','0','異動事由：転出取消','jiyu','0','403',''),
 ('Z2','321','0','異動事由：１１条','jiyu','1','406',''), ('Z2','331','0','異動事由：誤載','jiyu','1','407',''),
 ('Z2','332','0','異動事由：新住所地','jiyu','1','408',''), ('Z2','333','0','異動事由：４ヶ月抹消','jiyu','1','409',''),
 ('Z2','334','0','異動事由：補正登録','jiyu','1','410',''), ('Z2','341','0','異動事由：死亡','jiyu','0','411',''),
 ('Z2','342','0','異動事由：国籍喪失','jiyu','0','412',''), ('Z2','351','0','異動事由：職権消除','jiyu','0','414',''),
 ('Z2','352','0','異動事由：職権回復','jiyu','0','415',''),
 ('Z4','001','0','西暦８桁','20250420','yyyymmdd','',''), ('Z4','002','0','西暦（／区切り）','2025/04/20','yyyy/mm/dd','',''),
 ('Z4','003','0','和暦７桁','5070420','nyymmdd','',''), ('Z4','004','0','和暦８桁','05070420','nnyymmdd','','');
INSERT INTO ホスト連携情報 (c_id, c_key, c_skey, c_data, c_wk, c_swk, c_ad, c_seki)
 SELECT 'Z3', c_key, c_skey, c_data, c_wk, c_swk, c_ad, c_seki FROM ホスト連携情報 WHERE c_id = 'Z2';

COMMIT;
