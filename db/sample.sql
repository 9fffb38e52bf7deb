-- SK3004 sample data for trying the program by hand (load after schema.sql).
-- 3 stores in 2 divisions, 4 brands (brand 4 has no movement), URTZM rows for this month and the one before.
DELETE FROM tenpo; DELETE FROM maker; DELETE FROM bumon; DELETE FROM siire; DELETE FROM sname; DELETE FROM urtzm;
DELETE FROM tanto WHERE kaisya = 1 AND cd = 2;

INSERT INTO tenpo VALUES (1, 1, '本店', 1), (1, 2, '駅前店', 1), (1, 3, '郊外店', 2);
INSERT INTO sname VALUES (1, 30, 1, '第一事業部'), (1, 30, 2, '第二事業部'),
  (1, 29, 1, '春夏'), (1, 29, 2, '秋冬'), (1, 29, 3, '通年');
INSERT INTO maker VALUES (1, 1, 'ブランドＡ'), (1, 2, 'ブランドＢ'), (1, 3, 'ブランドＣ'), (1, 4, 'ブランドＤ');
INSERT INTO bumon VALUES (1, 1, '婦人服'), (1, 2, '紳士服');
INSERT INTO siire VALUES (1, 1, '仕入先Ａ'), (1, 2, '仕入先Ｂ'), (1, 3, '仕入先Ｃ');
INSERT INTO tanto VALUES (1, 2, '担当者２', 1);

-- Per month (k 0 this, 1 last), store t, brand b (season b): stock rows on the first (i 0) and last day (i 4),
-- purchases, transfers and sales on days 5, 12 and 20 (i 1-3); zai_* is the running end-of-day stock.
INSERT INTO urtzm (hiduke, tenpo, bumon, siire, maker, syohn, kisetu, zai_ukei, zai_dkei, sir_ukei, sir_dkei,
  ido_i_ukei, ido_i_dkei, ido_o_ukei, ido_o_dkei, uri_ukei, uri_dkei)
SELECT to_char(d, 'YYYYMMDD')::int, t, b % 2 + 1, b, b, b * 100, b, zai, round(zai * 0.6), sir, round(sir * 0.6),
  ii, round(ii * 0.6), io, round(io * 0.6), uri, round(uri * 0.6)
FROM (SELECT d, t, b, sir, ii, io, uri,
        100000 * t + 20000 * b - 10000 * k + sum(sir + ii + io - uri) OVER (PARTITION BY k, t, b ORDER BY i) AS zai
      FROM generate_series(0, 1) k, generate_series(1, 3) t, generate_series(1, 3) b, generate_series(0, 4) i,
        LATERAL (SELECT (date_trunc('month', current_date) - k * interval '1 month')::date AS m1) m,
        LATERAL (SELECT CASE i WHEN 0 THEN m1 WHEN 4 THEN (m1 + interval '1 month - 1 day')::date
                          ELSE m1 + (ARRAY[4, 11, 19])[i] END AS d,
                   CASE WHEN i BETWEEN 1 AND 3 THEN 20000 * b ELSE 0 END AS sir,
                   CASE WHEN i = 2 THEN 5000 * t ELSE 0 END AS ii,
                   CASE WHEN i = 3 THEN -3000 * t ELSE 0 END AS io,
                   CASE WHEN i BETWEEN 1 AND 3 THEN 15000 * b + 1000 * t * i ELSE 0 END AS uri) v) s;
