-- Sample data: a fresh trial database of a made-up facility (架空の施設).
-- Dates are text 'yyyy/MM/dd HH:mm:ss' as the program writes them. Journal and inquiry rows take
-- dates relative to the time the database is built, so the screens that look back a few days show them.
-- M90_Config.line is the row id the editors update by, so it is unique across the table.
-- Blank config fields take the defaults written in the code.

-- Facility information. yobi1 架空の施設 with yobi6 blank is a fresh trial; yobi4/yobi5 are past dates.
INSERT INTO M90_Config (devicechange, configname, number, value, line, yobi1, yobi4, yobi5, yobi6)
VALUES ('0', 'DepartInfo', 0, '施設情報', 1, '架空の施設', '2020/01/01', '2020/01/01', '');

-- Main window settings (row 0). yobi7 root floor image, yobi8 the admin password, yobi10 the button image
-- folder (file names default in code), yobi39 MDB backup folder, 40 the phone types, 41 the status mask.
INSERT INTO M90_Config (devicechange, configname, number, value, line, yobi1, yobi2, yobi3, yobi4, yobi5, yobi6, yobi7, yobi8, yobi10, yobi36, yobi37, yobi39, yobi40, yobi41, yobi43, yobi44, yobi45)
VALUES ('0', 'PhoneKeySearch', 0, '設定', 2, '0', '21', 'MS Gothic', '9.75', '742', '1293', '..\..\..\..\Data\DevArrangeJpegInput\レイアウト.jpg', 'admin', '..\..\..\..\Data\DevArrangeJpeg\', '#FFFFFF', '#F0FFFF', '..\..\..\..\Data\Backup\', 'PHS|社給携帯|IP|アナログ|日病モバイル', '使用中|公開', '14', 'Gold', '0');

-- Department password triple: yobi4 password, yobi5 department (the list shows depart LIKE it), yobi6 layout slot of PhoneName2.
INSERT INTO M90_Config (devicechange, configname, number, value, line, yobi4, yobi5, yobi6)
VALUES ('0', 'PhonePassword', 0, '部門', 3, 'naika', '内科', '1');

-- Screens whose settings all default in code: one row each.
INSERT INTO M90_Config (devicechange, configname, number, value, line) VALUES
('0', 'PhoneSort',            0, '設定', 4),
('0', 'PhoneDisp',            0, '設定', 5),
('0', 'PhoneChangeDisp',      0, '設定', 6),
('0', 'PhonePersonal',        0, '設定', 7),
('0', 'PhoneRecListEdit',     0, '設定', 8),
('0', 'PhoneNameOption',      0, '設定', 9),
('0', 'PhoneName2Option',     0, '設定', 10),
('0', 'PhoneExport',          0, '設定', 11),
('0', 'PhoneExpPreview',      0, '設定', 12),
('0', 'PhoneImport',          0, '設定', 13),
('0', 'PhoneHisListEdit',     0, '設定', 14),
('0', 'PhoneContactListMain', 0, '設定', 15),
('0', 'PhoneDetail',          0, '詳細', 16),
('0', 'PhoneContactAns',      0, '回答', 17);

-- Inquiry form: yobi11 is the address inquiries are mailed to.
INSERT INTO M90_Config (devicechange, configname, number, value, line, yobi11)
VALUES ('0', 'PhoneContact', 0, '問い合わせ', 18, 'helpdesk@localhost');

-- Columns of the phone lists: value = field, yobi1 title, yobi2 width, yobi3 IME (0 on, 1 off), yobi4 alignment
-- (16 left, 32 centre, 64 right), yobi5 editable. Positions (999 hidden) and Excel columns per screen:
-- yobi26/28 main window, yobi18/20 admin mode and list input, yobi22/24 personal list, yobi10/12 search result,
-- yobi32 mobile export, yobi14 Excel import (format 1), yobi44 change display with yobi45 1 = changes listed,
-- yobi46/47 journal list input position and editable.
INSERT INTO M90_Config (devicechange, configname, number, value, line, yobi1, yobi2, yobi3, yobi4, yobi5, yobi26, yobi28, yobi18, yobi20, yobi14, yobi22, yobi24, yobi10, yobi12, yobi32, yobi44, yobi45, yobi46, yobi47) VALUES
('0', 'PhoneName', 1,  'serialno',       101, '連番',         '50',  '1', '64', '1', '999', '',  '1',  'A', 'A', '999', '',  '999', '',  '',  '999', '1', '1',  '1'),
('0', 'PhoneName', 2,  'building',       102, '建物',         '60',  '0', '16', '1', '999', '',  '2',  'B', 'B', '999', '',  '999', '',  '',  '999', '1', '2',  '1'),
('0', 'PhoneName', 3,  'floor',          103, 'フロア',       '50',  '0', '16', '1', '9',   'I', '3',  'C', 'C', '999', '',  '9',   'I', '',  '999', '1', '3',  '1'),
('0', 'PhoneName', 4,  'depart',         104, '部署',         '100', '0', '16', '1', '3',   'C', '4',  'D', 'D', '2',   'B', '3',   'C', '',  '2',   '1', '4',  '1'),
('0', 'PhoneName', 5,  'occupation',     105, '職種',         '90',  '0', '16', '1', '4',   'D', '5',  'E', 'E', '999', '',  '4',   'D', '',  '999', '1', '5',  '1'),
('0', 'PhoneName', 6,  'post',           106, '役職',         '60',  '0', '16', '1', '5',   'E', '6',  'F', 'F', '999', '',  '5',   'E', '',  '999', '1', '6',  '1'),
('0', 'PhoneName', 7,  'phonebook',      107, '氏名',         '110', '0', '16', '1', '1',   'A', '7',  'G', 'G', '1',   'A', '1',   'A', 'A', '1',   '1', '7',  '1'),
('0', 'PhoneName', 8,  'kananame',       108, 'フリガナ',     '120', '0', '16', '1', '2',   'B', '8',  'H', 'H', '999', '',  '2',   'B', '',  '999', '1', '8',  '1'),
('0', 'PhoneName', 9,  'syurui',         109, '種別',         '80',  '0', '32', '1', '6',   'F', '9',  'I', 'I', '3',   'C', '6',   'F', 'B', '999', '1', '9',  '1'),
('0', 'PhoneName', 10, 'extnumber',      110, '内線',         '70',  '1', '32', '1', '7',   'G', '10', 'J', 'J', '4',   'D', '7',   'G', 'C', '999', '1', '10', '1'),
('0', 'PhoneName', 11, 'smartphone',     111, '外線',         '110', '1', '32', '1', '8',   'H', '11', 'K', 'K', '5',   'E', '8',   'H', '',  '999', '1', '11', '1'),
('0', 'PhoneName', 12, 'phsInPhone',     112, 'PHS',          '70',  '1', '32', '1', '999', '',  '12', 'L', 'L', '999', '',  '999', '',  '',  '999', '1', '12', '1'),
('0', 'PhoneName', 13, 'companyInPhone', 113, '社給携帯',     '110', '1', '32', '1', '999', '',  '13', 'M', 'M', '999', '',  '999', '',  '',  '999', '1', '13', '1'),
('0', 'PhoneName', 14, 'ipInPhone',      114, 'IP',           '70',  '1', '32', '1', '999', '',  '14', 'N', 'N', '999', '',  '999', '',  '',  '999', '1', '14', '1'),
('0', 'PhoneName', 15, 'analogInPhone',  115, 'アナログ',     '70',  '1', '32', '1', '999', '',  '15', 'O', 'O', '999', '',  '999', '',  '',  '999', '1', '15', '1'),
('0', 'PhoneName', 16, 'mobileInPhone',  116, '日病モバイル', '90',  '1', '32', '1', '999', '',  '16', 'P', 'P', '999', '',  '999', '',  '',  '999', '1', '16', '1'),
('0', 'PhoneName', 17, 'status',         117, '状態',         '60',  '0', '32', '1', '999', '',  '17', 'Q', 'Q', '999', '',  '999', '',  '',  '999', '1', '17', '1'),
('0', 'PhoneName', 18, 'remarks',        118, '備考',         '150', '0', '16', '1', '999', '',  '18', 'R', 'R', '999', '',  '999', '',  '',  '999', '1', '18', '1');

-- Department list-input layouts, one row per PhoneName row in the same order: slot n keeps its position in
-- yobi(3n+1) and editable in yobi(3n+2). Only slot 1 (the 内科 password) is laid out.
INSERT INTO M90_Config (devicechange, configname, number, value, line, yobi4, yobi5) VALUES
('0', 'PhoneName2', 1,  'serialno',       201, '999', '0'),
('0', 'PhoneName2', 2,  'building',       202, '999', '0'),
('0', 'PhoneName2', 3,  'floor',          203, '999', '0'),
('0', 'PhoneName2', 4,  'depart',         204, '3',   '0'),
('0', 'PhoneName2', 5,  'occupation',     205, '4',   '0'),
('0', 'PhoneName2', 6,  'post',           206, '5',   '1'),
('0', 'PhoneName2', 7,  'phonebook',      207, '1',   '0'),
('0', 'PhoneName2', 8,  'kananame',       208, '2',   '0'),
('0', 'PhoneName2', 9,  'syurui',         209, '999', '0'),
('0', 'PhoneName2', 10, 'extnumber',      210, '6',   '1'),
('0', 'PhoneName2', 11, 'smartphone',     211, '999', '0'),
('0', 'PhoneName2', 12, 'phsInPhone',     212, '7',   '1'),
('0', 'PhoneName2', 13, 'companyInPhone', 213, '999', '0'),
('0', 'PhoneName2', 14, 'ipInPhone',      214, '999', '0'),
('0', 'PhoneName2', 15, 'analogInPhone',  215, '999', '0'),
('0', 'PhoneName2', 16, 'mobileInPhone',  216, '999', '0'),
('0', 'PhoneName2', 17, 'status',         217, '999', '0'),
('0', 'PhoneName2', 18, 'remarks',        218, '999', '0');

-- Grids of the Excel export, Excel import and column-name screens. Row 0 takes the defaults; rows 1-5 are the grid
-- columns, number = the item the code fills: yobi1 position, yobi2 width, yobi3 shown, yobi4 title, yobi9 alignment.
-- The export and import code finds its clickable items by column index, so each item sits at its own number.
INSERT INTO M90_Config (devicechange, configname, number, value, line, yobi1, yobi2, yobi3, yobi4, yobi9) VALUES
('0', 'PhoneExportList', 0, '設定',    301, '',  '',    '',  '',        ''),
('0', 'PhoneExportList', 1, 'No',      302, '1', '35',  '1', 'No',      '64'),
('0', 'PhoneExportList', 2, '出力',    303, '2', '45',  '1', '出力',    '32'),
('0', 'PhoneExportList', 3, '項目名',  304, '3', '150', '1', '項目名',  '16'),
('0', 'PhoneExportList', 4, '⇒',      305, '4', '30',  '1', '',        '32'),
('0', 'PhoneExportList', 5, 'Excel列', 306, '5', '60',  '1', 'Excel列', '32'),
('0', 'PhoneImportList', 0, '設定',    311, '',  '',    '',  '',        ''),
('0', 'PhoneImportList', 1, 'No',      312, '1', '35',  '1', 'No',      '64'),
('0', 'PhoneImportList', 2, '取込',    313, '2', '50',  '1', '取込',    '32'),
('0', 'PhoneImportList', 3, 'Excel列', 314, '3', '60',  '1', 'Excel列', '32'),
('0', 'PhoneImportList', 4, '⇒',      315, '4', '30',  '1', '',        '32'),
('0', 'PhoneImportList', 5, '項目名',  316, '5', '150', '1', '項目名',  '16');

-- Column-name editor grid: as above plus yobi6 input allowed, yobi7 IME (0 on), yobi10 maximum length.
-- Row 5's value must be 出力列 (the code warns of an old format otherwise).
INSERT INTO M90_Config (devicechange, configname, number, value, line, yobi1, yobi2, yobi3, yobi4, yobi6, yobi7, yobi9, yobi10) VALUES
('0', 'PhoneNameEdit', 0, '設定',     321, '',  '',    '',  '',         '',  '',  '',   ''),
('0', 'PhoneNameEdit', 1, 'No',       322, '1', '40',  '1', 'No',       '0', '1', '64', ''),
('0', 'PhoneNameEdit', 2, '見出し',   323, '2', '160', '1', '見出し',   '1', '0', '16', '50'),
('0', 'PhoneNameEdit', 3, '幅',       324, '3', '60',  '1', '幅',       '1', '1', '64', '5'),
('0', 'PhoneNameEdit', 4, '表示位置', 325, '4', '70',  '1', '表示位置', '1', '1', '64', '3'),
('0', 'PhoneNameEdit', 5, '出力列',   326, '5', '70',  '1', 'Excel列',  '0', '1', '32', '');

-- Inquiry list columns: value = M60_PhJournal field, yobi1 position, yobi2 width, yobi3 shown, yobi4 title
-- (登録日付/氏名/連絡先 are handled by name), yobi6 editable, yobi7 IME (0 on), yobi8 date format, yobi9 alignment.
-- yobi3 of a row is its 完了 mark.
INSERT INTO M90_Config (devicechange, configname, number, value, line, yobi1, yobi2, yobi3, yobi4, yobi6, yobi7, yobi8, yobi9) VALUES
('0', 'PhoneContactList', 1,  'recordkey',   401, '1',  '40',  '1', 'No',         '0', '1', '',           '64'),
('0', 'PhoneContactList', 2,  'adddate',     402, '2',  '90',  '1', '登録日付',   '0', '1', 'yyyy/MM/dd', '32'),
('0', 'PhoneContactList', 3,  'iraidepart',  403, '3',  '100', '1', '部署',       '0', '0', '',           '16'),
('0', 'PhoneContactList', 4,  'iraimanager', 404, '4',  '90',  '1', '氏名',       '0', '0', '',           '16'),
('0', 'PhoneContactList', 5,  'iraimanager', 405, '5',  '60',  '1', '連絡先',     '0', '1', '',           '32'),
('0', 'PhoneContactList', 6,  'yobi1',       406, '6',  '80',  '1', '区分',       '0', '0', '',           '16'),
('0', 'PhoneContactList', 7,  'question',    407, '7',  '240', '1', '問合せ内容', '0', '0', '',           '16'),
('0', 'PhoneContactList', 8,  'answer',      408, '8',  '200', '1', '回答',       '1', '0', '',           '16'),
('0', 'PhoneContactList', 9,  'yobi3',       409, '9',  '50',  '1', '完了',       '1', '0', '',           '32'),
('0', 'PhoneContactList', 10, 'yobi10',      410, '10', '60',  '1', '送信',       '0', '0', '',           '32');

-- Floor-map icon types. DevIcon rows are the slots icons are placed from (devicechange 'D'): yobi3 type key,
-- value device-code prefix, remarks name, yobi12/13 colours, yobi17/18 size, yobi19 3 = icon, yobi20 icon image
-- (blank = a free slot for a new image), yobi25 link (a search text, or a floor image to switch to).
-- DevIcon2 rows override name, link and size for an icon whose sub-type (tag field 5) matches yobi3.
INSERT INTO M90_Config (devicechange, configname, number, value, remarks, line, yobi3, yobi12, yobi13, yobi17, yobi18, yobi19, yobi20, yobi25) VALUES
('D', 'DevIcon',  1, 'TL', '電話',   501, 'TEL',       '#FFFFFF', '#000000', '30', '30', '3', '..\..\..\..\Data\Icon\\電話-内線(標準).png',   ''),
('D', 'DevIcon',  2, 'FL', '本館1F', 502, 'FLOOR',     '#FFFFFF', '#000000', '30', '30', '3', '..\..\..\..\Data\Icon\\案内-フロア(標準).png', '..\..\..\..\Data\DevArrangeJpegInput\本館1F.jpg'),
('D', 'DevIcon',  3, 'IC', '',       503, 'ICON3',     '#FFFFFF', '#000000', '',   '',   '',  NULL,                                            ''),
('0', 'DevIcon2', 1, 'TL', '内科',   511, 'TEL-NAIKA', '',        '',        '30', '30', '',  NULL,                                            '内科'),
('0', 'DevIcon2', 2, 'TL', '総務課', 512, 'TEL-SOUMU', '',        '',        '30', '30', '',  NULL,                                            '総務課');

-- Detail screen (PhoneDetail1..5, one tab each; empty tabs are dropped). Row 0 names the tab; other rows are controls:
-- yobi2 type, yobi3 name, yobi4 text or combo items, yobi5-8 left/top/width/height, yobi10 multi = multi-line,
-- value = the M01_Phone field shown and saved. Lines follow the layout editor's ranges (tab n from 64010 + 1000n).
INSERT INTO M90_Config (devicechange, configname, number, value, line, yobi2, yobi3, yobi4, yobi5, yobi6, yobi7, yobi8, yobi10) VALUES
('0', 'PhoneDetail1', 0,  '基本情報',   65010, '',        '',              '',                                  '',    '',    '',    '',   ''),
('0', 'PhoneDetail1', 1,  '',           65020, 'Label',   'LblSerialNo',   '連番',                              '20',  '20',  '100', '25', ''),
('0', 'PhoneDetail1', 2,  'serialno',   65030, 'TextBox', 'TxtSerialNo',   '',                                  '120', '20',  '100', '25', ''),
('0', 'PhoneDetail1', 3,  '',           65040, 'Label',   'LblBuilding',   '建物',                              '20',  '55',  '100', '25', ''),
('0', 'PhoneDetail1', 4,  'building',   65050, 'TextBox', 'TxtBuilding',   '',                                  '120', '55',  '200', '25', ''),
('0', 'PhoneDetail1', 5,  '',           65060, 'Label',   'LblFloor',      'フロア',                            '20',  '90',  '100', '25', ''),
('0', 'PhoneDetail1', 6,  'floor',      65070, 'TextBox', 'TxtFloor',      '',                                  '120', '90',  '200', '25', ''),
('0', 'PhoneDetail1', 7,  '',           65080, 'Label',   'LblDepart',     '部署',                              '20',  '125', '100', '25', ''),
('0', 'PhoneDetail1', 8,  'depart',     65090, 'TextBox', 'TxtDepart',     '',                                  '120', '125', '200', '25', ''),
('0', 'PhoneDetail1', 9,  '',           65100, 'Label',   'LblOccupation', '職種',                              '20',  '160', '100', '25', ''),
('0', 'PhoneDetail1', 10, 'occupation', 65110, 'TextBox', 'TxtOccupation', '',                                  '120', '160', '200', '25', ''),
('0', 'PhoneDetail1', 11, '',           65120, 'Label',   'LblPost',       '役職',                              '20',  '195', '100', '25', ''),
('0', 'PhoneDetail1', 12, 'post',       65130, 'TextBox', 'TxtPost',       '',                                  '120', '195', '200', '25', ''),
('0', 'PhoneDetail1', 13, '',           65140, 'Label',   'LblPhoneBook',  '氏名',                              '400', '20',  '100', '25', ''),
('0', 'PhoneDetail1', 14, 'phonebook',  65150, 'TextBox', 'TxtPhoneBook',  '',                                  '500', '20',  '250', '25', ''),
('0', 'PhoneDetail1', 15, '',           65160, 'Label',   'LblKanaName',   'フリガナ',                          '400', '55',  '100', '25', ''),
('0', 'PhoneDetail1', 16, 'kananame',   65170, 'TextBox', 'TxtKanaName',   '',                                  '500', '55',  '250', '25', ''),
('0', 'PhoneDetail1', 17, '',           65180, 'Label',   'LblSyurui',     '種別',                              '400', '90',  '100', '25', ''),
('0', 'PhoneDetail1', 18, 'syurui',     65190, 'ComboBox', 'CmbSyurui',    'PHS,社給携帯,IP,アナログ,日病モバイル', '500', '90',  '250', '25', ''),
('0', 'PhoneDetail1', 19, '',           65200, 'Label',   'LblStatus',     '状態',                              '400', '125', '100', '25', ''),
('0', 'PhoneDetail1', 20, 'status',     65210, 'ComboBox', 'CmbStatus',    '使用中,公開,停止',                  '500', '125', '250', '25', ''),
('0', 'PhoneDetail1', 21, '',           65220, 'Label',   'LblRemarks',    '備考',                              '400', '160', '100', '25', ''),
('0', 'PhoneDetail1', 22, 'remarks',    65230, 'TextBox', 'TxtRemarks',    '',                                  '500', '160', '400', '60', 'multi'),
('0', 'PhoneDetail2', 0,  '電話番号',        66010, '',        '',                  '',            '',    '',    '',    '',   ''),
('0', 'PhoneDetail2', 1,  '',                66020, 'Label',   'LblIn',             '内線',        '120', '20',  '150', '25', ''),
('0', 'PhoneDetail2', 2,  '',                66030, 'Label',   'LblOut',            '外線',        '290', '20',  '150', '25', ''),
('0', 'PhoneDetail2', 3,  '',                66040, 'Label',   'LblGeneral',        '一般',        '20',  '55',  '100', '25', ''),
('0', 'PhoneDetail2', 4,  'extnumber',       66050, 'TextBox', 'TxtExtNumber',      '',            '120', '55',  '150', '25', ''),
('0', 'PhoneDetail2', 5,  'smartphone',      66060, 'TextBox', 'TxtSmartPhone',     '',            '290', '55',  '150', '25', ''),
('0', 'PhoneDetail2', 6,  '',                66070, 'Label',   'LblPhs',            'PHS',         '20',  '90',  '100', '25', ''),
('0', 'PhoneDetail2', 7,  'phsInPhone',      66080, 'TextBox', 'TxtPhsIn',          '',            '120', '90',  '150', '25', ''),
('0', 'PhoneDetail2', 8,  'phsOutPhone',     66090, 'TextBox', 'TxtPhsOut',         '',            '290', '90',  '150', '25', ''),
('0', 'PhoneDetail2', 9,  '',                66100, 'Label',   'LblCompany',        '社給携帯',    '20',  '125', '100', '25', ''),
('0', 'PhoneDetail2', 10, 'companyInPhone',  66110, 'TextBox', 'TxtCompanyIn',      '',            '120', '125', '150', '25', ''),
('0', 'PhoneDetail2', 11, 'companyOutPhone', 66120, 'TextBox', 'TxtCompanyOut',     '',            '290', '125', '150', '25', ''),
('0', 'PhoneDetail2', 12, '',                66130, 'Label',   'LblIp',             'IP',          '20',  '160', '100', '25', ''),
('0', 'PhoneDetail2', 13, 'ipInPhone',       66140, 'TextBox', 'TxtIpIn',           '',            '120', '160', '150', '25', ''),
('0', 'PhoneDetail2', 14, 'ipOutPhone',      66150, 'TextBox', 'TxtIpOut',          '',            '290', '160', '150', '25', ''),
('0', 'PhoneDetail2', 15, '',                66160, 'Label',   'LblAnalog',         'アナログ',    '20',  '195', '100', '25', ''),
('0', 'PhoneDetail2', 16, 'analogInPhone',   66170, 'TextBox', 'TxtAnalogIn',       '',            '120', '195', '150', '25', ''),
('0', 'PhoneDetail2', 17, 'analogOutPhone',  66180, 'TextBox', 'TxtAnalogOut',      '',            '290', '195', '150', '25', ''),
('0', 'PhoneDetail2', 18, '',                66190, 'Label',   'LblMobile',         '日病モバイル', '20',  '230', '100', '25', ''),
('0', 'PhoneDetail2', 19, 'mobileInPhone',   66200, 'TextBox', 'TxtMobileIn',       '',            '120', '230', '150', '25', ''),
('0', 'PhoneDetail2', 20, 'mobileOutPhone',  66210, 'TextBox', 'TxtMobileOut',      '',            '290', '230', '150', '25', '');

-- Inquiry form (PhoneContact1..5), same columns as the detail screen plus remarks = name in the required-field
-- message, yobi20 必須 = required, yobi21/22 link (FILESEARCH fills the named box; GETNAME shows the department or
-- room name of the code typed into a box tagged departcode / Roomcode). The code reads the fixed names
-- CmbDepart, Txt119, Txt104, CmbAddress, CmbContactDiv, Txt103 and TxtFilePath.
INSERT INTO M90_Config (devicechange, configname, number, value, remarks, line, yobi2, yobi3, yobi4, yobi5, yobi6, yobi7, yobi8, yobi10, yobi20, yobi21, yobi22) VALUES
('0', 'PhoneContact1', 0,  '問い合わせ', '',         30010, '',         '',              '',                             '',    '',    '',    '',    '',      '',     '',               ''),
('0', 'PhoneContact1', 1,  '',           '',         30020, 'Label',    'LblDepart',     '部署',                         '20',  '20',  '130', '25',  '',      '',     '',               ''),
('0', 'PhoneContact1', 2,  '',           '部署',     30030, 'ComboBox', 'CmbDepart',     '',                             '150', '20',  '250', '25',  '',      '必須', '',               ''),
('0', 'PhoneContact1', 3,  '',           '',         30040, 'Label',    'LblName',       '氏名',                         '20',  '55',  '130', '25',  '',      '',     '',               ''),
('0', 'PhoneContact1', 4,  '',           '氏名',     30050, 'TextBox',  'Txt119',        '',                             '150', '55',  '250', '25',  '',      '必須', '',               ''),
('0', 'PhoneContact1', 5,  '',           '',         30060, 'Label',    'LblExt',        '内線番号',                     '20',  '90',  '130', '25',  '',      '',     '',               ''),
('0', 'PhoneContact1', 6,  '',           '内線番号', 30070, 'TextBox',  'Txt104',        '',                             '150', '90',  '120', '25',  '',      '',     '',               ''),
('0', 'PhoneContact1', 7,  '',           '',         30080, 'Label',    'LblAddress',    'メールアドレス',               '20',  '125', '130', '25',  '',      '',     '',               ''),
('0', 'PhoneContact1', 8,  '',           'メールアドレス', 30090, 'ComboBox', 'CmbAddress', '',                       '150', '125', '300', '25',  '',      '',     '',               ''),
('0', 'PhoneContact1', 9,  '',           '',         30100, 'Label',    'LblContactDiv', '区分',                         '20',  '160', '130', '25',  '',      '',     '',               ''),
('0', 'PhoneContact1', 10, '',           '区分',     30110, 'ComboBox', 'CmbContactDiv', '新規設置,番号変更,故障,その他', '150', '160', '200', '25',  '',      '必須', '',               ''),
('0', 'PhoneContact1', 11, '',           '',         30120, 'Label',    'LblQuestion',   '問い合わせ内容',               '20',  '195', '130', '25',  '',      '',     '',               ''),
('0', 'PhoneContact1', 12, '',           '問い合わせ内容', 30130, 'TextBox', 'Txt103',     '',                            '150', '195', '500', '120', 'multi', '必須', '',               ''),
('0', 'PhoneContact1', 13, '',           '',         30140, 'Label',    'LblFile',       '添付ファイル',                 '20',  '330', '130', '25',  '',      '',     '',               ''),
('0', 'PhoneContact1', 14, '',           '添付ファイル', 30150, 'TextBox', 'TxtFilePath', '',                            '150', '330', '400', '25',  '',      '',     '',               ''),
('0', 'PhoneContact1', 15, '',           '',         30160, 'Button',   'BtnFile',       '参照',                         '560', '330', '90',  '34',  '',      '',     '連携:FILESEARCH', 'TxtFilePath'),
('0', 'PhoneContact1', 16, '',           '',         30170, 'Label',    'LblDepartCode', '部署コード',                   '20',  '375', '130', '25',  '',      '',     '',               ''),
('0', 'PhoneContact1', 17, 'departcode', '',         30180, 'TextBox',  'TxtDepartCode', '',                             '150', '375', '80',  '25',  '',      '',     '連携:GETNAME',   'LblDepartName'),
('0', 'PhoneContact1', 18, '',           '',         30190, 'Label',    'LblDepartName', '',                             '240', '375', '200', '25',  '',      '',     '',               ''),
('0', 'PhoneContact1', 19, '',           '',         30200, 'Label',    'LblRoomCode',   '部屋コード',                   '20',  '410', '130', '25',  '',      '',     '',               ''),
('0', 'PhoneContact1', 20, 'Roomcode',   '',         30210, 'TextBox',  'TxtRoomCode',   '',                             '150', '410', '80',  '25',  '',      '',     '連携:GETNAME',   'LblRoomName,TxtDepartCode'),
('0', 'PhoneContact1', 21, '',           '',         30220, 'Label',    'LblRoomName',   '',                             '240', '410', '200', '25',  '',      '',     '',               '');

-- Answer form (PhoneContactAns1..5): value = the M60_PhJournal field shown and saved; yobi10 flags multi,
-- readonly, imeon.
INSERT INTO M90_Config (devicechange, configname, number, value, line, yobi2, yobi3, yobi4, yobi5, yobi6, yobi7, yobi8, yobi10) VALUES
('0', 'PhoneContactAns1', 0,  '回答',        35010, '',        '',              '',           '',    '',    '',    '',    ''),
('0', 'PhoneContactAns1', 1,  '',            35020, 'Label',   'LblRecordKey',  '受付番号',   '20',  '20',  '120', '25',  ''),
('0', 'PhoneContactAns1', 2,  'recordkey',   35030, 'TextBox', 'TxtRecordKey',  '',           '150', '20',  '100', '25',  'readonly'),
('0', 'PhoneContactAns1', 3,  '',            35040, 'Label',   'LblDepart',     '部署',       '20',  '55',  '120', '25',  ''),
('0', 'PhoneContactAns1', 4,  'iraidepart',  35050, 'TextBox', 'TxtDepart',     '',           '150', '55',  '250', '25',  'readonly'),
('0', 'PhoneContactAns1', 5,  '',            35060, 'Label',   'LblManager',    '依頼者',     '20',  '90',  '120', '25',  ''),
('0', 'PhoneContactAns1', 6,  'iraimanager', 35070, 'TextBox', 'TxtManager',    '',           '150', '90',  '250', '25',  'readonly'),
('0', 'PhoneContactAns1', 7,  '',            35080, 'Label',   'LblDiv',        '区分',       '20',  '125', '120', '25',  ''),
('0', 'PhoneContactAns1', 8,  'yobi1',       35090, 'TextBox', 'TxtDiv',        '',           '150', '125', '200', '25',  'readonly'),
('0', 'PhoneContactAns1', 9,  '',            35100, 'Label',   'LblQuestion',   '問い合わせ内容', '20', '160', '120', '25', ''),
('0', 'PhoneContactAns1', 10, 'question',    35110, 'TextBox', 'TxtQuestion',   '',           '150', '160', '500', '100', 'multi readonly'),
('0', 'PhoneContactAns1', 11, '',            35120, 'Label',   'LblAnswer',     '回答',       '20',  '275', '120', '25',  ''),
('0', 'PhoneContactAns1', 12, 'answer',      35130, 'TextBox', 'TxtAnswer',     '',           '150', '275', '500', '100', 'multi imeon'),
('0', 'PhoneContactAns1', 13, '',            35140, 'Label',   'LblDone',       '完了',       '20',  '390', '120', '25',  ''),
('0', 'PhoneContactAns1', 14, 'yobi3',       35150, 'TextBox', 'TxtDone',       '',           '150', '390', '80',  '25',  'imeon');

-- Users (K01): namecode = user id, linkdivision1 = password (plain text is accepted).
INSERT INTO M09_Name (namecode, namename, linkdivision1, namedivision, line, number) VALUES
('U001', '山田 太郎', 'pass1', 'K01', 1, 1),
('U002', '佐藤 花子', 'pass2', 'K01', 2, 2);

-- Personal lists (P01): namecode = user (tab 1) or user:n (tab n), or the admin password for the shared スペシャル
-- lists; shortname1 = tab name; yobi1.. = 'recordkey|phone type' (1-based in PhoneKeySearch yobi40, blank = the record).
INSERT INTO M09_Name (namecode, namename, shortname1, namedivision, line, yobi1, yobi2, yobi3) VALUES
('U001',   '', 'よく使う', 'P01', 60000, 'P00000001|1', 'P00000007|1', 'P00000006|'),
('U001:2', '', '外来',     'P01', 60000, 'P00000003|2', 'P00000010|1', NULL),
('admin',  '', '共用',     'P01', 60000, 'P00000006|',  'P00000009|',  NULL);

-- Family names (P02): a search for namecode also finds the names in yobi1..yobi10.
INSERT INTO M09_Name (namecode, namename, namedivision, line, yobi1, yobi2, yobi3) VALUES
('渡辺', '渡辺', 'P02', 31, '渡辺', '渡邊', '渡邉'),
('斉藤', '斉藤', 'P02', 32, '斉藤', '斎藤', '齋藤');

-- Help topics (K08 built at start, P08 shown by the help button): linkdivision1 n = a tab of section n,
-- nm = a line of tab m in section n; shortname2 = manual file in ManualPath (without .PDF).
INSERT INTO M09_Name (namecode, namename, shortname1, shortname2, linkdivision1, namedivision, line) VALUES
('01', 'はじめに',         '',                                       '',         '1',  'K08', 11),
('02', '電話帳を検索する', '検索欄に氏名・部署・番号を入力します。', '利用手順', '11', 'K08', 12),
('01', 'はじめに',         '',                                       '',         '1',  'P08', 21),
('02', '電話帳を検索する', '検索欄に氏名・部署・番号を入力します。', '利用手順', '11', 'P08', 22);

-- Departments; '0000' is the counter row holding the last arrange code in yobi2.
INSERT INTO M10_Depart (delflg, departcode, departname, line, yobi2) VALUES
('0', '0000', '採番', 0, '00000010'),
('0', '0101', '内科', 1, ''),
('0', '0102', '外科', 2, ''),
('0', '0201', '総務課', 3, '');

-- Rooms, named by the room-code lookup of the inquiry form.
INSERT INTO M02_Room (delflg, departcode, Roomcode, Roomname, line) VALUES
('0', '0101', 'R01', '第1診察室', 1),
('0', '0101', 'R02', '処置室',    2),
('0', '0201', 'R01', '事務室',    3);

-- Icons on the root floor (yobi3 = its image name), in icon set 1 of the ｱｲｺﾝ切替 combo (devicechange). other is
-- the icon tag: arrange code|back|fore||sub-type||text|icon|font|height|width|type||top|left|start|end|picture flag|picture.
INSERT INTO M01_DevArrange (delflg, serialno, arrangecode, departcode, roomcode, devicetype, devicesubtype, devicechange, devicecode, devicename, icontop, icontophig, iconleft, iconleftwid, spliticontop, spliticonleft, other, yobi3, adddate, addid) VALUES
('0', 1, '00000001', '0101', 'R01', 'TL', 'TEL',   '1', 'TL01', '内科',   179, 209, 206, 236, 179, 206, '00000001|#FFFFFF|#000000||TEL-NAIKA||電話|icon|9|30|30|TEL||179|206|0100|0109|3|..\..\..\..\Data\Icon\\電話-内線(標準).png',   'レイアウト.jpg', '2026/01/05 09:00:00', 'U001'),
('0', 2, '00000002', '0201', 'R01', 'TL', 'TEL',   '1', 'TL01', '総務課', 179, 209, 406, 436, 179, 406, '00000002|#FFFFFF|#000000||TEL-SOUMU||電話|icon|9|30|30|TEL||179|406|0100|0109|3|..\..\..\..\Data\Icon\\電話-内線(標準).png',   'レイアウト.jpg', '2026/01/05 09:00:00', 'U001'),
('0', 3, '00000003', '',     '',    'FL', 'FLOOR', '1', 'FL01', '本館1F', 379, 409, 306, 336, 379, 306, '00000003|#FFFFFF|#000000||FLOOR||電話|icon|9|30|30|FLOOR||379|306|0100|0109|3|..\..\..\..\Data\Icon\\案内-フロア(標準).png', 'レイアウト.jpg', '2026/01/05 09:00:00', 'U001');

-- A dozen people across the kana rows, occupations and phone types.
INSERT INTO M01_Phone (recordkey, delflg, serialno, building, floor, depart, occupation, post, phonebook, kananame, syurui, extnumber, phsInPhone, companyInPhone, status, adddate, addid) VALUES
('P00000001', '0', 1,  '本館', '1F', '内科',     '医師',         '部長', '青木 太郎',   'アオキ タロウ',   'PHS',      '1001', '5001', '',     '使用中', '2026/01/05 09:00:00', 'U001'),
('P00000002', '0', 2,  '本館', '1F', '内科',     '看護師',       '師長', '井上 花子',   'イノウエ ハナコ', 'PHS',      '1002', '5002', '',     '使用中', '2026/01/05 09:00:00', 'U001'),
('P00000003', '0', 3,  '本館', '2F', '外科',     '医師',         '医長', '加藤 一郎',   'カトウ イチロウ', '社給携帯', '2001', '',     '7001', '使用中', '2026/01/05 09:00:00', 'U001'),
('P00000004', '0', 4,  '本館', '2F', '外科',     '看護師',       '',     '木村 さくら', 'キムラ サクラ',   'PHS',      '2002', '5004', '',     '公開',   '2026/01/05 09:00:00', 'U001'),
('P00000005', '0', 5,  '本館', '3F', 'リハビリ', 'コメディカル', '主任', '佐藤 健',     'サトウ ケン',     'IP',       '3001', '',     '',     '使用中', '2026/01/05 09:00:00', 'U001'),
('P00000006', '0', 6,  '本館', '3F', '総務課',   '事務',         '課長', '鈴木 次郎',   'スズキ ジロウ',   'アナログ', '3002', '',     '',     '使用中', '2026/01/05 09:00:00', 'U001'),
('P00000007', '0', 7,  '別館', '1F', '薬剤部',   'コメディカル', '',     '田中 美咲',   'タナカ ミサキ',   'PHS',      '4001', '5007', '',     '使用中', '2026/01/05 09:00:00', 'U001'),
('P00000008', '0', 8,  '別館', '1F', '内科',     '医師',         '',     '中村 大輔',   'ナカムラ ダイスケ', 'PHS',    '4002', '5008', '',     '使用中', '2026/01/05 09:00:00', 'U001'),
('P00000009', '0', 9,  '別館', '2F', '総務課',   '事務',         '',     '林 由美',     'ハヤシ ユミ',     'IP',       '4003', '',     '',     '使用中', '2026/01/05 09:00:00', 'U001'),
('P00000010', '0', 10, '本館', '1F', '外科',     '看護師',       '',     '松本 翔',     'マツモト ショウ', 'PHS',      '1003', '5010', '',     '使用中', '2026/01/05 09:00:00', 'U001'),
('P00000011', '0', 11, '本館', '2F', '内科',     '医師',         '',     '山田 誠',     'ヤマダ マコト',   '社給携帯', '2003', '',     '7011', '使用中', '2026/01/05 09:00:00', 'U001'),
('P00000012', '0', 12, '本館', '3F', '総務課',   '事務',         '',     '渡辺 愛',     'ワタナベ アイ',   'PHS',      '3003', '5012', '',     '使用中', '2026/01/05 09:00:00', 'U001'),
('P00000013', '0', 13, '別館', '1F', '警備室',   '事務',         '',     'Smith John',  'Smith John',      'アナログ', '4009', '',     '',     '使用中', '2026/01/05 09:00:00', 'U001');

-- Change journal: a new entry and an edit (修正前/修正後 share recordkey and adddate) within the last days.
INSERT INTO M20_MainJournal (jnlrecordkey, datakbn, recordkey, delflg, serialno, building, floor, depart, occupation, post, phonebook, kananame, syurui, extnumber, phsInPhone, status, adddate, addid) VALUES
('00000001', '新規登録', 'P00000012', '0', 12, '本館', '3F', '総務課', '事務',   '', '渡辺 愛',     'ワタナベ アイ', 'PHS', '3003', '5012', '使用中', strftime('%Y/%m/%d %H:%M:%S', 'now', 'localtime', '-5 days'), 'U001'),
('00000002', '修正前',   'P00000004', '0', 4,  '本館', '2F', '外科',   '看護師', '', '木村 さくら', 'キムラ サクラ', 'PHS', '2002', '5003', '公開',   strftime('%Y/%m/%d %H:%M:%S', 'now', 'localtime', '-2 days'), 'U001'),
('00000003', '修正後',   'P00000004', '0', 4,  '本館', '2F', '外科',   '看護師', '', '木村 さくら', 'キムラ サクラ', 'PHS', '2002', '5004', '公開',   strftime('%Y/%m/%d %H:%M:%S', 'now', 'localtime', '-2 days'), 'U001');

-- Inquiries: yobi1 category, yobi3 完了 mark, yobi10 送信 / 未送信 (not yet mailed, sent again from the inquiry list).
INSERT INTO M60_PhJournal (delflg, recordkey, iraidepart, iraimanager, mailaddress, question, answer, yobi1, yobi3, yobi10, adddate, addid) VALUES
('0', 1, '内科',   '青木 太郎(1001)', 'aoki@localhost',   '診察室に電話を1台増設したい。', '来週設置します。', '新規設置', '済', '送信',   strftime('%Y/%m/%d %H:%M:%S', 'now', 'localtime', '-10 days'), 'U001'),
('0', 2, '外科',   '加藤 一郎(2001)', 'kato@localhost',   'PHSの番号を変更したい。',       '',                 '番号変更', '',   '送信',   strftime('%Y/%m/%d %H:%M:%S', 'now', 'localtime', '-3 days'),  'U001'),
('0', 3, '総務課', '鈴木 次郎(3002)', 'suzuki@localhost', '事務室の内線がつながらない。',   '',                 '故障',     '',   '未送信', strftime('%Y/%m/%d %H:%M:%S', 'now', 'localtime', '-1 days'),  'U002');
