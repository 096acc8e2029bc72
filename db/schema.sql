-- MT2142 tables on PostgreSQL (stand-in for the original Oracle server) and the message rows.
-- Loading it again keeps the data that is there.
SET client_min_messages = warning;
CREATE TABLE IF NOT EXISTS msg (no integer PRIMARY KEY, text varchar(200) NOT NULL);
CREATE TABLE IF NOT EXISTS systm (kaisya integer PRIMARY KEY, hajime integer NOT NULL, sime integer NOT NULL);
CREATE TABLE IF NOT EXISTS sname (kaisya integer, main integer, sub bigint, name varchar(60) NOT NULL DEFAULT '',
    value1 numeric NOT NULL DEFAULT 0, PRIMARY KEY (kaisya, main, sub));
CREATE TABLE IF NOT EXISTS tenpo (kaisya integer, code integer, name varchar(60) NOT NULL, PRIMARY KEY (kaisya, code));
CREATE TABLE IF NOT EXISTS bunri (LIKE tenpo INCLUDING ALL);
CREATE TABLE IF NOT EXISTS bumon (LIKE tenpo INCLUDING ALL);
CREATE TABLE IF NOT EXISTS maker (LIKE tenpo INCLUDING ALL);
CREATE TABLE IF NOT EXISTS class (LIKE tenpo INCLUDING ALL);
CREATE TABLE IF NOT EXISTS syohn (kaisya integer, tenpo integer, cd bigint, name varchar(60) NOT NULL,
    maker integer NOT NULL DEFAULT 0, hinban varchar(30) NOT NULL DEFAULT '',
    colono integer NOT NULL DEFAULT 0, sizeno integer NOT NULL DEFAULT 0, PRIMARY KEY (kaisya, tenpo, cd));
CREATE TABLE IF NOT EXISTS eigyo (kaisya integer, tenpo integer, ymd integer, tenkinm1 varchar(20) NOT NULL,
    PRIMARY KEY (kaisya, tenpo, ymd));
-- 売上集計（通常売上）: one row per store, day and product
CREATE TABLE IF NOT EXISTS urtzm (tenpo integer NOT NULL, ymd integer NOT NULL, dbnri integer NOT NULL DEFAULT 0,
    bunri integer NOT NULL DEFAULT 0, bumon integer NOT NULL DEFAULT 0, siire integer NOT NULL DEFAULT 0,
    maker integer NOT NULL DEFAULT 0, class integer NOT NULL DEFAULT 0, syohn bigint NOT NULL,
    tanto integer NOT NULL DEFAULT 0, tokui bigint NOT NULL DEFAULT 0, report integer NOT NULL DEFAULT 0,
    itaku integer NOT NULL DEFAULT 0, regi integer NOT NULL DEFAULT 0,
    kosu numeric NOT NULL DEFAULT 0, urkei numeric NOT NULL DEFAULT 0, dkei numeric NOT NULL DEFAULT 0,
    kosu_s numeric NOT NULL DEFAULT 0, urkei_s numeric NOT NULL DEFAULT 0, dkei_s numeric NOT NULL DEFAULT 0);
CREATE INDEX IF NOT EXISTS urtzm_idx_1 ON urtzm (ymd, tenpo);

INSERT INTO systm VALUES (1, 4, 0) ON CONFLICT DO NOTHING;

INSERT INTO msg VALUES
 (15, '該当するデータがありません。'),
 (17, '入力内容に誤りがあります。'),
 (20, 'ファイルの書込みでエラーが発生しました。'),
 (21, 'ファイルの選択をキャンセルしました。'),
 (22, 'ＣＳＶファイル名に誤りがあります。'),
 (23, 'ＰＤＦファイル名に誤りがあります。'),
 (24, '印刷中です・・・'),
 (25, '印刷が終了しました。'),
 (26, 'ＣＳＶファイル書込み中です・・・'),
 (27, 'ＣＳＶファイルの書込みが終了しました。'),
 (28, 'ＰＤＦファイル作成中です・・・'),
 (29, 'ＰＤＦファイルを作成しました。'),
 (37, '出力準備中です・・・'),
 (90, '画面定義ファイルが読めません。')
ON CONFLICT DO NOTHING;
