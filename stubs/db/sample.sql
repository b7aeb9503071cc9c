-- Database stand-in: sample rows for company 1. Day totals are dated from the current date, so a start
-- always has this month's data.
CREATE FUNCTION YMD(integer) RETURNS integer LANGUAGE sql AS $$ SELECT TO_CHAR(CURRENT_DATE - $1, 'YYYYMMDD')::integer $$;
INSERT INTO SYSTM VALUES (1, 4, 0);
INSERT INTO TENPO VALUES (1, 1, '本店'), (1, 2, '駅前店'), (1, 3, '郊外店');
INSERT INTO BUMON VALUES (1, 10, 'シャツ'), (1, 20, 'パンツ'), (1, 30, 'バッグ');
INSERT INTO MAKER VALUES (1, 101, 'アオゾラ'), (1, 102, 'ハナミズキ'), (1, 103, 'カゼノオト');
INSERT INTO TANTO VALUES (1, 1, '山田 太郎'), (1, 2, '佐藤 花子'), (1, 7, '鈴木 一郎');
INSERT INTO HINBAN VALUES (1, 101, 'AS-100', '半袖シャツ'), (1, 101, 'AP-200', 'チノパンツ'),
  (1, 102, 'HS-300', 'リネンシャツ'), (1, 103, 'KB-400', 'トートバッグ');
INSERT INTO SNAME VALUES (1, 3, 1, '春', 0), (1, 3, 2, '夏', 0), (1, 3, 3, '秋', 0), (1, 3, 4, '冬', 0),
  (1, 6, 1, 'Ｓ', 0), (1, 6, 2, 'Ｍ', 0), (1, 6, 3, 'Ｌ', 0), (1, 6, 9, 'フリー', 0),
  (1, 8, 1, 'ホワイト', 0), (1, 8, 2, 'ネイビー', 0), (1, 8, 3, 'ベージュ', 0),
  (1, 999, 49, 'カラー取得', 0), (1, 999, 50, 'サイズ取得', 0);
-- Products: the same six in store 0 (company row) and each store.
INSERT INTO SYOHN (KAISYA, TENPO, CD, MAKER, BUMON, HINBAN, COLONO, SIZENO, COLOR, SSIZE, KISETU, NM, UKIN, DKIN, SSDATE, ITAK)
SELECT 1, t.CD, p.CD, p.MAKER, p.BUMON, p.HINBAN, p.COLONO, p.SIZENO, p.COLOR, p.SSIZE, p.KISETU, p.NM, p.UKIN, p.DKIN, YMD(p.DAYS), p.ITAK
FROM (VALUES (0), (1), (2), (3)) AS t(CD),
 (VALUES (4901000000011, 101, 10, 'AS-100', 1, 2, 'WH', 'M', 2, '半袖シャツ 白 M', 2900, 1200, 20, 0),
         (4901000000028, 101, 10, 'AS-100', 2, 3, 'NV', 'L', 2, '半袖シャツ 紺 L', 2900, 1200, 20, 0),
         (4901000000035, 101, 20, 'AP-200', 3, 2, 'BE', 'M', 1, 'チノパンツ ベージュ M', 5800, 2500, 40, 0),
         (4901000000042, 102, 10, 'HS-300', 1, 1, 'WH', 'S', 2, 'リネンシャツ 白 S', 7800, 3400, 10, 0),
         (4901000000059, 103, 30, 'KB-400', 3, 9, 'BE', 'F', 4, 'トートバッグ', 3900, 1500, 60, 1),
         (4901000000066, 102, 20, 'HS-300', 2, 2, 'NV', 'M', 3, 'リネンパンツ 紺 M', 8800, 3900, 90, 0))
   AS p(CD, MAKER, BUMON, HINBAN, COLONO, SIZENO, COLOR, SSIZE, KISETU, NM, UKIN, DKIN, DAYS, ITAK);
-- Opening stock (KBN 1) and purchases (7) / returns (9), transfers (8 in, 10 out), sales (11).
INSERT INTO SITZM SELECT 1, s.TENPO, s.CD, YMD(120), 1, 10, 10 * s.UKIN, 10 * s.DKIN FROM SYOHN s WHERE s.TENPO > 0;
INSERT INTO SITZM SELECT 1, s.TENPO, s.CD, YMD(40), 7, 5, 5 * s.UKIN, 5 * s.DKIN FROM SYOHN s WHERE s.TENPO > 0;
INSERT INTO SITZM SELECT 1, s.TENPO, s.CD, YMD(35), 9, -1, -s.UKIN, -s.DKIN FROM SYOHN s WHERE s.TENPO = 1;
INSERT INTO IDOTZ SELECT 1, 2, s.CD, YMD(30), 8, 2, 2 * s.UKIN, 2 * s.DKIN FROM SYOHN s WHERE s.TENPO = 2;
INSERT INTO IDOTZ SELECT 1, 3, s.CD, YMD(30), 10, -2, -2 * s.UKIN, -2 * s.DKIN FROM SYOHN s WHERE s.TENPO = 3;
INSERT INTO URTZM SELECT 1, s.TENPO, s.CD, YMD(45), 11, 2, 2 * s.UKIN, 2 * s.DKIN FROM SYOHN s WHERE s.TENPO > 0;
INSERT INTO URTZM SELECT 1, s.TENPO, s.CD, YMD(0), 11, s.TENPO, s.TENPO * s.UKIN, s.TENPO * s.DKIN FROM SYOHN s WHERE s.TENPO > 0;
INSERT INTO MSG VALUES (17, '入力内容に誤りがあります。確認してください。'), (20, 'ファイルを書き出せませんでした。'),
  (21, 'キャンセルしました。'), (22, 'ＣＳＶ書出しで例外が発生しました。'), (23, 'ＰＤＦ書出しで例外が発生しました。'),
  (26, 'ＣＳＶを書き出しています。'), (27, 'ＣＳＶを書き出しました。'), (28, 'ＰＤＦを作成しています。'),
  (29, 'ＰＤＦを書き出します。'), (37, 'データを抽出しています。'), (39, '該当するデータがありません。'),
  (90, '画面定義ファイルを読み込めませんでした。');
