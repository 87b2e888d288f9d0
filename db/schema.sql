-- MT2501 database (PostgreSQL): the tables the program reads, and the rows it needs itself.
SET client_min_messages = warning;
DROP TABLE IF EXISTS snamemf, systm, msgmf, syohn, urtzm, sitzm, idotz, tenpo, bumon, siire, maker, kisetu;

-- Other names: value1 of main 999 sub 40 is the product store lock, of sub 901 the image key.
CREATE TABLE snamemf (kaisya int, main int, sub bigint, name varchar(40) NOT NULL DEFAULT '', value1 numeric(15,3) NOT NULL DEFAULT 0,
  PRIMARY KEY (kaisya, main, sub));
-- The system record: fiscal start month and closing day (0 or 31: the calendar month).
CREATE TABLE systm (kaisya int PRIMARY KEY, hajime int NOT NULL, sime int NOT NULL);
CREATE TABLE msgmf (msg_no int PRIMARY KEY, msg varchar(200) NOT NULL);
-- The product master, per store (store 0 when products are kept once for all stores).
CREATE TABLE syohn (kaisya int, tenpo int, cd bigint, nm varchar(40) NOT NULL DEFAULT '', bumon int NOT NULL DEFAULT 0,
  dbnri int NOT NULL DEFAULT 0, bunri int NOT NULL DEFAULT 0, siire int NOT NULL DEFAULT 0, maker bigint NOT NULL DEFAULT 0,
  class int NOT NULL DEFAULT 0, kisetu int NOT NULL DEFAULT 0, hinban varchar(15) NOT NULL DEFAULT '', color int NOT NULL DEFAULT 0,
  size int NOT NULL DEFAULT 0, ukin numeric(12,2) NOT NULL DEFAULT 0, ukins numeric(12,2) NOT NULL DEFAULT 0,
  PRIMARY KEY (kaisya, tenpo, cd));
-- Sales, purchase and stock-movement totals by store, date (yyyymmdd) and product.
CREATE TABLE urtzm (kaisya int, tenpo int, hiduke int, syohn bigint, tanto int NOT NULL DEFAULT 0, tokui int NOT NULL DEFAULT 0,
  report int NOT NULL DEFAULT 0, regi int NOT NULL DEFAULT 0, kosu numeric(12,2) NOT NULL DEFAULT 0,
  dkei numeric(14,2) NOT NULL DEFAULT 0, ukei numeric(14,2) NOT NULL DEFAULT 0, urkei numeric(14,2) NOT NULL DEFAULT 0);
CREATE INDEX urtzm_idx_3 ON urtzm (kaisya, hiduke, syohn);
CREATE TABLE sitzm (kaisya int, tenpo int, hiduke int, syohn bigint, tanto int NOT NULL DEFAULT 0, kosu numeric(12,2) NOT NULL DEFAULT 0,
  dkei numeric(14,2) NOT NULL DEFAULT 0, ukei numeric(14,2) NOT NULL DEFAULT 0, urkei numeric(14,2) NOT NULL DEFAULT 0);
CREATE INDEX sitzm_idx_3 ON sitzm (kaisya, hiduke, syohn);
-- kubun: the movement kind (1 opening stock, 7-10 in, 11-12 out).
CREATE TABLE idotz (kaisya int, tenpo int, hiduke int, syohn bigint, kubun int NOT NULL, kosu numeric(12,2) NOT NULL DEFAULT 0,
  dkei numeric(14,2) NOT NULL DEFAULT 0, ukei numeric(14,2) NOT NULL DEFAULT 0, urkei numeric(14,2) NOT NULL DEFAULT 0);
CREATE INDEX idotz_idx_3 ON idotz (kaisya, hiduke, syohn);
CREATE TABLE tenpo (kaisya int, cd int, nm varchar(40) NOT NULL, PRIMARY KEY (kaisya, cd));
CREATE TABLE bumon (kaisya int, cd int, nm varchar(40) NOT NULL, PRIMARY KEY (kaisya, cd));
CREATE TABLE siire (kaisya int, cd int, nm varchar(40) NOT NULL, PRIMARY KEY (kaisya, cd));
CREATE TABLE maker (kaisya int, cd int, nm varchar(40) NOT NULL, PRIMARY KEY (kaisya, cd));
CREATE TABLE kisetu (kaisya int, cd int, nm varchar(40) NOT NULL, PRIMARY KEY (kaisya, cd));

INSERT INTO systm VALUES (1, 4, 0);
INSERT INTO snamemf (kaisya, main, sub, name, value1) VALUES (1, 999, 40, '商品店舗固定', 0), (1, 999, 901, '画像作成', 0);
INSERT INTO msgmf VALUES
  (15, '該当するデータがありません。'),
  (17, '入力に誤りがあります。訂正してから実行してください。'),
  (20, 'ファイルの書込みでエラーが発生しました。'),
  (21, 'ＣＳＶ書出しを取り消しました。'),
  (22, 'ファイルの書出しを行いませんでした。指定先を確認してください。'),
  (23, '指定したフォルダが存在しません。'),
  (24, '印刷中です。しばらくお待ちください。'),
  (25, '印刷が終了しました。'),
  (26, 'ＣＳＶ書出し先を指定してください。'),
  (27, 'ＣＳＶ書出しが終了しました。'),
  (28, 'ＰＤＦ出力先を指定してください。'),
  (29, 'ＰＤＦを出力しています。'),
  (37, 'データを取得しています。しばらくお待ちください。'),
  (90, '画面定義ファイルが読めません。');
