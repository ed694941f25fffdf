-- NocsBook（ノックス書誌データ）：初めて開いたときにこのスクリプトから作成する
-- MarcData：ノックスデータ取込み（GetNocsMarcData）が TRCMARCNO ごとに書き込む書誌
CREATE TABLE MarcData (
    ID INTEGER PRIMARY KEY,
    TRCMARCNO TEXT COLLATE NOCASE,
    ISBN TEXT COLLATE NOCASE,
    書名 TEXT COLLATE NOCASE,
    書名ふりがな TEXT COLLATE NOCASE,
    叢書名等 TEXT COLLATE NOCASE,
    叢書名等かな TEXT COLLATE NOCASE,
    著者名 TEXT COLLATE NOCASE,
    著者名ふりがな TEXT COLLATE NOCASE,
    出版社 TEXT COLLATE NOCASE,
    出版年 INTEGER,
    価格 CURRENCY,
    頁数 TEXT COLLATE NOCASE,
    判型 TEXT COLLATE NOCASE,
    分類記号 TEXT COLLATE NOCASE,
    別置記号 TEXT COLLATE NOCASE,
    図書記号 TEXT COLLATE NOCASE,
    巻冊記号 TEXT COLLATE NOCASE,
    件名 TEXT COLLATE NOCASE,
    内容紹介 TEXT COLLATE NOCASE,
    付記事項 TEXT COLLATE NOCASE,
    登録番号 DOUBLE
);

INSERT INTO MarcData (ID, TRCMARCNO, ISBN, 書名, 書名ふりがな, 叢書名等, 叢書名等かな, 著者名, 著者名ふりがな, 出版社, 出版年, 価格, 頁数, 判型, 分類記号, 別置記号, 図書記号, 巻冊記号, 件名, 内容紹介, 付記事項, 登録番号) VALUES
(1, '22000021', '9784909999214', 'かぜのふくおか', 'ｶｾﾞ ﾉ ﾌｸ ｵｶ', '', '', '小林 みどり', 'ｺﾊﾞﾔｼ ﾐﾄﾞﾘ', 'ひだまり書房', 2022, 1300, '32p', '24cm', '913.6', '', '', '', '風', '丘に吹く風と子どもたちのお話。', '', NULL),
(2, '22000022', '9784909999221', 'こん虫のくらし', 'ｺﾝﾁｭｳ ﾉ ｸﾗｼ', 'かがくのとびら', 'ｶｶﾞｸ ﾉ ﾄﾋﾞﾗ', '高橋 星夫', 'ﾀｶﾊｼ ﾎｼｵ', 'あおぞら出版', 2021, 2000, '47p', '27cm', '486', '', '', '', '昆虫', '身近な虫の一年を写真で紹介する。', '', NULL);

-- Nocs_Marc：ノックスのタグ（タグ＋サブフィールド記号）と MarcData の項目の対応
-- Type は STRING / LONG / DOUBLE / DATE、ZenHan が 0 の文字列は半角にする
CREATE TABLE Nocs_Marc (
    ID INTEGER PRIMARY KEY,
    TagName TEXT COLLATE NOCASE,
    FieldName TEXT COLLATE NOCASE,
    Type TEXT COLLATE NOCASE,
    ZenHan INTEGER
);

INSERT INTO Nocs_Marc (ID, TagName, FieldName, Type, ZenHan) VALUES
(1, '020A', 'ISBN', 'STRING', 0),
(2, '251A', '書名', 'STRING', 1),
(3, '251D', '書名ふりがな', 'STRING', 0),
(4, '281A', '叢書名等', 'STRING', 1),
(5, '281D', '叢書名等かな', 'STRING', 0),
(6, '351A', '著者名', 'STRING', 1),
(7, '351D', '著者名ふりがな', 'STRING', 0),
(8, '271A', '出版社', 'STRING', 1),
(9, '272A', '出版年', 'DATE', 0),
(10, '291A', '頁数', 'STRING', 0),
(11, '291C', '判型', 'STRING', 0),
(12, '301A', '価格', 'DOUBLE', 0),
(13, '677A', '分類記号', 'STRING', 0),
(14, '651A', '件名', 'STRING', 1),
(15, '377A', '内容紹介', 'STRING', 1);
