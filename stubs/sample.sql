-- Sample data standing in for the customer's Oracle data (no Oracle database can be had here).
-- Run after the schema src/DB/H2552MH.sql:  sqlite3 H2552MH.db < DB/H2552MH.sql; sqlite3 H2552MH.db < sample.sql
-- Company (KAISYA) 1. Dates are yyyyMMdd numbers computed from today's local date, so the movements always
-- fall in the current month and the stocktake in the previous month (MON 0 = this month, -1 = previous;
-- DAY = day of that month). Running it again replaces company 1's rows (ZAIRI, written by the program, is kept).
-- Sign convention: returns (KUBN 2 of purchases and sales) and outgoing transfers carry negative quantities and amounts.

DELETE FROM SYSTM WHERE KAISYA = 1;
DELETE FROM TENPO WHERE KAISYA = 1;
DELETE FROM BUMON WHERE KAISYA = 1;
DELETE FROM TANTO WHERE KAISYA = 1;
DELETE FROM SNAME WHERE KAISYA = 1;
DELETE FROM SYOHN WHERE KAISYA = 1;
DELETE FROM SITZM WHERE KAISYA = 1;
DELETE FROM IDOTZ WHERE KAISYA = 1;
DELETE FROM URTZM WHERE KAISYA = 1;
DELETE FROM TANRI WHERE KAISYA = 1;
DELETE FROM ZAITZ WHERE KAISYA = 1;

-- Business year starts in April; closing day 0 = calendar month end.
INSERT INTO SYSTM (KAISYA, HAJIME, SIME) VALUES (1, 4, 0);

INSERT INTO TENPO (KAISYA, CD, NM) VALUES (1, 1, '本店'), (1, 2, '駅前店');

-- 家電 (40) has no products: it appears in no report row.
INSERT INTO BUMON (KAISYA, CD, NM) VALUES (1, 10, '食品'), (1, 20, '衣料'), (1, 30, '文具'), (1, 40, '家電');

INSERT INTO TANTO (KAISYA, CD, NM) VALUES (1, 1, '山田 太郎'), (1, 2, '佐藤 花子'), (1, 3, '鈴木 一郎');

INSERT INTO SNAME (KAISYA, MAIN_CD, SUB_CD, NM) VALUES
 (1, 1, 1, '売上'), (1, 1, 2, '売上返品'),
 (1, 2, 1, '仕入'), (1, 2, 2, '仕入返品'),
 (1, 3, 1, '移動出'), (1, 3, 2, '移動入'), (1, 3, 11, '振替');

-- Products per store (CD is the JAN the movement tables use). DKIN cost, SDKIN selling price,
-- BUDUMI_PKIN / BUDUMI_KIN the two further unit prices stock is valued at.
INSERT INTO SYOHN (KAISYA, TENPO, BUMON, CD, NM, DKIN, SDKIN, BUDUMI_PKIN, BUDUMI_KIN) VALUES
 (1, 1, 10, 1001, '緑茶 500ml', 60, 100, 70, 30),
 (1, 1, 10, 1002, '缶コーヒー', 90, 150, 100, 50),
 (1, 1, 20, 2001, 'Tシャツ', 800, 1500, 900, 600),
 (1, 1, 30, 3001, 'ボールペン', 50, 120, 60, 60),
 (1, 2, 10, 1001, '緑茶 500ml', 60, 100, 70, 30),
 (1, 2, 20, 2001, 'Tシャツ', 800, 1500, 900, 600),
 (1, 2, 30, 3001, 'ボールペン', 50, 120, 60, 60);

