-- SK2146 (商品アイテム別売上日報) tables on PostgreSQL, standing in for the Oracle schema.
SET client_min_messages = warning;
-- Loading this file again drops and recreates every table.

DROP TABLE IF EXISTS ms_tenpo, ms_bumon, ms_maker, ms_tanto, ms_syohn, ms_sname,
    ms_system, ms_msg, tr_uriage;

CREATE TABLE ms_tenpo (kaisya int, cd int, nm varchar(40), PRIMARY KEY (kaisya, cd));   -- 店舗
CREATE TABLE ms_bumon (kaisya int, cd int, nm varchar(40), PRIMARY KEY (kaisya, cd));   -- 部門(アイテム)
CREATE TABLE ms_maker (kaisya int, cd int, nm varchar(40), PRIMARY KEY (kaisya, cd));   -- メーカー(ブランド)
CREATE TABLE ms_tanto (kaisya int, cd int, nm varchar(40), PRIMARY KEY (kaisya, cd));   -- 担当者

-- 商品: esdate = 販売開始日 yyyymmdd, 0 なし
CREATE TABLE ms_syohn (kaisya int, tenpo int, cd bigint, nm varchar(60), esdate int NOT NULL DEFAULT 0,
    PRIMARY KEY (kaisya, tenpo, cd));

-- 名称: main 6 サイズ, 8 カラー
CREATE TABLE ms_sname (kaisya int, main int, sub bigint, nm varchar(40), PRIMARY KEY (kaisya, main, sub));

-- システム: hajime 期首(月), sime 締日
CREATE TABLE ms_system (kaisya int PRIMARY KEY, hajime int, sime int);

CREATE TABLE ms_msg (no int PRIMARY KEY, msg1 varchar(200));

-- 売上明細: every column holds a value (the program converts them without NULL checks)
CREATE TABLE tr_uriage (
    uridate int NOT NULL, tenpo int NOT NULL, daibunrui int NOT NULL DEFAULT 0, bunrui int NOT NULL DEFAULT 0,
    bumon int NOT NULL DEFAULT 0, siire int NOT NULL DEFAULT 0, maker int NOT NULL DEFAULT 0,
    class int NOT NULL DEFAULT 0, jan bigint NOT NULL DEFAULT 0, tanto int NOT NULL DEFAULT 0,
    tokui bigint NOT NULL DEFAULT 0, report int NOT NULL DEFAULT 0, itaku int NOT NULL DEFAULT 0,
    regno int NOT NULL, denp int NOT NULL, gyo int NOT NULL,
    kosu numeric NOT NULL DEFAULT 0, dkei numeric NOT NULL DEFAULT 0, ukei numeric NOT NULL DEFAULT 0,
    urkei numeric NOT NULL DEFAULT 0, hinban varchar(20) NOT NULL DEFAULT '',
    colono bigint NOT NULL DEFAULT 0, sizeno bigint NOT NULL DEFAULT 0,
    PRIMARY KEY (uridate, tenpo, regno, denp, gyo));

INSERT INTO ms_msg (no, msg1) VALUES
    (15, '該当データがありません。'),
    (17, '入力に誤りがあります。'),
    (20, 'ＣＳＶファイルに書き込めませんでした。'),
    (21, 'ファイルが選択されませんでした。'),
    (22, 'ＣＳＶ書出しでエラーが発生しました。'),
    (23, 'ＰＤＦ書出しでエラーが発生しました。'),
    (24, '印刷中です…'),
    (25, '印刷しました。'),
    (26, 'ＣＳＶ書出し中です…'),
    (27, 'ＣＳＶ書出しが終了しました。'),
    (28, 'ＰＤＦ書出し中です…'),
    (29, 'ＰＤＦ書出しが終了しました。'),
    (37, '処理中です…'),
    (87, '未登録'),
    (90, '定義ファイルが読めません。');

INSERT INTO ms_system (kaisya, hajime, sime) VALUES (1, 4, 31);
