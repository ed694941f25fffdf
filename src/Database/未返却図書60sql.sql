-- 未返却図書を見つけるためのデータベース（未返却図書60sql：終了時のバックアップで NOINIT で追記される）
-- SQL Server の代替（SQLite）がこのスクリプトからデータベースを作る。

CREATE TABLE 未返却図書 (
    登録番号    NUMERIC NOT NULL,
    書名        NVARCHAR(255) COLLATE NOCASE,
    生徒番号    INT,
    氏名        NVARCHAR(50) COLLATE NOCASE,
    貸出日      DATETIME,
    返却予定日  DATETIME
);
INSERT INTO 未返却図書 VALUES (1001, 'もりのおんがくかい', 10, '青木 さくら', '2024-06-03 00:00:00', '2024-06-17 00:00:00');
INSERT INTO 未返却図書 VALUES (1002, 'きょうりゅうのひみつ', 20, '井上 ゆうと', '2024-06-05 00:00:00', '2024-06-19 00:00:00');
