-- Search result and change history sample: PhoneDisp, PhoneChangeDisp, PhoneHisListEdit.
-- Their screen settings are the defaults written in the code (rows PhoneDisp, PhoneChangeDisp, PhoneHisListEdit
-- in seed.sql).

-- Family names (P02): each spelling of 渡辺 is a search word of its own, so any of them finds all three.
INSERT INTO M09_Name (namecode, namename, namedivision, line, yobi1, yobi2, yobi3) VALUES
('渡邊', '渡邊', 'P02', 33, '渡辺', '渡邊', '渡邉'),
('渡邉', '渡邉', 'P02', 34, '渡辺', '渡邊', '渡邉');

-- A record deleted yesterday (kept with delflg 9) and its 削除前 journal row. The key sorts below the live
-- records, so the next new record key stays as seed.sql leaves it.
INSERT INTO M01_Phone (recordkey, delflg, serialno, building, floor, depart, occupation, post, phonebook, kananame, syurui, extnumber, phsInPhone, status, adddate, addid, updatedate, updateid) VALUES
('P00000000', '9', 14, '本館', '2F', '外科', '医師', '', '高橋 学', 'タカハシ マナブ', 'PHS', '2004', '5014', '使用中', '2026/01/05 09:00:00', 'U001', strftime('%Y/%m/%d %H:%M:%S', 'now', 'localtime', '-1 days'), 'U001');
INSERT INTO M20_MainJournal (jnlrecordkey, datakbn, recordkey, delflg, serialno, building, floor, depart, occupation, post, phonebook, kananame, syurui, extnumber, phsInPhone, status, adddate, addid) VALUES
('00000004', '削除前', 'P00000000', '0', 14, '本館', '2F', '外科', '医師', '', '高橋 学', 'タカハシ マナブ', 'PHS', '2004', '5014', '使用中', strftime('%Y/%m/%d %H:%M:%S', 'now', 'localtime', '-1 days'), 'U001');
