-- The messages the program shows (clsCommDB.FncGET_MSG).
INSERT INTO MSG VALUES (15, '該当するデータがありません。');
INSERT INTO MSG VALUES (17, '入力内容に誤りがあります。確認してください。');
INSERT INTO MSG VALUES (20, 'ファイルの書出しでエラーが発生しました。');
INSERT INTO MSG VALUES (21, '書出しを中止しました。');
INSERT INTO MSG VALUES (22, 'ファイル名はＰＤＦ（.PDF）で指定してください。');
INSERT INTO MSG VALUES (23, 'ファイル名はＣＳＶ（.CSV）で指定してください。');
INSERT INTO MSG VALUES (24, '印刷中です。しばらくお待ちください。');
INSERT INTO MSG VALUES (25, '印刷を終了しました。');
INSERT INTO MSG VALUES (26, 'ＣＳＶ書出し中です。しばらくお待ちください。');
INSERT INTO MSG VALUES (27, 'ＣＳＶ書出しを終了しました。');
INSERT INTO MSG VALUES (28, 'ＰＤＦ書出しの準備中です。');
INSERT INTO MSG VALUES (29, 'ＰＤＦ書出し中です。しばらくお待ちください。');
INSERT INTO MSG VALUES (87, '＊＊商品未登録＊＊');
INSERT INTO MSG VALUES (90, '画面定義ファイルが読めません。画面を終了します。');
