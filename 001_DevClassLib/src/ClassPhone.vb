Imports System.Windows.Forms

''' <summary>
''' Each instance reads the M01_Phone table into an array of Type_Phone records, and writes single
''' records back by update or insert. The search criteria come from public Key* fields that the
''' caller sets before calling PhoneGetRows. Results are left in Back_Phone, with the row count held
''' privately and read through GetRecordCount or GetPhone_UBound.
''' </summary>
Public Class ClassPhone
#Region "定数定義"
    '予備フィールド数定数
    Public Const Yobi_su As Integer = 49
#End Region

#Region "構造体定義"
    ''' <summary>
    ''' One row of M01_Phone. The table fields are declared in the same order as the column names in
    ''' PhoneFieldSet (indices 0 to 92), which is the order PhoneGetRows uses to fill them. The
    ''' fields after M01_UpdateTerminal belong only to the program and are never read from or
    ''' written to the table by this class.
    ''' </summary>
    Public Structure Type_Phone
        ''' <summary>
        ''' Text key of the row. Modes 2 and 4 of PhoneGetRows, PhoneUpdate_Open and the recordkey
        ''' IN list of mode 16 all select rows by this value.
        ''' </summary>
        Dim M01_RecordKey As String
        Dim M01_DelFlg As String             '削除フラグ (0:未 / その他:済)
        ''' <summary>
        ''' Held as a string but used as a number. A DBNull is read back as 0 through Type_Null_Su,
        ''' and PhoneUpdate and PhoneInsert pass it through Val, so "12a" is stored as 12 and "" is
        ''' stored as 0.
        ''' </summary>
        Dim M01_SerialNo As String           'シリアルNo.
        Dim M01_JCode As String
        Dim M01_Building As String
        Dim M01_Floor As String              '階
        Dim M01_Depart As String             '部署
        Dim M01_Occupation As String         '職種
        Dim M01_Post As String               '役職
        Dim M01_PhoneBook As String          '電話帳名
        Dim M01_KanaName As String           'フリガナ
        Dim M01_Syurui As String             '種類（スマホとか内線とか）
        Dim M01_ExtNumber As String          '内線番号
        Dim M01_SmartPhone As String         'スマートフォン
        Dim M01_OutsidePhone As String       '外線(フリーフォン)
        Dim M01_PhsInPhone As String         'PHS内線
        Dim M01_PhsOutPhone As String        'PHS外線
        Dim M01_CompanyInPhone As String     '社内携帯内線
        Dim M01_CompanyOutPhone As String    '社内携帯外線
        Dim M01_IpInPhone As String          'IP内線
        Dim M01_IpOutPhone As String         'IP外線
        Dim M01_AnalogInPhone As String      'アナログ内線
        Dim M01_AnalogOutPhone As String     'アナログ外線
        Dim M01_MobileInPhone As String      '携帯内線
        Dim M01_MobileOutPhone As String     '携帯外線
        Dim M01_OccupationCode As String     '職種コード
        Dim M01_PostCode As String           '役職コード
        Dim M01_Status As String             'ステータス
        Dim M01_OutsidePurpose As String     '外線目的
        Dim M01_AreaLimit As String          'エリア制限
        Dim M01_Reason As String             '理由
        Dim M01_Memo As String               'メモ(oldroomname→memoにテーブル変更済み)
        Dim M01_RoomNo As String             '部屋番号
        Dim M01_RoomName As String           '部屋名
        Dim M01_AssetNo As String            '資産番号
        Dim M01_Remarks As String            '備考
        Dim M01_Other As String              'その他

        ''' <summary>
        ''' Must hold Yobi_su + 1 = 50 elements, for columns yobi0 to yobi49, before any method here
        ''' touches it. New, PhoneClear, PhoneCopy and PhoneGetRows each size it with ReDim. Element
        ''' k comes from GetRows index 37 + k.
        ''' </summary>
        Dim M01_Yobi() As String
        ''' <summary>
        ''' The six audit fields sit right after the yobi block. They are read from GetRows indices
        ''' 87 to 92 and are written as plain strings by PhoneUpdate and PhoneInsert.
        ''' </summary>
        Dim M01_AddDate As String            '登録日
        Dim M01_AddId As String              '登録者
        Dim M01_AddTerminal As String        '登録端末
        Dim M01_UpdateDate As String         '更新日
        Dim M01_UpdateId As String           '更新者
        Dim M01_UpdateTerminal As String     '更新端末

        'オリジナルフィールド（テーブルには含まれない）
        Dim MultiFlg As String      '選択チェックフラグ ("0":チェック無し / "1":チェックあり)
        Dim OriginalIndex As String 'Type_History配列上のインデックス情報（直接テーブルとリンクしていないので使用に注意！）
        Dim MultiIndex As Integer   '展開時の電話種別インデックス
        Dim MultiCnt As Integer     '展開時の電話種別カウント
        Dim UpdateFlg As String     '更新フラグ ("1":変更 / それ以外:不変)
        Public OptData As String    'オプションデータ(ClassPhoneでは未使用)
    End Structure
