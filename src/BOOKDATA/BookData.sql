-- 児童書誌データ（BOOKDATA\BookData.mdb）
-- 書誌データ検索（frm_122_Syosi）の「児童書誌データ」が読む表。ISBN は 978-4-xxxxxx-xx-x の形で持つ。
CREATE TABLE Bookdata (
    ISBN            TEXT COLLATE NOCASE,
    書名            TEXT COLLATE NOCASE,
    書名ふりがな    TEXT COLLATE NOCASE,
    著者名          TEXT COLLATE NOCASE,
    著者名ふりがな  TEXT COLLATE NOCASE,
    出版社          TEXT COLLATE NOCASE,
    出版年          INTEGER,
    価格            NUMERIC,
    叢書名等        TEXT COLLATE NOCASE,
    頁数            TEXT COLLATE NOCASE,
    分類記号        TEXT COLLATE NOCASE,
    別置記号        TEXT COLLATE NOCASE,
    件名            TEXT COLLATE NOCASE,
    内容            TEXT COLLATE NOCASE,
    判型            TEXT COLLATE NOCASE,
    巻冊記号        TEXT COLLATE NOCASE,
    付記事項        TEXT COLLATE NOCASE,
    叢書名等かな    TEXT COLLATE NOCASE
);

INSERT INTO Bookdata VALUES ('978-4-900101-01-2', 'ねこのたび', 'ネコノタビ', '山田花子', 'ヤマダハナコ', 'ひまわり書房', 2019, 1300, 'ひまわりえほん', '32p', '726', 'E', 'ねこ', 'ねこが町から海まで旅をする絵本。', '27cm', NULL, NULL, 'ヒマワリエホン');
INSERT INTO Bookdata VALUES ('978-4-900101-02-9', 'ねこのなつやすみ', 'ネコノナツヤスミ', '山田花子', 'ヤマダハナコ', 'ひまわり書房', 2021, 1400, 'ひまわりえほん', '32p', 'E', NULL, 'ねこ', 'なつやすみにねこがおばあちゃんの家へ行く。', '22cm', NULL, NULL, 'ヒマワリエホン');
INSERT INTO Bookdata VALUES ('978-4-900101-03-6', 'まよなかのねこ', 'マヨナカノネコ', '鈴木みどり', 'スズキミドリ', 'ひまわり書房', 2018, 1200, NULL, '64p', '913', NULL, 'ねこ', '夜の町を歩くねこの話。', '21cm', NULL, NULL, NULL);
INSERT INTO Bookdata VALUES ('978-4-900404-01-4', 'ももたろう', 'モモタロウ', '高橋まこと', 'タカハシマコト', 'どうわ社', 2015, 2500, 'むかしばなし紙芝居', '12枚', '913', 'P', '昔話', 'ももから生まれた男の子が鬼退治に行く。', '27×38cm', NULL, '紙芝居', 'ムカシバナシカミシバイ');
INSERT INTO Bookdata VALUES ('978-4-900202-01-6', 'うちゅうのふしぎ', 'ウチュウノフシギ', '佐藤一郎', 'サトウイチロウ', 'あおぞら出版', 2020, 1800, 'かがくのほん', '48p', '440', NULL, '宇宙', '星や惑星のしくみをやさしく説明する。', '26cm', '1', NULL, 'カガクノホン');
INSERT INTO Bookdata VALUES ('978-4-900202-02-3', 'ほしのずかん', 'ホシノズカン', '佐藤一郎', 'サトウイチロウ', 'あおぞら出版', 2022, 2000, 'かがくのほん', '56p', '443', NULL, '星座', '四季の星座を写真で紹介する。', '26cm', '2', NULL, 'カガクノホン');
INSERT INTO Bookdata VALUES ('978-4-900303-01-0', 'はじめてのりょうり', 'ハジメテノリョウリ', '鈴木みどり', 'スズキミドリ', 'もりのこ社', 2017, 1500, NULL, '40p', '596', NULL, '料理', '子どもがひとりで作れるかんたんな料理。', '24cm', NULL, NULL, NULL);
INSERT INTO Bookdata VALUES ('978-4-900303-02-7', 'ことばあそびうた', 'コトバアソビウタ', '田中たろう', 'タナカタロウ', 'もりのこ社', 2016, NULL, NULL, '80p', '911', NULL, '詩', 'ことばあそびの詩を集めた本。', '20cm', NULL, NULL, NULL);
