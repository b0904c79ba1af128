-- The tables of the suite's database that H2543LP reads, for PostgreSQL standing in for Oracle.
-- Codes, counts and amounts are numeric(n) with no scale and dates are yyyymmdd numbers, as
-- Oracle's NUMBER gives them. Load with: psql -d h2543lp -f src/schema.sql (it can be run again).

CREATE TABLE IF NOT EXISTS SYSTM (            -- システムマスター
    KAISYA   numeric(3)  NOT NULL PRIMARY KEY, -- 会社
    HASU     numeric(1)  NOT NULL DEFAULT 0,   -- 端数処理
    HAJIME   numeric(2)  NOT NULL DEFAULT 1,   -- 期首月
    SIME     numeric(2)  NOT NULL DEFAULT 31   -- 締日
);

CREATE TABLE IF NOT EXISTS MSGMF (            -- メッセージ
    CD       numeric(4)  NOT NULL PRIMARY KEY,
    MSG1     varchar(100) NOT NULL
);

CREATE TABLE IF NOT EXISTS TANTO (            -- 担当者
    KAISYA   numeric(3)  NOT NULL,
    CD       numeric(5)  NOT NULL,
    NM       varchar(40) NOT NULL,
    PRIMARY KEY (KAISYA, CD)
);

CREATE TABLE IF NOT EXISTS TENPO (            -- 店舗
    KAISYA   numeric(3)  NOT NULL,
    CD       numeric(5)  NOT NULL,
    NM       varchar(40) NOT NULL,
    PRIMARY KEY (KAISYA, CD)
);

CREATE TABLE IF NOT EXISTS BUMON (            -- 部門
    KAISYA   numeric(3)  NOT NULL,
    CD       numeric(4)  NOT NULL,
    NM       varchar(40) NOT NULL,
    ZKUBN    numeric(1),
    PRIMARY KEY (KAISYA, CD)
);

CREATE TABLE IF NOT EXISTS SYOHN (            -- 商品 (店舗別、TENPO 0 は全店共通)
    KAISYA   numeric(3)  NOT NULL,
    TENPO    numeric(5)  NOT NULL,
    CD       numeric(13) NOT NULL,            -- 商品コード (JAN)
    NM       varchar(40),
    HINBAN   varchar(15),
    BUMON    numeric(4),
    COLONO   numeric(4),
    SIZENO   numeric(4),
    COLOR    varchar(20),
    SSIZE    varchar(20),
    SSDATE   numeric(8),                      -- 初回投入日
    PRIMARY KEY (KAISYA, TENPO, CD)
);

CREATE TABLE IF NOT EXISTS SNAME (            -- その他名称 (MAIN 6 サイズ, 8 カラー, 999 オプション)
    KAISYA   numeric(3)  NOT NULL,
    MAIN     numeric(4)  NOT NULL,
    SUB      numeric(9)  NOT NULL,
    NM       varchar(40),
    VALUE1   numeric(13,3),
    VALUE2   numeric(13,3),
    PRIMARY KEY (KAISYA, MAIN, SUB)
);

CREATE TABLE IF NOT EXISTS TANRI (            -- 棚卸履歴
    KAISYA   numeric(3)  NOT NULL,
    CD       numeric(5)  NOT NULL,            -- 店舗
    TAN_DATE numeric(8)  NOT NULL,
    DELDATE  numeric(8)  NOT NULL DEFAULT 0
);

CREATE TABLE IF NOT EXISTS BAISJ_M2 (         -- 売変指示
    KAISYA   numeric(3)  NOT NULL,
    TENPO    numeric(5)  NOT NULL,
    JAN      numeric(13) NOT NULL,
    SDATE    numeric(8)  NOT NULL,
    DELDATE  numeric(8)  NOT NULL DEFAULT 0
);

CREATE TABLE IF NOT EXISTS SITZM (            -- 仕入
    KAISYA   numeric(3)  NOT NULL,
    TENPO    numeric(5)  NOT NULL,
    JAN      numeric(13) NOT NULL,
    S_DATE   numeric(8)  NOT NULL,
    KUBN     numeric(2)  NOT NULL,
    DELDATE  numeric(8)  NOT NULL DEFAULT 0,
    KOSU     numeric(9),
    DKEI     numeric(11),
    UKEI     numeric(11)
);

CREATE TABLE IF NOT EXISTS IDOTZ (            -- 移動
    KAISYA   numeric(3)  NOT NULL,
    TENPO    numeric(5)  NOT NULL,
    JAN      numeric(13) NOT NULL,
    S_DATE   numeric(8)  NOT NULL,
    KUBN     numeric(2)  NOT NULL,
    DELDATE  numeric(8)  NOT NULL DEFAULT 0,
    KOSU     numeric(9),
    DKEI     numeric(11),
    UKEI     numeric(11)
);

CREATE TABLE IF NOT EXISTS URTZM (            -- 売上
    KAISYA   numeric(3)  NOT NULL,
    TENPO    numeric(5)  NOT NULL,
    JAN      numeric(13) NOT NULL,
    S_DATE   numeric(8)  NOT NULL,
    KUBN     numeric(2)  NOT NULL,
    DELDATE  numeric(8)  NOT NULL DEFAULT 0,
    KOSU     numeric(9),
    DKEI     numeric(11),
    UKEI     numeric(11),
    URKEI    numeric(11)                      -- 売上金額
);

CREATE TABLE IF NOT EXISTS ZAITZ (            -- 棚卸在庫
    KAISYA   numeric(3)  NOT NULL,
    TENPO    numeric(5)  NOT NULL,
    JAN      numeric(13) NOT NULL,
    S_DATE   numeric(8)  NOT NULL,
    DELDATE  numeric(8)  NOT NULL DEFAULT 0,
    TAKOSU   numeric(9),
    TADKEI   numeric(11),
    TAUKEI   numeric(11)
);

-- The rows the start needs: the system master of company 1 and the messages the program asks for.
INSERT INTO SYSTM (KAISYA, HASU, HAJIME, SIME) VALUES (1, 0, 3, 31) ON CONFLICT DO NOTHING;
INSERT INTO MSGMF (CD, MSG1) VALUES
    (20, 'ファイルに書込めません。'),
    (21, 'ファイルに書込めません。'),
    (22, 'キャンセルされました。'),
    (26, '処理中です。'),
    (27, 'ファイルを出力しました。'),
    (87, '該当データがありません。'),
    (90, '画面定義ファイルが読込めません。')
ON CONFLICT DO NOTHING;