#End Region


    '変数定義
    Private SqlCmd As String
    ''' <summary>
    ''' Shared by PhoneGetRows and PhoneInsert. Each call opens it and then closes it, or lets it
    ''' finish as a command with no rows, so it is not open between calls when those paths run to
    ''' completion.
    ''' </summary>
    Private RecSetPhone As New ADODB.Recordset
    ''' <summary>
    ''' Each method that needs the connection opens it through ClassDB.DB_Connect and releases it
    ''' through DB_Disconnect. The one exception is a successful PhoneUpdate_Open: it leaves the
    ''' connection open so that PhoneUpdate can write through the recordset, and PhoneUpdate then
    ''' disconnects.
    ''' </summary>
    Private Cnn As ADODB.Connection
    ''' <summary>
    ''' Passed together with Cnn to every DB_Connect call in the class.
    ''' </summary>
    Private HiKg As String
    Private HiKan As String
    ''' <summary>
    ''' GetRows fills this array as [field, row]. The first index follows the FieldNames order and
    ''' the second index counts rows from 0.
    ''' </summary>
    Private RowsArray(,) As Object   'GetRowsで取得する二次元配列
    ''' <summary>
    ''' Filled once by PhoneFieldSet in the constructor. Passing it to GetRows fixes which column
    ''' lands at each first index, whatever column order the SELECT returns.
    ''' </summary>
    Private FieldNames() As Object   'GetRowsに渡すフィールド名の配列

    '戻り値
    Public Back_Phone() As Type_Phone
    '電話帳レコード型
    Public KeyD_Phone As Type_Phone

    'キー
    Public KeyIN_Phone As String
    ''' <summary>
    ''' Term list used by many read modes. In most of those modes, when the list is Nothing or
    ''' empty, the matching single field of KeyD_Phone is used instead. Modes 23 and 231 depend on
    ''' it directly.
    ''' </summary>
    Public KeyTbl_Phone() As String
    ''' <summary>
    ''' Second term list, read only by modes 211, 25, 26 and 27. All its terms go inside one AND(
    ''' ... ) group and are joined with OR.
    ''' </summary>
    Public KeyTbl2_Phone() As String
    ''' <summary>
    ''' Token list for mode 171. The tokens "##(", "##)", "##AND" and "##OR" are written into the
    ''' SQL as those operators. Every other token becomes a search group.
    ''' </summary>
    Public KeyCmd_Phone() As String

    'OR検索AND検索区別
    Public KeyAndOr As String
    '単語完全一致判定フラグ
    Public KeyIsExactMatching As Boolean
    '「,」区切り文字列による任意データサーチ時のステータスマスク指定
    Public KeyMaskStatus As String
    '任意データ複数条件データサーチ文字列格納配列
    Public KeyWhere() As String
    '１パラ指定の時にタイプフィールドもサーチに含めるか否かのフラグ
    Public KeyWithPhoneType As Boolean
    '１パラ指定の時に職種フィールドもサーチに含めるか否かのフラグ
    Public KeyWithOccupation As Boolean
    'OrderBy指定文字列
    Public KeyOrderBy As String

    '検索関連データ
    Public RequestSql As String 'リクエストSQL文(外部から完全なSQL文を指定)
    ''' <summary>
    ''' Copy of the statement that was last sent to the database, including mode 0. It is not
    ''' updated when the mode is unsupported.
    ''' </summary>
    Public BuiltSql As String   '実行されたSQL文

    '内部戻りデータ
    Private Phone_Count As Integer

    ''' <summary>
    ''' The constructor prepares what PhoneGetRows relies on. The other string fields of KeyD_Phone
    ''' are still Nothing here, so callers should run PhoneClear(KeyD_Phone) before any read mode
    ''' that calls Trim on one of them.
    ''' </summary>
    Public Sub New()

        ' FieldNames must exist before the first GetRows call, because it decides the field order
        ' of RowsArray.
        PhoneFieldSet()

        ' An upper bound of 49 gives 50 elements, which matches the yobi0 to yobi49 columns.
        KeyD_Phone.M01_Yobi = New String(Yobi_su) {}

        ' PhoneGetRows calls ToUpper on KeyAndOr and compares KeyMaskStatus and KeyOrderBy against
        ' "", so these fields start as empty strings rather than Nothing. An empty KeyAndOr means
        ' terms are joined with OR.
        KeyIN_Phone = ""
        KeyAndOr = ""
        KeyMaskStatus = ""
        KeyWithPhoneType = False
        KeyWithOccupation = False
        KeyOrderBy = ""
    End Sub

    'SQL文字列リテラル用のエスケープ
    Private Function SqlEscape(ByVal value As String) As String
        ' Nothing becomes "", so a missing value turns into an empty literal ('') instead of
        ' causing an exception during concatenation.
        If value Is Nothing Then Return ""
        ' Doubles every single quote so the value stays inside its '...' literal. For example, a'b
        ' becomes a''b.
        Return value.Replace("'", "''")
    End Function

    'データ取得(インスタンス変数 KeyD へのコピー後に 100行読込 を呼ぷと、KeyDをキーに取得。)
    Function PhoneGetRows(mode As Integer) As String
        Dim WORK As String
        Dim DB As New ClassDB

        DB.DB_Connect(Cnn, HiKg, HiKan)
        ' Starts pessimistic. Only a successfully copied row changes it to "OK".
        WORK = "NG"
        ' Drops the previous results, so Back_Phone is Nothing whenever the new query returns no
        ' rows or fails early.
        Erase Back_Phone

        SqlCmd = "SELECT * FROM M01_Phone"

        Dim i, k As Integer
        ' Any capitalisation of "and" gives AND, and any other value gives OR. Only modes 17, 231
        ' and 242 use it, to join their per-term groups.
        Dim AndOrFlg As String = If(KeyAndOr.ToUpper = "AND", "AND", "OR")
        Dim StatusSQL As String = ""

        ' KeyMaskStatus is a list of status values separated by "|". It is turned into a quoted IN
        ' list.
        If KeyMaskStatus <> "" Then
            ' Escaping runs before the pipes are replaced, so quotes inside a value are doubled
            ' but the added quotes are not. For example, "1|3" becomes '1','3', giving status
            ' IN('1','3').
            StatusSQL = "'" & SqlEscape(KeyMaskStatus).Replace("|", "','") & "'"
        End If

        ' Every mode except 0 and 4 keeps only rows with delflg = '0'. Every mode from 10 upward
        ' also adds the status filter when KeyMaskStatus is set. Where an ORDER BY takes
        ' KeyOrderBy, the mode's own sort order is used only when KeyOrderBy is empty.
        Select Case mode
            Case 0             'RequestSqlからデータ取得
                ' Replaces the SELECT * prefix completely with the caller's statement. The result
                ' must still contain every column named in FieldNames, or GetRows fails and the
                ' error path below runs.
                SqlCmd = RequestSql

            Case 1             '内線番号ブレイクによる読込み
                ' A non-numeric serial number is reduced with Val before it goes into the SQL
                ' unquoted. For example, "12a" becomes "12" and "" becomes "0". KeyD_Phone itself
                ' is changed by this step.
                If IsNumeric(KeyD_Phone.M01_SerialNo) = False Then
                    KeyD_Phone.M01_SerialNo = Val(KeyD_Phone.M01_SerialNo)
                End If
                SqlCmd += " WHERE delflg = '0'"
                SqlCmd += " AND   serialno = " & KeyD_Phone.M01_SerialNo
                SqlCmd += " ORDER BY floor, depart, kananame "

            Case 2             '行指定による読込み
                SqlCmd += " WHERE delflg = '0'"
                ' Reads a single row by key. There is no ORDER BY because at most one live row is
                ' expected.
                SqlCmd += " AND   recordkey = '" & SqlEscape(KeyD_Phone.M01_RecordKey) & "'"

            Case 3
                SqlCmd += " WHERE delflg = '0'"
                ' KeyWhere(0) is added as it stands, so it must be a complete SQL condition such
                ' as depart = 'x'. Only element 0 is read.
                SqlCmd += " AND   " & KeyWhere(0)

            Case 4          'Endレコード取得
                ' This is the only mode besides 0 without the delflg filter, so it also returns a
                ' row whose delflg is not '0'.
                SqlCmd += " WHERE recordkey = '" & SqlEscape(KeyD_Phone.M01_RecordKey) & "'"

            Case 10        '全データ取得
                ' Reads all live rows, optionally limited by status, sorted by floor, department
                ' and kana name.
                SqlCmd += " WHERE delflg = '0'"
                If KeyMaskStatus <> "" Then
                    SqlCmd += " AND status IN(" & StatusSQL & ")"
                End If
                SqlCmd += " ORDER BY floor, depart, kananame "

            Case 101
                ' Modes 101 and 102 apply the same filter as mode 10 but sort by record key and by
                ' serial number.
                SqlCmd += " WHERE delflg = '0'"
                If KeyMaskStatus <> "" Then
                    SqlCmd += " AND status IN(" & StatusSQL & ")"
                End If
                SqlCmd += " ORDER BY recordkey "

            Case 102
                SqlCmd += " WHERE delflg = '0'"
                If KeyMaskStatus <> "" Then
                    SqlCmd += " AND status IN(" & StatusSQL & ")"
                End If
                SqlCmd += " ORDER BY serialno "

            Case 103
                ' Same filter as mode 10, with the sort order taken from KeyOrderBy when it is
                ' set.
                SqlCmd += " WHERE delflg = '0'"
                If KeyMaskStatus <> "" Then
                    SqlCmd += " AND status IN(" & StatusSQL & ")"
                End If
                SqlCmd += " ORDER BY " & If(KeyOrderBy <> "", KeyOrderBy, "kananame, floor, depart") & " "

            Case 104
                SqlCmd += " WHERE delflg = '0'"
                If KeyMaskStatus <> "" Then
                    SqlCmd += " AND status IN(" & StatusSQL & ")"
                End If
                ' Unlike mode 11, the department is neither trimmed nor required to be non-blank.
                ' A value of " " still adds LIKE '% %'.
                If KeyD_Phone.M01_Depart <> "" Then
                    SqlCmd += " AND depart LIKE '%" & SqlEscape(KeyD_Phone.M01_Depart) & "%'"
                End If
                SqlCmd += " ORDER BY " & If(KeyOrderBy <> "", KeyOrderBy, "serialno") & " "

            Case 11    '部署指定による読込み
                ' Partial match on department. A blank Depart adds no department condition, so
                ' every live row that passes the status filter is returned.
                SqlCmd += " WHERE delflg = '0'"
                If KeyMaskStatus <> "" Then
                    SqlCmd += " AND status IN(" & StatusSQL & ")"
                End If
                If KeyD_Phone.M01_Depart.Trim <> "" Then
                    SqlCmd += " AND   depart LIKE '%" & SqlEscape(KeyD_Phone.M01_Depart.Trim) & "%'"
                End If
                SqlCmd += " ORDER BY floor, depart, kananame "

            Case 111   '部署指定による読込み
                SqlCmd += " WHERE delflg = '0'"
                If KeyMaskStatus <> "" Then
                    SqlCmd += " AND status IN(" & StatusSQL & ")"
                End If

                ' Without terms this behaves like mode 11. With terms, each term gives a LIKE
                ' joined by OR. For example, {"A","B"} adds AND( depart LIKE '%A%' OR  depart LIKE
                ' '%B%').
                If KeyTbl_Phone Is Nothing OrElse KeyTbl_Phone.Length = 0 Then
                    If KeyD_Phone.M01_Depart.Trim <> "" Then
                        SqlCmd += " AND   depart LIKE '%" & SqlEscape(KeyD_Phone.M01_Depart.Trim) & "%'"
                    End If
                Else
                    SqlCmd += " AND("
                    For i = 0 To KeyTbl_Phone.Length - 1
                        If i > 0 Then
                            SqlCmd += " OR "
                        End If
                        SqlCmd += " depart LIKE '%" & SqlEscape(KeyTbl_Phone(i).Trim) & "%'"
                    Next i
                    SqlCmd += ")"
                End If

                SqlCmd += " ORDER BY floor, depart, kananame "

            Case 12    '電話帳名指定による読込み
                ' Same pattern as mode 11, applied to the phone book name.
                SqlCmd += " WHERE delflg = '0'"
                If KeyMaskStatus <> "" Then
                    SqlCmd += " AND status IN(" & StatusSQL & ")"
                End If
                If KeyD_Phone.M01_PhoneBook.Trim <> "" Then
                    SqlCmd += " AND   phonebook LIKE '%" & SqlEscape(KeyD_Phone.M01_PhoneBook.Trim) & "%'"
                End If
                SqlCmd += " ORDER BY floor, depart, kananame "

            Case 121
                ' Same pattern as mode 111, applied to the phone book name.
                SqlCmd += " WHERE delflg = '0'"
                If KeyMaskStatus <> "" Then
                    SqlCmd += " AND status IN(" & StatusSQL & ")"
                End If

                If KeyTbl_Phone Is Nothing OrElse KeyTbl_Phone.Length = 0 Then
                    If KeyD_Phone.M01_PhoneBook.Trim <> "" Then
                        SqlCmd += " AND   phonebook LIKE '%" & SqlEscape(KeyD_Phone.M01_PhoneBook.Trim) & "%'"
                    End If
                Else
                    SqlCmd += " AND("
                    For i = 0 To KeyTbl_Phone.Length - 1
                        If i > 0 Then
                            SqlCmd += " OR "
                        End If
                        SqlCmd += " phonebook LIKE '%" & SqlEscape(KeyTbl_Phone(i).Trim) & "%'"
                    Next i
                    SqlCmd += ")"
                End If

                SqlCmd += " ORDER BY floor, depart, kananame "

            Case 13    '役職指定による読込み
                ' Same pattern as mode 11, applied to the post.
                SqlCmd += " WHERE delflg = '0'"
                If KeyMaskStatus <> "" Then
                    SqlCmd += " AND status IN(" & StatusSQL & ")"
                End If
                If KeyD_Phone.M01_Post.Trim <> "" Then
                    SqlCmd += " AND   post LIKE '%" & SqlEscape(KeyD_Phone.M01_Post.Trim) & "%'"
                End If
                SqlCmd += " ORDER BY floor, depart, kananame "

            Case 131                         '役職指定による読込み
                ' Same pattern as mode 111, applied to the post.
                SqlCmd += " WHERE delflg = '0'"
                If KeyMaskStatus <> "" Then
                    SqlCmd += " AND status IN(" & StatusSQL & ")"
                End If

                If KeyTbl_Phone Is Nothing OrElse KeyTbl_Phone.Length = 0 Then
                    If KeyD_Phone.M01_Post.Trim <> "" Then
                        SqlCmd += " AND   post LIKE '%" & SqlEscape(KeyD_Phone.M01_Post.Trim) & "%'"
                    End If
                Else
                    SqlCmd += " AND("
                    For i = 0 To KeyTbl_Phone.Length - 1
                        If i > 0 Then
                            SqlCmd += " OR "
                        End If
                        SqlCmd += " post LIKE '%" & SqlEscape(KeyTbl_Phone(i).Trim) & "%'"
                    Next i
                    SqlCmd += ")"
                End If

                SqlCmd += " ORDER BY floor, depart, kananame "

            Case 14    '職種指定による読込み
                SqlCmd += " WHERE delflg = '0'"
                If KeyMaskStatus <> "" Then
                    SqlCmd += " AND status IN(" & StatusSQL & ")"
                End If
                ' The occupation condition is always added. A blank occupation gives LIKE '%%',
                ' which matches every row whose occupation is not NULL.
                SqlCmd += " AND   occupation LIKE '%" & SqlEscape(KeyD_Phone.M01_Occupation.Trim) & "%'"
                SqlCmd += " ORDER BY " & If(KeyOrderBy <> "", KeyOrderBy, "floor, depart, kananame") & " "

            Case 141
                ' Same filter as mode 14, with a fixed sort by record key (141) or by serial
                ' number (142).
                SqlCmd += " WHERE delflg = '0'"
                If KeyMaskStatus <> "" Then
                    SqlCmd += " AND status IN(" & StatusSQL & ")"
                End If
                SqlCmd += " AND   occupation LIKE '%" & SqlEscape(KeyD_Phone.M01_Occupation.Trim) & "%'"
                SqlCmd += " ORDER BY recordkey "

            Case 142
                SqlCmd += " WHERE delflg = '0'"
                If KeyMaskStatus <> "" Then
                    SqlCmd += " AND status IN(" & StatusSQL & ")"
                End If
                SqlCmd += " AND   occupation LIKE '%" & SqlEscape(KeyD_Phone.M01_Occupation.Trim) & "%'"
                SqlCmd += " ORDER BY serialno "

            Case 143
                SqlCmd += " WHERE delflg = '0'"
                If KeyMaskStatus <> "" Then
                    SqlCmd += " AND status IN(" & StatusSQL & ")"
                End If
                ' Combines the mode 104 department filter with the mode 14 occupation filter.
                If KeyD_Phone.M01_Depart <> "" Then
                    SqlCmd += " AND depart LIKE '%" & SqlEscape(KeyD_Phone.M01_Depart) & "%'"
                End If
                SqlCmd += " AND   occupation LIKE '%" & SqlEscape(KeyD_Phone.M01_Occupation.Trim) & "%'"
                SqlCmd += " ORDER BY " & If(KeyOrderBy <> "", KeyOrderBy, "serialno") & " "

            Case 15    'フリガナ先頭一致検索による読込み
                SqlCmd += " WHERE delflg = '0'"
                If KeyMaskStatus <> "" Then
                    SqlCmd += " AND status IN(" & StatusSQL & ")"
                End If
                ' Prefix match on kana name. For example, "ア" gives kananame LIKE 'ア%'.
                SqlCmd += " AND   kananame LIKE '" & SqlEscape(KeyD_Phone.M01_KanaName.Trim) & "%'"
                SqlCmd += " ORDER BY " & If(KeyOrderBy <> "", KeyOrderBy, "kananame, floor, depart") & " "

            Case 151    'フリガナ先頭「以外に一致」検索による読込み
                SqlCmd += " WHERE delflg = '0'"
                If KeyMaskStatus <> "" Then
                    SqlCmd += " AND status IN(" & StatusSQL & ")"
                End If
                ' The complement of mode 15. IS NULL is included because NOT LIKE on a NULL value
                ' is not true, so rows with no kana name would otherwise be missing from both
                ' modes.
                SqlCmd += " AND  (kananame IS NULL OR kananame NOT LIKE '" & SqlEscape(KeyD_Phone.M01_KanaName.Trim) & "%')"
                SqlCmd += " ORDER BY " & If(KeyOrderBy <> "", KeyOrderBy, "kananame, floor, depart") & " "

            Case 16    'IN句指定による読込み
                SqlCmd += " WHERE delflg = '0'"
                If KeyMaskStatus <> "" Then
                    SqlCmd += " AND status IN(" & StatusSQL & ")"
                End If
                ' KeyIN_Phone is inserted as it stands, so it must already be a quoted list
                ' separated by commas, such as 'K1','K2'. An empty value produces IN(), which the
                ' database is unlikely to accept.
                SqlCmd += " AND  recordkey IN(" & KeyIN_Phone & ")"

            Case 17    '任意データ複数条件指定による読込み
                ' Free-word search. Each term becomes one parenthesised group of ORs across
                ' several columns, and the groups are joined by AndOrFlg. With terms {"A","B"} and
                ' KeyAndOr = "AND", a row must match A in some column and also match B in some
                ' column.
                SqlCmd += " WHERE delflg = '0'"
                If KeyMaskStatus <> "" Then
                    SqlCmd += " AND status IN(" & StatusSQL & ")"
                End If

                ' With no terms, only the delflg and status filters apply, so every live row is
                ' returned.
                If Not (KeyTbl_Phone Is Nothing OrElse KeyTbl_Phone.Length = 0) Then
                    SqlCmd += " AND("
                    For i = 0 To KeyTbl_Phone.Length - 1
                        If i > 0 Then
                            SqlCmd += " " & AndOrFlg & " "
                        End If

                        ' Exact mode compares with = and leaves out yobi1. Partial mode uses LIKE
                        ' '%term%' and also searches yobi1.
                        If KeyIsExactMatching Then
                            SqlCmd += "(   depart = '" & SqlEscape(KeyTbl_Phone(i).Trim) & "'"
                            SqlCmd += " OR phonebook = '" & SqlEscape(KeyTbl_Phone(i).Trim) & "'"
                            SqlCmd += " OR post = '" & SqlEscape(KeyTbl_Phone(i).Trim) & "'"
                            SqlCmd += " OR kananame = '" & SqlEscape(KeyTbl_Phone(i).Trim) & "'"
                            SqlCmd += " OR floor = '" & SqlEscape(KeyTbl_Phone(i).Trim) & "'"

                        Else
                            SqlCmd += "(   depart LIKE '%" & SqlEscape(KeyTbl_Phone(i).Trim) & "%'"
                            SqlCmd += " OR phonebook LIKE '%" & SqlEscape(KeyTbl_Phone(i).Trim) & "%'"
                            SqlCmd += " OR post LIKE '%" & SqlEscape(KeyTbl_Phone(i).Trim) & "%'"
                            SqlCmd += " OR kananame LIKE '%" & SqlEscape(KeyTbl_Phone(i).Trim) & "%'"
                            SqlCmd += " OR floor LIKE '%" & SqlEscape(KeyTbl_Phone(i).Trim) & "%'"
                            SqlCmd += " OR yobi1 LIKE '%" & SqlEscape(KeyTbl_Phone(i).Trim) & "%'"
                        End If

                        ' Besides matching syurui itself, some keywords also match any row where
                        ' the corresponding pair of numbers is not blank. For example, "phs" also
                        ' matches a row with a non-blank phsinphone even if its syurui says
                        ' something else.
                        If KeyWithPhoneType Then
                            If KeyIsExactMatching Then
                                SqlCmd += " OR syurui = '" & SqlEscape(KeyTbl_Phone(i).Trim) & "'"
                            Else
                                SqlCmd += " OR syurui LIKE '%" & SqlEscape(KeyTbl_Phone(i).Trim) & "%'"
                            End If

                            ' The case labels are compared after Trim and ToLower, so English
                            ' keywords match in any case, such as "PHS" or "Ip". The Japanese
                            ' keywords must match exactly.
                            Select Case KeyTbl_Phone(i).Trim.ToLower
                                Case "phs"
                                    ' A column that is NULL never satisfies Trim(...) <> '', so
                                    ' only rows with a non-blank number are added.
                                    SqlCmd += " OR Trim(phsinphone) <> '' OR Trim(phsoutphone) <> ''"
                                Case "社給", "company"
                                    SqlCmd += " OR Trim(companyinphone) <> '' OR Trim(companyoutphone) <> ''"
                                Case "ip"
                                    SqlCmd += " OR Trim(ipinphone) <> '' OR Trim(ipoutphone) <> ''"
                                Case "アナログ", "analog"
                                    SqlCmd += " OR Trim(analoginphone) <> '' OR Trim(analogoutphone) <> ''"
                                Case "日病", "日病モバイル", "mobile"
                                    SqlCmd += " OR Trim(mobileinphone) <> '' OR Trim(mobileoutphone) <> ''"
                            End Select

                        End If

                        If KeyWithOccupation Then
                            If KeyIsExactMatching Then
                                SqlCmd += " OR occupation = '" & SqlEscape(KeyTbl_Phone(i).Trim) & "'"
                            Else
                                SqlCmd += " OR occupation LIKE '%" & SqlEscape(KeyTbl_Phone(i).Trim) & "%'"
                            End If
                        End If
                        ' Closes the group opened at the first column test, so each term's ORs
                        ' stay together before AndOrFlg joins the next group.
                        SqlCmd += ")"
                    Next i
                    SqlCmd += ")"
                End If
                ' When KeyOrderBy is empty, rows are sorted by department, occupation, post in
                ' descending order, then kana name.
                SqlCmd += " ORDER BY " & If(KeyOrderBy <> "", KeyOrderBy, "depart, occupation, post DESC, kananame") & " "

            Case 171
                ' Lets the caller write a boolean expression. Operator tokens are copied in and
                ' the loop moves on to the next token. Every other token becomes one search group,
                ' as in mode 17. No joiner is added automatically, so {"A","##AND","B"} gives AND(
                ' (…A…)  AND (…B…) ), while {"A","B"} puts two groups side by side with no
                ' operator between them.
                SqlCmd += " WHERE delflg = '0'"
                If KeyMaskStatus <> "" Then
                    SqlCmd += " AND status IN(" & StatusSQL & ")"
                End If

                If Not (KeyCmd_Phone Is Nothing OrElse KeyCmd_Phone.Length = 0) Then
                    SqlCmd += " AND("
                    For i = 0 To KeyCmd_Phone.Length - 1
                        Select Case KeyCmd_Phone(i)
                            Case "##("
                                SqlCmd += " ( "
                                Continue For
                            Case "##)"
                                SqlCmd += " ) "
                                Continue For
                            Case "##AND"
                                SqlCmd += " AND "
                                Continue For
                            Case "##OR"
                                SqlCmd += " OR "
                                Continue For
                        End Select

                        If KeyIsExactMatching Then
                            SqlCmd += "(   depart = '" & SqlEscape(KeyCmd_Phone(i).Trim) & "'"
                            SqlCmd += " OR phonebook = '" & SqlEscape(KeyCmd_Phone(i).Trim) & "'"
                            SqlCmd += " OR post = '" & SqlEscape(KeyCmd_Phone(i).Trim) & "'"
                            SqlCmd += " OR kananame = '" & SqlEscape(KeyCmd_Phone(i).Trim) & "'"
                            SqlCmd += " OR floor = '" & SqlEscape(KeyCmd_Phone(i).Trim) & "'"

                        Else
                            SqlCmd += "(   depart LIKE '%" & SqlEscape(KeyCmd_Phone(i).Trim) & "%'"
                            SqlCmd += " OR phonebook LIKE '%" & SqlEscape(KeyCmd_Phone(i).Trim) & "%'"
                            SqlCmd += " OR post LIKE '%" & SqlEscape(KeyCmd_Phone(i).Trim) & "%'"
                            SqlCmd += " OR kananame LIKE '%" & SqlEscape(KeyCmd_Phone(i).Trim) & "%'"
                            SqlCmd += " OR floor LIKE '%" & SqlEscape(KeyCmd_Phone(i).Trim) & "%'"
                            SqlCmd += " OR yobi1 LIKE '%" & SqlEscape(KeyCmd_Phone(i).Trim) & "%'"
                        End If

                        If KeyWithPhoneType Then
                            If KeyIsExactMatching Then
                                SqlCmd += " OR syurui = '" & SqlEscape(KeyCmd_Phone(i).Trim) & "'"
                            Else
                                SqlCmd += " OR syurui LIKE '%" & SqlEscape(KeyCmd_Phone(i).Trim) & "%'"
                            End If

                            ' Accepts a few more keywords than mode 17, namely "社給携帯" and "スマホ",
                            ' for the company and mobile number pairs.
                            Select Case KeyCmd_Phone(i).Trim.ToLower
                                Case "phs"
                                    SqlCmd += " OR Trim(phsinphone) <> '' OR Trim(phsoutphone) <> ''"
                                Case "社給", "company", "社給携帯"
                                    SqlCmd += " OR Trim(companyinphone) <> '' OR Trim(companyoutphone) <> ''"
                                Case "ip"
                                    SqlCmd += " OR Trim(ipinphone) <> '' OR Trim(ipoutphone) <> ''"
                                Case "アナログ", "analog"
                                    SqlCmd += " OR Trim(analoginphone) <> '' OR Trim(analogoutphone) <> ''"
                                Case "日病", "日病モバイル", "mobile", "スマホ"
                                    SqlCmd += " OR Trim(mobileinphone) <> '' OR Trim(mobileoutphone) <> ''"
                            End Select

                        End If

                        If KeyWithOccupation Then
                            If KeyIsExactMatching Then
                                SqlCmd += " OR occupation = '" & SqlEscape(KeyCmd_Phone(i).Trim) & "'"
                            Else
                                SqlCmd += " OR occupation LIKE '%" & SqlEscape(KeyCmd_Phone(i).Trim) & "%'"
                            End If
                        End If
                        SqlCmd += ")"
                    Next i
                    SqlCmd += ")"
                End If
                SqlCmd += " ORDER BY " & If(KeyOrderBy <> "", KeyOrderBy, "depart, occupation, post DESC, kananame") & " "

            Case 21
                SqlCmd += " WHERE delflg = '0'"
                If KeyMaskStatus <> "" Then
                    SqlCmd += " AND status IN(" & StatusSQL & ")"
                End If
                ' Exact floor match. The floor is not trimmed, unlike the floor conditions in
                ' modes 211, 25, 26 and 27.
                SqlCmd += " AND   floor = '" & SqlEscape(KeyD_Phone.M01_Floor) & "'"
                SqlCmd += " ORDER BY " & If(KeyOrderBy <> "", KeyOrderBy, "depart, occupation, post DESC, kananame") & " "

            Case 211
                ' Filters by building (partial), then floors (exact), then free terms. Each part
                ' is added only when its input is present.
                SqlCmd += " WHERE delflg = '0'"
                If KeyMaskStatus <> "" Then
                    SqlCmd += " AND status IN(" & StatusSQL & ")"
                End If

                ' The check uses the trimmed building, but the LIKE uses the untrimmed value, so
                ' surrounding spaces become part of the pattern.
                If KeyD_Phone.M01_Building.Trim <> "" Then
                    SqlCmd += " AND   building LIKE '%" & SqlEscape(KeyD_Phone.M01_Building) & "%'"
                End If

                If KeyTbl_Phone Is Nothing OrElse KeyTbl_Phone.Length = 0 Then
                    If KeyD_Phone.M01_Floor.Trim <> "" Then
                        SqlCmd += " AND   floor = '" & SqlEscape(KeyD_Phone.M01_Floor.Trim) & "'"
                    End If
                Else
                    SqlCmd += " AND("
                    For i = 0 To KeyTbl_Phone.Length - 1
                        If i > 0 Then
                            SqlCmd += " OR "
                        End If
                        SqlCmd += " floor = '" & SqlEscape(KeyTbl_Phone(i).Trim) & "'"
                    Next i
                    SqlCmd += ")"
                End If

                ' The column tests of all terms are joined with OR inside one AND( ... ) group.
                ' Because every operator in the group is OR, no inner parentheses are needed for
                ' each term.
                If Not (KeyTbl2_Phone Is Nothing OrElse KeyTbl2_Phone.Length = 0) Then
                    SqlCmd += " AND("
                    For i = 0 To KeyTbl2_Phone.Length - 1
                        If i > 0 Then
                            SqlCmd += " OR "
                        End If

                        If KeyIsExactMatching Then
                            SqlCmd += " depart = '" & SqlEscape(KeyTbl2_Phone(i).Trim) & "'"
                            SqlCmd += " OR phonebook = '" & SqlEscape(KeyTbl2_Phone(i).Trim) & "'"
                            SqlCmd += " OR post = '" & SqlEscape(KeyTbl2_Phone(i).Trim) & "'"
                            SqlCmd += " OR kananame = '" & SqlEscape(KeyTbl2_Phone(i).Trim) & "'"
                            SqlCmd += " OR yobi1 = '" & SqlEscape(KeyTbl2_Phone(i).Trim) & "'"

                        Else
                            SqlCmd += " depart LIKE '%" & SqlEscape(KeyTbl2_Phone(i).Trim) & "%'"
                            SqlCmd += " OR phonebook LIKE '%" & SqlEscape(KeyTbl2_Phone(i).Trim) & "%'"
                            SqlCmd += " OR post LIKE '%" & SqlEscape(KeyTbl2_Phone(i).Trim) & "%'"
                            SqlCmd += " OR kananame LIKE '%" & SqlEscape(KeyTbl2_Phone(i).Trim) & "%'"
                            SqlCmd += " OR yobi1 LIKE '%" & SqlEscape(KeyTbl2_Phone(i).Trim) & "%'"
                        End If
                    Next i
                    SqlCmd += ")"
                End If

                SqlCmd += " ORDER BY " & If(KeyOrderBy <> "", KeyOrderBy, "depart, occupation, post DESC, kananame") & " "

            Case 22
                SqlCmd += " WHERE delflg = '0'"
                If KeyMaskStatus <> "" Then
                    SqlCmd += " AND status IN(" & StatusSQL & ")"
                End If
                ' Exact department match with a fixed sort. KeyOrderBy is not used in this mode.
                SqlCmd += " AND   depart = '" & SqlEscape(KeyD_Phone.M01_Depart) & "'"
                SqlCmd += " ORDER BY depart, occupation, post DESC, kananame "

            Case 23
                ' Searches for a number. KeyTbl_Phone must hold at least one element, because
                ' element 0 is read without any check. The outside-line columns are also searched
                ' with element 1 only when the list has exactly two elements. Any further elements
                ' are ignored.
                SqlCmd += " WHERE delflg = '0'"
                If KeyMaskStatus <> "" Then
                    SqlCmd += " AND status IN(" & StatusSQL & ")"
                End If
                SqlCmd += " AND (outsidephone LIKE '%" & SqlEscape(KeyTbl_Phone(0)) & "%'"
                SqlCmd += " OR smartphone LIKE '%" & SqlEscape(KeyTbl_Phone(0)) & "%'"
                SqlCmd += " OR phsOutPhone LIKE '%" & SqlEscape(KeyTbl_Phone(0)) & "%'"
                SqlCmd += " OR companyOutPhone LIKE '%" & SqlEscape(KeyTbl_Phone(0)) & "%'"
                SqlCmd += " OR ipOutPhone LIKE '%" & SqlEscape(KeyTbl_Phone(0)) & "%'"
                SqlCmd += " OR analogOutPhone LIKE '%" & SqlEscape(KeyTbl_Phone(0)) & "%'"
                SqlCmd += " OR mobileOutPhone LIKE '%" & SqlEscape(KeyTbl_Phone(0)) & "%'"
                If KeyTbl_Phone.Length = 2 Then
                    SqlCmd += " OR outsidephone LIKE '%" & SqlEscape(KeyTbl_Phone(1)) & "%'"
                    SqlCmd += " OR smartphone LIKE '%" & SqlEscape(KeyTbl_Phone(1)) & "%'"
                    SqlCmd += " OR phsOutPhone LIKE '%" & SqlEscape(KeyTbl_Phone(1)) & "%'"
                    SqlCmd += " OR companyOutPhone LIKE '%" & SqlEscape(KeyTbl_Phone(1)) & "%'"
                    SqlCmd += " OR ipOutPhone LIKE '%" & SqlEscape(KeyTbl_Phone(1)) & "%'"
                    SqlCmd += " OR analogOutPhone LIKE '%" & SqlEscape(KeyTbl_Phone(1)) & "%'"
                    SqlCmd += " OR mobileOutPhone LIKE '%" & SqlEscape(KeyTbl_Phone(1)) & "%'"
                End If
                ' The extension columns and yobi32 are searched with element 0 only. Elsewhere in
                ' this class, yobi32 is the column that the name "presentextnumber" resolves to.
                SqlCmd += " OR extnumber LIKE '%" & SqlEscape(KeyTbl_Phone(0)) & "%'"
                SqlCmd += " OR phsInPhone LIKE '%" & SqlEscape(KeyTbl_Phone(0)) & "%'"
                SqlCmd += " OR companyInPhone LIKE '%" & SqlEscape(KeyTbl_Phone(0)) & "%'"
                SqlCmd += " OR ipInPhone LIKE '%" & SqlEscape(KeyTbl_Phone(0)) & "%'"
                SqlCmd += " OR analogInPhone LIKE '%" & SqlEscape(KeyTbl_Phone(0)) & "%'"
                SqlCmd += " OR mobileInPhone LIKE '%" & SqlEscape(KeyTbl_Phone(0)) & "%'"
                SqlCmd += " OR yobi32 LIKE '%" & SqlEscape(KeyTbl_Phone(0)) & "%'"
                SqlCmd += ")"
                SqlCmd += " ORDER BY " & If(KeyOrderBy <> "", KeyOrderBy, "floor, depart, kananame") & " "

            Case 231
                SqlCmd += " WHERE delflg = '0'"
                If KeyMaskStatus <> "" Then
                    SqlCmd += " AND status IN(" & StatusSQL & ")"
                End If

                ' Searches the extension numbers and the phone book name. With no terms,
                ' KeyD_Phone.M01_ExtNumber is used as the single term, and if it is empty, LIKE
                ' '%%' matches every non-NULL value. With terms, each term becomes a group joined
                ' by AndOrFlg.
                If KeyTbl_Phone Is Nothing OrElse KeyTbl_Phone.Length = 0 Then
                    SqlCmd += " AND (extnumber LIKE '%" & SqlEscape(KeyD_Phone.M01_ExtNumber) & "%'"
                    SqlCmd += " OR phsInPhone LIKE '%" & SqlEscape(KeyD_Phone.M01_ExtNumber) & "%'"
                    SqlCmd += " OR companyInPhone LIKE '%" & SqlEscape(KeyD_Phone.M01_ExtNumber) & "%'"
                    SqlCmd += " OR ipInPhone LIKE '%" & SqlEscape(KeyD_Phone.M01_ExtNumber) & "%'"
                    SqlCmd += " OR analogInPhone LIKE '%" & SqlEscape(KeyD_Phone.M01_ExtNumber) & "%'"
                    SqlCmd += " OR mobileInPhone LIKE '%" & SqlEscape(KeyD_Phone.M01_ExtNumber) & "%'"
                    SqlCmd += " OR phonebook LIKE '%" & SqlEscape(KeyD_Phone.M01_ExtNumber) & "%')"
                Else
                    SqlCmd += " AND("
                    For i = 0 To KeyTbl_Phone.Length - 1
                        If i > 0 Then
                            SqlCmd += " " & AndOrFlg & " "
                        End If

                        SqlCmd += " (  extnumber LIKE '%" & SqlEscape(KeyTbl_Phone(i).Trim) & "%'"
                        SqlCmd += " OR phsInPhone LIKE '%" & SqlEscape(KeyTbl_Phone(i).Trim) & "%'"
                        SqlCmd += " OR companyInPhone LIKE '%" & SqlEscape(KeyTbl_Phone(i).Trim) & "%'"
                        SqlCmd += " OR ipInPhone LIKE '%" & SqlEscape(KeyTbl_Phone(i).Trim) & "%'"
                        SqlCmd += " OR analogInPhone LIKE '%" & SqlEscape(KeyTbl_Phone(i).Trim) & "%'"
                        SqlCmd += " OR mobileInPhone LIKE '%" & SqlEscape(KeyTbl_Phone(i).Trim) & "%'"
                        SqlCmd += " OR phonebook LIKE '%" & SqlEscape(KeyTbl_Phone(i).Trim) & "%'"
                        SqlCmd += " )"
                    Next i
                    SqlCmd += ")"
                End If

                SqlCmd += " ORDER BY " & If(KeyOrderBy <> "", KeyOrderBy, "extnumber") & " "

            Case 24
                SqlCmd += " WHERE delflg = '0'"
                If KeyMaskStatus <> "" Then
                    SqlCmd += " AND status IN(" & StatusSQL & ")"
                End If
                ' Exact match on type. Mode 241 uses a partial match on the same field. Neither
                ' expands keywords into number columns.
                SqlCmd += " AND   syurui = '" & SqlEscape(KeyD_Phone.M01_Syurui.Trim) & "'"
                SqlCmd += " ORDER BY floor, depart, kananame "

            Case 241
                SqlCmd += " WHERE delflg = '0'"
                If KeyMaskStatus <> "" Then
                    SqlCmd += " AND status IN(" & StatusSQL & ")"
                End If
                SqlCmd += " AND   syurui LIKE '%" & SqlEscape(KeyD_Phone.M01_Syurui.Trim) & "%'"
                SqlCmd += " ORDER BY floor, depart, kananame "

            Case 242
                SqlCmd += " WHERE delflg = '0'"
                If KeyMaskStatus <> "" Then
                    SqlCmd += " AND status IN(" & StatusSQL & ")"
                End If

                ' Without terms this is the plain syurui partial match of mode 241. With terms,
                ' each group pairs a syurui LIKE with the keyword expansion also used in mode 17,
                ' and the groups are joined by AndOrFlg.
                If KeyTbl_Phone Is Nothing OrElse KeyTbl_Phone.Length = 0 Then
                    If KeyD_Phone.M01_Syurui.Trim <> "" Then
                        SqlCmd += " AND   syurui LIKE '%" & SqlEscape(KeyD_Phone.M01_Syurui.Trim) & "%'"
                    End If
                Else
                    SqlCmd += " AND("
                    For i = 0 To KeyTbl_Phone.Length - 1
                        If i > 0 Then
                            SqlCmd += " " & AndOrFlg & " "
                        End If
                        SqlCmd += "("
                        SqlCmd += " syurui LIKE '%" & SqlEscape(KeyTbl_Phone(i).Trim) & "%'"

                        Select Case KeyTbl_Phone(i).Trim.ToLower
                            Case "phs"
                                SqlCmd += " OR Trim(phsinphone) <> '' OR Trim(phsoutphone) <> ''"
                            Case "社給", "company", "社給携帯"
                                SqlCmd += " OR Trim(companyinphone) <> '' OR Trim(companyoutphone) <> ''"
                            Case "ip"
                                SqlCmd += " OR Trim(ipinphone) <> '' OR Trim(ipoutphone) <> ''"
                            Case "アナログ", "analog"
                                SqlCmd += " OR Trim(analoginphone) <> '' OR Trim(analogoutphone) <> ''"
                            Case "日病", "日病モバイル", "mobile", "スマホ", "病院スマホ"
                                SqlCmd += " OR Trim(mobileinphone) <> '' OR Trim(mobileoutphone) <> ''"
                        End Select

                        SqlCmd += ")"
                    Next i
                    SqlCmd += ")"
                End If
                SqlCmd += " ORDER BY " & If(KeyOrderBy <> "", KeyOrderBy, "depart, occupation, post DESC, kananame") & " "

            Case 25                  '建物/階数/部署/種類指定による読込み
                ' A combined filter. The building, floor list or single floor, department and
                ' KeyTbl2_Phone parts are each added only when their input is present, and all of
                ' them are joined by AND.
                SqlCmd += " WHERE delflg = '0'"
                If KeyMaskStatus <> "" Then
                    SqlCmd += " AND status IN(" & StatusSQL & ")"
                End If

                '建物
                If KeyD_Phone.M01_Building.Trim <> "" Then
                    SqlCmd += " AND   building LIKE '%" & SqlEscape(KeyD_Phone.M01_Building) & "%'"
                End If

                '階
                If KeyTbl_Phone Is Nothing OrElse KeyTbl_Phone.Length = 0 Then
                    If KeyD_Phone.M01_Floor.Trim <> "" Then
                        SqlCmd += " AND   floor = '" & SqlEscape(KeyD_Phone.M01_Floor.Trim) & "'"
                    End If
                Else
                    SqlCmd += " AND("
                    For i = 0 To KeyTbl_Phone.Length - 1
                        If i > 0 Then
                            SqlCmd += " OR "
                        End If
                        SqlCmd += " floor = '" & SqlEscape(KeyTbl_Phone(i).Trim) & "'"
                    Next i
                    SqlCmd += ")"
                End If

                '部署
                If KeyD_Phone.M01_Depart.Trim <> "" Then
                    SqlCmd += " AND depart LIKE '%" & SqlEscape(KeyD_Phone.M01_Depart.Trim) & "%'"
                End If

                '種類
                If Not (KeyTbl2_Phone Is Nothing OrElse KeyTbl2_Phone.Length = 0) Then
                    ' The terms here are compared with phonebook, post, kananame and yobi1. Unlike
                    ' mode 211, depart is not searched, because this mode filters department
                    ' separately.
                    SqlCmd += " AND("
                    For i = 0 To KeyTbl2_Phone.Length - 1
                        If i > 0 Then
                            SqlCmd += " OR "
                        End If

                        If KeyIsExactMatching Then
                            SqlCmd += " phonebook = '" & SqlEscape(KeyTbl2_Phone(i).Trim) & "'"
                            SqlCmd += " OR post = '" & SqlEscape(KeyTbl2_Phone(i).Trim) & "'"
                            SqlCmd += " OR kananame = '" & SqlEscape(KeyTbl2_Phone(i).Trim) & "'"
                            SqlCmd += " OR yobi1 = '" & SqlEscape(KeyTbl2_Phone(i).Trim) & "'"
                        Else
                            SqlCmd += " phonebook LIKE '%" & SqlEscape(KeyTbl2_Phone(i).Trim) & "%'"
                            SqlCmd += " OR post LIKE '%" & SqlEscape(KeyTbl2_Phone(i).Trim) & "%'"
                            SqlCmd += " OR kananame LIKE '%" & SqlEscape(KeyTbl2_Phone(i).Trim) & "%'"
                            SqlCmd += " OR yobi1 LIKE '%" & SqlEscape(KeyTbl2_Phone(i).Trim) & "%'"
                        End If
                    Next i
                    SqlCmd += ")"
                End If

                SqlCmd += " ORDER BY " & If(KeyOrderBy <> "", KeyOrderBy, "depart, occupation, post DESC, kananame") & " "

            Case 26
                ' Same filter as mode 25 without the building part. It adds the KeyD_Phone syurui
                ' filter, including the keyword expansion used by mode 242.
                SqlCmd += " WHERE delflg = '0'"
                If KeyMaskStatus <> "" Then
                    SqlCmd += " AND status IN(" & StatusSQL & ")"
                End If

                If KeyTbl_Phone Is Nothing OrElse KeyTbl_Phone.Length = 0 Then
                    If KeyD_Phone.M01_Floor.Trim <> "" Then
                        SqlCmd += " AND   floor = '" & SqlEscape(KeyD_Phone.M01_Floor.Trim) & "'"
                    End If
                Else
                    SqlCmd += " AND("
                    For i = 0 To KeyTbl_Phone.Length - 1
                        If i > 0 Then
                            SqlCmd += " OR "
                        End If
                        SqlCmd += " floor = '" & SqlEscape(KeyTbl_Phone(i).Trim) & "'"
                    Next i
                    SqlCmd += ")"
                End If

                If KeyD_Phone.M01_Depart.Trim <> "" Then
                    SqlCmd += " AND depart LIKE '%" & SqlEscape(KeyD_Phone.M01_Depart.Trim) & "%'"
                End If

                ' 20191029 CHANGE START
                If KeyD_Phone.M01_Syurui.Trim <> "" Then
                    ' The parenthesis opened here is closed after the keyword cases, so the extra
                    ' OR conditions cannot escape the AND chain.
                    SqlCmd += " AND(  syurui LIKE '%" & SqlEscape(KeyD_Phone.M01_Syurui.Trim) & "%'"

                    Select Case KeyD_Phone.M01_Syurui.Trim.ToLower
                        Case "phs"
                            SqlCmd += " OR Trim(phsinphone) <> '' OR Trim(phsoutphone) <> ''"
                        Case "社給", "company", "社給携帯"
                            SqlCmd += " OR Trim(companyinphone) <> '' OR Trim(companyoutphone) <> ''"
                        Case "ip"
                            SqlCmd += " OR Trim(ipinphone) <> '' OR Trim(ipoutphone) <> ''"
                        Case "アナログ", "analog"
                            SqlCmd += " OR Trim(analoginphone) <> '' OR Trim(analogoutphone) <> ''"
                        Case "日病", "日病モバイル", "mobile", "スマホ", "病院スマホ"
                            SqlCmd += " OR Trim(mobileinphone) <> '' OR Trim(mobileoutphone) <> ''"
                    End Select

                    SqlCmd += ")"
                End If
                ' 20191029 CHANGE END

                If Not (KeyTbl2_Phone Is Nothing OrElse KeyTbl2_Phone.Length = 0) Then
                    SqlCmd += " AND("
                    For i = 0 To KeyTbl2_Phone.Length - 1
                        If i > 0 Then
                            SqlCmd += " OR "
                        End If
                        If KeyIsExactMatching Then
                            SqlCmd += " phonebook = '" & SqlEscape(KeyTbl2_Phone(i).Trim) & "'"
                            SqlCmd += " OR post = '" & SqlEscape(KeyTbl2_Phone(i).Trim) & "'"
                            SqlCmd += " OR kananame = '" & SqlEscape(KeyTbl2_Phone(i).Trim) & "'"
                            SqlCmd += " OR yobi1 = '" & SqlEscape(KeyTbl2_Phone(i).Trim) & "'"
                        Else
                            SqlCmd += " phonebook LIKE '%" & SqlEscape(KeyTbl2_Phone(i).Trim) & "%'"
                            SqlCmd += " OR post LIKE '%" & SqlEscape(KeyTbl2_Phone(i).Trim) & "%'"
                            SqlCmd += " OR kananame LIKE '%" & SqlEscape(KeyTbl2_Phone(i).Trim) & "%'"
                            SqlCmd += " OR yobi1 LIKE '%" & SqlEscape(KeyTbl2_Phone(i).Trim) & "%'"
                        End If
                    Next i
                    SqlCmd += ")"
                End If

                SqlCmd += " ORDER BY " & If(KeyOrderBy <> "", KeyOrderBy, "depart, occupation, post DESC, kananame") & " "

            Case 27
                ' Same as mode 26, except that the KeyTbl2_Phone terms are compared only with
                ' occupation, exactly or partially depending on KeyIsExactMatching.
                SqlCmd += " WHERE delflg = '0'"
                If KeyMaskStatus <> "" Then
                    SqlCmd += " AND status IN(" & StatusSQL & ")"
                End If

                If KeyTbl_Phone Is Nothing OrElse KeyTbl_Phone.Length = 0 Then
                    If KeyD_Phone.M01_Floor.Trim <> "" Then
                        SqlCmd += " AND   floor = '" & SqlEscape(KeyD_Phone.M01_Floor.Trim) & "'"
                    End If
                Else
                    SqlCmd += " AND("
                    For i = 0 To KeyTbl_Phone.Length - 1
                        If i > 0 Then
                            SqlCmd += " OR "
                        End If
                        SqlCmd += " floor = '" & SqlEscape(KeyTbl_Phone(i).Trim) & "'"
                    Next i
                    SqlCmd += ")"
                End If

                If KeyD_Phone.M01_Depart.Trim <> "" Then
                    SqlCmd += " AND depart LIKE '%" & SqlEscape(KeyD_Phone.M01_Depart.Trim) & "%'"
                End If

                ' 20191029 CHANGE START
                If KeyD_Phone.M01_Syurui.Trim <> "" Then
                    SqlCmd += " AND(  syurui LIKE '%" & SqlEscape(KeyD_Phone.M01_Syurui.Trim) & "%'"

                    Select Case KeyD_Phone.M01_Syurui.Trim.ToLower
                        Case "phs"
                            SqlCmd += " OR Trim(phsinphone) <> '' OR Trim(phsoutphone) <> ''"
                        Case "社給", "company", "社給携帯"
                            SqlCmd += " OR Trim(companyinphone) <> '' OR Trim(companyoutphone) <> ''"
                        Case "ip"
                            SqlCmd += " OR Trim(ipinphone) <> '' OR Trim(ipoutphone) <> ''"
                        Case "アナログ", "analog"
                            SqlCmd += " OR Trim(analoginphone) <> '' OR Trim(analogoutphone) <> ''"
                        Case "日病", "日病モバイル", "mobile", "スマホ", "病院スマホ"
                            SqlCmd += " OR Trim(mobileinphone) <> '' OR Trim(mobileoutphone) <> ''"
                    End Select

                    SqlCmd += ")"
                End If
                ' 20191029 CHANGE END

                If Not (KeyTbl2_Phone Is Nothing OrElse KeyTbl2_Phone.Length = 0) Then
                    SqlCmd += " AND("
                    For i = 0 To KeyTbl2_Phone.Length - 1
                        If i > 0 Then
                            SqlCmd += " OR "
                        End If
                        If KeyIsExactMatching Then
                            SqlCmd += " occupation = '" & SqlEscape(KeyTbl2_Phone(i).Trim) & "'"
                        Else
                            SqlCmd += " occupation LIKE '%" & SqlEscape(KeyTbl2_Phone(i).Trim) & "%'"
                        End If
                    Next i
                    SqlCmd += ")"
                End If

                SqlCmd += " ORDER BY " & If(KeyOrderBy <> "", KeyOrderBy, "depart, occupation, post DESC, kananame") & " "

            Case Else
                ' An unknown mode shows a warning and returns "NG". No SQL is run, and BuiltSql
                ' keeps the previous statement.
                MessageBox.Show(String.Format("読込モード {0} はサポートされていません。最新のライブラリを使用してください。", mode), "電話帳クラス", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                GoTo END_PROC
        End Select
        '履歴情報取得-------------------------------------------------------------------------
        BuiltSql = SqlCmd

        Try
            ' A failure to open is reported together with the SQL text in the message, which shows
            ' exactly what was built for the mode.
            RecSetPhone.Open(SqlCmd, Cnn, ADODB.CursorTypeEnum.adOpenUnspecified, ADODB.LockTypeEnum.adLockUnspecified)
        Catch ex As Exception
            Call MessageBox.Show("電話帳情報を取得できませんでした。(Open Error) マスタ設定を確認してください。" & vbCrLf & ex.Message & vbCrLf & SqlCmd, System.Reflection.MethodBase.GetCurrentMethod().Name, MessageBoxButtons.OK, MessageBoxIcon.Error)
            GoTo END_PROC
        End Try

        Try
            '取得結果を２次元配列で取得
            Erase RowsArray
            ' An empty result leaves here with Phone_Count 0 and "NG", before GetRows is called.
            If RecSetPhone.EOF Then
                Phone_Count = 0
                RecSetPhone.Close()
                GoTo END_PROC
            End If
            ' With the row count and start left out, GetRows reads every remaining row, limited to
            ' the 93 named columns. A column name missing from the table raises an exception,
            ' which the Catch reports.
            RowsArray = RecSetPhone.GetRows(, , FieldNames)
        Catch ex As Exception
            Call MessageBox.Show("電話帳情報を取得できませんでした。(GetRows Error) 電話帳テーブルのフィールド名が正しいか確認してください。" & vbCrLf & ex.Message & vbCrLf & SqlCmd, System.Reflection.MethodBase.GetCurrentMethod().Name, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Phone_Count = 0
            RecSetPhone.Close()
            GoTo END_PROC
        End Try

        '２次元配列の内容を返却用戻り値に乗せる
        i = 0
        UBound(RowsArray, 2)
        '要すればキーブレイクチェック
        For i = 0 To UBound(RowsArray, 2)
            Try
                ReDim Preserve Back_Phone(i)
                ReDim Back_Phone(i).M01_Yobi(Yobi_su)

                '不具合修正 Ver7.3 '2010.03.16----------------------------------------------------------------------
                'DBNULL vbNullString を返すためCStr変換が失敗する件の修正　Add START
                Back_Phone(i).M01_RecordKey = Type_Null(RowsArray(0, i))
                Back_Phone(i).M01_DelFlg = Type_Null(RowsArray(1, i))
                ' The serial number uses the numeric helper, so a DBNull becomes 0, and that is
                ' stored in the string field as "0".
                Back_Phone(i).M01_SerialNo = Type_Null_Su(RowsArray(2, i))
                Back_Phone(i).M01_JCode = Type_Null(RowsArray(3, i))
                Back_Phone(i).M01_Building = Type_Null(RowsArray(4, i))
                Back_Phone(i).M01_Floor = Type_Null(RowsArray(5, i))
                Back_Phone(i).M01_Depart = Type_Null(RowsArray(6, i))
                Back_Phone(i).M01_Occupation = Type_Null(RowsArray(7, i))
                Back_Phone(i).M01_Post = Type_Null(RowsArray(8, i))
                Back_Phone(i).M01_PhoneBook = Type_Null(RowsArray(9, i))
                Back_Phone(i).M01_KanaName = Type_Null(RowsArray(10, i))
                Back_Phone(i).M01_Syurui = Type_Null(RowsArray(11, i))
                Back_Phone(i).M01_ExtNumber = Type_Null(RowsArray(12, i))
                Back_Phone(i).M01_SmartPhone = Type_Null(RowsArray(13, i))
                Back_Phone(i).M01_OutsidePhone = Type_Null(RowsArray(14, i))
                Back_Phone(i).M01_PhsInPhone = Type_Null(RowsArray(15, i))
                Back_Phone(i).M01_PhsOutPhone = Type_Null(RowsArray(16, i))
                Back_Phone(i).M01_CompanyInPhone = Type_Null(RowsArray(17, i))
                Back_Phone(i).M01_CompanyOutPhone = Type_Null(RowsArray(18, i))
                Back_Phone(i).M01_IpInPhone = Type_Null(RowsArray(19, i))
                Back_Phone(i).M01_IpOutPhone = Type_Null(RowsArray(20, i))
                Back_Phone(i).M01_AnalogInPhone = Type_Null(RowsArray(21, i))
                Back_Phone(i).M01_AnalogOutPhone = Type_Null(RowsArray(22, i))
                Back_Phone(i).M01_MobileInPhone = Type_Null(RowsArray(23, i))
                Back_Phone(i).M01_MobileOutPhone = Type_Null(RowsArray(24, i))
                Back_Phone(i).M01_OccupationCode = Type_Null(RowsArray(25, i))
                Back_Phone(i).M01_PostCode = Type_Null(RowsArray(26, i))
                Back_Phone(i).M01_Status = Type_Null(RowsArray(27, i))
                Back_Phone(i).M01_OutsidePurpose = Type_Null(RowsArray(28, i))
                Back_Phone(i).M01_AreaLimit = Type_Null(RowsArray(29, i))
                Back_Phone(i).M01_Reason = Type_Null(RowsArray(30, i))
                Back_Phone(i).M01_Memo = Type_Null(RowsArray(31, i))
                Back_Phone(i).M01_RoomNo = Type_Null(RowsArray(32, i))
                Back_Phone(i).M01_RoomName = Type_Null(RowsArray(33, i))
                Back_Phone(i).M01_AssetNo = Type_Null(RowsArray(34, i))
                Back_Phone(i).M01_Remarks = Type_Null(RowsArray(35, i))
                Back_Phone(i).M01_Other = Type_Null(RowsArray(36, i))
                ' For k from 0 to 49 this reads indices 37 to 86, the same range PhoneFieldSet
                ' assigns to yobi0 to yobi49.
                For k = 0 To Yobi_su
                    Back_Phone(i).M01_Yobi(k) = Type_Null(RowsArray(37 + k, i))
                Next

                ' 87 = 37 + Yobi_su + 1. These fixed indices hold only while Yobi_su is 49.
                Back_Phone(i).M01_AddDate = Type_Null(RowsArray(87, i))
                Back_Phone(i).M01_AddId = Type_Null(RowsArray(88, i))
                Back_Phone(i).M01_AddTerminal = Type_Null(RowsArray(89, i))
                Back_Phone(i).M01_UpdateDate = Type_Null(RowsArray(90, i))
                Back_Phone(i).M01_UpdateId = Type_Null(RowsArray(91, i))
                Back_Phone(i).M01_UpdateTerminal = Type_Null(RowsArray(92, i))
                WORK = "OK"

            Catch ex As Exception
                ' A failure while copying any row ends the loop, closes the recordset and sets the
                ' count to 0.
                Phone_Count = 0
                RecSetPhone.Close()
                GoTo END_PROC
            End Try
        Next

        '取得レコード数を返却
        Phone_Count = i
        RecSetPhone.Close()

' Every path, including the unknown mode and the error paths, ends here, so the connection opened
' at the start is always released.
END_PROC:
        DB.DB_Disconnect(Cnn)
        DB = Nothing

        Return WORK

    End Function

    '電話帳レコードのクリア
    Public Sub PhoneClear(ByRef targetPhoneRec As Type_Phone)

        Dim i As Integer

        ' Gives the record a new 50-element array, so a record that shares its yobi array with
        ' another is separated from it before clearing.
        ReDim targetPhoneRec.M01_Yobi(Yobi_su)

        For i = 0 To Yobi_su
            targetPhoneRec.M01_Yobi(i) = ""
        Next

        targetPhoneRec.M01_RecordKey = ""
        targetPhoneRec.M01_DelFlg = ""                      '削除フラグ (0:未 / その他:済)
        ' "0" rather than "", so Val and IsNumeric checks see a valid number.
        targetPhoneRec.M01_SerialNo = "0"                   'シリアルNo.
        targetPhoneRec.M01_JCode = ""
        targetPhoneRec.M01_Building = ""
        targetPhoneRec.M01_Floor = ""
        targetPhoneRec.M01_Depart = ""
        targetPhoneRec.M01_Occupation = ""
        targetPhoneRec.M01_Post = ""
        targetPhoneRec.M01_PhoneBook = ""
        targetPhoneRec.M01_KanaName = ""
        targetPhoneRec.M01_Syurui = ""
        targetPhoneRec.M01_ExtNumber = ""
        targetPhoneRec.M01_SmartPhone = ""
        targetPhoneRec.M01_OutsidePhone = ""
        targetPhoneRec.M01_PhsInPhone = ""                  'PHS内線
        targetPhoneRec.M01_PhsOutPhone = ""                 'PHS外線
        targetPhoneRec.M01_CompanyInPhone = ""              '社内携帯内線
        targetPhoneRec.M01_CompanyOutPhone = ""             '社内携帯外線
        targetPhoneRec.M01_IpInPhone = ""                   'IP内線
        targetPhoneRec.M01_IpOutPhone = ""                  'IP外線
        targetPhoneRec.M01_AnalogInPhone = ""               'アナログ内線
        targetPhoneRec.M01_AnalogOutPhone = ""              'アナログ外線
        targetPhoneRec.M01_MobileInPhone = ""               '携帯内線
        targetPhoneRec.M01_MobileOutPhone = ""              '携帯外線
        targetPhoneRec.M01_OccupationCode = ""              '職種コード
        targetPhoneRec.M01_PostCode = ""                    '役職コード
        targetPhoneRec.M01_Status = ""                      'ステータス
        targetPhoneRec.M01_OutsidePurpose = ""              '外線目的
        targetPhoneRec.M01_AreaLimit = ""                   'エリア制限
        targetPhoneRec.M01_Reason = ""
        targetPhoneRec.M01_Memo = ""
        targetPhoneRec.M01_RoomNo = ""                      '部屋番号
        targetPhoneRec.M01_RoomName = ""                    '部屋名
        targetPhoneRec.M01_AssetNo = ""                     '資産番号
        targetPhoneRec.M01_Remarks = ""                     '備考
        targetPhoneRec.M01_Other = ""                       'その他

        targetPhoneRec.MultiFlg = ""
        targetPhoneRec.OriginalIndex = ""
        targetPhoneRec.UpdateFlg = ""

    End Sub

    '電話帳データコピー
    Public Sub PhoneCopy(ByRef ParaA As Type_Phone, ByRef ParaB As Type_Phone)
        Dim i As Integer

        ParaB = ParaA

        '静的配列はコピーできないのでインデックス指定でコピー
        ReDim ParaB.M01_Yobi(Yobi_su)
        For i = 0 To Yobi_su
            ParaB.M01_Yobi(i) = ParaA.M01_Yobi(i)
        Next

    End Sub

    '更新OPEN
    Public Function PhoneUpdate_Open(ByVal recordKey As String, ByRef recSet As ADODB.Recordset) As String
        Dim DB As New ClassDB
        Dim WORK As String

        DB.DB_Connect(Cnn, HiKg, HiKan)

        SqlCmd = "SELECT * FROM M01_Phone"
        SqlCmd += " WHERE delflg = '0'"
        SqlCmd += " AND   recordkey = '" & SqlEscape(recordKey.Trim) & "'"

        Try
            ' If the open fails, the connection is released before the exception is rethrown to
            ' the caller.
            recSet.Open(SqlCmd, Cnn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
        Catch
            DB.DB_Disconnect(Cnn)
            Throw
        End Try
        ' Only whether a row exists is checked. If several live rows shared a key, PhoneUpdate
        ' would write only the current one.
        If recSet.EOF Then
            WORK = "NG"
            DB.DB_Disconnect(Cnn)
        Else
            WORK = "OK"
        End If

        DB = Nothing

        Return WORK

    End Function

    '更新
    Public Sub PhoneUpdate(ByVal updateRecord As Type_Phone, ByRef recSet As ADODB.Recordset)
        Dim DB As New ClassDB
        Dim i As Integer

        Try
        With recSet
            .Fields("recordkey").Value = updateRecord.M01_RecordKey
            .Fields("delflg").Value = updateRecord.M01_DelFlg
            ' The only field converted. Val keeps the leading number, so "12a" is stored as 12 and
            ' "" as 0.
            .Fields("serialno").Value = Val(updateRecord.M01_SerialNo)
            .Fields("jcode").Value = updateRecord.M01_JCode
            .Fields("building").Value = updateRecord.M01_Building
            .Fields("floor").Value = updateRecord.M01_Floor
            .Fields("depart").Value = updateRecord.M01_Depart
            .Fields("occupation").Value = updateRecord.M01_Occupation
            .Fields("post").Value = updateRecord.M01_Post
            .Fields("phonebook").Value = updateRecord.M01_PhoneBook
            .Fields("kananame").Value = updateRecord.M01_KanaName
            .Fields("syurui").Value = updateRecord.M01_Syurui
            .Fields("extnumber").Value = updateRecord.M01_ExtNumber
            .Fields("smartphone").Value = updateRecord.M01_SmartPhone
            .Fields("outsidephone").Value = updateRecord.M01_OutsidePhone
            .Fields("phsInPhone").Value = updateRecord.M01_PhsInPhone
            .Fields("phsOutPhone").Value = updateRecord.M01_PhsOutPhone
            .Fields("companyInPhone").Value = updateRecord.M01_CompanyInPhone
            .Fields("companyOutPhone").Value = updateRecord.M01_CompanyOutPhone
            .Fields("ipInPhone").Value = updateRecord.M01_IpInPhone
            .Fields("ipOutPhone").Value = updateRecord.M01_IpOutPhone
            .Fields("analogInPhone").Value = updateRecord.M01_AnalogInPhone
            .Fields("analogOutPhone").Value = updateRecord.M01_AnalogOutPhone
            .Fields("mobileInPhone").Value = updateRecord.M01_MobileInPhone
            .Fields("mobileOutPhone").Value = updateRecord.M01_MobileOutPhone
            .Fields("occupationCode").Value = updateRecord.M01_OccupationCode
            .Fields("postCode").Value = updateRecord.M01_PostCode
            .Fields("status").Value = updateRecord.M01_Status
            .Fields("outsidepurpose").Value = updateRecord.M01_OutsidePurpose
            .Fields("arealimit").Value = updateRecord.M01_AreaLimit
            .Fields("reason").Value = updateRecord.M01_Reason
            .Fields("memo").Value = updateRecord.M01_Memo
            .Fields("roomno").Value = updateRecord.M01_RoomNo
            .Fields("roomname").Value = updateRecord.M01_RoomName
            .Fields("assetno").Value = updateRecord.M01_AssetNo
            .Fields("remarks").Value = updateRecord.M01_Remarks
            .Fields("other").Value = updateRecord.M01_Other
            ' Trim(i) turns the index into text, so the columns are named yobi0 to yobi49.
            ' updateRecord.M01_Yobi must hold all 50 elements.
            For i = 0 To Yobi_su
                .Fields("yobi" & Trim(i)).Value = updateRecord.M01_Yobi(i)
            Next
            .Fields("adddate").Value = updateRecord.M01_AddDate
            .Fields("addid").Value = updateRecord.M01_AddId
            .Fields("addterminal").Value = updateRecord.M01_AddTerminal
            .Fields("updatedate").Value = updateRecord.M01_UpdateDate
            .Fields("updateid").Value = updateRecord.M01_UpdateId
            .Fields("updateterminal").Value = updateRecord.M01_UpdateTerminal
            ' Update sends the changed row to the database. If it throws, Finally still
            ' disconnects and the exception reaches the caller. Closing recSet is left to the
            ' caller.
            .Update()
        End With
        Finally
            DB.DB_Disconnect(Cnn)
        End Try
        DB = Nothing

    End Sub

    '追加
    Public Sub PhoneInsert(ByVal targetRec As Type_Phone)
        Dim DB As New ClassDB
        Dim i As Integer

        DB.DB_Connect(Cnn, HiKg, HiKan)

        '追加
        SqlCmd = "INSERT INTO M01_Phone ("
        SqlCmd &= "recordkey"
        SqlCmd &= ",delflg"
        SqlCmd &= ",serialno"
        SqlCmd &= ",jcode"
        SqlCmd &= ",building"
        SqlCmd &= ",floor"
        SqlCmd &= ",depart"
        SqlCmd &= ",occupation"
        SqlCmd &= ",post"
        SqlCmd &= ",phonebook"
        SqlCmd &= ",kananame"
        SqlCmd &= ",syurui"
        SqlCmd &= ",extnumber"
        SqlCmd &= ",smartphone"
        SqlCmd &= ",outsidephone"
        SqlCmd &= ",phsInPhone"
        SqlCmd &= ",phsOutPhone"
        SqlCmd &= ",companyInPhone"
        SqlCmd &= ",companyOutPhone"
        SqlCmd &= ",ipInPhone"
        SqlCmd &= ",ipOutPhone"
        SqlCmd &= ",analogInPhone"
        SqlCmd &= ",analogOutPhone"
        SqlCmd &= ",mobileInPhone"
        SqlCmd &= ",mobileOutPhone"
        SqlCmd &= ",occupationCode"
        SqlCmd &= ",postCode"
        SqlCmd &= ",status"
        SqlCmd &= ",outsidepurpose"
        SqlCmd &= ",arealimit"
        SqlCmd &= ",reason"
        ' memo is written as a bracketed identifier only in this statement. The SELECT paths and
        ' PhoneUpdate use the plain name.
        SqlCmd &= ",[memo]"
        SqlCmd &= ",roomno"
        SqlCmd &= ",roomname"
        SqlCmd &= ",assetno"
        SqlCmd &= ",remarks"
        SqlCmd &= ",other"

        ' Adds the columns yobi0 to yobi49. The value loop at 1250 must produce exactly the same
        ' count, or the column and value lists no longer line up.
        For i = 0 To Yobi_su
            SqlCmd &= ",yobi" & i
        Next i

        SqlCmd &= ",adddate"
        SqlCmd &= ",addid"
        SqlCmd &= ",addterminal"
        SqlCmd &= ",updatedate"
        SqlCmd &= ",updateid"
        SqlCmd &= ",updateterminal"
        SqlCmd &= ") VALUES ("

        ' Each value is escaped and quoted. Every following piece begins with "','", which closes
        ' the previous literal and opens the next one, and the final "')" closes the last literal
        ' and the list.
        SqlCmd &= "'" & SqlEscape(targetRec.M01_RecordKey)
        SqlCmd &= "','" & SqlEscape(targetRec.M01_DelFlg)
        ' The serial number goes through Val and is written as a quoted literal. For example,
        ' "12a" becomes '12'.
        SqlCmd &= "','" & Val(targetRec.M01_SerialNo)
        SqlCmd &= "','" & SqlEscape(targetRec.M01_JCode)
        SqlCmd &= "','" & SqlEscape(targetRec.M01_Building)
        SqlCmd &= "','" & SqlEscape(targetRec.M01_Floor)
        SqlCmd &= "','" & SqlEscape(targetRec.M01_Depart)
        SqlCmd &= "','" & SqlEscape(targetRec.M01_Occupation)
        SqlCmd &= "','" & SqlEscape(targetRec.M01_Post)
        SqlCmd &= "','" & SqlEscape(targetRec.M01_PhoneBook)
        SqlCmd &= "','" & SqlEscape(targetRec.M01_KanaName)
        SqlCmd &= "','" & SqlEscape(targetRec.M01_Syurui)
        SqlCmd &= "','" & SqlEscape(targetRec.M01_ExtNumber)
        SqlCmd &= "','" & SqlEscape(targetRec.M01_SmartPhone)
        SqlCmd &= "','" & SqlEscape(targetRec.M01_OutsidePhone)
        SqlCmd &= "','" & SqlEscape(targetRec.M01_PhsInPhone)
        SqlCmd &= "','" & SqlEscape(targetRec.M01_PhsOutPhone)
        SqlCmd &= "','" & SqlEscape(targetRec.M01_CompanyInPhone)
        SqlCmd &= "','" & SqlEscape(targetRec.M01_CompanyOutPhone)
        SqlCmd &= "','" & SqlEscape(targetRec.M01_IpInPhone)
        SqlCmd &= "','" & SqlEscape(targetRec.M01_IpOutPhone)
        SqlCmd &= "','" & SqlEscape(targetRec.M01_AnalogInPhone)
        SqlCmd &= "','" & SqlEscape(targetRec.M01_AnalogOutPhone)
        SqlCmd &= "','" & SqlEscape(targetRec.M01_MobileInPhone)
        SqlCmd &= "','" & SqlEscape(targetRec.M01_MobileOutPhone)
        SqlCmd &= "','" & SqlEscape(targetRec.M01_OccupationCode)
        SqlCmd &= "','" & SqlEscape(targetRec.M01_PostCode)
        SqlCmd &= "','" & SqlEscape(targetRec.M01_Status)
        SqlCmd &= "','" & SqlEscape(targetRec.M01_OutsidePurpose)
        SqlCmd &= "','" & SqlEscape(targetRec.M01_AreaLimit)
        SqlCmd &= "','" & SqlEscape(targetRec.M01_Reason)
        SqlCmd &= "','" & SqlEscape(targetRec.M01_Memo)
        SqlCmd &= "','" & SqlEscape(targetRec.M01_RoomNo)
        SqlCmd &= "','" & SqlEscape(targetRec.M01_RoomName)
        SqlCmd &= "','" & SqlEscape(targetRec.M01_AssetNo)
        SqlCmd &= "','" & SqlEscape(targetRec.M01_Remarks)
        SqlCmd &= "','" & SqlEscape(targetRec.M01_Other)
        For i = 0 To Yobi_su
            SqlCmd &= "','" & SqlEscape(targetRec.M01_Yobi(i))
        Next i
        SqlCmd &= "','" & SqlEscape(targetRec.M01_AddDate)
        SqlCmd &= "','" & SqlEscape(targetRec.M01_AddId)
        SqlCmd &= "','" & SqlEscape(targetRec.M01_AddTerminal)
        SqlCmd &= "','" & SqlEscape(targetRec.M01_UpdateDate)
        SqlCmd &= "','" & SqlEscape(targetRec.M01_UpdateId)
        SqlCmd &= "','" & SqlEscape(targetRec.M01_UpdateTerminal)
        SqlCmd &= "')"

        Try
            ' Open with a non-row statement runs the INSERT. No rows are returned, and RecSetPhone
            ' stays unopened afterwards.
            RecSetPhone.Open(SqlCmd, Cnn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
        Finally
            DB.DB_Disconnect(Cnn)
        End Try
        DB = Nothing

    End Sub

    ''' <summary>
    ''' Fills FieldNames with the 93 column names in the exact order PhoneGetRows reads them: 0 to
    ''' 36 for the fixed columns, 37 to 86 for yobi0 to yobi49, and 87 to 92 for the audit columns.
    ''' </summary>
    Private Sub PhoneFieldSet()
        Dim i As Integer

        Erase FieldNames

        ' An upper bound of 92 gives 93 names. This size and the audit indices below assume
        ' Yobi_su = 49.
        ReDim FieldNames(92)
        FieldNames(0) = "recordkey"
        FieldNames(1) = "delflg"
        FieldNames(2) = "serialno"
        FieldNames(3) = "jcode"
        FieldNames(4) = "building"
        FieldNames(5) = "floor"
        FieldNames(6) = "depart"
        FieldNames(7) = "occupation"
        FieldNames(8) = "post"
        FieldNames(9) = "phonebook"
        FieldNames(10) = "kananame"
        FieldNames(11) = "syurui"
        FieldNames(12) = "extnumber"
        FieldNames(13) = "smartphone"
        FieldNames(14) = "outsidephone"
        FieldNames(15) = "phsInPhone"
        FieldNames(16) = "phsOutPhone"
        FieldNames(17) = "companyInPhone"
        FieldNames(18) = "companyOutPhone"
        FieldNames(19) = "ipInPhone"
        FieldNames(20) = "ipOutPhone"
        FieldNames(21) = "analogInPhone"
        FieldNames(22) = "analogOutPhone"
        FieldNames(23) = "mobileInPhone"
        FieldNames(24) = "mobileOutPhone"
        FieldNames(25) = "occupationCode"
        FieldNames(26) = "postCode"
        FieldNames(27) = "status"
        FieldNames(28) = "outsidepurpose"
        FieldNames(29) = "arealimit"
        FieldNames(30) = "reason"
        FieldNames(31) = "memo"
        FieldNames(32) = "roomno"
        FieldNames(33) = "roomname"
        FieldNames(34) = "assetno"
        FieldNames(35) = "remarks"
        FieldNames(36) = "other"

        For i = 0 To Yobi_su
            FieldNames(37 + i) = "yobi" & i
        Next

        FieldNames(87) = "adddate"
        FieldNames(88) = "addid"
        FieldNames(89) = "addterminal"
        FieldNames(90) = "updatedate"
        FieldNames(91) = "updateid"
        FieldNames(92) = "updateterminal"


    End Sub

    ''' <summary>
    ''' 指定したフィールドの値を取得する
    ''' </summary>
    ''' <param name="fieldName">フィールド名</param>
    ''' <param name="recData">対象レコード</param>
    ''' <returns>フィールド値</returns>
    ''' <remarks></remarks>
    Function GetFieldData(ByVal fieldName As String, ByRef recData As Type_Phone) As String

        Dim fieldData As String = ""
        Dim yobiNum As Integer = 0

        '取得フィールドの種類の判別
        If fieldName.ToLower.StartsWith("yobi") Then
            ' For example, "yobi12" gives "12" and selects element 12. A plain "yobi" gives "",
            ' which is not numeric, so the name stays "yobi", falls into the yobi case, and
            ' returns element 0.
            Dim wYobiStr As String = fieldName.Substring(4)
            If IsNumeric(wYobiStr) = True Then
                ' The range check uses the array's actual length. An index out of range, such as
                ' "yobi50", keeps the full name, matches no case, and returns "".
                If CInt(wYobiStr) >= 0 AndAlso CInt(wYobiStr) < recData.M01_Yobi.Length Then
                    yobiNum = CInt(wYobiStr)
                    fieldName = "yobi"
                End If
            End If
        End If

        Select Case fieldName.ToLower
            Case "recordkey" : fieldData = recData.M01_RecordKey.Trim
            Case "delflg" : fieldData = recData.M01_DelFlg.Trim
            Case "serialno" : fieldData = recData.M01_SerialNo.Trim
            Case "jcode" : fieldData = recData.M01_JCode.Trim
            Case "building" : fieldData = recData.M01_Building.Trim
            Case "floor" : fieldData = recData.M01_Floor.Trim
            Case "depart" : fieldData = recData.M01_Depart.Trim
            Case "occupation" : fieldData = recData.M01_Occupation.Trim
            Case "post" : fieldData = recData.M01_Post.Trim
            Case "phonebook" : fieldData = recData.M01_PhoneBook.Trim
            Case "kananame" : fieldData = recData.M01_KanaName.Trim
            Case "syurui" : fieldData = recData.M01_Syurui.Trim
            Case "extnumber" : fieldData = recData.M01_ExtNumber.Trim
            Case "smartphone" : fieldData = recData.M01_SmartPhone.Trim
            Case "outsidephone" : fieldData = recData.M01_OutsidePhone.Trim
            Case "phsinphone" : fieldData = recData.M01_PhsInPhone.Trim
            Case "phsoutphone" : fieldData = recData.M01_PhsOutPhone.Trim
            Case "companyinphone" : fieldData = recData.M01_CompanyInPhone.Trim
            Case "companyoutphone" : fieldData = recData.M01_CompanyOutPhone.Trim
            Case "ipinphone" : fieldData = recData.M01_IpInPhone.Trim
            Case "ipoutphone" : fieldData = recData.M01_IpOutPhone.Trim
            Case "analoginphone" : fieldData = recData.M01_AnalogInPhone.Trim
            Case "analogoutphone" : fieldData = recData.M01_AnalogOutPhone.Trim
            Case "mobileinphone" : fieldData = recData.M01_MobileInPhone.Trim
            Case "mobileoutphone" : fieldData = recData.M01_MobileOutPhone.Trim
            Case "occupationcode" : fieldData = recData.M01_OccupationCode.Trim
            Case "postcode" : fieldData = recData.M01_PostCode.Trim
            Case "status" : fieldData = recData.M01_Status.Trim
            Case "outsidepurpose" : fieldData = recData.M01_OutsidePurpose.Trim
            Case "arealimit" : fieldData = recData.M01_AreaLimit.Trim
            Case "reason" : fieldData = recData.M01_Reason.Trim
            Case "memo" : fieldData = recData.M01_Memo.Trim
            Case "roomno" : fieldData = recData.M01_RoomNo.Trim
            Case "roomname" : fieldData = recData.M01_RoomName.Trim
            Case "assetno" : fieldData = recData.M01_AssetNo.Trim
            Case "remarks" : fieldData = recData.M01_Remarks.Trim
            Case "other" : fieldData = recData.M01_Other.Trim
            Case "yobi" : fieldData = recData.M01_Yobi(yobiNum).Trim
            Case "adddate" : fieldData = recData.M01_AddDate.Trim
            Case "addid" : fieldData = recData.M01_AddId.Trim
            Case "addterminal" : fieldData = recData.M01_AddTerminal.Trim
            Case "updatedate" : fieldData = recData.M01_UpdateDate.Trim
            Case "updateid" : fieldData = recData.M01_UpdateId.Trim
            Case "updateterminal" : fieldData = recData.M01_UpdateTerminal.Trim

            '以下、2014年8月2日追加-------------------------------------------〜yobi31
            Case "inputperson" : fieldData = recData.M01_Yobi(31).Trim
            Case "presentextnumber" : fieldData = recData.M01_Yobi(32).Trim
            Case "oldroomname" : fieldData = recData.M01_Yobi(33).Trim
            Case "extensionkbn" : fieldData = recData.M01_Yobi(34).Trim
            Case "kanjyaleading" : fieldData = recData.M01_Yobi(35).Trim
            Case "kanjyaleadingroom" : fieldData = recData.M01_Yobi(36).Trim
            Case "necessity" : fieldData = recData.M01_Yobi(37).Trim
            Case "check" : fieldData = recData.M01_Yobi(38).Trim
            Case "hopenumber" : fieldData = recData.M01_Yobi(39).Trim
            Case "diagram" : fieldData = recData.M01_Yobi(40).Trim
            Case "hopetype" : fieldData = recData.M01_Yobi(41).Trim
            Case "dialin" : fieldData = recData.M01_Yobi(42).Trim
            Case "numbernotify" : fieldData = recData.M01_Yobi(43).Trim
            Case "multicall" : fieldData = recData.M01_Yobi(44).Trim
            Case "headset" : fieldData = recData.M01_Yobi(45).Trim
            Case "nighttransfer" : fieldData = recData.M01_Yobi(46).Trim
            Case "answerphone" : fieldData = recData.M01_Yobi(47).Trim
            Case "career" : fieldData = recData.M01_Yobi(48).Trim
            ' Yobi_su is 49, so "servicetransfer" is the last yobi element.
            Case "servicetransfer" : fieldData = recData.M01_Yobi(Yobi_su).Trim
            '------------------------------------------------------------------
        End Select

        '戻り値にフィールド値を設定
        Return fieldData

    End Function

    ''' <summary>
    ''' レコード内のフィールド値を設定する
    ''' </summary>
    ''' <param name="fieldName">フィールド名</param>
    ''' <param name="recData">対象レコード</param>
    ''' <param name="fieldData">設定する値</param>
    ''' <returns>処理にエラーがあった場合 False</returns>
    ''' <remarks></remarks>
    Function SetFieldData(ByVal fieldName As String, ByRef recData As Type_Phone, fieldData As String) As Boolean

        Dim resultFlag As Boolean = True
        Dim yobiNum As Integer = 0

        '設定するフィールドの種類の判別
        If fieldName.ToLower.StartsWith("yobi") Then
            Dim wYobiStr As String = fieldName.Substring(4)
            If IsNumeric(wYobiStr) = True Then
                If CInt(wYobiStr) >= 0 AndAlso CInt(wYobiStr) < recData.M01_Yobi.Length Then
                    yobiNum = CInt(wYobiStr)
                    fieldName = "yobi"
                End If
            End If
        End If

        'フィールドデータの設定
        Select Case fieldName.ToLower
            Case "recordkey" : recData.M01_RecordKey = fieldData
            Case "delflg" : recData.M01_DelFlg = fieldData
            ' A non-numeric value is replaced rather than reduced. For example, "12a" is stored as
            ' "0", while "12" is kept.
            Case "serialno" : recData.M01_SerialNo = If(IsNumeric(fieldData), fieldData, "0")
            Case "jcode" : recData.M01_JCode = fieldData
            Case "building" : recData.M01_Building = fieldData
            Case "floor" : recData.M01_Floor = fieldData
            Case "depart" : recData.M01_Depart = fieldData
            Case "occupation" : recData.M01_Occupation = fieldData
            Case "post" : recData.M01_Post = fieldData
            Case "phonebook" : recData.M01_PhoneBook = fieldData
            Case "kananame" : recData.M01_KanaName = fieldData
            Case "syurui" : recData.M01_Syurui = fieldData
            Case "extnumber" : recData.M01_ExtNumber = fieldData
            Case "smartphone" : recData.M01_SmartPhone = fieldData
            Case "outsidephone" : recData.M01_OutsidePhone = fieldData
            Case "phsinphone" : recData.M01_PhsInPhone = fieldData
            Case "phsoutphone" : recData.M01_PhsOutPhone = fieldData
            Case "companyinphone" : recData.M01_CompanyInPhone = fieldData
            Case "companyoutphone" : recData.M01_CompanyOutPhone = fieldData
            Case "ipinphone" : recData.M01_IpInPhone = fieldData
            Case "ipoutphone" : recData.M01_IpOutPhone = fieldData
            Case "analoginphone" : recData.M01_AnalogInPhone = fieldData
            Case "analogoutphone" : recData.M01_AnalogOutPhone = fieldData
            Case "mobileinphone" : recData.M01_MobileInPhone = fieldData
            Case "mobileoutphone" : recData.M01_MobileOutPhone = fieldData
            Case "occupationcode" : recData.M01_OccupationCode = fieldData
            Case "postcode" : recData.M01_PostCode = fieldData
            Case "status" : recData.M01_Status = fieldData
            Case "outsidepurpose" : recData.M01_OutsidePurpose = fieldData
            Case "arealimit" : recData.M01_AreaLimit = fieldData
            Case "reason" : recData.M01_Reason = fieldData
            Case "memo" : recData.M01_Memo = fieldData
            Case "roomno" : recData.M01_RoomNo = fieldData
            Case "roomname" : recData.M01_RoomName = fieldData
            Case "assetno" : recData.M01_AssetNo = fieldData
            Case "remarks" : recData.M01_Remarks = fieldData
            Case "other" : recData.M01_Other = fieldData
            Case "yobi" : recData.M01_Yobi(yobiNum) = fieldData
            Case "adddate" : recData.M01_AddDate = fieldData
            Case "addid" : recData.M01_AddId = fieldData
            Case "addterminal" : recData.M01_AddTerminal = fieldData
            Case "updatedate" : recData.M01_UpdateDate = fieldData
            Case "updateid" : recData.M01_UpdateId = fieldData
            Case "updateterminal" : recData.M01_UpdateTerminal = fieldData

                '以下、2014年8月2日追加-------------------------------------------〜yobi31
            Case "inputperson" : recData.M01_Yobi(31) = fieldData
            Case "presentextnumber" : recData.M01_Yobi(32) = fieldData
            Case "oldroomname" : recData.M01_Yobi(33) = fieldData
            Case "extensionkbn" : recData.M01_Yobi(34) = fieldData
            Case "kanjyaleading" : recData.M01_Yobi(35) = fieldData
            Case "kanjyaleadingroom" : recData.M01_Yobi(36) = fieldData
            Case "necessity" : recData.M01_Yobi(37) = fieldData
            Case "check" : recData.M01_Yobi(38) = fieldData
            Case "hopenumber" : recData.M01_Yobi(39) = fieldData
            Case "diagram" : recData.M01_Yobi(40) = fieldData
            Case "hopetype" : recData.M01_Yobi(41) = fieldData
            Case "dialin" : recData.M01_Yobi(42) = fieldData
            Case "numbernotify" : recData.M01_Yobi(43) = fieldData
            Case "multicall" : recData.M01_Yobi(44) = fieldData
            Case "headset" : recData.M01_Yobi(45) = fieldData
            Case "nighttransfer" : recData.M01_Yobi(46) = fieldData
            Case "answerphone" : recData.M01_Yobi(47) = fieldData
            Case "career" : recData.M01_Yobi(48) = fieldData
            Case "servicetransfer" : recData.M01_Yobi(Yobi_su) = fieldData
                '------------------------------------------------------------------
            Case Else
                resultFlag = False
        End Select

        Return resultFlag

    End Function

    ''' <summary>
    ''' Returns a copy of the structure. The yobi array inside it is still the same array as in
    ''' Back_Phone(i), so use PhoneCopy when the yobi values are to be changed independently. The
    ''' valid range of i is 0 to GetPhone_UBound().
    ''' </summary>
    Function Get_Back_Phone(ByVal i As Short) As Type_Phone
        Return Back_Phone(i)
    End Function

    Function GetPhone_UBound() As Integer
        ' Returns -1 when nothing was read, so For i = 0 To GetPhone_UBound() runs zero times.
        Return Phone_Count - 1
    End Function

    ''' <summary>
    ''' 読み込みしてきた電話帳数を返却します。
    ''' </summary>
    ''' <returns></returns>
    Public Function GetRecordCount() As Integer
        ' The count set by the last PhoneGetRows call. It is 0 after an empty result or a read
        ' error.
        Return Phone_Count
    End Function

    Private Function Type_Null(ByVal item As Object) As Object
        ' A DBNull becomes a single space. Any other value is returned unchanged and converted to
        ' String when it is assigned to a field.
        Type_Null = If(IsDBNull(item), " ", item)
    End Function

    Private Function Type_Null_Su(ByVal item As Object) As Object
        ' A DBNull becomes the number 0, for numeric columns such as serialno.
        Type_Null_Su = If(IsDBNull(item), 0, item)
    End Function

    ''' <summary>
    ''' 指定フィールドがデータベースに存在するか確認する処理。クリアした後に使うのが好ましい。
    ''' </summary>
    ''' <param name="fieldName"></param>
    ''' <returns></returns>
    Public Function ExistField(ByVal fieldName As String) As Boolean

        Dim result As Boolean = False
        Dim DB As New ClassDB

        Try

            DB.DB_Connect(Cnn, HiKg, HiKan)

            Dim RecSetPhoneTest As ADODB.Recordset
            RecSetPhoneTest = Cnn.Execute("SELECT * FROM M01_Phone ")

            For Each field In RecSetPhoneTest.Fields
                ' The names are compared with =, so whether "YOBI1" matches "yobi1" depends on the
                ' Option Compare setting in effect.
                If field.Name = fieldName Then
                    result = True
                    Exit For
                End If
            Next

        Catch ex As Exception
            result = False
        Finally
            DB.DB_Disconnect(Cnn)
        End Try

        Return result
    End Function

End Class
