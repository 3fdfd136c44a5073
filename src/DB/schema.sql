-- The database of H0544MT (PostgreSQL, standing in for the suite's Oracle database).
CREATE TABLE SYSTM (KAISYA integer PRIMARY KEY, HASU integer, HAJIME integer, SIME integer);
CREATE TABLE SNAME (KAISYA integer, MAIN integer, SUB bigint, VALUE1 numeric, VALUE2 numeric, PRIMARY KEY (KAISYA, MAIN, SUB));
CREATE TABLE MSG (MSGNO integer PRIMARY KEY, MSG varchar(200));
-- Product master per store.
CREATE TABLE SYOHN (KAISYA integer, TENPO integer, SYOHN bigint, BUMON integer, SIIRE integer, URITAX integer,
    DKIN numeric(11,2), DKINS numeric(11,2), UKIN numeric(11,2), UKINS numeric(11,2),
    HENDATE integer, KOSDATE integer, KOSTIME integer, TNMTNO integer, PGMID varchar(10), PRIMARY KEY (KAISYA, TENPO, SYOHN));
-- Send products: the same columns as SYOHN.
CREATE TABLE SSYOHN (LIKE SYOHN INCLUDING ALL);
-- Last purchase.
CREATE TABLE LSIIRE (KAISYA integer, TENPO integer, SYOHN bigint, SIIRE integer, DATE integer,
    DKIN numeric(11,2), DKINS numeric(11,2), UKIN numeric(11,2), UKINS numeric(11,2),
    KOSDATE integer, KOSTIME integer, TNMTNO integer, PGMID varchar(10), PRIMARY KEY (KAISYA, TENPO, SYOHN));
-- Price-change reservations: DATE (yyyyMMdd) is the day the new prices take effect.
CREATE TABLE KHENKO (KAISYA integer, TENPO integer, JAN bigint, DATE integer, SIIRE integer, URITAX integer,
    DKIN numeric(11,2), DKINS numeric(11,2), UKIN numeric(11,2), UKINS numeric(11,2));

INSERT INTO MSG VALUES (37, 'データを更新しますか？');
INSERT INTO MSG VALUES (90, '画面定義ファイルを読み込めませんでした。');
