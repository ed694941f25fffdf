-- 学校図書データベース（SchoolPRO7）
-- SQL Server の代替（SQLite）がこのスクリプトからデータベースを作る。文字列の列は大文字小文字を区別しない。

-- お知らせ（ようこそ画面は ID=2 を生徒番号順につなげて流す）
CREATE TABLE Ｔ＿メッセージ (
    ID          INT NOT NULL,
    生徒番号    INT NOT NULL,
    メッセージ  NVARCHAR(200) COLLATE NOCASE,
    PRIMARY KEY (ID, 生徒番号)
);
INSERT INTO Ｔ＿メッセージ VALUES (2, 30, '夏休みの貸出は一人五冊までです。');
INSERT INTO Ｔ＿メッセージ VALUES (2, 10, '図書館からのお知らせ：');
INSERT INTO Ｔ＿メッセージ VALUES (1, 20, '蔵書点検のため八月は休館します。');
INSERT INTO Ｔ＿メッセージ VALUES (2, 20, '新しい絵本と図鑑が入りました。');

-- 基本情報（自動バックアップ：0 ドライブ直下、1 プログラムの Backup フォルダ、2 自動バックアップ指定のフォルダ）
CREATE TABLE Ｔ＿基本情報 (
    ID                    INT PRIMARY KEY,
    学校名                NVARCHAR(50) COLLATE NOCASE,
    自動バックアップ      INT NOT NULL DEFAULT 0,
    自動バックアップ指定  NVARCHAR(255) COLLATE NOCASE,
    図書記号項目          NVARCHAR(10) COLLATE NOCASE
);
INSERT INTO Ｔ＿基本情報 VALUES (1, 'さくら小学校', 1, 'C:\', '資料名1');

-- 媒体種別
CREATE TABLE Ｔ＿媒体種別マスタ (
    媒体種別CD  NVARCHAR(2) COLLATE NOCASE PRIMARY KEY,
    媒体種別    NVARCHAR(20) COLLATE NOCASE
);
INSERT INTO Ｔ＿媒体種別マスタ VALUES ('E', '絵本');
INSERT INTO Ｔ＿媒体種別マスタ VALUES ('P', '紙芝居');
INSERT INTO Ｔ＿媒体種別マスタ VALUES ('R', '参考図書');
INSERT INTO Ｔ＿媒体種別マスタ VALUES ('M', 'マンガ');
INSERT INTO Ｔ＿媒体種別マスタ VALUES ('C', 'ＣＤ');
INSERT INTO Ｔ＿媒体種別マスタ VALUES ('D', 'ＤＶＤ');

-- 図書（フラグは 10 が「該当しない」）
CREATE TABLE Ｔ＿図書 (
    ID                      INT PRIMARY KEY,
    登録番号                NUMERIC NOT NULL,
    選択                    BIT NOT NULL DEFAULT 0,
    受入日                  DATETIME,
    媒体種別CD              NVARCHAR(2) COLLATE NOCASE,
    媒体種別                NVARCHAR(20) COLLATE NOCASE,
    分類記号                NVARCHAR(10) COLLATE NOCASE,
    図書記号                NVARCHAR(10) COLLATE NOCASE,
    巻冊記号                NVARCHAR(10) COLLATE NOCASE,
    別置記号                NVARCHAR(10) COLLATE NOCASE,
    財源                    NVARCHAR(20) COLLATE NOCASE,
    受入先                  NVARCHAR(50) COLLATE NOCASE,
    価格                    NUMERIC,
    保管場所                NVARCHAR(50) COLLATE NOCASE,
    備考                    NVARCHAR(255) COLLATE NOCASE,
    付記事項                NVARCHAR(255) COLLATE NOCASE,
    注記                    NVARCHAR(255) COLLATE NOCASE,
    除籍フラグ              INT NOT NULL DEFAULT 10,
    除籍年月日              DATETIME,
    除籍番号                INT,
    除籍理由                NVARCHAR(100) COLLATE NOCASE,
    不明図書フラグ          INT NOT NULL DEFAULT 10,
    不明日                  DATETIME,
    不明理由                NVARCHAR(100) COLLATE NOCASE,
    不明図書回数            INT,
    帯出禁止フラグ          INT NOT NULL DEFAULT 10,
    バーコード印刷済フラグ  INT NOT NULL DEFAULT 10,
    任意項目                NVARCHAR(100) COLLATE NOCASE,
    背ラベル印刷済フラグ    INT NOT NULL DEFAULT 10
);
INSERT INTO Ｔ＿図書 VALUES (1, 1001, 0, '2023-04-10 00:00:00', 'E', '絵本', '913', 'モ', '', 'E', '公費', 'あおぞら書店', 1540, '絵本コーナー', '', '', '', 10, NULL, 0, '', 10, NULL, '', 0, 10, 20, '', 20);
INSERT INTO Ｔ＿図書 VALUES (2, 1002, 0, '2023-04-10 00:00:00', '', '', '457', 'キ', '1', '', '公費', 'あおぞら書店', 3080, '図鑑の棚', '', '', '', 10, NULL, 0, '', 10, NULL, '', 0, 10, 20, '', 20);
INSERT INTO Ｔ＿図書 VALUES (3, 1003, 0, '2024-05-20 00:00:00', 'P', '紙芝居', '913', 'マ', '', 'P', '寄贈', 'ＰＴＡ', 2200, '紙芝居の棚', '', '', '', 10, NULL, 0, '', 10, NULL, '', 0, 20, 20, '', 20);

-- 図書詳細（ID は Ｔ＿図書.ID）
CREATE TABLE Ｔ＿図書詳細 (
    ID            INT PRIMARY KEY,
    ISBN          NVARCHAR(20) COLLATE NOCASE,
    書名          NVARCHAR(255) COLLATE NOCASE,
    書名かな      NVARCHAR(255) COLLATE NOCASE,
    副書名        NVARCHAR(255) COLLATE NOCASE,
    副書名かな    NVARCHAR(255) COLLATE NOCASE,
    叢書名等      NVARCHAR(255) COLLATE NOCASE,
    叢書名等かな  NVARCHAR(255) COLLATE NOCASE,
    著者名        NVARCHAR(255) COLLATE NOCASE,
    著者名かな    NVARCHAR(255) COLLATE NOCASE,
    出版社        NVARCHAR(100) COLLATE NOCASE,
    版年          INT,
    頁数          NVARCHAR(20) COLLATE NOCASE,
    判型          NVARCHAR(20) COLLATE NOCASE,
    本体価格      NUMERIC,
    TRCMARCNO     NVARCHAR(20) COLLATE NOCASE,
    内容紹介      NVARCHAR(1000) COLLATE NOCASE,
    件名          NVARCHAR(255) COLLATE NOCASE,
    学習件名      NVARCHAR(255) COLLATE NOCASE,
    利用対象      NVARCHAR(50) COLLATE NOCASE
);
INSERT INTO Ｔ＿図書詳細 VALUES (1, '9784881230121', 'もりのおんがくかい', 'モリノオンガクカイ', '', '', 'あおぞらえほん', 'アオゾラエホン', '山田 花子', 'ヤマダ ハナコ', 'あおぞら書房', 2019, '32p', '27cm', 1400, '', '森の動物たちが集まって音楽会をひらく。', '森-絵本', '音楽``オンガク``', '幼児');
INSERT INTO Ｔ＿図書詳細 VALUES (2, '9784884560119', 'きょうりゅうのひみつ', 'キョウリュウノヒミツ', '', '', 'こどもずかん', 'コドモズカン', '佐藤 一郎', 'サトウ イチロウ', 'みどり出版', 2018, '64p', '26cm', 2800, '', '恐竜のくらしと体のしくみを絵で説明する。', '恐竜', '恐竜``キョウリュウ``12', '小学低学年');
INSERT INTO Ｔ＿図書詳細 VALUES (3, '9784881230367', 'まほうのかさ', 'マホウノカサ', '', '', '', '', '鈴木 次郎', 'スズキ ジロウ', 'あおぞら書房', 2017, '12枚', '38cm', 2000, '', '雨の日にひろった傘で空を飛ぶ紙芝居。', '紙芝居', '', '幼児');
