-- Stand-in for the suite's Oracle schema: the tables MT2222 and the stand-ins in stubs/
-- read, on PostgreSQL. Loaded by stubs/db/start.sh.

-- メッセージマスター
CREATE TABLE msg (
    msgno integer PRIMARY KEY,
    msg   text    NOT NULL
);

-- システムマスター(期首月・締日)
CREATE TABLE systm (
    kaisya integer PRIMARY KEY,
    hajime integer NOT NULL,
    sime   integer NOT NULL
);

-- 名称マスター(main 20 = 客層)
CREATE TABLE sname (
    kaisya integer NOT NULL,
    main   integer NOT NULL,
    cd     bigint  NOT NULL,
    nm     text    NOT NULL,
    PRIMARY KEY (kaisya, main, cd)
);

-- 店舗マスター
CREATE TABLE tenpo (
    kaisya integer NOT NULL,
    tenpo  integer NOT NULL,
    nm     text    NOT NULL,
    PRIMARY KEY (kaisya, tenpo)
);

-- 部門・仕入先・メーカー・季節マスター(自由選択用)
CREATE TABLE bumon  (cd integer PRIMARY KEY, nm text NOT NULL);
CREATE TABLE siire  (cd integer PRIMARY KEY, nm text NOT NULL);
CREATE TABLE maker  (cd bigint  PRIMARY KEY, nm text NOT NULL);
CREATE TABLE kisetu (cd integer PRIMARY KEY, nm text NOT NULL);

-- 売上明細
CREATE TABLE urtzm (
    uriymd  integer NOT NULL,
    tenpo   integer NOT NULL,
    kykso   integer NOT NULL DEFAULT 0,
    bcls    integer NOT NULL DEFAULT 0,
    scls    integer NOT NULL DEFAULT 0,
    bumon   integer NOT NULL DEFAULT 0,
    siire   integer NOT NULL DEFAULT 0,
    maker   bigint  NOT NULL DEFAULT 0,
    class   integer NOT NULL DEFAULT 0,
    shcd    bigint  NOT NULL DEFAULT 0,
    tanto   integer NOT NULL DEFAULT 0,
    tokui   integer NOT NULL DEFAULT 0,
    itaku   integer NOT NULL DEFAULT 0,
    regi    integer NOT NULL DEFAULT 0,
    hinban  text    NOT NULL DEFAULT '',
    color   integer NOT NULL DEFAULT 0,
    size    integer NOT NULL DEFAULT 0,
    kisetu  integer NOT NULL DEFAULT 0,
    kosu    numeric NOT NULL DEFAULT 0,
    urkei   numeric NOT NULL DEFAULT 0,
    unebik  numeric NOT NULL DEFAULT 0,
    sori    numeric NOT NULL DEFAULT 0
);
CREATE INDEX urtzm_idx_1 ON urtzm (uriymd, tenpo);

-- 客数(日付・店舗・客層・レジごと)
CREATE TABLE kyaku (
    uriymd integer NOT NULL,
    tenpo  integer NOT NULL,
    kykso  integer NOT NULL,
    regi   integer NOT NULL DEFAULT 0,
    ksuu   numeric NOT NULL DEFAULT 0,
    PRIMARY KEY (uriymd, tenpo, kykso, regi)
);

INSERT INTO msg (msgno, msg) VALUES
    (15, '該当するデータがありません。'),
    (17, '入力内容に誤りがあります。確認してください。'),
    (20, 'ファイルの書出しでエラーが発生しました。'),
    (21, '書出すデータがありません。'),
    (22, 'ファイルの書出しを中止しました。'),
    (23, 'ＰＤＦの書出しを中止しました。'),
    (24, '印刷中です。しばらくお待ちください。'),
    (25, '印刷が終了しました。'),
    (26, 'ＣＳＶファイルを書出します。ファイルを選択してください。'),
    (27, 'ＣＳＶファイルの書出しが終了しました。'),
    (28, 'ＰＤＦファイルを書出します。ファイルを選択してください。'),
    (29, 'ＰＤＦファイルを書出します。'),
    (37, 'データを抽出しています。しばらくお待ちください。'),
    (90, '画面定義ファイルが読めません。');

INSERT INTO systm (kaisya, hajime, sime) VALUES (1, 4, 0);

INSERT INTO sname (kaisya, main, cd, nm) VALUES
    (1, 20, 1, '一般'),
    (1, 20, 2, '会員'),
    (1, 20, 3, '法人');

INSERT INTO tenpo (kaisya, tenpo, nm) VALUES
    (1, 1, '本店'),
    (1, 2, '駅前店');

INSERT INTO bumon (cd, nm) VALUES (10, '食品'), (20, '衣料'), (30, '雑貨');
INSERT INTO siire (cd, nm) VALUES (100, '東京商事'), (200, '大阪物産');
INSERT INTO maker (cd, nm) VALUES (1000, '山田製作所'), (2000, '川村工業');
INSERT INTO kisetu (cd, nm) VALUES (1, '春夏'), (2, '秋冬');
