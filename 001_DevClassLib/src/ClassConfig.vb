' Reads and writes rows of the M90_Config table through ADODB, and offers lookups over rows that
' have already been read. The constructor fills 設定Field with column names at the ps_ positions.
' ConfigSelect hands that list to GetRows, so the resulting 設定Array can be indexed by the same
' constants, then copies each row into Back_Config and sets Config_Cnt to the last index (-1 when
' nothing was read). ConfigChek, ConfigSelect, ConfignameGroup, ConfigInsert and ConfigDelete
' connect the shared cnn through ClassDB and disconnect it again on their normal path.
' ConfigUpdate_Open leaves cnn open on a hit so that ConfigUpdate can write through the same
' recordset and then disconnect, so those two must run in that order. The helpers from Dat_Defalut
' down take the row array and last index as parameters, and map display column names to fixed yobi
' slots.
Imports System.Object
Imports System.Data.OleDb

Public Class ClassConfig

    ''' <summary>
    ''' Holds the text of the statement built last; every method that builds SQL starts it afresh,
    ''' so no method may rely on a value left here by another.
    ''' </summary>
    Private lstrSQL As String
    ''' <summary>
    ''' Shared recordset for ConfigChek, ConfigSelect, ConfignameGroup and ConfigInsert. ADODB
    ''' refuses to Open a recordset that is already open, so each of these needs it closed; the read
    ''' paths close it on their normal exit. ConfigUpdate_Open and ConfigUpdate take a ByRef
    ''' parameter of the same name that hides this field and work on the caller's recordset instead.
    ''' </summary>
    Private lobjConfig As New ADODB.Recordset
    ''' <summary>
    ''' Connection filled by ClassDB.DB_Connect at the start of the database methods and handed to
    ''' DB_Disconnect at their end; it is the one object that ConfigUpdate_Open and ConfigUpdate
    ''' share across two separate calls.
    ''' </summary>
    Private cnn As ADODB.Connection
    ''' <summary>
    ''' HiKg and HiKan are passed unchanged as the second and third arguments of every DB_Connect
    ''' call in this class.
    ''' </summary>
    Private HiKg As String
    Private HiKan As String

    Private Data_Config As TYPE_Config
    ''' <summary>
    ''' Result rows of the last ConfigSelect or ConfignameGroup, filled from index 0 up to
    ''' Config_Cnt. Both methods Erase it first, so after a read that finds nothing it is Nothing
    ''' rather than holding rows from an earlier call.
    ''' </summary>
    Private Back_Config() As TYPE_Config

    ''' <summary>
    ''' Public field of the same type as the key arguments; the KeyD_Config parameters of ConfigChek
    ''' and ConfigSelect hide it inside those methods, so setting it does not affect their queries.
    ''' </summary>
    Public KeyD_Config As TYPE_Config

    ''' <summary>
    ''' Upper bound of the filled part of Back_Config, not a count: 2 means three rows, -1 means
    ''' none. GetRecordCount adds one to turn it into a count.
    ''' </summary>
    Private Config_Cnt As Short

    '設定
    Private Const ps_設定名 As Integer = 0
    ''' <summary>
    ''' These constants are positions in 設定Field and the first index of 設定Array.
    ''' </summary>
    Private Const ps_連番 As Integer = 1
    Private Const ps_値 As Integer = 2
    Private Const ps_備考 As Integer = 3
    Private Const ps_Yobi1 As Integer = 4
    Private Const ps_Yobi2 As Integer = 5
    Private Const ps_Yobi3 As Integer = 6
    Private Const ps_Yobi4 As Integer = 7
    Private Const ps_Yobi5 As Integer = 8
    Private Const ps_Yobi6 As Integer = 9
    Private Const ps_Yobi7 As Integer = 10
    Private Const ps_Yobi8 As Integer = 11
    Private Const ps_Yobi9 As Integer = 12
    Private Const ps_Yobi10 As Integer = 13
    Private Const ps_Yobi11 As Integer = 14
    Private Const ps_Yobi12 As Integer = 15
    Private Const ps_Yobi13 As Integer = 16
    Private Const ps_Yobi14 As Integer = 17
    Private Const ps_Yobi15 As Integer = 18
    Private Const ps_Yobi16 As Integer = 19
    Private Const ps_Yobi17 As Integer = 20
    Private Const ps_Yobi18 As Integer = 21
    Private Const ps_Yobi19 As Integer = 22
    Private Const ps_Yobi20 As Integer = 23
    Private Const ps_Yobi21 As Integer = 24
    Private Const ps_Yobi22 As Integer = 25
    Private Const ps_Yobi23 As Integer = 26
    Private Const ps_Yobi24 As Integer = 27
    Private Const ps_Yobi25 As Integer = 28
    Private Const ps_Yobi26 As Integer = 29
    Private Const ps_Yobi27 As Integer = 30
    Private Const ps_Yobi28 As Integer = 31
    Private Const ps_Yobi29 As Integer = 32
    Private Const ps_Yobi30 As Integer = 33
    Private Const ps_Yobi31 As Integer = 34
    Private Const ps_Yobi32 As Integer = 35
    Private Const ps_Yobi33 As Integer = 36
    Private Const ps_Yobi34 As Integer = 37
    Private Const ps_Yobi35 As Integer = 38
    Private Const ps_Yobi36 As Integer = 39
    Private Const ps_Yobi37 As Integer = 40
    Private Const ps_Yobi38 As Integer = 41
    Private Const ps_Yobi39 As Integer = 42
    Private Const ps_Yobi40 As Integer = 43
    Private Const ps_Yobi41 As Integer = 44
    Private Const ps_Yobi42 As Integer = 45
    Private Const ps_Yobi43 As Integer = 46
    Private Const ps_Yobi44 As Integer = 47
    Private Const ps_Yobi45 As Integer = 48
    Private Const ps_Yobi46 As Integer = 49
    Private Const ps_Yobi47 As Integer = 50
    Private Const ps_Yobi48 As Integer = 51
    Private Const ps_Yobi49 As Integer = 52
    Private Const ps_Yobi50 As Integer = 53
    ''' <summary>
    ''' The audit columns sit after yobi50 here. Their order need not follow the table, because
    ''' GetRows picks columns by the names in 設定Field, not by their position in the table.
    ''' </summary>
    Private Const ps_登録日付 As Integer = 54
    Private Const ps_登録者 As Integer = 55
    Private Const ps_登録端末 As Integer = 56
    Private Const ps_修正日付 As Integer = 57
    Private Const ps_修正者 As Integer = 58
    Private Const ps_修正端末 As Integer = 59
    ''' <summary>
    ''' ps_Line and ps_deviceChange must stay the highest positions, because ConfigFieldSet sizes
    ''' 設定Field with ReDim up to ps_deviceChange; a new constant above 61 would index past the end
    ''' of the list.
    ''' </summary>
    Private Const ps_Line As Integer = 60
    Private Const ps_deviceChange As Integer = 61

    ''' <summary>
    ''' Two-dimensional result of GetRows: the first index is the ps_ column position (0 to 61) and
    ''' the second is the row (0 to rows - 1). It is set to Nothing before each read.
    ''' </summary>
    Private 設定Array(,) As Object
    ''' <summary>
    ''' Column names requested from GetRows: 62 entries at indexes 0 to 61 that match the ps_
    ''' constants, built by ConfigFieldSet.
    ''' </summary>
    Private 設定Field() As Object

    ''' <summary>
    ''' Builds the field-name list at construction, so ConfigSelect, GetConfigField_Cnt and
    ''' Get_ConfigField work without any earlier call.
    ''' </summary>
    Public Sub New()   '初期設定
        ConfigFieldSet()
    End Sub

    ''' <summary>
    ''' Overrides the stored last index, which GetConfig_Cnt and GetRecordCount then report.
    ''' Back_Config is not resized, so a value above its real bound makes Get_Back_Config raise for
    ''' the extra indexes.
    ''' </summary>
    Public Sub SetConfig_Cnt(ParaConfig_Cnt As Short)
        Config_Cnt = ParaConfig_Cnt
    End Sub

    ''' <summary>
    '''3.配列件数の受け渡し・・・
    ''' </summary>
    ''' <returns>対象件数</returns>
    ''' <remarks></remarks>
    Public Function GetConfig_Cnt() As Short
        ' Returns the last valid index of Back_Config, or -1 when the last read found no rows.
        Return Config_Cnt
    End Function

    ''' <summary>
    '''3.配列件数の受け渡し・・・
    ''' </summary>
    ''' <returns>対象件数</returns>
    ''' <remarks></remarks>
    Public Function GetRecordCount() As Integer
        ' Converts the last index into a row count: Config_Cnt 4 gives 5, and -1 after an empty
        ' read gives 0.
        Return Config_Cnt + 1
    End Function

    ''' <summary>
    '''4.配列の受け渡し・・・
    ''' </summary>
    ''' <param name="i">レコード位置</param>
    ''' <returns>構造体データ</returns>
    ''' <remarks></remarks>
    Public Function Get_Back_Config(Optional ByVal i As Short = 0) As TYPE_Config
        ' Valid for i from 0 to Config_Cnt. After a read that returned nothing, Back_Config is
        ' Nothing, so even the default i = 0 raises; check GetRecordCount first. Because
        ' TYPE_Config is a value type, the caller gets a copy, and changing it does not change
        ' Back_Config.
        Return Back_Config(i)
    End Function

    ''' <summary>
    '''5.配列フィールド数の受け渡し・・・
    ''' </summary>
    ''' <returns>フィールド数</returns>
    ''' <remarks></remarks>
    Public Function GetConfigField_Cnt() As Short
        ' UBound gives the highest index, which is 61 with the list from ConfigFieldSet, one less
        ' than the 62 names held.
        Return UBound(設定Field)
    End Function

    ''' <summary>
    '''6.フィールドの受け渡し・・・
    ''' </summary>
    ''' <param name="i">フィールド位置</param>
    ''' <returns>フィールド名</returns>
    ''' <remarks></remarks>
    Public Function Get_ConfigField(ByVal i As Short) As Object
        ' i is a ps_ position from 0 to 61, and the result is the column name string stored at
        ' that position.
        Return 設定Field(i)
    End Function

    '機能　　:設定マスターの読込　・・(修正時使用)
    '引数（IN):KeyD_config-キー項目MAP
    '戻り値　:"OK":データあり , "NG":データなし
    ''' <summary>
    '''7.設定マスターの読込・・・(使用箇所　CONFIG設定・修正時）
    ''' </summary>
    ''' <param name="KeyD_Config">キー項目MAP</param>
    ''' <returns>"OK":データあり , "NG":データなし</returns>
    ''' <remarks></remarks>
    Public Function ConfigChek(ByVal KeyD_Config As TYPE_Config) As String
        ' Only tests whether any row sorts at or after the key; Back_Config, Config_Cnt and
        ' 設定Array are left as they were.
        Dim cn As New ClassDB  '追加
        'DBオープン
        cn.DB_Connect(cnn, HiKg, HiKan)

        'レコードの検索
        lstrSQL = "select * from M90_Config "
        '条件設定
        lstrSQL = lstrSQL & " Where configname >= '" & SqlStr(KeyD_Config.M90_configname) & "'"
        ' >= makes this a range test, not an exact match: with key 'B', a table holding only 'C'
        ' still yields 'OK'. The Order by does not change the answer, because only EOF is
        ' inspected.
        lstrSQL = lstrSQL + " Order by  line"
        ' The recordset is closed straight after the EOF test, so nothing stays open for the next
        ' call that uses lobjConfig.
        lobjConfig.Open(lstrSQL, cnn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)

        ' EOF straight after Open means the query returned no row at all.
        If lobjConfig.EOF Then
            ConfigChek = "NG"
        Else
            ConfigChek = "OK"
        End If

        'レコードクローズ
        lobjConfig.Close()
        'DBクロ－ズ
        cn.DB_Disconnect(cnn)

    End Function

    '機能　　:設定マスターの読込
    '引数（IN):R_Mode-読込用モード
    '         :KeyD_Config-キー項目
    '戻り値　:配列にデータセット
    ''' <summary>
    '''8.設定マスターの読込・・・(使用箇所　USERPG・ItemMap画面設定・USERマージ）
    ''' </summary>
    ''' <param name="R_Mode">読込用モード</param>
    ''' <param name="KeyD_Config">キー項目</param>
    ''' <returns>配列にデータセット</returns>
    ''' <remarks></remarks>
    Public Function ConfigSelect(ByVal R_Mode As String, ByVal KeyD_Config As TYPE_Config, Optional ByVal w_deviceChange As String = "") As String

        ' Fills Back_Config, Config_Cnt and 設定Array for the query chosen by R_Mode. It returns the
        ' value column of the last row copied, or 'NG' when nothing was read.
        Dim cn As New ClassDB  '追加
        ' Row index of the copy loop. After a full loop it ends one past the last row, which is
        ' why Config_Cnt is then set to wCnt - 1.
        Dim wCnt As Short

        'DBオープン
        cn.DB_Connect(cnn, HiKg, HiKan)

        ' Stays 'NG' on every failure and on an empty result. Otherwise the loop overwrites it
        ' with each row's value, so rows with values 'A' then 'B' return 'B'; a NULL value comes
        ' back as a single space from Type_Null.
        ConfigSelect = "NG"
        ' Erased before the query, so a failed or empty read leaves no rows from an earlier call
        ' in Back_Config.
        Erase Back_Config

        'レコードの検索
        lstrSQL = "select * from M90_Config "
        ' R_Mode is a String but is compared with Integer codes. A non-numeric R_Mode cannot be
        ' compared and raises an exception. A code that matches no Case runs the bare select, which
        ' returns every row in no set order.
        Select Case R_Mode
            ' Exact key on configname and number. number is appended as a bare numeric literal, so
            ' for example 3 gives AND number = 3.
            Case 10   '設定名 & 連番でレコードを読み込む
                '条件設定
                lstrSQL = lstrSQL & " Where configname = '" & SqlStr(KeyD_Config.M90_configname) & "'"
                lstrSQL = lstrSQL & " AND   number = " & KeyD_Config.M90_number
            ' Range read from the key upward, ordered by line; this builds the same statement as
            ' case 13.
            Case 11   '設定一覧表示項目  当dllは参照している
                '条件設定
                lstrSQL = lstrSQL & " Where configname >= '" & SqlStr(KeyD_Config.M90_configname) & "'"
                lstrSQL = lstrSQL + " Order by  line"
            ' Ignores the key and returns all rows whose line is zero or above, ordered by line.
            Case 12  '国コード一覧を取り出す際に使用 03/07/02   出荷連携対応で再利用 2007/11/15
                lstrSQL = lstrSQL + " Where line >= 0 "
                lstrSQL = lstrSQL + " Order by  line "
            Case 13   '設定一覧を展開する際に指定値と一致する行から表示用 2004/06/15追加
                '条件設定
                lstrSQL = lstrSQL & " Where configname >= '" & SqlStr(KeyD_Config.M90_configname) & "'"
                lstrSQL = lstrSQL + " Order by  line "
            ' Every row of one configname, ordered by number; case 142 builds the same statement.
            Case 14 '利用者マージ用
                lstrSQL = lstrSQL & " Where configname = '" & SqlStr(KeyD_Config.M90_configname) & "'"
                lstrSQL = lstrSQL + " Order by  number"
            ' Besides the exact name, this drops rows whose yobi13 is '99'. Under SQL comparison
            ' rules a NULL yobi13 also fails <> and is dropped.
            Case 141 '文字列編集用
                lstrSQL = lstrSQL & " Where configname = '" & SqlStr(KeyD_Config.M90_configname) & "'"
                lstrSQL = lstrSQL + " and   yobi13 <> '99' "
                lstrSQL = lstrSQL + " Order by  number"
            Case 142 'Noごと.Yobi1ごとに設定
                lstrSQL = lstrSQL & " Where configname = '" & SqlStr(KeyD_Config.M90_configname) & "'"
                lstrSQL = lstrSQL + " Order by  number"
            ' The devicechange filter is added only when w_deviceChange is not empty. This test
            ' does not trim, so a single space still adds a filter on ' ', unlike case 161, which
            ' trims first.
            Case 15 '出荷連携部品表設定
                lstrSQL = lstrSQL & " Where configname = '" & SqlStr(KeyD_Config.M90_configname) & "'"
                If w_deviceChange <> "" Then
                    lstrSQL = lstrSQL + " and   devicechange = '" + SqlStr(w_deviceChange) + "'"
                End If
                lstrSQL = lstrSQL + " Order by  value ,number"
            ' There is no Order by, so rows come back in whatever order the database chooses.
            Case 151 'WHERE条件に追加
                lstrSQL = lstrSQL & " WHERE configname = '" & SqlStr(KeyD_Config.M90_configname) & "'"
                lstrSQL = lstrSQL & " AND yobi3 = '" & SqlStr(KeyD_Config.M90_yobi3) & "'"
            ' LIKE with a trailing % reads every configname that starts with the key. SqlStr only
            ' doubles quotes, so a % or _ inside the key also acts as a wildcard.
            Case 16
                lstrSQL = lstrSQL + " Where configname LIKE '" & SqlStr(KeyD_Config.M90_configname) & "%'"
                lstrSQL = lstrSQL + " Order by  number ,line"
            ' Same prefix read as case 16, plus a devicechange filter when w_deviceChange is still
            ' non-blank after Trim.
            Case 161
                lstrSQL = lstrSQL + " Where configname LIKE '" & SqlStr(KeyD_Config.M90_configname) & "%'"
                If Trim(w_deviceChange) <> "" Then
                    lstrSQL = lstrSQL + " and   devicechange = '" + SqlStr(w_deviceChange) + "'"
                End If
                lstrSQL = lstrSQL + " Order by  number ,line"
            Case 17 '
                lstrSQL = lstrSQL + " Where configname = '" & SqlStr(KeyD_Config.M90_configname) & "'"
                lstrSQL = lstrSQL + " Order by  line "
            ' Prefix read ordered by line instead of by number.
            Case 18 '設定番号ごとのdataを汲む場合
                lstrSQL = lstrSQL + " Where configname LIKE '" & SqlStr(KeyD_Config.M90_configname) & "%'"
                lstrSQL = lstrSQL + " Order by  line"
            ' Returns only rows of that configname that have devicechange '0' and number 0.
            Case 19 'リスト表示設定1
                lstrSQL = lstrSQL + " Where configname  = '" & SqlStr(KeyD_Config.M90_configname) & "'"
                lstrSQL = lstrSQL + " and   devicechange = '0' "
                lstrSQL = lstrSQL + " AND   number = 0"
            ' Matches on configname and the value column together, with no ordering.
            Case 21 '値をもとにデータを取り出す
                lstrSQL = lstrSQL + " Where configname  = '" & SqlStr(KeyD_Config.M90_configname) & "'"
                lstrSQL = lstrSQL + " and   value = '" & SqlStr(KeyD_Config.M90_value) & "'"
            ' Selects by line alone and ignores configname; line is appended as a bare numeric
            ' literal.
            Case 22
                lstrSQL = lstrSQL + " Where line  = " & KeyD_Config.M90_line
            Case 23
                lstrSQL = lstrSQL + " Where configname LIKE '" & SqlStr(KeyD_Config.M90_configname) & "%'"
                lstrSQL = lstrSQL + " Order by  value ,number"
            ' Prefix read limited to rows whose number is zero or below.
            Case 24
                lstrSQL = lstrSQL + " Where configname LIKE '" & SqlStr(KeyD_Config.M90_configname) & "%'"
                lstrSQL = lstrSQL + " AND   number <= 0"
                lstrSQL = lstrSQL + " Order by  number ,line"
            ' Reads by devicechange 'D' and yobi20 only, ignoring configname entirely.
            Case 31      '2019/08/09 ADD. W.FILE選択
                lstrSQL = lstrSQL + " Where devicechange = 'D' "
                ' Trim makes a single space count as blank, so a yobi20 that Type_Null turned from
                ' NULL into ' ' leads back to IS NULL. Rows that store an empty string are not
                ' selected on this path.
                If Trim(KeyD_Config.M90_yobi20) = "" Then       'WHERE yobi20 =''出なくて　IS NULLが取得されるように対応
                    lstrSQL = lstrSQL + " AND   yobi20 is NULL "
                Else
                    lstrSQL = lstrSQL + " AND   yobi20 = '" & SqlStr(KeyD_Config.M90_yobi20) & "'"
                End If

                lstrSQL = lstrSQL + " Order by  number ,line"
        End Select

        Try
            ' adOpenUnspecified and adLockUnspecified leave the cursor and lock choice to the
            ' provider; this path only reads and calls GetRows.
            lobjConfig.Open(lstrSQL, cnn, ADODB.CursorTypeEnum.adOpenUnspecified, ADODB.LockTypeEnum.adLockUnspecified)
        Catch ex As Exception
            ' A failed Open shows a message and returns 'NG' with Back_Config erased; the
            ' exception is not passed on to the caller.
            MsgBox("設定マスタが参照できません。" & vbCrLf & "設定マスタを確認して下さい。")
            GoTo EndSec
        End Try
        Try
            設定Array = Nothing
            ' GetRows(-1, Type.Missing, 設定Field) reads all remaining rows from the current
            ' position and returns only the columns named in 設定Field, in that order. That is what
            ' lets the ps_ constants index the result. If a name is not a column of the recordset,
            ' GetRows raises, and the Catch below handles it.
            If lobjConfig.EOF Then
                ' An empty result is reported as last index -1 with return value 'NG'.
                Config_Cnt = -1
                lobjConfig.Close()
                GoTo EndSec
            End If
            '配列退避 ()
            設定Array = lobjConfig.GetRows(-1, Type.Missing, 設定Field)
        Catch ex As Exception
            '2017/12/20 ﾌｨｰﾙﾄﾞの数と取得値が合っていない場合があったので追加
            Config_Cnt = -1
            ' Any GetRows failure is treated like an empty result: last index -1, recordset closed
            ' and 'NG' returned.
            lobjConfig.Close()
            GoTo EndSec
        End Try

        wCnt = 0
        Call UBound(設定Array, 2)
        ' Last row index of the result; for example, 5 rows give 4. It is a Short, so a result of
        ' more than 32,768 rows cannot be held and the conversion raises OverflowException.
        Dim iU As Short = UBound(設定Array, 2)
        '画面の中身を構造体に格納()

        For wCnt = 0 To iU
            ' Each row is converted inside its own Try, so a value that cannot be assigned ends
            ' the read through the Catch instead of leaving the recordset and connection open.
            Try
                ' Grows Back_Config by one slot and keeps the earlier rows, so its upper bound
                ' equals wCnt during each pass.
                ReDim Preserve Back_Config(wCnt)

                With Back_Config(wCnt)
                    ' Text columns go through Type_Null, which turns NULL into ' '. number uses
                    ' Type_Null_Su instead, so a NULL number becomes 0.
                    .M90_configname = Type_Null(設定Array(ps_設定名, wCnt))
                    .M90_number = Type_Null_Su(設定Array(ps_連番, wCnt))
                    .M90_value = Type_Null(設定Array(ps_値, wCnt))
                    .M90_remarks = Type_Null(設定Array(ps_備考, wCnt))
                    ' line and devicechange are read from positions 60 and 61, after the audit
                    ' columns, because that is where ConfigFieldSet put their names.
                    .M90_line = Type_Null(設定Array(ps_Line, wCnt))
                    .M90_devicechange = Type_Null(設定Array(ps_deviceChange, wCnt))
                    .M90_yobi1 = Type_Null(設定Array(ps_Yobi1, wCnt))
                    .M90_yobi2 = Type_Null(設定Array(ps_Yobi2, wCnt))
                    .M90_yobi3 = Type_Null(設定Array(ps_Yobi3, wCnt))
                    .M90_yobi4 = Type_Null(設定Array(ps_Yobi4, wCnt))
                    .M90_yobi5 = Type_Null(設定Array(ps_Yobi5, wCnt))
                    .M90_yobi6 = Type_Null(設定Array(ps_Yobi6, wCnt))
                    .M90_yobi7 = Type_Null(設定Array(ps_Yobi7, wCnt))
                    .M90_yobi8 = Type_Null(設定Array(ps_Yobi8, wCnt))
                    .M90_yobi9 = Type_Null(設定Array(ps_Yobi9, wCnt))
                    .M90_yobi10 = Type_Null(設定Array(ps_Yobi10, wCnt))
                    .M90_yobi11 = Type_Null(設定Array(ps_Yobi11, wCnt))
                    .M90_yobi12 = Type_Null(設定Array(ps_Yobi12, wCnt))
                    .M90_yobi13 = Type_Null(設定Array(ps_Yobi13, wCnt))
                    .M90_yobi14 = Type_Null(設定Array(ps_Yobi14, wCnt))
                    .M90_yobi15 = Type_Null(設定Array(ps_Yobi15, wCnt))
                    .M90_yobi16 = Type_Null(設定Array(ps_Yobi16, wCnt))
                    .M90_yobi17 = Type_Null(設定Array(ps_Yobi17, wCnt))
                    .M90_yobi18 = Type_Null(設定Array(ps_Yobi18, wCnt))
                    .M90_yobi19 = Type_Null(設定Array(ps_Yobi19, wCnt))
                    .M90_yobi20 = Type_Null(設定Array(ps_Yobi20, wCnt))
                    .M90_yobi21 = Type_Null(設定Array(ps_Yobi21, wCnt))
                    .M90_yobi22 = Type_Null(設定Array(ps_Yobi22, wCnt))
                    .M90_yobi23 = Type_Null(設定Array(ps_Yobi23, wCnt))
                    .M90_yobi24 = Type_Null(設定Array(ps_Yobi24, wCnt))
                    .M90_yobi25 = Type_Null(設定Array(ps_Yobi25, wCnt))
                    .M90_yobi26 = Type_Null(設定Array(ps_Yobi26, wCnt))
                    .M90_yobi27 = Type_Null(設定Array(ps_Yobi27, wCnt))
                    .M90_yobi28 = Type_Null(設定Array(ps_Yobi28, wCnt))
                    .M90_yobi29 = Type_Null(設定Array(ps_Yobi29, wCnt))
                    .M90_yobi30 = Type_Null(設定Array(ps_Yobi30, wCnt))
                    .M90_yobi31 = Type_Null(設定Array(ps_Yobi31, wCnt))
                    .M90_yobi32 = Type_Null(設定Array(ps_Yobi32, wCnt))
                    .M90_yobi33 = Type_Null(設定Array(ps_Yobi33, wCnt))
                    .M90_yobi34 = Type_Null(設定Array(ps_Yobi34, wCnt))
                    .M90_yobi35 = Type_Null(設定Array(ps_Yobi35, wCnt))
                    .M90_yobi36 = Type_Null(設定Array(ps_Yobi36, wCnt))
                    .M90_yobi37 = Type_Null(設定Array(ps_Yobi37, wCnt))
                    .M90_yobi38 = Type_Null(設定Array(ps_Yobi38, wCnt))
                    .M90_yobi39 = Type_Null(設定Array(ps_Yobi39, wCnt))
                    .M90_yobi40 = Type_Null(設定Array(ps_Yobi40, wCnt))
                    .M90_yobi41 = Type_Null(設定Array(ps_Yobi41, wCnt))
                    .M90_yobi42 = Type_Null(設定Array(ps_Yobi42, wCnt))
                    .M90_yobi43 = Type_Null(設定Array(ps_Yobi43, wCnt))
                    .M90_yobi44 = Type_Null(設定Array(ps_Yobi44, wCnt))
                    .M90_yobi45 = Type_Null(設定Array(ps_Yobi45, wCnt))
                    .M90_yobi46 = Type_Null(設定Array(ps_Yobi46, wCnt))
                    .M90_yobi47 = Type_Null(設定Array(ps_Yobi47, wCnt))
                    .M90_yobi48 = Type_Null(設定Array(ps_Yobi48, wCnt))
                    .M90_yobi49 = Type_Null(設定Array(ps_Yobi49, wCnt))
                    .M90_yobi50 = Type_Null(設定Array(ps_Yobi50, wCnt))
                    ' The audit fields are taken by ps_ constant, not by position in the
                    ' structure, so reordering these assignments changes nothing.
                    .M90_adddate = Type_Null(設定Array(ps_登録日付, wCnt))
                    .M90_addid = Type_Null(設定Array(ps_登録者, wCnt))
                    .M90_updatedate = Type_Null(設定Array(ps_修正日付, wCnt))
                    .M90_updateid = Type_Null(設定Array(ps_修正者, wCnt))
                    .M90_addterminal = Type_Null(設定Array(ps_登録端末, wCnt))
                    .M90_updateterminal = Type_Null(設定Array(ps_修正端末, wCnt))
                    ' Overwritten on each row, so the function ends up returning the value of the
                    ' last row copied.
                    ConfigSelect = .M90_value


                End With

            Catch ex As Exception
                ' A row that cannot be converted ends the read with -1 and 'NG'. The rows copied
                ' before it stay in Back_Config, while Config_Cnt reports none.
                Config_Cnt = -1
                lobjConfig.Close()
                GoTo EndSec
            End Try
        Next

        '件数をセット
        Config_Cnt = wCnt - 1

        'レコードクローズ
        lobjConfig.Close()
' Every GoTo above and the normal path meet here, so the connection opened at the top is closed on
' each of them.
EndSec:
        'DBクロ－ズ
        cn.DB_Disconnect(cnn)
        ' Only the local ClassDB reference is dropped here; cnn itself was already handed to
        ' DB_Disconnect.
        cn = Nothing

    End Function

    '機能　　:設定マスターの設定Array項目セット
    '引数（IN):Field() 各フィールドセット
    '戻り値　:
    ''' <summary>
    '''9.設定マスターの設定...(項目セット)
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ConfigFieldSet()

        ' Erase followed by ReDim rebuilds the list from nothing, so calling this again yields the
        ' same 62 names.
        Erase 設定Field
        ' Sized by the highest constant, giving indexes 0 to 61. The names must be the exact
        ' column names of M90_Config, because GetRows looks each one up by name.
        ReDim 設定Field(ps_deviceChange)
        設定Field(ps_設定名) = "configname"
        設定Field(ps_連番) = "number"
        設定Field(ps_値) = "value"
        設定Field(ps_備考) = "remarks"
        設定Field(ps_Line) = "line"
        設定Field(ps_deviceChange) = "devicechange"

        設定Field(ps_Yobi1) = "yobi1"
        設定Field(ps_Yobi2) = "yobi2"
        設定Field(ps_Yobi3) = "yobi3"
        設定Field(ps_Yobi4) = "yobi4"
        設定Field(ps_Yobi5) = "yobi5"
        設定Field(ps_Yobi6) = "yobi6"
        設定Field(ps_Yobi7) = "yobi7"
        設定Field(ps_Yobi8) = "yobi8"
        設定Field(ps_Yobi9) = "yobi9"
        設定Field(ps_Yobi10) = "yobi10"
        設定Field(ps_Yobi11) = "yobi11"
        設定Field(ps_Yobi12) = "yobi12"
        設定Field(ps_Yobi13) = "yobi13"
        設定Field(ps_Yobi14) = "yobi14"
        設定Field(ps_Yobi15) = "yobi15"
        設定Field(ps_Yobi16) = "yobi16"
        設定Field(ps_Yobi17) = "yobi17"
        設定Field(ps_Yobi18) = "yobi18"
        設定Field(ps_Yobi19) = "yobi19"
        設定Field(ps_Yobi20) = "yobi20"
        設定Field(ps_Yobi21) = "yobi21"
        設定Field(ps_Yobi22) = "yobi22"
        設定Field(ps_Yobi23) = "yobi23"
        設定Field(ps_Yobi24) = "yobi24"
        設定Field(ps_Yobi25) = "yobi25"
        設定Field(ps_Yobi26) = "yobi26"
        設定Field(ps_Yobi27) = "yobi27"
        設定Field(ps_Yobi28) = "yobi28"
        設定Field(ps_Yobi29) = "yobi29"
        設定Field(ps_Yobi30) = "yobi30"
        設定Field(ps_Yobi31) = "yobi31"
        設定Field(ps_Yobi32) = "yobi32"
        設定Field(ps_Yobi33) = "yobi33"
        設定Field(ps_Yobi34) = "yobi34"
        設定Field(ps_Yobi35) = "yobi35"
        設定Field(ps_Yobi36) = "yobi36"
        設定Field(ps_Yobi37) = "yobi37"
        設定Field(ps_Yobi38) = "yobi38"
        設定Field(ps_Yobi39) = "yobi39"
        設定Field(ps_Yobi40) = "yobi40"
        設定Field(ps_Yobi41) = "yobi41"
        設定Field(ps_Yobi42) = "yobi42"
        設定Field(ps_Yobi43) = "yobi43"
        設定Field(ps_Yobi44) = "yobi44"
        設定Field(ps_Yobi45) = "yobi45"
        設定Field(ps_Yobi46) = "yobi46"
        設定Field(ps_Yobi47) = "yobi47"
        設定Field(ps_Yobi48) = "yobi48"
        設定Field(ps_Yobi49) = "yobi49"
        設定Field(ps_Yobi50) = "yobi50"
        設定Field(ps_登録日付) = "adddate"
        設定Field(ps_登録者) = "addid"
        設定Field(ps_修正日付) = "updatedate"
        設定Field(ps_修正者) = "updateid"
        設定Field(ps_登録端末) = "addterminal"
        設定Field(ps_修正端末) = "updateterminal"

    End Sub

    '機能　　:設定マスターの読込
    '引数（IN):
    '戻り値　:配列にデータセット
    ''' <summary>
    '''10.設定マスターの読込・・・(使用箇所 設定項目選択）
    ''' </summary>
    ''' <returns>配列にデータセット</returns>
    ''' <remarks></remarks>
    Public Function ConfignameGroup() As String

        ' Lists each distinct configname once, sorted, into Back_Config. Only M90_configname is
        ' filled; every other field of those entries keeps its default, Nothing or 0.
        Dim cn As New ClassDB  '追加
        Dim wCnt As Short

        'DBオープン
        cn.DB_Connect(cnn, HiKg, HiKan)

        ' Becomes 'OK' as soon as one name is read, and stays 'NG' when the table has no rows.
        ConfignameGroup = "NG"
        Erase Back_Config
        'レコードの検索
        lstrSQL = "select"
        ' DISTINCT collapses rows that share a name. The alias cname is the field name read in the
        ' loop below.
        lstrSQL = lstrSQL & "        DISTINCT configname as cname  "
        lstrSQL = lstrSQL & " from   M90_Config "
        lstrSQL = lstrSQL + " Order by  configname  "
        ' This Open has no Try, so a failing query raises straight to the caller.
        lobjConfig.Open(lstrSQL, cnn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)

        wCnt = 0
        ' Walks the forward-only cursor once, with wCnt counting the rows read. Config_Cnt
        ' therefore ends as wCnt - 1: 3 names give 2, and an empty table gives -1.
        Do Until lobjConfig.EOF
            ReDim Preserve Back_Config(wCnt)

            With Back_Config(wCnt)
                .M90_configname = Type_Null(lobjConfig.Fields("cname").Value)
                ConfignameGroup = "OK"
            End With

            wCnt = wCnt + 1
            lobjConfig.MoveNext()
        Loop

        '件数をセット
        Config_Cnt = wCnt - 1

        'レコードクローズ
        lobjConfig.Close()
        'DBクロ－ズ
        cn.DB_Disconnect(cnn)
        cn = Nothing

    End Function

    '機能　　:設定マスターのINSERT処理
    '引数（IN):Data_Config-入力データ
    '戻り値　:なし
    ''' <summary>
    '''11.設定マスターのINSERT・・・(使用箇所　新規登録）
    ''' </summary>
    ''' <param name="Data_Config">入力データ</param>
    ''' <remarks></remarks>
    Public Sub ConfigInsert(ByVal Data_Config As TYPE_Config)

        ' Inserts one row with a positional VALUES list and no column list. The order of the
        ' values below must match the column order of M90_Config: devicechange first, then
        ' configname, number, value, remarks, line, yobi1 to yobi50, and the six audit columns.
        Dim cn As New ClassDB  '追加

        'DBオープン
        cn.DB_Connect(cnn, HiKg, HiKan)

        lstrSQL = ""
        lstrSQL = lstrSQL & "Insert into M90_Config "
        lstrSQL = lstrSQL & " values ("
        lstrSQL = lstrSQL & " '" & SqlStr(Data_Config.M90_devicechange) & "'"
        lstrSQL = lstrSQL & ",'" & SqlStr(Data_Config.M90_configname) & "'"
        ' number and line are written as bare numeric literals; every other value is quoted and
        ' passed through SqlStr.
        lstrSQL = lstrSQL & "," & Data_Config.M90_number
        lstrSQL = lstrSQL & ",'" & SqlStr(Data_Config.M90_value) & "'"
        lstrSQL = lstrSQL & ",'" & SqlStr(Data_Config.M90_remarks) & "'"
        lstrSQL = lstrSQL & "," & Data_Config.M90_line
        lstrSQL = lstrSQL & ",'" & SqlStr(Data_Config.M90_yobi1) & "'"
        lstrSQL = lstrSQL & ",'" & SqlStr(Data_Config.M90_yobi2) & "'"
        lstrSQL = lstrSQL & ",'" & SqlStr(Data_Config.M90_yobi3) & "'"
        lstrSQL = lstrSQL & ",'" & SqlStr(Data_Config.M90_yobi4) & "'"
        lstrSQL = lstrSQL & ",'" & SqlStr(Data_Config.M90_yobi5) & "'"
        lstrSQL = lstrSQL & ",'" & SqlStr(Data_Config.M90_yobi6) & "'"
        lstrSQL = lstrSQL & ",'" & SqlStr(Data_Config.M90_yobi7) & "'"
        lstrSQL = lstrSQL & ",'" & SqlStr(Data_Config.M90_yobi8) & "'"
        lstrSQL = lstrSQL & ",'" & SqlStr(Data_Config.M90_yobi9) & "'"
        lstrSQL = lstrSQL & ",'" & SqlStr(Data_Config.M90_yobi10) & "'"
        lstrSQL = lstrSQL & ",'" & SqlStr(Data_Config.M90_yobi11) & "'"
        lstrSQL = lstrSQL & ",'" & SqlStr(Data_Config.M90_yobi12) & "'"
        lstrSQL = lstrSQL & ",'" & SqlStr(Data_Config.M90_yobi13) & "'"
        lstrSQL = lstrSQL & ",'" & SqlStr(Data_Config.M90_yobi14) & "'"
        lstrSQL = lstrSQL & ",'" & SqlStr(Data_Config.M90_yobi15) & "'"
        lstrSQL = lstrSQL & ",'" & SqlStr(Data_Config.M90_yobi16) & "'"
        lstrSQL = lstrSQL & ",'" & SqlStr(Data_Config.M90_yobi17) & "'"
        lstrSQL = lstrSQL & ",'" & SqlStr(Data_Config.M90_yobi18) & "'"
        lstrSQL = lstrSQL & ",'" & SqlStr(Data_Config.M90_yobi19) & "'"
        lstrSQL = lstrSQL & ",'" & SqlStr(Data_Config.M90_yobi20) & "'"
        lstrSQL = lstrSQL & ",'" & SqlStr(Data_Config.M90_yobi21) & "'"
        lstrSQL = lstrSQL & ",'" & SqlStr(Data_Config.M90_yobi22) & "'"
        lstrSQL = lstrSQL & ",'" & SqlStr(Data_Config.M90_yobi23) & "'"
        lstrSQL = lstrSQL & ",'" & SqlStr(Data_Config.M90_yobi24) & "'"
        lstrSQL = lstrSQL & ",'" & SqlStr(Data_Config.M90_yobi25) & "'"
        lstrSQL = lstrSQL & ",'" & SqlStr(Data_Config.M90_yobi26) & "'"
        lstrSQL = lstrSQL & ",'" & SqlStr(Data_Config.M90_yobi27) & "'"
        lstrSQL = lstrSQL & ",'" & SqlStr(Data_Config.M90_yobi28) & "'"
        lstrSQL = lstrSQL & ",'" & SqlStr(Data_Config.M90_yobi29) & "'"
        lstrSQL = lstrSQL & ",'" & SqlStr(Data_Config.M90_yobi30) & "'"
        lstrSQL = lstrSQL & ",'" & SqlStr(Data_Config.M90_yobi31) & "'"
        lstrSQL = lstrSQL & ",'" & SqlStr(Data_Config.M90_yobi32) & "'"
        lstrSQL = lstrSQL & ",'" & SqlStr(Data_Config.M90_yobi33) & "'"
        lstrSQL = lstrSQL & ",'" & SqlStr(Data_Config.M90_yobi34) & "'"
        lstrSQL = lstrSQL & ",'" & SqlStr(Data_Config.M90_yobi35) & "'"
        lstrSQL = lstrSQL & ",'" & SqlStr(Data_Config.M90_yobi36) & "'"
        lstrSQL = lstrSQL & ",'" & SqlStr(Data_Config.M90_yobi37) & "'"
        lstrSQL = lstrSQL & ",'" & SqlStr(Data_Config.M90_yobi38) & "'"
        lstrSQL = lstrSQL & ",'" & SqlStr(Data_Config.M90_yobi39) & "'"
        lstrSQL = lstrSQL & ",'" & SqlStr(Data_Config.M90_yobi40) & "'"
        lstrSQL = lstrSQL & ",'" & SqlStr(Data_Config.M90_yobi41) & "'"
        lstrSQL = lstrSQL & ",'" & SqlStr(Data_Config.M90_yobi42) & "'"
        lstrSQL = lstrSQL & ",'" & SqlStr(Data_Config.M90_yobi43) & "'"
        lstrSQL = lstrSQL & ",'" & SqlStr(Data_Config.M90_yobi44) & "'"
        lstrSQL = lstrSQL & ",'" & SqlStr(Data_Config.M90_yobi45) & "'"
        lstrSQL = lstrSQL & ",'" & SqlStr(Data_Config.M90_yobi46) & "'"
        lstrSQL = lstrSQL & ",'" & SqlStr(Data_Config.M90_yobi47) & "'"
        lstrSQL = lstrSQL & ",'" & SqlStr(Data_Config.M90_yobi48) & "'"
        lstrSQL = lstrSQL & ",'" & SqlStr(Data_Config.M90_yobi49) & "'"
        lstrSQL = lstrSQL & ",'" & SqlStr(Data_Config.M90_yobi50) & "'"
        ' The audit columns go in as add date, add id, add terminal, then update date, update id,
        ' update terminal. This differs from the ps_ order, which is used only for reading.
        lstrSQL = lstrSQL & ",'" & SqlStr(Data_Config.M90_adddate) & "'"
        lstrSQL = lstrSQL & ",'" & SqlStr(Data_Config.M90_addid) & "'"
        lstrSQL = lstrSQL & ",'" & SqlStr(Data_Config.M90_addterminal) & "'"
        lstrSQL = lstrSQL & ",'" & SqlStr(Data_Config.M90_updatedate) & "'"
        lstrSQL = lstrSQL & ",'" & SqlStr(Data_Config.M90_updateid) & "'"
        lstrSQL = lstrSQL & ",'" & SqlStr(Data_Config.M90_updateterminal) & "'"

        lstrSQL = lstrSQL & " )"

        Try
            ' Opening a recordset with an INSERT statement runs it. The Finally disconnects
            ' whether or not it succeeds, and any error still reaches the caller.
            lobjConfig.Open(lstrSQL, cnn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
        Finally
            'DBクロ－ズ
            cn.DB_Disconnect(cnn)
        End Try

    End Sub

    '機能　　：設定マスターの読込UPDATE　・・(修正時使用)
    '引数（In）KeyD_Config-キー項目MAP
    '          lobjConfig-操作対象レコードセット
    '戻り値　："OK":データあり , "NG":データなし
    ''' <summary>
    '''12.設定マスター読込・・・UPDATE(使用箇所 利用者メンテ）
    ''' </summary>
    ''' <param name="Wk_Line">キー項目MAP</param>
    ''' <param name="lobjConfig">操作対象レコードセット</param>
    ''' <returns>"OK":データあり , "NG":データなし</returns>
    ''' <remarks></remarks>
    Public Function ConfigUpdate_Open(ByRef Wk_Line As Decimal, ByRef lobjConfig As ADODB.Recordset) As String

        ' Opens the caller's recordset on every row whose line equals Wk_Line, with an optimistic
        ' lock so that ConfigUpdate can edit it. On 'OK' the connection stays open, because the
        ' recordset still needs it; ConfigUpdate closes it after writing. On 'NG' or on an error,
        ' the connection is closed here.
        Dim cn As New ClassDB
        'DBオープン
        cn.DB_Connect(cnn, HiKg, HiKan)

        lstrSQL = "select * from M90_Config"

        '条件設定
        lstrSQL = lstrSQL & " Where line = " & Wk_Line
        Try
            ' A failing Open disconnects first and then rethrows the original exception to the
            ' caller.
            lobjConfig.Open(lstrSQL, cnn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
        Catch
            cn.DB_Disconnect(cnn)
            Throw
        End Try

        ' No matching line: return 'NG' and close the connection. A recordset in this state must
        ' not be passed on to ConfigUpdate.
        If lobjConfig.EOF Then
            ConfigUpdate_Open = "NG"
            'DBクロ－ズ
            cn.DB_Disconnect(cnn)
        Else
            ConfigUpdate_Open = "OK"
        End If

        ' Only the local ClassDB reference is dropped; cnn stays connected for ConfigUpdate.
        cn = Nothing

    End Function

    '機能　　:設定マスターのUPDATE処理 使用箇所 WSEMペア出荷画面
    '引数（IN):Data_Config-入力データ
    '         lobjConfig-操作対象レコードセット
    '戻り値　:なし
    ''' <summary>
    '''13.設定マスターのUPDATE処理・・・(使用箇所 利用者メンテ画面）
    ''' </summary>
    ''' <param name="Data_Config">入力データ</param>
    ''' <param name="lobjConfig">操作対象レコードセット</param>
    ''' <remarks></remarks>
    Public Sub ConfigUpdate(ByVal Data_Config As TYPE_Config, ByRef lobjConfig As ADODB.Recordset)
        ' Writes every field of Data_Config into the current record of a recordset opened by
        ' ConfigUpdate_Open, then saves it. This ClassDB instance is used only to disconnect the
        ' shared cnn that ConfigUpdate_Open left open. When several rows share the line, only the
        ' record the cursor stands on, the first one returned, is changed.
        Dim cn As New ClassDB

        ' configname, number and line are written too, so the key of the row can change here; a
        ' later ConfigUpdate_Open or ConfigDelete then needs the new line.
        lobjConfig.Fields("configname").Value = Data_Config.M90_configname
        lobjConfig.Fields("number").Value = Data_Config.M90_number
        lobjConfig.Fields("value").Value = Data_Config.M90_value
        lobjConfig.Fields("remarks").Value = Data_Config.M90_remarks
        lobjConfig.Fields("line").Value = Data_Config.M90_line
        lobjConfig.Fields("devicechange").Value = Data_Config.M90_devicechange

        lobjConfig.Fields("yobi1").Value = Data_Config.M90_yobi1
        lobjConfig.Fields("yobi2").Value = Data_Config.M90_yobi2
        lobjConfig.Fields("yobi3").Value = Data_Config.M90_yobi3
        lobjConfig.Fields("yobi4").Value = Data_Config.M90_yobi4
        lobjConfig.Fields("yobi5").Value = Data_Config.M90_yobi5
        lobjConfig.Fields("yobi6").Value = Data_Config.M90_yobi6
        lobjConfig.Fields("yobi7").Value = Data_Config.M90_yobi7
        lobjConfig.Fields("yobi8").Value = Data_Config.M90_yobi8
        lobjConfig.Fields("yobi9").Value = Data_Config.M90_yobi9
        lobjConfig.Fields("yobi10").Value = Data_Config.M90_yobi10
        lobjConfig.Fields("yobi11").Value = Data_Config.M90_yobi11
        lobjConfig.Fields("yobi12").Value = Data_Config.M90_yobi12
        lobjConfig.Fields("yobi13").Value = Data_Config.M90_yobi13
        lobjConfig.Fields("yobi14").Value = Data_Config.M90_yobi14
        lobjConfig.Fields("yobi15").Value = Data_Config.M90_yobi15
        lobjConfig.Fields("yobi16").Value = Data_Config.M90_yobi16
        lobjConfig.Fields("yobi17").Value = Data_Config.M90_yobi17
        lobjConfig.Fields("yobi18").Value = Data_Config.M90_yobi18
        lobjConfig.Fields("yobi19").Value = Data_Config.M90_yobi19
        lobjConfig.Fields("yobi20").Value = Data_Config.M90_yobi20
        lobjConfig.Fields("yobi21").Value = Data_Config.M90_yobi21
        lobjConfig.Fields("yobi22").Value = Data_Config.M90_yobi22
        lobjConfig.Fields("yobi23").Value = Data_Config.M90_yobi23
        lobjConfig.Fields("yobi24").Value = Data_Config.M90_yobi24
        lobjConfig.Fields("yobi25").Value = Data_Config.M90_yobi25
        lobjConfig.Fields("yobi26").Value = Data_Config.M90_yobi26
        lobjConfig.Fields("yobi27").Value = Data_Config.M90_yobi27
        lobjConfig.Fields("yobi28").Value = Data_Config.M90_yobi28
        lobjConfig.Fields("yobi29").Value = Data_Config.M90_yobi29
        lobjConfig.Fields("yobi30").Value = Data_Config.M90_yobi30
        lobjConfig.Fields("yobi31").Value = Data_Config.M90_yobi31
        lobjConfig.Fields("yobi32").Value = Data_Config.M90_yobi32
        lobjConfig.Fields("yobi33").Value = Data_Config.M90_yobi33
        lobjConfig.Fields("yobi34").Value = Data_Config.M90_yobi34
        lobjConfig.Fields("yobi35").Value = Data_Config.M90_yobi35
        lobjConfig.Fields("yobi36").Value = Data_Config.M90_yobi36
        lobjConfig.Fields("yobi37").Value = Data_Config.M90_yobi37
        lobjConfig.Fields("yobi38").Value = Data_Config.M90_yobi38
        lobjConfig.Fields("yobi39").Value = Data_Config.M90_yobi39
        lobjConfig.Fields("yobi40").Value = Data_Config.M90_yobi40
        lobjConfig.Fields("yobi41").Value = Data_Config.M90_yobi41
        lobjConfig.Fields("yobi42").Value = Data_Config.M90_yobi42
        lobjConfig.Fields("yobi43").Value = Data_Config.M90_yobi43
        lobjConfig.Fields("yobi44").Value = Data_Config.M90_yobi44
        lobjConfig.Fields("yobi45").Value = Data_Config.M90_yobi45
        lobjConfig.Fields("yobi46").Value = Data_Config.M90_yobi46
        lobjConfig.Fields("yobi47").Value = Data_Config.M90_yobi47
        lobjConfig.Fields("yobi48").Value = Data_Config.M90_yobi48
        lobjConfig.Fields("yobi49").Value = Data_Config.M90_yobi49
        lobjConfig.Fields("yobi50").Value = Data_Config.M90_yobi50

        ' Audit fields are copied exactly as given; nothing here stamps the current date, user or
        ' terminal.
        lobjConfig.Fields("adddate").Value = Data_Config.M90_adddate
        lobjConfig.Fields("addid").Value = Data_Config.M90_addid
        lobjConfig.Fields("addterminal").Value = Data_Config.M90_addterminal
        lobjConfig.Fields("updatedate").Value = Data_Config.M90_updatedate
        lobjConfig.Fields("updateid").Value = Data_Config.M90_updateid
        lobjConfig.Fields("updateterminal").Value = Data_Config.M90_updateterminal

        Try
            ' Update sends the changed fields. The Finally disconnects whether it succeeds or
            ' raises, and a raised error still reaches the caller.
            lobjConfig.Update()
        Finally
            'DBクロ－ズ
            cn.DB_Disconnect(cnn)
        End Try
    End Sub

    '機能　　:設定マスターのINIT処理
    '引数（IN/OUT):DataName-初期化するレイアウト名
    '戻り値　:なし
    ''' <summary>
    '''14.設定マスターのINIT・・・
    ''' </summary>
    ''' <param name="DataName">初期化するレイアウト名</param>
    ''' <remarks></remarks>
    Public Sub ConfigClear(ByRef DataName As TYPE_Config)

        ' Resets the caller's structure in place, because it is passed ByRef: strings become
        ' empty, and number and line become 0. Empty here differs from what Type_Null gives for a
        ' NULL column (a single space), so a cleared structure and one read from NULLs do not
        ' compare equal.
        With DataName
            .M90_configname = ""
            .M90_number = 0
            .M90_value = ""
            .M90_remarks = ""
            .M90_line = 0
            .M90_devicechange = ""

            .M90_yobi1 = ""
            .M90_yobi2 = ""
            .M90_yobi3 = ""
            .M90_yobi4 = ""
            .M90_yobi5 = ""
            .M90_yobi6 = ""
            .M90_yobi7 = ""
            .M90_yobi8 = ""
            .M90_yobi9 = ""
            .M90_yobi10 = ""
            .M90_yobi11 = ""
            .M90_yobi12 = ""
            .M90_yobi13 = ""
            .M90_yobi14 = ""
            .M90_yobi15 = ""
            .M90_yobi16 = ""
            .M90_yobi17 = ""
            .M90_yobi18 = ""
            .M90_yobi19 = ""
            .M90_yobi20 = ""
            .M90_yobi21 = ""
            .M90_yobi22 = ""
            .M90_yobi23 = ""
            .M90_yobi24 = ""
            .M90_yobi25 = ""
            .M90_yobi26 = ""
            .M90_yobi27 = ""
            .M90_yobi28 = ""
            .M90_yobi29 = ""
            .M90_yobi30 = ""
            .M90_yobi31 = ""
            .M90_yobi32 = ""
            .M90_yobi33 = ""
            .M90_yobi34 = ""
            .M90_yobi35 = ""
            .M90_yobi36 = ""
            .M90_yobi37 = ""
            .M90_yobi38 = ""
            .M90_yobi39 = ""
            .M90_yobi40 = ""
            .M90_yobi41 = ""
            .M90_yobi42 = ""
            .M90_yobi43 = ""
            .M90_yobi44 = ""
            .M90_yobi45 = ""
            .M90_yobi46 = ""
            .M90_yobi47 = ""
            .M90_yobi48 = ""
            .M90_yobi49 = ""
            .M90_yobi50 = ""
            .M90_adddate = ""
            .M90_addid = ""
            .M90_updatedate = ""
            .M90_updateid = ""
            .M90_addterminal = ""
            .M90_updateterminal = ""
        End With

    End Sub

    '機能　　:設定マスターのDELETE処理
    '引数（IN):KeyD_Config-削除する設定名
    '戻り値　:なし
    ''' <summary>
    '''15.設定マスターのDELETE
    ''' </summary>
    ''' <param name="Wk_Line">削除する設定名</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ConfigDelete(ByVal Wk_Line As Decimal) As String

        ' Deletes every row whose line equals Wk_Line. It returns 'OK' when the statement runs,
        ' even if no row matched; a failure shows a message and returns 'NG'.
        Dim cn As New ClassDB  '追加
        ConfigDelete = "NG"
        'DBオープン
        cn.DB_Connect(cnn, HiKg, HiKan)

        lstrSQL = "Delete from M90_config"
        lstrSQL = lstrSQL & " Where line = " & Wk_Line
        Try
            ' Type.Missing leaves out the RecordsAffected argument, so the number of deleted rows
            ' is not known here.
            cnn.Execute(lstrSQL, Type.Missing)
            ConfigDelete = "OK"
        Catch ex As Exception
            MsgBox("設定データの削除に失敗しました。", MsgBoxStyle.OkOnly, "処理中止")
            ConfigDelete = "NG"
        End Try

        'DBクロ－ズ
        cn.DB_Disconnect(cnn)

        cn = Nothing

    End Function

    '機能　　:ヌルをスペース値に変換
    '引数（IN):item-値
    '戻り値　:変換した値
    ''' <summary>
    '''16.NULLをSPに変換・・・
    ''' </summary>
    ''' <param name="item">値</param>
    ''' <returns>変換した値</returns>
    ''' <remarks></remarks>
    Private Function Type_Null(ByVal item As Object) As Object
        'NULLデータをｽﾍﾟｰｽ値に変換
        'refer D-db
        If System.DBNull.Value.Equals(item) Then
            ' Returns a single space, not an empty string, so code that tests for blank values
            ' must Trim first, as the lookup helpers and case 31 of ConfigSelect do.
            Return " "
        Else
            Return item
        End If

    End Function

    '機能　　:ヌルを数値0に変換
    '引数（IN):item-値
    '引数（OUT):
    '戻り値　:変換した値
    ''' <summary>
    '''17.NULLを0に変換・・・
    ''' </summary>
    ''' <param name="item">値</param>
    ''' <returns>変換した値</returns>
    ''' <remarks></remarks>
    Private Function Type_Null_Su(ByVal item As Object) As Object
        'NULLデータを数値0に変換
        'refer D-db
        If System.DBNull.Value.Equals(item) Then
            ' Returns Integer 0, which the caller's assignment converts into the Decimal number
            ' field.
            Return 0
        Else
            Return item
        End If

    End Function

    '機能　　:SQL文字列中のシングルクォートをエスケープ
    '引数（IN):item-値
    '戻り値　:変換した値
    Private Function SqlStr(ByVal item As String) As String
        ' Doubles each single quote so the value stays inside its SQL literal; for example, it's
        ' becomes it''s. Nothing else in the string is changed.
        Return Replace(item, "'", "''")
    End Function

    '機能　　:指定データのソートを行う。
    '引数（IN):sItem-SortKey項目
    '        :sOrder-SortOrder指定
    '        :slist-DB読込元(0a-LineCode,1-自動検索,2-入力項目明細)
    '        :Config_Cnt-最終レコード
    '        :Config-レイアウト明細
    '引数（Out):rConfig-レイアウト明細
    '戻り値　:なし
    ''' <summary>
    '''18.レイアウトのソート・・・
    ''' </summary>
    ''' <param name="sItem">SortKey項目</param>
    ''' <param name="sOrder">SortOrder指定</param>
    ''' <param name="sList">DB読込元(0a-LineCode,1-自動検索,2-入力項目明細)</param>
    ''' <param name="pConfig_Cnt">最終レコード</param>
    ''' <param name="pConfig">レイアウト明細</param>
    ''' <param name="rConfig">レイアウト明細</param>
    ''' <remarks></remarks>
    Public Sub Data_Sort(ByVal sItem As String,
                       ByVal sOrder As System.Windows.Forms.SortOrder,
                       ByVal sList As Integer,
                       ByVal pConfig_Cnt As Short,
                       ByVal pConfig() As TYPE_Config,
                       ByRef rConfig() As TYPE_Config)

        ' Sorts entries 0 to pConfig_Cnt of pConfig by the key chosen by sItem and writes them
        ' into rConfig, which must already have that many slots because it is not resized. A
        ' DataTable holds only the key and number; after sorting, each row is traced back to the
        ' first pConfig entry with the same number. With duplicate numbers, that first entry is
        ' copied each time: numbers 5, 5 with keys 2, 1 put the first entry in both slots.
        Dim dtb As New System.Data.DataTable
        Dim dtv As DataView
        Dim wCnt As Integer
        Dim iCnt As Integer
        Dim Cnt As Short
        Dim SortOrder As String

        ' Next free slot of rConfig. Slots beyond the number of rows copied keep whatever they
        ' held before.
        Cnt = 0
        ' Any order other than Ascending, including None, sorts descending.
        If sOrder = System.Windows.Forms.SortOrder.Ascending Then
            SortOrder = "ASC"
        Else
            SortOrder = "DESC"
        End If
        ' An sItem that no Case lists leaves rConfig untouched.
        Select Case sItem
            Case "Num"
                dtb.Columns.Add("number", GetType(Integer)) 'DataTableに項目を設定
                ' All three list branches add the same number column, so the list type does not
                ' change this sort. An sList outside 0 to 2 adds no rows and copies nothing.
                Select Case sList
                    Case 0   'LineCodeSetup
                        For wCnt = 0 To pConfig_Cnt
                            dtb.Rows.Add(New Object() {pConfig(wCnt).M90_number}) 'DataTableに値をセット
                        Next
                    Case 1   'LineSetup
                        For wCnt = 0 To pConfig_Cnt
                            dtb.Rows.Add(New Object() {pConfig(wCnt).M90_number}) 'DataTableに値をセット
                        Next
                    Case 2   'KeyData(Detail)
                        For wCnt = 0 To pConfig_Cnt
                            dtb.Rows.Add(New Object() {pConfig(wCnt).M90_number}) 'DataTableに値をセット
                        Next
                End Select
                dtv = New DataView(dtb)           'DataViewのインスタンスを作成
                ' Sorts by number alone, so there is no secondary key as in the other cases.
                dtv.Sort = "number " & SortOrder    'Rowの並び順を変更（並べ替え）
                For wCnt = 0 To dtv.Count - 1
                    For iCnt = 0 To pConfig_Cnt
                        ' Maps each sorted row back by number; the Exit For takes the first
                        ' pConfig entry that matches.
                        If CInt(dtv.Item(wCnt).Item(0)) = pConfig(iCnt).M90_number Then
                            rConfig(Cnt) = pConfig(iCnt)
                            Cnt = Cnt + 1
                            Exit For
                        End If
                    Next
                Next
            Case "Wid"
                dtb.Columns.Add("wid", GetType(Integer))
                dtb.Columns.Add("number", GetType(Integer))
                For wCnt = 0 To pConfig_Cnt
                    ' A blank yobi2 sorts as 0, while any other text goes through CInt, so a
                    ' non-numeric value such as abc raises InvalidCastException. IIf evaluates
                    ' both branches, but only the chosen one is converted.
                    dtb.Rows.Add(New Object() {CInt(IIf(Trim(pConfig(wCnt).M90_yobi2) = "", 0, pConfig(wCnt).M90_yobi2)), pConfig(wCnt).M90_number}) 'DataTableに値をセット
                Next
                dtv = New DataView(dtb)           'DataViewのインスタンスを作成
                ' Ties on the key fall back to number ascending even when sorting DESC: keys 100,
                ' 100 with numbers 3, 1 come out as 1, then 3.
                dtv.Sort = "wid " & SortOrder & ",number ASC"    'Rowの並び順を変更（並べ替え）
                For wCnt = 0 To dtv.Count - 1
                    For iCnt = 0 To pConfig_Cnt
                        ' Column 1 is number here, because column 0 now holds the key.
                        If CInt(dtv.Item(wCnt).Item(1)) = pConfig(iCnt).M90_number Then
                            rConfig(Cnt) = pConfig(iCnt)
                            Cnt = Cnt + 1
                            Exit For
                        End If
                    Next
                Next
            Case "Col"
                dtb.Columns.Add("col", GetType(Integer))
                dtb.Columns.Add("number", GetType(Integer))
                ' The key slot depends on the list: yobi10 for 0, yobi20 for 1, and yobi30 for 2.
                Select Case sList
                    Case 0   'LineCodeSetup
                        For wCnt = 0 To pConfig_Cnt
                            dtb.Rows.Add(New Object() {CInt(IIf(Trim(pConfig(wCnt).M90_yobi10) = "", 0, pConfig(wCnt).M90_yobi10)), pConfig(wCnt).M90_number}) 'DataTableに値をセット
                        Next
                    Case 1   'COLUMN
                        For wCnt = 0 To pConfig_Cnt
                            dtb.Rows.Add(New Object() {CInt(IIf(Trim(pConfig(wCnt).M90_yobi20) = "", 0, pConfig(wCnt).M90_yobi20)), pConfig(wCnt).M90_number}) 'DataTableに値をセット
                        Next
                    Case 2
                        For wCnt = 0 To pConfig_Cnt
                            dtb.Rows.Add(New Object() {CInt(IIf(Trim(pConfig(wCnt).M90_yobi30) = "", 0, pConfig(wCnt).M90_yobi30)), pConfig(wCnt).M90_number}) 'DataTableに値をセット
                        Next
                End Select
                dtv = New DataView(dtb)           'DataViewのインスタンスを作成
                dtv.Sort = "col " & SortOrder & ",number ASC"    'Rowの並び順を変更（並べ替え）
                For wCnt = 0 To dtv.Count - 1
                    For iCnt = 0 To pConfig_Cnt
                        If CInt(dtv.Item(wCnt).Item(1)) = pConfig(iCnt).M90_number Then
                            rConfig(Cnt) = pConfig(iCnt)
                            Cnt = Cnt + 1
                            Exit For
                        End If
                    Next
                Next
            Case "Excel"
                dtb.Columns.Add("Excel", GetType(Integer))
                dtb.Columns.Add("number", GetType(Integer))

                ' The key slots are yobi15, yobi25 and yobi35 for lists 0, 1 and 2.
                Select Case sList
                    Case 0   'LineCodeSetup
                        For wCnt = 0 To pConfig_Cnt
                            dtb.Rows.Add(New Object() {CInt(IIf(Trim(pConfig(wCnt).M90_yobi15) = "", 0, pConfig(wCnt).M90_yobi15)), pConfig(wCnt).M90_number}) 'DataTableに値をセット
                        Next
                    Case 1   'COLUMN
                        For wCnt = 0 To pConfig_Cnt
                            dtb.Rows.Add(New Object() {CInt(IIf(Trim(pConfig(wCnt).M90_yobi25) = "", 0, pConfig(wCnt).M90_yobi25)), pConfig(wCnt).M90_number}) 'DataTableに値をセット
                        Next
                    Case 2
                        For wCnt = 0 To pConfig_Cnt
                            dtb.Rows.Add(New Object() {CInt(IIf(Trim(pConfig(wCnt).M90_yobi35) = "", 0, pConfig(wCnt).M90_yobi35)), pConfig(wCnt).M90_number}) 'DataTableに値をセット
                        Next
                End Select
                dtv = New DataView(dtb)           'DataViewのインスタンスを作成
                dtv.Sort = "Excel " & SortOrder & ",number ASC"    'Rowの並び順を変更（並べ替え）
                For wCnt = 0 To dtv.Count - 1
                    For iCnt = 0 To pConfig_Cnt
                        If CInt(dtv.Item(wCnt).Item(1)) = pConfig(iCnt).M90_number Then
                            rConfig(Cnt) = pConfig(iCnt)
                            Cnt = Cnt + 1
                            Exit For
                        End If
                    Next
                Next

            Case "InputYesNo"
                dtb.Columns.Add("InputYesNo", GetType(Integer))
                dtb.Columns.Add("number", GetType(Integer))
                ' Only list 2 has a key (yobi33). Lists 0 and 1 add no rows, so nothing is copied
                ' and rConfig keeps its old content.
                Select Case sList
                    Case 2      '入力項目(Detail)
                        For wCnt = 0 To pConfig_Cnt
                            dtb.Rows.Add(New Object() {CInt(IIf(Trim(pConfig(wCnt).M90_yobi33) = "", 0, pConfig(wCnt).M90_yobi33)), pConfig(wCnt).M90_number}) 'DataTableに値をセット
                        Next
                    Case 0      'レコード名 項目
                    Case 1      'レコード名 項目
                End Select
                dtv = New DataView(dtb)           'DataViewのインスタンスを作成
                dtv.Sort = "InputYesNo " & SortOrder & ",number ASC"    'Rowの並び順を変更（並べ替え）
                For wCnt = 0 To dtv.Count - 1
                    For iCnt = 0 To pConfig_Cnt
                        If CInt(dtv.Item(wCnt).Item(1)) = pConfig(iCnt).M90_number Then
                            rConfig(Cnt) = pConfig(iCnt)
                            Cnt = Cnt + 1
                            Exit For
                        End If
                    Next
                Next
                '04/27 追加分
            Case "Length"
                dtb.Columns.Add("Length", GetType(Integer))
                dtb.Columns.Add("number", GetType(Integer))
                ' Only list 2 has a key (yobi36); lists 0 and 1 copy nothing, as in the case
                ' above.
                Select Case sList
                    Case 2      '入力項目(Detail)
                        For wCnt = 0 To pConfig_Cnt
                            ' A blank yobi36 is overwritten with '0' in pConfig itself. A ByVal
                            ' array parameter still refers to the caller's array, so the caller
                            ' sees this change.
                            If Trim(pConfig(wCnt).M90_yobi36) = "" Then
                                pConfig(wCnt).M90_yobi36 = 0
                            End If
                            ' After the assignment above the blank test can no longer be true, so
                            ' the key is simply CInt of yobi36.
                            dtb.Rows.Add(New Object() {CInt(IIf(Trim(pConfig(wCnt).M90_yobi36) = "", 0, pConfig(wCnt).M90_yobi36)), pConfig(wCnt).M90_number}) 'DataTableに値をセット
                        Next
                    Case 0      'レコード名 項目
                    Case 1      'レコード名 項目
                End Select
                dtv = New DataView(dtb)           'DataViewのインスタンスを作成
                dtv.Sort = "Length " & SortOrder & ",number ASC"    'Rowの並び順を変更（並べ替え）
                For wCnt = 0 To dtv.Count - 1
                    For iCnt = 0 To pConfig_Cnt
                        If CInt(dtv.Item(wCnt).Item(1)) = pConfig(iCnt).M90_number Then
                            rConfig(Cnt) = pConfig(iCnt)
                            Cnt = Cnt + 1
                            Exit For
                        End If
                    Next
                Next
        End Select

    End Sub

    '機能　　:配列の初期値（ConfigSelectの優先度により初期値を読み込めない時、マニュアルで初期値を読み込む）
    '引数（IN):configname-WSEM種別
    '        :  number-行数
    '戻り値　:初期値
    ''' <summary>
    '''19配列の初期値読込み・・・
    ''' </summary>
    ''' <param name="configname">WSEM種別</param>
    ''' <param name="number">行数</param>
    ''' <returns>初期値</returns>
    ''' <remarks></remarks>
    Public Function Dat_Defalut(ByRef configname As String, ByVal Config_Cnt As Short, ByVal Back_Config() As ClassConfig.TYPE_Config, Optional ByRef number As Integer = 0) As String
        ' Linear search of Back_Config(0 to Config_Cnt) for the first entry whose configname
        ' matches after Trim on both sides and whose number equals number; it returns that entry's
        ' value, or an empty string. The parameters hide the class fields, so the caller decides
        ' which array is searched. With Config_Cnt -1 the loop is skipped; configname and number
        ' are ByRef but only read.
        Dim wCnt As Integer
        Dat_Defalut = ""
        For wCnt = 0 To Config_Cnt
            If Trim(configname) = Trim(Back_Config(wCnt).M90_configname) And number = Back_Config(wCnt).M90_number Then
                Dat_Defalut = Back_Config(wCnt).M90_value
                Exit For
            End If
        Next
    End Function
    '2017/12/20 DatDefaltにyobiの項目(yobi1等項目名)を追加したもの
    Public Function Dat_Defalut_Array(ByVal configname As String, ByVal number As Integer, ByVal colname As String, ByVal Config_Cnt As Short, ByVal Back_Config() As ClassConfig.TYPE_Config, ByVal Point As Short, Optional ByVal subname As String = "") As String
        ' Finds the first entry for configname and number as Dat_Defalut does, then returns the
        ' slot named by colname. The Select on subname accepts only an empty subname or 利用者; for
        ' any other subname the result stays empty, although the search still stops at the
        ' matching entry.
        Dim wCnt As Integer
        Dat_Defalut_Array = ""
        For wCnt = 0 To Config_Cnt
            If Trim(configname) = Trim(Back_Config(wCnt).M90_configname) And number = Back_Config(wCnt).M90_number Then
                ' A colname with no Case here never reaches an Exit For. The search then goes on
                ' through later entries, and the result stays empty.
                Select Case colname
                    ' Returns the number itself converted from Decimal to text; for example, 3
                    ' gives '3'.
                    Case "No"
                        Select Case subname
                            Case Is = "", "利用者"
                                Dat_Defalut_Array = Back_Config(wCnt).M90_number
                        End Select
                        Exit For
                    ' Several names read the same slot: Col and 明細行数 both return yobi1, and Wd,
                    ' 明細行高さ and 合計行高さ all return yobi2. Which meaning applies depends on the row
                    ' being read.
                    Case "Col"
                        Select Case subname
                            Case Is = "", "利用者"
                                Dat_Defalut_Array = Back_Config(wCnt).M90_yobi1
                        End Select
                        Exit For
                    Case "Wd"
                        Select Case subname
                            Case Is = "", "利用者"
                                Dat_Defalut_Array = Back_Config(wCnt).M90_yobi2
                        End Select
                        Exit For
                    Case "使用"
                        Select Case subname
                            Case Is = "", "利用者"
                                ' Point picks an alternative slot for a few names: for 使用, Point 1
                                ' gives yobi2 and any other value gives yobi3. The same pattern
                                ' holds for Ent (yobi3 or yobi5), 入力 (yobi4 or yobi6), 配置 (yobi5
                                ' or yobi9) and FontName (yobi7 or yobi3).
                                Select Case Point
                                    Case 0
                                        Dat_Defalut_Array = Back_Config(wCnt).M90_yobi3
                                    Case 1
                                        Dat_Defalut_Array = Back_Config(wCnt).M90_yobi2
                                    Case Else
                                        Dat_Defalut_Array = Back_Config(wCnt).M90_yobi3
                                End Select
                        End Select
                        Exit For
                    Case "Ttl"
                        Select Case subname
                            Case Is = "", "利用者"
                                Dat_Defalut_Array = Back_Config(wCnt).M90_yobi4
                        End Select

                        Exit For
                    Case "Ent"
                        Select Case subname
                            Case Is = "", "利用者"
                                Select Case Point
                                    Case 0
                                        Dat_Defalut_Array = Back_Config(wCnt).M90_yobi5
                                    Case 1
                                        Dat_Defalut_Array = Back_Config(wCnt).M90_yobi3
                                    Case Else
                                        Dat_Defalut_Array = Back_Config(wCnt).M90_yobi5
                                End Select
                        End Select

                        Exit For
                    Case "入力"
                        Select Case subname
                            Case Is = "", "利用者"
                                Select Case Point
                                    Case 0
                                        Dat_Defalut_Array = Back_Config(wCnt).M90_yobi6
                                    Case 1
                                        Dat_Defalut_Array = Back_Config(wCnt).M90_yobi4
                                    Case Else
                                        Dat_Defalut_Array = Back_Config(wCnt).M90_yobi6
                                End Select
                        End Select

                        Exit For
                    ' Excel reads yobi6, the same slot that 入力 reads when Point is not 1.
                    Case "Excel"
                        Select Case subname
                            Case Is = "", "利用者"
                                Dat_Defalut_Array = Back_Config(wCnt).M90_yobi6
                        End Select
                        Exit For
                    Case "Mode"
                        Select Case subname
                            Case Is = "", "利用者"
                                Dat_Defalut_Array = Back_Config(wCnt).M90_yobi7
                        End Select
                        Exit For
                    Case "編集"
                        Select Case subname
                            Case Is = "", "利用者"
                                Dat_Defalut_Array = Back_Config(wCnt).M90_yobi8
                        End Select
                        Exit For
                    Case "配置"
                        Select Case subname
                            Case Is = "", "利用者"
                                Select Case Point
                                    Case 0
                                        Dat_Defalut_Array = Back_Config(wCnt).M90_yobi9
                                    Case 1
                                        Dat_Defalut_Array = Back_Config(wCnt).M90_yobi5
                                    Case Else
                                        Dat_Defalut_Array = Back_Config(wCnt).M90_yobi9
                                End Select
                        End Select
                        Exit For
                    Case "Ser"
                        Select Case subname
                            Case Is = "", "利用者"
                                Dat_Defalut_Array = Back_Config(wCnt).M90_yobi10
                        End Select
                        Exit For
                    Case "分類設定"
                        Select Case subname
                            Case Is = "", "利用者"
                                Dat_Defalut_Array = Back_Config(wCnt).M90_yobi20
                        End Select
                        Exit For
                    Case "値"
                        Select Case subname
                            Case Is = "", "利用者"
                                Dat_Defalut_Array = Back_Config(wCnt).M90_value
                        End Select
                        Exit For
                    Case "明細行数"
                        Select Case subname
                            Case Is = "", "利用者"
                                Dat_Defalut_Array = Back_Config(wCnt).M90_yobi1
                        End Select
                        Exit For
                    Case "明細行高さ"
                        Select Case subname
                            Case Is = "", "利用者"
                                Dat_Defalut_Array = Back_Config(wCnt).M90_yobi2
                        End Select
                        Exit For
                    Case "合計Grid高さ"
                        Select Case subname
                            Case Is = "", "利用者"
                                Dat_Defalut_Array = Back_Config(wCnt).M90_yobi7
                        End Select
                        Exit For
                    Case "合計行高さ"
                        Select Case subname
                            Case Is = "", "利用者"
                                Dat_Defalut_Array = Back_Config(wCnt).M90_yobi2
                        End Select
                        Exit For
                    Case "横明細G"
                        Select Case subname
                            Case Is = "", "利用者"
                                Dat_Defalut_Array = Back_Config(wCnt).M90_yobi13
                        End Select
                        Exit For
                    Case "横明細GCNT"
                        Select Case subname
                            Case Is = "", "利用者"
                                Dat_Defalut_Array = Back_Config(wCnt).M90_yobi14
                        End Select
                        Exit For
                    Case "FontName"
                        Select Case subname
                            Case Is = "", "利用者"
                                Select Case Point
                                    Case 0
                                        Dat_Defalut_Array = Back_Config(wCnt).M90_yobi3
                                    Case 1
                                        Dat_Defalut_Array = Back_Config(wCnt).M90_yobi7
                                    Case Else
                                        Dat_Defalut_Array = Back_Config(wCnt).M90_yobi3
                                End Select
                        End Select

                        Exit For
                    Case "FontSize"
                        Select Case subname
                            Case Is = "", "利用者"
                                Dat_Defalut_Array = Back_Config(wCnt).M90_yobi4
                        End Select
                        Exit For
                    Case "FormHeight"
                        Select Case subname
                            Case Is = "", "利用者"
                                Dat_Defalut_Array = Back_Config(wCnt).M90_yobi5
                        End Select
                        Exit For
                    Case "FormWidth"
                        Select Case subname
                            Case Is = "", "利用者"
                                Dat_Defalut_Array = Back_Config(wCnt).M90_yobi6
                        End Select
                        Exit For
                    Case "USB接続number"
                        Select Case subname
                            Case Is = "", "利用者"
                                Dat_Defalut_Array = Back_Config(wCnt).M90_yobi7
                        End Select
                        Exit For
                    Case "図面縮小率W"
                        Select Case subname
                            Case Is = "", "利用者"
                                Dat_Defalut_Array = Back_Config(wCnt).M90_yobi10
                        End Select
                        Exit For
                    Case "図面縮小率S"
                        Select Case subname
                            Case Is = "", "利用者"
                                Dat_Defalut_Array = Back_Config(wCnt).M90_yobi11
                        End Select
                        Exit For
                    Case "アイコン高さ"
                        Select Case subname
                            Case Is = "", "利用者"
                                Dat_Defalut_Array = Back_Config(wCnt).M90_yobi14
                        End Select
                        Exit For
                    Case "アイコン幅"
                        Select Case subname
                            Case Is = "", "利用者"
                                Dat_Defalut_Array = Back_Config(wCnt).M90_yobi15
                        End Select
                        Exit For
                    Case "備考"
                        Select Case subname
                            Case Is = "", "利用者"
                                Dat_Defalut_Array = Back_Config(wCnt).M90_remarks
                        End Select
                        Exit For
                    Case "SleepTime"
                        Select Case subname
                            Case Is = "", "利用者"
                                Dat_Defalut_Array = Back_Config(wCnt).M90_yobi18
                        End Select
                        Exit For
                    Case "DspCount"
                        Select Case subname
                            Case Is = "", "利用者"
                                Dat_Defalut_Array = Back_Config(wCnt).M90_yobi19
                        End Select
                        Exit For
                End Select
            End If
        Next
    End Function
    ''' <summary>
    '''19.配列の初期値読込み・・・
    ''' </summary>
    ''' <param name="configname">WSEM種別</param>
    ''' <param name="number">行数</param>
    ''' <returns>初期値</returns>
    ''' <remarks></remarks>
    Public Function Dat_Defalut_SQL(ByVal configname As String, ByVal number As Integer, ByVal colname As String, ByVal Config_Cnt As Short, ByVal Back_Config() As ClassConfig.TYPE_Config) As String
        ' Same search as Dat_Defalut_Array, but every result is trimmed, so a NULL column read as
        ' ' ' comes back empty. An empty colname returns value. Letters A to J take five
        ' consecutive yobi slots each: Sql at 5k+1, Typ at 5k+2 and 未使用1 to 3 at 5k+3 to 5k+5,
        ' where k is 0 for A. For example, SqlC is yobi11 and 未使用J3 is yobi50.
        Dim wCnt As Integer
        Dat_Defalut_SQL = ""
        For wCnt = 0 To Config_Cnt
            If Trim(configname) = Trim(Back_Config(wCnt).M90_configname) And number = Back_Config(wCnt).M90_number Then
                ' An unknown colname never reaches Exit For, so the rest of the array is still
                ' scanned and an empty string is returned.
                Select Case colname
                    Case ""
                        Dat_Defalut_SQL = Trim(Back_Config(wCnt).M90_value)
                        Exit For
                    Case "SqlA"
                        Dat_Defalut_SQL = Trim(Back_Config(wCnt).M90_yobi1)
                        Exit For
                    Case "TypA"
                        Dat_Defalut_SQL = Trim(Back_Config(wCnt).M90_yobi2)
                        Exit For
                    Case "未使用A1"
                        Dat_Defalut_SQL = Trim(Back_Config(wCnt).M90_yobi3)
                        Exit For
                    Case "未使用A2"
                        Dat_Defalut_SQL = Trim(Back_Config(wCnt).M90_yobi4)
                        Exit For
                    Case "未使用A3"
                        Dat_Defalut_SQL = Trim(Back_Config(wCnt).M90_yobi5)
                        Exit For
                    Case "SqlB"
                        Dat_Defalut_SQL = Trim(Back_Config(wCnt).M90_yobi6)
                        Exit For
                    Case "TypB"
                        Dat_Defalut_SQL = Trim(Back_Config(wCnt).M90_yobi7)
                        Exit For
                    Case "未使用B1"
                        Dat_Defalut_SQL = Trim(Back_Config(wCnt).M90_yobi8)
                        Exit For
                    Case "未使用B2"
                        Dat_Defalut_SQL = Trim(Back_Config(wCnt).M90_yobi9)
                        Exit For
                    Case "未使用B3"
                        Dat_Defalut_SQL = Trim(Back_Config(wCnt).M90_yobi10)
                        Exit For
                    Case "SqlC"
                        Dat_Defalut_SQL = Trim(Back_Config(wCnt).M90_yobi11)
                        Exit For
                    Case "TypC"
                        Dat_Defalut_SQL = Trim(Back_Config(wCnt).M90_yobi12)
                        Exit For
                    Case "未使用C1"
                        Dat_Defalut_SQL = Trim(Back_Config(wCnt).M90_yobi13)
                        Exit For
                    Case "未使用C2"
                        Dat_Defalut_SQL = Trim(Back_Config(wCnt).M90_yobi14)
                        Exit For
                    Case "未使用C3"
                        Dat_Defalut_SQL = Trim(Back_Config(wCnt).M90_yobi15)
                        Exit For
                    Case "SqlD"
                        Dat_Defalut_SQL = Trim(Back_Config(wCnt).M90_yobi16)
                        Exit For
                    Case "TypD"
                        Dat_Defalut_SQL = Trim(Back_Config(wCnt).M90_yobi17)
                        Exit For
                    Case "未使用D1"
                        Dat_Defalut_SQL = Trim(Back_Config(wCnt).M90_yobi18)
                        Exit For
                    Case "未使用D2"
                        Dat_Defalut_SQL = Trim(Back_Config(wCnt).M90_yobi19)
                        Exit For
                    Case "未使用D3"
                        Dat_Defalut_SQL = Trim(Back_Config(wCnt).M90_yobi20)
                        Exit For
                    Case "SqlE"
                        Dat_Defalut_SQL = Trim(Back_Config(wCnt).M90_yobi21)
                        Exit For
                    Case "TypE"
                        Dat_Defalut_SQL = Trim(Back_Config(wCnt).M90_yobi22)
                        Exit For
                    Case "未使用E1"
                        Dat_Defalut_SQL = Trim(Back_Config(wCnt).M90_yobi23)
                        Exit For
                    Case "未使用E2"
                        Dat_Defalut_SQL = Trim(Back_Config(wCnt).M90_yobi24)
                        Exit For
                    Case "未使用E3"
                        Dat_Defalut_SQL = Trim(Back_Config(wCnt).M90_yobi25)
                        Exit For
                    Case "SqlF"
                        Dat_Defalut_SQL = Trim(Back_Config(wCnt).M90_yobi26)
                        Exit For
                    Case "TypF"
                        Dat_Defalut_SQL = Trim(Back_Config(wCnt).M90_yobi27)
                        Exit For
                    Case "未使用F1"
                        Dat_Defalut_SQL = Trim(Back_Config(wCnt).M90_yobi28)
                        Exit For
                    Case "未使用F2"
                        Dat_Defalut_SQL = Trim(Back_Config(wCnt).M90_yobi29)
                        Exit For
                    Case "未使用F3"
                        Dat_Defalut_SQL = Trim(Back_Config(wCnt).M90_yobi30)
                        Exit For
                    Case "SqlG"
                        Dat_Defalut_SQL = Trim(Back_Config(wCnt).M90_yobi31)
                        Exit For
                    Case "TypG"
                        Dat_Defalut_SQL = Trim(Back_Config(wCnt).M90_yobi32)
                        Exit For
                    Case "未使用G1"
                        Dat_Defalut_SQL = Trim(Back_Config(wCnt).M90_yobi33)
                        Exit For
                    Case "未使用G2"
                        Dat_Defalut_SQL = Trim(Back_Config(wCnt).M90_yobi34)
                        Exit For
                    Case "未使用G3"
                        Dat_Defalut_SQL = Trim(Back_Config(wCnt).M90_yobi35)
                        Exit For
                    Case "SqlH"
                        Dat_Defalut_SQL = Trim(Back_Config(wCnt).M90_yobi36)
                        Exit For
                    Case "TypH"
                        Dat_Defalut_SQL = Trim(Back_Config(wCnt).M90_yobi37)
                        Exit For
                    Case "未使用H1"
                        Dat_Defalut_SQL = Trim(Back_Config(wCnt).M90_yobi38)
                        Exit For
                    Case "未使用H2"
                        Dat_Defalut_SQL = Trim(Back_Config(wCnt).M90_yobi39)
                        Exit For
                    Case "未使用H3"
                        Dat_Defalut_SQL = Trim(Back_Config(wCnt).M90_yobi40)
                        Exit For
                    Case "SqlI"
                        Dat_Defalut_SQL = Trim(Back_Config(wCnt).M90_yobi41)
                        Exit For
                    Case "TypI"
                        Dat_Defalut_SQL = Trim(Back_Config(wCnt).M90_yobi42)
                        Exit For
                    Case "未使用I1"
                        Dat_Defalut_SQL = Trim(Back_Config(wCnt).M90_yobi43)
                        Exit For
                    Case "未使用I2"
                        Dat_Defalut_SQL = Trim(Back_Config(wCnt).M90_yobi44)
                        Exit For
                    Case "未使用I3"
                        Dat_Defalut_SQL = Trim(Back_Config(wCnt).M90_yobi45)
                        Exit For
                    Case "SqlJ"
                        Dat_Defalut_SQL = Trim(Back_Config(wCnt).M90_yobi46)
                        Exit For
                    Case "TypJ"
                        Dat_Defalut_SQL = Trim(Back_Config(wCnt).M90_yobi47)
                        Exit For
                    Case "未使用J1"
                        Dat_Defalut_SQL = Trim(Back_Config(wCnt).M90_yobi48)
                        Exit For
                    Case "未使用J2"
                        Dat_Defalut_SQL = Trim(Back_Config(wCnt).M90_yobi49)
                        Exit For
                    Case "未使用J3"
                        Dat_Defalut_SQL = Trim(Back_Config(wCnt).M90_yobi50)
                        Exit For
                End Select

            End If
        Next
    End Function

    ''' <summary>
    ''' 縦Grid列位置と列幅を求める
    ''' </summary>
    ''' <param name="wk_PG">検索するプログラムname</param>
    ''' <param name="Col_Tbl">値を取得するカラムのindex</param>
    Public Sub Row_ConfigInt(ByVal wk_PG As String, ByVal Config_Cnt As Short, ByVal Back_Config() As ClassConfig.TYPE_Config, ByVal colname As String, ByRef Col_Tbl() As Integer, Optional ByVal Point As Short = 0)
        ' Recreates Col_Tbl with indexes 0 to Config_Cnt + 1. Slot k gets Val of the colname slot
        ' of wk_PG's row with number k, while slot 0 is left at 0; the number-0 row is what
        ' ConfigInt, ConfigStr and ConfigDec read. Val reads leading digits, so 120px gives 120,
        ' and a blank value or missing row gives 0.
        Dim wCnt As Integer

        ReDim Col_Tbl(Config_Cnt + 1)
        For wCnt = 1 To Config_Cnt + 1
            ' Each call rescans the whole array. The loop runs one past Config_Cnt, so with
            ' Config_Cnt 3 it asks for numbers 1 to 4.
            Col_Tbl(wCnt) = Val(Dat_Defalut_Array(wk_PG, wCnt, colname, Config_Cnt, Back_Config, Point))
        Next
    End Sub
    ''' <summary>
    ''' Text version of Row_ConfigInt with the same index range; values are not converted, and a
    ''' missing row gives an empty string.
    ''' </summary>
    Public Sub Row_ConfigStr(ByVal wk_PG As String, ByVal Config_Cnt As Short, ByVal Back_Config() As ClassConfig.TYPE_Config, ByVal colname As String, ByRef Col_Tbl() As String, Optional ByVal Point As Short = 0)
        Dim wCnt As Integer

        ReDim Col_Tbl(Config_Cnt + 1)
        For wCnt = 1 To Config_Cnt + 1
            Col_Tbl(wCnt) = Dat_Defalut_Array(wk_PG, wCnt, colname, Config_Cnt, Back_Config, Point)
        Next
    End Sub
    ''' <summary>
    ''' Unlike the two above, Col_Tbl is fixed at 0 to 999 and indexed by Col_Pos(k) instead of k,
    ''' for numbers 1 to Config_Cnt only. With Col_Pos(1) = 5 and Col_Pos(2) = 3, number 1 lands in
    ''' slot 5 and number 2 in slot 3. Positions must lie in 0 to 999, and when two numbers share a
    ''' position, the later one wins.
    ''' </summary>
    Public Sub Row_ConfigIntCol(ByVal wk_PG As String, ByVal Config_Cnt As Short, ByVal Back_Config() As ClassConfig.TYPE_Config, ByVal colname As String, ByVal Col_Pos() As Integer, ByRef Col_Tbl() As Integer, Optional ByVal Point As Short = 0)
        Dim wCnt As Integer

        ReDim Col_Tbl(999)
        For wCnt = 1 To Config_Cnt
            Col_Tbl(Col_Pos(wCnt)) = Val(Dat_Defalut_Array(wk_PG, wCnt, colname, Config_Cnt, Back_Config, Point))
        Next
    End Sub
    ''' <summary>
    ''' Matches configname against yobi1, not against M90_configname, together with number. It
    ''' returns the untrimmed value of the first match, or Def_Value when no entry matches or
    ''' Config_Cnt is -1.
    ''' </summary>
    Public Function DataGridView_Config(ByVal configname As String, ByVal number As Integer, ByVal Config_Cnt As Short, ByVal Back_Config() As ClassConfig.TYPE_Config, ByVal Def_Value As String) As String
        Dim wCnt As Integer
        DataGridView_Config = Def_Value
        For wCnt = 0 To Config_Cnt
            If Trim(configname) = Trim(Back_Config(wCnt).M90_yobi1) And Back_Config(wCnt).M90_number = number Then
                DataGridView_Config = Back_Config(wCnt).M90_value
                Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' Returns the highest Col_場所 among indexes 1 to Config_Cnt whose Col_使用 is 1, capped at 654
    ''' and never below 0. For example, flags 1, 0, 1 with places 10, 700, 20 give 20; if the second
    ''' flag were 1, the result would be 654.
    ''' </summary>
    Public Function Row_Count(ByVal Col_使用() As Integer, ByVal Col_場所() As Integer, ByVal Config_Cnt As Short) As Integer
        Dim max As Integer = 0
        Dim wCnt As Integer

        For wCnt = 1 To Config_Cnt
            If Col_使用(wCnt) = 1 Then
                If Col_場所(wCnt) > max Then
                    max = Col_場所(wCnt)
                End If
            End If
        Next

        If max > 654 Then
            Row_Count = 654
        Else
            Row_Count = max
        End If
    End Function

    ''' <summary>
    ''' Zero-based counterpart of Row_Count: it scans indexes 0 to tblCount - 1 with the same 654
    ''' cap, so tblCount 0 returns 0.
    ''' </summary>
    Public Function GetMaxColNumber(ByVal useFlg() As Integer, ByVal excelColNumber() As Integer, ByVal tblCount As Integer) As Integer
        Dim max As Integer = 0
        Dim wCnt As Integer

        For wCnt = 0 To tblCount - 1
            If useFlg(wCnt) = 1 Then
                If excelColNumber(wCnt) > max Then
                    max = excelColNumber(wCnt)
                End If
            End If
        Next

        If max > 654 Then
            GetMaxColNumber = 654
        Else
            GetMaxColNumber = max
        End If
    End Function
    ''' <summary>
    ''' Starts with Ini_Value and replaces it only if wk_PG has a row with number 0. When such a row
    ''' exists, Val of the chosen slot is used even if that slot is blank, so a present but empty
    ''' setting yields 0, not Ini_Value. Dat_Defalut_Array repeats the search with an empty subname.
    ''' </summary>
    Public Sub ConfigInt(ByVal wk_PG As String, ByVal Config_Cnt As Short, ByVal Back_Config() As ClassConfig.TYPE_Config, ByVal colname As String, ByVal Ini_Value As Integer, ByRef Col_Value As Integer, Optional ByVal Point As Short = 0)
        Dim wCnt As Integer

        Col_Value = Ini_Value
        For wCnt = 0 To Config_Cnt
            If Trim(wk_PG) = Trim(Back_Config(wCnt).M90_configname) And Back_Config(wCnt).M90_number = 0 Then
                Col_Value = Val(Dat_Defalut_Array(wk_PG, 0, colname, Config_Cnt, Back_Config, Point))
                Exit For
            End If
        Next
    End Sub


    ''' <summary>
    ''' Same rule as ConfigInt, for text: an existing number-0 row replaces Ini_Value even when the
    ''' slot, or an unknown colname, gives an empty string.
    ''' </summary>
    Public Sub ConfigStr(ByVal wk_PG As String, ByVal Config_Cnt As Short, ByVal Back_Config() As ClassConfig.TYPE_Config, ByVal colname As String, ByVal Ini_Value As String, ByRef Col_Value As String, Optional ByVal Point As Short = 0)
        Dim wCnt As Integer

        Col_Value = Ini_Value
        For wCnt = 0 To Config_Cnt
            If Trim(wk_PG) = Trim(Back_Config(wCnt).M90_configname) And Back_Config(wCnt).M90_number = 0 Then
                Col_Value = Dat_Defalut_Array(wk_PG, 0, colname, Config_Cnt, Back_Config, Point)
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same rule as ConfigInt; Val returns a Double, which is converted to Decimal on assignment.
    ''' </summary>
    Public Sub ConfigDec(ByVal wk_PG As String, ByVal Config_Cnt As Short, ByVal Back_Config() As ClassConfig.TYPE_Config, ByVal colname As String, ByVal Ini_Value As Decimal, ByRef Col_Value As Decimal, Optional ByVal Point As Short = 0)
        Dim wCnt As Integer

        Col_Value = Ini_Value
        For wCnt = 0 To Config_Cnt
            If Trim(wk_PG) = Trim(Back_Config(wCnt).M90_configname) And Back_Config(wCnt).M90_number = 0 Then
                Col_Value = Val(Dat_Defalut_Array(wk_PG, 0, colname, Config_Cnt, Back_Config, Point))
                Exit For
            End If
        Next
    End Sub

    '設定マスター構造体
    Public Structure TYPE_Config
        ''' <summary>
        ''' One M90_Config row. It is a value type, so copies are made when it is passed or
        ''' returned. Its field order follows neither the table nor the ps_ positions; every mapping
        ''' in this class names the fields explicitly.
        ''' </summary>
        Public M90_configname As String
        ''' <summary>
        ''' Compared with Integer arguments in the lookups, so an entry with a fractional number
        ''' never matches any requested row number there.
        ''' </summary>
        Public M90_number As Decimal
        Public M90_value As String
        Public M90_remarks As String
        Public M90_devicechange As String
        Public M90_yobi1 As String
        Public M90_yobi2 As String
        Public M90_yobi3 As String
        Public M90_yobi4 As String
        Public M90_yobi5 As String
        Public M90_yobi6 As String
        Public M90_yobi7 As String
        Public M90_yobi8 As String
        Public M90_yobi9 As String
        Public M90_yobi10 As String
        Public M90_yobi11 As String
        Public M90_yobi12 As String
        Public M90_yobi13 As String
        Public M90_yobi14 As String
        Public M90_yobi15 As String
        Public M90_yobi16 As String
        Public M90_yobi17 As String
        Public M90_yobi18 As String
        Public M90_yobi19 As String
        Public M90_yobi20 As String
        Public M90_yobi21 As String
        Public M90_yobi22 As String
        Public M90_yobi23 As String
        Public M90_yobi24 As String
        Public M90_yobi25 As String
        Public M90_yobi26 As String
        Public M90_yobi27 As String
        Public M90_yobi28 As String
        Public M90_yobi29 As String
        Public M90_yobi30 As String
        Public M90_yobi31 As String
        Public M90_yobi32 As String
        Public M90_yobi33 As String
        Public M90_yobi34 As String
        Public M90_yobi35 As String
        Public M90_yobi36 As String
        Public M90_yobi37 As String
        Public M90_yobi38 As String
        Public M90_yobi39 As String
        Public M90_yobi40 As String
        Public M90_yobi41 As String
        Public M90_yobi42 As String
        Public M90_yobi43 As String
        Public M90_yobi44 As String
        Public M90_yobi45 As String
        Public M90_yobi46 As String
        Public M90_yobi47 As String
        Public M90_yobi48 As String
        Public M90_yobi49 As String
        Public M90_yobi50 As String
        Public M90_adddate As String
        Public M90_addid As String
        Public M90_updatedate As String
        Public M90_updateid As String
        ''' <summary>
        ''' Key used by ConfigUpdate_Open, ConfigDelete and case 22 of ConfigSelect to address rows;
        ''' it is written to SQL as a bare numeric literal.
        ''' </summary>
        Public M90_line As Decimal
        Public M90_addterminal As String
        Public M90_updateterminal As String
    End Structure
End Class
