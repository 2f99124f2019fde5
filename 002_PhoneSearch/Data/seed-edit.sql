-- Detail screen, third tab (PhoneDetail3): links on fields. A picture path typed into 写真 (yobi1) shows in the
-- PictureBox; a URL or file in 資料 (yobi2) opens in the WebBrowser; the 参照 buttons pick a file into the box they
-- name. yobi21 is the link kind and yobi22 the control it feeds.
INSERT INTO M90_Config (devicechange, configname, number, value, line, yobi2, yobi3, yobi4, yobi5, yobi6, yobi7, yobi8, yobi21, yobi22) VALUES
('0', 'PhoneDetail3', 0, '資料',  67010, '',           '',          '',     '',    '',   '',    '',    '',                ''),
('0', 'PhoneDetail3', 1, '',      67020, 'Label',      'LblPhoto',  '写真', '20',  '20', '100', '25',  '',                ''),
('0', 'PhoneDetail3', 2, 'yobi1', 67030, 'TextBox',    'TxtPhoto',  '',     '120', '20', '400', '25',  '連携:PICTUREBOX', 'PicPhoto'),
('0', 'PhoneDetail3', 3, '',      67040, 'Button',     'BtnPicFile', '参照', '530', '20', '60',  '34',  '連携:FILESEARCH', 'TxtPhoto'),
('0', 'PhoneDetail3', 4, '',      67050, 'PictureBox', 'PicPhoto',  '',     '120', '55', '200', '150', '',                ''),
('0', 'PhoneDetail3', 5, '',      67060, 'Label',      'LblDoc',    '資料', '20',  '220', '100', '25', '',                ''),
('0', 'PhoneDetail3', 6, 'yobi2', 67070, 'TextBox',    'TxtDoc',    '',     '120', '220', '400', '25', '連携:WEBBROWSER', 'WebDoc'),
('0', 'PhoneDetail3', 7, '',      67080, 'Button',     'BtnDocFile', '参照', '530', '220', '60', '34',  '連携:FILESEARCH', 'TxtDoc'),
('0', 'PhoneDetail3', 8, '',      67090, 'WebBrowser', 'WebDoc',    '',     '120', '255', '600', '250', '',               '');
