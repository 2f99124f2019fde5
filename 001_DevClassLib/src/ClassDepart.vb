' Wraps the department table M10_Depart behind an ADODB connection. Most database methods open the
' shared connection through ClassDB.DB_Connect, build SQL in lstrSQL, run it on the shared
' recordset or connection, and disconnect before returning. DepartSelect reads rows into the
' public Back_Depart array and sets Depart_Cnt to its last index. Cmb_DepartSet instead writes one
' floor's rows straight into a caller's ComboBox and DataGridView, with columns laid out from
' ClassConfig rows. KeyD_Depart is a shared key record: callers fill it for some DepartSelect
' modes, and Cmb_DepartSet and diagramaddressGet overwrite it. Updating takes two calls in order:
' DepartUpdate_Open leaves the connection open on a found row, and DepartUpdate writes that row
' and closes the connection.
Option Strict Off
Option Explicit On

Imports ADODB
Imports System.Drawing
Imports System.Windows.Forms

''' <summary>
''' All working state lives in instance fields: the connection, the recordset, the SQL string and
''' the result array. Each DepartSelect erases and refills Back_Depart, and any later call on the
''' same instance reuses cnn and lobjDepart.
''' </summary>
Public Class ClassDepart
    ''' <summary>
    ''' Shared by every method and rebuilt from scratch before each use, so it only ever holds the
    ''' last SQL statement built.
    ''' </summary>
    Dim lstrSQL As String 'SQL

    '------------------------------------------------------------------------
    ' DB Access
    '------------------------------------------------------------------------
    Dim lobjDepart As New ADODB.Recordset
    ''' <summary>
    ''' Each database method hands this connection to ClassDB for connecting and disconnecting, and
    ''' lobjDepart above is reopened and closed per call. DepartUpdate closes the connection that
    ''' DepartUpdate_Open left open, so the two calls must be made on the same instance.
    ''' </summary>
    Dim cnn As ADODB.Connection     'DevConntインスタンス

    ' 階の形態素解析結果の読取り情報
    Dim HiKg As String       '比較用漢字(前半)
    ''' <summary>
    ''' HiKg and HiKan are passed unchanged, together with cnn, to every DB_Connect call in this
    ''' class.
    ''' </summary>
    Dim HiKan As String      '比較用漢字(後半)

    '------------------------------------------------------------------------
    ' Program Const
    '------------------------------------------------------------------------
    ' Program Structure

    Public Back_Depart() As TYPE_Depart

    Private 検索CD_Depart() As TYPE_Depart
    Private 検索カナ_Depart() As TYPE_Depart
    ''' <summary>
    ''' Key record read by DepartSelect modes 11, 12, 15 and 18 (departcode) and mode 14
    ''' (updateterminal). Cmb_DepartSet and diagramaddressGet store their department code here, so a
    ''' later DepartSelect sees that code unless the caller resets it.
    ''' </summary>
    Public KeyD_Depart As TYPE_Depart
    ''' <summary>
    ''' DepartSelect sets this to the index of the last element of Back_Depart, not to the row
    ''' count. Three rows give 2, and no rows give -1.
    ''' </summary>
    Public Depart_Cnt As Short
    Private 部署検索_Cnt(99) As Short

    ''' <summary>
    ''' DepartInsert sends these 24 fields as VALUES in this exact order with no column list, so the
    ''' table's column order must match this field order.
    ''' </summary>
    Public Structure TYPE_Depart
        Dim M10_delflg As String
        Dim M10_DepartLock As String
        Dim M10_DepartCode As String
        Dim M10_DepartName As String
        Dim M10_shortName1 As String
        Dim M10_shortName2 As String
        Dim M10_shortName3 As String
        ''' <summary>
        ''' The only numeric field. It is read through Type_Null_Su, so a null becomes 0, and it is
        ''' written into SQL without quotes.
        ''' </summary>
        Dim M10_Line As Decimal
        Dim M10_DiagramAddress As String
        Dim M10_Remarks As String
        Dim M10_yobi1 As String
        Dim M10_yobi2 As String
        Dim M10_yobi3 As String
        Dim M10_yobi4 As String
        Dim M10_yobi5 As String
        Dim M10_yobi6 As String
        Dim M10_yobi7 As String
        Dim M10_yobi8 As String
        Dim M10_adddate As String
        Dim M10_addid As String
        Dim M10_addterminal As String
        Dim M10_updatedate As String
        Dim M10_updateid As String
        Dim M10_updateterminal As String
    End Structure

    'Get 件数
    Public Function GetDepart_Cnt() As Short
        ' The result is a last index, so callers loop from 0 to this value; -1 means nothing was
        ' read.
        GetDepart_Cnt = Depart_Cnt
    End Function
    ''' <summary>
    ''' Valid indexes run from 0 to Depart_Cnt. After a DepartSelect that found no rows, Back_Depart
    ''' has been erased and any index throws.
    ''' </summary>
    Public Function Get_Back_Depart(ByVal i As Short) As TYPE_Depart
        Get_Back_Depart = Back_Depart(i)
    End Function

    ''' <summary>
    ''' Deletes only rows with this code whose delflg is '0'. Returns "OK" even when no row matched;
    ''' returns "NG" only when Execute throws.
    ''' </summary>
    Public Function DepartDelete(ByVal w_DepartCode As String) As String


        '---------------------------------------------------------------------
        'クラスの生成
        '---------------------------------------------------------------------
        Dim clsFncDBA As New ClassDB
        DepartDelete = "OK"
        'データベースの接続
        clsFncDBA.DB_Connect(cnn, HiKg, HiKan)

        '部署マスタの削除
        lstrSQL = "DELETE FROM M10_Depart "
        lstrSQL = lstrSQL & " Where delflg = '0'"
        ' SqlText doubles any single quote in the code, so the value stays one SQL string literal.
        lstrSQL = lstrSQL & " And   departcode = '" & SqlText(w_DepartCode) & "'"

        Try
            cnn.Execute(lstrSQL)
        Catch ex As Exception
            ' The exception is swallowed here, so the disconnect below still runs.
            DepartDelete = "NG"
        End Try

        'クローズ処理
        clsFncDBA.DB_Disconnect(cnn)

        'クラスの解放
        clsFncDBA = Nothing

    End Function
    ''' <summary>
    ''' Physically removes every row whose line equals Wk_Line, whatever its delflg or code. The
    ''' result stays "NG" unless Execute returns normally.
    ''' </summary>
    Public Function DepartCompDelete(ByVal Wk_Line As Decimal) As String


        '---------------------------------------------------------------------
        'クラスの生成
        '---------------------------------------------------------------------
        Dim clsFncDBA As New ClassDB
        DepartCompDelete = "NG"
        'データベースの接続
        clsFncDBA.DB_Connect(cnn, HiKg, HiKan)


        '一ぺん全て物理Delete
        lstrSQL = "Delete from M10_Depart"
        ' The Decimal is concatenated as text without quotes; for example, 3 yields "Where line =
        ' 3".
        lstrSQL = lstrSQL & " Where line = " & Wk_Line

        Try
            cnn.Execute(lstrSQL)
            DepartCompDelete = "OK"
        Catch ex As Exception
            ' The user sees this message before "NG" is returned; the connection is still closed
            ' below.
            MsgBox("部署データの削除に失敗しました。", vbOKOnly, "処理中止")
            DepartCompDelete = "NG"
        End Try


        '---------------------------------------------------------------------
        'クローズ処理
        clsFncDBA.DB_Disconnect(cnn)

        'クラスの解放
        clsFncDBA = Nothing

    End Function
    '
    '  Select処理
    '
    '   R_Mode = 10  ->  構成名称全件取得 棟コード順
    '
    '               11 ->  構成名称指定の一覧取得
    '                         KeyD_departcode    : 取得開始棟コード

    '               12 ->  構成名称の該当項目 単独取得

    '               13 -> 在籍者を取得するためにすべての種類の部署を順番に取り出す
    '
    '               14 -> ReadOnly端末一覧
    '                         KeyD_updateterminal      : 端末コード

    '               15 -> 同一階の構成名称の一覧取得(KeyD_departcode 先頭2桁)

    '               16 -> 構成名称の該当項目 単独取得(w_DepartCode)
    '               17 -> 構成名称の該当項目 取得(w_yobi5 部分一致)

    Public Function DepartSelect(ByRef R_Mode As Short,
                                       Optional ByRef w_departcode As String = "",
                                       Optional ByRef w_yobi4 As String = "", Optional ByRef w_yobi5 As String = "") As String
        ' Builds one SELECT chosen by R_Mode and copies every returned row into Back_Depart.
        ' Returns "OK" when at least one row was read and "NG" otherwise. The ByRef w_ parameters
        ' are overwritten with each row's departcode, yobi4 and yobi5, so they end up holding the
        ' last row's values, and they stay unchanged when no row comes back.
        Dim CK_Su As Short
        'クラスの生成
        Dim clsFncDBA As New ClassDB

        'データベースの接続
        clsFncDBA.DB_Connect(cnn, HiKg, HiKan)
        DepartSelect = "NG"
        ' Erase sets the array to Nothing, so an empty result leaves no stale rows from an earlier
        ' call.
        Erase Back_Depart
        lstrSQL = "select * from M10_Depart "
        ' An R_Mode with no matching Case adds no WHERE clause. It then returns every row,
        ' including rows whose delflg is not '0', in no stated order.
        Select Case R_Mode
            Case 10
                lstrSQL = lstrSQL & " Where delflg = '0'"
                lstrSQL = lstrSQL & " Order by  departcode ,line"

            ' This mode has no ORDER BY, so rows from the starting code onward arrive in whatever
            ' order the database returns them.
            Case 11
                lstrSQL = lstrSQL & " Where delflg = '0'"
                lstrSQL = lstrSQL & " AND   departcode >= '" & SqlText(KeyD_Depart.M10_DepartCode) & "'"

            Case 12
                lstrSQL = lstrSQL & " Where delflg = '0'"
                lstrSQL = lstrSQL & " AND   departcode = '" & SqlText(KeyD_Depart.M10_DepartCode) & "'"
                lstrSQL = lstrSQL & " Order by  line, departcode"

            Case 13
                lstrSQL = lstrSQL & " Where delflg = '0'"
                lstrSQL = lstrSQL & " Order by  line , departcode "

            Case 14
                lstrSQL = lstrSQL & " Where delflg = '0'"
                lstrSQL = lstrSQL & " AND   yobi3 = 'ReadOnly'"
                lstrSQL = lstrSQL & " AND   updateterminal = '" & SqlText(KeyD_Depart.M10_updateterminal) & "'"
                lstrSQL = lstrSQL & " Order by  departcode"

            Case 15
                Dim Wk_departCode1 As String
                Dim Wk_departCode2 As String
                ' Only the first two characters of the key are kept. For example, '0312' gives the
                ' range '0300' to '0399', compared as strings.
                Wk_departCode1 = Mid(KeyD_Depart.M10_DepartCode, 1, 2) & "00"
                Wk_departCode2 = Mid(KeyD_Depart.M10_DepartCode, 1, 2) & "99"

                lstrSQL = lstrSQL & " Where delflg = '0'"
                lstrSQL = lstrSQL & " AND   departcode >= '" & SqlText(Wk_departCode1) & "'"
                lstrSQL = lstrSQL & " AND   departcode <= '" & SqlText(Wk_departCode2) & "'"
                lstrSQL = lstrSQL & " Order by  line, departcode"
            ' This mode takes its key from w_departcode rather than KeyD_Depart, and the same
            ' ByRef parameter is then overwritten with the found row's code.
            Case 16
                lstrSQL = lstrSQL & " Where delflg = '0'"
                lstrSQL = lstrSQL & " AND   departcode = '" & SqlText(w_departcode) & "'"

            Case 17
                lstrSQL = lstrSQL & " Where delflg = '0'"
                ' Matches w_yobi5 anywhere inside yobi5. An empty w_yobi5 gives LIKE '%%', which
                ' matches every non-null yobi5.
                lstrSQL = lstrSQL & " AND   yobi5  LIKE '%" & SqlText(w_yobi5) & "%'"

            ' This mode has no delflg condition, so rows flagged as deleted are returned too.
            Case 18
                lstrSQL = lstrSQL & " Where departcode = '" & SqlText(KeyD_Depart.M10_DepartCode) & "'"

            Case 19
                lstrSQL = lstrSQL & " Where delflg = '0'"
                lstrSQL = lstrSQL & " AND   yobi5  is Not null "

        End Select

        ' The cursor is forward-only, so rows are read once, in query order, by the loop below.
        lobjDepart.Open(lstrSQL, cnn, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockOptimistic)
        CK_Su = 0
        Do Until lobjDepart.EOF
            ' The array grows by one element per row, with existing elements kept.
            ReDim Preserve Back_Depart(CK_Su)

            With Back_Depart(CK_Su)
                ' Type_Null turns a database null into a single space, not an empty string, so a
                ' null text column reads back as " ".
                .M10_delflg = Type_Null((lobjDepart.Fields("delflg").Value))
                .M10_DepartLock = Type_Null((lobjDepart.Fields("departlock").Value))
                .M10_DepartCode = Type_Null((lobjDepart.Fields("departcode").Value))
                .M10_DepartName = Type_Null((lobjDepart.Fields("departname").Value))
                .M10_shortName1 = Type_Null((lobjDepart.Fields("shortname1").Value))
                .M10_shortName2 = Type_Null((lobjDepart.Fields("shortname2").Value))
                .M10_shortName3 = Type_Null((lobjDepart.Fields("shortname3").Value))
                .M10_Line = Type_Null_Su((lobjDepart.Fields("line").Value))
                .M10_DiagramAddress = Type_Null((lobjDepart.Fields("diagramaddress").Value))
                .M10_Remarks = Type_Null((lobjDepart.Fields("remarks").Value))
                .M10_yobi1 = Type_Null((lobjDepart.Fields("yobi1").Value))
                .M10_yobi2 = Type_Null((lobjDepart.Fields("yobi2").Value))
                .M10_yobi3 = Type_Null((lobjDepart.Fields("yobi3").Value))
                .M10_yobi4 = Type_Null((lobjDepart.Fields("yobi4").Value))
                .M10_yobi5 = Type_Null((lobjDepart.Fields("yobi5").Value))
                .M10_yobi6 = Type_Null((lobjDepart.Fields("yobi6").Value))
                .M10_yobi7 = Type_Null((lobjDepart.Fields("yobi7").Value))
                .M10_yobi8 = Type_Null((lobjDepart.Fields("yobi8").Value))
                .M10_adddate = Type_Null((lobjDepart.Fields("adddate").Value))
                .M10_addid = Type_Null((lobjDepart.Fields("addid").Value))
                .M10_addterminal = Type_Null((lobjDepart.Fields("addterminal").Value))
                .M10_updatedate = Type_Null((lobjDepart.Fields("updatedate").Value))
                .M10_updateid = Type_Null((lobjDepart.Fields("updateid").Value))
                .M10_updateterminal = Type_Null((lobjDepart.Fields("updateterminal").Value))
            End With
            DepartSelect = "OK"
            w_departcode = Back_Depart(CK_Su).M10_DepartCode
            w_yobi4 = Back_Depart(CK_Su).M10_yobi4
            w_yobi5 = Back_Depart(CK_Su).M10_yobi5
            'yobi表示は後で表示形式を判断する

            CK_Su = CK_Su + 1
            lobjDepart.MoveNext()
        Loop
        ' The value is the last index written; when the loop never runs, CK_Su is 0 and this
        ' becomes -1.
        Depart_Cnt = CK_Su - 1
        lobjDepart.Close()

        'クローズ処理
        clsFncDBA.DB_Disconnect(cnn)

        'クラスの解放
        clsFncDBA = Nothing

    End Function
    '
    '   コンボボックス一覧取得
    '
    '   R_departcode()   ->   調べた分離番号を格納していく
    '   Para_FloorCode   -> この階の部署だけを返す

    Public Function Cmb_DepartSet(ByRef Cmb_Depart As ComboBox, ByRef DataGridView1 As DataGridView,
                                  ByRef R_departcode() As String, ByRef Para_FloorCode As String) As String
        ' Lists one floor's departments into DataGridView1, whose columns, widths, headers and
        ' field placement come from configuration rows named departMaintenance. Each listed
        ' department's name is added to Cmb_Depart. R_departcode receives the codes in the same
        ' order, so grid row n, combo item n and R_departcode(n) describe the same department.
        Dim CK_Su As Short
        Dim CK_R As Integer
        ' Maps a field number (1 to 24, listed below) to a 1-based grid column, where 0 means the
        ' field is not shown. It is indexed by each config row's M90_number, which must lie
        ' between 0 and 99.
        Dim wk_Kanri(99) As Integer


        Dim Wk_departCode1 As String
        Dim Wk_departCode2 As String

        'クラスの生成
        Dim clsFncConfig As New ClassConfig
        Dim clsFncDBA As New ClassDB

        'データベースの接続
        clsFncDBA.DB_Connect(cnn, HiKg, HiKan)


        '-------------------------------------------------------------------------
        ' 比較用組織名称 事前処理
        '-------------------------------------------------------------------------
        clsFncConfig.KeyD_Config.M90_configname = "departMaintenance"
        ' When the configuration is missing, the method returns "NG" before touching the grid, the
        ' combo or R_departcode.
        If clsFncConfig.ConfigSelect(141, clsFncConfig.KeyD_Config, "") = "NG" Then
            MsgBox("部署一覧の定義がされていないため部署一覧の表示ができません。")
            Cmb_DepartSet = "NG"
            clsFncDBA.DB_Disconnect(cnn)
            Exit Function
        End If
        '-------------------------------------------------------------------------
        ' 比較用組織名称 事前処理
        '-------------------------------------------------------------------------

        Cmb_DepartSet = "NG"
        DataGridView1.Columns.Clear()
        DataGridView1.Rows.Clear()
        ' Erased so that an empty floor hands back Nothing rather than codes from an earlier call.
        Erase R_departcode
        ' Rows are written by index into these 30 pre-created rows before the final count is
        ' known. Further rows are added while reading when the floor range yields more than 30.
        DataGridView1.RowCount = 30

        ' GetConfig_Cnt is used as a last index, as the loop below shows, so there is one grid
        ' column per config row.
        DataGridView1.ColumnCount = clsFncConfig.GetConfig_Cnt() + 1

        ' Config row CK_R sets the width and header of column CK_R, while its M90_yobi13 decides
        ' which column its field's data goes into. A header and its data line up only when
        ' M90_yobi13 equals CK_R + 1. Example: a row with M90_number 4 and M90_yobi13 2 puts
        ' departname in column index 1.
        For CK_R = 0 To clsFncConfig.GetConfig_Cnt()
            ' CInt throws if M90_yobi14 is not numeric text.
            DataGridView1.Columns(CK_R).Width = CInt(clsFncConfig.Get_Back_Config(CShort(CK_R)).M90_yobi14)
            DataGridView1.Columns(CK_R).HeaderText = clsFncConfig.Get_Back_Config(CShort(CK_R)).M90_yobi12
            '-------------------------------------------------------------------------
            ' 比較用組織名称 事前処理
            '-------------------------------------------------------------------------
            wk_Kanri(CInt(Val(clsFncConfig.Get_Back_Config(CShort(CK_R)).M90_number))) = CInt(Val(clsFncConfig.Get_Back_Config(CShort(CK_R)).M90_yobi13))
            '-------------------------------------------------------------------------
            ' 比較用組織名称 事前処理
            '-------------------------------------------------------------------------


        Next CK_R


        ' 該当フロアの 部署コード取得


        '
        '           wk_Kanri[1]       削除フラグ
        '           wk_Kanri[2]       ロック
        '           wk_Kanri[3]       部署コード
        '           wk_Kanri[4]       名称
        '           wk_Kanri[5]       略称
        '           wk_Kanri[6]       略称2
        '           wk_Kanri[7]       略称3
        '           wk_Kanri[8]       行順
        '           wk_Kanri[9]       部署図所在
        '           wk_Kanri[10]       備考
        '           wk_Kanri[19]       追加年月日
        '           wk_Kanri[20]       追加者コード
        '           wk_Kanri[21]       追加端末
        '           wk_Kanri[22]       更新年月日
        '           wk_Kanri[23]       更新者コード
        '           wk_Kanri[24]       更新端末
        KeyD_Depart.M10_DepartCode = Para_FloorCode

        ' The floor is the first two characters of Para_FloorCode: '0312' selects '0300' to
        ' '0399', and an empty code gives '00' to '99'.
        Wk_departCode1 = Mid(Para_FloorCode, 1, 2) & "00"
        Wk_departCode2 = Mid(Para_FloorCode, 1, 2) & "99"


        lstrSQL = "select * from M10_Depart "
        lstrSQL = lstrSQL & " Where delflg = '0'"
        lstrSQL = lstrSQL & " AND   departcode >= '" & SqlText(Wk_departCode1) & "'"
        lstrSQL = lstrSQL & " AND   departcode <= '" & SqlText(Wk_departCode2) & "'"
        ' Rows whose yobi1 is null are dropped as well, because a comparison with null is never
        ' true in SQL.
        lstrSQL = lstrSQL & " AND   yobi1  <> ''"
        lstrSQL = lstrSQL & " Order by  line, departcode"


        lobjDepart.Open(lstrSQL, cnn, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockOptimistic)

        ' BeginUpdate and EndUpdate bracket the item adds so the combo redraws once instead of
        ' once per item.
        Cmb_Depart.BeginUpdate()
        Cmb_Depart.Items.Clear()
        CK_Su = 0

        Do Until lobjDepart.EOF

            ' With an empty Para_FloorCode, every fetched row is skipped: nothing is listed, CK_Su
            ' stays 0, and the grid keeps 30 blank rows.
            If Para_FloorCode <> "" Then '   Then処理の範囲指定

                ReDim Preserve R_departcode(CK_Su)
                R_departcode(CK_Su) = Type_Null((lobjDepart.Fields("departcode").Value))
                ' Past the first 30 rows, the grid grows by exactly one row for each further
                ' department.
                If CK_Su >= DataGridView1.RowCount Then
                    DataGridView1.RowCount = CK_Su + 1
                End If

                '-------------------------------------------------------------------------
                ' 比較用組織名称 事前処理
                '-------------------------------------------------------------------------

                If wk_Kanri(1) <> 0 Then
                    ' wk_Kanri holds 1-based column numbers, hence the -1 to get the grid's
                    ' 0-based column index.
                    DataGridView1.Item(wk_Kanri(1) - 1, CK_Su).Value = Type_Null((lobjDepart.Fields("delflg").Value))
                End If
                If wk_Kanri(2) <> 0 Then
                    DataGridView1.Item(wk_Kanri(2) - 1, CK_Su).Value = Type_Null((lobjDepart.Fields("departlock").Value))
                End If
                If wk_Kanri(3) <> 0 Then
                    DataGridView1.Item(wk_Kanri(3) - 1, CK_Su).Value = R_departcode(CK_Su)
                End If
                If wk_Kanri(4) <> 0 Then
                    DataGridView1.Item(wk_Kanri(4) - 1, CK_Su).Value = Type_Null((lobjDepart.Fields("departname").Value))
                End If
                If wk_Kanri(5) <> 0 Then
                    DataGridView1.Item(wk_Kanri(5) - 1, CK_Su).Value = Type_Null((lobjDepart.Fields("shortname1").Value))
                End If
                If wk_Kanri(6) <> 0 Then
                    DataGridView1.Item(wk_Kanri(6) - 1, CK_Su).Value = Type_Null((lobjDepart.Fields("shortname2").Value))
                End If
                If wk_Kanri(7) <> 0 Then
                    DataGridView1.Item(wk_Kanri(7) - 1, CK_Su).Value = Type_Null((lobjDepart.Fields("shortname3").Value))
                End If
                If wk_Kanri(8) <> 0 Then
                    DataGridView1.Item(wk_Kanri(8) - 1, CK_Su).Value = Type_Null_Su((lobjDepart.Fields("line").Value))
                End If
                If wk_Kanri(9) <> 0 Then
                    Dim Wk_DiagramAddress As String
                    Wk_DiagramAddress = Type_Null((lobjDepart.Fields("diagramaddress").Value))
                    ' Only the 17 characters starting at position 30 of diagramaddress are shown.
                    ' Mid gives an empty string when the address has fewer than 30 characters.
                    DataGridView1.Item(wk_Kanri(9) - 1, CK_Su).Value = Mid(Wk_DiagramAddress, 30, 17)
                End If


                If wk_Kanri(10) <> 0 Then
                    DataGridView1.Item(wk_Kanri(10) - 1, CK_Su).Value = Type_Null((lobjDepart.Fields("remarks").Value))
                End If
                If wk_Kanri(11) <> 0 Then
                    ' Field numbers 11 to 18 carry yobi1 to yobi8, continuing the numbering listed
                    ' above.
                    DataGridView1.Item(wk_Kanri(11) - 1, CK_Su).Value = Type_Null((lobjDepart.Fields("yobi1").Value))
                End If
                If wk_Kanri(12) <> 0 Then
                    DataGridView1.Item(wk_Kanri(12) - 1, CK_Su).Value = Type_Null((lobjDepart.Fields("yobi2").Value))
                End If
                If wk_Kanri(13) <> 0 Then
                    DataGridView1.Item(wk_Kanri(13) - 1, CK_Su).Value = Type_Null((lobjDepart.Fields("yobi3").Value))
                End If
                If wk_Kanri(14) <> 0 Then
                    DataGridView1.Item(wk_Kanri(14) - 1, CK_Su).Value = Type_Null((lobjDepart.Fields("yobi4").Value))
                End If
                If wk_Kanri(15) <> 0 Then
                    DataGridView1.Item(wk_Kanri(15) - 1, CK_Su).Value = Type_Null((lobjDepart.Fields("yobi5").Value))
                End If
                If wk_Kanri(16) <> 0 Then
                    DataGridView1.Item(wk_Kanri(16) - 1, CK_Su).Value = Type_Null((lobjDepart.Fields("yobi6").Value))
                End If
                If wk_Kanri(17) <> 0 Then
                    DataGridView1.Item(wk_Kanri(17) - 1, CK_Su).Value = Type_Null((lobjDepart.Fields("yobi7").Value))
                End If
                If wk_Kanri(18) <> 0 Then
                    DataGridView1.Item(wk_Kanri(18) - 1, CK_Su).Value = Type_Null((lobjDepart.Fields("yobi8").Value))
                End If
                If wk_Kanri(19) <> 0 Then
                    DataGridView1.Item(wk_Kanri(19) - 1, CK_Su).Value = Type_Null((lobjDepart.Fields("adddate").Value))
                End If
                If wk_Kanri(20) <> 0 Then
                    DataGridView1.Item(wk_Kanri(20) - 1, CK_Su).Value = Type_Null((lobjDepart.Fields("addid").Value))
                End If
                If wk_Kanri(21) <> 0 Then
                    DataGridView1.Item(wk_Kanri(21) - 1, CK_Su).Value = Type_Null((lobjDepart.Fields("addterminal").Value))
                End If
                If wk_Kanri(22) <> 0 Then
                    DataGridView1.Item(wk_Kanri(22) - 1, CK_Su).Value = Type_Null((lobjDepart.Fields("updatedate").Value))
                End If
                If wk_Kanri(23) <> 0 Then
                    DataGridView1.Item(wk_Kanri(23) - 1, CK_Su).Value = Type_Null((lobjDepart.Fields("updateid").Value))
                End If
                If wk_Kanri(24) <> 0 Then
                    DataGridView1.Item(wk_Kanri(24) - 1, CK_Su).Value = Type_Null((lobjDepart.Fields("updateterminal").Value))
                End If
                '-------------------------------------------------------------------------
                ' 比較用組織名称 事前処理
                '-------------------------------------------------------------------------

                Cmb_Depart.Items.Add(DataGridView1.Item(wk_Kanri(4) - 1, CK_Su).Value)

                ' CK_Su is also the grid row, the combo index and the R_departcode index for the
                ' next department. These stay aligned because the combo item was read back from
                ' this row's name column, wk_Kanri(4).
                CK_Su = CK_Su + 1        ' 読取り件数（名称振り分け件数）

            End If

            lobjDepart.MoveNext()
        Loop


        Cmb_Depart.EndUpdate()
        ' フロアー存在チェック
        If CK_Su > 0 Then
            ' Trims the grid to the rows actually filled and puts the cursor on the first cell.
            ' When no department was listed, the grid keeps its 30 blank rows.
            DataGridView1.RowCount = CK_Su
            DataGridView1.Focus()
            DataGridView1.CurrentCell = DataGridView1.Item(0, 0)
        End If


        ' These grid settings are applied on every successful call, whether or not any row was
        ' listed.
        DataGridView1.AllowUserToDeleteRows = False
        DataGridView1.AllowUserToAddRows = False
        DataGridView1.AllowUserToResizeRows = False
        DataGridView1.EnableHeadersVisualStyles = False
        DataGridView1.ColumnHeadersDefaultCellStyle.BackColor = Color.Coral
        DataGridView1.ColumnHeadersDefaultCellStyle.ForeColor = Color.Blue
        DataGridView1.ColumnHeadersHeight = 35
        DataGridView1.RowHeadersDefaultCellStyle.BackColor = Color.Coral
        DataGridView1.RowHeadersWidth = 35
        DataGridView1.RowTemplate.Height = 28
        DataGridView1.DefaultCellStyle.BackColor = Color.LightCyan

        lobjDepart.Close()
        ' A floor with no departments still returns "OK"; the only "NG" comes from the missing
        ' configuration.
        Cmb_DepartSet = "OK"

        'クローズ処理
        clsFncDBA.DB_Disconnect(cnn)

        'クラスの解放
        clsFncConfig = Nothing
        clsFncDBA = Nothing
    End Function


    ''' <summary>
    ''' Inserts one row from Data_Depart. Text fields are quoted and escaped, and M10_Line is added
    ''' unquoted. Errors are not caught: the Finally only disconnects, so an exception from the
    ''' insert reaches the caller.
    ''' </summary>
    Public Sub DepartInsert(ByVal Data_Depart As TYPE_Depart)

        'クラスの生成
        Dim clsFncDBA As New ClassDB
        'データベースの接続
        clsFncDBA.DB_Connect(cnn, HiKg, HiKan)

        lstrSQL = ""
        lstrSQL = lstrSQL & "Insert into M10_Depart "
        lstrSQL = lstrSQL & " values ("
        lstrSQL = lstrSQL & " '" & SqlText(Data_Depart.M10_delflg) & "'"
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Depart.M10_DepartLock) & "'"
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Depart.M10_DepartCode) & "'"
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Depart.M10_DepartName) & "'"
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Depart.M10_shortName1) & "'"
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Depart.M10_shortName2) & "'"
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Depart.M10_shortName3) & "'"
        ' The Decimal is converted to text by string concatenation.
        lstrSQL = lstrSQL & "," & Data_Depart.M10_Line
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Depart.M10_DiagramAddress) & "'"
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Depart.M10_Remarks) & "'"
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Depart.M10_yobi1) & "'"
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Depart.M10_yobi2) & "'"
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Depart.M10_yobi3) & "'"
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Depart.M10_yobi4) & "'"
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Depart.M10_yobi5) & "'"
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Depart.M10_yobi6) & "'"
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Depart.M10_yobi7) & "'"
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Depart.M10_yobi8) & "'"
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Depart.M10_adddate) & "'"
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Depart.M10_addid) & "'"
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Depart.M10_addterminal) & "'"
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Depart.M10_updatedate) & "'"
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Depart.M10_updateid) & "'"
        lstrSQL = lstrSQL & ",'" & SqlText(Data_Depart.M10_updateterminal) & "'"
        lstrSQL = lstrSQL & " )"

        Try
            ' The INSERT is run through the shared recordset's Open rather than through
            ' cnn.Execute.
            lobjDepart.Open(lstrSQL, cnn, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
        Finally
            'クローズ処理
            clsFncDBA.DB_Disconnect(cnn)
        End Try

    End Sub
    '
    '      データの更新
    '
    Public Function DepartUpdate_Open(ByVal Wk_departCd As String, ByRef lobjDepart As Recordset) As String

        'クラスの生成
        Dim clsFncDBA As New ClassDB
        'データベースの接続
        clsFncDBA.DB_Connect(cnn, HiKg, HiKan)

        ' First half of an update. Opens the row with the trimmed code (' 0312 ' becomes '0312')
        ' and delflg '0' on the caller's recordset; this parameter hides the lobjDepart field. On
        ' "OK" the connection stays open for DepartUpdate; on "NG" or an exception it is closed
        ' here.
        lstrSQL = "select * from M10_Depart"
        lstrSQL = lstrSQL & " Where delflg = '0'"
        lstrSQL = lstrSQL & " AND   departcode = '" & SqlText(Trim(Wk_departCd)) & "'"
        Try
            lobjDepart.Open(lstrSQL, cnn, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockOptimistic)
        Catch
            clsFncDBA.DB_Disconnect(cnn)
            ' The connection is already closed when the original exception is rethrown to the
            ' caller.
            Throw
        End Try

        ' EOF straight after opening means no row has this code with delflg '0'.
        If lobjDepart.EOF Then
            DepartUpdate_Open = "NG"
            clsFncDBA.DB_Disconnect(cnn)
        Else
            DepartUpdate_Open = "OK"
        End If

        'クラスの解放
        clsFncDBA = Nothing


    End Function
    '
    '      データの更新
    '
    Public Sub DepartUpdate(ByVal Data_Depart As TYPE_Depart, ByVal lobjDepart As Recordset)


        'クラスの生成
        Dim clsFncDBA As New ClassDB

        ' Second half of an update: call it only after DepartUpdate_Open returned "OK" on the same
        ' instance. It writes into that recordset's current row and closes the cnn that
        ' DepartUpdate_Open left connected. Every column is overwritten, including departcode and
        ' the add fields, so Data_Depart must carry the complete record.
        lobjDepart.Fields("delflg").Value = Data_Depart.M10_delflg
        lobjDepart.Fields("departlock").Value = Data_Depart.M10_DepartLock
        lobjDepart.Fields("departcode").Value = Data_Depart.M10_DepartCode
        lobjDepart.Fields("departname").Value = Data_Depart.M10_DepartName
        lobjDepart.Fields("shortname1").Value = Data_Depart.M10_shortName1
        lobjDepart.Fields("shortname2").Value = Data_Depart.M10_shortName2
        lobjDepart.Fields("shortname3").Value = Data_Depart.M10_shortName3
        lobjDepart.Fields("line").Value = Data_Depart.M10_Line
        lobjDepart.Fields("diagramaddress").Value = Data_Depart.M10_DiagramAddress
        lobjDepart.Fields("remarks").Value = Data_Depart.M10_Remarks
        lobjDepart.Fields("yobi1").Value = Data_Depart.M10_yobi1
        lobjDepart.Fields("yobi2").Value = Data_Depart.M10_yobi2
        lobjDepart.Fields("yobi3").Value = Data_Depart.M10_yobi3
        lobjDepart.Fields("yobi4").Value = Data_Depart.M10_yobi4
        lobjDepart.Fields("yobi5").Value = Data_Depart.M10_yobi5
        lobjDepart.Fields("yobi6").Value = Data_Depart.M10_yobi6
        lobjDepart.Fields("yobi7").Value = Data_Depart.M10_yobi7
        lobjDepart.Fields("yobi8").Value = Data_Depart.M10_yobi8
        lobjDepart.Fields("adddate").Value = Data_Depart.M10_adddate
        lobjDepart.Fields("addid").Value = Data_Depart.M10_addid
        lobjDepart.Fields("addterminal").Value = Data_Depart.M10_addterminal
        lobjDepart.Fields("updatedate").Value = Data_Depart.M10_updatedate
        lobjDepart.Fields("updateid").Value = Data_Depart.M10_updateid
        lobjDepart.Fields("updateterminal").Value = Data_Depart.M10_updateterminal

        Try
            ' The Finally closes the connection even when Update throws, and the exception still
            ' reaches the caller.
            lobjDepart.Update()
        Finally
            'クローズ処理
            clsFncDBA.DB_Disconnect(cnn)
        End Try

    End Sub
    '
    '  在籍者の住所から部署の変換をする   SET_Addressは丸ごとと部分カット
    '
    Public Function diagramaddressGet(ByVal Set_departcode As String, ByRef departlock As String, ByRef diagramaddress As String,
                                    Optional ByRef yobi6 As String = "", Optional ByRef yobi7 As String = "", Optional ByRef yobi8 As String = "", Optional ByRef DepartExclusive As String = "", Optional ByRef Departoperation As String = "", Optional ByRef Updateterminal As String = "", Optional ByRef BaseSquare As String = "", Optional ByRef SplitRevision As String = "") As String

        'クラスの生成
        Dim clsFncDBA As New ClassDB

        'データベースの接続
        clsFncDBA.DB_Connect(cnn, HiKg, HiKan)

        ' Looks up one department by exact code and copies chosen columns into the ByRef outputs:
        ' yobi3 to DepartExclusive, yobi4 to BaseSquare, yobi5 to SplitRevision, updateid to
        ' Departoperation. Returns "OK" whenever it finishes, row found or not. Only
        ' diagramaddress is reset to empty; the other outputs keep the caller's values when
        ' nothing matches.
        diagramaddressGet = "NG"
        diagramaddress = ""

        ' 完全一致
        KeyD_Depart.M10_DepartCode = Set_departcode

        lstrSQL = "select * from M10_Depart "
        lstrSQL = lstrSQL & " Where delflg = '0'"
        lstrSQL = lstrSQL & " AND   departcode = '" & SqlText(KeyD_Depart.M10_DepartCode) & "'"
        lstrSQL = lstrSQL & " Order by  line, departcode"

        lobjDepart.Open(lstrSQL, cnn, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockOptimistic)
        ' Only the first matching row is copied.
        If Not lobjDepart.EOF Then
            departlock = Type_Null((lobjDepart.Fields("departlock").Value))
            diagramaddress = Type_Null((lobjDepart.Fields("diagramaddress").Value))
            DepartExclusive = Type_Null((lobjDepart.Fields("yobi3").Value))
            BaseSquare = Type_Null((lobjDepart.Fields("yobi4").Value))
            SplitRevision = Type_Null((lobjDepart.Fields("yobi5").Value))

            yobi6 = Type_Null((lobjDepart.Fields("yobi6").Value))
            yobi7 = Type_Null((lobjDepart.Fields("yobi7").Value))
            yobi8 = Type_Null((lobjDepart.Fields("yobi8").Value))

            Departoperation = Type_Null((lobjDepart.Fields("updateid").Value))
            Updateterminal = Type_Null((lobjDepart.Fields("updateterminal").Value))
            lobjDepart.MoveNext()
        End If
        lobjDepart.Close()
        diagramaddressGet = "OK"

        'クローズ処理
        clsFncDBA.DB_Disconnect(cnn)

    End Function

    ''' <summary>
    ''' Resets a record to a new, not-deleted state. delflg is "0", so the delflg = '0' filters used
    ''' throughout will find the row; every text field is empty and M10_Line is 0.
    ''' </summary>
    Public Sub DepartClear(ByRef Data_Depart As TYPE_Depart)


        Data_Depart.M10_delflg = "0"
        Data_Depart.M10_DepartLock = ""
        Data_Depart.M10_DepartCode = ""
        Data_Depart.M10_DepartName = ""
        Data_Depart.M10_shortName1 = ""
        Data_Depart.M10_shortName2 = ""
        Data_Depart.M10_shortName3 = ""
        Data_Depart.M10_Line = 0
        Data_Depart.M10_DiagramAddress = ""
        Data_Depart.M10_Remarks = ""
        Data_Depart.M10_yobi1 = ""
        Data_Depart.M10_yobi2 = ""
        Data_Depart.M10_yobi3 = ""
        Data_Depart.M10_yobi4 = ""
        Data_Depart.M10_yobi5 = ""
        Data_Depart.M10_yobi6 = ""
        Data_Depart.M10_yobi7 = ""
        Data_Depart.M10_yobi8 = ""
        Data_Depart.M10_adddate = ""
        Data_Depart.M10_addid = ""
        Data_Depart.M10_addterminal = ""
        Data_Depart.M10_updatedate = ""
        Data_Depart.M10_updateid = ""
        Data_Depart.M10_updateterminal = ""

    End Sub

    '   Null変換

    Private Function Type_Null(ByVal item As Object) As Object

        ' A database null becomes a single space; any other value passes through as Object. With
        ' Option Strict Off, assigning the result to a String field converts it.
        If IsDBNull(item) Then
            Type_Null = " "
        Else
            Type_Null = item

        End If

    End Function

    '   Null変換SU

    Private Function Type_Null_Su(ByVal item As Object) As Object

        ' The numeric counterpart of Type_Null: a null becomes 0, so Val, CLng and Decimal fields
        ' get a number.
        If IsDBNull(item) Then
            Type_Null_Su = 0
        Else
            Type_Null_Su = item

        End If

    End Function

    '   SQL文字列のエスケープ

    Private Function SqlText(ByVal value As String) As String
        ' Doubles every single quote, so it's becomes it''s and stays one literal inside the '...'
        ' that callers wrap around it.
        SqlText = Replace(value, "'", "''")
    End Function

    '   新部署コードの取得

    Public Function GetNewArrangeCode() As String
        ' Issues the next number from a counter kept in yobi2 of the row whose departcode is
        ' '0000'. It reads the counter, adds one, left-pads to 8 digits and writes it back, all in
        ' one transaction. Example: stored '00000041' becomes 41, then 42, and '00000042' is saved
        ' and returned. Returns an empty string when the counter would exceed 99999999 or when any
        ' step throws.
        Dim clsFncDBA As New ClassDB
        Dim newcode As String = ""

        'データベースの接続
        clsFncDBA.DB_Connect(cnn, HiKg, HiKan)
        ' The counter is read and written back in one transaction, so a second terminal waits and
        ' then reads the new value.
        cnn.BeginTrans()

        Try

            lstrSQL = "SELECT yobi2 FROM M10_Depart WHERE delflg = '0' AND departcode = '0000'"

            'SQL実行
            lobjDepart.Open(lstrSQL, cnn, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockOptimistic)
            ' If the '0000' row is missing, newcode stays empty; the UPDATE then matches no row
            ' and the commit leaves an empty code to return.
            If Not lobjDepart.EOF Then
                Dim wk_val As Long
                ' Val reads the leading number; empty or non-numeric text gives 0, so the first
                ' code issued is '00000001'.
                wk_val = CLng(Val(Type_Null_Su(lobjDepart.Fields("yobi2").Value))) '2022/10/17  Type_Nullの誤りを修正

                '2022/10/15 wk_val++によって、再利用するコードの場合の対応
                wk_val += 1
                ' Eight digits are the limit: a stored '99999999' would become 100000000, so the
                ' transaction is rolled back and an empty code returned.
                If wk_val > 99999999 Then
                    GetNewArrangeCode = ""
                    lobjDepart.Close()
                    cnn.RollbackTrans()
                    clsFncDBA.DB_Disconnect(cnn)
                    Exit Function
                End If

                ' PadLeft fills with zeros on the left, so 42 becomes '00000042'.
                newcode = CStr(wk_val).PadLeft(8, "0"c)

            End If
            lobjDepart.Close()

            'SQL文の作成
            lstrSQL = "UPDATE M10_Depart SET yobi2 = '" & newcode & "'"
            lstrSQL = lstrSQL & " WHERE delflg = '0' AND departcode = '0000'"
            'SQL実行(更新SQL)
            cnn.Execute(lstrSQL)
            cnn.CommitTrans()

        Catch ex As Exception
            ' Any failure in reading, updating or committing ends here: the counter change is
            ' rolled back, the error text is shown, and an empty code is returned.
            newcode = ""
            cnn.RollbackTrans()
            MessageBox.Show("NewArrangeCodeの取得・更新ができません。" & ex.Message, "レコード追加", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        'クローズ処理
        clsFncDBA.DB_Disconnect(cnn)

        ' The connection has been closed above on both the success and the failure path before the
        ' code is returned.
        GetNewArrangeCode = newcode

    End Function


End Class
