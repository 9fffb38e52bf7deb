-- SK3004 database schema (PostgreSQL): masters, messages, the daily stock table URTZM.
-- Idempotent: every table is dropped and created again.
SET client_min_messages = warning;
DROP TABLE IF EXISTS systm, tenpo, maker, bumon, siire, tanto, sname, msg, urtzm;

CREATE TABLE systm (kaisya int PRIMARY KEY, hajime int NOT NULL, sime int NOT NULL);  -- 期首月, 締日 (0,31=月末)
CREATE TABLE tenpo (kaisya int, cd int, nm varchar(40), grup int NOT NULL DEFAULT 0, PRIMARY KEY (kaisya, cd));
CREATE TABLE maker (kaisya int, cd int, nm varchar(40), PRIMARY KEY (kaisya, cd));
CREATE TABLE bumon (kaisya int, cd int, nm varchar(40), PRIMARY KEY (kaisya, cd));
CREATE TABLE siire (kaisya int, cd int, nm varchar(40), PRIMARY KEY (kaisya, cd));
CREATE TABLE tanto (kaisya int, cd int, nm varchar(40), lvl int NOT NULL DEFAULT 1, PRIMARY KEY (kaisya, cd));
-- 名称: MAIN 30 事業部名 (sub=事業部), MAIN 29 季節名 (sub=季節)
CREATE TABLE sname (kaisya int, main int, sub bigint, nm varchar(40), PRIMARY KEY (kaisya, main, sub));
CREATE TABLE msg (no int PRIMARY KEY, msg1 varchar(100));

-- 日別在庫・移動: zai_* = 当日末在庫, ido_o_* はマイナスで格納
CREATE TABLE urtzm (
  hiduke int NOT NULL, tenpo int NOT NULL, dbnri int DEFAULT 0, bunri int DEFAULT 0, bumon int DEFAULT 0,
  siire int DEFAULT 0, maker int DEFAULT 0, class int DEFAULT 0, syohn bigint DEFAULT 0, tanto int DEFAULT 0,
  tokui bigint DEFAULT 0, juni int DEFAULT 0, itaku int DEFAULT 0, regno int DEFAULT 0, hinban varchar(15) DEFAULT '',
  color int DEFAULT 0, size int DEFAULT 0, kisetu int DEFAULT 0,
  zai_ukei numeric(13) DEFAULT 0, zai_dkei numeric(13) DEFAULT 0, sir_ukei numeric(13) DEFAULT 0, sir_dkei numeric(13) DEFAULT 0,
  ido_i_ukei numeric(13) DEFAULT 0, ido_i_dkei numeric(13) DEFAULT 0, ido_o_ukei numeric(13) DEFAULT 0, ido_o_dkei numeric(13) DEFAULT 0,
  uri_ukei numeric(13) DEFAULT 0, uri_dkei numeric(13) DEFAULT 0);
CREATE INDEX urtzm_idx_1 ON urtzm (hiduke, tenpo, maker);

INSERT INTO msg VALUES
 (1, '数字を入力してください。'), (2, '入力範囲外です。'), (3, '年月が正しくありません。'),
 (4, '範囲指定が正しくありません。'), (5, '担当者が登録されていません。'),
 (15, '該当データがありません。'), (17, '入力条件に誤りがあります。'), (20, 'ファイル書込みエラーが発生しました。'),
 (21, '処理をキャンセルしました。'), (22, '指定したＣＳＶファイルに書き込めません。'),
 (23, '指定したＰＤＦファイルに書き込めません。'), (26, 'ＣＳＶファイルを作成しています。'),
 (27, 'ＣＳＶファイルの作成が終了しました。'), (28, 'ＰＤＦファイルを作成します。'),
 (29, 'ＰＤＦファイルを作成しています。'), (37, '集計中です。しばらくお待ちください。'),
 (87, '名称未登録'), (90, '画面定義ファイルに誤りがあります。');

INSERT INTO systm VALUES (1, 3, 0);
INSERT INTO tanto VALUES (1, 1, '担当者１', 1);
