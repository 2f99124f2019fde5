-- Help, screen builder sample (after seed.sql).

-- Help topics of the other three sections of the help button (P08): linkdivision1 n = a tab of section n
-- (設計書 1, マニュアル 2, 操作例 3, その他 4), nm = a line of tab m; shortname2 = manual in ManualPath.
INSERT INTO M09_Name (namecode, namename, shortname1, shortname2, linkdivision1, namedivision, line) VALUES
('03', '検索',               '',                                         '',         '2',  'P08', 23),
('04', '一覧',               '',                                         '',         '2',  'P08', 24),
('05', '氏名で探す',         '氏名・フリガナの一部で検索します。',       '利用手順', '21', 'P08', 25),
('06', '一覧を印刷する',     '検索結果をExcelに出力します。',            '',         '22', 'P08', 26),
('07', '内線を調べる',       '',                                         '',         '3',  'P08', 27),
('08', '内線番号で探す',     '検索欄に内線番号を入力します。',           '利用手順', '31', 'P08', 28),
('09', 'お問い合わせ',       '',                                         '',         '4',  'P08', 29),
('10', '問い合わせ票を送る', 'ヘルプデスクに問い合わせ票を送ります。',  '',         '41', 'P08', 30);

-- A layout of its own name for the screen builder (#builder BuilderSample): header row with the line ranges
-- (yobi3-7 first line of tabs 1-5, yobi8 last line), one tab with a combo whose list is yobi24-26 (#YOBI24,3)
-- and a label with a font detail (yobi15).
INSERT INTO M90_Config (devicechange, configname, number, value, line, yobi1, yobi2, yobi3, yobi4, yobi5, yobi6, yobi7, yobi8)
VALUES ('0', 'BuilderSample', 0, '見本', 90000, '664', '1170', '90010', '91010', '92010', '93010', '94010', '94999');
INSERT INTO M90_Config (devicechange, configname, number, value, line, yobi2, yobi3, yobi4, yobi5, yobi6, yobi7, yobi8, yobi15, yobi24, yobi25, yobi26) VALUES
('0', 'BuilderSample1', 0, '見本',   90010, '',         '',         '',          '',    '',   '',    '',   '',     '',     '',     ''),
('0', 'BuilderSample1', 1, '',       90020, 'Label',    'LblKind',  '区分',      '20',  '20', '100', '25', 'Bold', '',     '',     ''),
('0', 'BuilderSample1', 2, 'syurui', 90030, 'ComboBox', 'CmbKind',  '#YOBI24,3', '120', '20', '200', '25', '',     'PHS',  '内線', '外線');
