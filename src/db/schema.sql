-- 仕入買掛チェックリスト(H0820NZY) が読むテーブル（Oracle の NUMBER は NUMERIC）
-- 列はプログラムの SQL が使うものだけ。

-- 仕入先マスター
CREATE TABLE SIIRE (
    KAISYA  NUMERIC(3)  NOT NULL,
    CD      NUMERIC(6)  NOT NULL,
    NM      VARCHAR(30),
    TAXCOMP NUMERIC(1)  DEFAULT 0,     -- 消費税端数計算（0:四捨五入 1:切捨て 2:切上げ 3:五捨六入）
    TAXKUBN NUMERIC(1)  DEFAULT 0,     -- 消費税区分（0:締日指定 1:伝票単位 2:非課税）
    SIME1   NUMERIC(2)  DEFAULT 0,     -- 締日1（99:月末）
    SIME2   NUMERIC(2)  DEFAULT 0,     -- 締日2
    PRIMARY KEY (KAISYA, CD)
);

-- 仕入明細
CREATE TABLE SITZM (
    KAISYA  NUMERIC(3)  NOT NULL,
    TENPO   NUMERIC(5)  NOT NULL,
    SIIRE   NUMERIC(6)  NOT NULL,
    SEQ     NUMERIC(9)  NOT NULL,      -- 伝票番号
    GYO     NUMERIC(3)  NOT NULL,      -- 行番号
    DDATE   NUMERIC(8)  NOT NULL,      -- 日付 yyyyMMdd
    KUBN    NUMERIC(2)  NOT NULL,      -- 1:仕入 2,3:返品 (11,21,12,13,23 も仕入系)
    MKUBN   NUMERIC(1)  DEFAULT 0,
    ITAK    NUMERIC(1)  DEFAULT 0,     -- 委託
    JAN     NUMERIC(13) DEFAULT 0,
    TAXNO_D NUMERIC(1)  DEFAULT 1,     -- 税番号（1:標準 2:軽減）
    TAXKUBN NUMERIC(1)  DEFAULT 0,
    KKEI    NUMERIC(11) DEFAULT 0,     -- 金額
    DKEI    NUMERIC(11,2) DEFAULT 0,   -- 原価金額
    UKEI    NUMERIC(9)  DEFAULT 0,     -- 売価金額
    DELDATE NUMERIC(8)  DEFAULT 0,
    PRIMARY KEY (KAISYA, TENPO, SEQ, GYO)
);

-- 仕入先残高（締日ごと）
CREATE TABLE SITZT (
    KAISYA  NUMERIC(3)  NOT NULL,
    TENPO   NUMERIC(5)  NOT NULL,
    SIIRE   NUMERIC(6)  NOT NULL,
    KUBN    NUMERIC(2)  DEFAULT 0,
    ITAK    NUMERIC(1)  DEFAULT 0,
    S_DATE  NUMERIC(8)  NOT NULL,      -- 締日付 yyyyMMdd
    ZAN     NUMERIC(11) DEFAULT 0,     -- 残高
    DELDATE NUMERIC(8)  DEFAULT 0,
    PRIMARY KEY (KAISYA, TENPO, SIIRE, KUBN, ITAK, S_DATE)
);

-- 消費税マスター：HDATE から RITU2、それより前は RITU1
CREATE TABLE TAXMF (
    CD      NUMERIC(1)  NOT NULL PRIMARY KEY,
    RITU1   NUMERIC(4,1),
    RITU2   NUMERIC(4,1),
    HDATE   NUMERIC(8)
);

-- 商品マスター
CREATE TABLE SYOHN (
    KAISYA  NUMERIC(3)  NOT NULL,
    CD      NUMERIC(13) NOT NULL,
    TAXNO_D NUMERIC(1)  DEFAULT 1,
    PRIMARY KEY (KAISYA, CD)
);

-- 店舗マスター
CREATE TABLE TENPO (
    KAISYA  NUMERIC(3)  NOT NULL,
    CD      NUMERIC(5)  NOT NULL,
    NM      VARCHAR(30),
    PRIMARY KEY (KAISYA, CD)
);

-- 名称マスター（999/193 表示名、999/248 処理店舗）
CREATE TABLE SNAME (
    KAISYA  NUMERIC(3)  NOT NULL,
    MAIN    NUMERIC(3)  NOT NULL,
    SUB     NUMERIC(9)  NOT NULL,
    VALUE1  NUMERIC(11,2) DEFAULT 0,
    PRIMARY KEY (KAISYA, MAIN, SUB)
);

-- システムマスター
CREATE TABLE SYSTM (
    KAISYA  NUMERIC(3)  NOT NULL PRIMARY KEY,
    HAJIME  NUMERIC(2)  DEFAULT 4,     -- 期首月
    SIME    NUMERIC(2)  DEFAULT 99     -- 締日
);

-- メッセージマスター
CREATE TABLE MSGMF (
    NO1     NUMERIC(4)  NOT NULL,
    NO2     NUMERIC(4)  NOT NULL,
    MSG     VARCHAR(100),
    PRIMARY KEY (NO1, NO2)
);

-- Oracle のディクショナリ（テーブル名は大文字）
CREATE VIEW dba_tables AS
    SELECT upper(tablename)::varchar AS table_name FROM pg_tables WHERE schemaname = 'public';
