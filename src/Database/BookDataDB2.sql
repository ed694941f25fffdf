-- 書誌データ（BookDataDB2：MC.Str.BookDataConnection2 の先）
-- SQL Server の代替（SQLite）がこのスクリプトからデータベースを作る。ISBN はハイフンなしの13桁。

CREATE TABLE Bookdata (
    ISBN          NVARCHAR(20) COLLATE NOCASE,
    書名          NVARCHAR(255) COLLATE NOCASE,
    書名ふりがな  NVARCHAR(255) COLLATE NOCASE,
    著者名        NVARCHAR(255) COLLATE NOCASE,
    著者名ふりがな NVARCHAR(255) COLLATE NOCASE,
    出版社        NVARCHAR(100) COLLATE NOCASE,
    出版年        INT,
    価格          NUMERIC,
    叢書名等      NVARCHAR(255) COLLATE NOCASE,
    頁数          NVARCHAR(20) COLLATE NOCASE,
    分類記号      NVARCHAR(10) COLLATE NOCASE,
    別置記号      NVARCHAR(10) COLLATE NOCASE,
    件名          NVARCHAR(255) COLLATE NOCASE,
    内容          NVARCHAR(1000) COLLATE NOCASE,
    判型          NVARCHAR(20) COLLATE NOCASE,
    巻冊記号      NVARCHAR(10) COLLATE NOCASE,
    付記事項      NVARCHAR(255) COLLATE NOCASE,
    叢書名等かな  NVARCHAR(255) COLLATE NOCASE
);
INSERT INTO Bookdata VALUES ('9784887890213', 'そらとぶくじら', 'そらとぶくじら', '中村 海', 'なかむら うみ', 'ひかり社', 2023, 1500, NULL, '32p', '913', 'E', 'くじら-絵本', '雲の海を泳ぐくじらと女の子の旅。', '25cm', '', '', NULL);
INSERT INTO Bookdata VALUES ('9784884560355', 'ことばのずかん', 'ことばのずかん', '佐藤 一郎', 'さとう いちろう', 'みどり出版', 2022, 3000, 'こどもずかん', '96p', '814', '', '語彙', '身近なことばを絵と例文で覚える。', '26cm', '3', '', 'こどもずかん');
INSERT INTO Bookdata VALUES ('9784881230435', 'あめのひのぼうけん', 'あめのひのぼうけん', '山田 花子', 'やまだ はなこ', 'あおぞら書房', 2023, 1450, 'あおぞらえほん', '32p', '913', 'E', '雨-絵本', '長ぐつをはいて水たまりの向こうへ出かける。', '27cm', '', '', 'あおぞらえほん');
