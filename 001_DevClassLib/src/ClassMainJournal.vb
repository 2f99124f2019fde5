Imports System.Windows.Forms

''' <summary>
''' Holds the rows of the M20_MainJournal table as Type_PhoneMainJournal records and moves them to
''' and from the database through ADODB. Each database method makes its own ClassDB, connects Cnn
''' through DB_Connect and disconnects through DB_Disconnect. The one exception is PhoneUpdate_Open:
''' when it finds the row it leaves Cnn open, so PhoneUpdate can write to the returned recordset and
''' then disconnect. Reading follows this order: set the Key fields, call PhoneGetRows, then use
''' GetRecordCount and Get_Back_Phone.
''' </summary>
Public Class ClassMainJournal
    ''' <summary>
    ''' Holds the SQL text last built by whichever method ran. Every method overwrites it, so it
    ''' carries nothing from one call to the next.
    ''' </summary>
    Private SqlCmd As String
    ''' <summary>
    ''' A single recordset shared by PhoneGetRows, PhoneGetRowsCount and GetNewRecordKey, each of
    ''' which opens it on Cnn.
    ''' </summary>
    Private RecSetPhone As New ADODB.Recordset
    ''' <summary>
    ''' Set by each DB_Connect call and handed back to DB_Disconnect. It is shared by every method,
    ''' so only one database operation runs on it at a time.
    ''' </summary>
    Private Cnn As ADODB.Connection
    ''' <summary>
    ''' Passed together with Cnn and HiKan to each DB_Connect call in this class.
    ''' </summary>
    Private HiKg As String
    Private HiKan As String
    ''' <summary>
    ''' Upper bound of every M20_Yobi array, giving 50 slots indexed 0 to 49. In the column layout,
    ''' yobi0 to yobi49 occupy positions 39 to 88 (39 + 49), which is why adddate sits at position
    ''' 89.
    ''' </summary>
    Public Const Yobi_su As Integer = 49
    ''' <summary>
    ''' Filled by GetRows and indexed (column, row), with the column index first. The column indexes
    ''' follow the order of FieldNames.
    ''' </summary>
    Private RowsArray(,) As Object
    ''' <summary>
    ''' Holds 95 column names, indexes 0 to 94, built once by PhoneFieldSet. Passing it to GetRows
    ''' fixes the column order that the index-based copy in PhoneGetRows depends on.
    ''' </summary>
    Private FieldNames() As Object
    ''' <summary>
    ''' Holds the records loaded by the last PhoneGetRows call. It is erased at the start of each
    ''' call and grown one row at a time.
    ''' </summary>
    Public Back_Phone() As Type_PhoneMainJournal
    ''' <summary>
    ''' Carries the key values read by PhoneGetRows: M20_JnlRecordKey for mode 2, M20_RecordKey for
    ''' mode 4, and M20_AddDate for modes 101 and 102 and for the count.
    ''' </summary>
    Public KeyD_Phone As Type_PhoneMainJournal

#Region "拡張読込対応"
    ''' <summary>
    ''' 読込条件（実際に受信した読込条件がセットされる）
    ''' </summary>
    Public KeyIN_Phone As String
    Public KeyTbl_Phone() As String
    Public KeyTbl2_Phone() As String
    Public KeyCmd_Phone() As String
    Public KeyAndOr As String
    ''' <summary>
    ''' 外線発信履歴のステータス（@|Ａ｜Ｃの組み合わせ）
    ''' </summary>
    ''' <remarks>空文字ならフィルタしない。通常は「@|Ａ｜Ｃ」</remarks>
    Public KeyMaskStatus As String
    ''' <summary>
    ''' Used only in mode 3, where element 0 is appended as-is after "AND". It must therefore be a
    ''' complete SQL condition with its own quoting.
    ''' </summary>
    Public KeyWhere() As String
    Public KeyWithPhoneType As Boolean
    Public KeyWithOccupation As Boolean
    ''' <summary>
    ''' 実行予定のSQL
    ''' </summary>
    Public RequestSql As String
    ''' <summary>
    ''' 直近で実行したSQL
    ''' </summary>
    Public BuiltSql As String
#End Region

#Region "クラスの初期化"
    ''' <summary>
    ''' Row count from the last PhoneGetRows call. It is 0 after an empty result or any read error,
    ''' and GetRecordCount returns it.
    ''' </summary>
    Private Phone_Count As Integer
    ''' <summary>
    ''' Builds FieldNames once and gives the key record its 50 Yobi slots. It also sets the filter
    ''' strings to "" so that KeyAndOr.ToUpper and the comparisons with "" in PhoneGetRows never run
    ''' on Nothing.
    ''' </summary>
    Public Sub New()
        Call PhoneFieldSet()
        ' A structure's array field starts as Nothing, so KeyD_Phone.M20_Yobi must be sized here
        ' before anything indexes it.
        ReDim KeyD_Phone.M20_Yobi(Yobi_su)
        KeyIN_Phone = ""
        KeyAndOr = ""
        KeyMaskStatus = ""
        KeyWithPhoneType = False
        KeyWithOccupation = False
    End Sub
#End Region

