-- Floor map sample (after seed.sql): icons whose links show each kind of jump, on the root floor
-- レイアウト.jpg and on 本館1F.jpg. The Excel workbooks are in Data\DevArrangeExcelInput.

-- Icon sub-types with their own name and link (DevIcon2, keyed by yobi3 = tag field 5):
-- an Excel-drawn floor, an Excel view, a personal list and a search.
INSERT INTO M90_Config (devicechange, configname, number, value, remarks, line, yobi3, yobi17, yobi18, yobi25) VALUES
('0', 'DevIcon2', 3, 'FL', '別館1F',     521, 'XLS-FLOOR', '30', '30', '#XlsFloor ..\..\..\..\Data\DevArrangeExcelInput\別館1F.xlsx'),
('0', 'DevIcon2', 4, 'TL', '内線一覧',   522, 'XLS-VIEW',  '30', '30', '#XlsView ..\..\..\..\Data\DevArrangeExcelInput\内線一覧.xlsx'),
('0', 'DevIcon2', 5, 'TL', 'パーソナル', 523, 'PERSONAL',  '30', '30', '#Personal U001'),
('0', 'DevIcon2', 6, 'TL', '外科',       524, 'TEL-GEKA',  '30', '30', '外科');

-- devicechange is the icon set of the ｱｲｺﾝ切替 combo (1 to 4; 全アイコン shows every set, and so
-- does a floor change). The root floor opens on set 1: these icons are in set 1, 総務課 in set 2.

INSERT INTO M01_DevArrange (delflg, serialno, arrangecode, departcode, roomcode, devicetype, devicesubtype, devicechange, devicecode, devicename, icontop, icontophig, iconleft, iconleftwid, spliticontop, spliticonleft, other, yobi3, adddate, addid) VALUES
('0', 4, '00000004', '',     '',    'FL', 'FLOOR', '1', 'FL02', '別館1F',     379, 409, 506, 536, 379, 506, '00000004|#FFFFFF|#000000||XLS-FLOOR||電話|icon|9|30|30|FLOOR||379|506|0100|0109|3|..\..\..\..\Data\Icon\\案内-フロア(標準).png', 'レイアウト.jpg', '2026/01/05 09:00:00', 'U001'),
('0', 5, '00000005', '',     '',    'TL', 'TEL',   '1', 'TL02', '内線一覧',   379, 409, 106, 136, 379, 106, '00000005|#FFFFFF|#000000||XLS-VIEW||電話|icon|9|30|30|TEL||379|106|0100|0109|3|..\..\..\..\Data\Icon\\電話-PHS(標準).png',   'レイアウト.jpg', '2026/01/05 09:00:00', 'U001'),
('0', 6, '00000006', '',     '',    'TL', 'TEL',   '1', 'TL03', 'パーソナル', 179, 209, 606, 636, 179, 606, '00000006|#FFFFFF|#000000||PERSONAL||電話|icon|9|30|30|TEL||179|606|0100|0109|3|..\..\..\..\Data\Icon\\電話-PHS(標準).png',   'レイアウト.jpg', '2026/01/05 09:00:00', 'U001'),
('0', 7, '00000007', '0102', 'R01', 'TL', 'TEL',   '1', 'TL01', '外科',       279, 309, 206, 236, 279, 206, '00000007|#FFFFFF|#000000||TEL-GEKA||電話|icon|9|30|30|TEL||279|206|0100|0109|3|..\..\..\..\Data\Icon\\電話-内線(標準).png',   'レイアウト.jpg', '2026/01/05 09:00:00', 'U001'),
('0', 8, '00000008', '0101', 'R02', 'TL', 'TEL',   '1', 'TL02', '内科',       179, 209, 306, 336, 179, 306, '00000008|#FFFFFF|#000000||TEL-NAIKA||電話|icon|9|30|30|TEL||179|306|0100|0109|3|..\..\..\..\Data\Icon\\電話-内線(標準).png',   '本館1F.jpg',     '2026/01/05 09:00:00', 'U001'),
('0', 9, '00000009', '0201', 'R01', 'TL', 'TEL',   '2', 'TL02', '総務課',     279, 309, 406, 436, 279, 406, '00000009|#FFFFFF|#000000||TEL-SOUMU||電話|icon|9|30|30|TEL||279|406|0100|0109|3|..\..\..\..\Data\Icon\\電話-内線(標準).png',   'レイアウト.jpg', '2026/01/05 09:00:00', 'U001');
