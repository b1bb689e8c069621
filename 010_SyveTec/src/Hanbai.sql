-- Tables of the Hanbai programs, with the columns and keys the table classes (010 Hanbai/*.vb and
-- the numbering in 026) use. Loaded into an empty database (see README, "Database").

CREATE TABLE 商品マスタ (
  商品コード VARCHAR(12) NOT NULL PRIMARY KEY,
  商品名称 VARCHAR(30),
  単位 VARCHAR(4),
  税率コード INT,
  数量入力可否区分 INT,
  符号区分 INT,
  単価A DECIMAL(12,3),
  単価B DECIMAL(12,3),
  単価C DECIMAL(12,3)
);

CREATE TABLE 税率マスタ (
  税率コード INT NOT NULL PRIMARY KEY,
  税率名称 VARCHAR(40),
  税率 DECIMAL(12,3)
);

CREATE TABLE 得意先マスタ (
  得意先コード VARCHAR(8) NOT NULL PRIMARY KEY,
  得意先名称 VARCHAR(40),
  得意先名称カナ VARCHAR(40),
  郵便番号 VARCHAR(8),
  住所1 VARCHAR(40),
  住所2 VARCHAR(40),
  電話番号 VARCHAR(20),
  FAX番号 VARCHAR(20),
  担当者コード INT,
  ランク VARCHAR(1),
  税期間区分 INT,
  税端数桁区分 INT,
  税端数処理区分 INT,
  締日 INT,
  支払月区分 INT,
  支払日 INT
);

CREATE TABLE 従業員マスタ (
  従業員コード INT NOT NULL PRIMARY KEY,
  従業員氏名 VARCHAR(40),
  従業員氏名カナ VARCHAR(40)
);

CREATE TABLE 売上伝票 (
  売上伝票番号 INT NOT NULL PRIMARY KEY,
  伝票日付 DATE,
  取引区分 INT,
  得意先コード VARCHAR(40),
  摘要 VARCHAR(40)
);

CREATE TABLE 売上明細 (
  売上伝票番号 INT NOT NULL,
  行番号 INT NOT NULL,
  商品コード VARCHAR(12),
  売上数量 DECIMAL(15,3),
  売上単価 DECIMAL(12,3),
  売上金額 DECIMAL(16,3),
  PRIMARY KEY (売上伝票番号, 行番号)
);

CREATE TABLE 自動採番マスタ (
  採番コード INT NOT NULL PRIMARY KEY,
  次番号 INT,
  用途 VARCHAR(40)
);

-- The tax codes the help of 税率コード names (税率 is a percentage), and the sales slip
-- numbering (採番コード 1) that starts at slip 1.
INSERT INTO 税率マスタ (税率コード, 税率名称, 税率) VALUES
  (1, '外税　5 %', 5), (2, '外税　3 %', 3), (3, '内税', 0), (4, '非課税', 0);
INSERT INTO 自動採番マスタ (採番コード, 次番号, 用途) VALUES (1, 0, '売上伝票番号');