#Region "DB読込処理"
    ''' <summary>
    ''' 操作員データベースから情報を読み込む
    ''' </summary>
    ''' <param name="mode">0: RequestSql を実行。1: 旧検索（未対応）。2: レコードキー指定。3: Where指定。4: レコードキー(RecordKey)指定。101: 全行 + 指定日時以降。102: 外線発信履歴のステータス指定(@|Ａ｜Ｃ）+ 指定日時以降。</param>
    Public Function PhoneGetRows(mode As Integer) As String
        Dim i As Integer
        ' Starts as "NG" and becomes "OK" only once a row has been copied. An empty result
        ' therefore returns "NG", the same as an error.
        PhoneGetRows = "NG"
        ' Drops the previous results before any query runs, so rows from an earlier call never mix
        ' with this call's rows.
        Erase Back_Phone
        Dim DB As New ClassDB
        ' The result of DB_Connect is not checked here. A failed connection shows up later, as the
        ' Open error.
        Call DB.DB_Connect(Cnn, HiKg, HiKan)
        ' Base query for modes 2, 3, 4 and 101, which append a WHERE clause to it. Modes 0 and 102
        ' replace it entirely.
        SqlCmd = "SELECT * FROM M20_MainJournal"
        If KeyAndOr.ToUpper = "AND" Then
        Else
        End If
        ' Turns KeyMaskStatus into a quoted IN list. The value is escaped before splitting, so a
        ' single quote inside a value is doubled and the added quotes stay the only delimiters.
        ' Only the ASCII "|" acts as a separator.
        Dim maskStatus As String = ""
        If KeyMaskStatus <> "" Then
            ' Worked example: for "A|C", escaping leaves "A|C", the Replace gives "A','C", and the
            ' outer quotes make "'A','C'".
            maskStatus = "'" & SqlEscape(KeyMaskStatus).Replace("|", "','") & "'"
        End If

        ' Mode 1 has no Case of its own, so it falls to Case Else like any other unknown mode.
        Select Case mode
            Case 0
                ' Mode 0 runs RequestSql exactly as given. It ignores delflg and every Key field,
                ' so the caller's SQL must itself produce columns that GetRows can match against
                ' FieldNames.
                SqlCmd = RequestSql
            Case 2
                ' Each filtered mode keeps only rows whose delflg is '0'. Mode 2 matches one
                ' journal key, while mode 4 matches recordkey, which several journal rows can
                ' share.
                SqlCmd += " WHERE delflg = '0'"
                SqlCmd += " AND   jnlrecordkey = '" & SqlEscape(KeyD_Phone.M20_JnlRecordKey) & "'"
            Case 3
                SqlCmd += " WHERE delflg = '0'"
                SqlCmd += " AND   " & KeyWhere(0)
            Case 4
                SqlCmd += " WHERE delflg = '0'"
                SqlCmd += " AND   recordkey = '" & SqlEscape(KeyD_Phone.M20_RecordKey) & "'"
            Case 101
                SqlCmd += " WHERE delflg = '0'"
                ' An empty M20_AddDate means no date limit. Otherwise the value is sent as a
                ' quoted literal, so it must be in a form the adddate column compares correctly
                ' against.
                If KeyD_Phone.M20_AddDate <> "" Then
                    SqlCmd += " AND adddate >= '" & SqlEscape(KeyD_Phone.M20_AddDate) & "'"
                End If
                ' Newest key first. Because GetNewRecordKey pads keys to 8 digits, text order
                ' matches number order; for example, "00000010" sorts above "00000009".
                SqlCmd += " ORDER BY jnlrecordkey DESC"
            Case 102
                ' Selects only the M20_MainJournal columns. The joined M01_Phone columns are
                ' therefore left out, and the names given to GetRows still match.
                SqlCmd = "SELECT M20_MainJournal.* FROM M20_MainJournal"
                ' The join is a LEFT JOIN, but once a status mask is applied, journal rows with no
                ' matching M01_Phone row fail the IN test and drop out.
                SqlCmd += " LEFT JOIN M01_Phone ON M20_MainJournal.recordkey = M01_Phone.recordkey"
                SqlCmd += " WHERE M20_MainJournal.delflg = '0'"
                If maskStatus <> "" Then
                    SqlCmd += " AND M01_Phone.status IN(" & maskStatus & ")"
                End If
                If KeyD_Phone.M20_AddDate <> "" Then
                    SqlCmd += " AND M20_MainJournal.adddate >= '" & SqlEscape(KeyD_Phone.M20_AddDate) & "'"
                End If
                SqlCmd += " ORDER BY jnlrecordkey DESC"
            Case Else
                ' An unknown mode shows the message and jumps to the exit label. The result is
                ' "NG", and Cnn is still disconnected there.
                MessageBox.Show("読込モード " & mode & " はサポートされていません。最新のライブラリを使用してください。", "電話帳履歴クラス", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                GoTo PhoneGetRows_Exit
        End Select
        ' Records the SQL before Open runs, so BuiltSql also shows the statement that failed.
        BuiltSql = SqlCmd
        Try
            RecSetPhone.Open(SqlCmd, Cnn)
        Catch e As Exception
            MessageBox.Show("電話帳履歴情報を取得できませんでした。(Open Error) マスタ設定を確認してください。" & vbNewLine & e.Message & vbNewLine & SqlCmd, System.Reflection.MethodBase.GetCurrentMethod().Name, MessageBoxButtons.OK, MessageBoxIcon.Error)
            GoTo PhoneGetRows_Exit
        End Try

        Try
            Erase RowsArray
            ' An empty result sets the count to 0 and leaves through the exit label with "NG".
            ' Back_Phone stays erased.
            If RecSetPhone.EOF = True Then
                Phone_Count = 0
                RecSetPhone.Close()
                GoTo PhoneGetRows_Exit
            End If
            ' A count of -1 fetches all rows. Passing FieldNames as the field list makes columns
            ' come back in FieldNames order whatever order SELECT returns them in. A name missing
            ' from the result raises an error, which is caught below.
            RowsArray = RecSetPhone.GetRows(-1, , FieldNames)
        Catch e As Exception
            MessageBox.Show("電話帳履歴情報を取得できませんでした。(GetRows Error) 電話帳履歴テーブルのフィールド名が正しいか確認してください。" & vbNewLine & e.Message & vbNewLine & SqlCmd, System.Reflection.MethodBase.GetCurrentMethod().Name, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Phone_Count = 0
            RecSetPhone.Close()
            GoTo PhoneGetRows_Exit
        End Try
        i = 0
        Dim smax As Integer = UBound(RowsArray, 2)
        ' Walks the row dimension, which is the second index of RowsArray.
        For i = 0 To UBound(RowsArray, 2)
            Try
                ' Grows Back_Phone by one slot per row, keeping earlier rows. The new record's
                ' Yobi array is then sized to 50 before the loop below writes slots 0 to 49.
                ReDim Preserve Back_Phone(i)
                ReDim Back_Phone(i).M20_Yobi(Yobi_su)
                With Back_Phone(i)
                    ' Type_Null turns database nulls into a single space rather than "".
                    ' GetFieldData trims this back to empty.
                    .M20_JnlRecordKey = Type_Null(RowsArray(0, i))
                    .M20_DataKbn = Type_Null(RowsArray(1, i))
                    .M20_RecordKey = Type_Null(RowsArray(2, i))
                    .M20_DelFlg = Type_Null(RowsArray(3, i))
                    ' Null serial numbers become 0 through Type_Null_Su, which is stored as the
                    ' text "0" in the String field.
                    .M20_SerialNo = Type_Null_Su(RowsArray(4, i))
                    .M20_JCode = Type_Null(RowsArray(5, i))
                    .M20_Building = Type_Null(RowsArray(6, i))
                    .M20_Floor = Type_Null(RowsArray(7, i))
                    .M20_Depart = Type_Null(RowsArray(8, i))
                    .M20_Occupation = Type_Null(RowsArray(9, i))
                    .M20_Post = Type_Null(RowsArray(10, i))
                    .M20_PhoneBook = Type_Null(RowsArray(11, i))
                    .M20_KanaName = Type_Null(RowsArray(12, i))
                    .M20_Syurui = Type_Null(RowsArray(13, i))
                    .M20_ExtNumber = Type_Null(RowsArray(14, i))
                    .M20_SmartPhone = Type_Null(RowsArray(15, i))
                    .M20_OutsidePhone = Type_Null(RowsArray(16, i))
                    .M20_PhsInPhone = Type_Null(RowsArray(17, i))
                    .M20_PhsOutPhone = Type_Null(RowsArray(18, i))
                    .M20_CompanyInPhone = Type_Null(RowsArray(19, i))
                    .M20_CompanyOutPhone = Type_Null(RowsArray(20, i))
                    .M20_IpInPhone = Type_Null(RowsArray(21, i))
                    .M20_IpOutPhone = Type_Null(RowsArray(22, i))
                    .M20_AnalogInPhone = Type_Null(RowsArray(23, i))
                    .M20_AnalogOutPhone = Type_Null(RowsArray(24, i))
                    .M20_MobileInPhone = Type_Null(RowsArray(25, i))
                    .M20_MobileOutPhone = Type_Null(RowsArray(26, i))
                    .M20_OccupationCode = Type_Null(RowsArray(27, i))
                    .M20_PostCode = Type_Null(RowsArray(28, i))
                    .M20_Status = Type_Null(RowsArray(29, i))
                    .M20_OutsidePurpose = Type_Null(RowsArray(30, i))
                    .M20_AreaLimit = Type_Null(RowsArray(31, i))
                    .M20_Reason = Type_Null(RowsArray(32, i))
                    .M20_Memo = Type_Null(RowsArray(33, i))
                    .M20_RoomNo = Type_Null(RowsArray(34, i))
                    .M20_RoomName = Type_Null(RowsArray(35, i))
                    .M20_AssetNo = Type_Null(RowsArray(36, i))
                    .M20_Remarks = Type_Null(RowsArray(37, i))
                    .M20_Other = Type_Null(RowsArray(38, i))
                    Dim j As Integer
                    j = 0
                    Do
                        ' Copies columns 39 to 88 into Yobi slots 0 to 49. The loop ends when j
                        ' becomes 50.
                        .M20_Yobi(j) = Type_Null(RowsArray(39 + j, i))
                        j = j + 1
                    Loop Until j > Yobi_su
                    ' Position 89 is 39 + Yobi_su + 1, the first column after the Yobi block.
                    .M20_AddDate = Type_Null(RowsArray(89, i))
                    .M20_AddId = Type_Null(RowsArray(90, i))
                    .M20_AddTerminal = Type_Null(RowsArray(91, i))
                    .M20_UpdateDate = Type_Null(RowsArray(92, i))
                    .M20_UpdateId = Type_Null(RowsArray(93, i))
                    .M20_UpdateTerminal = Type_Null(RowsArray(94, i))
                    ' Set inside the loop, so a single copied row is enough to make the result
                    ' "OK".
                    PhoneGetRows = "OK"
                End With
            Catch e As Exception
                ' If a row fails after earlier rows succeeded, the result stays "OK" and
                ' Back_Phone keeps those rows, yet the count becomes 0. GetRecordCount, not the
                ' return value, tells how many rows can be used.
                Phone_Count = 0
                RecSetPhone.Close()
                GoTo PhoneGetRows_Exit
            End Try
        Next
        ' After the For loop ends normally, i is one past the last index, which equals the row
        ' count. For example, with 3 rows UBound is 2 and i leaves the loop as 3.
        Phone_Count = i
        RecSetPhone.Close()
' Every path, including the early exits, reaches this label, so the connection is always
' disconnected here.
PhoneGetRows_Exit:
        Call DB.DB_Disconnect(Cnn)
        DB = Nothing
        Return PhoneGetRows
    End Function

    ''' <summary>
    ''' 履歴件数を取得する
    ''' </summary>
    ''' <param name="mode">読込条件(101: 全行 + 指定日時以降)</param>
    ''' <returns>0以上の値：件数の取得に成功。-1：DBへの接続またはDBからの読込に失敗。</returns>
    Public Function PhoneGetRowsCount(mode As Integer) As Integer
        Dim i As Integer = 0
        Dim DB As New ClassDB
        Try
            ' A failed connection returns -1 before any query runs. Finally still disconnects,
            ' because a Return inside Try runs the Finally block.
            If False = DB.DB_Connect(Cnn, HiKg, HiKan) Then
                Return -1
            End If
            SqlCmd = "SELECT Count(jnlrecordkey) AS JnlCount FROM M20_MainJournal"
            Select Case mode
                Case 101
                    SqlCmd += " WHERE delflg = '0'"
                    If KeyD_Phone.M20_AddDate <> "" Then
                        SqlCmd += " AND adddate >= '" & SqlEscape(KeyD_Phone.M20_AddDate) & "'"
                    End If
                ' After the message, the COUNT still runs with no WHERE clause. An unsupported
                ' mode therefore returns the count of every row, deleted ones included.
                Case Else
                    MessageBox.Show("読込モード " & mode & " はサポートされていません。最新のライブラリを使用してください。", "電話帳履歴クラス(件数取得)", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Select
            RecSetPhone.Open(SqlCmd, Cnn)
            If RecSetPhone.EOF = False Then
                ' A null count becomes " " through Type_Null, and Val(" ") gives 0.
                i = Val(Type_Null(RecSetPhone.Fields("JnlCount").Value))
            End If
            RecSetPhone.Close()
        Catch e As Exception
            ' Any error in opening or reading maps to -1, keeping it apart from a real count of 0.
            i = -1
        Finally
            Call DB.DB_Disconnect(Cnn)
        End Try
        Return i
    End Function

    ''' <summary>
    ''' Resets a record to its empty state. The 50 Yobi slots and the text fields become "", and
    ''' SerialNo becomes "0" so that later Val and IsNumeric calls still see a number.
    ''' </summary>
    Public Sub PhoneClear(ByRef targetPhoneRec As Type_PhoneMainJournal)
        ' A fresh array is needed because copying a structure copies only the array reference.
        ' Without the ReDim, clearing these slots would also clear them in any copy that shares
        ' the array.
        ReDim targetPhoneRec.M20_Yobi(Yobi_su)
        For i As Integer = 0 To Yobi_su
            targetPhoneRec.M20_Yobi(i) = ""
        Next
        targetPhoneRec.M20_JnlRecordKey = ""
        targetPhoneRec.M20_DataKbn = ""
        targetPhoneRec.M20_RecordKey = ""
        targetPhoneRec.M20_DelFlg = ""
        targetPhoneRec.M20_SerialNo = "0"
        targetPhoneRec.M20_JCode = ""
        targetPhoneRec.M20_Building = ""
        targetPhoneRec.M20_Floor = ""
        targetPhoneRec.M20_Depart = ""
        targetPhoneRec.M20_Occupation = ""
        targetPhoneRec.M20_Post = ""
        targetPhoneRec.M20_PhoneBook = ""
        targetPhoneRec.M20_KanaName = ""
        targetPhoneRec.M20_Syurui = ""
        targetPhoneRec.M20_ExtNumber = ""
        targetPhoneRec.M20_SmartPhone = ""
        targetPhoneRec.M20_OutsidePhone = ""
        targetPhoneRec.M20_PhsInPhone = ""
        targetPhoneRec.M20_PhsOutPhone = ""
        targetPhoneRec.M20_CompanyInPhone = ""
        targetPhoneRec.M20_CompanyOutPhone = ""
        targetPhoneRec.M20_IpInPhone = ""
        targetPhoneRec.M20_IpOutPhone = ""
        targetPhoneRec.M20_AnalogInPhone = ""
        targetPhoneRec.M20_AnalogOutPhone = ""
        targetPhoneRec.M20_MobileInPhone = ""
        targetPhoneRec.M20_MobileOutPhone = ""
        targetPhoneRec.M20_OccupationCode = ""
        targetPhoneRec.M20_PostCode = ""
        targetPhoneRec.M20_Status = ""
        targetPhoneRec.M20_OutsidePurpose = ""
        targetPhoneRec.M20_AreaLimit = ""
        targetPhoneRec.M20_Reason = ""
        targetPhoneRec.M20_Memo = ""
        targetPhoneRec.M20_RoomNo = ""
        targetPhoneRec.M20_RoomName = ""
        targetPhoneRec.M20_AssetNo = ""
        targetPhoneRec.M20_Remarks = ""
        targetPhoneRec.M20_Other = ""
        targetPhoneRec.MultiFlg = ""
        targetPhoneRec.OriginalIndex = ""
        targetPhoneRec.UpdateFlg = ""
        targetPhoneRec.EditField = ""
        targetPhoneRec.Before = ""
        targetPhoneRec.After = ""
        targetPhoneRec.EditDate = ""
        targetPhoneRec.LatestStatus = ""
    End Sub

    ''' <summary>
    ''' Copies a whole record. The structure assignment copies every field but leaves both records
    ''' pointing at one Yobi array, so ParaB then gets its own 50-slot array with the same values.
    ''' ParaA.M20_Yobi must have at least 50 slots, or the loop raises an index error.
    ''' </summary>
    Public Sub PhoneCopy(ByRef ParaA As Type_PhoneMainJournal, ByRef ParaB As Type_PhoneMainJournal)
        ParaB = ParaA
        ReDim ParaB.M20_Yobi(Yobi_su)
        For i As Integer = 0 To Yobi_su
            ParaB.M20_Yobi(i) = ParaA.M20_Yobi(i)
        Next
    End Sub

    ''' <summary>
    ''' Maps a ClassPhone record into a journal record field by field. M20_JnlRecordKey, M20_DataKbn
    ''' and the fields after M20_UpdateTerminal keep whatever recTo already held, so the caller sets
    ''' them. recFrom.M01_Yobi must have at least 50 slots.
    ''' </summary>
    Public Sub PhoneCopy(ByRef recFrom As ClassPhone.Type_Phone, ByRef recTo As Type_PhoneMainJournal)
        recTo.M20_RecordKey = recFrom.M01_RecordKey
        recTo.M20_DelFlg = recFrom.M01_DelFlg
        recTo.M20_SerialNo = recFrom.M01_SerialNo
        recTo.M20_JCode = recFrom.M01_JCode
        recTo.M20_Building = recFrom.M01_Building
        recTo.M20_Floor = recFrom.M01_Floor
        recTo.M20_Depart = recFrom.M01_Depart
        recTo.M20_Occupation = recFrom.M01_Occupation
        recTo.M20_Post = recFrom.M01_Post
        recTo.M20_PhoneBook = recFrom.M01_PhoneBook
        recTo.M20_KanaName = recFrom.M01_KanaName
        recTo.M20_Syurui = recFrom.M01_Syurui
        recTo.M20_ExtNumber = recFrom.M01_ExtNumber
        recTo.M20_SmartPhone = recFrom.M01_SmartPhone
        recTo.M20_OutsidePhone = recFrom.M01_OutsidePhone
        recTo.M20_PhsInPhone = recFrom.M01_PhsInPhone
        recTo.M20_PhsOutPhone = recFrom.M01_PhsOutPhone
        recTo.M20_CompanyInPhone = recFrom.M01_CompanyInPhone
        recTo.M20_CompanyOutPhone = recFrom.M01_CompanyOutPhone
        recTo.M20_IpInPhone = recFrom.M01_IpInPhone
        recTo.M20_IpOutPhone = recFrom.M01_IpOutPhone
        recTo.M20_AnalogInPhone = recFrom.M01_AnalogInPhone
        recTo.M20_AnalogOutPhone = recFrom.M01_AnalogOutPhone
        recTo.M20_MobileInPhone = recFrom.M01_MobileInPhone
        recTo.M20_MobileOutPhone = recFrom.M01_MobileOutPhone
        recTo.M20_OccupationCode = recFrom.M01_OccupationCode
        recTo.M20_PostCode = recFrom.M01_PostCode
        recTo.M20_Status = recFrom.M01_Status
        recTo.M20_OutsidePurpose = recFrom.M01_OutsidePurpose
        recTo.M20_AreaLimit = recFrom.M01_AreaLimit
        recTo.M20_Reason = recFrom.M01_Reason
        recTo.M20_Memo = recFrom.M01_Memo
        recTo.M20_RoomNo = recFrom.M01_RoomNo
        recTo.M20_RoomName = recFrom.M01_RoomName
        recTo.M20_AssetNo = recFrom.M01_AssetNo
        recTo.M20_Remarks = recFrom.M01_Remarks
        recTo.M20_Other = recFrom.M01_Other
        ReDim recTo.M20_Yobi(Yobi_su)
        For i As Integer = 0 To Yobi_su
            recTo.M20_Yobi(i) = recFrom.M01_Yobi(i)
        Next
        recTo.M20_AddDate = recFrom.M01_AddDate
        recTo.M20_AddId = recFrom.M01_AddId
        recTo.M20_AddTerminal = recFrom.M01_AddTerminal
        recTo.M20_UpdateDate = recFrom.M01_UpdateDate
        recTo.M20_UpdateId = recFrom.M01_UpdateId
        recTo.M20_UpdateTerminal = recFrom.M01_UpdateTerminal
    End Sub

#End Region

#Region "DB更新処理"
    ''' <summary>
    ''' Opens an updatable recordset on the live row with the given journal key, after trimming the
    ''' key. On "OK" the connection stays open and recSet sits on that row, ready for PhoneUpdate,
    ''' which writes the row and disconnects. On "NG" it disconnects at once. recSet must be an
    ''' existing Recordset object, because Open is called on it.
    ''' </summary>
    Public Function PhoneUpdate_Open(ByVal recordKey As String, ByRef recSet As ADODB.Recordset) As String
        Dim DB As New ClassDB
        Call DB.DB_Connect(Cnn, HiKg, HiKan)
        SqlCmd = "SELECT * FROM M20_MainJournal"
        SqlCmd += " WHERE delflg = '0'"
        SqlCmd += " AND   jnlrecordkey = '" & SqlEscape(recordKey.Trim) & "'"
        ' A forward-only cursor with optimistic locking gives a one-pass recordset on which Update
        ' is allowed.
        recSet.Open(SqlCmd, Cnn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
        If recSet.EOF = True Then
            PhoneUpdate_Open = "NG"
            Call DB.DB_Disconnect(Cnn)
        Else
            PhoneUpdate_Open = "OK"
        End If
        ' Releasing the ClassDB object does not close Cnn. The open connection is left for
        ' PhoneUpdate to disconnect.
        DB = Nothing
        Return PhoneUpdate_Open
    End Function

    ''' <summary>
    ''' Writes every column of updateRecord, including jnlrecordkey and the add fields, into the
    ''' current row of recSet, then saves it. recSet must still be the open recordset from
    ''' PhoneUpdate_Open. Any field the caller does not fill is written as it stands, so values to
    ''' keep must be carried over first.
    ''' </summary>
    Public Sub PhoneUpdate(ByVal updateRecord As Type_PhoneMainJournal, ByRef recSet As ADODB.Recordset)
        Dim DB As New ClassDB
        With recSet
            .Fields("jnlrecordkey").Value = updateRecord.M20_JnlRecordKey
            .Fields("datakbn").Value = updateRecord.M20_DataKbn
            .Fields("recordkey").Value = updateRecord.M20_RecordKey
            .Fields("delflg").Value = updateRecord.M20_DelFlg
            ' Val stores the serial number as a number. Non-numeric text becomes 0, and leading
            ' digits are kept, so "12abc" becomes 12.
            .Fields("serialno").Value = Val(updateRecord.M20_SerialNo)
            .Fields("jcode").Value = updateRecord.M20_JCode
            .Fields("building").Value = updateRecord.M20_Building
            .Fields("floor").Value = updateRecord.M20_Floor
            .Fields("depart").Value = updateRecord.M20_Depart
            .Fields("occupation").Value = updateRecord.M20_Occupation
            .Fields("post").Value = updateRecord.M20_Post
            .Fields("phonebook").Value = updateRecord.M20_PhoneBook
            .Fields("kananame").Value = updateRecord.M20_KanaName
            .Fields("syurui").Value = updateRecord.M20_Syurui
            .Fields("extnumber").Value = updateRecord.M20_ExtNumber
            .Fields("smartphone").Value = updateRecord.M20_SmartPhone
            .Fields("outsidephone").Value = updateRecord.M20_OutsidePhone
            .Fields("phsInPhone").Value = updateRecord.M20_PhsInPhone
            .Fields("phsOutPhone").Value = updateRecord.M20_PhsOutPhone
            .Fields("companyInPhone").Value = updateRecord.M20_CompanyInPhone
            .Fields("companyOutPhone").Value = updateRecord.M20_CompanyOutPhone
            .Fields("ipInPhone").Value = updateRecord.M20_IpInPhone
            .Fields("ipOutPhone").Value = updateRecord.M20_IpOutPhone
            .Fields("analogInPhone").Value = updateRecord.M20_AnalogInPhone
            .Fields("analogOutPhone").Value = updateRecord.M20_AnalogOutPhone
            .Fields("mobileInPhone").Value = updateRecord.M20_MobileInPhone
            .Fields("mobileOutPhone").Value = updateRecord.M20_MobileOutPhone
            .Fields("occupationCode").Value = updateRecord.M20_OccupationCode
            .Fields("postCode").Value = updateRecord.M20_PostCode
            .Fields("status").Value = updateRecord.M20_Status
            .Fields("outsidepurpose").Value = updateRecord.M20_OutsidePurpose
            .Fields("arealimit").Value = updateRecord.M20_AreaLimit
            .Fields("reason").Value = updateRecord.M20_Reason
            .Fields("memo").Value = updateRecord.M20_Memo
            .Fields("roomno").Value = updateRecord.M20_RoomNo
            .Fields("roomname").Value = updateRecord.M20_RoomName
            .Fields("assetno").Value = updateRecord.M20_AssetNo
            .Fields("remarks").Value = updateRecord.M20_Remarks
            .Fields("other").Value = updateRecord.M20_Other
            For i As Integer = 0 To Yobi_su
                ' Trim on the Integer gives "0" to "49" with no leading space, so the names run
                ' from "yobi0" to "yobi49".
                .Fields("yobi" & Trim(i)).Value = updateRecord.M20_Yobi(i)
            Next
            .Fields("adddate").Value = updateRecord.M20_AddDate
            .Fields("addid").Value = updateRecord.M20_AddId
            .Fields("addterminal").Value = updateRecord.M20_AddTerminal
            .Fields("updatedate").Value = updateRecord.M20_UpdateDate
            .Fields("updateid").Value = updateRecord.M20_UpdateId
            .Fields("updateterminal").Value = updateRecord.M20_UpdateTerminal
            .Update()
        End With

        ' Closes the connection that PhoneUpdate_Open left open.
        Call DB.DB_Disconnect(Cnn)
        DB = Nothing
    End Sub

    ''' <summary>
    ''' Builds one INSERT from a column list and a value list kept in the same order, then runs it
    ''' on Cnn. There is no Catch, so an error from DB_Connect or Execute reaches the caller after
    ''' Finally has disconnected.
    ''' </summary>
    Public Sub PhoneInsert(targetRec As Type_PhoneMainJournal)
        Dim DB As New ClassDB
        Try
            Call DB.DB_Connect(Cnn, HiKg, HiKan)
            SqlCmd = "INSERT INTO M20_MainJournal ("
            SqlCmd += "jnlrecordkey"
            SqlCmd += ",datakbn"
            SqlCmd += ",recordkey"
            SqlCmd += ",delflg"
            SqlCmd += ",serialno"
            SqlCmd += ",jcode"
            SqlCmd += ",building"
            SqlCmd += ",floor"
            SqlCmd += ",depart"
            SqlCmd += ",occupation"
            SqlCmd += ",post"
            SqlCmd += ",phonebook"
            SqlCmd += ",kananame"
            SqlCmd += ",syurui"
            SqlCmd += ",extnumber"
            SqlCmd += ",smartphone"
            SqlCmd += ",outsidephone"
            SqlCmd += ",phsInPhone"
            SqlCmd += ",phsOutPhone"
            SqlCmd += ",companyInPhone"
            SqlCmd += ",companyOutPhone"
            SqlCmd += ",ipInPhone"
            SqlCmd += ",ipOutPhone"
            SqlCmd += ",analogInPhone"
            SqlCmd += ",analogOutPhone"
            SqlCmd += ",mobileInPhone"
            SqlCmd += ",mobileOutPhone"
            SqlCmd += ",occupationCode"
            SqlCmd += ",postCode"
            SqlCmd += ",status"
            SqlCmd += ",outsidepurpose"
            SqlCmd += ",arealimit"
            SqlCmd += ",reason"
            ' The brackets keep memo read as a column identifier.
            SqlCmd += ",[memo]"
            SqlCmd += ",roomno"
            SqlCmd += ",roomname"
            SqlCmd += ",assetno"
            SqlCmd += ",remarks"
            SqlCmd += ",other"
            ' Appends yobi0 to yobi49 in the same order the value loop further down uses.
            For i As Integer = 0 To Yobi_su
                SqlCmd += ",yobi" & i
            Next
            SqlCmd += ",adddate"
            SqlCmd += ",addid"
            SqlCmd += ",addterminal"
            SqlCmd += ",updatedate"
            SqlCmd += ",updateid"
            SqlCmd += ",updateterminal"
            SqlCmd += ") VALUES ("
            ' Each piece closes the previous quote and opens the next one, and the final "')"
            ' closes the last. For example, "'a" followed by "','b" and "')" gives 'a','b'.
            SqlCmd += "'" & SqlEscape(targetRec.M20_JnlRecordKey)
            SqlCmd += "','" & SqlEscape(targetRec.M20_DataKbn)
            SqlCmd += "','" & SqlEscape(targetRec.M20_RecordKey)
            SqlCmd += "','" & SqlEscape(targetRec.M20_DelFlg)
            ' The serial number goes through Val instead of SqlEscape and is still sent inside
            ' quotes. For example, "7" is written as '7'.
            SqlCmd += "','" & Val(targetRec.M20_SerialNo)
            SqlCmd += "','" & SqlEscape(targetRec.M20_JCode)
            SqlCmd += "','" & SqlEscape(targetRec.M20_Building)
            SqlCmd += "','" & SqlEscape(targetRec.M20_Floor)
            SqlCmd += "','" & SqlEscape(targetRec.M20_Depart)
            SqlCmd += "','" & SqlEscape(targetRec.M20_Occupation)
            SqlCmd += "','" & SqlEscape(targetRec.M20_Post)
            SqlCmd += "','" & SqlEscape(targetRec.M20_PhoneBook)
            SqlCmd += "','" & SqlEscape(targetRec.M20_KanaName)
            SqlCmd += "','" & SqlEscape(targetRec.M20_Syurui)
            SqlCmd += "','" & SqlEscape(targetRec.M20_ExtNumber)
            SqlCmd += "','" & SqlEscape(targetRec.M20_SmartPhone)
            SqlCmd += "','" & SqlEscape(targetRec.M20_OutsidePhone)
            SqlCmd += "','" & SqlEscape(targetRec.M20_PhsInPhone)
            SqlCmd += "','" & SqlEscape(targetRec.M20_PhsOutPhone)
            SqlCmd += "','" & SqlEscape(targetRec.M20_CompanyInPhone)
            SqlCmd += "','" & SqlEscape(targetRec.M20_CompanyOutPhone)
            SqlCmd += "','" & SqlEscape(targetRec.M20_IpInPhone)
            SqlCmd += "','" & SqlEscape(targetRec.M20_IpOutPhone)
            SqlCmd += "','" & SqlEscape(targetRec.M20_AnalogInPhone)
            SqlCmd += "','" & SqlEscape(targetRec.M20_AnalogOutPhone)
            SqlCmd += "','" & SqlEscape(targetRec.M20_MobileInPhone)
            SqlCmd += "','" & SqlEscape(targetRec.M20_MobileOutPhone)
            SqlCmd += "','" & SqlEscape(targetRec.M20_OccupationCode)
            SqlCmd += "','" & SqlEscape(targetRec.M20_PostCode)
            SqlCmd += "','" & SqlEscape(targetRec.M20_Status)
            SqlCmd += "','" & SqlEscape(targetRec.M20_OutsidePurpose)
            SqlCmd += "','" & SqlEscape(targetRec.M20_AreaLimit)
            SqlCmd += "','" & SqlEscape(targetRec.M20_Reason)
            SqlCmd += "','" & SqlEscape(targetRec.M20_Memo)
            SqlCmd += "','" & SqlEscape(targetRec.M20_RoomNo)
            SqlCmd += "','" & SqlEscape(targetRec.M20_RoomName)
            SqlCmd += "','" & SqlEscape(targetRec.M20_AssetNo)
            SqlCmd += "','" & SqlEscape(targetRec.M20_Remarks)
            SqlCmd += "','" & SqlEscape(targetRec.M20_Other)
            For j As Integer = 0 To Yobi_su
                SqlCmd += "','" & SqlEscape(targetRec.M20_Yobi(j))
            Next
            SqlCmd += "','" & SqlEscape(targetRec.M20_AddDate)
            SqlCmd += "','" & SqlEscape(targetRec.M20_AddId)
            SqlCmd += "','" & SqlEscape(targetRec.M20_AddTerminal)
            SqlCmd += "','" & SqlEscape(targetRec.M20_UpdateDate)
            SqlCmd += "','" & SqlEscape(targetRec.M20_UpdateId)
            SqlCmd += "','" & SqlEscape(targetRec.M20_UpdateTerminal)
            SqlCmd += "')"
            Cnn.Execute(SqlCmd)
        Finally
            Call DB.DB_Disconnect(Cnn)
            DB = Nothing
        End Try
    End Sub
#End Region

#Region "クラスの領域"

    ''' <summary>
    ''' Fixes the 95-column order, indexes 0 to 94, that GetRows returns. The hard-coded indexes in
    ''' PhoneGetRows must stay in step with this list.
    ''' </summary>
    Private Sub PhoneFieldSet()
        Erase FieldNames
        ReDim FieldNames(94)
        FieldNames(0) = "jnlrecordkey"
        FieldNames(1) = "datakbn"
        FieldNames(2) = "recordkey"
        FieldNames(3) = "delflg"
        FieldNames(4) = "serialno"
        FieldNames(5) = "jcode"
        FieldNames(6) = "building"
        FieldNames(7) = "floor"
        FieldNames(8) = "depart"
        FieldNames(9) = "occupation"
        FieldNames(10) = "post"
        FieldNames(11) = "phonebook"
        FieldNames(12) = "kananame"
        FieldNames(13) = "syurui"
        FieldNames(14) = "extnumber"
        FieldNames(15) = "smartphone"
        FieldNames(16) = "outsidephone"
        FieldNames(17) = "phsInPhone"
        FieldNames(18) = "phsOutPhone"
        FieldNames(19) = "companyInPhone"
        FieldNames(20) = "companyOutPhone"
        FieldNames(21) = "ipInPhone"
        FieldNames(22) = "ipOutPhone"
        FieldNames(23) = "analogInPhone"
        FieldNames(24) = "analogOutPhone"
        FieldNames(25) = "mobileInPhone"
        FieldNames(26) = "mobileOutPhone"
        FieldNames(27) = "occupationCode"
        FieldNames(28) = "postCode"
        FieldNames(29) = "status"
        FieldNames(30) = "outsidepurpose"
        FieldNames(31) = "arealimit"
        FieldNames(32) = "reason"
        FieldNames(33) = "memo"
        FieldNames(34) = "roomno"
        FieldNames(35) = "roomname"
        FieldNames(36) = "assetno"
        FieldNames(37) = "remarks"
        FieldNames(38) = "other"
        Dim i As Integer
        i = 0
        ' Fills positions 39 to 88 with yobi0 to yobi49. The loop stops when i becomes 50.
        Do
            FieldNames(39 + i) = "yobi" & i
            i = i + 1
        Loop Until i > Yobi_su
        FieldNames(89) = "adddate"
        FieldNames(90) = "addid"
        FieldNames(91) = "addterminal"
        FieldNames(92) = "updatedate"
        FieldNames(93) = "updateid"
        FieldNames(94) = "updateterminal"
    End Sub

    ''' <summary>
    ''' フィールド情報とレコードを指定して、そのフィールドの値を返す
    ''' </summary>
    Public Function GetFieldData(fieldName As String, ByRef recData As Type_PhoneMainJournal) As String
        Dim returnStr As String = ""
        ' For example, "Yobi12" gives a tmpStr of "12", so targetIndex becomes 12 and the name
        ' becomes "yobi". A bare "yobi" leaves tmpStr empty, which fails IsNumeric, so it matches
        ' the "yobi" case with index 0. An out-of-range name such as "yobi50" keeps its name,
        ' matches no case, and returns "".
        Dim targetIndex As Integer = 0 ' fieldNameに使用する「任意」フィールド名が指定されていたら、その項目名を指す
        Dim tmpStr As String
        If fieldName.ToLower.StartsWith("yobi") Then
            tmpStr = fieldName.Substring(4)
            ' Reads recData.M20_Yobi.Length, so the record's Yobi array must already be sized, for
            ' example by PhoneClear.
            If IsNumeric(tmpStr) AndAlso CInt(tmpStr) >= 0 AndAlso CInt(tmpStr) < recData.M20_Yobi.Length Then
                targetIndex = CInt(tmpStr)
                fieldName = "yobi"
            End If
        End If
        ' Names are matched case-insensitively. The value is returned trimmed, so a null stored as
        ' " " comes back as "". A field still set to Nothing raises an error on Trim.
        Select Case fieldName.ToLower
            Case "jnlrecordkey"
                returnStr = recData.M20_JnlRecordKey.Trim()
            Case "datakbn"
                returnStr = recData.M20_DataKbn.Trim()
            Case "recordkey"
                returnStr = recData.M20_RecordKey.Trim()
            Case "delflg"
                returnStr = recData.M20_DelFlg.Trim()
            Case "serialno"
                returnStr = recData.M20_SerialNo.Trim()
            Case "jcode"
                returnStr = recData.M20_JCode.Trim()
            Case "building"
                returnStr = recData.M20_Building.Trim()
            Case "floor"
                returnStr = recData.M20_Floor.Trim()
            Case "depart"
                returnStr = recData.M20_Depart.Trim()
            Case "occupation"
                returnStr = recData.M20_Occupation.Trim()
            Case "post"
                returnStr = recData.M20_Post.Trim()
            Case "phonebook"
                returnStr = recData.M20_PhoneBook.Trim()
            Case "kananame"
                returnStr = recData.M20_KanaName.Trim()
            Case "syurui"
                returnStr = recData.M20_Syurui.Trim()
            Case "extnumber"
                returnStr = recData.M20_ExtNumber.Trim()
            Case "smartphone"
                returnStr = recData.M20_SmartPhone.Trim()
            Case "outsidephone"
                returnStr = recData.M20_OutsidePhone.Trim()
            Case "phsinphone"
                returnStr = recData.M20_PhsInPhone.Trim()
            Case "phsoutphone"
                returnStr = recData.M20_PhsOutPhone.Trim()
            Case "companyinphone"
                returnStr = recData.M20_CompanyInPhone.Trim()
            Case "companyoutphone"
                returnStr = recData.M20_CompanyOutPhone.Trim()
            Case "ipinphone"
                returnStr = recData.M20_IpInPhone.Trim()
            Case "ipoutphone"
                returnStr = recData.M20_IpOutPhone.Trim()
            Case "analoginphone"
                returnStr = recData.M20_AnalogInPhone.Trim()
            Case "analogoutphone"
                returnStr = recData.M20_AnalogOutPhone.Trim()
            Case "mobileinphone"
                returnStr = recData.M20_MobileInPhone.Trim()
            Case "mobileoutphone"
                returnStr = recData.M20_MobileOutPhone.Trim()
            Case "occupationcode"
                returnStr = recData.M20_OccupationCode.Trim()
            Case "postcode"
                returnStr = recData.M20_PostCode.Trim()
            Case "status"
                returnStr = recData.M20_Status.Trim()
            Case "outsidepurpose"
                returnStr = recData.M20_OutsidePurpose.Trim()
            Case "arealimit"
                returnStr = recData.M20_AreaLimit.Trim()
            Case "reason"
                returnStr = recData.M20_Reason.Trim()
            Case "memo"
                returnStr = recData.M20_Memo.Trim()
            Case "roomno"
                returnStr = recData.M20_RoomNo.Trim()
            Case "roomname"
                returnStr = recData.M20_RoomName.Trim()
            Case "assetno"
                returnStr = recData.M20_AssetNo.Trim()
            Case "remarks"
                returnStr = recData.M20_Remarks.Trim()
            Case "other"
                returnStr = recData.M20_Other.Trim()
            Case "yobi"
                returnStr = recData.M20_Yobi(targetIndex).Trim()
            Case "adddate"
                returnStr = recData.M20_AddDate.Trim()
            Case "addid"
                returnStr = recData.M20_AddId.Trim()
            Case "addterminal"
                returnStr = recData.M20_AddTerminal.Trim()
            Case "updatedate"
                returnStr = recData.M20_UpdateDate.Trim()
            Case "updateid"
                returnStr = recData.M20_UpdateId.Trim()
            Case "updateterminal"
                returnStr = recData.M20_UpdateTerminal.Trim()
        End Select
        Return returnStr
    End Function

    ''' <summary>
    ''' 指定されたフィールドにデータを設定する
    ''' </summary>
    ''' <param name="fieldName">フィールド名</param>
    ''' <param name="recData">レコード</param>
    ''' <param name="fieldData">設定するデータ</param>
    ''' <returns>失敗時はFalseを返す（フィールド名が定義されていない場合のみ）</returns>
    Public Function SetFieldData(fieldName As String, ByRef recData As Type_PhoneMainJournal, fieldData As String) As Boolean
        Dim returnValue As Boolean = True
        ' Parses "yobiN" the same way GetFieldData does. Out-of-range names such as "yobi50" reach
        ' Case Else and return False, and a bare "yobi" writes slot 0.
        Dim targetIndex As Integer = 0 ' fieldNameに使用する「任意」フィールド名が指定されていたら、その項目名を指す
        Dim tmpStr As String
        If fieldName.ToLower.StartsWith("yobi") Then
            tmpStr = fieldName.Substring(4)
            If IsNumeric(tmpStr) AndAlso CInt(tmpStr) >= 0 AndAlso CInt(tmpStr) < recData.M20_Yobi.Length Then
                targetIndex = CInt(tmpStr)
                fieldName = "yobi"
            End If
        End If
        Select Case fieldName.ToLower
            Case "jnlrecordkey"
                recData.M20_JnlRecordKey = fieldData
            Case "datakbn"
                recData.M20_DataKbn = fieldData
            Case "recordkey"
                recData.M20_RecordKey = fieldData
            Case "delflg"
                recData.M20_DelFlg = fieldData
            Case "serialno"
                ' Non-numeric serial numbers are stored as "0". Every other field is stored
                ' exactly as given, without trimming.
                recData.M20_SerialNo = If(IsNumeric(fieldData), fieldData, "0")
            Case "jcode"
                recData.M20_JCode = fieldData
            Case "building"
                recData.M20_Building = fieldData
            Case "floor"
                recData.M20_Floor = fieldData
            Case "depart"
                recData.M20_Depart = fieldData
            Case "occupation"
                recData.M20_Occupation = fieldData
            Case "post"
                recData.M20_Post = fieldData
            Case "phonebook"
                recData.M20_PhoneBook = fieldData
            Case "kananame"
                recData.M20_KanaName = fieldData
            Case "syurui"
                recData.M20_Syurui = fieldData
            Case "extnumber"
                recData.M20_ExtNumber = fieldData
            Case "smartphone"
                recData.M20_SmartPhone = fieldData
            Case "outsidephone"
                recData.M20_OutsidePhone = fieldData
            Case "phsinphone"
                recData.M20_PhsInPhone = fieldData
            Case "phsoutphone"
                recData.M20_PhsOutPhone = fieldData
            Case "companyinphone"
                recData.M20_CompanyInPhone = fieldData
            Case "companyoutphone"
                recData.M20_CompanyOutPhone = fieldData
            Case "ipinphone"
                recData.M20_IpInPhone = fieldData
            Case "ipoutphone"
                recData.M20_IpOutPhone = fieldData
            Case "analoginphone"
                recData.M20_AnalogInPhone = fieldData
            Case "analogoutphone"
                recData.M20_AnalogOutPhone = fieldData
            Case "mobileinphone"
                recData.M20_MobileInPhone = fieldData
            Case "mobileoutphone"
                recData.M20_MobileOutPhone = fieldData
            Case "occupationcode"
                recData.M20_OccupationCode = fieldData
            Case "postcode"
                recData.M20_PostCode = fieldData
            Case "status"
                recData.M20_Status = fieldData
            Case "outsidepurpose"
                recData.M20_OutsidePurpose = fieldData
            Case "arealimit"
                recData.M20_AreaLimit = fieldData
            Case "reason"
                recData.M20_Reason = fieldData
            Case "memo"
                recData.M20_Memo = fieldData
            Case "roomno"
                recData.M20_RoomNo = fieldData
            Case "roomname"
                recData.M20_RoomName = fieldData
            Case "assetno"
                recData.M20_AssetNo = fieldData
            Case "remarks"
                recData.M20_Remarks = fieldData
            Case "other"
                recData.M20_Other = fieldData
            Case "yobi"
                recData.M20_Yobi(targetIndex) = fieldData
            Case "adddate"
                recData.M20_AddDate = fieldData
            Case "addid"
                recData.M20_AddId = fieldData
            Case "addterminal"
                recData.M20_AddTerminal = fieldData
            Case "updatedate"
                recData.M20_UpdateDate = fieldData
            Case "updateid"
                recData.M20_UpdateId = fieldData
            Case "updateterminal"
                recData.M20_UpdateTerminal = fieldData
            Case Else
                returnValue = False
        End Select
        Return returnValue
    End Function

    ''' <summary>
    ''' Returns a copy of the structure whose Yobi array is still shared with Back_Phone. The index
    ''' must be between 0 and GetRecordCount() - 1.
    ''' </summary>
    Public Function Get_Back_Phone(i As Short) As Type_PhoneMainJournal
        Return Back_Phone(i)
    End Function

    Public Function GetRecordCount() As Integer
        Return Phone_Count
    End Function

    ''' <summary>
    ''' Turns a database null into a single space and returns any other value unchanged as Object.
    ''' The callers' String fields convert it on assignment.
    ''' </summary>
    Private Function Type_Null(ByVal item As Object) As Object
        If IsDBNull(item) Then
            Type_Null = " "
        Else
            Type_Null = item
        End If
    End Function

    ''' <summary>
    ''' Numeric counterpart of Type_Null: a database null becomes 0.
    ''' </summary>
    Private Function Type_Null_Su(ByVal item As Object) As Object
        If IsDBNull(item) Then
            Type_Null_Su = 0
        Else
            Type_Null_Su = item
        End If
    End Function

    ''' <summary>
    ''' Doubles every single quote so a value stays inside its quoted literal. For example, O'Neil
    ''' becomes O''Neil.
    ''' </summary>
    Private Function SqlEscape(ByVal value As String) As String
        Return Replace(value, "'", "''")
    End Function

    ''' <summary>
    ''' A value type, so assignment copies every field but shares the M20_Yobi array reference.
    ''' PhoneCopy and PhoneClear give the target its own array for this reason. MultiFlg through
    ''' LatestStatus have no table columns here, and no database method reads or writes them.
    ''' </summary>
    Public Structure Type_PhoneMainJournal
        ''' <summary>
        ''' ジャーナルレコードキー
        ''' </summary>
        Public M20_JnlRecordKey As String
        Public M20_DataKbn As String
        Public M20_RecordKey As String
        Public M20_DelFlg As String
        Public M20_SerialNo As String
        Public M20_JCode As String
        Public M20_Building As String
        Public M20_Floor As String
        Public M20_Depart As String
        Public M20_Occupation As String
        Public M20_Post As String
        Public M20_PhoneBook As String
        Public M20_KanaName As String
        Public M20_Syurui As String
        Public M20_ExtNumber As String
        Public M20_SmartPhone As String
        Public M20_OutsidePhone As String
        Public M20_PhsInPhone As String
        Public M20_PhsOutPhone As String
        Public M20_CompanyInPhone As String
        Public M20_CompanyOutPhone As String
        Public M20_IpInPhone As String
        Public M20_IpOutPhone As String
        Public M20_AnalogInPhone As String
        Public M20_AnalogOutPhone As String
        Public M20_MobileInPhone As String
        Public M20_MobileOutPhone As String
        Public M20_OccupationCode As String
        Public M20_PostCode As String
        Public M20_Status As String
        Public M20_OutsidePurpose As String
        Public M20_AreaLimit As String
        Public M20_Reason As String
        Public M20_Memo As String
        Public M20_RoomNo As String
        Public M20_RoomName As String
        Public M20_AssetNo As String
        Public M20_Remarks As String
        Public M20_Other As String
        Public M20_Yobi() As String
        Public M20_AddDate As String
        Public M20_AddId As String
        Public M20_AddTerminal As String
        Public M20_UpdateDate As String
        Public M20_UpdateId As String
        Public M20_UpdateTerminal As String
        Public MultiFlg As String
        Public OriginalIndex As String
        Public UpdateFlg As String
        Public EditField As String
        Public Before As String
        Public After As String
        Public EditDate As String
        Public LatestStatus As String
    End Structure
#End Region

    ''' <summary>
    ''' テーブルにフィールドが存在するかどうかを調べる
    ''' </summary>
    Public Function ExistField(fieldName As String) As Boolean
        ExistField = False
        Dim DB As New ClassDB
        Try
            Call DB.DB_Connect(Cnn, HiKg, HiKan)
            Dim recSet As ADODB.Recordset
            ' Only the column names are used: each entry in the result's Fields collection is
            ' compared with fieldName. Any error, including a failed connection, gives False.
            recSet = Cnn.Execute("SELECT * FROM M20_MainJournal ")
            For Each fld In recSet.Fields
                If fld.Name = fieldName Then ExistField = True : Exit For
            Next
        Catch e As Exception
            ExistField = False
        Finally
            Call DB.DB_Disconnect(Cnn)
        End Try
        Return ExistField
    End Function

    ''' <summary>
    ''' DBに未登録の新規レコードキーを返す
    ''' </summary>
    ''' <returns>DBから採番されたレコードキーを返す。失敗時は8桁の数値文字を返す</returns>
    Public Function GetNewRecordKey() As String
        ' Takes the largest journal key, adds 1, and pads the result to 8 digits. For example,
        ' "00000041" gives Val 41, then 42, then "00000042".
        Dim newRecordKey As String = ""
        Dim DB As New ClassDB
        Try
            Call DB.DB_Connect(Cnn, HiKg, HiKan)
            RecSetPhone.Open("SELECT MAX(jnlrecordkey) AS MaxRecordKey FROM M20_MainJournal", Cnn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
            If RecSetPhone.EOF = False Then
                Dim dbData = Type_Null(RecSetPhone.Fields("MaxRecordKey").Value)
                Dim knr As String = dbData.ToString()
                ' On an empty table MAX returns null, which Type_Null turns into " ". Trimmed,
                ' that is "", so no key is built here and Finally supplies "00000001".
                If knr.Trim <> "" Then
                    ' Val reads only leading digits, so "12A" counts as 12. Keys past 99999999 get
                    ' longer than 8 characters, since PadLeft never truncates.
                    newRecordKey = (CLng(Val(knr)) + 1).ToString().PadLeft(8, "0")
                End If
            End If
        Catch e As Exception
            ' No DO
        Finally
            Call DB.DB_Disconnect(Cnn)
            ' Runs on every path, including errors, so the method always returns a non-empty key.
            ' Any failure gives "00000001".
            If newRecordKey = "" Then newRecordKey = "00000001"
        End Try
        Return newRecordKey
    End Function

End Class
