-- repLogFilePcInfo.mdb: the tables that frmReportsLogInfo fills and joins.
CREATE TABLE T_PCINFO (
  コンピュータ名 TEXT(255),
  年月日時間 TEXT(50),
  年月日 TEXT(10),
  時 INTEGER,
  曜日 TEXT(10),
  曜日番号 INTEGER,
  CPU使用率 DOUBLE,
  空きメモリ DOUBLE,
  ディスクIO使用率 DOUBLE,
  送信 DOUBLE,
  受信 DOUBLE,
  送受信 DOUBLE,
  送信分類 INTEGER,
  受信分類 INTEGER,
  送受信分類 INTEGER,
  集計対象フラグ INTEGER,
  有効データフラグ INTEGER
);
CREATE TABLE カレンダー (
  年月日 TEXT(10) PRIMARY KEY,
  曜日 TEXT(10)
);
CREATE TABLE 曜日フラグ設定 (
  曜日 TEXT(10) PRIMARY KEY,
  集計対象フラグ INTEGER
);
INSERT INTO 曜日フラグ設定 (曜日, 集計対象フラグ) VALUES ('日', 0);
INSERT INTO 曜日フラグ設定 (曜日, 集計対象フラグ) VALUES ('月', 1);
INSERT INTO 曜日フラグ設定 (曜日, 集計対象フラグ) VALUES ('火', 1);
INSERT INTO 曜日フラグ設定 (曜日, 集計対象フラグ) VALUES ('水', 1);
INSERT INTO 曜日フラグ設定 (曜日, 集計対象フラグ) VALUES ('木', 1);
INSERT INTO 曜日フラグ設定 (曜日, 集計対象フラグ) VALUES ('金', 1);
INSERT INTO 曜日フラグ設定 (曜日, 集計対象フラグ) VALUES ('土', 0);
