-- H2162KC 会計売上詳細表: the tables the program reads, for PostgreSQL.
-- Sales transactions (URTZT), their discount lines (URTZM), voucher/gift tenders (MUTND),
-- and the masters its common classes read. Dates are yyyyMMdd numbers.

CREATE TABLE URTZT (
    KAISYA   INTEGER NOT NULL,
    S_DATE   INTEGER NOT NULL,
    TENPO    INTEGER NOT NULL,
    REGNO    INTEGER NOT NULL,
    DENP     INTEGER NOT NULL DEFAULT 0,
    KUBN     INTEGER NOT NULL DEFAULT 0,
    DKUBN    INTEGER NOT NULL DEFAULT 0,
    DELDATE  INTEGER NOT NULL DEFAULT 0,
    KYAKU    INTEGER NOT NULL DEFAULT 0,
    DATA1    NUMERIC, DATA2  NUMERIC, DATA3  NUMERIC, DATA4  NUMERIC, DATA5  NUMERIC,
    DATA6    NUMERIC, DATA7  NUMERIC, DATA8  NUMERIC, DATA9  NUMERIC, DATA10 NUMERIC,
    DATA11   NUMERIC, DATA12 NUMERIC, DATA13 NUMERIC
);

CREATE TABLE URTZM (
    KAISYA   INTEGER NOT NULL,
    S_DATE   INTEGER NOT NULL,
    TENPO    INTEGER NOT NULL,
    REGNO    INTEGER NOT NULL,
    KUBN     INTEGER NOT NULL DEFAULT 0,
    MKUBN    INTEGER NOT NULL DEFAULT 0,
    NKUBN    INTEGER NOT NULL DEFAULT 0,
    DELDATE  INTEGER NOT NULL DEFAULT 0,
    NEBKS    NUMERIC,
    SKEIANBN NUMERIC
);

CREATE TABLE MUTND (
    KAISYA       INTEGER NOT NULL,
    S_DATE       INTEGER NOT NULL,
    TENPO        INTEGER NOT NULL,
    REGNO        INTEGER NOT NULL,
    TEN_CD       INTEGER NOT NULL DEFAULT 0,
    ALLOW_CHANGE INTEGER NOT NULL DEFAULT 0,
    DELFLG       INTEGER NOT NULL DEFAULT 0,
    GIFT_CNT     NUMERIC,
    AMOUNT       NUMERIC,
    DEPOSIT      NUMERIC,
    CHANGE       NUMERIC
);

-- 名称マスタ: MAIN 7 tenders, 23 deposits, 24 withdrawals, 25/26 discounts, 999 switches
CREATE TABLE SNAME (
    KAISYA  INTEGER NOT NULL,
    MAIN    INTEGER NOT NULL,
    SUB     BIGINT  NOT NULL,
    NM      VARCHAR(60),
    VALUE1  NUMERIC,
    VALUE2  NUMERIC,
    PRIMARY KEY (KAISYA, MAIN, SUB)
);

-- システムマスタ: 期首月, 締日, 複数税率 (1), 文書管理連番
CREATE TABLE SYSTM (
    KAISYA   INTEGER PRIMARY KEY,
    HAJIME   INTEGER NOT NULL DEFAULT 1,
    SIME     INTEGER NOT NULL DEFAULT 0,
    MULTITAX INTEGER,
    PRINTSEQ INTEGER
);

-- レジマスタ
CREATE TABLE REGMF (
    KAISYA  INTEGER NOT NULL,
    TENPO   INTEGER NOT NULL,
    CD      INTEGER NOT NULL,
    NM      VARCHAR(60),
    PRIMARY KEY (KAISYA, TENPO, CD)
);

-- 店舗マスタ
CREATE TABLE TENPO (
    KAISYA  INTEGER NOT NULL,
    TENPO   INTEGER NOT NULL,
    NM      VARCHAR(60),
    PRIMARY KEY (KAISYA, TENPO)
);

-- メッセージマスタ
CREATE TABLE MSG (
    MSGNO   INTEGER PRIMARY KEY,
    MSG     VARCHAR(200) NOT NULL
);

-- company 1 of the shipped settings: fiscal year from April, closing at month end, one tax rate
INSERT INTO SYSTM (KAISYA, HAJIME, SIME, MULTITAX, PRINTSEQ) VALUES (1, 4, 0, 0, 0);

-- Oracle's one-row table, for the database date
CREATE VIEW DUAL AS SELECT 'X'::VARCHAR(1) AS DUMMY;

INSERT INTO MSG (MSGNO, MSG) VALUES
    (15, '該当するデータがありません。'),
    (17, '入力内容に誤りがあります。'),
    (20, 'データの書込みに失敗しました。'),
    (21, '書出しファイルが指定されていません。'),
    (22, 'ＣＳＶ書出しを中止しました。'),
    (23, 'ＰＤＦ書出しを中止しました。'),
    (24, '印刷中です。'),
    (25, '印刷が終了しました。'),
    (26, 'ＣＳＶ書出し中です。'),
    (27, 'ＣＳＶ書出しが終了しました。'),
    (28, 'ＰＤＦ書出しを開始します。'),
    (29, 'ＰＤＦファイルを書き出します。'),
    (37, 'データを集計中です。'),
    (87, '名称が存在しません。'),
    (90, '処理に失敗しました。異常発生のため、処理を中止します。');
