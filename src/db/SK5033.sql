-- SK5033 発注進行明細表: tables, the company's system row and the message texts.
-- Dates are yyyymmdd integers, as the program reads them.

-- システム(期首月・締日。締日 0 は月末)
CREATE TABLE systm (
    kaisya integer PRIMARY KEY,
    hajime integer NOT NULL,
    sime   integer NOT NULL
);

-- メッセージ
CREATE TABLE msg (
    msg_no integer PRIMARY KEY,
    msg    text    NOT NULL
);

-- 店舗・アイテム(部門)・ブランド・シーズン・担当者
CREATE TABLE tenpo  (kaisya integer, cd integer, name text NOT NULL, PRIMARY KEY (kaisya, cd));
CREATE TABLE bumon  (kaisya integer, cd integer, name text NOT NULL, PRIMARY KEY (kaisya, cd));
CREATE TABLE maker  (kaisya integer, cd integer, name text NOT NULL, PRIMARY KEY (kaisya, cd));
CREATE TABLE kisetu (kaisya integer, cd integer, name text NOT NULL, PRIMARY KEY (kaisya, cd));
CREATE TABLE tanto  (kaisya integer, cd bigint,  name text NOT NULL, PRIMARY KEY (kaisya, cd));

-- 品番(ブランド＋品番の名称)
CREATE TABLE hinban (
    kaisya integer,
    maker  integer,
    hinban varchar(15),
    name   text NOT NULL,
    PRIMARY KEY (kaisya, maker, hinban)
);

-- 商品(店舗・ＪＡＮごとの品番区分)
CREATE TABLE syohn (
    kaisya   integer,
    tenpo    integer,
    cd       bigint,
    hinkubn2 integer NOT NULL,
    PRIMARY KEY (kaisya, tenpo, cd)
);

-- 発注明細
CREATE TABLE hachu (
    kaisya     integer,
    tenpo      integer,
    s_date     integer,                     -- 発注日
    denp       integer,                     -- 伝票番号
    gyo        integer,                     -- 行
    maker      integer NOT NULL,
    hinban     varchar(15) NOT NULL,
    hinkubn2   integer NOT NULL,            -- 品番区分
    bumon      integer NOT NULL,            -- アイテム
    kisetu     integer NOT NULL,            -- シーズン
    taxkubn    integer NOT NULL DEFAULT 0,  -- 0 外税 / 1 内税 / 2 非課税
    ukin       numeric NOT NULL DEFAULT 0,  -- 単価
    dkin       numeric NOT NULL DEFAULT 0,  -- 下代
    ukins      numeric NOT NULL DEFAULT 0,  -- 税込単価
    dkins      numeric NOT NULL DEFAULT 0,  -- 税込下代
    kosu       numeric NOT NULL DEFAULT 0,
    ndate      integer NOT NULL DEFAULT 0,  -- 投入予定日
    ndate1     integer NOT NULL DEFAULT 0,  -- 製品上がり日
    siend_date integer NOT NULL DEFAULT 0,  -- 仕入完了日(0 は仕入が済んでいない)
    PRIMARY KEY (kaisya, tenpo, s_date, denp, gyo)
);

-- 仕入明細(hsdate・hdenp は答える発注)
CREATE TABLE siire (
    kaisya integer,
    tenpo  integer,
    s_date integer,                         -- 仕入日
    denp   integer,
    gyo    integer,
    jan    bigint  NOT NULL,
    maker  integer NOT NULL,
    hinban varchar(15) NOT NULL,
    bumon  integer NOT NULL,
    kisetu integer NOT NULL,
    hsdate integer NOT NULL DEFAULT 0,      -- 発注日
    hdenp  integer NOT NULL DEFAULT 0,      -- 発注伝票番号
    ukin   numeric NOT NULL DEFAULT 0,
    dkin   numeric NOT NULL DEFAULT 0,
    kosu   numeric NOT NULL DEFAULT 0,
    PRIMARY KEY (kaisya, tenpo, s_date, denp, gyo)
);

-- 帳票の印字ＳＥＱ(1～999 循環)
CREATE SEQUENCE print_seq MAXVALUE 999 CYCLE;

INSERT INTO systm VALUES (1, 3, 20);

INSERT INTO msg VALUES
    (15,  '該当するデータがありません。'),
    (17,  '入力エラーがあります。訂正してから実行してください。'),
    (20,  'ファイルに書き込めませんでした。'),
    (21,  'ＣＳＶ書出しを中止しました。'),
    (22,  'ファイル出力を中止しました。'),
    (23,  'ファイル名が正しくないか、書き込めません。'),
    (24,  '印刷中です。'),
    (25,  '印刷が終了しました。'),
    (26,  'ＣＳＶ書出し中です。'),
    (27,  'ＣＳＶ書出しが終了しました。'),
    (28,  'ＰＤＦ出力中です。'),
    (29,  'ＰＤＦを作成しています。'),
    (30,  '担当者が登録されていません。'),
    (31,  'データを取得できませんでした。'),
    (80,  'を入力してください。'),
    (90,  '画面定義ファイルが読めません。'),
    (105, 'アイテム');
