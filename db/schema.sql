-- MT1051 お買上フォローリスト: PostgreSQL schema (stands in for the shop's Oracle database).

CREATE TABLE msgmf (
    msgno integer PRIMARY KEY,
    msg   varchar(200) NOT NULL
);

CREATE TABLE systm (
    kaisya integer PRIMARY KEY,
    hajime integer NOT NULL DEFAULT 0,   -- 期首
    sime   integer NOT NULL DEFAULT 0    -- 締日
);

CREATE TABLE tenpo (
    kaisya integer NOT NULL,
    tenpo  integer NOT NULL,
    nm     varchar(40) NOT NULL DEFAULT '',
    PRIMARY KEY (kaisya, tenpo)
);

CREATE TABLE sname (
    kaisya integer NOT NULL,
    main   integer NOT NULL,             -- 90: 地区
    sub    bigint  NOT NULL,
    nm     varchar(40) NOT NULL DEFAULT '',
    nm2    varchar(40) NOT NULL DEFAULT '',
    PRIMARY KEY (kaisya, main, sub)
);

CREATE TABLE kmf (
    kaisya integer NOT NULL,
    cd     bigint  NOT NULL,
    chiku  integer NOT NULL DEFAULT 0,
    nm     varchar(40)  NOT NULL DEFAULT '',
    addr1  varchar(60)  NOT NULL DEFAULT '',
    addr2  varchar(60)  NOT NULL DEFAULT '',
    addr3  varchar(60)  NOT NULL DEFAULT '',
    tel    varchar(20)  NOT NULL DEFAULT '',
    tenpo  integer NOT NULL DEFAULT 0,
    udate  integer NOT NULL DEFAULT 0,   -- 最終お買上日 yyyymmdd
    PRIMARY KEY (kaisya, cd)
);

-- 売上集計
CREATE TABLE urtzm (
    kaisya integer NOT NULL,
    hiduke integer NOT NULL,             -- yyyymmdd
    tenpo  integer NOT NULL,
    regi   integer NOT NULL DEFAULT 0,
    dbnri  integer NOT NULL DEFAULT 0,   -- 大分類
    bunri  integer NOT NULL DEFAULT 0,   -- 分類
    bumon  integer NOT NULL DEFAULT 0,   -- 部門
    siire  bigint  NOT NULL DEFAULT 0,   -- 仕入先
    maker  bigint  NOT NULL DEFAULT 0,   -- メーカー
    class  integer NOT NULL DEFAULT 0,   -- クラス
    syohn  bigint  NOT NULL DEFAULT 0,   -- 商品
    tanto  bigint  NOT NULL DEFAULT 0,   -- 担当者
    kyaku  bigint  NOT NULL DEFAULT 0,   -- 得意先
    kosu   numeric(12, 2) NOT NULL DEFAULT 0,
    urkei  numeric(14, 0) NOT NULL DEFAULT 0
);
CREATE INDEX urtzm_idx_1 ON urtzm (kaisya, hiduke, tenpo);

INSERT INTO msgmf (msgno, msg) VALUES
    (15, 'プリント範囲に対象データありません。'),
    (17, '入力エラーがあります。確認してください。'),
    (20, 'ファイルの書出しでエラーが発生しました。'),
    (21, 'キャンセルしました。'),
    (22, 'CSVファイル名(.csv)を指定してください。'),
    (23, 'PDFファイル名(.pdf)を指定してください。'),
    (26, 'CSV出力中です。'),
    (27, 'CSV保存終了しました。'),
    (28, 'PDF出力中です。'),
    (29, 'PDF保存終了しました。'),
    (37, '帳票出力中です。'),
    (90, '画面定義ファイルが読めません。終了します。');
