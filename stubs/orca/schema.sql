-- ORCA データベースの代替 (stand-in) のスキーマ。
-- このプログラムが読む表と列だけを、ORCA と同じ名前で持つ。
CREATE TABLE tbl_byomei (               -- 病名マスタ
    byomeicd    char(7) PRIMARY KEY,    -- 病名コード ('0000999' は未コード化病名)
    byomei      varchar(80),            -- 病名
    byomeikana  varchar(100),           -- カナ
    icd10_1     varchar(5),             -- ICD10
    haisiymd    char(8)                 -- 廃止日 ('99999999' は有効)
);

CREATE TABLE tbl_ptbyomei (             -- 患者病名
    khnbyomeicd char(7),                -- 基本病名コード
    byomei      varchar(80),            -- 病名 (未コード化病名は入力した名称)
    sryymd      char(8),                -- 開始日 (yyyyMMdd)
    nyugaikbn   char(1),                -- 入外区分 1:入院 2:外来 空白:区分なし
    sryka       char(2)                 -- 診療科コード
);

CREATE TABLE tbl_syskanri (             -- システム管理マスタ
    kanricd     char(4),                -- 管理コード ('1005' は診療科)
    kbncd       char(8),                -- 区分コード (診療科コード)
    kanritbl    varchar(500)            -- 管理テーブル (診療科名から始まる)
);