-- Stocktake on the 20th of the previous month in both stores (駅前店's ボールペン was not counted).
WITH v(MON, DAY, CD) AS (VALUES (-1, 20, 1), (-1, 20, 2))
INSERT INTO TANRI (KAISYA, CD, TAN_DATE)
SELECT 1, CD, CAST(strftime('%Y%m%d', 'now', 'localtime', 'start of month', MON || ' months', '+' || (DAY - 1) || ' days') AS INTEGER) FROM v;

WITH v(MON, DAY, TENPO, BUMON, JAN, TAKOSU, TYKOSU) AS (VALUES
 (-1, 20, 1, 10, 1001, 30, 31),
 (-1, 20, 1, 10, 1002, 10, 10),
 (-1, 20, 1, 20, 2001, 5, 5),
 (-1, 20, 1, 30, 3001, 20, 20),
 (-1, 20, 2, 10, 1001, 8, 8),
 (-1, 20, 2, 20, 2001, 2, 2))
INSERT INTO ZAITZ (KAISYA, S_DATE, TENPO, BUMON, JAN, TAKOSU, TYKOSU, DELDATE)
SELECT 1, CAST(strftime('%Y%m%d', 'now', 'localtime', 'start of month', MON || ' months', '+' || (DAY - 1) || ' days') AS INTEGER),
       TENPO, BUMON, JAN, TAKOSU, TYKOSU, 0 FROM v;

-- Purchases: KUBN 1 purchase, 2 return. The previous-month row falls after the stocktake (F9 counts it).
WITH v(MON, DAY, TENPO, BUMON, JAN, KUBN, KOSU, SDKEI, BUDUMI_PKEI, BUDUMI_KEI) AS (VALUES
 (-1, 25, 1, 10, 1001, 1, 6, 600, 420, 180),
 (0, 2, 1, 10, 1001, 1, 24, 2400, 1680, 720),
 (0, 3, 1, 20, 2001, 1, 10, 15000, 9000, 6000),
 (0, 4, 2, 10, 1001, 1, 12, 1200, 840, 360),
 (0, 5, 1, 10, 1001, 2, -4, -400, -280, -120))
INSERT INTO SITZM (KAISYA, S_DATE, TENPO, BUMON, JAN, KUBN, KOSU, SDKEI, BUDUMI_PKEI, BUDUMI_KEI, DELDATE)
SELECT 1, CAST(strftime('%Y%m%d', 'now', 'localtime', 'start of month', MON || ' months', '+' || (DAY - 1) || ' days') AS INTEGER),
       TENPO, BUMON, JAN, KUBN, KOSU, SDKEI, BUDUMI_PKEI, BUDUMI_KEI, 0 FROM v;

-- Transfers: KUBN 1 out of 本店, KUBN 2 into 駅前店; KUBN 11 with FRKUBN 1 is a 振替 out of 本店.
WITH v(MON, DAY, TENPO, BUMON, JAN, KUBN, FRKUBN, KOSU, SDKEI, BUDUMI_PKEI, BUDUMI_KEI) AS (VALUES
 (0, 6, 1, 20, 2001, 1, 0, -3, -4500, -2700, -1800),
 (0, 6, 2, 20, 2001, 2, 0, 3, 4500, 2700, 1800),
 (0, 7, 1, 10, 1002, 11, 1, -2, -300, -200, -100))
INSERT INTO IDOTZ (KAISYA, S_DATE, TENPO, BUMON, JAN, KUBN, FRKUBN, KOSU, SDKEI, BUDUMI_PKEI, BUDUMI_KEI, DELDATE)
SELECT 1, CAST(strftime('%Y%m%d', 'now', 'localtime', 'start of month', MON || ' months', '+' || (DAY - 1) || ' days') AS INTEGER),
       TENPO, BUMON, JAN, KUBN, FRKUBN, KOSU, SDKEI, BUDUMI_PKEI, BUDUMI_KEI, 0 FROM v;

-- Sales: KUBN 1 sale, 2 return. URKEI is the amount taken, DKIN the unit cost, SDKEI etc. the stock value out.
WITH v(MON, DAY, TENPO, BUMON, JAN, KUBN, KOSU, URKEI, DKIN, SDKEI, BUDUMI_PKEI, BUDUMI_KEI) AS (VALUES
 (0, 8, 1, 10, 1001, 1, 15, 1500, 60, 1500, 1050, 450),
 (0, 8, 1, 20, 2001, 1, 4, 5600, 800, 6000, 3600, 2400),
 (0, 9, 1, 10, 1001, 2, -1, -100, 60, -100, -70, -30),
 (0, 9, 2, 10, 1001, 1, 5, 500, 60, 500, 350, 150))
INSERT INTO URTZM (KAISYA, S_DATE, TENPO, BUMON, JAN, KUBN, KOSU, URKEI, DKIN, SDKEI, BUDUMI_PKEI, BUDUMI_KEI, DELDATE)
SELECT 1, CAST(strftime('%Y%m%d', 'now', 'localtime', 'start of month', MON || ' months', '+' || (DAY - 1) || ' days') AS INTEGER),
       TENPO, BUMON, JAN, KUBN, KOSU, URKEI, DKIN, SDKEI, BUDUMI_PKEI, BUDUMI_KEI, 0 FROM v;
