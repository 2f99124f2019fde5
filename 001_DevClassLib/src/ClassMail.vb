Imports System.Windows.Forms

Public Class ClassMail

    ''' <summary>
    ''' Holds the statement built by the latest call. PhoneGetRows, PhoneUpdate_Open and PhoneInsert
    ''' each rebuild it from scratch, so its content only matches the most recent of those calls.
    ''' </summary>
    Private SqlCmd As String               'SQL文
    ''' <summary>
    ''' One recordset is shared by PhoneGetRows, which reads through it, and PhoneInsert, which runs
    ''' its INSERT through it. PhoneGetRows closes it on every path after a successful Open, so the
    ''' next call can open it again.
    ''' </summary>
    Private RecSetPhone As New ADODB.Recordset
    ''' <summary>
    ''' This connection is handed to ClassDB.DB_Connect at the start of each database method and to
    ''' DB_Disconnect at the end. PhoneUpdate_Open leaves it connected when it finds the record, so
    ''' that PhoneUpdate can write through it.
    ''' </summary>
    Private Cnn As ADODB.Connection
    ''' <summary>
    ''' These two values are only passed through to ClassDB.DB_Connect, together with Cnn.
    ''' </summary>
    Private HiKg, HiKan As String
    ''' <summary>
    ''' This is an upper bound, not a count. Every yobi array is sized 0 To Yobi_su, so 30 gives 31
    ''' slots (yobi0 to yobi30), which sit at columns 51 to 81 of the fetched row array.
    ''' </summary>
    Public Const Yobi_su As Integer = 30

    ' 電話帳一括読込用（とりあえず固定長）
    Private RowsArray(,) As Object
    ''' <summary>
    ''' FieldNames holds the 88 column names in the order PhoneGetRows reads them by position into
    ''' RowsArray. The constructor fills it once through PhoneFieldSet, and it is passed to GetRows,
    ''' so the column positions do not depend on how the table orders its own columns.
    ''' </summary>
    Private FieldNames() As Object
    ''' <summary>
    ''' This is the number of rows converted by the last PhoneGetRows, and GetRecordCount returns
    ''' it. It is set to 0 when the query returns nothing or when GetRows or a row conversion fails.
    ''' </summary>
    Private Phone_Count As Integer

    ''' <summary>
    ''' The constructor prepares what PhoneGetRows needs. FieldNames must be filled before any
    ''' fetch, and the filter strings start as empty strings, so the ToUpper call and the &lt;&gt;
    ''' "" tests in PhoneGetRows never meet Nothing.
    ''' </summary>
    Sub New()
        PhoneFieldSet()
        ' Only the yobi array of KeyD_Phone is allocated here. Modes that call Trim on a
        ' KeyD_Phone text field (11, 12, 13, 14, 15 and their variants) need the caller to set
        ' that field first, for example with PhoneClear(KeyD_Phone).
        ReDim KeyD_Phone.M01_Yobi(Yobi_su)
        KeyIN_Phone = ""
        KeyAndOr = ""
        KeyMaskStatus = ""
        KeyWithPhoneType = False
        KeyWithOccupation = False
    End Sub

    '------------------------------------------------------------------------------
    ' 電話帳データ・テーブル（M01_Mail）
    '------------------------------------------------------------------------------
    Public Structure Type_Phone
        ''' <summary>
        ''' One M01_Mail row held as strings. The arrays (10 contacts, 10 mails, 2 attachments, 4
        ''' bills, 4 delivery slips, Yobi_su+1 spares) are allocated by PhoneGetRows, PhoneClear or
        ''' PhoneCopy. PhoneUpdate, PhoneInsert and the field accessors index them at those sizes,
        ''' so a record must pass through one of those methods before use.
        ''' </summary>
        Public M01_RecordKey As String       'レコードキー
        Public M01_DelFlg As String          '削除フラグ
        Public M01_SerialNo As String        'シリアル番号
        Public M01_JCode As String           'Ｊコード
        Public M01_OfficeName As String      '事業所名
        Public M01_Address As String         '住所     (2021.04.13) 変更
        Public M01_DaihyouName As String     '代表者（備考）
        Public M01_DaihyouTel As String      '代表者電話
        Public M01_Depart As String          '部
        Public M01_Occupation As String      '課
        Public M01_Post As String            '係
        Public M01_TantouName As String      '担当名       (2015.10.03）
        Public M01_TantouKana As String      '担当名ヨミ
        Public M01_MailAddress As String     'メールアドレス
        ''' <summary>
        ''' After a fetch, M01_Tantou(0) and M01_Mail(0) repeat M01_TantouName and M01_MailAddress.
        ''' PhoneUpdate and PhoneInsert write the tantouName and mailAddress columns from index 0 of
        ''' these arrays, so edits to the first contact must go into the arrays.
        ''' </summary>
        Public M01_Tantou() As String        '担当（10人）
        Public M01_Mail() As String          'メールアドレス（10人）
        Public M01_Attachment() As String    '添付
        Public M01_Bill() As String          '見積
        Public M01_DeliverySlip() As String  '納品書
        Public M01_PostalCode As String      '郵便番号     (2023.04.05) 変更
        Public M01_TelNumber As String       '電話・代表   (2023.04.05) 変更
        Public M01_FaxNumber As String       'FAX
        Public M01_OccupationCode As String  '分類カテゴリー    (2020.12.23)
        Public M01_PostCode As String        '郵便番号
        Public M01_Industries As String      '業種
        Public M01_Status As String          '状態         (2015.10.12)
        Public M01_Remarks As String         '備考         (2021.04.13)
        Public M01_Other As String           'その他       (2023.04.05) 追加
        Public M01_Yobi() As String          '予備
        Public M01_AddDate As String         '追加日付
        Public M01_AddId As String           '追加ID
        Public M01_AddTerminal As String     '追加端末
        Public M01_UpdateDate As String      '更新日付
        Public M01_UpdateId As String        '更新者ID
        Public M01_UpdateTerminal As String  '更新端末
        '以下ソフトウェア用
        Public MultiFlg As String            '複数選択フラグ
        ''' <summary>
        ''' These three members have no table column. PhoneGetRows never sets them, PhoneClear
        ''' blanks them, and neither PhoneUpdate nor PhoneInsert writes them.
        ''' </summary>
        Public OriginalIndex As String       'オリジナル・インデックス
        Public UpdateFlg As String           '更新フラグ（2022.10.24)
    End Structure
    ''' <summary>
    ''' This array receives the result of PhoneGetRows, one element per fetched row in query order.
    ''' It is erased at the start of every fetch and stays Nothing when no row comes back, so check
    ''' GetRecordCount before calling Get_Back_Phone.
    ''' </summary>
    Public Back_Phone() As Type_Phone            '戻り用電話帳構造体
    ''' <summary>
    ''' This is the search key record. Depending on the mode, PhoneGetRows reads SerialNo (mode 1,
    ''' which may also rewrite it), RecordKey (modes 2 and 4), Depart, TantouName, Post, Occupation,
    ''' TantouKana or Industries.
    ''' </summary>
    Public KeyD_Phone As Type_Phone              'キー用電話帳構造体
    ''' <summary>
    ''' Mode 16 places this text inside "recordkey IN( ... )" exactly as given. It must therefore
    ''' already be a comma-separated list of quoted keys, such as 'K1','K2'.
    ''' </summary>
    Public KeyIN_Phone As String                 'キー用INデータ(直接入力時用)
    ''' <summary>
    ''' Search terms for modes 111, 121, 131, 17, 23 and 25. Modes 23 and 25 read element 0
    ''' directly, so those two modes need at least one element.
    ''' </summary>
    Public KeyTbl_Phone() As String              '抽出条件用テーブル
    Public KeyTbl2_Phone() As String             '抽出条件用テーブル(2)未使用
    ''' <summary>
    ''' Token list for mode 171. It mixes search words with the literal connector tokens "##(",
    ''' "##)", "##AND" and "##OR".
    ''' </summary>
    Public KeyCmd_Phone() As String              '抽出条件用コマンド・テーブル
    ''' <summary>
    ''' Joins the word groups of mode 17. It is compared after upper-casing, so "and" or "And" give
    ''' AND, and any other value, including "", gives OR.
    ''' </summary>
    Public KeyAndOr As String                    '抽出条件用・PhoneType
    ''' <summary>
    ''' Pipe-separated status values. When it is non-empty, most list modes add status IN(...), so
    ''' only rows whose status is one of the listed values are returned.
    ''' </summary>
    Public KeyMaskStatus As String               '読込で使用：除外する「状態」
    ''' <summary>
    ''' Mode 3 appends element 0 after "AND" as raw SQL text, so it must be a complete, valid
    ''' condition.
    ''' </summary>
    Public KeyWhere() As String                  '抽出条件用WHERE句テーブル
    Public KeyWithPhoneType As Boolean           '検索時に「電話帳区分」の抽出をするか否か
    Public KeyWithOccupation As Boolean          '検索時に「分類カテゴリー」の抽出をするか否か
    ''' <summary>
    ''' Mode 0 runs this complete statement as it stands, replacing the base SELECT and every
    ''' filter.
    ''' </summary>
    Public RequestSql As String                  '検索要求SQL
    ''' <summary>
    ''' Copy of the statement PhoneGetRows last sent. It is set before the query runs, so it is
    ''' available for inspection even when Open fails.
    ''' </summary>
    Public BuiltSql As String                    '実行されたSQL
    ''' <summary>
    ''' PhoneGetRows：原則として「Back_Phone()電話帳構造体」に取得する　config不要
    ''' </summary>
    Public Function PhoneGetRows(mode As Integer) As String

        ' Each call opens its own connection through ClassDB. Every exit path of this method,
        ' including the GoTo jumps, reaches the EndOfPhoneGetRows label, where the connection is
        ' disconnected.
        Dim ClassDb As New ClassDB
        ClassDb.DB_Connect(Cnn, HiKg, HiKan)

        ' The result starts as "NG" and becomes "OK" only once a row has been copied into
        ' Back_Phone, so an empty result and an Open failure both return "NG". Erasing Back_Phone
        ' right after makes stale rows from an earlier call unreachable.
        PhoneGetRows = "NG"
        Erase Back_Phone

        'メニューバージョンアップ時にメンテナンス漏れを避けるため
        'ＳＥＬＥＣＴ文が
        'ＳＥＬＥＣＴ * 作成
        SqlCmd = "SELECT * FROM M01_Mail"

        Dim xI As Integer
        Dim KeyAnd As String
        Dim Xs As String

        '言語毎に複数指定を"AND"または"OR"で結合する　（2020.11.24)
        KeyAnd = KeyAndOr.ToUpper
        ' Anything other than AND, including an empty KeyAndOr, becomes OR. The result is used
        ' only as the joiner between term groups in mode 17.
        If KeyAnd = "AND" Then
            KeyAnd = "AND"
        Else
            KeyAnd = "OR"
        End If

        ' 除外する状態　（2015.10.12)
        Xs = ""
        ' Builds the IN list by doubling quotes first, then turning each "|" into "','" and
        ' wrapping the whole in quotes. Example: "A|B'C" becomes "A|B''C", then "A','B''C", then
        ' "'A','B''C'", which gives status IN('A','B''C').
        If KeyMaskStatus <> "" Then
            Xs = "'" & EscapeSql(KeyMaskStatus).Replace("|", "','") & "'"
        End If

        ' Every branch except mode 0 appends to the base SELECT *. Modes 0, 1, 2, 3, 4, 17, 171,
        ' 23, 25, 26 and 102 ignore KeyMaskStatus. Every mode except 0 and 4 keeps only rows with
        ' delflg = '0'; mode 0's filtering is whatever RequestSql contains.
        Select Case mode
            Case 0 '電話帳検索要求SQLを適用
                SqlCmd = RequestSql
            Case 1 'シリアル番号 = KeyD_Phone.M01_SerialNo
                ' serialno is compared as a number without quotes. A non-numeric key is converted
                ' by Val, which reads the leading digits: "12a" gives 12 and "abc" gives 0. The
                ' converted text is written back into KeyD_Phone.M01_SerialNo.
                If IsNumeric(KeyD_Phone.M01_SerialNo) = False Then
                    KeyD_Phone.M01_SerialNo = Val(KeyD_Phone.M01_SerialNo)
                End If
                SqlCmd = SqlCmd & " WHERE delflg = '0'"
                SqlCmd = SqlCmd & " AND   serialno = " & KeyD_Phone.M01_SerialNo
            Case 2 'レコードキー = KeyD_Phone.M01_RecordKey '
                SqlCmd = SqlCmd & " WHERE delflg = '0'"
                SqlCmd = SqlCmd & " AND   recordkey = '" & EscapeSql(KeyD_Phone.M01_RecordKey) & "'"
            Case 3 'レコードキー = KeyD_Phone.M01_RecordKey '
                SqlCmd = SqlCmd & " WHERE delflg = '0'"
                ' Only element 0 of KeyWhere is used, joined to the delflg test with AND.
                SqlCmd = SqlCmd & " AND   " & KeyWhere(0)
            Case 4 'レコードキー = KeyD_Phone.M01_RecordKey (管理者用)　2023.04.09 廃止？

                ' Mode 4 has no delflg test, so a logically deleted record with this key is
                ' returned as well.
                SqlCmd = SqlCmd & " WHERE recordkey = '" & EscapeSql(KeyD_Phone.M01_RecordKey) & "'"

            ' Modes 10 and 101 build the same statement: live rows, the optional status list,
            ' ordered by record key.
            Case 10 '全部（レコード順）
                SqlCmd = SqlCmd & " WHERE delflg = '0'"
                If KeyMaskStatus <> "" Then
                    SqlCmd = SqlCmd & " AND status IN(" & Xs & ")"    '2015.10.17)
                End If
                SqlCmd = SqlCmd & " ORDER BY recordkey "
            Case 101 '全部（レコード順)
                SqlCmd = SqlCmd & " WHERE delflg = '0'"
                If KeyMaskStatus <> "" Then
                    SqlCmd = SqlCmd & " AND status IN(" & Xs & ")"    '2015.10.17)
                End If
                SqlCmd = SqlCmd & " ORDER BY recordkey "
            ' Mode 102 orders by serial number and does not apply the status list.
            Case 102 '全部（シリアル順)
                SqlCmd = SqlCmd & " WHERE delflg = '0'"
                SqlCmd = SqlCmd & " ORDER BY serialno "
            Case 103 '全部(名前カナ順）
                SqlCmd = SqlCmd & " WHERE delflg = '0'"
                If KeyMaskStatus <> "" Then
                    SqlCmd = SqlCmd & " AND status IN(" & Xs & ")"    '2015.10.17)
                End If
                ' Sorts by kana first and then by record key, so rows with equal kana keep
                ' record-key order.
                SqlCmd = SqlCmd & " ORDER BY tantouKana, recordkey "
            Case 11 '部順
                SqlCmd = SqlCmd & " WHERE delflg = '0'"
                If KeyMaskStatus <> "" Then
                    SqlCmd = SqlCmd & " AND status IN(" & Xs & ")"    '2015.10.17)
                End If
                ' A blank Depart leaves the department unfiltered. Otherwise the term may appear
                ' anywhere in the column, because of the leading and trailing %.
                If KeyD_Phone.M01_Depart.Trim <> "" Then
                    SqlCmd = SqlCmd & " AND   depart LIKE '%" & EscapeSql(KeyD_Phone.M01_Depart.Trim) & "%'"
                End If
                SqlCmd = SqlCmd & " ORDER BY depart, recordkey "
            Case 111 '部順(テーブル版）
                SqlCmd = SqlCmd & " WHERE delflg = '0'"
                If KeyMaskStatus <> "" Then
                    SqlCmd = SqlCmd & " AND status IN(" & Xs & ")"    '2015.10.17)
                End If
                ' In the table variants, a non-empty KeyTbl_Phone replaces the single KeyD_Phone
                ' field and its terms are ORed. Example: {"Sales","HR"} gives AND( depart LIKE
                ' '%Sales%' OR depart LIKE '%HR%').
                If KeyTbl_Phone Is Nothing OrElse KeyTbl_Phone.Length() = 0 Then
                    If KeyD_Phone.M01_Depart.Trim <> "" Then
                        SqlCmd = SqlCmd & " AND   depart LIKE '%" & EscapeSql(KeyD_Phone.M01_Depart.Trim) & "%'"
                    End If
                Else
                    SqlCmd = SqlCmd & " AND("
                    For xI = 0 To KeyTbl_Phone.Length() - 1
                        If xI > 0 Then
                            SqlCmd = SqlCmd & " OR "
                        End If
                        SqlCmd = SqlCmd & " depart LIKE '%" & EscapeSql(KeyTbl_Phone(xI).Trim) & "%'"
                    Next
                    SqlCmd = SqlCmd & ")"
                End If
                SqlCmd = SqlCmd & " ORDER BY depart, recordkey "
            Case 12 '特命係長順
                SqlCmd = SqlCmd & " WHERE delflg = '0'"
                If KeyMaskStatus <> "" Then
                    SqlCmd = SqlCmd & " AND status IN(" & Xs & ")"    '2015.10.17)
                End If
                ' Filters on the tantouName column but orders only by record key, unlike modes 11
                ' and 13, which order by the filtered column first.
                If KeyD_Phone.M01_TantouName.Trim <> "" Then
                    SqlCmd = SqlCmd & " AND   tantouName LIKE '%" & EscapeSql(KeyD_Phone.M01_TantouName.Trim) & "%'"  '(2015.10.03)
                End If
                SqlCmd = SqlCmd & " ORDER BY recordkey "
            Case 121 '特命係長順(テーブル版）
                SqlCmd = SqlCmd & " WHERE delflg = '0'"
                If KeyMaskStatus <> "" Then
                    SqlCmd = SqlCmd & " AND status IN(" & Xs & ")"    '2015.10.17)
                End If
                ' Same pattern as mode 111, applied to tantouName. An empty or missing table falls
                ' back to KeyD_Phone.M01_TantouName.
                If KeyTbl_Phone Is Nothing OrElse KeyTbl_Phone.Length() = 0 Then
                    If KeyD_Phone.M01_TantouName.Trim <> "" Then
                        SqlCmd = SqlCmd & " AND   tantouName LIKE '%" & EscapeSql(KeyD_Phone.M01_TantouName.Trim) & "%'" '2015.10.03
                    End If
                Else
                    SqlCmd = SqlCmd & " AND("
                    For xI = 0 To KeyTbl_Phone.Length() - 1
                        If xI > 0 Then
                            SqlCmd = SqlCmd & " OR "
                        End If
                        SqlCmd = SqlCmd & " tantouName LIKE '%" & EscapeSql(KeyTbl_Phone(xI).Trim) & "%'"
                    Next
                    SqlCmd = SqlCmd & ")"
                End If
                SqlCmd = SqlCmd & " ORDER BY recordkey "
            Case 13 '役職順
                SqlCmd = SqlCmd & " WHERE delflg = '0'"
                If KeyMaskStatus <> "" Then
                    SqlCmd = SqlCmd & " AND status IN(" & Xs & ")"    '2015.10.17)
                End If
                ' Filters on post and orders by post, then by record key. Mode 131 below accepts
                ' several post terms.
                If KeyD_Phone.M01_Post.Trim <> "" Then
                    SqlCmd = SqlCmd & " AND   post LIKE '%" & EscapeSql(KeyD_Phone.M01_Post.Trim) & "%'"
                End If
                SqlCmd = SqlCmd & " ORDER BY post, recordkey "
            Case 131 '役職順(テーブル版）
                SqlCmd = SqlCmd & " WHERE delflg = '0'"
                If KeyMaskStatus <> "" Then
                    SqlCmd = SqlCmd & " AND status IN(" & Xs & ")"    '2015.10.17)
                End If
                If KeyTbl_Phone Is Nothing OrElse KeyTbl_Phone.Length() = 0 Then
                    If KeyD_Phone.M01_Post.Trim <> "" Then
                        SqlCmd = SqlCmd & " AND   post LIKE '%" & EscapeSql(KeyD_Phone.M01_Post.Trim) & "%'"
                    End If
                Else
                    SqlCmd = SqlCmd & " AND("
                    For xI = 0 To KeyTbl_Phone.Length() - 1
                        If xI > 0 Then
                            SqlCmd = SqlCmd & " OR "
                        End If
                        SqlCmd = SqlCmd & " post LIKE '%" & EscapeSql(KeyTbl_Phone(xI).Trim) & "%'"
                    Next
                    SqlCmd = SqlCmd & ")"
                End If
                SqlCmd = SqlCmd & " ORDER BY post, recordkey "
            Case 14 '部・課選択
                SqlCmd = SqlCmd & " WHERE delflg = '0'"
                If KeyMaskStatus <> "" Then
                    SqlCmd = SqlCmd & " AND status IN(" & Xs & ")"    '2015.10.17)

                End If
                ' The occupation filter is always added. A blank Occupation gives LIKE '%%', which
                ' matches every non-null occupation. Mode 141 builds the same statement, and mode
                ' 142 differs only by ordering on serialno.
                SqlCmd = SqlCmd & " AND   occupation LIKE '%" & EscapeSql(KeyD_Phone.M01_Occupation.Trim) & "%'"
                SqlCmd = SqlCmd & " ORDER BY recordkey "
            Case 141 '部・課選択
                SqlCmd = SqlCmd & " WHERE delflg = '0'"
                If KeyMaskStatus <> "" Then
                    SqlCmd = SqlCmd & " AND status IN(" & Xs & ")"    '2015.10.17)

                End If
                SqlCmd = SqlCmd & " AND   occupation LIKE '%" & EscapeSql(KeyD_Phone.M01_Occupation.Trim) & "%'"
                SqlCmd = SqlCmd & " ORDER BY recordkey "
            Case 142 '部・課選択
                SqlCmd = SqlCmd & " WHERE delflg = '0'"
                If KeyMaskStatus <> "" Then
                    SqlCmd = SqlCmd & " AND status IN(" & Xs & ")"    '2015.10.17)

                End If
                SqlCmd = SqlCmd & " AND   occupation LIKE '%" & EscapeSql(KeyD_Phone.M01_Occupation.Trim) & "%'"
                SqlCmd = SqlCmd & " ORDER BY serialno "
            Case 15 '事業所名順
                SqlCmd = SqlCmd & " WHERE delflg = '0'"
                If KeyMaskStatus <> "" Then
                    SqlCmd = SqlCmd & " AND status IN(" & Xs & ")"    '2015.10.17)
                End If
                ' Prefix match with no leading %: kana "KA" returns only names that begin with KA,
                ' sorted by kana.
                SqlCmd = SqlCmd & " AND   tantouKana LIKE '" & EscapeSql(KeyD_Phone.M01_TantouKana.Trim) & "%'"  '(2015.10.03)
                SqlCmd = SqlCmd & " ORDER BY tantouKana, recordkey "
            Case 151
                SqlCmd = SqlCmd & " WHERE delflg = '0'"
                If KeyMaskStatus <> "" Then
                    SqlCmd = SqlCmd & " AND status IN(" & Xs & ")"    '2015.10.17)
                End If
                ' This is the complement of mode 15: rows whose tantouKana is NULL or does not
                ' start with the prefix. Modes 15 and 151 together cover every live row that
                ' passes the status filter.
                SqlCmd = SqlCmd & " AND  (tantouKana IS NULL OR tantouKana NOT LIKE '" & EscapeSql(KeyD_Phone.M01_TantouKana.Trim) & "%')"  '(2015.10.03)(「KanaName」-> 「TantouKana」)
                SqlCmd = SqlCmd & " ORDER BY tantouKana, recordkey "  '  (「KanaName」-> 「TantouKana」)
            Case 16 '複数直接選択
                SqlCmd = SqlCmd & " WHERE delflg = '0'"
                If KeyMaskStatus <> "" Then
                    SqlCmd = SqlCmd & " AND status IN(" & Xs & ")"    '2015.10.17)
                End If
                ' Restricts the result to the keys listed in KeyIN_Phone. No ORDER BY is added, so
                ' row order is left to the database.
                SqlCmd = SqlCmd & " AND  recordkey IN(" & KeyIN_Phone & ")"
            Case 17 'テーブル検索(OR検索）  '言語毎に複数指定を"AND"または"OR"で結合する　（2020.11.24)
                SqlCmd = SqlCmd & " WHERE delflg = '0'"
                ' Each term becomes a parenthesised OR over 18 text columns, and the groups are
                ' joined by KeyAnd. Example: terms {"X","Y"} with KeyAndOr "AND" give
                ' AND((...'%X%'...) AND (...'%Y%'...)), so each word must appear in at least one
                ' of those columns. An empty or missing table adds no filter.
                If KeyTbl_Phone Is Nothing = False AndAlso KeyTbl_Phone.Length > 0 Then
                    SqlCmd = SqlCmd & " AND("
                    For xI = 0 To KeyTbl_Phone.Length() - 1
                        If xI > 0 Then
                            SqlCmd = SqlCmd & " " & KeyAnd & " "             '言語毎に複数指定を"AND/OR"---追加(2020.11.24)
                        End If
                        SqlCmd = SqlCmd & "(   officeName LIKE '%" & EscapeSql(KeyTbl_Phone(xI).Trim) & "%'"
                        SqlCmd = SqlCmd & " OR address LIKE '%" & EscapeSql(KeyTbl_Phone(xI).Trim) & "%'"
                        SqlCmd = SqlCmd & " OR daihyouName LIKE '%" & EscapeSql(KeyTbl_Phone(xI).Trim) & "%'"
                        SqlCmd = SqlCmd & " OR depart LIKE '%" & EscapeSql(KeyTbl_Phone(xI).Trim) & "%'"
                        SqlCmd = SqlCmd & " OR occupation LIKE '%" & EscapeSql(KeyTbl_Phone(xI).Trim) & "%'"
                        SqlCmd = SqlCmd & " OR post LIKE '%" & EscapeSql(KeyTbl_Phone(xI).Trim) & "%'"
                        SqlCmd = SqlCmd & " OR tantouName LIKE '%" & EscapeSql(KeyTbl_Phone(xI).Trim) & "%'" '(2015.10.03)
                        SqlCmd = SqlCmd & " OR tantouKana LIKE '%" & EscapeSql(KeyTbl_Phone(xI).Trim) & "%'"

                        SqlCmd = SqlCmd & " OR tantou2 LIKE '%" & EscapeSql(KeyTbl_Phone(xI).Trim) & "%'"
                        SqlCmd = SqlCmd & " OR tantou3 LIKE '%" & EscapeSql(KeyTbl_Phone(xI).Trim) & "%'"
                        SqlCmd = SqlCmd & " OR tantou4 LIKE '%" & EscapeSql(KeyTbl_Phone(xI).Trim) & "%'"
                        SqlCmd = SqlCmd & " OR tantou5 LIKE '%" & EscapeSql(KeyTbl_Phone(xI).Trim) & "%'"
                        SqlCmd = SqlCmd & " OR tantou6 LIKE '%" & EscapeSql(KeyTbl_Phone(xI).Trim) & "%'"
                        SqlCmd = SqlCmd & " OR tantou7 LIKE '%" & EscapeSql(KeyTbl_Phone(xI).Trim) & "%'"
                        SqlCmd = SqlCmd & " OR tantou8 LIKE '%" & EscapeSql(KeyTbl_Phone(xI).Trim) & "%'"
                        SqlCmd = SqlCmd & " OR tantou9 LIKE '%" & EscapeSql(KeyTbl_Phone(xI).Trim) & "%'"
                        SqlCmd = SqlCmd & " OR tantou10 LIKE '%" & EscapeSql(KeyTbl_Phone(xI).Trim) & "%'"

                        SqlCmd = SqlCmd & " OR industries LIKE '%" & EscapeSql(KeyTbl_Phone(xI).Trim) & "%'"   '業種 (2022.04.01)

                        ' Closes the column group for this term. The outer parenthesis opened
                        ' before the loop closes after it.
                        SqlCmd = SqlCmd & ")"
                    Next
                    SqlCmd = SqlCmd & ")"
                End If
                SqlCmd = SqlCmd & " ORDER BY recordkey "

            Case 171 '条件付きテーブル検索
                SqlCmd = SqlCmd & " WHERE delflg = '0'"
                ' Tokens are processed in order. The four ## tokens, matched exactly including
                ' case, emit literal brackets and operators. Any other token emits the same
                ' 18-column group as mode 17, and no connector is added automatically. Example:
                ' {"##(","A","##OR","B","##)","##AND","C"} gives AND( ( (A) OR (B) ) AND (C) ).
                If KeyCmd_Phone IsNot Nothing AndAlso KeyCmd_Phone.Length > 0 Then
                    'WHERE区の内容が"("だった場合、")"だった場合、"AND"だった場合、"OR"だった場合はワードをそのままつなげ、それ以外の場合は共通部にマッチング検索を追加する
                    SqlCmd = SqlCmd & " AND("
                    For xI = 0 To KeyCmd_Phone.Length() - 1
                        Select Case KeyCmd_Phone(xI)
                            Case "##(" '一つの事業所から複数選択　2023.04.05追加
                                SqlCmd = SqlCmd & " ( "
                            Case "##)" '一つの事業所から複数選択　2023.04.05追加
                                SqlCmd = SqlCmd & " ) "
                            Case "##AND" '一つの事業所から複数選択　2023.04.05追加
                                SqlCmd = SqlCmd & " AND "
                            Case "##OR" '一つの事業所から複数選択　2023.04.05追加
                                SqlCmd = SqlCmd & " OR "
                            Case Else
                                ' Same column set as mode 17, built from the current token with
                                ' its surrounding spaces trimmed.
                                SqlCmd = SqlCmd & "(   officeName LIKE '%" & EscapeSql(KeyCmd_Phone(xI).Trim) & "%'"
                                SqlCmd = SqlCmd & " OR address LIKE '%" & EscapeSql(KeyCmd_Phone(xI).Trim) & "%'"
                                SqlCmd = SqlCmd & " OR daihyouName LIKE '%" & EscapeSql(KeyCmd_Phone(xI).Trim) & "%'"
                                SqlCmd = SqlCmd & " OR depart LIKE '%" & EscapeSql(KeyCmd_Phone(xI).Trim) & "%'"
                                SqlCmd = SqlCmd & " OR occupation LIKE '%" & EscapeSql(KeyCmd_Phone(xI).Trim) & "%'"
                                SqlCmd = SqlCmd & " OR post LIKE '%" & EscapeSql(KeyCmd_Phone(xI).Trim) & "%'"
                                SqlCmd = SqlCmd & " OR tantouName LIKE '%" & EscapeSql(KeyCmd_Phone(xI).Trim) & "%'" '(2015.10.03)
                                SqlCmd = SqlCmd & " OR tantouKana LIKE '%" & EscapeSql(KeyCmd_Phone(xI).Trim) & "%'"

                                SqlCmd = SqlCmd & " OR tantou2 LIKE '%" & EscapeSql(KeyCmd_Phone(xI).Trim) & "%'"
                                SqlCmd = SqlCmd & " OR tantou3 LIKE '%" & EscapeSql(KeyCmd_Phone(xI).Trim) & "%'"
                                SqlCmd = SqlCmd & " OR tantou4 LIKE '%" & EscapeSql(KeyCmd_Phone(xI).Trim) & "%'"
                                SqlCmd = SqlCmd & " OR tantou5 LIKE '%" & EscapeSql(KeyCmd_Phone(xI).Trim) & "%'"
                                SqlCmd = SqlCmd & " OR tantou6 LIKE '%" & EscapeSql(KeyCmd_Phone(xI).Trim) & "%'"
                                SqlCmd = SqlCmd & " OR tantou7 LIKE '%" & EscapeSql(KeyCmd_Phone(xI).Trim) & "%'"
                                SqlCmd = SqlCmd & " OR tantou8 LIKE '%" & EscapeSql(KeyCmd_Phone(xI).Trim) & "%'"
                                SqlCmd = SqlCmd & " OR tantou9 LIKE '%" & EscapeSql(KeyCmd_Phone(xI).Trim) & "%'"
                                SqlCmd = SqlCmd & " OR tantou10 LIKE '%" & EscapeSql(KeyCmd_Phone(xI).Trim) & "%'"

                                SqlCmd = SqlCmd & " OR industries LIKE '%" & EscapeSql(KeyCmd_Phone(xI).Trim) & "%'"   '業種 (2022.04.01)

                                SqlCmd = SqlCmd & ")"
                        End Select
                    Next
                    SqlCmd = SqlCmd & ")"
                End If
                SqlCmd = SqlCmd & " ORDER BY recordkey "
            Case 23 '複数項目で電話番号を検索
                SqlCmd = SqlCmd & " WHERE delflg = '0'"
                ' Searches the representative phone, telephone, fax and postal code columns for
                ' element 0. Element 1 is ORed in only when the table holds exactly two entries,
                ' so a third term is ignored. These terms are not trimmed.
                SqlCmd = SqlCmd & " AND (daihyouTel LIKE '%" & EscapeSql(KeyTbl_Phone(0)) & "%'"
                SqlCmd = SqlCmd & " OR telNumber LIKE '%" & EscapeSql(KeyTbl_Phone(0)) & "%'"
                SqlCmd = SqlCmd & " OR faxNumber LIKE '%" & EscapeSql(KeyTbl_Phone(0)) & "%'"
                SqlCmd = SqlCmd & " OR postalCode LIKE '%" & EscapeSql(KeyTbl_Phone(0)) & "%'"
                If KeyTbl_Phone.Length = 2 Then
                    SqlCmd = SqlCmd & " OR daihyouTel LIKE '%" & EscapeSql(KeyTbl_Phone(1)) & "%'"
                    SqlCmd = SqlCmd & " OR telNumber LIKE '%" & EscapeSql(KeyTbl_Phone(1)) & "%'"
                    SqlCmd = SqlCmd & " OR faxNumber LIKE '%" & EscapeSql(KeyTbl_Phone(1)) & "%'"
                    SqlCmd = SqlCmd & " OR postalCode LIKE '%" & EscapeSql(KeyTbl_Phone(1)) & "%'"
                End If
                SqlCmd = SqlCmd & ") ORDER BY recordkey "
            Case 25 '複数項目でメールアドレスを検索
                SqlCmd = SqlCmd & " WHERE delflg = '0'"
                ' Only element 0 is used, matched against mailAddress and mail2 to mail10.
                SqlCmd = SqlCmd & " AND (mailAddress LIKE '%" & EscapeSql(KeyTbl_Phone(0)) & "%'"
                SqlCmd = SqlCmd & " OR mail2 LIKE '%" & EscapeSql(KeyTbl_Phone(0)) & "%'"
                SqlCmd = SqlCmd & " OR mail3 LIKE '%" & EscapeSql(KeyTbl_Phone(0)) & "%'"
                SqlCmd = SqlCmd & " OR mail4 LIKE '%" & EscapeSql(KeyTbl_Phone(0)) & "%'"
                SqlCmd = SqlCmd & " OR mail5 LIKE '%" & EscapeSql(KeyTbl_Phone(0)) & "%'"
                SqlCmd = SqlCmd & " OR mail6 LIKE '%" & EscapeSql(KeyTbl_Phone(0)) & "%'"
                SqlCmd = SqlCmd & " OR mail7 LIKE '%" & EscapeSql(KeyTbl_Phone(0)) & "%'"
                SqlCmd = SqlCmd & " OR mail8 LIKE '%" & EscapeSql(KeyTbl_Phone(0)) & "%'"
                SqlCmd = SqlCmd & " OR mail9 LIKE '%" & EscapeSql(KeyTbl_Phone(0)) & "%'"
                SqlCmd = SqlCmd & " OR mail10 LIKE '%" & EscapeSql(KeyTbl_Phone(0)) & "%'"
                SqlCmd = SqlCmd & ") ORDER BY recordkey "
            Case 26 '業種選択
                SqlCmd = SqlCmd & " WHERE delflg = '0'"
                ' A Nothing Industries value passes through EscapeSql unchanged and concatenates
                ' as empty text, giving LIKE '%%'.
                SqlCmd = SqlCmd & " AND industries LIKE '%" & EscapeSql(KeyD_Phone.M01_Industries) & "%'"
                SqlCmd = SqlCmd & " ORDER BY recordkey "
            Case Else
                ' An unknown mode only shows a warning. SqlCmd is still the base SELECT * with no
                ' WHERE clause, and execution continues with it.
                MessageBox.Show("読込モード " & mode & " はサポートされていません。最新のライブラリを使用してください。",
                                "メール配信用電話帳クラス", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Select

        'SQL構文を保管(デバッグ用)
        BuiltSql = SqlCmd

        Try
            ' Opens with the default cursor and lock settings. On failure the message shows both
            ' the error and the statement, and control jumps to the disconnect step, returning
            ' "NG".
            RecSetPhone.Open(SqlCmd, Cnn)
        Catch ex As Exception
            MessageBox.Show("電話帳情報を取得できませんでした。(Open Error) " &
                            "マスタ設定を確認してください。" & vbCrLf &
                            ex.Message & vbCrLf & SqlCmd,
                            Reflection.MethodBase.GetCurrentMethod.Name,
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
            GoTo EndOfPhoneGetRows
        End Try

        Try
            Erase RowsArray
            ' GetRows is called only when at least one row exists. An empty result sets the count
            ' to 0 and closes the recordset, leaving Back_Phone erased.
            If RecSetPhone.EOF = True Then
                Phone_Count = 0
                RecSetPhone.Close()
                GoTo EndOfPhoneGetRows
            End If
            ' GetRows(-1, ...) returns all remaining rows as a 2-D array indexed (field, row),
            ' with fields in FieldNames order, so RowsArray(4, r) is officeName of row r. A name
            ' in FieldNames that the table lacks raises an error here.
            RowsArray = RecSetPhone.GetRows(-1, Type.Missing, FieldNames)
        Catch ex As Exception
            MessageBox.Show("電話帳情報を取得できませんでした。(GetRows Error) " &
                            "メール配信用電話帳テーブルのフィールド名が正しいか確認してください。" & vbCrLf &
                            ex.Message & vbCrLf & SqlCmd,
                            Reflection.MethodBase.GetCurrentMethod.Name,
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
            Phone_Count = 0
            RecSetPhone.Close()
            GoTo EndOfPhoneGetRows
        End Try

        Dim xItr As Integer = 0             '処理行数

        UBound(RowsArray, 2)
        ' The second dimension counts rows. For example, 3 rows give UBound 2, so the loop runs 0
        ' To 2.
        For xItr = 0 To UBound(RowsArray, 2)

            Try
                '一旦全レコードを表示用に・・・
                ReDim Preserve Back_Phone(xItr)
                With Back_Phone(xItr)
                    ' Type_Null turns DBNull into a single space, not "", so a null text column
                    ' reads back as " " here. GetFieldData trims that space away.
                    .M01_RecordKey = Type_Null(RowsArray(0, xItr))      'レコードキー
                    .M01_DelFlg = Type_Null(RowsArray(1, xItr))         '削除フラグ
                    ' serialno uses Type_Null_Su, so a null becomes 0 and is stored as the text
                    ' "0".
                    .M01_SerialNo = Type_Null_Su(RowsArray(2, xItr))    'シリアルナンバー
                    .M01_JCode = Type_Null(RowsArray(3, xItr))          'Ｊコード
                    .M01_OfficeName = Type_Null(RowsArray(4, xItr))     '事業所
                    .M01_Address = Type_Null(RowsArray(5, xItr))        '住所 2021.04.13
                    .M01_DaihyouName = Type_Null(RowsArray(6, xItr))    '代表者
                    .M01_DaihyouTel = Type_Null(RowsArray(7, xItr))     '代表者電話 
                    .M01_Depart = Type_Null(RowsArray(8, xItr))         '部
                    .M01_Occupation = Type_Null(RowsArray(9, xItr))     '課
                    .M01_Post = Type_Null(RowsArray(10, xItr))          '係
                    .M01_TantouName = Type_Null(RowsArray(11, xItr))    '担当 (2015.10.03)
                    .M01_TantouKana = Type_Null(RowsArray(12, xItr))    '担当読み
                    .M01_MailAddress = Type_Null(RowsArray(13, xItr))   'メールアドレス '担当１
                    '---------------------------------------------------
                    ReDim .M01_Tantou(9)
                    ReDim .M01_Mail(9)
                    .M01_Tantou(0) = .M01_TantouName    '担当１
                    .M01_Mail(0) = .M01_MailAddress     'メールアドレス（１）
                    .M01_Tantou(1) = Type_Null(RowsArray(14, xItr))     '担当２
                    .M01_Mail(1) = Type_Null(RowsArray(15, xItr))       'メールアドレス（２）
                    .M01_Tantou(2) = Type_Null(RowsArray(16, xItr))     '担当３
                    .M01_Mail(2) = Type_Null(RowsArray(17, xItr))       'メールアドレス（３）
                    .M01_Tantou(3) = Type_Null(RowsArray(18, xItr))     '担当４
                    .M01_Mail(3) = Type_Null(RowsArray(19, xItr))       'メールアドレス（４）
                    .M01_Tantou(4) = Type_Null(RowsArray(20, xItr))     '担当５
                    .M01_Mail(4) = Type_Null(RowsArray(21, xItr))       'メールアドレス（５）
                    .M01_Tantou(5) = Type_Null(RowsArray(22, xItr))     '担当６
                    .M01_Mail(5) = Type_Null(RowsArray(23, xItr))       'メールアドレス（６）
                    .M01_Tantou(6) = Type_Null(RowsArray(24, xItr))     '担当７
                    .M01_Mail(6) = Type_Null(RowsArray(25, xItr))       'メールアドレス（７）
                    .M01_Tantou(7) = Type_Null(RowsArray(26, xItr))     '担当８
                    .M01_Mail(7) = Type_Null(RowsArray(27, xItr))       'メールアドレス（８）
                    .M01_Tantou(8) = Type_Null(RowsArray(28, xItr))     '担当９
                    .M01_Mail(8) = Type_Null(RowsArray(29, xItr))       'メールアドレス（９）
                    .M01_Tantou(9) = Type_Null(RowsArray(30, xItr))     '担当１０
                    .M01_Mail(9) = Type_Null(RowsArray(31, xItr))       'メールアドレス（１０）
                    '---------------------------------------------------
                    ReDim .M01_Attachment(1)
                    .M01_Attachment(0) = Type_Null(RowsArray(32, xItr))    '添付
                    .M01_Attachment(1) = Type_Null(RowsArray(33, xItr))
                    ReDim .M01_Bill(3)
                    .M01_Bill(0) = Type_Null(RowsArray(34, xItr))      '見積
                    .M01_Bill(1) = Type_Null(RowsArray(35, xItr))      '見積
                    .M01_Bill(2) = Type_Null(RowsArray(36, xItr))      '見積
                    .M01_Bill(3) = Type_Null(RowsArray(37, xItr))      '見積
                    ReDim .M01_DeliverySlip(3)
                    .M01_DeliverySlip(0) = Type_Null(RowsArray(38, xItr)) '納品書 
                    .M01_DeliverySlip(1) = Type_Null(RowsArray(39, xItr)) '納品書 
                    .M01_DeliverySlip(2) = Type_Null(RowsArray(40, xItr)) '納品書 
                    .M01_DeliverySlip(3) = Type_Null(RowsArray(41, xItr)) '納品書 
                    .M01_PostalCode = Type_Null(RowsArray(42, xItr))   '郵便番号
                    .M01_TelNumber = Type_Null(RowsArray(43, xItr))    '電話・代表
                    .M01_FaxNumber = Type_Null(RowsArray(44, xItr))    'FAX
                    .M01_OccupationCode = Type_Null(RowsArray(45, xItr))  '分類カテゴリー
                    .M01_PostCode = Type_Null(RowsArray(46, xItr))     '郵便番号
                    .M01_Industries = Type_Null(RowsArray(47, xItr))    '業種
                    .M01_Status = Type_Null(RowsArray(48, xItr))        '状態 
                    .M01_Remarks = Type_Null(RowsArray(49, xItr))       '備考
                    .M01_Other = Type_Null(RowsArray(50, xItr))         'その他 2023.04.12追加
                    '------------------------------------------------------
                    ReDim .M01_Yobi(Yobi_su)
                    For ZCount As Integer = 0 To Yobi_su
                        .M01_Yobi(ZCount) = Type_Null(RowsArray(51 + ZCount, xItr)) '予備
                    Next
                    .M01_AddDate = Type_Null(RowsArray(82, xItr))        '追加日付
                    .M01_AddId = Type_Null(RowsArray(83, xItr))          '追加ＩＤ
                    .M01_AddTerminal = Type_Null(RowsArray(84, xItr))    '追加端末
                    .M01_UpdateDate = Type_Null(RowsArray(85, xItr))     '更新日付
                    .M01_UpdateId = Type_Null(RowsArray(86, xItr))       '更新ＩＤ
                    .M01_UpdateTerminal = Type_Null(RowsArray(87, xItr)) '更新端末
                    ' Set on each converted row, so the result is "OK" as soon as one row has been
                    ' copied.
                    PhoneGetRows = "OK"
                End With
            Catch ex As Exception
                Phone_Count = 0
                RecSetPhone.Close()
                GoTo EndOfPhoneGetRows
            End Try
        Next

        ' After the For loop, xItr is one past the last index, which equals the row count: 3 rows
        ' leave xItr = 3.
        Phone_Count = xItr
        RecSetPhone.Close()
EndOfPhoneGetRows:
        ' Reached on every path, including the early GoTo jumps, so each connection opened at the
        ' top is disconnected.
        ClassDb.DB_Disconnect(Cnn)
        ClassDb = Nothing
    End Function
    '-------------------------------------------------------------------------------
    Public Sub PhoneClear(ByRef targetPhoneRec As Type_Phone)

        ' Resets the caller's record in place (ByRef) and allocates every array at the sizes the
        ' other methods index, so PhoneInsert and the field accessors can use it. SerialNo becomes
        ' "0" so numeric checks see a number. The six add and update audit fields are not assigned
        ' here and keep their previous values.
        targetPhoneRec.M01_RecordKey = ""                   'レコードキー
        targetPhoneRec.M01_DelFlg = ""                      '削除フラグ
        targetPhoneRec.M01_SerialNo = "0"                    'シリアルナンバー
        targetPhoneRec.M01_JCode = ""                       'Ｊコード
        targetPhoneRec.M01_OfficeName = ""                  '事業所
        targetPhoneRec.M01_DaihyouName = ""                 '代表者
        targetPhoneRec.M01_DaihyouTel = ""                  '代表者電話 
        targetPhoneRec.M01_Address = ""                     '住所
        targetPhoneRec.M01_Depart = ""                      '部
        targetPhoneRec.M01_Occupation = ""                  '課
        targetPhoneRec.M01_Post = ""                        '係
        targetPhoneRec.M01_TantouName = ""                  '担当 2015.10.03
        targetPhoneRec.M01_TantouKana = ""                  '担当読み
        targetPhoneRec.M01_MailAddress = ""                 'メールアドレス
        '-----------------------------------------------------------
        ReDim targetPhoneRec.M01_Tantou(9)
        For xI As Integer = 0 To 9
            targetPhoneRec.M01_Tantou(xI) = ""  '担当
        Next
        ReDim targetPhoneRec.M01_Mail(9)
        For xI As Integer = 0 To 9
            targetPhoneRec.M01_Mail(xI) = "" 'メールアドレス
        Next

        '-----------------------------------------------------------
        ReDim targetPhoneRec.M01_Attachment(1)
        targetPhoneRec.M01_Attachment(0) = ""    '添付
        targetPhoneRec.M01_Attachment(1) = ""
        ReDim targetPhoneRec.M01_Bill(3)
        targetPhoneRec.M01_Bill(0) = ""      '見積
        targetPhoneRec.M01_Bill(1) = ""      '見積
        targetPhoneRec.M01_Bill(2) = ""      '見積
        targetPhoneRec.M01_Bill(3) = ""      '見積
        ReDim targetPhoneRec.M01_DeliverySlip(3)
        targetPhoneRec.M01_DeliverySlip(0) = "" '納品書 
        targetPhoneRec.M01_DeliverySlip(1) = "" '納品書 
        targetPhoneRec.M01_DeliverySlip(2) = "" '納品書 
        targetPhoneRec.M01_DeliverySlip(3) = "" '納品書 
        targetPhoneRec.M01_PostalCode = ""   '郵便番号
        targetPhoneRec.M01_TelNumber = ""    '電話・代表
        targetPhoneRec.M01_FaxNumber = ""    'FAX
        targetPhoneRec.M01_OccupationCode = ""  '分類カテゴリー
        targetPhoneRec.M01_PostCode = ""     '郵便番号
        targetPhoneRec.M01_Industries = ""   '業種
        targetPhoneRec.M01_Status = ""       '状態  
        targetPhoneRec.M01_Remarks = ""      '備考
        targetPhoneRec.M01_Other = ""        'その他 2023.04.12追加
        '-----------------------------------------
        ReDim targetPhoneRec.M01_Yobi(Yobi_su)
        For xI As Integer = 0 To Yobi_su
            targetPhoneRec.M01_Yobi(xI) = ""        '予備
        Next

        ' Clears the three in-memory flags, which have no table columns.
        targetPhoneRec.MultiFlg = ""         '複数選択フラグ
        targetPhoneRec.OriginalIndex = ""    'オリジナル・インデックス
        targetPhoneRec.UpdateFlg = ""        '更新フラグ
    End Sub
    '-------------------------------------------------------------------------------
    Public Sub PhoneCopy(ByRef ParaA As Type_Phone, ByRef ParaB As Type_Phone)

        ' Structure assignment copies the strings but only the references of the arrays. Without
        ' the steps below, both records would share the same arrays, and changing a contact in
        ' ParaB would also change it in ParaA.
        ParaB = ParaA

        ' ParaA must hold arrays at least 10, 10, 2, 4, 4 and Yobi_su+1 long, as produced by
        ' PhoneGetRows or PhoneClear; a shorter or missing array throws. Copying element by
        ' element is enough, because strings cannot be changed in place.
        ReDim ParaB.M01_Tantou(9)
        For XCount As Integer = 0 To 9
            ParaB.M01_Tantou(XCount) = ParaA.M01_Tantou(XCount)  '担当
        Next

        ReDim ParaB.M01_Mail(9)
        For XCount As Integer = 0 To 9
            ParaB.M01_Mail(XCount) = ParaA.M01_Mail(XCount)
        Next

        ReDim ParaB.M01_Attachment(1)
        For XCount As Integer = 0 To 1
            ParaB.M01_Attachment(XCount) = ParaA.M01_Attachment(XCount)
        Next

        ReDim ParaB.M01_Bill(3)
        For XCount As Integer = 0 To 3
            ParaB.M01_Bill(XCount) = ParaA.M01_Bill(XCount)
        Next
        ReDim ParaB.M01_DeliverySlip(3)
        For XCount As Integer = 0 To 3
            ParaB.M01_DeliverySlip(XCount) = ParaA.M01_DeliverySlip(XCount)
        Next

        ReDim ParaB.M01_Yobi(Yobi_su)
        For XCount As Integer = 0 To Yobi_su
            ParaB.M01_Yobi(XCount) = ParaA.M01_Yobi(XCount)
        Next

    End Sub
    '----------------------------------------------------------------------------------------------
    Public Function PhoneUpdate_Open(recordKey As String, ByRef recSet As ADODB.Recordset) As String


        ' First half of the update sequence. It opens recSet on the live (delflg '0') row with the
        ' trimmed key, forward-only with optimistic locking, so PhoneUpdate can assign its fields
        ' and save them.
        Dim ClassDb As New ClassDB
        ClassDb.DB_Connect(Cnn, HiKg, HiKan)
        '確定した電話帳を更新

        'SELECT文が
        'SELECT * 作成 
        SqlCmd = "SELECT * FROM M01_Mail"
        SqlCmd = SqlCmd & " WHERE delflg = '0'"
        SqlCmd = SqlCmd & " AND   recordkey = '" & EscapeSql(recordKey.Trim) & "'"
        Try
            ' If Open throws, the connection is disconnected and the exception is passed on to the
            ' caller.
            recSet.Open(SqlCmd, Cnn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
        Catch
            ClassDb.DB_Disconnect(Cnn)
            Throw
        End Try
        ' "NG" means no live row has this key, and the connection is closed. "OK" leaves both
        ' recSet and the connection open, and the caller must then call PhoneUpdate, which saves
        ' and disconnects.
        If recSet.EOF = True Then
            PhoneUpdate_Open = "NG"
            ClassDb.DB_Disconnect(Cnn)
        Else
            PhoneUpdate_Open = "OK"
        End If
        ClassDb = Nothing

    End Function
    '----------------------------------------------------------------------------------------------
    Public Sub PhoneUpdate(updateRecord As Type_Phone, ByRef recSet As ADODB.Recordset)

        ' Opens no connection of its own: it writes through the recSet and Cnn left open by a
        ' successful PhoneUpdate_Open, and disconnects at the end. Every column, including
        ' recordkey and the audit fields, is overwritten from updateRecord, so the record must be
        ' fully filled, for example copied from Back_Phone and then edited.
        Dim ClassDb As New ClassDB

        recSet.Fields("recordkey").Value = updateRecord.M01_RecordKey
        recSet.Fields("delflg").Value = updateRecord.M01_DelFlg
        ' Val stores the leading number: "15" gives 15 and "abc" gives 0.
        recSet.Fields("serialno").Value = Val(updateRecord.M01_SerialNo)
        recSet.Fields("jcode").Value = updateRecord.M01_JCode
        recSet.Fields("officeName").Value = updateRecord.M01_OfficeName
        recSet.Fields("address").Value = updateRecord.M01_Address
        recSet.Fields("daihyouName").Value = updateRecord.M01_DaihyouName
        recSet.Fields("daihyouTel").Value = updateRecord.M01_DaihyouTel
        recSet.Fields("depart").Value = updateRecord.M01_Depart
        recSet.Fields("occupation").Value = updateRecord.M01_Occupation
        recSet.Fields("post").Value = updateRecord.M01_Post
        recSet.Fields("tantouKana").Value = updateRecord.M01_TantouKana
        ' Index 0 maps to tantouName and mailAddress, and index k (k ≥ 1) to tantou(k+1) and
        ' mail(k+1), so index 4 writes tantou5 and mail5. M01_TantouName and M01_MailAddress are
        ' not read here.
        For TargetIndex As Integer = 0 To 9
            If TargetIndex = 0 Then
                recSet.Fields("tantouName").Value = updateRecord.M01_Tantou(TargetIndex)
                recSet.Fields("mailAddress").Value = updateRecord.M01_Mail(TargetIndex)
            Else
                recSet.Fields("tantou" & CStr(1 + TargetIndex)).Value = updateRecord.M01_Tantou(TargetIndex)
                recSet.Fields("mail" & CStr(1 + TargetIndex)).Value = updateRecord.M01_Mail(TargetIndex)
            End If
        Next
        recSet.Fields("attachment1").Value = updateRecord.M01_Attachment(0)
        recSet.Fields("attachment2").Value = updateRecord.M01_Attachment(1)
        For TargetIndex As Integer = 0 To 3
            recSet.Fields("bill" & CStr(1 + TargetIndex)).Value = updateRecord.M01_Bill(TargetIndex)
        Next
        For TargetIndex As Integer = 0 To 3
            recSet.Fields("deliverySlip" & CStr(1 + TargetIndex)).Value = updateRecord.M01_DeliverySlip(TargetIndex)
        Next
        recSet.Fields("postalCode").Value = updateRecord.M01_PostalCode
        recSet.Fields("telNumber").Value = updateRecord.M01_TelNumber
        recSet.Fields("faxNumber").Value = updateRecord.M01_FaxNumber
        recSet.Fields("occupationCode").Value = updateRecord.M01_OccupationCode
        recSet.Fields("postCode").Value = updateRecord.M01_PostCode
        recSet.Fields("industries").Value = updateRecord.M01_Industries
        recSet.Fields("status").Value = updateRecord.M01_Status
        recSet.Fields("remarks").Value = updateRecord.M01_Remarks
        recSet.Fields("other").Value = updateRecord.M01_Other
        ' Yobi column names start at 0 like the array, so index 7 writes yobi7.
        For TargetIndex As Integer = 0 To Yobi_su
            recSet.Fields("yobi" & CStr(TargetIndex)).Value = updateRecord.M01_Yobi(TargetIndex)
        Next
        'Date は廃止　予約語　トラブルの原因　変数名をすべて変更、"addDate", "ADDTEMINAL""
        recSet.Fields("adddate").Value = updateRecord.M01_AddDate
        recSet.Fields("addid").Value = updateRecord.M01_AddId
        recSet.Fields("addterminal").Value = updateRecord.M01_AddTerminal
        recSet.Fields("updatedate").Value = updateRecord.M01_UpdateDate
        recSet.Fields("updateid").Value = updateRecord.M01_UpdateId
        recSet.Fields("updateterminal").Value = updateRecord.M01_UpdateTerminal

        'カーソル位置の情報を更新
        recSet.Update()
        'データベースの破棄
        ClassDb.DB_Disconnect(Cnn)
        ClassDb = Nothing

    End Sub
    '-------------------------------------------------------------------------------
    Public Sub PhoneInsert(targetRec As Type_Phone)

        ' Builds one INSERT that names 88 columns and then gives 88 values in the same order. A
        ' column added to either list must be added to the other at the same position, and also to
        ' PhoneFieldSet, PhoneGetRows and PhoneUpdate.
        Dim ClassDb As New ClassDB
        ClassDb.DB_Connect(Cnn, HiKg, HiKan)

        SqlCmd = "INSERT INTO M01_Mail ("
        SqlCmd = SqlCmd & "recordkey"
        SqlCmd = SqlCmd & ",delflg"
        SqlCmd = SqlCmd & ",serialno"
        SqlCmd = SqlCmd & ",jcode"
        SqlCmd = SqlCmd & ",officeName"
        SqlCmd = SqlCmd & ",address"     '住所---->追加(2021.04.13)
        SqlCmd = SqlCmd & ",daihyouName"
        SqlCmd = SqlCmd & ",daihyouTel" '定義書を作成して確認する。(2021.05.13)
        SqlCmd = SqlCmd & ",depart"
        SqlCmd = SqlCmd & ",occupation"
        SqlCmd = SqlCmd & ",post"
        SqlCmd = SqlCmd & ",tantouKana"
        ' Emits the column pairs (tantouName, mailAddress), then (tantou2, mail2) through
        ' (tantou10, mail10), matching the value loop below, which emits Tantou(i) and then
        ' Mail(i).
        For TargetIndex As Integer = 0 To 9
            If TargetIndex = 0 Then
                SqlCmd = SqlCmd & ",tantouName"
                SqlCmd = SqlCmd & ",mailAddress"
            Else
                SqlCmd = SqlCmd & ",tantou" & CStr(1 + TargetIndex)
                SqlCmd = SqlCmd & ",mail" & CStr(1 + TargetIndex)
            End If
        Next
        SqlCmd = SqlCmd & ",attachment1"
        SqlCmd = SqlCmd & ",attachment2"
        For TargetIndex As Integer = 0 To 3
            SqlCmd = SqlCmd & ",bill" & CStr(1 + TargetIndex)
        Next
        For TargetIndex As Integer = 0 To 3
            SqlCmd = SqlCmd & ",deliverySlip" & CStr(1 + TargetIndex)
        Next
        SqlCmd = SqlCmd & ",postalCode"                 '郵便番号
        SqlCmd = SqlCmd & ",telNumber"                  '代表電話 ----> 追加(2023.04.05)
        SqlCmd = SqlCmd & ",faxNumber"                  'faxnumber ----> 追加(2021.05.13)
        SqlCmd = SqlCmd & ",occupationCode"             '分類カテゴリー
        SqlCmd = SqlCmd & ",postCode"
        SqlCmd = SqlCmd & ",industries"
        SqlCmd = SqlCmd & ",status"
        SqlCmd = SqlCmd & ",remarks"
        SqlCmd = SqlCmd & ",other"
        For TargetIndex As Integer = 0 To Yobi_su     '30
            SqlCmd = SqlCmd & ",yobi" & TargetIndex
        Next
        SqlCmd = SqlCmd & ",adddate"                    'Dateは廃止、予約語　変数名をすべて変更、"addDate","addTerminal"
        SqlCmd = SqlCmd & ",addid"
        SqlCmd = SqlCmd & ",addterminal"
        SqlCmd = SqlCmd & ",updatedate"
        SqlCmd = SqlCmd & ",updateid"
        SqlCmd = SqlCmd & ",updateterminal"
        SqlCmd = SqlCmd & ") VALUES ("
        ' Every value, serialno included, is wrapped in single quotes: the first opens with "'",
        ' each later one starts with "','", and the list closes with "')". Example: serial "7x"
        ' becomes Val 7 and is sent as '7'. Text passes through EscapeSql, so O'Neil is sent as
        ' 'O''Neil'.
        SqlCmd = SqlCmd & "'" & EscapeSql(targetRec.M01_RecordKey)               'recordkey
        SqlCmd = SqlCmd & "','" & EscapeSql(targetRec.M01_DelFlg)                'delflg
        SqlCmd = SqlCmd & "','" & Val(targetRec.M01_SerialNo)        'serialno
        SqlCmd = SqlCmd & "','" & EscapeSql(targetRec.M01_JCode)                 'jcode
        SqlCmd = SqlCmd & "','" & EscapeSql(targetRec.M01_OfficeName)            'officename
        SqlCmd = SqlCmd & "','" & EscapeSql(targetRec.M01_Address)               '住所---->追加(2021.04.13)
        SqlCmd = SqlCmd & "','" & EscapeSql(targetRec.M01_DaihyouName)           'daihyouname
        SqlCmd = SqlCmd & "','" & EscapeSql(targetRec.M01_DaihyouTel)            '代表者電話 2023.04.12追加
        SqlCmd = SqlCmd & "','" & EscapeSql(targetRec.M01_Depart)                'depart
        SqlCmd = SqlCmd & "','" & EscapeSql(targetRec.M01_Occupation)            'occupation
        SqlCmd = SqlCmd & "','" & EscapeSql(targetRec.M01_Post)                  'post
        SqlCmd = SqlCmd & "','" & EscapeSql(targetRec.M01_TantouKana)            'tantoukana
        For TargetIndex As Integer = 0 To 9
            ' The tantouName value comes from M01_Tantou(0), not from M01_TantouName.
            SqlCmd = SqlCmd & "','" & EscapeSql(targetRec.M01_Tantou(TargetIndex)) '担当
            SqlCmd = SqlCmd & "','" & EscapeSql(targetRec.M01_Mail(TargetIndex))   'メールアドレス
        Next
        SqlCmd = SqlCmd & "','" & EscapeSql(targetRec.M01_Attachment(0))         '添付
        SqlCmd = SqlCmd & "','" & EscapeSql(targetRec.M01_Attachment(1))
        For TargetIndex As Integer = 0 To 3
            SqlCmd = SqlCmd & "','" & EscapeSql(targetRec.M01_Bill(TargetIndex))         '見積
        Next
        For TargetIndex As Integer = 0 To 3
            SqlCmd = SqlCmd & "','" & EscapeSql(targetRec.M01_DeliverySlip(TargetIndex)) '納品書
        Next
        SqlCmd = SqlCmd & "','" & EscapeSql(targetRec.M01_PostalCode)            '郵便番号     (2023.04.05) 変更
        SqlCmd = SqlCmd & "','" & EscapeSql(targetRec.M01_TelNumber)             '代表電話     (2023.04.05) 変更
        SqlCmd = SqlCmd & "','" & EscapeSql(targetRec.M01_FaxNumber)             'faxNumber    (2021.05.13)
        SqlCmd = SqlCmd & "','" & EscapeSql(targetRec.M01_OccupationCode)        '分類カテゴリー (2020.12.23)
        SqlCmd = SqlCmd & "','" & EscapeSql(targetRec.M01_PostCode)              '郵便番号
        SqlCmd = SqlCmd & "','" & EscapeSql(targetRec.M01_Industries)            '業種
        SqlCmd = SqlCmd & "','" & EscapeSql(targetRec.M01_Status)                '状態        (2015.10.12)
        SqlCmd = SqlCmd & "','" & EscapeSql(targetRec.M01_Remarks)               '備考
        SqlCmd = SqlCmd & "','" & EscapeSql(targetRec.M01_Other)                 'その他      (2023.04.12) 追加
        For TargetIndex As Integer = 0 To Yobi_su    '30
            SqlCmd = SqlCmd & "','" & EscapeSql(targetRec.M01_Yobi(TargetIndex))     '予備
        Next
        SqlCmd = SqlCmd & "','" & EscapeSql(targetRec.M01_AddDate)               'adddate
        SqlCmd = SqlCmd & "','" & EscapeSql(targetRec.M01_AddId)                 'addId
        SqlCmd = SqlCmd & "','" & EscapeSql(targetRec.M01_AddTerminal)           'addterminal
        SqlCmd = SqlCmd & "','" & EscapeSql(targetRec.M01_UpdateDate)            'updatedate
        SqlCmd = SqlCmd & "','" & EscapeSql(targetRec.M01_UpdateId)              'updateid
        SqlCmd = SqlCmd & "','" & EscapeSql(targetRec.M01_UpdateTerminal)        'updateterminal
        SqlCmd = SqlCmd & "')"
        Try
            ' The INSERT is executed through RecSetPhone.Open. Finally disconnects whether or not
            ' it succeeds, and any error reaches the caller.
            RecSetPhone.Open(SqlCmd, Cnn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
        Finally
            'データベースの破棄
            ClassDb.DB_Disconnect(Cnn)
        End Try

        ClassDb = Nothing

    End Sub
    '-------------------------------------------------------------------------------
    'フィールド名を設定（PhoneGetRows() で使用）
    Private Sub PhoneFieldSet()

        ' Sizes the array for 88 names (indexes 0 To 87). Each position is the RowsArray column
        ' index that PhoneGetRows reads, so moving a name here requires the same change there.
        ReDim FieldNames(87)

        FieldNames(0) = "recordkey"
        FieldNames(1) = "delflg"
        FieldNames(2) = "serialno"
        FieldNames(3) = "jcode"
        FieldNames(4) = "officeName"
        FieldNames(5) = "address"
        FieldNames(6) = "daihyouName"
        FieldNames(7) = "daihyouTel"
        FieldNames(8) = "depart"
        FieldNames(9) = "occupation"
        FieldNames(10) = "post"
        FieldNames(11) = "tantouName"
        FieldNames(12) = "tantouKana"
        FieldNames(13) = "mailAddress"

        ' From here, contacts 2 to 10 alternate with their mail columns, giving the 12+2k and
        ' 13+2k layout that PhoneGetRows relies on.
        FieldNames(14) = "tantou2"
        FieldNames(15) = "mail2"

        FieldNames(16) = "tantou3"
        FieldNames(17) = "mail3"

        FieldNames(18) = "tantou4"
        FieldNames(19) = "mail4"

        FieldNames(20) = "tantou5"
        FieldNames(21) = "mail5"

        FieldNames(22) = "tantou6"
        FieldNames(23) = "mail6"

        FieldNames(24) = "tantou7"
        FieldNames(25) = "mail7"

        FieldNames(26) = "tantou8"
        FieldNames(27) = "mail8"

        FieldNames(28) = "tantou9"
        FieldNames(29) = "mail9"

        FieldNames(30) = "tantou10"
        FieldNames(31) = "mail10"

        FieldNames(32) = "attachment1"
        FieldNames(33) = "attachment2"
        FieldNames(34) = "bill1"
        FieldNames(35) = "bill2"
        FieldNames(36) = "bill3"
        FieldNames(37) = "bill4"
        FieldNames(38) = "deliverySlip1"
        FieldNames(39) = "deliverySlip2"
        FieldNames(40) = "deliverySlip3"
        FieldNames(41) = "deliverySlip4"
        FieldNames(42) = "postalCode"       '郵便番号
        FieldNames(43) = "telNumber"        '電話・代表
        FieldNames(44) = "faxNumber"        'FAX
        FieldNames(45) = "occupationCode"
        FieldNames(46) = "postCode"
        FieldNames(47) = "industries"
        FieldNames(48) = "status"
        FieldNames(49) = "remarks"
        FieldNames(50) = "other"

        ' Fills yobi0 to yobi30 at indexes 51 to 81, leaving 82 free for the audit names. If
        ' Yobi_su changes, the fixed indexes 82 to 87 must move here, in PhoneGetRows, and in the
        ' size of FieldNames.
        For XCount As Integer = 0 To Yobi_su
            FieldNames(51 + XCount) = "yobi" & XCount
        Next

        FieldNames(82) = "adddate"                    '追加日付
        FieldNames(83) = "addid"                      '追加ＩＤ
        FieldNames(84) = "addterminal"                '追加端末
        FieldNames(85) = "updatedate"                 '更新日付
        FieldNames(86) = "updateid"                   '更新ＩＤ
        FieldNames(87) = "updateterminal"             '更新端末

    End Sub

    ''' <summary>
    ''' Reads one record field by its column name, ignoring case, and returns it trimmed. Older
    ''' names (building, floor, extnumber, kananame, phonebook, tantou1, mail1, smartphone,
    ''' outsidephone) map to current fields, and an unknown name returns "".
    ''' </summary>
    Public Function GetFieldData(fieldName As String, ByRef recData As Type_Phone) As String
        Dim returnStr As String = ""
        'Yobi* {0, 1, ...}と 添え字{0, 1, ...}　はネットワークで将来仕様変更される可能性
        Dim yobiIdx As Integer = 0
        ' "Yobi12" gives index 12, and the name becomes "yobi". An out-of-range name such as
        ' "yobi31" (slots run 0 to 30) keeps its text, matches no case, and returns "". A plain
        ' "yobi" has an empty suffix that is not numeric, so it reaches Case "yobi" with index 0.
        If fieldName.ToLower.StartsWith("yobi") Then
            Dim yobiStr As String = fieldName.Substring(4)
            If IsNumeric(yobiStr) AndAlso
                CInt(yobiStr) >= 0 AndAlso CInt(yobiStr) < recData.M01_Yobi.Length Then
                yobiIdx = CInt(yobiStr)
                fieldName = "yobi"
            End If
        End If
        ' Every branch calls Trim, so the record's strings must not be Nothing, as holds after
        ' PhoneGetRows or PhoneClear. Trimming also turns Type_Null's single space into "".
        Select Case fieldName.ToLower
            Case "recordkey" : returnStr = recData.M01_RecordKey.Trim
            Case "delflg" : returnStr = recData.M01_DelFlg.Trim
            Case "serialno" : returnStr = recData.M01_SerialNo.Trim
            Case "jcode" : returnStr = recData.M01_JCode.Trim

            Case "officename" : returnStr = recData.M01_OfficeName.Trim
            Case "building" : returnStr = recData.M01_OfficeName.Trim    '廃止
            Case "address" : returnStr = recData.M01_Address.Trim
            Case "floor" : returnStr = recData.M01_Address.Trim      '廃止

            Case "daihyouname" : returnStr = recData.M01_DaihyouName.Trim
            Case "daihyoutel" : returnStr = recData.M01_DaihyouTel.Trim
            Case "extnumber" : returnStr = recData.M01_DaihyouTel.Trim  '廃止

            Case "depart" : returnStr = recData.M01_Depart.Trim
            Case "occupation" : returnStr = recData.M01_Occupation.Trim
            Case "post" : returnStr = recData.M01_Post.Trim

            Case "tantoukana" : returnStr = recData.M01_TantouKana.Trim
            Case "kananame" : returnStr = recData.M01_TantouKana.Trim   '廃止
            ' phonebook, tantouname and tantou1 all read the first contact slot, Tantou(0).
            Case "phonebook" : returnStr = recData.M01_Tantou(0).Trim
            Case "tantouname" : returnStr = recData.M01_Tantou(0).Trim
            Case "tantou1" : returnStr = recData.M01_Tantou(0).Trim     '廃止
            Case "tantou2" : returnStr = recData.M01_Tantou(1).Trim
            Case "tantou3" : returnStr = recData.M01_Tantou(2).Trim
            Case "tantou4" : returnStr = recData.M01_Tantou(3).Trim
            Case "tantou5" : returnStr = recData.M01_Tantou(4).Trim
            Case "tantou6" : returnStr = recData.M01_Tantou(5).Trim
            Case "tantou7" : returnStr = recData.M01_Tantou(6).Trim
            Case "tantou8" : returnStr = recData.M01_Tantou(7).Trim
            Case "tantou9" : returnStr = recData.M01_Tantou(8).Trim
            Case "tantou10" : returnStr = recData.M01_Tantou(9).Trim

            Case "mailaddress" : returnStr = recData.M01_Mail(0).Trim
            Case "mail1" : returnStr = recData.M01_Mail(0).Trim    '廃止
            Case "mail2" : returnStr = recData.M01_Mail(1).Trim
            Case "mail3" : returnStr = recData.M01_Mail(2).Trim
            Case "mail4" : returnStr = recData.M01_Mail(3).Trim
            Case "mail5" : returnStr = recData.M01_Mail(4).Trim
            Case "mail6" : returnStr = recData.M01_Mail(5).Trim
            Case "mail7" : returnStr = recData.M01_Mail(6).Trim
            Case "mail8" : returnStr = recData.M01_Mail(7).Trim
            Case "mail9" : returnStr = recData.M01_Mail(8).Trim
            Case "mail10" : returnStr = recData.M01_Mail(9).Trim

            Case "attachment1" : returnStr = recData.M01_Attachment(0).Trim
            Case "attachment2" : returnStr = recData.M01_Attachment(1).Trim

            Case "bill1" : returnStr = recData.M01_Bill(0).Trim
            Case "bill2" : returnStr = recData.M01_Bill(1).Trim
            Case "bill3" : returnStr = recData.M01_Bill(2).Trim
            Case "bill4" : returnStr = recData.M01_Bill(3).Trim

            Case "deliveryslip1" : returnStr = recData.M01_DeliverySlip(0).Trim
            Case "deliveryslip2" : returnStr = recData.M01_DeliverySlip(1).Trim
            Case "deliveryslip3" : returnStr = recData.M01_DeliverySlip(2).Trim
            Case "deliveryslip4" : returnStr = recData.M01_DeliverySlip(3).Trim

            Case "postalcode" : returnStr = recData.M01_PostalCode.Trim ' ----> 追加(2023.04.05)
            Case "telnumber" : returnStr = recData.M01_TelNumber.Trim 'telnumber 

            Case "smartphone" : returnStr = recData.M01_TelNumber.Trim  '（廃止）htmlテンプレート用
            Case "faxnumber" : returnStr = recData.M01_FaxNumber.Trim     'faxnumber 

            Case "outsidephone" : returnStr = recData.M01_FaxNumber.Trim '廃止
            Case "occupationcode" : returnStr = recData.M01_OccupationCode.Trim
            Case "postcode" : returnStr = recData.M01_PostCode.Trim

            Case "industries" : returnStr = recData.M01_Industries.Trim  '業種       2022.10.31

            Case "status" : returnStr = recData.M01_Status.Trim '状態追加　(2015.10.12)
            Case "remarks" : returnStr = recData.M01_Remarks.Trim
            Case "other" : returnStr = recData.M01_Other.Trim

            Case "yobi" : returnStr = recData.M01_Yobi(yobiIdx).Trim
            Case "adddate" : returnStr = recData.M01_AddDate.Trim
            Case "addid" : returnStr = recData.M01_AddId.Trim
            Case "addterminal" : returnStr = recData.M01_AddTerminal.Trim
            Case "updatedate" : returnStr = recData.M01_UpdateDate.Trim
            Case "updateid" : returnStr = recData.M01_UpdateId.Trim
            Case "updateterminal" : returnStr = recData.M01_UpdateTerminal.Trim

        End Select
        Return returnStr
    End Function

    ''' <summary>
    ''' The write counterpart of GetFieldData, with the same case-insensitive names, aliases and
    ''' yobi parsing. Values are stored untrimmed. It returns False only for an unknown name,
    ''' including an out-of-range yobiN, and in that case leaves the record unchanged.
    ''' </summary>
    Public Function SetFieldData(fieldName As String, ByRef recData As Type_Phone, fieldData As String) As Boolean
        Dim success As Boolean = True
        'Yobi* {0, 1, ...}と 添え字{0, 1, ...}　はネットワークで将来仕様変更される可能性
        Dim yobiIdx As Integer = 0
        If fieldName.ToLower.StartsWith("yobi") Then
            Dim yobiStr As String = fieldName.Substring(4)
            If IsNumeric(yobiStr) AndAlso
                CInt(yobiStr) >= 0 AndAlso CInt(yobiStr) < recData.M01_Yobi.Length Then
                yobiIdx = CInt(yobiStr)
                fieldName = "yobi"
            End If
        End If
        Select Case fieldName.ToLower
            Case "recordkey" : recData.M01_RecordKey = fieldData
            Case "delflg" : recData.M01_DelFlg = fieldData
            ' A non-numeric serial is stored as "0": "12" is kept, but "1a" becomes "0", unlike
            ' Val elsewhere, which would give 1.
            Case "serialno" : recData.M01_SerialNo = If(IsNumeric(fieldData), fieldData, "0")
            Case "jcode" : recData.M01_JCode = fieldData

            Case "officename" : recData.M01_OfficeName = fieldData
            Case "building" : recData.M01_OfficeName = fieldData   '廃止
            Case "address" : recData.M01_Address = fieldData
            Case "floor" : recData.M01_Address = fieldData     '廃止

            Case "daihyouname" : recData.M01_DaihyouName = fieldData
            Case "daihyoutel" : recData.M01_DaihyouTel = fieldData
            Case "extnumber" : recData.M01_DaihyouTel = fieldData '廃止

            Case "depart" : recData.M01_Depart = fieldData
            Case "occupation" : recData.M01_Occupation = fieldData
            Case "post" : recData.M01_Post = fieldData

            Case "tantoukana" : recData.M01_TantouKana = fieldData
            Case "kananame" : recData.M01_TantouKana = fieldData   '廃止
            ' These three names write Tantou(0), the slot that PhoneUpdate and PhoneInsert save as
            ' tantouName.
            Case "phonebook" : recData.M01_Tantou(0) = fieldData
            Case "tantouname" : recData.M01_Tantou(0) = fieldData
            Case "tantou1" : recData.M01_Tantou(0) = fieldData     '廃止
            Case "tantou2" : recData.M01_Tantou(1) = fieldData
            Case "tantou3" : recData.M01_Tantou(2) = fieldData
            Case "tantou4" : recData.M01_Tantou(3) = fieldData
            Case "tantou5" : recData.M01_Tantou(4) = fieldData
            Case "tantou6" : recData.M01_Tantou(5) = fieldData
            Case "tantou7" : recData.M01_Tantou(6) = fieldData
            Case "tantou8" : recData.M01_Tantou(7) = fieldData
            Case "tantou9" : recData.M01_Tantou(8) = fieldData
            Case "tantou10" : recData.M01_Tantou(9) = fieldData

            Case "mailaddress" : recData.M01_Mail(0) = fieldData
            Case "mail1" : recData.M01_Mail(0) = fieldData   '廃止
            Case "mail2" : recData.M01_Mail(1) = fieldData
            Case "mail3" : recData.M01_Mail(2) = fieldData
            Case "mail4" : recData.M01_Mail(3) = fieldData
            Case "mail5" : recData.M01_Mail(4) = fieldData
            Case "mail6" : recData.M01_Mail(5) = fieldData
            Case "mail7" : recData.M01_Mail(6) = fieldData
            Case "mail8" : recData.M01_Mail(7) = fieldData
            Case "mail9" : recData.M01_Mail(8) = fieldData
            Case "mail10" : recData.M01_Mail(9) = fieldData

            Case "attachment1" : recData.M01_Attachment(0) = fieldData
            Case "attachment2" : recData.M01_Attachment(1) = fieldData

            Case "bill1" : recData.M01_Bill(0) = fieldData
            Case "bill2" : recData.M01_Bill(1) = fieldData
            Case "bill3" : recData.M01_Bill(2) = fieldData
            Case "bill4" : recData.M01_Bill(3) = fieldData

            Case "deliveryslip1" : recData.M01_DeliverySlip(0) = fieldData
            Case "deliveryslip2" : recData.M01_DeliverySlip(1) = fieldData
            Case "deliveryslip3" : recData.M01_DeliverySlip(2) = fieldData
            Case "deliveryslip4" : recData.M01_DeliverySlip(3) = fieldData

            Case "postalcode" : recData.M01_PostalCode = fieldData     ' ----> 追加(2023.04.05)
            Case "telnumber" : recData.M01_TelNumber = fieldData        'telnumber 

            Case "smartphone" : recData.M01_TelNumber = fieldData   '（廃止）htmlテンプレート用
            Case "faxnumber" : recData.M01_FaxNumber = fieldData   'faxnumber 

            Case "outsidephone" : recData.M01_FaxNumber = fieldData
            Case "occupationcode" : recData.M01_OccupationCode = fieldData
            Case "postcode" : recData.M01_PostCode = fieldData
            Case "industries" : recData.M01_Industries = fieldData '業種
            Case "status" : recData.M01_Status = fieldData '状態  (2015.10.12)
            Case "remarks" : recData.M01_Remarks = fieldData
            Case "other" : recData.M01_Other = fieldData

            Case "yobi" : recData.M01_Yobi(yobiIdx) = fieldData
            Case "adddate" : recData.M01_AddDate = fieldData
            Case "addid" : recData.M01_AddId = fieldData
            Case "addterminal" : recData.M01_AddTerminal = fieldData
            Case "updatedate" : recData.M01_UpdateDate = fieldData
            Case "updateid" : recData.M01_UpdateId = fieldData
            Case "updateterminal" : recData.M01_UpdateTerminal = fieldData
            Case Else : success = False
        End Select
        Return success
    End Function

    ''' <summary>
    ''' Returns a copy of the structure at index i, but its arrays are the same objects as those in
    ''' Back_Phone, so changing a contact in the result also changes the cached row; PhoneCopy gives
    ''' an independent record. The index must be between 0 and GetRecordCount - 1.
    ''' </summary>
    Public Function Get_Back_Phone(i As Int16) As Type_Phone
        Return Back_Phone(i)

    End Function
    Public Function GetRecordCount() As Integer
        ' Reflects only the most recent PhoneGetRows call, and is 0 after an empty result or a
        ' GetRows or row-conversion failure.
        Return Phone_Count
    End Function
    Private Function Type_Null(item As Object) As Object
        ' Replaces a database null with a single space so the text fields always receive a string.
        If IsDBNull(item) Then
            Return (" ")
        Else
            Return (item)
        End If
    End Function

    Private Function Type_Null_Su(item As Object) As Object
        ' Used only for serialno, turning a database null into 0 so the serial reads as a number.
        If IsDBNull(item) Then
            Return (0)
        Else
            Return (item)
        End If
    End Function

    ' SQL文字列リテラル用に単一引用符をエスケープする
    Private Function EscapeSql(value As String) As String
        ' Doubles single quotes so the value fits inside a quoted SQL literal, and returns Nothing
        ' unchanged, which concatenates as empty text. The LIKE wildcards % and _ inside a search
        ' term keep their pattern meaning.
        If value Is Nothing Then
            Return value
        End If
        Return value.Replace("'", "''")
    End Function

    ' オブジェクトのDBテーブルの項目有無チェック関数
    Public Function ExistField(fieldName As String) As Boolean
        ' Reports whether M01_Mail has a column whose Name equals the given text, by inspecting
        ' the fields of a SELECT *. Any connection or query error returns False, so False does not
        ' tell a missing column apart from a failed query. Finally disconnects in every case.
        ExistField = False
        Dim ClassDb As New ClassDB
        Try
            ClassDb.DB_Connect(Cnn, HiKg, HiKan)

            ' The whole table is selected only to read its column list from rs.Fields.
            Dim rs As ADODB.Recordset = Cnn.Execute("SELECT * FROM M01_Mail ")
            For Each field As Object In rs.Fields
                If field.Name = fieldName Then
                    ExistField = True
                    Exit For
                End If
            Next
        Catch ex As Exception
            ExistField = False
        Finally
            ClassDb.DB_Disconnect(Cnn)
        End Try
    End Function
End Class
