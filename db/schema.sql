-- alneRia database schema. Written so that both Microsoft SQL Server and SQLite accept it
-- (the SQL Server stand-in in stubs/SqlServer runs it on SQLite when its file is new).
-- Column order is the order the code inserts and reads.

CREATE TABLE システムM (
    項目名 nvarchar(100) NOT NULL,
    値 nvarchar(1000),
    備考 nvarchar(1000),
    表示順 int,
    PRIMARY KEY (項目名)
);

CREATE TABLE 選挙M (
    選挙ID nvarchar(10) NOT NULL,
    選挙名称 nvarchar(100),
    表示フラグ int,
    表示順 int,
    一覧表示パターン int,
    単票表示パターン int,
    予備１ nvarchar(255),
    予備２ nvarchar(255),
    予備３ nvarchar(255),
    PRIMARY KEY (選挙ID)
);

CREATE TABLE 政党M (
    政党ID nvarchar(10) NOT NULL,
    政党名称 nvarchar(100),
    政党名略称 nvarchar(50),
    表示フラグ int,
    表示順 int,
    画像ファイル名 nvarchar(255),
    予備１ nvarchar(255),
    予備２ nvarchar(255),
    予備３ nvarchar(255),
    PRIMARY KEY (政党ID)
);

CREATE TABLE 候補者M (
    選挙ID nvarchar(10) NOT NULL,
    候補者ID nvarchar(10) NOT NULL,
    候補者名称 nvarchar(100),
    候補者名称かな nvarchar(100),
    政党ID nvarchar(10),
    表示フラグ int,
    表示順 int,
    画像ファイル名 nvarchar(255),
    画像ファイル名２ nvarchar(255),
    画像ファイル名３ nvarchar(255),
    候補者名称２ nvarchar(100),
    候補者名称３ nvarchar(100),
    予備１ nvarchar(255),
    予備２ nvarchar(255),
    予備３ nvarchar(255),
    PRIMARY KEY (選挙ID, 候補者ID)
);

CREATE TABLE 会員M (
    ユーザID nvarchar(50) NOT NULL,
    パスワード nvarchar(50),
    投票数 int,
    予備１ nvarchar(255),
    予備２ nvarchar(255),
    予備３ nvarchar(255),
    PRIMARY KEY (ユーザID)
);

CREATE TABLE 投票所M (
    投票所コード nvarchar(10) NOT NULL,
    投票所名称 nvarchar(100),
    PRIMARY KEY (投票所コード)
);

CREATE TABLE 投票券T (
    投票券番号 char(20) NOT NULL,
    投票数 int,
    発行回数 int,
    投票券発行日時 datetime,
    予備１ varchar(50),
    予備２ varchar(50),
    予備３ varchar(50),
    発券取消日時 varchar(25),
    PRIMARY KEY (投票券番号)
);

CREATE TABLE 投票T (
    選挙ID nvarchar(10) NOT NULL,
    投票券番号 nvarchar(50) NOT NULL,
    認証日時 nvarchar(30),
    投票日時 datetime,
    インターネット投票フラグ int,
    予備１ nvarchar(255),
    予備２ nvarchar(255),
    予備３ nvarchar(255),
    PRIMARY KEY (選挙ID, 投票券番号)
);
