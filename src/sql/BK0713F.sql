-- BK0713F 棚卸報告書Ｆ: database schema and the rows the program needs.
-- Dates are integers yyyymmdd. Every table carries kaisya (company).
-- Loading it again keeps the data: tables are created only when missing.

-- Masters
CREATE TABLE IF NOT EXISTS tenpo (
    kaisya integer NOT NULL, cd integer NOT NULL, name varchar(40) NOT NULL DEFAULT '',
    PRIMARY KEY (kaisya, cd));
CREATE TABLE IF NOT EXISTS bumon (
    kaisya integer NOT NULL, cd integer NOT NULL, name varchar(40) NOT NULL DEFAULT '',
    grup integer NOT NULL DEFAULT 0, genkaritu numeric(7,3) NOT NULL DEFAULT 0, zkubn integer NOT NULL DEFAULT 0,
    PRIMARY KEY (kaisya, cd));
CREATE TABLE IF NOT EXISTS maker (
    kaisya integer NOT NULL, cd integer NOT NULL, name varchar(40) NOT NULL DEFAULT '',
    PRIMARY KEY (kaisya, cd));
CREATE TABLE IF NOT EXISTS siire (
    kaisya integer NOT NULL, cd integer NOT NULL, name varchar(40) NOT NULL DEFAULT '',
    PRIMARY KEY (kaisya, cd));
CREATE TABLE IF NOT EXISTS kisetu (
    kaisya integer NOT NULL, cd integer NOT NULL, name varchar(40) NOT NULL DEFAULT '',
    PRIMARY KEY (kaisya, cd));
CREATE TABLE IF NOT EXISTS syohn (
    kaisya integer NOT NULL, cd bigint NOT NULL, name varchar(60) NOT NULL DEFAULT '',
    bumon integer NOT NULL DEFAULT 0, maker integer NOT NULL DEFAULT 0, siire integer NOT NULL DEFAULT 0,
    daibun integer NOT NULL DEFAULT 0, bunrui integer NOT NULL DEFAULT 0, class integer NOT NULL DEFAULT 0,
    hinban varchar(15) NOT NULL DEFAULT '', color integer NOT NULL DEFAULT 0, size integer NOT NULL DEFAULT 0,
    kisetu integer NOT NULL DEFAULT 0, itaku integer NOT NULL DEFAULT 0,
    PRIMARY KEY (kaisya, cd));

-- Settings
CREATE TABLE IF NOT EXISTS sname (
    kaisya integer NOT NULL, main integer NOT NULL, sub bigint NOT NULL,
    name varchar(40) NOT NULL DEFAULT '', value1 numeric(15,3) NOT NULL DEFAULT 0,
    PRIMARY KEY (kaisya, main, sub));
CREATE TABLE IF NOT EXISTS systm (
    kaisya integer NOT NULL PRIMARY KEY, hajime integer NOT NULL, sime integer NOT NULL);
CREATE TABLE IF NOT EXISTS msg (
    no1 integer NOT NULL, no2 integer NOT NULL, msg1 varchar(200) NOT NULL,
    PRIMARY KEY (no1, no2));
CREATE SEQUENCE IF NOT EXISTS seq_999;

-- Stocktake counts: type 0 old way, 1 new way
CREATE TABLE IF NOT EXISTS tana (
    kaisya integer NOT NULL, tenpo integer NOT NULL, syohn bigint NOT NULL, hiduke integer NOT NULL,
    type integer NOT NULL DEFAULT 0, kosu numeric(15,2) NOT NULL DEFAULT 0,
    dkei numeric(15,2) NOT NULL DEFAULT 0, ukei numeric(15,2) NOT NULL DEFAULT 0,
    utax numeric(15,2) NOT NULL DEFAULT 0, stax numeric(15,2) NOT NULL DEFAULT 0,
    dutax numeric(15,2) NOT NULL DEFAULT 0, dstax numeric(15,2) NOT NULL DEFAULT 0,
    unebik numeric(15,2) NOT NULL DEFAULT 0, snebik numeric(15,2) NOT NULL DEFAULT 0);
CREATE INDEX IF NOT EXISTS tana_idx_1 ON tana (kaisya, tenpo, hiduke);

-- Purchases: kubun 0 purchase, 1 return, 2 discount (returns and discounts stored negative)
CREATE TABLE IF NOT EXISTS sitzm (
    kaisya integer NOT NULL, tenpo integer NOT NULL, syohn bigint NOT NULL, hiduke integer NOT NULL,
    kubun integer NOT NULL DEFAULT 0, kosu numeric(15,2) NOT NULL DEFAULT 0,
    dkei numeric(15,2) NOT NULL DEFAULT 0, ukei numeric(15,2) NOT NULL DEFAULT 0);
CREATE INDEX IF NOT EXISTS sitzm_idx_3 ON sitzm (kaisya, tenpo, hiduke);

-- Moves: kubun 1 move between stores, 2 transfer (signed)
CREATE TABLE IF NOT EXISTS idotz (
    kaisya integer NOT NULL, tenpo integer NOT NULL, syohn bigint NOT NULL, hiduke integer NOT NULL,
    kubun integer NOT NULL DEFAULT 1, kosu numeric(15,2) NOT NULL DEFAULT 0,
    ukei numeric(15,2) NOT NULL DEFAULT 0);
CREATE INDEX IF NOT EXISTS idotz_idx_3 ON idotz (kaisya, tenpo, hiduke);

-- Sales: kubun 0 sale, 1 markdown (kosu 0, ukei the amount)
CREATE TABLE IF NOT EXISTS urtzm (
    kaisya integer NOT NULL, tenpo integer NOT NULL, syohn bigint NOT NULL, hiduke integer NOT NULL,
    kubun integer NOT NULL DEFAULT 0, tanto integer NOT NULL DEFAULT 0, tokui bigint NOT NULL DEFAULT 0,
    regi integer NOT NULL DEFAULT 0, report integer NOT NULL DEFAULT 0, kyaku integer NOT NULL DEFAULT 0,
    kosu numeric(15,2) NOT NULL DEFAULT 0, ukei numeric(15,2) NOT NULL DEFAULT 0);
CREATE INDEX IF NOT EXISTS urtzm_idx_3 ON urtzm (kaisya, tenpo, hiduke);

-- Messages the program shows (no1 = no2)
INSERT INTO msg (no1, no2, msg1) VALUES
    (15, 15, '該当するデータがありません。'),
    (17, 17, '入力条件に誤りがあります。'),
    (20, 20, 'ファイルの書込みに失敗しました。'),
    (21, 21, '処理を中止しました。または指定されたフォルダは存在しません。'),
    (22, 22, '指定されたファイルは既に存在します。'),
    (23, 23, '指定されたファイル名は既に存在します。'),
    (24, 24, 'サンプル印刷中です。'),
    (25, 25, 'サンプル印刷が終了しました。'),
    (26, 26, 'ＣＳＶファイルを書出し中です。'),
    (27, 27, 'ＣＳＶファイルの書出しが終了しました。'),
    (28, 28, 'リスト印刷中です。'),
    (29, 29, '実行しました。'),
    (37, 37, 'プリント中です。'),
    (90, 90, '画面定義ファイルが読み込めません。')
ON CONFLICT (no1, no2) DO NOTHING;

-- System row of company 1: the business year starts in April, month-end closing
INSERT INTO systm (kaisya, hajime, sime) VALUES (1, 4, 31) ON CONFLICT (kaisya) DO NOTHING;
