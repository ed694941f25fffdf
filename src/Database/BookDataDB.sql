-- 書誌データ（BookDataDB：MC.Str.BookDataConnection の先）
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
INSERT INTO Bookdata VALUES ('9784881230121', 'もりのおんがくかい', 'もりのおんがくかい', '山田 花子', 'やまだ はなこ', 'あおぞら書房', 2019, 1400, 'あおぞらえほん', '32p', '913', 'E', '森-絵本', '森の動物たちが集まって音楽会をひらく。', '27cm', '', '', 'あおぞらえほん');
INSERT INTO Bookdata VALUES ('9784881230299', 'ほしぞらのさんぽ', 'ほしぞらのさんぽ', '山田 花子', 'やまだ はなこ', 'あおぞら書房', 2021, 1500, 'あおぞらえほん', '32p', '913', 'E', '星-絵本', 'ねむれない子ねこが夜空を歩いて星をかぞえる。', '27cm', '', '', 'あおぞらえほん');
INSERT INTO Bookdata VALUES ('9784884560119', 'きょうりゅうのひみつ', 'きょうりゅうのひみつ', '佐藤 一郎', 'さとう いちろう', 'みどり出版', 2018, 2800, 'こどもずかん', '64p', '457', '', '恐竜', '恐竜のくらしと体のしくみを絵で説明する。', '26cm', '1', '', 'こどもずかん');
INSERT INTO Bookdata VALUES ('9784884560287', 'うみのいきもの', 'うみのいきもの', '佐藤 一郎', 'さとう いちろう', 'みどり出版', 2020, 2800, 'こどもずかん', '64p', '481', '', '海洋動物', '海にすむ生きものを深さごとに紹介する図鑑。', '26cm', '2', '', 'こどもずかん');
INSERT INTO Bookdata VALUES ('9784881230367', 'まほうのかさ', 'まほうのかさ', '鈴木 次郎', 'すずき じろう', 'あおぞら書房', 2017, 2000, NULL, '12枚', '913', 'P', '紙芝居', '雨の日にひろった傘で空を飛ぶ紙芝居。', '38cm', '', '紙芝居', NULL);
INSERT INTO Bookdata VALUES ('9784887890145', 'ロボットくんのいちにち', 'ろぼっとくんのいちにち', '高橋 三奈', 'たかはし みな', 'ひかり社', 2022, 1300, NULL, '40p', '913', 'E', 'ロボット-絵本', NULL, '22cm', NULL, NULL, NULL);
