-- DevClassLib sample (after seed.sql): rows for the library calls no screen makes.

-- Mail address book (M01_Mail, ClassMail): an office, its department and its contact.
INSERT INTO M01_Mail (recordkey, delflg, serialno, officeName, address, depart, tantouName, tantouKana, mailAddress, industries, status) VALUES
('M00000001', '0', 1, '東都医療機器', '東京都千代田区', '営業部', '高田 修', 'タカダ オサム',   'takada@localhost', '医療機器', '使用中'),
('M00000002', '0', 2, '北斗通信',     '札幌市中央区',   '保守課', '青山 恵', 'アオヤマ メグミ', 'aoyama@localhost', '通信',     '使用中');

-- Icon legend print (ClassExcel.Excel_UsageGuidePrint), row 0: yobi2 row height, yobi3/yobi4 font, yobi5-9 the
-- columns of icon slots 1-5 (image, name, type key, yobi4, yobi5), yobi10/11 icon height/width, yobi12 the
-- columns holding images, yobi13 icons per row. Also the icon layout of the list print with a drawing.
INSERT INTO M90_Config (devicechange, configname, number, value, line, yobi1, yobi2, yobi3, yobi4, yobi5, yobi6, yobi7, yobi8, yobi9, yobi10, yobi11, yobi12, yobi13)
VALUES ('0', 'UsageGuidePrint', 0, '凡例', 80001, '9', '24', 'MS Gothic', '9', 'A|B|C|D|E', 'F|G|H|I|J', '', '', '', '20', '20', 'A|F', '2');

-- Icons of the legend (any configname DevIcon%): yobi1 1 = an icon, 2 = an icon heading a group (key yobi3),
-- 3 = a member of the group named in value; devicechange = the icon set (1-4); yobi20 the image.
INSERT INTO M90_Config (devicechange, configname, number, value, remarks, line, yobi1, yobi3, yobi20) VALUES
('1', 'DevIconLegend', 1, '',    '電話',     80011, '1', 'TEL',   '..\..\..\..\Data\Icon\電話-内線(標準).png'),
('1', 'DevIconLegend', 2, '',    'フロア',   80012, '1', 'FLOOR', '..\..\..\..\Data\Icon\案内-フロア(標準).png'),
('1', 'DevIconLegend', 3, '',    '内線電話', 80013, '2', 'TEL',   '..\..\..\..\Data\Icon\電話-PHS(標準).png'),
('1', 'DevIconLegend', 4, 'TEL', '内科',     80014, '3', '',      ''),
('1', 'DevIconLegend', 5, 'TEL', '総務課',   80015, '3', '',      '');

-- Device label (ClassExcel.Excel_LabelPrint): number = the device field (2 arrange code, 3 department,
-- 5 room, 7 device code, 8 device name), yobi1 the row and yobi2 the column on the label sheet, yobi3 1 = printed.
INSERT INTO M90_Config (devicechange, configname, number, value, line, yobi1, yobi2, yobi3) VALUES
('0', 'DevArrangeLabelPrint', 1, '',           80021, '',  '',  '0'),
('0', 'DevArrangeLabelPrint', 2, '配置コード', 80022, '1', '2', '1'),
('0', 'DevArrangeLabelPrint', 3, '部署コード', 80023, '2', '2', '1'),
('0', 'DevArrangeLabelPrint', 4, '',           80024, '',  '',  '0'),
('0', 'DevArrangeLabelPrint', 5, '部屋コード', 80025, '3', '2', '1'),
('0', 'DevArrangeLabelPrint', 6, '',           80026, '',  '',  '0'),
('0', 'DevArrangeLabelPrint', 7, '機器コード', 80027, '4', '2', '1'),
('0', 'DevArrangeLabelPrint', 8, '機器名',     80028, '5', '2', '1');

-- Department list of a floor (ClassDepart.Cmb_DepartSet): number = the M10_Depart field (3 code, 4 name),
-- yobi12 heading, yobi13 grid column (99 = hidden), yobi14 width. Departments with a blank yobi1 are not listed.
INSERT INTO M90_Config (devicechange, configname, number, value, line, yobi12, yobi13, yobi14) VALUES
('0', 'departMaintenance', 3, 'departcode', 80031, '部署コード', '1', '80'),
('0', 'departMaintenance', 4, 'departname', 80032, '部署名',     '2', '150');
