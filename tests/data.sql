-- Test data of MT2501 (loaded after db/schema.sql): two stores, two departments, two makers, eight
-- products, sales, purchases and stock movements over fiscal years 2025 and 2026 (April starts).
INSERT INTO tenpo VALUES (1, 1, '本店'), (1, 2, '駅前店');
INSERT INTO bumon VALUES (1, 10, '果物'), (1, 20, '野菜');
INSERT INTO siire VALUES (1, 500, '青果市場');
INSERT INTO maker VALUES (1, 100, '甲農園'), (1, 200, '乙農園');
INSERT INTO kisetu VALUES (1, 1, '春夏'), (1, 2, '秋冬');
INSERT INTO syohn (kaisya, tenpo, cd, nm, bumon, siire, maker, kisetu, ukin, ukins) VALUES
  (1, 1, 1001, 'りんご', 10, 500, 100, 1, 50, 35), (1, 1, 1002, 'みかん', 10, 500, 200, 2, 200, 120),
  (1, 2, 1002, 'みかん', 10, 500, 200, 2, 200, 120), (1, 1, 1003, 'ぶどう', 20, 500, 100, 1, 100, 70),
  (1, 1, 1004, 'もも', 20, 500, 200, 2, 100, 80), (1, 1, 1005, 'なし', 10, 500, 100, 1, 50, 30),
  (1, 1, 1006, 'かき', 20, 500, 200, 2, 50, 40), (1, 1, 1007, 'くり', 10, 500, 100, 1, 50, 30),
  (1, 1, 1008, 'うめ', 20, 500, 200, 2, 80, 50);
-- Sales, 2026/06/01-15 (store 2 sells みかん too), and outside that month.
INSERT INTO urtzm (kaisya, tenpo, hiduke, syohn, kosu, dkei, urkei) VALUES
  (1, 1, 20260603, 1001, 40, 1400, 2000), (1, 1, 20260605, 1002, 20, 3000, 4500),
  (1, 2, 20260605, 1002, 5, 300, 500), (1, 1, 20260610, 1003, 15, 1000, 1500),
  (1, 1, 20260612, 1004, 10, 800, 1000), (1, 1, 20260614, 1005, 6, 200, 300),
  (1, 1, 20260615, 1006, 4, 150, 200),
  (1, 1, 20260531, 1003, 100, 5000, 10000), (1, 1, 20250610, 1004, 50, 2500, 5000);
INSERT INTO sitzm (kaisya, tenpo, hiduke, syohn, kosu, dkei, ukei) VALUES
  (1, 1, 20260602, 1007, 30, 900, 1500), (1, 1, 20260602, 1001, 50, 1750, 2500);
-- Stock of りんご: 100 at the start, 20 in, 30 out; kind 5 is not counted.
INSERT INTO idotz (kaisya, tenpo, hiduke, syohn, kubun, kosu, dkei, ukei) VALUES
  (1, 1, 20260401, 1001, 1, 100, 3500, 5000), (1, 1, 20260604, 1001, 7, 20, 700, 1000),
  (1, 1, 20260608, 1001, 11, 30, 1050, 1500), (1, 1, 20260609, 1001, 5, 999, 999, 999);
