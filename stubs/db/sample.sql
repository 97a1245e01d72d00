-- Sample data for the database stand-in (loaded by start.sh on first start): sales lines and
-- customer counts of stores 1 and 2 and segments 1-3 on several days up to today, and the same
-- days a year earlier (about 10% less), so each period of MT2222 shows figures.

-- 売上明細: 日 × 店舗 × 客層 × 部門(10,20,30)
INSERT INTO urtzm (uriymd, tenpo, kykso, bumon, siire, maker, hinban, regi, kisetu, kosu, urkei, unebik, sori)
SELECT to_char(d.ymd, 'YYYYMMDD')::integer, t, k, b, b * 10, b * 100, 'H' || b || '-' || k, t, 1 + b / 20,
       q, q * (150 + 50 * k), q * 5, round(q * (150 + 50 * k) * 0.3)
FROM (SELECT current_date - n AS ymd, 1.0 AS f FROM unnest(ARRAY[0, 1, 2, 5, 9, 20, 45, 100]) AS n
      UNION ALL
      SELECT (current_date - n) - interval '1 year', 0.9 FROM unnest(ARRAY[0, 1, 2, 5, 9, 20, 45, 100]) AS n) AS d,
     generate_series(1, 2) AS t, generate_series(1, 3) AS k, unnest(ARRAY[10, 20, 30]) AS b,
     LATERAL (SELECT round((t * 4 + k * 3 + b / 10 + extract(day FROM d.ymd)::integer % 5) * d.f) AS q) AS x;

-- 客数: 日 × 店舗 × 客層 × レジ
INSERT INTO kyaku (uriymd, tenpo, kykso, regi, ksuu)
SELECT uriymd, tenpo, kykso, regi, ceil(sum(kosu) / 2.5) FROM urtzm GROUP BY uriymd, tenpo, kykso, regi;
