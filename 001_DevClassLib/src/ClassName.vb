' Reads, adds, changes, deletes and resets rows of the M09_Name table through ADODB, opening a
' connection at the start of each operation. NameSelect builds a SELECT from the keys in KeyD_Name
' according to a numeric mode and copies every row into the Back_Name array, which callers then
' walk with GetName_Cnt, GetRecordCount and Get_Back_Name. Changing a row takes two calls on the
' same instance: NameUpdate_Open opens the matching row on the caller's recordset and leaves the
' connection open when a row is found, then NameUpdate or NameUpdate_T writes every column, calls
' Update and disconnects. All methods share the cnn connection, the lobjName recordset and the
' lstrSQL text, so each call overwrites what the previous one left there. Text values reach SQL
' only through SqlText and SqlInList, which escape single quotes.
Option Strict Off
Option Explicit On

Imports ADODB.CursorTypeEnum
Imports ADODB.LockTypeEnum
Imports ADODB.DataTypeEnum
Imports ADODB.ParameterDirectionEnum
Imports ADODB.ConnectionOptionEnum

''' <summary>
''' 共通Ｍ９−９名称マスター読込クラス
''' </summary>
Public Class ClassName

    ''' <summary>
    ''' Holds the SQL text of the latest operation; each method rebuilds it from the start before
    ''' running it, so its value is meaningful only during that call.
    ''' </summary>
    Private lstrSQL As String     'SQLステートメント用
    ''' <summary>
    ''' Recordset used by NameSelect, NameInsert and NameInsert_T; NameSelect closes it in its
    ''' Finally block. NameUpdate_Open, NameUpdate and NameUpdate_T take a parameter with the same
    ''' name, which hides this field inside them, so they work on the caller's recordset instead.
    ''' </summary>
    Private lobjName As New ADODB.Recordset
    ''' <summary>
    ''' Connection handed to ClassDB.DB_Connect at the start of each operation and to DB_Disconnect
    ''' at its end; NameUpdate and NameUpdate_T call only DB_Disconnect, relying on the connection
    ''' NameUpdate_Open left open on this same instance.
    ''' </summary>
    Private cnn As ADODB.Connection
    ''' <summary>
    ''' HiKg and HiKan are passed unchanged as the second and third arguments of every DB_Connect
    ''' call in this class.
    ''' </summary>
    Private HiKg As String
    Private HiKan As String
    ''' <summary>NameSelect の検索条件モード</summary>
    Public Enum ComboType As Short
        ''' <summary>
        ''' The value 18 selects the Case 18 branch of NameSelect: a namecode prefix match combined
        ''' with an exact namedivision match.
        ''' </summary>
        IndexNo_C14 = 18    '名称コード前方一致＆名称区分で抽出
    End Enum

    ''' <summary>
    ''' NameInsert, NameInsert_T, NameUpdate and NameUpdate_T each take a parameter named Data_Name
    ''' that hides this field, so none of them reads it.
    ''' </summary>
    Public Data_Name As TYPE_Name
    ''' <summary>
    ''' Filled by NameSelect with one element per row, in the order the query returns them; it is
    ''' erased at the start of each NameSelect, so it is Nothing after a query that found no rows.
    ''' </summary>
    Public Back_Name() As TYPE_Name
    ''' <summary>
    ''' Search keys read by NameSelect. Which members matter depends on the mode: namecode for 10,
    ''' 11, 13 and 18; namedivision for 12, 13, 14, 16, 17 and 18; linkdivision1 for 14 and 16.
    ''' Other members are ignored.
    ''' </summary>
    Public KeyD_Name As TYPE_Name

    ''' <summary>
    ''' Last valid index of Back_Name after NameSelect, so it is -1 when a read found no rows;
    ''' before any read it keeps its default of 0.
    ''' </summary>
    Private Name_Cnt As Short

    ''' <summary>
    ''' Name_Cnt プロパティ
    ''' </summary>
    Public Function GetName_Cnt() As Short
        ' Use as the upper bound when looping, for example from 0 To GetName_Cnt() calling
        ' Get_Back_Name for each index.
        Return Name_Cnt
    End Function

    ''' <summary>
    ''' Derives the row count from Name_Cnt instead of scanning Back_Name: 3 rows leave Name_Cnt at
    ''' 2 and give 3, and an empty read leaves -1 and gives 0. Before any NameSelect, Name_Cnt is
    ''' still 0, so this returns 1.
    ''' </summary>
    Public Function GetRecordCount() As Integer

        ''Back_Nameを、ゼロ解析するのは遅いため、
        ''読込件数を返す
        Return Name_Cnt + 1
    End Function
    ''' <summary>
    ''' バッファー（Back_Name）取得
    ''' </summary>
    ''' <param name="i">取得するインデックス</param>
    ''' <returns>TYPE_Name</returns>
    Public Function Get_Back_Name(i As Short) As TYPE_Name
        ' Valid indexes run from 0 to GetName_Cnt(); after an empty read Back_Name is Nothing and
        ' every index fails. TYPE_Name is a structure, so the caller receives a copy, but its
        ' yobiTbl member still refers to the same array as the buffer element.
        Return Back_Name(i)
    End Function

    ''' <summary>
    ''' 名称マスター情報読込
    ''' </summary>
    ''' <param name="R_Mode">検索条件モード</param>
    ''' <returns>リターンコード OK 成功 NG 失敗</returns>
    ''' <remarks>読み込んだデータは、Back_Nameに設定する。</remarks>
    Public Function NameSelect(ByRef R_Mode As Short) As String
        ' Used only for DecryptString when R_Mode is 15.
        Dim clsClassComm As New ClassCommon    '編集クラス
        Dim clsClassDB As New ClassDB()      'データベースクラス
        Dim RTN As String
        Dim idx As Short

        'クラスのインスタンス生成
        clsClassDB.DB_Connect(cnn, HiKg, HiKan)

        ' RTN becomes OK only inside the row loop, so a query that runs without error but finds no
        ' rows still returns NG.
        RTN = "NG"

        ' Erase sets Back_Name to Nothing before the query, so rows from an earlier call never
        ' survive, even when Open later throws.
        Erase Back_Name

        '名称マスターのデータ読込み
        lstrSQL = "select * from M09_Name "
        'それぞれの条件により分岐

        Select Case R_Mode

            '名称コードのみ
            Case 10
                ' Exact namecode match with no ORDER BY, so the row order is left to the database.
                lstrSQL = lstrSQL & " Where namecode = '" & SqlText(KeyD_Name.M09_namecode) & "'"

                '名称コード以降
            Case 11
                ' String comparison under the database's collation, so every code from the given
                ' one upward is returned; sorting is by line first, so the rows are not
                ' necessarily in namecode order.
                lstrSQL = lstrSQL & " Where namecode >= '" & SqlText(KeyD_Name.M09_namecode) & "'"
                lstrSQL = lstrSQL & " Order by line, namecode "

                '名称区分で抽出
            Case 12
                ' Every code in one division, sorted by line and then namecode.
                lstrSQL = lstrSQL & " Where namedivision = '" & SqlText(KeyD_Name.M09_namedivision) & "'"
                lstrSQL = lstrSQL & " Order by  line, namecode"

                '名称コード＆名称区分で抽出
            Case 13
                lstrSQL = lstrSQL & " Where namecode = '" & SqlText(KeyD_Name.M09_namecode) & "'"
                lstrSQL = lstrSQL & " AND   namedivision = '" & SqlText(KeyD_Name.M09_namedivision) & "'"

                '名称区分＆リンク区分1で抽出（名称コード00を除く）
            Case 14
                ' Rows whose namecode is '00' are left out here; Case 16 applies the same division
                ' and linkdivision1 filter without this exclusion.
                lstrSQL = lstrSQL & " Where namecode <> '00'"
                lstrSQL = lstrSQL & " AND namedivision = '" & SqlText(KeyD_Name.M09_namedivision) & "'"
                lstrSQL = lstrSQL & " AND linkdivision1 = '" & SqlText(KeyD_Name.M09_linkdivision1) & "'"
                lstrSQL = lstrSQL & " Order by  line, namecode"

                '名称区分＆リンク区分1全て
            Case 16
                ' Same filter as Case 14 but keeps namecode '00' rows.
                lstrSQL = lstrSQL & " Where  namedivision = '" & SqlText(KeyD_Name.M09_namedivision) & "'"
                lstrSQL = lstrSQL & " AND linkdivision1 = '" & SqlText(KeyD_Name.M09_linkdivision1) & "'"
                lstrSQL = lstrSQL & " Order by  line, namecode"

                ' 区分名称一覧読込み
            Case 17
                ' M09_namedivision carries a comma-separated list here, for example "'01', 02"
                ' becomes IN('01',02) after SqlInList.
                lstrSQL = lstrSQL & " Where namedivision IN(" & SqlInList(KeyD_Name.M09_namedivision) & ")"
                lstrSQL = lstrSQL & " Order by  namedivision, namecode"

            Case 18
                ' Prefix match: namecode "A1" gives LIKE 'A1%', which matches A1, A10 or A1X.
                ' SqlText runs on the code before the % is appended.
                lstrSQL &= " WHERE namecode LIKE '" & SqlText(KeyD_Name.M09_namecode) & "%'"
                lstrSQL &= " AND   namedivision = '" & SqlText(KeyD_Name.M09_namedivision) & "'"

            ' Any other mode, including 15, which the row loop checks for, shows this warning and
            ' then still runs the base query with no WHERE clause, so every row of the table is
            ' read.
            Case Else
                Dim sMsg As String
                sMsg = "読込モード " & R_Mode & " はサポートされていません。最新のライブラリを使用してください。"
                System.Windows.Forms.MessageBox.Show(sMsg, "Nameクラス", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Select

        Try
        ' Forward-only cursor: the loop below reads each row once, from first to last, and never
        ' moves back.
        lobjName.Open(lstrSQL, cnn, adOpenForwardOnly, adLockOptimistic)

        idx = 0
        While lobjName.EOF <> True
            ' ReDim Preserve grows the array by one element per row and keeps the earlier rows, so
            ' after the loop Back_Name holds exactly idx elements.
            ReDim Preserve Back_Name(idx)

            With Back_Name(idx)
                ' Every column passes through Type_Null or Type_Null_Su, so a NULL text column
                ' becomes " " and a NULL line, seireki or number becomes 0.
                .M09_namecode = Type_Null(lobjName.Fields("namecode").Value)
                .M09_namename = Type_Null(lobjName.Fields("namename").Value)
                .M09_shortname1 = Type_Null(lobjName.Fields("shortname1").Value)
                .M09_shortname2 = Type_Null(lobjName.Fields("shortname2").Value)
                .M09_shortname3 = Type_Null(lobjName.Fields("shortname3").Value)
                .M09_linkdivision1 = Type_Null(lobjName.Fields("linkdivision1").Value)
                ' Only mode 15 decrypts linkdivision1 with ClassCommon.DecryptString; if
                ' decryption throws, the value read from the table is kept as it is.
                If R_Mode = 15 Then
                    Dim wk As String
                    Try
                        wk = clsClassComm.DecryptString(.M09_linkdivision1, "<LINK_PASSWORD>")
                        .M09_linkdivision1 = wk
                    Catch ex As Exception

                    End Try
                End If
                ' The read order of the remaining columns does not matter, because each one is
                ' fetched by name.
                .M09_linkdivision2 = Type_Null(lobjName.Fields("linkdivision2").Value)
                .M09_namedivision = Type_Null(lobjName.Fields("namedivision").Value)
                .M09_line = Type_Null_Su(lobjName.Fields("line").Value)
                .M09_startdate = Type_Null(lobjName.Fields("startdate").Value)
                .M09_enddate = Type_Null(lobjName.Fields("enddate").Value)
                .M09_seireki = Type_Null_Su(lobjName.Fields("seireki").Value)
                .M09_number = Type_Null_Su(lobjName.Fields("number").Value)
                .M09_comment = Type_Null(lobjName.Fields("comment").Value)
                ' ReDim without Preserve gives a fresh array of 51 slots for each row. Slot 0 is
                ' set to "" and slots 1 to 50 mirror yobi1 to yobi50, so index n matches column
                ' yobin. The array and the named members are separate: assigning M09_yobi3 later
                ' does not change yobiTbl(3).
                ReDim .yobiTbl(50)

                .yobiTbl(0) = ""
                .M09_yobi1 = Type_Null(lobjName.Fields("yobi1").Value)
                .yobiTbl(1) = .M09_yobi1
                .M09_yobi2 = Type_Null(lobjName.Fields("yobi2").Value)
                .yobiTbl(2) = .M09_yobi2
                .M09_yobi3 = Type_Null(lobjName.Fields("yobi3").Value)
                .yobiTbl(3) = .M09_yobi3
                .M09_yobi4 = Type_Null(lobjName.Fields("yobi4").Value)
                .yobiTbl(4) = .M09_yobi4
                .M09_yobi5 = Type_Null(lobjName.Fields("yobi5").Value)
                .yobiTbl(5) = .M09_yobi5
                .M09_yobi6 = Type_Null(lobjName.Fields("yobi6").Value)
                .yobiTbl(6) = .M09_yobi6
                .M09_yobi7 = Type_Null(lobjName.Fields("yobi7").Value)
                .yobiTbl(7) = .M09_yobi7
                .M09_yobi8 = Type_Null(lobjName.Fields("yobi8").Value)
                .yobiTbl(8) = .M09_yobi8
                .M09_yobi9 = Type_Null(lobjName.Fields("yobi9").Value)
                .yobiTbl(9) = .M09_yobi9
                .M09_yobi10 = Type_Null(lobjName.Fields("yobi10").Value)
                .yobiTbl(10) = .M09_yobi10
                .M09_yobi11 = Type_Null(lobjName.Fields("yobi11").Value)
                .yobiTbl(11) = .M09_yobi11
                .M09_yobi12 = Type_Null(lobjName.Fields("yobi12").Value)
                .yobiTbl(12) = .M09_yobi12
                .M09_yobi13 = Type_Null(lobjName.Fields("yobi13").Value)
                .yobiTbl(13) = .M09_yobi13
                .M09_yobi14 = Type_Null(lobjName.Fields("yobi14").Value)
                .yobiTbl(14) = .M09_yobi14
                .M09_yobi15 = Type_Null(lobjName.Fields("yobi15").Value)
                .yobiTbl(15) = .M09_yobi15
                .M09_yobi16 = Type_Null(lobjName.Fields("yobi16").Value)
                .yobiTbl(16) = .M09_yobi16
                .M09_yobi17 = Type_Null(lobjName.Fields("yobi17").Value)
                .yobiTbl(17) = .M09_yobi17
                .M09_yobi18 = Type_Null(lobjName.Fields("yobi18").Value)
                .yobiTbl(18) = .M09_yobi18
                .M09_yobi19 = Type_Null(lobjName.Fields("yobi19").Value)
                .yobiTbl(19) = .M09_yobi19
                .M09_yobi20 = Type_Null(lobjName.Fields("yobi20").Value)
                .yobiTbl(20) = .M09_yobi20
                .M09_yobi21 = Type_Null(lobjName.Fields("yobi21").Value)
                .yobiTbl(21) = .M09_yobi21
                .M09_yobi22 = Type_Null(lobjName.Fields("yobi22").Value)
                .yobiTbl(22) = .M09_yobi22
                .M09_yobi23 = Type_Null(lobjName.Fields("yobi23").Value)
                .yobiTbl(23) = .M09_yobi23
                .M09_yobi24 = Type_Null(lobjName.Fields("yobi24").Value)
                .yobiTbl(24) = .M09_yobi24
                .M09_yobi25 = Type_Null(lobjName.Fields("yobi25").Value)
                .yobiTbl(25) = .M09_yobi25
                .M09_yobi26 = Type_Null(lobjName.Fields("yobi26").Value)
                .yobiTbl(26) = .M09_yobi26
                .M09_yobi27 = Type_Null(lobjName.Fields("yobi27").Value)
                .yobiTbl(27) = .M09_yobi27
                .M09_yobi28 = Type_Null(lobjName.Fields("yobi28").Value)
                .yobiTbl(28) = .M09_yobi28
                .M09_yobi29 = Type_Null(lobjName.Fields("yobi29").Value)
                .yobiTbl(29) = .M09_yobi29
                .M09_yobi30 = Type_Null(lobjName.Fields("yobi30").Value)
                .yobiTbl(30) = .M09_yobi30
                .M09_yobi31 = Type_Null(lobjName.Fields("yobi31").Value)
                .yobiTbl(31) = .M09_yobi31
                .M09_yobi32 = Type_Null(lobjName.Fields("yobi32").Value)
                .yobiTbl(32) = .M09_yobi32
                .M09_yobi33 = Type_Null(lobjName.Fields("yobi33").Value)
                .yobiTbl(33) = .M09_yobi33
                .M09_yobi34 = Type_Null(lobjName.Fields("yobi34").Value)
                .yobiTbl(34) = .M09_yobi34
                .M09_yobi35 = Type_Null(lobjName.Fields("yobi35").Value)
                .yobiTbl(35) = .M09_yobi35
                .M09_yobi36 = Type_Null(lobjName.Fields("yobi36").Value)
                .yobiTbl(36) = .M09_yobi36
                .M09_yobi37 = Type_Null(lobjName.Fields("yobi37").Value)
                .yobiTbl(37) = .M09_yobi37
                .M09_yobi38 = Type_Null(lobjName.Fields("yobi38").Value)
                .yobiTbl(38) = .M09_yobi38
                .M09_yobi39 = Type_Null(lobjName.Fields("yobi39").Value)
                .yobiTbl(39) = .M09_yobi39
                .M09_yobi40 = Type_Null(lobjName.Fields("yobi40").Value)
                .yobiTbl(40) = .M09_yobi40
                .M09_yobi41 = Type_Null(lobjName.Fields("yobi41").Value)
                .yobiTbl(41) = .M09_yobi41
                .M09_yobi42 = Type_Null(lobjName.Fields("yobi42").Value)
                .yobiTbl(42) = .M09_yobi42
                .M09_yobi43 = Type_Null(lobjName.Fields("yobi43").Value)
                .yobiTbl(43) = .M09_yobi43
                .M09_yobi44 = Type_Null(lobjName.Fields("yobi44").Value)
                .yobiTbl(44) = .M09_yobi44
                .M09_yobi45 = Type_Null(lobjName.Fields("yobi45").Value)
                .yobiTbl(45) = .M09_yobi45
                .M09_yobi46 = Type_Null(lobjName.Fields("yobi46").Value)
                .yobiTbl(46) = .M09_yobi46
                .M09_yobi47 = Type_Null(lobjName.Fields("yobi47").Value)
                .yobiTbl(47) = .M09_yobi47
                .M09_yobi48 = Type_Null(lobjName.Fields("yobi48").Value)
                .yobiTbl(48) = .M09_yobi48
                .M09_yobi49 = Type_Null(lobjName.Fields("yobi49").Value)
                .yobiTbl(49) = .M09_yobi49
                .M09_yobi50 = Type_Null(lobjName.Fields("yobi50").Value)
                .yobiTbl(50) = .M09_yobi50

                ' Audit columns are read through Type_Null like the other text columns, so a NULL
                ' one becomes " ".
                .M09_adddate = Type_Null(lobjName.Fields("adddate").Value)
                .M09_addid = Type_Null(lobjName.Fields("addid").Value)
                .M09_addterminal = Type_Null(lobjName.Fields("addterminal").Value)
                .M09_updatedate = Type_Null(lobjName.Fields("updatedate").Value)
                .M09_updateid = Type_Null(lobjName.Fields("updateid").Value)
                .M09_updateterminal = Type_Null(lobjName.Fields("updateterminal").Value)

            End With

            ' Set on every row; reaching this line even once is enough for an OK result.
            RTN = "OK"

            ''レコードポインター目的位置への移動
            idx = idx + 1
            ' idx is incremented before MoveNext, so after the last row it equals the number of
            ' rows read.
            lobjName.MoveNext()
        End While

        ' Stores the last index: 3 rows give 2, no rows give -1. If Open or a field read throws,
        ' this line is skipped, so Name_Cnt keeps its earlier value while Back_Name has already
        ' been erased.
        Name_Cnt = idx - 1

        Finally
        ''レコードポインターを閉じる
        If lobjName.State <> ADODB.ObjectStateEnum.adStateClosed Then lobjName.Close()

        'クラスのインスタンス削除
        clsClassDB.DB_Disconnect(cnn)
        End Try
        ' Reached only when no exception escaped; the Finally block has already closed the
        ' recordset and disconnected.
        clsClassDB = Nothing
        clsClassComm = Nothing

        '終了
        Return RTN

    End Function
    ''' <summary>
    ''' 名称マスター　追加処理
    ''' </summary>
    ''' <param name="Data_Name">マスター情報</param>
    Public Sub NameInsert(ByVal Data_Name As TYPE_Name)
        ' Connects, builds a single INSERT from the whole structure and runs it; the yobi values
        ' come from the named members M09_yobi1 to M09_yobi50, not from yobiTbl.
        Dim clsClassDB As New ClassDB      'データベース

        'クラスのインスタンス生成
        clsClassDB.DB_Connect(cnn, HiKg, HiKan)

        lstrSQL = ""
        ' No column list is given, so the 70 values below are matched to the table's columns
        ' purely by position; any change to the columns of M09_Name needs the same change here and
        ' in NameInsert_T.
        lstrSQL = lstrSQL & "Insert into M09_Name "
        ' Text values are wrapped in quotes after SqlText doubles any embedded quote, for example
        ' "A'1" becomes 'A''1'. line and number are written bare, so a line of 12 adds ",12",
        ' while seireki is written inside quotes without SqlText.
        lstrSQL = lstrSQL & " values ("

        '名称コード
        lstrSQL = lstrSQL & " '" & SqlText(Data_Name.M09_namecode) & "'"

        '名称
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_namename) & "'"

        '略称1
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_shortname1) & "'"

        '略称2
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_shortname2) & "'"

        '略称3
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_shortname3) & "'"

        'リンク区分1
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_linkdivision1) & "'"

        'リンク区分2
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_linkdivision2) & "'"

        '名称区分
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_namedivision) & "'"

        '行番号
        lstrSQL = lstrSQL & "," & Data_Name.M09_line

        '開始日
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_startdate) & "'"

        '終了日
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_enddate) & "'"

        '西暦
        lstrSQL = lstrSQL & ",'" & Data_Name.M09_seireki & "'"

        '数値
        lstrSQL = lstrSQL & "," & Data_Name.M09_number

        'コメント
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_comment) & "'"

        '予備1
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_yobi1) & "'"

        '予備2
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_yobi2) & "'"

        '予備3
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_yobi3) & "'"

        '予備4
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_yobi4) & "'"

        '予備5
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_yobi5) & "'"

        '予備6
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_yobi6) & "'"

        '予備7
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_yobi7) & "'"

        '予備8
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_yobi8) & "'"

        '予備9
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_yobi9) & "'"

        '予備10
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_yobi10) & "'"

        '予備11
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_yobi11) & "'"

        '予備12
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_yobi12) & "'"

        '予備13
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_yobi13) & "'"

        '予備14
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_yobi14) & "'"

        '予備15
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_yobi15) & "'"

        '予備16
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_yobi16) & "'"

        '予備17
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_yobi17) & "'"

        '予備18
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_yobi18) & "'"

        '予備19
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_yobi19) & "'"

        '予備20
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_yobi20) & "'"

        '予備21
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_yobi21) & "'"

        '予備22
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_yobi22) & "'"

        '予備23
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_yobi23) & "'"

        '予備24
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_yobi24) & "'"

        '予備25
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_yobi25) & "'"

        '予備26
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_yobi26) & "'"

        '予備27
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_yobi27) & "'"

        '予備28
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_yobi28) & "'"

        '予備29
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_yobi29) & "'"

        '予備30
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_yobi30) & "'"

        '予備31
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_yobi31) & "'"

        '予備32
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_yobi32) & "'"

        '予備33
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_yobi33) & "'"

        '予備34
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_yobi34) & "'"

        '予備35
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_yobi35) & "'"

        '予備36
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_yobi36) & "'"

        '予備37
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_yobi37) & "'"

        '予備38
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_yobi38) & "'"

        '予備39
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_yobi39) & "'"

        '予備40
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_yobi40) & "'"

        '予備41
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_yobi41) & "'"

        '予備42
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_yobi42) & "'"

        '予備43
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_yobi43) & "'"

        '予備44
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_yobi44) & "'"

        '予備45
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_yobi45) & "'"

        '予備46
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_yobi46) & "'"

        '予備47
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_yobi47) & "'"

        '予備48
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_yobi48) & "'"

        '予備49
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_yobi49) & "'"

        '予備50
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_yobi50) & "'"

        '登録日時
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_adddate) & "'"

        '登録ＩＤ
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_addid) & "'"

        '登録端末
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_addterminal) & "'"

        '更新日時
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_updatedate) & "'"

        '更新ＩＤ
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_updateid) & "'"

        '更新端末
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_updateterminal) & "'"

        ' Closes the value list opened after "values (".
        lstrSQL = lstrSQL & " )"

        Try
            ' The INSERT runs through Recordset.Open. The Finally block disconnects whether it
            ' succeeds or not, and an error from Open still reaches the caller.
            lobjName.Open(lstrSQL, cnn, adOpenDynamic, adLockOptimistic)
        Finally
            'クラスのインスタンス削除
            clsClassDB.DB_Disconnect(cnn)
        End Try

    End Sub
    ''' <summary>
    ''' 名称マスター追加(トランザクション処理用)
    ''' </summary>
    ''' <param name="Data_Name">マスター情報</param>
    ''' <remarks>トランザクション開始後にコールされる</remarks>
    Public Sub NameInsert_T(ByVal Data_Name As TYPE_Name)
        ' Builds the same INSERT as NameInsert, but takes the yobi values from yobiTbl.
        Dim clsClassDB As New ClassDB      'データベース
        Dim idx As Integer

        'クラスのインスタンス生成
        clsClassDB.DB_Connect(cnn, HiKg, HiKan)

        ' The value order must stay identical to NameInsert: code, names, link divisions,
        ' division, line, dates, seireki, number, comment, 50 yobi values, then the six audit
        ' columns.
        lstrSQL = ""
        lstrSQL = lstrSQL & "Insert into M09_Name "
        lstrSQL = lstrSQL & " values ("

        '名称コード
        lstrSQL = lstrSQL & " '" & SqlText(Data_Name.M09_namecode) & "'"

        '名称
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_namename) & "'"

        '略称1
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_shortname1) & "'"

        '略称2
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_shortname2) & "'"

        '略称3
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_shortname3) & "'"

        'リンク区分1
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_linkdivision1) & "'"

        'リンク区分2
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_linkdivision2) & "'"

        '名称区分
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_namedivision) & "'"

        '行番号
        lstrSQL = lstrSQL & "," & Data_Name.M09_line

        '開始日
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_startdate) & "'"

        '終了日
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_enddate) & "'"

        '西暦
        lstrSQL = lstrSQL & ",'" & Data_Name.M09_seireki & "'"

        '数値
        lstrSQL = lstrSQL & "," & Data_Name.M09_number

        'コメント
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_comment) & "'"

        ' Columns yobi1 to yobi50 come from yobiTbl(1) to yobiTbl(50), so callers must fill
        ' yobiTbl instead of the named members. A TYPE_Name whose yobiTbl was never allocated
        ' fails here with a null reference (NameSelect and NameClear allocate it), and one with
        ' fewer than 51 slots fails with an index error.
        For idx = 1 To 50
            lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.yobiTbl(idx)) & "'"
        Next

        '登録日時
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_adddate) & "'"

        '登録ＩＤ
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_addid) & "'"

        '登録端末
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_addterminal) & "'"

        '更新日時
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_updatedate) & "'"

        '更新ＩＤ
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_updateid) & "'"

        '更新端末
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Name.M09_updateterminal) & "'"

        lstrSQL = lstrSQL & " )"

        ' There is no Try/Finally here: an exception from Open reaches the caller before
        ' DB_Disconnect runs.
        lobjName.Open(lstrSQL, cnn, adOpenDynamic, adLockOptimistic)

        'クラスのインスタンス削除
        clsClassDB.DB_Disconnect(cnn)

        clsClassDB = Nothing
    End Sub
    ''' <summary>
    ''' 名称マスター　データの内容変更
    ''' </summary>
    ''' <param name="nameCode">名称コード</param>
    ''' <param name="lobjName">データセットリターン用</param>
    ''' <param name="nameDiv">名称区分</param>
    ''' <returns>リターンコード  OK 成功 NG 失敗</returns>
    ''' <remarks>lobjNameにデータセットを返す</remarks>
    Public Function NameUpdate_Open(ByVal nameCode As String, ByRef lobjName As ADODB.Recordset, Optional ByVal nameDiv As String = "") As String
        ' Only disconnects; the connection itself is opened on the next line with the shared cnn.
        Dim clsClassDB As New ClassDB      'データベース

        Dim RTN As String

        'クラスのインスタンス生成
        clsClassDB.DB_Connect(cnn, HiKg, HiKan)

        ' Both keys are trimmed before escaping, so " 01 " looks up '01'. A blank nameDiv drops
        ' the division filter; several rows can then match, and NameUpdate writes only the current
        ' one, the first.
        lstrSQL = "SELECT * FROM M09_Name"
        lstrSQL = lstrSQL & " WHERE  namecode = '" & SqlText(nameCode.Trim) & "'"
        If nameDiv.Trim <> "" Then
            lstrSQL = lstrSQL & " AND  namedivision = '" & SqlText(nameDiv.Trim) & "'"
        End If

        Try
            ' Opens the caller's recordset (the parameter hides the field) with optimistic
            ' locking, so that changed fields can later be saved with Update.
            lobjName.Open(lstrSQL, cnn, adOpenForwardOnly, adLockOptimistic)
        Catch
            ' On failure the connection is closed first, then Throw without an argument rethrows
            ' the original exception with its stack trace.
            clsClassDB.DB_Disconnect(cnn)
            Throw
        End Try

        ' With no match, the method returns NG and closes the connection here, so NameUpdate must
        ' not follow. With a match, both the connection and the recordset stay open for NameUpdate
        ' or NameUpdate_T, which close the connection.
        If lobjName.EOF = True Then
            RTN = "NG"
            clsClassDB.DB_Disconnect(cnn)
        Else
            RTN = "OK"
        End If

        '終了
        clsClassDB = Nothing
        NameUpdate_Open = RTN

    End Function
    ''' <summary>
    ''' 名称マスター　データ更新
    ''' </summary>
    ''' <param name="Data_Name">マスター情報</param>
    ''' <param name="lobjName">データセット</param>
    Public Sub NameUpdate(ByVal Data_Name As TYPE_Name, lobjName As ADODB.Recordset)
        ' Used only for DB_Disconnect. No DB_Connect happens here, so lobjName must come from a
        ' successful NameUpdate_Open on this same instance, whose cnn is still open.
        Dim clsClassDB As New ClassDB      'データベース

        '値のセット

        '名称コード
        lobjName.Fields("namecode").Value = Data_Name.M09_namecode

        '名称
        lobjName.Fields("namename").Value = Data_Name.M09_namename

        '略称1
        lobjName.Fields("shortname1").Value = Data_Name.M09_shortname1

        '略称2
        lobjName.Fields("shortname2").Value = Data_Name.M09_shortname2

        '略称3
        lobjName.Fields("shortname3").Value = Data_Name.M09_shortname3

        'リンク区分1
        lobjName.Fields("linkdivision1").Value = Data_Name.M09_linkdivision1

        'リンク区分2
        lobjName.Fields("linkdivision2").Value = Data_Name.M09_linkdivision2

        '名称区分
        lobjName.Fields("namedivision").Value = Data_Name.M09_namedivision

        '行番号
        lobjName.Fields("line").Value = Data_Name.M09_line

        '開始日
        lobjName.Fields("startdate").Value = Data_Name.M09_startdate

        '終了日
        lobjName.Fields("enddate").Value = Data_Name.M09_enddate

        '西暦
        lobjName.Fields("seireki").Value = Data_Name.M09_seireki

        '数値
        lobjName.Fields("number").Value = Data_Name.M09_number

        'コメント
        lobjName.Fields("comment").Value = Data_Name.M09_comment

        '予備1
        lobjName.Fields("yobi1").Value = Data_Name.M09_yobi1

        '予備2
        lobjName.Fields("yobi2").Value = Data_Name.M09_yobi2

        '予備3
        lobjName.Fields("yobi3").Value = Data_Name.M09_yobi3

        '予備4
        lobjName.Fields("yobi4").Value = Data_Name.M09_yobi4

        '予備5
        lobjName.Fields("yobi5").Value = Data_Name.M09_yobi5

        '予備6
        lobjName.Fields("yobi6").Value = Data_Name.M09_yobi6

        '予備7
        lobjName.Fields("yobi7").Value = Data_Name.M09_yobi7

        '予備8
        lobjName.Fields("yobi8").Value = Data_Name.M09_yobi8

        '予備9
        lobjName.Fields("yobi9").Value = Data_Name.M09_yobi9

        '予備10
        lobjName.Fields("yobi10").Value = Data_Name.M09_yobi10

        '予備11
        lobjName.Fields("yobi11").Value = Data_Name.M09_yobi11

        '予備12
        lobjName.Fields("yobi12").Value = Data_Name.M09_yobi12

        '予備13
        lobjName.Fields("yobi13").Value = Data_Name.M09_yobi13

        '予備14
        lobjName.Fields("yobi14").Value = Data_Name.M09_yobi14

        '予備15
        lobjName.Fields("yobi15").Value = Data_Name.M09_yobi15

        '予備16
        lobjName.Fields("yobi16").Value = Data_Name.M09_yobi16

        '予備17
        lobjName.Fields("yobi17").Value = Data_Name.M09_yobi17

        '予備18
        lobjName.Fields("yobi18").Value = Data_Name.M09_yobi18

        '予備19
        lobjName.Fields("yobi19").Value = Data_Name.M09_yobi19

        '予備20
        lobjName.Fields("yobi20").Value = Data_Name.M09_yobi20

        '予備21
        lobjName.Fields("yobi21").Value = Data_Name.M09_yobi21

        '予備22
        lobjName.Fields("yobi22").Value = Data_Name.M09_yobi22

        '予備23
        lobjName.Fields("yobi23").Value = Data_Name.M09_yobi23

        '予備24
        lobjName.Fields("yobi24").Value = Data_Name.M09_yobi24

        '予備25
        lobjName.Fields("yobi25").Value = Data_Name.M09_yobi25

        '予備26
        lobjName.Fields("yobi26").Value = Data_Name.M09_yobi26

        '予備27
        lobjName.Fields("yobi27").Value = Data_Name.M09_yobi27

        '予備28
        lobjName.Fields("yobi28").Value = Data_Name.M09_yobi28

        '予備29
        lobjName.Fields("yobi29").Value = Data_Name.M09_yobi29

        '予備30
        lobjName.Fields("yobi30").Value = Data_Name.M09_yobi30

        '予備31
        lobjName.Fields("yobi31").Value = Data_Name.M09_yobi31

        '予備32
        lobjName.Fields("yobi32").Value = Data_Name.M09_yobi32

        '予備33
        lobjName.Fields("yobi33").Value = Data_Name.M09_yobi33

        '予備34
        lobjName.Fields("yobi34").Value = Data_Name.M09_yobi34

        '予備35
        lobjName.Fields("yobi35").Value = Data_Name.M09_yobi35

        '予備36
        lobjName.Fields("yobi36").Value = Data_Name.M09_yobi36

        '予備37
        lobjName.Fields("yobi37").Value = Data_Name.M09_yobi37

        '予備38
        lobjName.Fields("yobi38").Value = Data_Name.M09_yobi38

        '予備39
        lobjName.Fields("yobi39").Value = Data_Name.M09_yobi39

        '予備40
        lobjName.Fields("yobi40").Value = Data_Name.M09_yobi40

        '予備41
        lobjName.Fields("yobi41").Value = Data_Name.M09_yobi41

        '予備42
        lobjName.Fields("yobi42").Value = Data_Name.M09_yobi42

        '予備43
        lobjName.Fields("yobi43").Value = Data_Name.M09_yobi43

        '予備44
        lobjName.Fields("yobi44").Value = Data_Name.M09_yobi44

        '予備45
        lobjName.Fields("yobi45").Value = Data_Name.M09_yobi45

        '予備46
        lobjName.Fields("yobi46").Value = Data_Name.M09_yobi46

        '予備47
        lobjName.Fields("yobi47").Value = Data_Name.M09_yobi47

        '予備48
        lobjName.Fields("yobi48").Value = Data_Name.M09_yobi48

        '予備49
        lobjName.Fields("yobi49").Value = Data_Name.M09_yobi49

        '予備50
        lobjName.Fields("yobi50").Value = Data_Name.M09_yobi50

        '登録日時
        lobjName.Fields("adddate").Value = Data_Name.M09_adddate

        '登録ＩＤ
        lobjName.Fields("addid").Value = Data_Name.M09_addid

        '登録端末
        lobjName.Fields("addterminal").Value = Data_Name.M09_addterminal

        '更新日時
        lobjName.Fields("updatedate").Value = Data_Name.M09_updatedate

        '更新ＩＤ
        lobjName.Fields("updateid").Value = Data_Name.M09_updateid

        '更新端末
        lobjName.Fields("updateterminal").Value = Data_Name.M09_updateterminal

        '更新終了
        Try
            ' Every column was overwritten above, including namecode, namedivision and the add
            ' audit columns, so Data_Name must carry the full row, for example a Back_Name element
            ' from NameSelect; otherwise those columns take whatever Data_Name holds. The yobi
            ' values here come from M09_yobi1 to M09_yobi50. The Finally block disconnects even if
            ' Update fails, and the error still propagates.
            lobjName.Update()
        Finally
            'クラスのインスタンス削除
            clsClassDB.DB_Disconnect(cnn)
        End Try

    End Sub
    ''' <summary>
    ''' 名称マスター　データの内容変更(トランザクション処理用)
    ''' </summary>
    ''' <param name="Data_Name">マスター情報</param>
    ''' <param name="lobjName">データセット</param>
    ''' <remarks>トランザクション中にコールされる</remarks>
    Public Sub NameUpdate_T(ByVal Data_Name As TYPE_Name, lobjName As ADODB.Recordset)
        ' Like NameUpdate, but the yobi columns come from yobiTbl, and there is no Try/Finally: an
        ' error from Update reaches the caller before DB_Disconnect runs.
        Dim clsClassDB As New ClassDB      'データベース
        Dim idx As Integer

        '値のセット

        '名称コード
        lobjName.Fields("namecode").Value = Data_Name.M09_namecode

        '名称
        lobjName.Fields("namename").Value = Data_Name.M09_namename

        '略称1
        lobjName.Fields("shortname1").Value = Data_Name.M09_shortname1

        '略称2
        lobjName.Fields("shortname2").Value = Data_Name.M09_shortname2

        '略称3
        lobjName.Fields("shortname3").Value = Data_Name.M09_shortname3

        'リンク区分1
        lobjName.Fields("linkdivision1").Value = Data_Name.M09_linkdivision1

        'リンク区分2
        lobjName.Fields("linkdivision2").Value = Data_Name.M09_linkdivision2

        '名称区分
        lobjName.Fields("namedivision").Value = Data_Name.M09_namedivision

        '行番号
        lobjName.Fields("line").Value = Data_Name.M09_line

        '開始日
        lobjName.Fields("startdate").Value = Data_Name.M09_startdate

        '終了日
        lobjName.Fields("enddate").Value = Data_Name.M09_enddate

        '西暦
        lobjName.Fields("seireki").Value = Data_Name.M09_seireki

        '数値
        lobjName.Fields("number").Value = Data_Name.M09_number

        'コメント
        lobjName.Fields("comment").Value = Data_Name.M09_comment

        ' Field names are built as "yobi" & idx, so idx 7 writes yobiTbl(7) into column yobi7;
        ' yobiTbl(0) is never written. A yobiTbl with fewer than 51 slots fails inside this loop.
        For idx = 1 To 50
            lobjName.Fields("yobi" & idx).Value = Data_Name.yobiTbl(idx)
        Next

        '登録日時
        lobjName.Fields("adddate").Value = Data_Name.M09_adddate

        '登録ＩＤ
        lobjName.Fields("addid").Value = Data_Name.M09_addid

        '登録端末
        lobjName.Fields("addterminal").Value = Data_Name.M09_addterminal

        '更新日時
        lobjName.Fields("updatedate").Value = Data_Name.M09_updatedate

        '更新ＩＤ
        lobjName.Fields("updateid").Value = Data_Name.M09_updateid

        '更新端末
        lobjName.Fields("updateterminal").Value = Data_Name.M09_updateterminal

        '更新終了
        lobjName.Update()

        'クラスのインスタンス削除
        clsClassDB.DB_Disconnect(cnn)

        ' Reached only when Update succeeded; the connection has already been closed.
        clsClassDB = Nothing
    End Sub
    ''' <summary>
    ''' 名称マスター　データの削除
    ''' </summary>
    ''' <param name="Wk_Line">削除行</param>
    Public Function NameDelete(ByVal Wk_Line As Decimal) As String
        ' Deletes by line number alone and reports OK or NG instead of throwing when execution
        ' fails.
        Dim clsClassDB As New ClassDB      'データベース
        Dim RTN As String

        RTN = "NG"
        'クラスのインスタンス生成
        clsClassDB.DB_Connect(cnn, HiKg, HiKan)

        lstrSQL = "Delete from M09_Name"
        ' line is the only condition, so every row with that line number is removed, whatever its
        ' namecode or namedivision. A Wk_Line of 5 gives "Delete from M09_Name Where line = 5".
        lstrSQL = lstrSQL & " Where line = " & Wk_Line

        Try
            ''クエリー実行（削除）
            cnn.Execute(lstrSQL)
            ' OK means only that Execute raised no error; it is also returned when no row matched.
            RTN = "OK"

        Catch ex As Exception
            ' Execution errors are shown to the user and reported as NG. A failure inside
            ' DB_Connect happens before the Try block and propagates to the caller.
            MsgBox("設定データの削除に失敗しました。", , "処理中止")
            RTN = "NG"
        End Try

        'クラスのインスタンス削除
        clsClassDB.DB_Disconnect(cnn)
        clsClassDB = Nothing

        NameDelete = RTN

    End Function
    ''' <summary>
    ''' 名称マスター情報初期化
    ''' </summary>
    ''' <param name="Data_Name">マスター情報</param>
    Public Sub NameClear(ByRef Data_Name As TYPE_Name)

        ' Used as the index of the yobiTbl loop at the end of the method.
        Dim idx As Integer

        ' The parameter is ByRef because TYPE_Name is a value type; without it only a copy would
        ' be reset.
        With Data_Name

            '名称コード
            .M09_namecode = ""

            '名称
            .M09_namename = ""

            '略称1
            .M09_shortname1 = ""

            '略称2
            .M09_shortname2 = ""

            '略称3
            .M09_shortname3 = ""

            'リンク区分1
            .M09_linkdivision1 = ""

            'リンク区分2
            .M09_linkdivision2 = ""

            '名称区分
            .M09_namedivision = ""

            '行番号
            .M09_line = 0

            '開始日
            .M09_startdate = ""

            '終了日
            .M09_enddate = ""

            '西暦
            .M09_seireki = 0

            '数値
            .M09_number = 0

            'コメント
            .M09_comment = ""

            '予備1
            .M09_yobi1 = ""

            '予備2
            .M09_yobi2 = ""

            '予備3
            .M09_yobi3 = ""

            '予備4
            .M09_yobi4 = ""

            '予備5
            .M09_yobi5 = ""

            '予備6
            .M09_yobi6 = ""

            '予備7
            .M09_yobi7 = ""

            '予備8
            .M09_yobi8 = ""

            '予備9
            .M09_yobi9 = ""

            '予備10
            .M09_yobi10 = ""

            '予備11
            .M09_yobi11 = ""

            '予備12
            .M09_yobi12 = ""

            '予備13
            .M09_yobi13 = ""

            '予備14
            .M09_yobi14 = ""

            '予備15
            .M09_yobi15 = ""

            '予備16
            .M09_yobi16 = ""

            '予備17
            .M09_yobi17 = ""

            '予備18
            .M09_yobi18 = ""

            '予備19
            .M09_yobi19 = ""

            '予備20
            .M09_yobi20 = ""

            '予備21
            .M09_yobi21 = ""

            '予備22
            .M09_yobi22 = ""

            '予備23
            .M09_yobi23 = ""

            '予備24
            .M09_yobi24 = ""

            '予備25
            .M09_yobi25 = ""

            '予備26
            .M09_yobi26 = ""

            '予備27
            .M09_yobi27 = ""

            '予備28
            .M09_yobi28 = ""

            '予備29
            .M09_yobi29 = ""

            '予備30
            .M09_yobi30 = ""

            '予備31
            .M09_yobi31 = ""

            '予備32
            .M09_yobi32 = ""

            '予備33
            .M09_yobi33 = ""

            '予備34
            .M09_yobi34 = ""

            '予備35
            .M09_yobi35 = ""

            '予備36
            .M09_yobi36 = ""

            '予備37
            .M09_yobi37 = ""

            '予備38
            .M09_yobi38 = ""

            '予備39
            .M09_yobi39 = ""

            '予備40
            .M09_yobi40 = ""

            '予備41
            .M09_yobi41 = ""

            '予備42
            .M09_yobi42 = ""

            '予備43
            .M09_yobi43 = ""

            '予備44
            .M09_yobi44 = ""

            '予備45
            .M09_yobi45 = ""

            '予備46
            .M09_yobi46 = ""

            '予備47
            .M09_yobi47 = ""

            '予備48
            .M09_yobi48 = ""

            '予備49
            .M09_yobi49 = ""

            '予備50
            .M09_yobi50 = ""

            '登録日時
            .M09_adddate = ""

            '登録ＩＤ
            .M09_addid = ""

            '登録端末
            .M09_addterminal = ""

            '更新日時
            .M09_updatedate = ""

            '更新ＩＤ
            .M09_updateid = ""

            '更新端末
            .M09_updateterminal = ""

            ' ReDim without Preserve discards the old array and allocates 51 entries that are
            ' Nothing; the loop turns them all into "". After this, NameInsert_T and NameUpdate_T
            ' can read every index without failing. Cleared text members are "" here, while a NULL
            ' column read by NameSelect becomes " ".
            ReDim .yobiTbl(50)

            For idx = 0 To 50
                .yobiTbl(idx) = ""
            Next

        End With

    End Sub
    ''' <summary>
    ''' Nullの場合。スペースを返す
    ''' </summary>
    ''' <param name="item">データ項目</param>
    ''' <returns>印字項目</returns>
    ''' <remarks>印字項目にはオブジェクト形式を使用する。</remarks>
    Private Function Type_Null(ByVal item As Object) As Object
        ' A DBNull becomes a single space " ", not "", so callers testing for an empty value
        ' should trim first. Other values are returned unchanged as Object and, with Option Strict
        ' Off, are converted implicitly when assigned to String or Decimal members.
        If IsDBNull(item) = True Then
            Return " "
        Else
            Return item
        End If
    End Function
    ''' <summary>
    ''' Nullの場合。0を返す
    ''' </summary>
    ''' <param name="item">データ項目</param>
    ''' <returns>印字項目</returns>
    ''' <remarks>印字項目にはオブジェクト形式を使用する。</remarks>
    Private Function Type_Null_Su(ByVal item As Object) As Object
        ' A DBNull becomes 0, so a NULL line, seireki or number cannot be told apart from a stored
        ' zero.
        If IsDBNull(item) = True Then
            Return 0
        Else
            Return item
        End If
    End Function
    ''' <summary>
    ''' SQL文字列リテラル用にシングルクォートをエスケープする
    ''' </summary>
    ''' <param name="value">埋め込む値</param>
    ''' <returns>エスケープ後の値</returns>
    Private Function SqlText(ByVal value As String) As String
        ' Doubles every single quote, so "A'B" becomes "A''B" and stays inside one SQL literal. It
        ' does not add the surrounding quotes; callers add them.
        Return Replace(value, "'", "''")
    End Function
    ''' <summary>
    ''' カンマ区切りの値一覧をSQLのIN句用リテラル一覧に変換する
    ''' </summary>
    ''' <param name="list">値一覧（'01','02' または 1,2 形式）</param>
    ''' <returns>IN句に埋め込むリテラル一覧</returns>
    Private Function SqlInList(ByVal list As String) As String
        Dim items As New System.Collections.Generic.List(Of String)
        ' If(list, "") treats Nothing like an empty list. Each comma-separated part is trimmed and
        ' then handled in one of three ways below.
        For Each part As String In Split(If(list, ""), ",")
            Dim s As String = part.Trim()
            ' An item the caller already quoted has its outer quotes removed and its doubled
            ' quotes turned back into single ones before SqlText escapes it again, so it is not
            ' escaped twice: "'A''B'" stays 'A''B'.
            If s.Length >= 2 AndAlso s.StartsWith("'") AndAlso s.EndsWith("'") Then
                items.Add("'" & SqlText(s.Substring(1, s.Length - 2).Replace("''", "'")) & "'")
            ElseIf System.Text.RegularExpressions.Regex.IsMatch(s, "^[0-9]+$") Then
                items.Add(s)
            Else
                ' Any other item is quoted after escaping, so AB becomes 'AB'.
                items.Add("'" & SqlText(s) & "'")
            End If
        Next
        ' Joins the items with commas and no spaces: the input "'01', 02 ,AB" gives
        ' "'01',02,'AB'".
        Return String.Join(",", items)
    End Function
    ''' <summary>
    ''' 名称マスター情報構造体
    ''' </summary>
    Public Structure TYPE_Name
        ''' <summary>
        ''' Key matched exactly in modes 10 and 13, compared with &gt;= in mode 11, matched as a
        ''' prefix in mode 18, and used as the lookup key in NameUpdate_Open.
        ''' </summary>
        Public M09_namecode As String
        Public M09_namename As String
        Public M09_shortname1 As String
        Public M09_shortname2 As String
        Public M09_shortname3 As String
        ''' <summary>
        ''' Filter key in modes 14 and 16; in mode 15 NameSelect stores the decrypted value here
        ''' when decryption succeeds.
        ''' </summary>
        Public M09_linkdivision1 As String
        Public M09_linkdivision2 As String
        ''' <summary>
        ''' Division key used by most NameSelect modes and by NameUpdate_Open when nameDiv is not
        ''' blank.
        ''' </summary>
        Public M09_namedivision As String
        ''' <summary>
        ''' Sort key in several NameSelect modes and the only condition in NameDelete; it is written
        ''' into SQL as a bare number.
        ''' </summary>
        Public M09_line As Decimal
        Public M09_startdate As String
        Public M09_enddate As String
        ''' <summary>
        ''' Written into the INSERT inside quotes even though it is numeric; NameSelect reads a NULL
        ''' here as 0.
        ''' </summary>
        Public M09_seireki As Decimal
        Public M09_number As Decimal
        Public M09_comment As String
        ''' <summary>
        ''' yobi1 to yobi50 are written by NameInsert and NameUpdate, while NameInsert_T and
        ''' NameUpdate_T write yobiTbl instead; NameSelect fills both.
        ''' </summary>
        Public M09_yobi1 As String
        Public M09_yobi2 As String
        Public M09_yobi3 As String
        Public M09_yobi4 As String
        Public M09_yobi5 As String
        Public M09_yobi6 As String
        Public M09_yobi7 As String
        Public M09_yobi8 As String
        Public M09_yobi9 As String
        Public M09_yobi10 As String
        Public M09_yobi11 As String
        Public M09_yobi12 As String
        Public M09_yobi13 As String
        Public M09_yobi14 As String
        Public M09_yobi15 As String
        Public M09_yobi16 As String
        Public M09_yobi17 As String
        Public M09_yobi18 As String
        Public M09_yobi19 As String
        Public M09_yobi20 As String
        Public M09_yobi21 As String
        Public M09_yobi22 As String
        Public M09_yobi23 As String
        Public M09_yobi24 As String
        Public M09_yobi25 As String
        Public M09_yobi26 As String
        Public M09_yobi27 As String
        Public M09_yobi28 As String
        Public M09_yobi29 As String
        Public M09_yobi30 As String
        Public M09_yobi31 As String
        Public M09_yobi32 As String
        Public M09_yobi33 As String
        Public M09_yobi34 As String
        Public M09_yobi35 As String
        Public M09_yobi36 As String
        Public M09_yobi37 As String
        Public M09_yobi38 As String
        Public M09_yobi39 As String
        Public M09_yobi40 As String
        Public M09_yobi41 As String
        Public M09_yobi42 As String
        Public M09_yobi43 As String
        Public M09_yobi44 As String
        Public M09_yobi45 As String
        Public M09_yobi46 As String
        Public M09_yobi47 As String
        Public M09_yobi48 As String
        Public M09_yobi49 As String
        Public M09_yobi50 As String
        ''' <summary>
        ''' The audit values are held and written as text, even where the columns may be date or
        ''' time values.
        ''' </summary>
        Public M09_adddate As String
        Public M09_addid As String
        Public M09_addterminal As String
        Public M09_updatedate As String
        Public M09_updateid As String
        Public M09_updateterminal As String

        ''' <summary>
        ''' Nothing until NameSelect or NameClear allocates it with ReDim to indexes 0 to 50; index
        ''' n holds column yobin, and index 0 is always set to "" by both.
        ''' </summary>
        Public yobiTbl() As String
    End Structure

End Class
