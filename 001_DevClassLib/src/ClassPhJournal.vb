' Reads, inserts and edits rows of the M60_PhJournal table through ADO, carrying each row as a
' Type_PhJournal value with 22 named text fields, 31 spare fields and 6 registration fields.
' PhJournalGetRows fills Back_PhJournal from a SELECT chosen by a mode number and the search
' values in KeyD_PhJournal, and the count, bound and indexed getters then read that array. Editing
' takes two calls in order: PhoneJournalUpdate_Open leaves the connection and an editable
' recordset open, and PhoneJournalUpdate writes the values and then disconnects. All database
' methods share the Cnn field, connected and disconnected through ClassDB, and column positions
' follow the order set in PhoneFieldSet.
Imports System.Windows
Imports System.Windows.Forms

Public Class ClassPhJournal

    ''' <summary>
    ''' Scratch buffer that each SQL-building method starts afresh with a plain assignment, so no
    ''' method depends on text left by another.
    ''' </summary>
    Private SqlCmd As String
    ''' <summary>
    ''' Shared by PhJournalGetRows for reading and PhoneInsert for running the INSERT;
    ''' PhJournalGetRows closes it on every path after a successful open.
    ''' </summary>
    Private RecSetPhone As New ADODB.Recordset
    ''' <summary>
    ''' Connected by ClassDB.DB_Connect and released by DB_Disconnect inside each method, except
    ''' that a successful PhoneJournalUpdate_Open leaves it connected for PhoneJournalUpdate.
    ''' </summary>
    Private Cnn As ADODB.Connection
    Private HiKg As String
    Private HiKan As String
    ''' <summary>
    ''' Upper bound, not a count: ReDim x(30) gives 31 slots, yobi0 to yobi30, which occupy columns
    ''' 22 to 52, so registration fields start at 53; changing it means changing the fixed indexes
    ''' 53 to 58 and the FieldNames size as well.
    ''' </summary>
    Private Yobi_su As Integer = 30
    ''' <summary>
    ''' Filled by GetRows as (column, row), with columns in FieldNames order.
    ''' </summary>
    Private RowsArray(,) As Object
    ''' <summary>
    ''' Passed to GetRows so the returned columns come back in this fixed order, which the
    ''' hard-coded indexes in PhJournalGetRows rely on.
    ''' </summary>
    Private FieldNames() As Object

    'すべてのテーブルのフィールド項目をこれに入れるではかなわん！
    Structure Type_PhJournal
        'ヘッダー部
        Dim M60_delflg As String
        Dim M60_recordkey As String
        Dim M60_datatkbn As String

        '依頼内容部
        Dim M60_iraidepart As String         '依頼元(部)
        Dim M60_iraimanager As String        '依頼者(課)
        Dim M60_kiboudate As String          '希望日
        Dim M60_syurui As String             '種類
        Dim M60_building As String           '棟名
        Dim M60_roomname As String           '部屋名
        Dim M60_floor As String              '階

        '配布内容(担当者)部
        Dim M60_haifudepart As String        '配布先(部)
        Dim M60_occupation As String         '配布先(課)
        Dim M60_haifuname As String          '配布先(氏)
        Dim M60_post As String               '役職
        Dim M60_status As String             '状態
        Dim M60_phonebookname As String      '電話帳名
        Dim M60_kananame As String           'かな氏名
        Dim M60_mailaddress As String        'メールアドレス
        Dim M60_question As String           '質問
        Dim M60_answer As String             '回答
        Dim M60_remarks As String            '備考
        Dim M60_other As String              'その他

        '予備項目
        Dim M60_Yobi() As String '予備項目(Yobi_su)まで
        '登録情報
        Dim M60_AddDate As String 'YYYY/MM/DD
        Dim M60_AddId As String
        Dim M60_AddTerminal As String
        Dim M60_UpdateDate As String 'YYYY/MM/DD
        Dim M60_UpdateId As String
        Dim M60_UpdateTerminal As String
    End Structure

    '返却用の配列
    Public Back_PhJournal() As Type_PhJournal
    ''' <summary>
    ''' Search values for PhJournalGetRows: mode 0 reads M60_AddDate and mode 1 reads M60_recordkey.
    ''' </summary>
    Public KeyD_PhJournal As Type_PhJournal
    ''' <summary>
    ''' Holds the SELECT text of the last supported mode, set before the query runs, so it is
    ''' available even when the open fails.
    ''' </summary>
    Public BuiltSql As String
    ''' <summary>
    ''' Number of rows in Back_PhJournal as reported by GetRecordCount and GetPhone_UBound.
    ''' </summary>
    Private PhJournal_Count As Integer


    ''' <summary>
    ''' Builds the column list and allocates the spare array of KeyD_PhJournal, so GetFieldData and
    ''' SetFieldData, which read M60_Yobi.Length, can be used on it at once.
    ''' </summary>
    Public Sub New()
        PhoneFieldSet()
        ReDim KeyD_PhJournal.M60_Yobi(Yobi_su)
    End Sub

    ''' <summary>
    ''' Mode 0 searches from a registration date, mode 1 reads one record by key, and mode 2 reads
    ''' records whose yobi10 holds 未送信. Returns "OK" once a row has been mapped, and "NG" for an
    ''' unsupported mode, a failed query or an empty result; every path goes through EndSec so the
    ''' connection is released.
    ''' </summary>
    Public Function PhJournalGetRows(mode As Integer) As String
        PhJournalGetRows = "NG"

        Dim clsDB As New ClassDB
        Call clsDB.DB_Connect(Cnn, HiKg, HiKan)

        ' Clears the previous result so an empty or failed read leaves no stale records.
        Back_PhJournal = Nothing

        SqlCmd = "SELECT * FROM M60_PhJournal"
        Select Case mode
            Case 0 'KeyDataに設定された部門を対象にして呼ぶ（検索時）※KeydataのDelを既に逆さにしてある
                SqlCmd += " Where   recordkey <> 0 "
                ' AddDate is compared as text; with the fixed-width YYYY/MM/DD form noted on the
                ' field, text order matches date order.
                SqlCmd += " AND     AddDate   >= '" & SqlText(KeyD_PhJournal.M60_AddDate) & "'"
                SqlCmd += " AND     delflg = '0'"
                SqlCmd += " Order by  recordkey DESC "
            Case 1 'KeyDataに設定された部門を対象にして呼ぶ（更新開始時）
                ' SqlNumber turns a non-numeric key into NULL, and "recordkey = NULL" matches no
                ' row in SQL, so such a key ends as "NG" with a count of 0.
                SqlCmd += " WHERE   recordkey = " & SqlNumber(KeyD_PhJournal.M60_recordkey)
                SqlCmd += " AND     delflg = '0'"
            Case 2
                SqlCmd += " WHERE delflg = '0'"
                ' Mode 2 uses spare column yobi10 as a send status.
                SqlCmd += "   AND yobi10 = '未送信'"
                SqlCmd += " ORDER BY recordkey"
            Case Else
                MessageBox.Show($"読込モード {mode} はサポートされていません。最新のライブラリを使用してください。", "電話ジャーナルクラス", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                PhJournal_Count = 0
                ' Jumps past the query straight to the disconnect.
                GoTo EndSec
        End Select
        BuiltSql = SqlCmd

        Try
            ' Uses ADO's default cursor and lock, which is enough for reading all rows once.
            RecSetPhone.Open(SqlCmd, Cnn)
        Catch ex As Exception
            MessageBox.Show("問合せ情報を取得できませんでした。マスタ設定を確認してください。" & vbCrLf & ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name, MessageBoxButtons.OK, MessageBoxIcon.Error)
            PhJournal_Count = 0
            GoTo EndSec
        End Try

        Dim Cnt As Integer

        Try
            '値が空の時のエラー回避
            Erase RowsArray
            If RecSetPhone.EOF Then
                PhJournal_Count = 0
                RecSetPhone.Close()
                GoTo EndSec
            End If
            ' -1 reads all remaining rows; the first dimension is the column, the second the row.
            RowsArray = RecSetPhone.GetRows(-1, , FieldNames)
        Catch ex As Exception
            PhJournal_Count = 0
            RecSetPhone.Close()

            GoTo EndSec
        End Try
        Cnt = 0

        Dim RecCnt As Integer = UBound(RowsArray, 2)
        For Cnt = 0 To UBound(RowsArray, 2)
            Try
                ' Grows the result by one slot per row while keeping rows already mapped.
                ReDim Preserve Back_PhJournal(Cnt)
                '予備項目
                ReDim Back_PhJournal(Cnt).M60_Yobi(Yobi_su)

                'ヘッダー部
                Back_PhJournal(Cnt).M60_delflg = Type_Null(RowsArray(0, Cnt))
                ' Type_Null_Su turns NULL into 0, which becomes "0" when stored in the String
                ' field.
                Back_PhJournal(Cnt).M60_recordkey = Type_Null_Su(RowsArray(1, Cnt))
                Back_PhJournal(Cnt).M60_datatkbn = Type_Null_Su(RowsArray(2, Cnt))
                '依頼内容部
                Back_PhJournal(Cnt).M60_iraidepart = Type_Null(RowsArray(3, Cnt))        '依頼元(部)
                Back_PhJournal(Cnt).M60_iraimanager = Type_Null(RowsArray(4, Cnt))       '依頼者(課)
                Back_PhJournal(Cnt).M60_kiboudate = Type_Null(RowsArray(5, Cnt))         '希望日
                Back_PhJournal(Cnt).M60_syurui = Type_Null(RowsArray(6, Cnt))            '種類
                Back_PhJournal(Cnt).M60_building = Type_Null(RowsArray(7, Cnt))          '棟名
                Back_PhJournal(Cnt).M60_roomname = Type_Null(RowsArray(8, Cnt))          '部屋名
                Back_PhJournal(Cnt).M60_floor = Type_Null(RowsArray(9, Cnt))             '階
                '配布内容(担当者)部
                Back_PhJournal(Cnt).M60_haifudepart = Type_Null(RowsArray(10, Cnt))      '配布先(部)
                Back_PhJournal(Cnt).M60_occupation = Type_Null(RowsArray(11, Cnt))       '配布先(課)
                Back_PhJournal(Cnt).M60_haifuname = Type_Null(RowsArray(12, Cnt))        '配布先(氏)
                Back_PhJournal(Cnt).M60_post = Type_Null(RowsArray(13, Cnt))             '役職
                Back_PhJournal(Cnt).M60_status = Type_Null(RowsArray(14, Cnt))           '状態
                Back_PhJournal(Cnt).M60_phonebookname = Type_Null(RowsArray(15, Cnt))    '電話帳名
                Back_PhJournal(Cnt).M60_kananame = Type_Null(RowsArray(16, Cnt))         'かな氏名
                Back_PhJournal(Cnt).M60_mailaddress = Type_Null(RowsArray(17, Cnt))      'メールアドレス
                Back_PhJournal(Cnt).M60_question = Type_Null(RowsArray(18, Cnt))         '質問
                Back_PhJournal(Cnt).M60_answer = Type_Null(RowsArray(19, Cnt))           '回答
                Back_PhJournal(Cnt).M60_remarks = Type_Null(RowsArray(20, Cnt))          '備考
                Back_PhJournal(Cnt).M60_other = Type_Null(RowsArray(21, Cnt))            'その他
                '予備項目

                Dim i As Integer
                For i = 0 To Yobi_su
                    ' Column 22 + i maps yobi0 to column 22 and yobi30 to column 52.
                    Back_PhJournal(Cnt).M60_Yobi(i) = Type_Null(RowsArray(22 + i, Cnt))
                Next i
                '登録情報
                Back_PhJournal(Cnt).M60_AddDate = Type_Null(RowsArray(53, Cnt))
                Back_PhJournal(Cnt).M60_AddId = Type_Null(RowsArray(54, Cnt))
                Back_PhJournal(Cnt).M60_AddTerminal = Type_Null(RowsArray(55, Cnt))
                Back_PhJournal(Cnt).M60_UpdateDate = Type_Null(RowsArray(56, Cnt))
                Back_PhJournal(Cnt).M60_UpdateId = Type_Null(RowsArray(57, Cnt))
                Back_PhJournal(Cnt).M60_UpdateTerminal = Type_Null(RowsArray(58, Cnt))

                ' Set inside the loop, so the result becomes "OK" as soon as one row is mapped.
                PhJournalGetRows = "OK"
            Catch ex As Exception
                ' A mapping error reports 0 rows, so callers looping by GetRecordCount or
                ' GetPhone_UBound see none.
                PhJournal_Count = 0
                RecSetPhone.Close()

                GoTo EndSec
            End Try
        Next Cnt
        ' A For loop leaves its counter one past the last value: with rows 0 to 2, Cnt ends at 3,
        ' the row count.
        PhJournal_Count = Cnt

        RecSetPhone.Close()

EndSec:
        'DBの切断
        Call clsDB.DB_Disconnect(Cnn)
        clsDB = Nothing
    End Function


    ''' <summary>
    ''' ReDim without Preserve gives a fresh 31-slot array of Nothing, and the loop fills it with ""
    ''' so that Trim in GetFieldData and the SQL values in PhoneInsert see strings. The registration
    ''' fields are not touched here.
    ''' </summary>
    Public Sub PhoneJournalClear(ByRef targetPhoneRec As Type_PhJournal)
        '予備項目
        ReDim targetPhoneRec.M60_Yobi(Yobi_su)
        Dim i As Integer
        For i = 0 To Yobi_su
            targetPhoneRec.M60_Yobi(i) = ""
        Next i
        '電話帳
        'ヘッダー部
        targetPhoneRec.M60_delflg = ""
        ' recordkey gets "0", the same value Type_Null_Su gives a NULL key; mode 0 searches
        ' exclude key 0.
        targetPhoneRec.M60_recordkey = "0"
        targetPhoneRec.M60_datatkbn = ""
        '依頼内容部
        targetPhoneRec.M60_iraidepart = ""
        targetPhoneRec.M60_iraimanager = ""
        targetPhoneRec.M60_kiboudate = ""
        targetPhoneRec.M60_syurui = ""
        targetPhoneRec.M60_building = ""
        targetPhoneRec.M60_roomname = ""
        targetPhoneRec.M60_floor = ""
        '配布内容(担当者)部
        targetPhoneRec.M60_haifudepart = ""
        targetPhoneRec.M60_occupation = ""
        targetPhoneRec.M60_haifuname = ""
        targetPhoneRec.M60_post = ""
        targetPhoneRec.M60_status = ""
        targetPhoneRec.M60_phonebookname = ""
        targetPhoneRec.M60_kananame = ""
        targetPhoneRec.M60_mailaddress = ""
        targetPhoneRec.M60_question = ""
        targetPhoneRec.M60_answer = ""
        targetPhoneRec.M60_remarks = ""
        targetPhoneRec.M60_other = ""
    End Sub

    ''' <summary>
    ''' Opens an editable recordset on the one undeleted row with the given key. On "OK", Cnn stays
    ''' connected and recSet sits on that row for PhoneJournalUpdate; on "NG", Cnn is disconnected.
    ''' An open error disconnects and rethrows to the caller. recSet must be a caller-owned
    ''' Recordset that is not already open, as ADO raises an error otherwise.
    ''' </summary>
    Public Function PhoneJournalUpdate_Open(recordKey As String, ByRef recSet As ADODB.Recordset) As String
        PhoneJournalUpdate_Open = "NG"

        Dim clsDB As New ClassDB
        Call clsDB.DB_Connect(Cnn, HiKg, HiKan)

        SqlCmd = "SELECT * FROM M60_PhJournal"
        SqlCmd += " WHERE delflg = '0'"
        SqlCmd += " AND   recordkey = " & SqlNumber(recordKey)

        Try
            ' Optimistic locking allows the later Fields assignments and Update; forward-only
            ' suffices because only the current row is edited.
            recSet.Open(SqlCmd, Cnn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
        Catch
            'DBの切断
            Call clsDB.DB_Disconnect(Cnn)
            Throw
        End Try
        If recSet.EOF = True Then
            PhoneJournalUpdate_Open = "NG"
            'DBの切断
            Call clsDB.DB_Disconnect(Cnn)
        Else
            PhoneJournalUpdate_Open = "OK"
        End If

        clsDB = Nothing

    End Function

    ''' <summary>
    ''' Must follow an "OK" from PhoneJournalUpdate_Open on the same instance, since it writes
    ''' through that recordset and then disconnects the Cnn left open there. Every column is
    ''' overwritten, including recordkey and delflg, so the caller passes a complete record, for
    ''' example one from Get_Back_PhJournal with some fields changed; its M60_Yobi needs at least 31
    ''' slots.
    ''' </summary>
    Public Sub PhoneJournalUpdate(updateRecord As Type_PhJournal, ByRef recSet As ADODB.Recordset)
        ' Used only for the disconnect below; no new connection is made here.
        Dim clsDB As New ClassDB

        'ヘッダー部
        recSet.Fields("delflg").Value = updateRecord.M60_delflg
        recSet.Fields("recordkey").Value = updateRecord.M60_recordkey
        recSet.Fields("datatkbn").Value = updateRecord.M60_datatkbn
        '依頼内容部
        recSet.Fields("iraidepart").Value = updateRecord.M60_iraidepart         '依頼元(部)
        recSet.Fields("iraimanager").Value = updateRecord.M60_iraimanager        '依頼者(課)
        recSet.Fields("kiboudate").Value = updateRecord.M60_kiboudate           '希望日
        recSet.Fields("syurui").Value = updateRecord.M60_syurui             '種類
        recSet.Fields("building").Value = updateRecord.M60_building           '棟名
        recSet.Fields("roomname").Value = updateRecord.M60_roomname           '部屋名
        recSet.Fields("floor").Value = updateRecord.M60_floor              '階
        '配布内容(担当者)部
        recSet.Fields("haifudepart").Value = updateRecord.M60_haifudepart        '配布先(部)
        recSet.Fields("occupation").Value = updateRecord.M60_occupation         '配布先(課)
        recSet.Fields("haifuname").Value = updateRecord.M60_haifuname          '配布先(氏)
        recSet.Fields("post").Value = updateRecord.M60_post               '役職
        recSet.Fields("status").Value = updateRecord.M60_status            '状態
        recSet.Fields("phonebookname").Value = updateRecord.M60_phonebookname      '電話帳名
        recSet.Fields("kananame").Value = updateRecord.M60_kananame          'かな氏名
        recSet.Fields("mailaddress").Value = updateRecord.M60_mailaddress       'メールアドレス
        recSet.Fields("question").Value = updateRecord.M60_question          '質問
        recSet.Fields("answer").Value = updateRecord.M60_answer            '回答
        recSet.Fields("remarks").Value = updateRecord.M60_remarks           '備考
        recSet.Fields("other").Value = updateRecord.M60_other             'その他

        Dim i As Integer
        For i = 0 To Yobi_su
            ' Trim converts the integer to text without a leading space, so i = 5 gives the column
            ' name "yobi5".
            recSet.Fields("yobi" & Trim(i)).Value = updateRecord.M60_Yobi(i)
        Next i
        '登録情報
        recSet.Fields("adddate").Value = updateRecord.M60_AddDate
        recSet.Fields("addid").Value = updateRecord.M60_AddId
        recSet.Fields("addterminal").Value = updateRecord.M60_AddTerminal
        recSet.Fields("updatedate").Value = updateRecord.M60_UpdateDate
        recSet.Fields("updateid").Value = updateRecord.M60_UpdateId
        recSet.Fields("updateterminal").Value = updateRecord.M60_UpdateTerminal

        Try
            ' Finally disconnects even when Update throws, and the exception still reaches the
            ' caller.
            recSet.Update()
        Finally
            'DBの切断
            Call clsDB.DB_Disconnect(Cnn)
        End Try
        clsDB = Nothing
    End Sub

    ''' <summary>
    ''' Builds one INSERT naming all 59 columns in FieldNames order and sends every value as quoted
    ''' text with single quotes doubled by SqlText. Errors propagate after the disconnect in
    ''' Finally. targetRec.M60_Yobi must hold at least 31 entries.
    ''' </summary>
    Public Sub PhoneInsert(targetRec As Type_PhJournal)
        Dim clsDB As New ClassDB
        Call clsDB.DB_Connect(Cnn, HiKg, HiKan)

        SqlCmd = "INSERT INTO M60_PhJournal ("
        SqlCmd += "delflg"
        SqlCmd += ",recordkey"
        SqlCmd += " ,datatkbn "
        '依頼内容部
        SqlCmd += " ,iraidepart "       '依頼元(部)
        SqlCmd += " ,iraimanager "      '依頼者(課)
        SqlCmd += " ,kiboudate "        '希望日
        SqlCmd += " ,syurui "           '種類
        SqlCmd += " ,building "         '棟名
        SqlCmd += " ,roomname "         '部屋名
        SqlCmd += " ,floor "            '階
        '配布内容(担当者)部
        SqlCmd += " ,haifudepart "      '配布先(部)
        SqlCmd += " ,occupation "       '配布先(課)
        SqlCmd += " ,haifuname "        '配布先(氏)
        SqlCmd += " ,post "             '役職
        SqlCmd += " ,status "           '状態
        SqlCmd += " ,phonebookname "    '電話帳名
        SqlCmd += " ,kananame "        'かな氏名
        SqlCmd += " ,mailaddress "      'メールアドレス
        SqlCmd += " ,question "        '質問
        SqlCmd += " ,answer "          '回答
        SqlCmd += " ,remarks "         '備考
        SqlCmd += " ,other "           'その他

        '予備項目
        Dim i As Integer
        For i = 0 To Yobi_su
            SqlCmd += ",yobi" & CStr(i)
        Next i
        '管理情報
        SqlCmd += ",adddate"
        SqlCmd += ",addid"
        SqlCmd += ",addterminal"
        SqlCmd += ",updatedate"
        SqlCmd += ",updateid"
        SqlCmd += ",updateterminal"
        ' In the value list the first value opens a quote, each later value adds "','" to close
        ' the previous one and open the next, and "')" closes the last, so values a and b give
        ' ('a','b').
        SqlCmd += ") VALUES ("

        '全テーブル一つにまとめたINSERT
        SqlCmd += "'" & SqlText(targetRec.M60_delflg) '削除フラグ
        ' recordkey is sent quoted like every other value, unlike the SELECTs, which insert it
        ' through SqlNumber.
        SqlCmd += "','" & SqlText(targetRec.M60_recordkey) 'レコードキー
        SqlCmd += "','" & SqlText(targetRec.M60_datatkbn) 'データ区分（0：個別 1：一括）
        '依頼内容部
        SqlCmd += "','" & SqlText(targetRec.M60_iraidepart)        '依頼元(部)
        SqlCmd += "','" & SqlText(targetRec.M60_iraimanager)       '依頼者(課)
        SqlCmd += "','" & SqlText(targetRec.M60_kiboudate)         '希望日
        SqlCmd += "','" & SqlText(targetRec.M60_syurui)            '種類
        SqlCmd += "','" & SqlText(targetRec.M60_building)          '棟名
        SqlCmd += "','" & SqlText(targetRec.M60_roomname)          '部屋名
        SqlCmd += "','" & SqlText(targetRec.M60_floor)             '階
        '配布内容(担当者)部
        SqlCmd += "','" & SqlText(targetRec.M60_haifudepart)       '配布先(部)
        SqlCmd += "','" & SqlText(targetRec.M60_occupation)        '配布先(課)
        SqlCmd += "','" & SqlText(targetRec.M60_haifuname)         '配布先(氏)
        SqlCmd += "','" & SqlText(targetRec.M60_post)              '役職
        SqlCmd += "','" & SqlText(targetRec.M60_status)            '状態
        SqlCmd += "','" & SqlText(targetRec.M60_phonebookname)     '電話帳名
        SqlCmd += "','" & SqlText(targetRec.M60_kananame)          'かな氏名
        SqlCmd += "','" & SqlText(targetRec.M60_mailaddress)       'メールアドレス
        SqlCmd += "','" & SqlText(targetRec.M60_question)          '質問
        SqlCmd += "','" & SqlText(targetRec.M60_answer)            '回答
        SqlCmd += "','" & SqlText(targetRec.M60_remarks)           '備考
        SqlCmd += "','" & SqlText(targetRec.M60_other)             'その他
        Dim j As Integer
        For j = 0 To Yobi_su
            SqlCmd += "','" & SqlText(targetRec.M60_Yobi(j))
        Next j
        SqlCmd += "','" & SqlText(targetRec.M60_AddDate)
        SqlCmd += "','" & SqlText(targetRec.M60_AddId)
        SqlCmd += "','" & SqlText(targetRec.M60_AddTerminal)
        SqlCmd += "','" & SqlText(targetRec.M60_UpdateDate)
        SqlCmd += "','" & SqlText(targetRec.M60_UpdateId)
        SqlCmd += "','" & SqlText(targetRec.M60_UpdateTerminal)
        SqlCmd += "')"

        Try
            ' The INSERT text is run through RecSetPhone.Open with the shared connection.
            RecSetPhone.Open(SqlCmd, Cnn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
        Finally
            'DBの切断
            Call clsDB.DB_Disconnect(Cnn)
        End Try
        clsDB = Nothing
    End Sub


    Private Sub PhoneFieldSet()
        Erase FieldNames
        ' ReDim(58) gives 59 slots: 22 named columns, 31 spare columns and 6 registration columns.
        ReDim FieldNames(58)
        FieldNames(0) = "delflg"
        FieldNames(1) = "recordkey"
        FieldNames(2) = "datatkbn"
        '依頼内容部
        FieldNames(3) = "iraidepart"       '依頼元(部)
        FieldNames(4) = "iraimanager"      '依頼者(課)
        FieldNames(5) = "kiboudate"        '希望日
        FieldNames(6) = "syurui"           '種類
        FieldNames(7) = "building"         '棟名
        FieldNames(8) = "roomname"         '部屋名
        FieldNames(9) = "floor"            '階
        '配布内容(担当者)部
        FieldNames(10) = "haifudepart"      '配布先(部)
        FieldNames(11) = "occupation"       '配布先(課)
        FieldNames(12) = "haifuname"        '配布先(氏)
        FieldNames(13) = "post"             '役職
        FieldNames(14) = "status"           '状態
        FieldNames(15) = "phonebookname"    '電話帳名
        FieldNames(16) = "kananame"        'かな氏名
        FieldNames(17) = "mailaddress"      'メールアドレス
        FieldNames(18) = "question"        '質問
        FieldNames(19) = "answer"          '回答
        FieldNames(20) = "remarks"         '備考
        FieldNames(21) = "other"           'その他
        '予備項目
        Dim i As Integer
        For i = 0 To Yobi_su
            ' Spare names fill slots 22 to 52, matching the indexes used in PhJournalGetRows.
            FieldNames(22 + i) = "yobi" & CStr(i)
        Next i
        '管理情報
        FieldNames(53) = "adddate"
        FieldNames(54) = "addid"
        FieldNames(55) = "addterminal"
        FieldNames(56) = "updatedate"
        FieldNames(57) = "updateid"
        FieldNames(58) = "updateterminal"
    End Sub


    ''' <summary>
    ''' Name matching ignores case, and the result is the trimmed value, or "" for an unknown name
    ''' or an out-of-range spare name: "YOBI7" reads spare 7, while "yobi31" fails the range check
    ''' for 31 slots, keeps its name, matches no case and returns "". M60_Yobi and the chosen field
    ''' must not be Nothing, since Length and Trim are called on them.
    ''' </summary>
    Public Function GetFieldData(ByVal fieldName As String, ByRef recData As Type_PhJournal) As String
        GetFieldData = ""
        Dim RyobiNo As Integer = 0       '0〜yobi_suが入る
        '引き渡された列名のチェック
        If fieldName.ToLower.StartsWith("yobi") Then
            'yobiの場合、yobi_suの値が範囲外ならもともと存在しない列なのでエラー
            Dim YFno = fieldName.Substring(4)
            ' AndAlso stops before CInt when the text is not numeric; plain "yobi" leaves an empty
            ' suffix, keeps its name, and so matches the "yobi" case with RyobiNo 0, reading spare
            ' 0.
            If IsNumeric(YFno) AndAlso CInt(YFno) >= 0 AndAlso CInt(YFno) < recData.M60_Yobi.Length Then
                RyobiNo = CInt(YFno)
                fieldName = "yobi"
            End If
        End If
        '   存在するなら設定して返却　必要に応じてdata型を指定　多分なくてもいい
        Select Case fieldName.ToLower
            Case "delflg" : GetFieldData = recData.M60_delflg.Trim
            Case "recordkey" : GetFieldData = recData.M60_recordkey.Trim
            Case "datatkbn" : GetFieldData = recData.M60_datatkbn.Trim
            Case "iraidepart" : GetFieldData = recData.M60_iraidepart.Trim     '依頼元(部)
            Case "iraimanager" : GetFieldData = recData.M60_iraimanager.Trim    '依頼者(課)
            Case "kiboudate" : GetFieldData = recData.M60_kiboudate.Trim      '希望日
            Case "syurui" : GetFieldData = recData.M60_syurui.Trim         '種類
            Case "building" : GetFieldData = recData.M60_building.Trim       '棟名
            Case "roomname" : GetFieldData = recData.M60_roomname.Trim       '部屋名
            Case "floor" : GetFieldData = recData.M60_floor.Trim          '階
            Case "haifudepart" : GetFieldData = recData.M60_haifudepart.Trim  '配布先(部)
            Case "occupation" : GetFieldData = recData.M60_occupation.Trim   '配布先(課)
            Case "haifuname" : GetFieldData = recData.M60_haifuname.Trim    '配布先(氏)
            Case "post" : GetFieldData = recData.M60_post.Trim         '役職
            Case "status" : GetFieldData = recData.M60_status.Trim       '状態
            Case "phonebookname" : GetFieldData = recData.M60_phonebookname.Trim     '電話帳名
            Case "kananame" : GetFieldData = recData.M60_kananame.Trim      'かな氏名
            Case "mailaddress" : GetFieldData = recData.M60_mailaddress.Trim   'メールアドレス
            Case "question" : GetFieldData = recData.M60_question.Trim    '質問
            Case "answer" : GetFieldData = recData.M60_answer.Trim      '回答
            Case "remarks" : GetFieldData = recData.M60_remarks.Trim     '備考
            Case "other" : GetFieldData = recData.M60_other.Trim       'その他
                '予備項目
            Case "yobi" : GetFieldData = recData.M60_Yobi(RyobiNo).Trim
                '登録情報
            Case "adddate" : GetFieldData = recData.M60_AddDate.Trim
            Case "addid" : GetFieldData = recData.M60_AddId.Trim
            Case "addterminal" : GetFieldData = recData.M60_AddTerminal.Trim
            Case "updatedate" : GetFieldData = recData.M60_UpdateDate.Trim
            Case "updateid" : GetFieldData = recData.M60_UpdateId.Trim
            Case "updateterminal" : GetFieldData = recData.M60_UpdateTerminal.Trim
        End Select


    End Function


    ''' <summary>
    ''' Uses the same name rules as GetFieldData and stores the value untrimmed. Returns False only
    ''' when no case matches, such as an out-of-range spare name; plain "yobi" writes spare 0.
    ''' </summary>
    Public Function SetFieldData(ByVal fieldName As String, ByRef recData As Type_PhJournal, ByVal fieldData As String) As Boolean
        SetFieldData = True
        Dim RyobiNo As Integer = 0       '0〜yobi_suが入る
        '引き渡された列名のチェック
        If fieldName.ToLower.StartsWith("yobi") Then
            'yobiの場合、yobi_suの値が範囲外ならもともと存在しない列なのでエラー
            Dim YFno = fieldName.Substring(4)
            If IsNumeric(YFno) AndAlso CInt(YFno) >= 0 AndAlso CInt(YFno) < recData.M60_Yobi.Length Then
                RyobiNo = CInt(YFno)
                fieldName = "yobi"
            End If
        End If

        Select Case fieldName.ToLower
            Case "delflg" : recData.M60_delflg = fieldData
            Case "recordkey" : recData.M60_recordkey = fieldData
            Case "datatkbn" : recData.M60_datatkbn = fieldData
            Case "iraidepart" : recData.M60_iraidepart = fieldData    '依頼元(部)
            Case "iraimanager" : recData.M60_iraimanager = fieldData   '依頼者(課)
            Case "kiboudate" : recData.M60_kiboudate = fieldData    '希望日
            Case "syurui" : recData.M60_syurui = fieldData      '種類
            Case "building" : recData.M60_building = fieldData    '棟名
            Case "roomname" : recData.M60_roomname = fieldData    '部屋名
            Case "floor" : recData.M60_floor = fieldData       '階
            Case "haifudepart" : recData.M60_haifudepart = fieldData   '配布先(部)
            Case "occupation" : recData.M60_occupation = fieldData    '配布先(課)
            Case "haifuname" : recData.M60_haifuname = fieldData     '配布先(氏)
            Case "post" : recData.M60_post = fieldData      '役職
            Case "status" : recData.M60_status = fieldData    '状態
            Case "phonebookname" : recData.M60_phonebookname = fieldData  '電話帳名
            Case "kananame" : recData.M60_kananame = fieldData    'かな氏名
            Case "mailaddress" : recData.M60_mailaddress = fieldData   'メールアドレス
            Case "question" : recData.M60_question = fieldData   '質問
            Case "answer" : recData.M60_answer = fieldData     '回答
            Case "remarks" : recData.M60_remarks = fieldData     '備考
            Case "other" : recData.M60_other = fieldData      'その他
                '予備項目
            Case "yobi" : recData.M60_Yobi(RyobiNo) = fieldData
                '登録情報
            Case "adddate" : recData.M60_AddDate = fieldData
            Case "addid" : recData.M60_AddId = fieldData
            Case "addterminal" : recData.M60_AddTerminal = fieldData
            Case "updatedate" : recData.M60_UpdateDate = fieldData
            Case "updateid" : recData.M60_UpdateId = fieldData
            Case "updateterminal" : recData.M60_UpdateTerminal = fieldData
            Case Else : SetFieldData = False
        End Select

    End Function


    ''' <summary>
    ''' Returns a copy of the structure, but its M60_Yobi refers to the same array as the stored
    ''' record, so writing a spare field on the copy also changes Back_PhJournal. Valid indexes run
    ''' from 0 to GetPhone_UBound.
    ''' </summary>
    Public Function Get_Back_PhJournal(i As Short) As Type_PhJournal
        Get_Back_PhJournal = Back_PhJournal(i)
    End Function


    ''' <summary>
    ''' Gives -1 when there are no rows, so a loop from 0 to this value runs zero times.
    ''' </summary>
    Public Function GetPhone_UBound() As Integer
        GetPhone_UBound = PhJournal_Count - 1
    End Function

    ''' <summary>
    ''' Row count of the last PhJournalGetRows; 0 after any failure.
    ''' </summary>
    Public Function GetRecordCount() As Integer
        Return PhJournal_Count
    End Function

    ''' <summary>
    ''' Returns a space rather than "" for NULL; callers reading through GetFieldData get "" after
    ''' trimming.
    ''' </summary>
    Private Function Type_Null(item As Object) As Object
        If IsDBNull(item) Then
            Type_Null = " "
        Else
            Type_Null = item
        End If
    End Function

    ''' <summary>
    ''' Used for the key and data-kind columns so a NULL reads as 0 instead of a space.
    ''' </summary>
    Private Function Type_Null_Su(item As Object) As Object
        If IsDBNull(item) Then
            Type_Null_Su = 0
        Else
            Type_Null_Su = item
        End If
    End Function

    'SQL文字列リテラル用のエスケープ
    Private Function SqlText(value As String) As String
        ' Doubling quotes keeps a value inside its SQL literal: it's becomes it''s.
        Return Replace(value, "'", "''")
    End Function

    'SQL数値用（数値でなければ NULL）
    Private Function SqlNumber(value As String) As String
        ' Passes numeric text through unchanged and anything else as NULL, so no text is placed
        ' unquoted in the SQL.
        If IsNumeric(value) Then
            Return value
        Else
            Return "NULL"
        End If
    End Function

    ''' <summary>
    ''' 関連電話テーブル用のフィールドの存在確認
    ''' </summary>
    ''' <param name="fieldName">フィールド名</param>
    Public Function ExistField(fieldName As String) As Boolean
        ' Compares the name with the columns of a SELECT * result. Exit Function inside Try still
        ' runs Finally, so the connection is released on every path; any error returns False.
        ExistField = False  '初期値
        Dim clsDB As New ClassDB
        Try
            Call clsDB.DB_Connect(Cnn, HiKg, HiKan)

            'Recordset オブジェクト取得
            Dim RecSet As ADODB.Recordset = Cnn.Execute("SELECT * FROM M60_PhJournal ")

            'フィールド一覧表示
            For Each Fld In RecSet.Fields
                If Fld.Name = fieldName Then
                    ExistField = True
                    Exit Function
                End If
            Next Fld
        Catch ex As Exception
            'exceptionのときにfalseで返す
            ExistField = False
            Exit Function
        Finally
            'DBの切断
            Call clsDB.DB_Disconnect(Cnn)
            clsDB = Nothing
        End Try

    End Function

End Class
