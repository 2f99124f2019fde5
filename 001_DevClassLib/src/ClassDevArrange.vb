' Reads and writes rows of the M01_DevArrange table through ADODB, and keeps query results in the
' shared Back_DevArrange array with Device_Cnt as its upper index. Each database method hands the
' shared cnn field to ClassDB.DB_Connect and disconnects before it returns. DeviceUpdate_Open and
' DeviceUpdate_Import_Open are the exceptions: on success they leave the connection open, so
' DeviceUpdate can write the positioned recordset and then disconnect. DeviceSelect and
' DeviceGetRows build their SELECT from a numeric mode; DeviceGetRows reads columns by position,
' so it depends on the field list that DeviceFieldSet builds in the constructor. The remaining
' helpers filter, sort and map records in memory for grids and DataTables, without touching the
' database.
Imports System.Windows.Forms
Public Class ClassDevArrange
    ''' <summary>
    ''' Shared SQL buffer; every query method starts it afresh, so it holds only the statement last
    ''' run.
    ''' </summary>
    Dim lstrSQL As String
    ''' <summary>
    ''' One recordset instance reused by the select, count and insert methods; each opens it and
    ''' must close it before the next Open on this object.
    ''' </summary>
    Dim lobjDevice As New ADODB.Recordset
    ''' <summary>
    ''' Connection shared across calls; DB_Connect receives it together with HiKg and HiKan. Because
    ''' it is shared, DeviceUpdate can disconnect the connection that DeviceUpdate_Open or
    ''' DeviceUpdate_Import_Open left open.
    ''' </summary>
    Dim cnn As ADODB.Connection             'DB用
    Dim HiKg As String
    Dim HiKan As String
    ''' <summary>
    ''' Upper index of the spare columns yobi0..yobi99; every M01_yobi array is sized 0..Yobi_su.
    ''' The field layout in DeviceFieldSet places yobi0 at position 20, so yobi99 ends at 20+99=119
    ''' and the audit columns start at 120.
    ''' </summary>
    Dim Yobi_su As Integer = 99
    ''' <summary>
    ''' Two-dimensional result of GetRows: the first index is the column position taken from
    ''' 設定Field, the second is the row number from 0.
    ''' </summary>
    Dim 設定Array(,) As Object          'GetRowsで使用
    ''' <summary>
    ''' Column names 0..127, passed to GetRows so that column positions in 設定Array are fixed by this
    ''' list and not by the table layout.
    ''' </summary>
    Dim 設定Field() As Object           '上記のフィールド名用

    ''' <summary>
    ''' One table row in memory. M01_yobi is an array, so it is Nothing until someone ReDims it;
    ''' every reader and DevArrangeClear allocates it before writing. String fields read from nulls
    ''' hold a single space, which is why later code Trims them.
    ''' </summary>
    Structure Type_DevArrange
        ' 全てのフィールドに対応する変数を定義
        Dim M01_delflg As String
        Dim M01_serialno As Decimal
        Dim M01_ArrangeCode As String
        Dim M01_DepartCode As String
        Dim M01_RoomCode As String
        Dim M01_DeviceChange As String
        Dim M01_DeviceCode As String
        Dim M01_DeviceName As String
        Dim M01_DeviceType As String
        Dim M01_DeviceSubtype As String
        Dim M01_IconTop As Decimal
        Dim M01_IconTopHig As Decimal
        Dim M01_IconLeft As Decimal
        Dim M01_IconLeftWid As Decimal
        Dim M01_SplitIconTop As Decimal
        Dim M01_SplitIconLeft As Decimal
        Dim M01_Assetno As String
        Dim M01_MacAddress As String
        Dim M01_mountingdate As String
        Dim M01_remarks As String
        Dim M01_supplement As String
        Dim M01_other As String
        ''' <summary>
        ''' Spare columns 0..Yobi_su; code indexes this as M01_yobi(5) and so on, so the caller must
        ''' have allocated it first.
        ''' </summary>
        Dim M01_yobi() As String
        Dim M01_adddate As String
        Dim M01_addid As String
        Dim M01_addterminal As String
        Dim M01_updatedate As String
        Dim M01_updateid As String
        Dim M01_updateterminal As String
    End Structure
    ''' <summary>
    ''' Result buffer filled by the select methods; valid indices are 0..Device_Cnt.
    ''' </summary>
    Public Back_DevArrange() As Type_DevArrange
    ''' <summary>
    ''' Key record; DevArrange_Mach sets M01_DepartCode on it before calling DeviceSelect. The
    ''' DeviceSelect and DeviceGetRows parameters of the same name shadow it inside those methods.
    ''' </summary>
    Public KeyD_DevArrange As Type_DevArrange

    ''' <summary>
    ''' Upper index of Back_DevArrange, not a count: 3 rows read gives 2, and no rows gives -1.
    ''' </summary>
    Public Device_Cnt As Short

    ''' <summary>
    ''' Building 設定Field here means DeviceGetRows and DataTable_Create find the column list ready on
    ''' any new instance.
    ''' </summary>
    Public Sub New()
        DeviceFieldSet()
    End Sub

    ''' <summary>
    ''' Returns a copy of the structure, but the copy shares the same M01_yobi array object, so
    ''' writing into the returned yobi array changes the buffered row. i must lie in 0..Device_Cnt.
    ''' </summary>
    Public Function Get_Back_DevArrange(ByVal i As Short) As Type_DevArrange
        Get_Back_DevArrange = Back_DevArrange(i)
    End Function
    ''' <summary>
    ''' Returns the upper index, so a loop over the results runs 0 To GetDevice_Cnt().
    ''' </summary>
    Public Function GetDevice_Cnt() As Short
        '設定マスタレコード数(Arrayに変換する際の要素数確保に使用)()
        GetDevice_Cnt = Device_Cnt
    End Function
    ''' <summary>
    ''' Turns the upper index into a count: Device_Cnt 2 gives 3, and Device_Cnt -1 after an empty
    ''' query gives 0.
    ''' </summary>
    Public Function GetRecordCount() As Integer
        'レコード数を返す
        GetRecordCount = Device_Cnt + 1
    End Function

    ''' <summary>
    ''' Doubles each single quote so that a value stays inside its '...' literal; for example,
    ''' O'Neil becomes O''Neil. Every value placed between quotes in this class goes through here.
    ''' </summary>
    Private Function SqlText(ByVal value As String) As String
        'SQL文字列リテラル用に単一引用符をエスケープ
        SqlText = Replace(value, "'", "''")
    End Function

    ''' <summary>
    ''' Runs the SELECT for R_Mode and copies each row by column name into Back_DevArrange. It
    ''' returns "OK" if at least one row was read and "NG" otherwise, and sets Device_Cnt to the
    ''' last index. The key fields it reads depend on the mode, for example DepartCode, RoomCode,
    ''' ArrangeCode, Assetno or M01_yobi(5). w_DeviceChange and w_SpiltName are used only by the
    ''' modes that test them.
    ''' </summary>
    Public Function DeviceSelect(ByVal R_Mode As Short, ByVal KeyD_DevArrange As Type_DevArrange, Optional ByVal w_DeviceChange As String = "", Optional ByVal w_SpiltLeft As Integer = 0 _
                                 , Optional ByVal w_SpiltLeftWidth As Integer = 0, Optional ByVal w_SpiltTop As Integer = 0, Optional ByVal w_SpiltTopHeight As Integer = 0, Optional ByVal w_SpiltName As String = "") As String
        Dim objDB As New ClassDB
        Dim lngMsgBoxret As Integer
        Dim Sw As Short
        Dim I As Short
        Dim H As Integer
        ' Connects first; the disconnect comes after the read loop.
        objDB.DB_Connect(cnn, HiKg, HiKan)
        ' Stays "NG" unless the loop below reads at least one row.
        DeviceSelect = "NG"
        Sw = 0
        ' Clears the previous result, so an empty query leaves no stale rows behind.
        Erase Back_DevArrange
        ' Base query; every listed mode appends delflg = '0', so rows whose flag is any other
        ' value are left out.
        lstrSQL = "select * from M01_DevArrange"
        Select Case R_Mode
            Case 10                                     '****** 全件表示用*****
                lstrSQL = lstrSQL & " Where delflg = '0'"
                lstrSQL = lstrSQL & " Order by  departcode, Roomcode, devicecode "
            ' No ORDER BY here; rows come back in the database's own order, with ArrangeCode
            ' compared as text.
            Case 11                                     '****** 指定したコード以降全て抽出用*****
                lstrSQL = lstrSQL & " Where delflg = '0'"
                lstrSQL = lstrSQL & " AND   ArrangeCode >= '" & SqlText(KeyD_DevArrange.M01_ArrangeCode) & "'"
            Case 12                                     '****** 診療科Code指定によるデータ2004/3/11追加*****
                lstrSQL = lstrSQL & " Where delflg = '0'"
                lstrSQL = lstrSQL & " AND   departcode = '" & SqlText(KeyD_DevArrange.M01_DepartCode) & "'"
                lstrSQL = lstrSQL & " Order by  Roomcode, devicecode "
            Case 13                                     '****** 配置コード指定による取り込みデータ2004/7/12追加*****
                lstrSQL = lstrSQL & " Where delflg = '0'"
                lstrSQL = lstrSQL & " AND   ArrangeCode = '" & SqlText(KeyD_DevArrange.M01_ArrangeCode) & "'"
            Case 14                                     '****** 診療科Code指定によるデータ*****
                lstrSQL = lstrSQL & " Where delflg = '0'"
                lstrSQL = lstrSQL & " AND   departcode = '" & SqlText(KeyD_DevArrange.M01_DepartCode) & "'"
                If w_DeviceChange <> "" Then
                    lstrSQL = lstrSQL & " AND deviceChange = '" & SqlText(w_DeviceChange) & "'"
                End If
                lstrSQL = lstrSQL & " Order by  IconTop, IconLeft, ArrangeCode "
            Case 15                                     '****** 診療科Code指定による一覧データ*****
                Dim wDepartStr As String
                Dim wDepartEnd As String
                ' Widens the department to a two-character prefix range compared as text; for
                ' example, "1203" gives "1200".."1299", which also takes in longer codes such as
                ' "12035". A one-character code such as "1" gives "100".."199".
                wDepartStr = Mid(KeyD_DevArrange.M01_DepartCode, 1, 2) & "00"
                wDepartEnd = Mid(KeyD_DevArrange.M01_DepartCode, 1, 2) & "99"

                lstrSQL = lstrSQL & " Where delflg = '0'"
                lstrSQL = lstrSQL & " AND   departcode >= '" & SqlText(wDepartStr) & "'"
                lstrSQL = lstrSQL & " AND   departcode <= '" & SqlText(wDepartEnd) & "'"
                ' Orders by the sum of the two icon coordinates within each room, so an icon at
                ' (10,50) sorts with one at (30,30).
                lstrSQL = lstrSQL & " Order by Roomcode, (IconTop + IconLeft) "
            Case 16                                     '****** 一覧地図表示用*****
                lstrSQL = lstrSQL & " Where delflg = '0'"
                lstrSQL = lstrSQL & " Order by  yobi5 "
            ' Same department, with ArrangeCode limited to the range that shares its first four
            ' characters.
            Case 17                                     '****** 診療科CodepartCodeと配置コードcode指定によるデータ2004/7/23*****

                Dim w_Cd1 As String
                Dim w_Cd2 As String
                ' With a non-blank key, "AB12XYZ" gives the range "AB120000".."AB129999". With a
                ' blank key, the bounds become "" and "99999999", so the arrange code barely
                ' restricts the result.
                If Trim(KeyD_DevArrange.M01_ArrangeCode) <> "" Then
                    w_Cd1 = Mid(KeyD_DevArrange.M01_ArrangeCode, 1, 4) & "0000"
                    w_Cd2 = Mid(KeyD_DevArrange.M01_ArrangeCode, 1, 4) & "9999"
                Else
                    w_Cd1 = ""
                    w_Cd2 = "99999999"
                End If
                lstrSQL = lstrSQL & " Where delflg = '0'"
                lstrSQL = lstrSQL & " AND   departcode = '" & SqlText(KeyD_DevArrange.M01_DepartCode) & "'"
                lstrSQL = lstrSQL & " AND   ArrangeCode >= '" & SqlText(w_Cd1) & "'"
                lstrSQL = lstrSQL & " AND   ArrangeCode <= '" & SqlText(w_Cd2) & "'"
            Case 18                                     '****** 検索条件=資産番号指定時用*****
                lstrSQL = lstrSQL & " Where delflg = '0'"
                lstrSQL = lstrSQL & " Order by  assetno "
            Case 19                                     '****** 検索条件=予備項目５指定時用*****
                lstrSQL = lstrSQL & " Where delflg = '0'"
                lstrSQL = lstrSQL & " Order by  yobi5 "
            Case 20                                     '****** 診療科Code指定によるデータ*****
                lstrSQL = lstrSQL & " Where delflg = '0'"
                lstrSQL = lstrSQL & " AND   departcode = '" & SqlText(KeyD_DevArrange.M01_DepartCode) & "'"
                lstrSQL = lstrSQL & " AND   roomcode = '" & SqlText(KeyD_DevArrange.M01_RoomCode) & "'"
                lstrSQL = lstrSQL & " Order by  ArrangeCode "
            ' Like mode 20, but also matches devicechange taken from the key record, not from
            ' w_DeviceChange.
            Case 201
                lstrSQL = lstrSQL & " Where delflg = '0'"
                lstrSQL = lstrSQL & " AND   departcode = '" & SqlText(KeyD_DevArrange.M01_DepartCode) & "'"
                lstrSQL = lstrSQL & " AND   roomcode = '" & SqlText(KeyD_DevArrange.M01_RoomCode) & "'"
                lstrSQL = lstrSQL & " AND   devicechange = '" & SqlText(KeyD_DevArrange.M01_DeviceChange) & "'"
                lstrSQL = lstrSQL & " Order by  ArrangeCode "
            ' Same filter as mode 20, but in descending devicecode order, so the highest code
            ' comes first.
            Case 202
                lstrSQL = lstrSQL & " Where delflg = '0'"
                lstrSQL = lstrSQL & " AND   departcode = '" & SqlText(KeyD_DevArrange.M01_DepartCode) & "'"
                lstrSQL = lstrSQL & " AND   roomcode = '" & SqlText(KeyD_DevArrange.M01_RoomCode) & "'"
                lstrSQL = lstrSQL & " Order by devicecode DESC "

            Case 21                                     '****** 検索条件=資産番号指定時用（部分一致）*****
                lstrSQL = lstrSQL & " Where delflg = '0'"
                lstrSQL = lstrSQL & " AND   Assetno LIKE '%" & SqlText(KeyD_DevArrange.M01_Assetno) & "%'"
                lstrSQL = lstrSQL & " Order by  departcode, Roomcode, devicecode "
            Case 22                                     '****** 検索条件=資産番号指定時用（部分一致）*****
                lstrSQL = lstrSQL & " Where delflg = '0'"
                lstrSQL = lstrSQL & " AND   Assetno LIKE '%" & SqlText(KeyD_DevArrange.M01_Assetno) & "%'"
                lstrSQL = lstrSQL & " Order by  assetno "
            Case 23                                     '****** 検索条件=資産番号指定時用（部分一致）*****
                lstrSQL = lstrSQL & " Where delflg = '0'"
                lstrSQL = lstrSQL & " AND   Assetno LIKE '%" & SqlText(KeyD_DevArrange.M01_Assetno) & "%'"
                lstrSQL = lstrSQL & " Order by  yobi5 "

            Case 24                                     '****** 検索条件=予備項目５指定時用（部分一致）*****
                lstrSQL = lstrSQL & " Where delflg = '0'"
                lstrSQL = lstrSQL & " AND   yobi5 LIKE '%" & SqlText(KeyD_DevArrange.M01_yobi(5)) & "%'"
                lstrSQL = lstrSQL & " Order by  departcode, Roomcode, devicecode "
            Case 25                                     '****** 検索条件=予備項目５指定時用（部分一致）*****
                lstrSQL = lstrSQL & " Where delflg = '0'"
                lstrSQL = lstrSQL & " AND   yobi5 LIKE '%" & SqlText(KeyD_DevArrange.M01_yobi(5)) & "%'"
                lstrSQL = lstrSQL & " Order by  assetno "
            Case 26                                     '****** 検索条件=予備項目５指定時用（部分一致）*****
                lstrSQL = lstrSQL & " Where delflg = '0'"
                lstrSQL = lstrSQL & " AND   yobi5 LIKE '%" & SqlText(KeyD_DevArrange.M01_yobi(5)) & "%'"
                lstrSQL = lstrSQL & " Order by  yobi5 "
            ' Unlike mode 14, the condition is added even when w_DeviceChange is empty; with the
            ' default "", it becomes deviceChange <> '' and drops rows with a blank devicechange.
            Case 27                                     '****** 診療科Code指定によるデータ（他院）*****
                lstrSQL = lstrSQL & " Where delflg = '0'"
                lstrSQL = lstrSQL & " AND   departcode = '" & SqlText(KeyD_DevArrange.M01_DepartCode) & "'"
                lstrSQL = lstrSQL & " AND deviceChange <> '" & SqlText(w_DeviceChange) & "'"
                lstrSQL = lstrSQL & " Order by  IconTop, IconLeft, ArrangeCode "
            ' Rows of every department other than the key's whose Yobi3 equals w_SpiltName; the
            ' literal is written on the left of the comparison.
            Case 271
                lstrSQL = lstrSQL & " Where delflg = '0'"
                lstrSQL = lstrSQL & " AND    departcode <> '" & SqlText(KeyD_DevArrange.M01_DepartCode) & "'"
                lstrSQL = lstrSQL & " AND '" & SqlText(w_SpiltName) & "' = Yobi3  "
                lstrSQL = lstrSQL & " Order by  DepartCode "
            ' Yobi3 match across all departments, narrowed to one devicechange only when one is
            ' given.
            Case 272
                lstrSQL = lstrSQL & " Where delflg = '0'"
                lstrSQL = lstrSQL & " AND '" & SqlText(w_SpiltName) & "' = Yobi3  "
                If w_DeviceChange <> "" Then
                    lstrSQL = lstrSQL & " AND deviceChange = '" & SqlText(w_DeviceChange) & "'"
                End If
                lstrSQL = lstrSQL & " Order by  DepartCode "
            ' Same Yobi3 match, but excludes the given devicechange; with an empty w_DeviceChange
            ' no devicechange filter is applied.
            Case 273
                lstrSQL = lstrSQL & " Where delflg = '0'"
                lstrSQL = lstrSQL & " AND '" & SqlText(w_SpiltName) & "' = Yobi3  "
                If w_DeviceChange <> "" Then
                    lstrSQL = lstrSQL & " AND deviceChange <> '" & SqlText(w_DeviceChange) & "'"
                End If
                lstrSQL = lstrSQL & " Order by  DepartCode "
            ' Each filter beyond Yobi3 applies only when its value is non-empty, so empty
            ' department and change values mean all departments and all changes.
            Case 274
                lstrSQL = lstrSQL & " Where delflg = '0'"
                lstrSQL = lstrSQL & " AND '" & SqlText(w_SpiltName) & "' = Yobi3  "
                If KeyD_DevArrange.M01_DepartCode <> "" Then
                    lstrSQL = lstrSQL & " AND DepartCode = '" & SqlText(KeyD_DevArrange.M01_DepartCode) & "'"
                End If
                If w_DeviceChange <> "" Then
                    lstrSQL = lstrSQL & " AND deviceChange = '" & SqlText(w_DeviceChange) & "'"
                End If
                lstrSQL = lstrSQL & " Order by  devicecode "
            Case 28                                     '****** 診療科Code指定によるデータ*****
                lstrSQL = lstrSQL & " Where delflg = '0'"
                lstrSQL = lstrSQL & " AND   departcode = '" & SqlText(KeyD_DevArrange.M01_DepartCode) & "'"
                lstrSQL = lstrSQL & " AND   devicetype = '" & SqlText(KeyD_DevArrange.M01_DeviceType) & "'"
                lstrSQL = lstrSQL & " Order by  IconTop, IconLeft, ArrangeCode "
            Case 29                                     '****** 検索条件=資産番号指定時用（部分一致）*****
                lstrSQL = lstrSQL & " Where delflg = '0'"
                lstrSQL = lstrSQL & " AND   Assetno LIKE '%" & SqlText(KeyD_DevArrange.M01_Assetno) & "%'"
                lstrSQL = lstrSQL & " AND   yobi5 LIKE '%" & SqlText(KeyD_DevArrange.M01_yobi(5)) & "%'"
                lstrSQL = lstrSQL & " Order by  departcode, Roomcode, devicecode "
            Case 30                                     '****** 検索条件=資産番号指定時用（部分一致）*****
                lstrSQL = lstrSQL & " Where delflg = '0'"
                lstrSQL = lstrSQL & " AND   Assetno LIKE '%" & SqlText(KeyD_DevArrange.M01_Assetno) & "%'"
                lstrSQL = lstrSQL & " AND   yobi5 LIKE '%" & SqlText(KeyD_DevArrange.M01_yobi(5)) & "%'"
                lstrSQL = lstrSQL & " Order by  assetno "
            Case 31                                     '****** 検索条件=資産番号指定時用（部分一致）*****
                lstrSQL = lstrSQL & " Where delflg = '0'"
                lstrSQL = lstrSQL & " AND   Assetno LIKE '%" & SqlText(KeyD_DevArrange.M01_Assetno) & "%'"
                lstrSQL = lstrSQL & " AND   yobi5 LIKE '%" & SqlText(KeyD_DevArrange.M01_yobi(5)) & "%'"
                lstrSQL = lstrSQL & " Order by  yobi5 "
            ' Same filter as mode 14, ordered by devicecode instead of icon position.
            Case 32                                     '****** 診療科Code指定によるデータ（配置コードに診療科Code5桁目以降の内容を含まないcode）*****
                lstrSQL = lstrSQL & " Where delflg = '0'"
                lstrSQL = lstrSQL & " AND   departcode = '" & SqlText(KeyD_DevArrange.M01_DepartCode) & "'"
                If w_DeviceChange <> "" Then
                    lstrSQL = lstrSQL & " AND deviceChange = '" & SqlText(w_DeviceChange) & "'"
                End If
                lstrSQL = lstrSQL & " Order by  devicecode "

            Case 33
                '****** 資産番号指定 ******
                lstrSQL = lstrSQL & " Where delflg = '0'"
                lstrSQL = lstrSQL & " AND   Assetno = '" & SqlText(KeyD_DevArrange.M01_Assetno) & "'"
            ' Exact asset number, limited to rows that have a department: departcode must be
            ' neither NULL nor an empty string.
            Case 331
                '****** 資産番号指定（診療科コード割当て済みのデバイス）
                lstrSQL &= " WHERE delflg = '0'"
                lstrSQL &= " AND   Assetno = '" & SqlText(KeyD_DevArrange.M01_Assetno) & "'"
                lstrSQL &= " AND   departcode IS NOT NULL AND departcode <> ''"
            ' The department filter is optional here, but devicetype is always compared, so an
            ' empty DeviceType matches only rows with an empty devicetype.
            Case 34
                '****** 診療科Code指定によるデータ*****
                lstrSQL = lstrSQL & " Where delflg = '0'"
                If KeyD_DevArrange.M01_DepartCode <> "" Then
                    lstrSQL = lstrSQL & " AND DepartCode = '" & SqlText(KeyD_DevArrange.M01_DepartCode) & "'"
                End If
                lstrSQL = lstrSQL & " AND   devicetype = '" & SqlText(KeyD_DevArrange.M01_DeviceType) & "'"
                lstrSQL = lstrSQL & " Order by  devicetype , devicesubtype "
            ' After the warning, the bare base query with no WHERE still runs below, so every row
            ' is read whatever its delflg.
            Case Else
                MessageBox.Show("読込モード " & R_Mode & " はサポートされていません。最新のライブラリを使用してください。", "DevArrangeクラス", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Select

        ' Forward-only is enough, as the loop reads each row once.
        lobjDevice.Open(lstrSQL, cnn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
        I = 0
        Do While lobjDevice.EOF = False
            ' Grows the buffer by one element per row while keeping the rows already read.
            ReDim Preserve Back_DevArrange(I)
            With Back_DevArrange(I)
                ' Each row needs its own yobi array; without it, the yobi assignments below would
                ' fail on Nothing.
                ReDim .M01_yobi(Yobi_su)
                ' Nulls become " " for text columns through Type_Null and 0 for numeric columns
                ' through Type_Null_Su.
                .M01_delflg = Type_Null(lobjDevice.Fields("delflg").Value)
                .M01_serialno = Type_Null_Su(lobjDevice.Fields("serialno").Value)
                .M01_ArrangeCode = Type_Null(lobjDevice.Fields("ArrangeCode").Value)
                .M01_DepartCode = Type_Null(lobjDevice.Fields("departcode").Value)
                .M01_RoomCode = Type_Null(lobjDevice.Fields("roomcode").Value)
                .M01_DeviceChange = Type_Null(lobjDevice.Fields("devicechange").Value)
                .M01_DeviceCode = Type_Null(lobjDevice.Fields("devicecode").Value)
                .M01_DeviceName = Type_Null(lobjDevice.Fields("devicename").Value)
                .M01_DeviceType = Type_Null(lobjDevice.Fields("devicetype").Value)
                .M01_DeviceSubtype = Type_Null(lobjDevice.Fields("devicesubtype").Value)
                .M01_IconTop = Type_Null_Su(lobjDevice.Fields("IconTop").Value)
                .M01_IconTopHig = Type_Null_Su(lobjDevice.Fields("IconTophig").Value)
                .M01_IconLeft = Type_Null_Su(lobjDevice.Fields("IconLeft").Value)
                .M01_IconLeftWid = Type_Null_Su(lobjDevice.Fields("IconLeftwid").Value)
                .M01_SplitIconLeft = Type_Null_Su(lobjDevice.Fields("SplitIconLeft").Value)
                .M01_SplitIconTop = Type_Null_Su(lobjDevice.Fields("SplitIconTop").Value)
                .M01_Assetno = Type_Null(lobjDevice.Fields("assetno").Value)
                .M01_MacAddress = Type_Null(lobjDevice.Fields("macaddress").Value)
                .M01_mountingdate = Type_Null(lobjDevice.Fields("mountingdate").Value)
                .M01_remarks = Type_Null(lobjDevice.Fields("remarks").Value)
                .M01_other = Type_Null(lobjDevice.Fields("other").Value)
                ' Builds each column name from the index: Trim on the integer gives "5" with no
                ' sign space, so H=5 reads column yobi5.
                For H = 0 To Yobi_su
                    Dim strField As String
                    strField = "yobi" & Trim(H)

                    .M01_yobi(H) = Type_Null(lobjDevice.Fields(strField).Value)
                Next H
                .M01_adddate = Type_Null(lobjDevice.Fields("adddate").Value)
                .M01_addid = Type_Null(lobjDevice.Fields("addid").Value)
                .M01_addterminal = Type_Null(lobjDevice.Fields("addterminal").Value)
                .M01_updatedate = Type_Null(lobjDevice.Fields("updatedate").Value)
                .M01_updateid = Type_Null(lobjDevice.Fields("updateid").Value)
                .M01_updateterminal = Type_Null(lobjDevice.Fields("updateterminal").Value)
                ' Set inside the loop, so it turns "OK" only if at least one row arrived.
                DeviceSelect = "OK"
            End With
            I = I + 1
            lobjDevice.MoveNext()
        Loop
        Device_Cnt = I - 1
        lobjDevice.Close()
        objDB.DB_Disconnect(cnn)
        objDB = Nothing
    End Function
    ''' <summary>
    ''' Same purpose as DeviceSelect, but fetches the whole result with one GetRows call and fills
    ''' Back_DevArrange by column position. Its mode list differs: 101 exists, mode 16 filters by
    ''' department, modes 18/19/22/23 add ArrangeCode as a second sort key, and 34 selects a
    ''' devicecode range. An unlisted mode adds no WHERE. It returns "OK" if at least one row was
    ''' copied.
    ''' </summary>
    Public Function DeviceGetRows(ByVal R_Mode As Short, ByVal KeyD_DevArrange As Type_DevArrange, Optional ByVal w_DeviceChange As String = "", Optional ByVal w_DeviceCode As String = "") As String
        Dim objDB As New ClassDB
        Dim Sw As Short
        Dim K As Short
        Dim H As Integer
        Dim lngMsgBoxret As Integer

        ' Every exit, including the error paths, reaches err_rtn and disconnects this connection.
        objDB.DB_Connect(cnn, HiKg, HiKan)
        DeviceGetRows = "NG"
        Sw = 0
        ' Back_DevArrange is cleared before the query; on an early exit it stays empty while the
        ' result stays "NG".
        Erase Back_DevArrange
        lstrSQL = "select * from M01_DevArrange"
        Select Case R_Mode
            Case 10                                     '****** 全件表示用*****
                lstrSQL = lstrSQL & " Where delflg = '0'"
                lstrSQL = lstrSQL & " Order by  departcode, Roomcode, devicecode "
            ' Live rows that have a non-empty department, grouped by the first two characters of
            ' devicecode.
            Case 101                                     '****** 全件表示用*****
                lstrSQL = lstrSQL & " Where delflg = '0'"
                lstrSQL = lstrSQL & " AND   departcode <> ''"
                lstrSQL = lstrSQL & " Order by  mid(devicecode,1,2), departcode "
            Case 11                                     '****** 指定したコード以降全て抽出用*****
                lstrSQL = lstrSQL & " Where delflg = '0'"
                lstrSQL = lstrSQL & " AND   ArrangeCode >= '" & SqlText(KeyD_DevArrange.M01_ArrangeCode) & "'"
            Case 12                                     '****** 診療科Code指定によるデータ2004/3/11追加*****
                lstrSQL = lstrSQL & " Where delflg = '0'"
                lstrSQL = lstrSQL & " AND   departcode = '" & SqlText(KeyD_DevArrange.M01_DepartCode) & "'"
                lstrSQL = lstrSQL & " Order by  Roomcode, devicecode "
            Case 13                                     '****** 配置コード指定による取り込みデータ2004/7/12追加*****
                lstrSQL = lstrSQL & " Where delflg = '0'"
                lstrSQL = lstrSQL & " AND   ArrangeCode = '" & SqlText(KeyD_DevArrange.M01_ArrangeCode) & "'"
            Case 14                                     '****** 診療科Code指定によるデータ*****
                lstrSQL = lstrSQL & " Where delflg = '0'"
                lstrSQL = lstrSQL & " AND   departcode = '" & SqlText(KeyD_DevArrange.M01_DepartCode) & "'"
                If w_DeviceChange <> "" Then
                    lstrSQL = lstrSQL & " AND deviceChange = '" & SqlText(w_DeviceChange) & "'"
                End If
                lstrSQL = lstrSQL & " Order by  IconTop, IconLeft, ArrangeCode "
            Case 15                                     '****** 診療科Code指定による一覧データ*****
                Dim wDepartStr As String
                Dim wDepartEnd As String
                wDepartStr = Mid(KeyD_DevArrange.M01_DepartCode, 1, 2) & "00"
                wDepartEnd = Mid(KeyD_DevArrange.M01_DepartCode, 1, 2) & "99"

                lstrSQL = lstrSQL & " Where delflg = '0'"
                lstrSQL = lstrSQL & " AND   departcode >= '" & SqlText(wDepartStr) & "'"
                lstrSQL = lstrSQL & " AND   departcode <= '" & SqlText(wDepartEnd) & "'"
                lstrSQL = lstrSQL & " Order by Roomcode, (IconTop + IconLeft) "
            ' Unlike DeviceSelect mode 16, this mode also restricts to the key's department.
            Case 16                                     '****** 一覧地図表示用*****
                lstrSQL = lstrSQL & " Where delflg = '0'"
                lstrSQL = lstrSQL & " AND   departcode = '" & SqlText(KeyD_DevArrange.M01_DepartCode) & "'"
                lstrSQL = lstrSQL & " Order by  yobi5 "
            Case 17                                     '****** 診療科CodepartCodeと配置コードcode指定によるデータ2004/7/23*****
                Dim w_Cd1 As String
                Dim w_Cd2 As String
                If Trim(KeyD_DevArrange.M01_ArrangeCode) <> "" Then
                    w_Cd1 = Mid(KeyD_DevArrange.M01_ArrangeCode, 1, 4) & "0000"
                    w_Cd2 = Mid(KeyD_DevArrange.M01_ArrangeCode, 1, 4) & "9999"
                Else
                    w_Cd1 = ""
                    w_Cd2 = "99999999"
                End If
                lstrSQL = lstrSQL & " Where delflg = '0'"
                lstrSQL = lstrSQL & " AND   departcode = '" & SqlText(KeyD_DevArrange.M01_DepartCode) & "'"
                lstrSQL = lstrSQL & " AND   ArrangeCode >= '" & SqlText(w_Cd1) & "'"
                lstrSQL = lstrSQL & " AND   ArrangeCode <= '" & SqlText(w_Cd2) & "'"
            ' ArrangeCode breaks ties among rows with equal asset numbers, so their order is
            ' repeatable.
            Case 18                                     '****** 検索条件=資産番号指定時用*****
                lstrSQL = lstrSQL & " Where delflg = '0'"
                lstrSQL = lstrSQL & " Order by  assetno, ArrangeCode "
            Case 19                                     '****** 検索条件=予備項目５指定時用*****
                lstrSQL = lstrSQL & " Where delflg = '0'"
                lstrSQL = lstrSQL & " Order by  yobi5, ArrangeCode "
            Case 20                                     '****** 診療科Code指定によるデータ*****
                lstrSQL = lstrSQL & " Where delflg = '0'"
                lstrSQL = lstrSQL & " AND   departcode = '" & SqlText(KeyD_DevArrange.M01_DepartCode) & "'"
                lstrSQL = lstrSQL & " AND   roomcode = '" & SqlText(KeyD_DevArrange.M01_RoomCode) & "'"
                lstrSQL = lstrSQL & " Order by  ArrangeCode "
            Case 21                                     '****** 検索条件=資産番号指定時用（部分一致）*****
                lstrSQL = lstrSQL & " Where delflg = '0'"
                lstrSQL = lstrSQL & " AND   Assetno LIKE '%" & SqlText(KeyD_DevArrange.M01_Assetno) & "%'"
                lstrSQL = lstrSQL & " Order by  departcode, Roomcode, devicecode "
            Case 22                                     '****** 検索条件=資産番号指定時用（部分一致）*****
                lstrSQL = lstrSQL & " Where delflg = '0'"
                lstrSQL = lstrSQL & " AND   Assetno LIKE '%" & SqlText(KeyD_DevArrange.M01_Assetno) & "%'"
                lstrSQL = lstrSQL & " Order by  assetno, ArrangeCode "
            Case 23                                     '****** 検索条件=資産番号指定時用（部分一致）*****
                lstrSQL = lstrSQL & " Where delflg = '0'"
                lstrSQL = lstrSQL & " AND   Assetno LIKE '%" & SqlText(KeyD_DevArrange.M01_Assetno) & "%'"
                lstrSQL = lstrSQL & " Order by  yobi5, ArrangeCode "
            Case 24                                     '****** 検索条件=予備項目５指定時用（部分一致）*****
                lstrSQL = lstrSQL & " Where delflg = '0'"
                lstrSQL = lstrSQL & " AND   yobi5 LIKE '%" & SqlText(KeyD_DevArrange.M01_yobi(5)) & "%'"
                lstrSQL = lstrSQL & " Order by  departcode, Roomcode, devicecode "
            Case 25                                     '****** 検索条件=予備項目５指定時用（部分一致）*****
                lstrSQL = lstrSQL & " Where delflg = '0'"
                lstrSQL = lstrSQL & " AND   yobi5 LIKE '%" & SqlText(KeyD_DevArrange.M01_yobi(5)) & "%'"
                lstrSQL = lstrSQL & " Order by  assetno "
            Case 26                                     '****** 検索条件=予備項目５指定時用（部分一致）*****
                lstrSQL = lstrSQL & " Where delflg = '0'"
                lstrSQL = lstrSQL & " AND   yobi5 LIKE '%" & SqlText(KeyD_DevArrange.M01_yobi(5)) & "%'"
                lstrSQL = lstrSQL & " Order by  yobi5 "
            Case 27                                     '****** 診療科Code指定によるデータ（他院）*****
                lstrSQL = lstrSQL & " Where delflg = '0'"
                lstrSQL = lstrSQL & " AND   departcode = '" & SqlText(KeyD_DevArrange.M01_DepartCode) & "'"
                ' Here the devicechange exclusion is added only when w_DeviceChange is non-empty,
                ' unlike DeviceSelect mode 27.
                If w_DeviceChange <> "" Then
                    lstrSQL = lstrSQL & " AND deviceChange <> '" & SqlText(w_DeviceChange) & "'"
                End If
                lstrSQL = lstrSQL & " Order by  IconTop, IconLeft, ArrangeCode "
            Case 28                                     '****** 診療科Code指定によるデータ*****
                lstrSQL = lstrSQL & " Where delflg = '0'"
                lstrSQL = lstrSQL & " AND   departcode = '" & SqlText(KeyD_DevArrange.M01_DepartCode) & "'"
                lstrSQL = lstrSQL & " AND   devicetype = '" & SqlText(KeyD_DevArrange.M01_DeviceType) & "'"
                lstrSQL = lstrSQL & " Order by  IconTop, IconLeft, ArrangeCode "
            Case 29                                     '****** 検索条件=資産番号指定時用（部分一致）*****
                lstrSQL = lstrSQL & " Where delflg = '0'"
                lstrSQL = lstrSQL & " AND   Assetno LIKE '%" & SqlText(KeyD_DevArrange.M01_Assetno) & "%'"
                lstrSQL = lstrSQL & " AND   yobi5 LIKE '%" & SqlText(KeyD_DevArrange.M01_yobi(5)) & "%'"
                lstrSQL = lstrSQL & " Order by  departcode, Roomcode, devicecode "
            Case 30                                     '****** 検索条件=資産番号指定時用（部分一致）*****
                lstrSQL = lstrSQL & " Where delflg = '0'"
                lstrSQL = lstrSQL & " AND   Assetno LIKE '%" & SqlText(KeyD_DevArrange.M01_Assetno) & "%'"
                lstrSQL = lstrSQL & " AND   yobi5 LIKE '%" & SqlText(KeyD_DevArrange.M01_yobi(5)) & "%'"
                lstrSQL = lstrSQL & " Order by  assetno "
            Case 31                                     '****** 検索条件=資産番号指定時用（部分一致）*****
                lstrSQL = lstrSQL & " Where delflg = '0'"
                lstrSQL = lstrSQL & " AND   Assetno LIKE '%" & SqlText(KeyD_DevArrange.M01_Assetno) & "%'"
                lstrSQL = lstrSQL & " AND   yobi5 LIKE '%" & SqlText(KeyD_DevArrange.M01_yobi(5)) & "%'"
                lstrSQL = lstrSQL & " Order by  yobi5 "
            Case 32                                     '****** 診療科Code指定によるデータ（配置コードに診療科Code5桁目以降の内容を含まないcode）*****
                lstrSQL = lstrSQL & " Where delflg = '0'"
                lstrSQL = lstrSQL & " AND   departcode = '" & SqlText(KeyD_DevArrange.M01_DepartCode) & "'"
                If w_DeviceChange <> "" Then
                    lstrSQL = lstrSQL & " AND deviceChange = '" & SqlText(w_DeviceChange) & "'"
                End If
                lstrSQL = lstrSQL & " Order by  devicecode "

            Case 33
                '****** 資産番号指定 ******
                lstrSQL = lstrSQL & " Where delflg = '0'"
                lstrSQL = lstrSQL & " AND   Assetno = '" & SqlText(KeyD_DevArrange.M01_Assetno) & "'"
            ' Selects a devicecode range from the w_DeviceCode prefix and ignores the key record
            ' entirely.
            Case 34
                '****** 診療科Code指定によるデータ（機器コード指定）*****
                Dim wDeviceStr As String
                Dim wDeviceEnd As String
                ' For example, "AB" gives "AB00".."AB99"; an empty w_DeviceCode gives "00".."99".
                wDeviceStr = w_DeviceCode & "00"
                wDeviceEnd = w_DeviceCode & "99"

                lstrSQL = lstrSQL & " Where delflg = '0'"
                lstrSQL = lstrSQL & " AND   DeviceCode >= '" & SqlText(wDeviceStr) & "'"
                lstrSQL = lstrSQL & " AND   DeviceCode <= '" & SqlText(wDeviceEnd) & "'"
                lstrSQL = lstrSQL & "  Order by  departcode, Roomcode, devicecode  "
        End Select

        Try
            ' With no cursor or lock arguments, ADO opens a forward-only, read-only recordset,
            ' which is enough for GetRows.
            lobjDevice.Open(lstrSQL, cnn)
        Catch ex As Exception


            ' A failed Open shows the message and jumps straight to err_rtn; Device_Cnt keeps its
            ' previous value, so callers must check for "NG" before using it.
            MsgBox("設定マスタが参照できません。" & vbCrLf &
                   "設定マスタを確認して下さい。")
            GoTo err_rtn
        End Try

        ' -1 asks for all remaining rows, starting from the current row. Passing 設定Field fixes the
        ' column order to that list, so the numeric indices below must agree with DeviceFieldSet.
        Try
            設定Array = Nothing
            設定Array = lobjDevice.GetRows(-1, , 設定Field)
        Catch ex As Exception
            ' When GetRows throws, the result is marked empty and the recordset is closed before
            ' the disconnect.
            Device_Cnt = -1
            lobjDevice.Close()
            GoTo err_rtn
        End Try

        'GetRowsは正しく取得すれば0から始まるarrayを返す
        K = 0

        ' Index of the last row fetched, which is the number of rows minus one.
        Dim RecCount11 As Integer = UBound(設定Array, 2)
        ' The second dimension of 設定Array is the row, so this visits every fetched row once.
        For K = 0 To UBound(設定Array, 2)
            Try
                ReDim Preserve Back_DevArrange(K)

                With Back_DevArrange(K)
                    ReDim .M01_yobi(Yobi_su)
                    ' Each index here is the position of that name in 設定Field; for example,
                    ' position 5 is devicetype. That is why the order differs from the by-name
                    ' reads in DeviceSelect.
                    .M01_delflg = Type_Null(設定Array(0, K))
                    .M01_serialno = Type_Null(設定Array(1, K))
                    .M01_ArrangeCode = Type_Null(設定Array(2, K))
                    .M01_DepartCode = Type_Null(設定Array(3, K))
                    .M01_RoomCode = Type_Null(設定Array(4, K))
                    .M01_DeviceType = Type_Null(設定Array(5, K))
                    .M01_DeviceSubtype = Type_Null(設定Array(6, K))
                    .M01_DeviceChange = Type_Null(設定Array(7, K))
                    .M01_DeviceCode = Type_Null(設定Array(8, K))
                    .M01_DeviceName = Type_Null(設定Array(9, K))
                    .M01_IconTop = Type_Null_Su(設定Array(10, K))
                    .M01_IconTopHig = Type_Null_Su(設定Array(11, K))
                    .M01_IconLeft = Type_Null_Su(設定Array(12, K))
                    .M01_IconLeftWid = Type_Null_Su(設定Array(13, K))
                    .M01_Assetno = Type_Null(設定Array(14, K))
                    .M01_MacAddress = Type_Null(設定Array(15, K))
                    .M01_mountingdate = Type_Null(設定Array(16, K))
                    .M01_remarks = Type_Null(設定Array(17, K))
                    .M01_supplement = Type_Null(設定Array(18, K))
                    .M01_other = Type_Null(設定Array(19, K))
                    For H = 0 To Yobi_su
                        ' yobiH sits at position H+20, so yobi0 is column 20 and yobi99 is column
                        ' 119.
                        .M01_yobi(H) = Type_Null(設定Array(H + 20, K))
                    Next H
                    ' The audit columns follow at 120..125 and the split icon positions at
                    ' 126..127, the last slot of 設定Field.
                    .M01_adddate = Type_Null(設定Array(120, K))
                    .M01_addid = Type_Null(設定Array(121, K))
                    .M01_addterminal = Type_Null(設定Array(122, K))
                    .M01_updatedate = Type_Null(設定Array(123, K))
                    .M01_updateid = Type_Null(設定Array(124, K))
                    .M01_updateterminal = Type_Null(設定Array(125, K))
                    .M01_SplitIconLeft = Type_Null_Su(設定Array(126, K))
                    .M01_SplitIconTop = Type_Null_Su(設定Array(127, K))

                    DeviceGetRows = "OK"

                End With

            Catch ex As Exception
                Device_Cnt = -1
                lobjDevice.Close()
                GoTo err_rtn
            End Try

        Next K

        ' A completed For leaves K one past the last row: for three rows the upper bound is 2 and
        ' K ends at 3, so Device_Cnt becomes 2.
        Device_Cnt = K - 1

        lobjDevice.Close()

' Shared exit for success and every failure, so the connection is always released from here.
err_rtn:

        objDB.DB_Disconnect(cnn)
        objDB = Nothing
    End Function
    ''' <summary>
    ''' Fills 設定Field with 128 lowercase column names at fixed positions. DeviceGetRows reads
    ''' 設定Array by these positions and DataTable_Create makes one column per entry, so moving a name
    ''' changes both.
    ''' </summary>
    Public Sub DeviceFieldSet()
        Dim H As Integer

        Erase 設定Field
        ' Upper index of 設定Field. It has to equal 20 + Yobi_su + 8 (the six audit columns and two
        ' split positions), which gives 127 while Yobi_su is 99.
        Const 項目Count As Integer = 127
        ReDim 設定Field(項目Count)
        設定Field(0) = "delflg"
        設定Field(1) = "serialno"
        設定Field(2) = "arrangecode"
        設定Field(3) = "departcode"
        設定Field(4) = "roomcode"
        '20210527追加
        設定Field(5) = "devicetype"
        設定Field(6) = "devicesubtype"
        設定Field(7) = "devicechange"
        設定Field(8) = "devicecode"
        設定Field(9) = "devicename"
        設定Field(10) = "icontop"
        設定Field(11) = "icontophig"
        設定Field(12) = "iconleft"
        設定Field(13) = "iconleftwid"
        設定Field(14) = "assetno"
        設定Field(15) = "macaddress"
        設定Field(16) = "mountingdate"
        設定Field(17) = "remarks"
        設定Field(18) = "supplement"
        設定Field(19) = "other"
        ' Places yobi0..yobi99 at positions 20..119; a different Yobi_su would shift the range
        ' against the fixed indices 120..127 that follow.
        For H = 0 To Yobi_su
            設定Field(H + 20) = "yobi" & Trim(H)
        Next H
        設定Field(120) = "adddate"
        設定Field(121) = "addid"
        設定Field(122) = "addterminal"
        設定Field(123) = "updatedate"
        設定Field(124) = "updateid"
        設定Field(125) = "updateterminal"
        設定Field(126) = "spliticonleft"
        設定Field(127) = "spliticontop"

    End Sub
    ''' <summary>
    ''' Reads the distinct first eleven characters of yobi5 into Back_DevArrange, one value per
    ''' element in M01_yobi(5), and leaves the other fields of each element unset. It returns "OK"
    ''' if any value was read, and sets Device_Cnt the same way as DeviceSelect.
    ''' </summary>
    Public Function IpAddressGroup(ByVal R_Mode As Short, ByVal KeyD_DevArrange As Type_DevArrange) As String
        Dim objDB As New ClassDB
        Dim Sw As Short
        Dim I As Short
        Dim lngMsgBoxret As Integer

        objDB.DB_Connect(cnn, HiKg, HiKan)
        IpAddressGroup = "NG"
        Sw = 0
        Erase Back_DevArrange
        lstrSQL = "select"
        ' mid(yobi5,1,11) keeps characters 1..11, and DISTINCT collapses rows that share those
        ' characters into one value.
        lstrSQL = lstrSQL & "        DISTINCT mid(yobi5,1,11) as y5  "
        lstrSQL = lstrSQL & " from   M01_DevArrange "
        Select Case R_Mode
            Case 10                                     '****** 全件表示用*****
                lstrSQL = lstrSQL & " Where delflg = '0'"
                lstrSQL = lstrSQL & " Order by  mid(yobi5,1,11) "
            ' Any mode other than 10 adds no WHERE and no ORDER BY, so deleted rows are included
            ' and the order is not defined.
            Case Else

        End Select

        lobjDevice.Open(lstrSQL, cnn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
        I = 0
        Do While lobjDevice.EOF = False
            ReDim Preserve Back_DevArrange(I)
            With Back_DevArrange(I)
                ReDim .M01_yobi(Yobi_su)
                ' The value lands in slot 5 of the freshly allocated yobi array; every other field
                ' of the element keeps its default.
                .M01_yobi(5) = Type_Null(lobjDevice.Fields("y5").Value)
                IpAddressGroup = "OK"
            End With
            I = I + 1
            lobjDevice.MoveNext()
        Loop
        Device_Cnt = I - 1
        lobjDevice.Close()
        objDB.DB_Disconnect(cnn)
        objDB = Nothing
    End Function
    ''' <summary>
    ''' Inserts one row, with the column list and the value list written in the same order. Numeric
    ''' fields are concatenated without quotes and text fields are quoted through SqlText.
    ''' Data_DevArrange.M01_yobi must hold at least Yobi_su+1 entries, for example from
    ''' DevArrangeClear, or the loop below fails.
    ''' </summary>
    Public Sub DeviceInsert(ByVal Data_DevArrange As Type_DevArrange)
        Dim objDB As New ClassDB
        Dim H As Integer


        objDB.DB_Connect(cnn, HiKg, HiKan)

        lstrSQL = ""
        lstrSQL = lstrSQL & "Insert into M01_DevArrange "
        lstrSQL = lstrSQL & " (delFLG "
        lstrSQL = lstrSQL & " ,serialno "
        lstrSQL = lstrSQL & " ,ArrangeCode "
        lstrSQL = lstrSQL & " ,departcode  "
        lstrSQL = lstrSQL & " ,Roomcode"
        lstrSQL = lstrSQL & " ,devicechange"
        lstrSQL = lstrSQL & " ,devicecode"
        lstrSQL = lstrSQL & " ,devicename"
        lstrSQL = lstrSQL & " ,devicetype"
        lstrSQL = lstrSQL & " ,devicesubtype"
        lstrSQL = lstrSQL & " ,IconTop"
        lstrSQL = lstrSQL & " ,IconTophig"
        lstrSQL = lstrSQL & " ,IconLeft"
        lstrSQL = lstrSQL & " ,IconLeftwid"
        lstrSQL = lstrSQL & " ,SplitIconLeft"
        lstrSQL = lstrSQL & " ,SplitIconTop"
        lstrSQL = lstrSQL & " ,assetno"
        lstrSQL = lstrSQL & " ,macaddress"
        lstrSQL = lstrSQL & " ,mountingdate"
        lstrSQL = lstrSQL & " ,remarks"
        lstrSQL = lstrSQL & " ,other"
        For H = 0 To Yobi_su
            lstrSQL = lstrSQL & " ,yobi" & Trim(H)
        Next H
        lstrSQL = lstrSQL & " ,adddate"
        lstrSQL = lstrSQL & " ,addid"
        lstrSQL = lstrSQL & " ,addterminal"
        lstrSQL = lstrSQL & " ,updatedate"
        lstrSQL = lstrSQL & " ,updateid"
        lstrSQL = lstrSQL & " ,updateterminal"
        ' From here the values must match the column list one for one; for example, SplitIconLeft
        ' comes before SplitIconTop in both lists.
        lstrSQL = lstrSQL & ") values ("
        lstrSQL = lstrSQL & " '" & SqlText(Data_DevArrange.M01_delflg) & "'"
        ' Decimal values are turned into text by concatenation, so the numeric columns are written
        ' without quotes.
        lstrSQL = lstrSQL & "," & Data_DevArrange.M01_serialno
        lstrSQL = lstrSQL & ",'" & SqlText(Data_DevArrange.M01_ArrangeCode) & "'"
        lstrSQL = lstrSQL & ",'" & SqlText(Data_DevArrange.M01_DepartCode) & "'"
        lstrSQL = lstrSQL & ",'" & SqlText(Data_DevArrange.M01_RoomCode) & "'"
        lstrSQL = lstrSQL & ",'" & SqlText(Data_DevArrange.M01_DeviceChange) & "'"
        lstrSQL = lstrSQL & ",'" & SqlText(Data_DevArrange.M01_DeviceCode) & "'"
        lstrSQL = lstrSQL & ",'" & SqlText(Data_DevArrange.M01_DeviceName) & "'"
        lstrSQL = lstrSQL & ",'" & SqlText(Data_DevArrange.M01_DeviceType) & "'"
        lstrSQL = lstrSQL & ",'" & SqlText(Data_DevArrange.M01_DeviceSubtype) & "'"
        lstrSQL = lstrSQL & "," & Data_DevArrange.M01_IconTop
        lstrSQL = lstrSQL & "," & Data_DevArrange.M01_IconTopHig
        lstrSQL = lstrSQL & "," & Data_DevArrange.M01_IconLeft
        lstrSQL = lstrSQL & "," & Data_DevArrange.M01_IconLeftWid
        lstrSQL = lstrSQL & "," & Data_DevArrange.M01_SplitIconLeft
        lstrSQL = lstrSQL & "," & Data_DevArrange.M01_SplitIconTop
        lstrSQL = lstrSQL & ",'" & SqlText(Data_DevArrange.M01_Assetno) & "'"
        lstrSQL = lstrSQL & ",'" & SqlText(Data_DevArrange.M01_MacAddress) & "'"
        lstrSQL = lstrSQL & ",'" & SqlText(Data_DevArrange.M01_mountingdate) & "'"
        lstrSQL = lstrSQL & ",'" & SqlText(Data_DevArrange.M01_remarks) & "'"
        lstrSQL = lstrSQL & ",'" & SqlText(Data_DevArrange.M01_other) & "'"
        ' One quoted value per yobi column, in the same order as the yobi0..yobi99 names above.
        For H = 0 To Yobi_su
            lstrSQL = lstrSQL & ",'" & SqlText(Data_DevArrange.M01_yobi(H)) & "'"
        Next H
        lstrSQL = lstrSQL & ",'" & SqlText(Data_DevArrange.M01_adddate) & "'"
        lstrSQL = lstrSQL & ",'" & SqlText(Data_DevArrange.M01_addid) & "'"
        lstrSQL = lstrSQL & ",'" & SqlText(Data_DevArrange.M01_addterminal) & "'"
        lstrSQL = lstrSQL & ",'" & SqlText(Data_DevArrange.M01_updatedate) & "'"
        lstrSQL = lstrSQL & ",'" & SqlText(Data_DevArrange.M01_updateid) & "'"
        lstrSQL = lstrSQL & ",'" & SqlText(Data_DevArrange.M01_updateterminal) & "'"
        lstrSQL = lstrSQL & " )"

        ' The INSERT returns no rows, so Open only runs the statement; Finally releases the
        ' connection even when the insert throws, and the exception still reaches the caller.
        Try
            lobjDevice.Open(lstrSQL, cnn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
        Finally
            objDB.DB_Disconnect(cnn)
        End Try
        ReDim Data_DevArrange.M01_yobi(Yobi_su)
        objDB = Nothing

    End Sub
    ''' <summary>
    ''' First half of an update by ArrangeCode: it opens the caller's recordset on the live row
    ''' whose ArrangeCode equals the trimmed Wk_配置Cd. On "OK" the recordset sits on that row and cnn
    ''' stays open, ready for DeviceUpdate, which disconnects. On "NG" the connection is closed
    ''' here, but the recordset is left open.
    ''' </summary>
    Public Function DeviceUpdate_Open(ByRef Wk_配置Cd As String, ByRef lobjDevice As ADODB.Recordset) As String

        DeviceUpdate_Open = ""

        Dim objDB As New ClassDB
        objDB.DB_Connect(cnn, HiKg, HiKan)

        ' Only live rows can be updated; a row whose delflg is not '0' gives "NG".
        lstrSQL = "select * from M01_DevArrange"
        lstrSQL = lstrSQL & " Where delflg = '0'"
        lstrSQL = lstrSQL & " AND   ArrangeCode = '" & SqlText(Trim(Wk_配置Cd)) & "'"

        ' The optimistic lock lets DeviceUpdate change fields and call Update on this recordset.
        Try
            lobjDevice.Open(lstrSQL, cnn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
        Catch
            ' Releases the connection on failure, then rethrows so the caller still sees the
            ' error.
            objDB.DB_Disconnect(cnn)
            Throw
        End Try

        ' EOF straight after Open means no matching row, so the held connection is released at
        ' once.
        If lobjDevice.EOF = True Then
            DeviceUpdate_Open = "NG"
            objDB.DB_Disconnect(cnn)
        Else
            ' The connection deliberately stays open here, because DeviceUpdate writes through
            ' this recordset and closes cnn afterwards.
            DeviceUpdate_Open = "OK"
        End If

        objDB = Nothing
    End Function
    ''' <summary>
    ''' Finds a live row by asset number, by yobi5, or by either. It leaves the recordset on the
    ''' first match and copies that match into Back_DevArrange(0). On "OK" cnn stays open for
    ''' DeviceUpdate; on "NG" it is closed. Device_Cnt is not changed here.
    ''' </summary>
    Public Function DeviceUpdate_Import_Open(ByVal Wk_Cd1 As String, ByVal Wk_Cd2 As String, ByVal lobjDevice As ADODB.Recordset) As String

        DeviceUpdate_Import_Open = ""

        Dim objDB As New ClassDB
        Dim H As Integer
        objDB.DB_Connect(cnn, HiKg, HiKan)

        lstrSQL = "select * from M01_DevArrange"
        lstrSQL = lstrSQL & " Where delflg = '0'"
        ' With both keys, the test is assetno = Cd1 OR yobi5 = Cd2, in parentheses so that the OR
        ' does not escape the delflg test; for example, Cd1 "A1" and Cd2 "" give AND (assetno =
        ' 'A1').
        If Trim(Wk_Cd1) <> "" Then
            lstrSQL = lstrSQL & " AND  (assetno        = '" & SqlText(Trim(Wk_Cd1)) & "'"
            If Trim(Wk_Cd2) <> "" Then
                lstrSQL = lstrSQL & " OR    yobi5     = '" & SqlText(Trim(Wk_Cd2)) & "'"
            End If
            lstrSQL = lstrSQL & ")"
        ElseIf Trim(Wk_Cd2) <> "" Then
            ' Only a yobi5 key is given, so only yobi5 is compared.
            lstrSQL = lstrSQL & " AND   yobi5     = '" & SqlText(Trim(Wk_Cd2)) & "'"
        Else
            ' With both keys blank, only a row whose assetno and yobi5 are both empty strings
            ' matches.
            lstrSQL = lstrSQL & " AND   assetno    = '" & SqlText(Trim(Wk_Cd1)) & "'"
            lstrSQL = lstrSQL & " AND   yobi5     = '" & SqlText(Trim(Wk_Cd2)) & "'"
        End If

        ' The recordset is opened on the caller's object passed in, not on the class field
        ' lobjDevice.
        lobjDevice.Open(lstrSQL, cnn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)

        If lobjDevice.EOF = True Then
            DeviceUpdate_Import_Open = "NG"
            objDB.DB_Disconnect(cnn)
        Else
            ' ReDim Preserve to a single element keeps any existing first element and drops the
            ' rest, then overwrites it with the matched row.
            ReDim Preserve Back_DevArrange(0)
            With Back_DevArrange(0)
                ReDim .M01_yobi(Yobi_su)
                .M01_delflg = Type_Null(lobjDevice.Fields("delflg").Value)
                .M01_serialno = Type_Null_Su(lobjDevice.Fields("serialno").Value)
                .M01_ArrangeCode = Type_Null(lobjDevice.Fields("ArrangeCode").Value)
                .M01_DepartCode = Type_Null(lobjDevice.Fields("departcode").Value)
                .M01_RoomCode = Type_Null(lobjDevice.Fields("roomcode").Value)
                .M01_DeviceChange = Type_Null(lobjDevice.Fields("devicechange").Value)
                .M01_DeviceCode = Type_Null(lobjDevice.Fields("devicecode").Value)
                .M01_DeviceName = Type_Null(lobjDevice.Fields("devicename").Value)
                .M01_DeviceType = Type_Null(lobjDevice.Fields("devicetype").Value)
                .M01_DeviceSubtype = Type_Null(lobjDevice.Fields("devicesubtype").Value)
                .M01_IconTop = Type_Null_Su(lobjDevice.Fields("IconTop").Value)
                .M01_IconTopHig = Type_Null_Su(lobjDevice.Fields("IconTophig").Value)
                .M01_IconLeft = Type_Null_Su(lobjDevice.Fields("IconLeft").Value)
                .M01_IconLeftWid = Type_Null_Su(lobjDevice.Fields("IconLeftwid").Value)
                .M01_SplitIconLeft = Type_Null_Su(lobjDevice.Fields("SplitIconLeft").Value)
                .M01_SplitIconTop = Type_Null_Su(lobjDevice.Fields("SplitIconTop").Value)
                .M01_Assetno = Type_Null(lobjDevice.Fields("assetno").Value)
                .M01_MacAddress = Type_Null(lobjDevice.Fields("macaddress").Value)
                .M01_mountingdate = Type_Null(lobjDevice.Fields("mountingdate").Value)
                .M01_remarks = Type_Null(lobjDevice.Fields("remarks").Value)
                .M01_other = Type_Null(lobjDevice.Fields("other").Value)
                For H = 0 To Yobi_su
                    Dim strField As String
                    strField = "yobi" & Trim(H)

                    .M01_yobi(H) = Type_Null(lobjDevice.Fields(strField).Value)
                Next H
                .M01_adddate = Type_Null(lobjDevice.Fields("adddate").Value)
                .M01_addid = Type_Null(lobjDevice.Fields("addid").Value)
                .M01_addterminal = Type_Null(lobjDevice.Fields("addterminal").Value)
                .M01_updatedate = Type_Null(lobjDevice.Fields("updatedate").Value)
                .M01_updateid = Type_Null(lobjDevice.Fields("updateid").Value)
                .M01_updateterminal = Type_Null(lobjDevice.Fields("updateterminal").Value)
                DeviceUpdate_Import_Open = "OK"
            End With
        End If

        objDB = Nothing
    End Function
    ''' <summary>
    ''' Second half of an update: it copies every field of Data_DevArrange into the current record
    ''' of a recordset opened by DeviceUpdate_Open or DeviceUpdate_Import_Open. It then calls Update
    ''' and releases cnn, which those methods left open. It does not close the recordset itself.
    ''' Data_DevArrange.M01_yobi must hold Yobi_su+1 entries.
    ''' </summary>
    Public Sub DeviceUpdate(ByVal Data_DevArrange As Type_DevArrange, ByRef lobjDevice As ADODB.Recordset)
        Dim objDB As New ClassDB
        Dim H As Integer

        ' Every listed column is overwritten, so a caller that means to change one value should
        ' start from the row read back, not from a cleared record.
        lobjDevice.Fields("delflg").Value = Data_DevArrange.M01_delflg
        lobjDevice.Fields("serialno").Value = Data_DevArrange.M01_serialno
        lobjDevice.Fields("ArrangeCode").Value = Data_DevArrange.M01_ArrangeCode
        lobjDevice.Fields("departcode").Value = Data_DevArrange.M01_DepartCode
        lobjDevice.Fields("deviceChange").Value = Data_DevArrange.M01_DeviceChange
        lobjDevice.Fields("devicecode").Value = Data_DevArrange.M01_DeviceCode
        lobjDevice.Fields("devicename").Value = Data_DevArrange.M01_DeviceName
        lobjDevice.Fields("Roomcode").Value = Data_DevArrange.M01_RoomCode
        lobjDevice.Fields("devicetype").Value = Data_DevArrange.M01_DeviceType
        lobjDevice.Fields("devicesubtype").Value = Data_DevArrange.M01_DeviceSubtype
        lobjDevice.Fields("IconTop").Value = Data_DevArrange.M01_IconTop
        lobjDevice.Fields("IconTophig").Value = Data_DevArrange.M01_IconTopHig
        lobjDevice.Fields("IconLeft").Value = Data_DevArrange.M01_IconLeft
        lobjDevice.Fields("IconLeftwid").Value = Data_DevArrange.M01_IconLeftWid
        lobjDevice.Fields("SplitIconLeft").Value = Data_DevArrange.M01_SplitIconLeft
        lobjDevice.Fields("SplitIconTop").Value = Data_DevArrange.M01_SplitIconTop
        lobjDevice.Fields("assetno").Value = Data_DevArrange.M01_Assetno
        lobjDevice.Fields("macaddress").Value = Data_DevArrange.M01_MacAddress
        lobjDevice.Fields("mountingdate").Value = Data_DevArrange.M01_mountingdate
        lobjDevice.Fields("remarks").Value = Data_DevArrange.M01_remarks
        lobjDevice.Fields("other").Value = Data_DevArrange.M01_other
        For H = 0 To Yobi_su
            ' Column names are built as in the readers, so yobiH receives M01_yobi(H).
            lobjDevice.Fields("yobi" & Trim(H)).Value = Data_DevArrange.M01_yobi(H)
        Next H
        lobjDevice.Fields("adddate").Value = Data_DevArrange.M01_adddate
        lobjDevice.Fields("addid").Value = Data_DevArrange.M01_addid
        lobjDevice.Fields("addterminal").Value = Data_DevArrange.M01_addterminal
        lobjDevice.Fields("updatedate").Value = Data_DevArrange.M01_updatedate
        lobjDevice.Fields("updateid").Value = Data_DevArrange.M01_updateid
        lobjDevice.Fields("updateterminal").Value = Data_DevArrange.M01_updateterminal
        ' Finally disconnects even when Update throws, so one call to this method always ends the
        ' connection session begun by the Open method.
        Try
            lobjDevice.Update()
        Finally
            objDB.DB_Disconnect(cnn)
        End Try
        objDB = Nothing
    End Sub

    ''' <summary>
    ''' Sets delflg on every row with the trimmed ArrangeCode, whatever their current flag, which is
    ''' how rows are hidden from or returned to the delflg = '0' queries. It returns "NG" only when
    ''' Execute throws.
    ''' </summary>
    Public Function DeviceDelflgUpdate(ByVal ArrangeCode As String, ByVal Delflg As String) As String
        Dim objDB As New ClassDB
        DeviceDelflgUpdate = "OK"
        objDB.DB_Connect(cnn, HiKg, HiKan)
        ' A blank ArrangeCode or an empty Delflg skips the UPDATE, yet the result stays "OK" and
        ' the connection is still opened and closed.
        If Trim(ArrangeCode) <> "" And Delflg <> "" Then
            lstrSQL = "UPDATE M01_DevArrange SET "
            lstrSQL = lstrSQL & "Delflg  = '" & SqlText(Trim(Delflg)) & "'"
            lstrSQL = lstrSQL & " Where ArrangeCode = '" & SqlText(Trim(ArrangeCode)) & "'"
            Try
                cnn.Execute(lstrSQL)
            Catch ex As Exception
                DeviceDelflgUpdate = "NG"
            End Try

        End If
        objDB.DB_Disconnect(cnn)
        objDB = Nothing
    End Function

    ''' <summary>
    ''' Physically deletes the live rows of one department; rows already flagged with another delflg
    ''' stay in the table. An empty code deletes the live rows whose departcode is an empty string.
    ''' It returns "NG" only when Execute throws.
    ''' </summary>
    Public Function DepartDeviceDelete(ByVal w_DepartCode As String) As String
        Dim objDB As New ClassDB
        DepartDeviceDelete = "OK"
        objDB.DB_Connect(cnn, HiKg, HiKan)
        ' Uses DELETE and does not set delflg, so the removed rows cannot be brought back by
        ' DeviceDelflgUpdate.
        lstrSQL = "DELETE FROM M01_DevArrange "
        lstrSQL = lstrSQL & " Where delflg = '0'"
        lstrSQL = lstrSQL & " And   departcode = '" & SqlText(w_DepartCode) & "'"
        Try
            cnn.Execute(lstrSQL)
        Catch ex As Exception
            DepartDeviceDelete = "NG"
        End Try
        objDB.DB_Disconnect(cnn)
        objDB = Nothing
    End Function

    ''' <summary>
    ''' Physically deletes every row with the trimmed ArrangeCode, live or flagged. It returns "OK"
    ''' even when no row matched, because a DELETE that touches nothing does not throw.
    ''' </summary>
    Public Function DeviceDelete(ByVal ArrangeCode As String) As String

        Dim lngMsgBoxret As Integer
        Dim objDB As New ClassDB
        Dim LclDeleteFlag As String

        DeviceDelete = "NG"
        objDB.DB_Connect(cnn, HiKg, HiKan)
        lstrSQL = "Delete from M01_DevArrange"
        lstrSQL = lstrSQL & " Where ArrangeCode = '" & SqlText(Trim(ArrangeCode)) & "'"
        Try
            ' "OK" is set only after Execute returns; a failure shows a message box and keeps
            ' "NG".
            cnn.Execute(lstrSQL)
            DeviceDelete = "OK"
        Catch ex As Exception
            MsgBox("配置コードの削除に失敗しました。", , "処理中止")
            DeviceDelete = "NG"
        End Try
        objDB.DB_Disconnect(cnn)
        objDB = Nothing
    End Function
    ''' <summary>
    ''' Maps a database null to a single space, not an empty string, so text fields never hold
    ''' Nothing after a read; a space survives the later Trim calls only as "". Any other value
    ''' passes through unchanged as Object.
    ''' </summary>
    Private Function Type_Null(ByVal item) As Object
        If IsDBNull(item) = True Then
            Type_Null = " "
        Else
            Type_Null = item
        End If
    End Function
    ''' <summary>
    ''' Maps a database null to 0 for the Decimal fields; other values pass through unchanged.
    ''' </summary>
    Private Function Type_Null_Su(ByVal item) As Object
        If IsDBNull(item) = True Then
            Type_Null_Su = 0
        Else
            Type_Null_Su = item
        End If
    End Function
    ''' <summary>
    ''' Fills wDevArrange and sets Device_Cnt from one of two sources. With oDevice_Cnt left at -1,
    ''' it queries the key's department prefix range through DeviceSelect mode 15. Otherwise it
    ''' copies oDevArrange(0..oDevice_Cnt) into Back_DevArrange. It returns "NG" only when that
    ''' query finds no rows. Either way it overwrites Back_DevArrange, Device_Cnt and
    ''' KeyD_DevArrange.M01_DepartCode.
    ''' </summary>
    Public Function DevArrange_Mach(ByVal DepartCode As String, ByVal SplitNo() As String, ByRef wDevice_Cnt As Short, ByRef wDevArrange() As Type_DevArrange _
                                     , Optional ByVal oDevice_Cnt As Short = -1, Optional ByVal oDevArrange() As Type_DevArrange = Nothing) As String
        Dim I As Integer
        Dim J As Integer
        Dim wDev_Type As String
        Dim wDev_Subtype As String
        Dim wDev_Change As String
        Dim TypeDeveloper() As Type_DevArrange
        Dim SubTypeDeveloper() As Type_DevArrange
        Dim Compare As Short

        J = 0
        ' -1 is the default and means that no array was supplied, so the rows come from the
        ' database.
        If oDevice_Cnt = -1 Then
            wDevice_Cnt = -1
            ' DeviceSelect mode 15 keeps only the first two characters of this code, so "1203"
            ' fetches every department from "1200" to "1299".
            KeyD_DevArrange.M01_DepartCode = DepartCode
            If DeviceSelect(15, KeyD_DevArrange) = "OK" Then
                wDevice_Cnt = Device_Cnt
                ReDim wDevArrange(Device_Cnt)
                ReDim TypeDeveloper(Device_Cnt)
                ReDim SubTypeDeveloper(Device_Cnt)
            Else
                DevArrange_Mach = "NG"
                Exit Function
            End If
        Else
            ' With a supplied array, wDevice_Cnt is left as the caller passed it, while Device_Cnt
            ' takes oDevice_Cnt; oDevArrange must have at least oDevice_Cnt+1 elements.
            Device_Cnt = oDevice_Cnt
            ReDim Back_DevArrange(Device_Cnt)
            ReDim wDevArrange(Device_Cnt)
            ReDim TypeDeveloper(Device_Cnt)
            ReDim SubTypeDeveloper(Device_Cnt)
            For I = 0 To Device_Cnt
                Back_DevArrange(I) = oDevArrange(I)
            Next I
        End If
        ' Copies each buffered row to the caller's array. The structures are copied by value, but
        ' each copy still shares its M01_yobi array with Back_DevArrange.
        For I = 0 To Device_Cnt
            wDevArrange(I) = Back_DevArrange(I)
            TypeDeveloper(J) = Back_DevArrange(I)
            J = J + 1
        Next I
        DevArrange_Mach = "OK"
    End Function
    ''' <summary>
    ''' Linear search of Back_DevArrange 0..Device_Cnt, comparing asset numbers with both sides
    ''' trimmed. It returns the stored, untrimmed asset number of the first match, or "" when none
    ''' matches.
    ''' </summary>
    Private Function Existence(ByVal Assetno As String) As String
        Dim I As Integer

        Existence = ""
        For I = 0 To Device_Cnt
            ' Trimming on both sides makes "A1 " match "A1", and makes a null asset number read as
            ' " " equal to an empty search value.
            If Trim(Back_DevArrange(I).M01_Assetno) = Trim(Assetno) Then
                Existence = Back_DevArrange(I).M01_Assetno
                Exit For
            End If
        Next I

    End Function
    ''' <summary>
    ''' Copies into rDevArrange the records of pDevArrange(0..pDevice_Cnt) that pass the department
    ''' and device-type tests, keeping their order. With Conjunction below 1, either test is enough;
    ''' otherwise both must pass. rDevice_Cnt returns the last index filled, -1 when nothing
    ''' matched, and the result is always "OK".
    ''' </summary>
    Public Function ExtractData(ByVal DepartCnt As Short, ByVal DepartCode() As String, ByVal DevicetypeCnt As Short, ByVal Devicetype() As String, ByVal DevicesubtypeCnt As Short, ByVal devicesubtype() As String _
                         , ByVal Conjunction As Short, ByVal pDevice_Cnt As Short, ByVal pDevArrange() As Type_DevArrange, ByRef rDevice_Cnt As Short, ByRef rDevArrange() As Type_DevArrange) As String
        Dim I As Integer
        Dim K As Integer
        Dim wSw As Integer

        K = 0
        ' Sized for the worst case, where every record matches; slots past rDevice_Cnt keep
        ' default, empty structures.
        ReDim rDevArrange(pDevice_Cnt)
        rDevice_Cnt = 0
        ExtractData = "NG"
        ' For example, with Conjunction 0 a record in a listed department but of an unlisted type
        ' is kept; with Conjunction 1 it is dropped.
        If Conjunction < 1 Then
            For I = 0 To pDevice_Cnt
                wSw = 0
                If Depart_Mach(pDevArrange(I).M01_DepartCode, DepartCnt, DepartCode) = "OK" Then
                    wSw = 1
                End If
                ' The type test runs only when the department test failed, since one success is
                ' already enough here.
                If wSw = 0 Then
                    If Devicetype_Mach(pDevArrange(I).M01_DeviceType, pDevArrange(I).M01_DeviceSubtype, DevicetypeCnt, Devicetype, DevicesubtypeCnt, devicesubtype) = "OK" Then
                        wSw = 1
                    End If
                End If
                If wSw = 1 Then
                    rDevArrange(rDevice_Cnt) = pDevArrange(I)
                    rDevice_Cnt = rDevice_Cnt + 1
                End If
            Next I
            ' Turns the count into an upper index; for example, 2 matches out of 5 records give
            ' rDevice_Cnt 1.
            rDevice_Cnt = rDevice_Cnt - 1
        Else
            ' Both tests must pass; the type test runs only for records whose department already
            ' matched.
            For I = 0 To pDevice_Cnt
                If Depart_Mach(pDevArrange(I).M01_DepartCode, DepartCnt, DepartCode) = "OK" Then
                    If Devicetype_Mach(pDevArrange(I).M01_DeviceType, pDevArrange(I).M01_DeviceSubtype, DevicetypeCnt, Devicetype, DevicesubtypeCnt, devicesubtype) = "OK" Then
                        rDevArrange(rDevice_Cnt) = pDevArrange(I)
                        rDevice_Cnt = rDevice_Cnt + 1
                    End If
                End If
            Next I
            rDevice_Cnt = rDevice_Cnt - 1
        End If
        ExtractData = "OK"

    End Function
    ''' <summary>
    ''' Returns "OK" if the trimmed wDepart equals any trimmed DepartCode(0..DepartCnt), otherwise
    ''' "NO". A DepartCnt of -1 stands for an empty list, so nothing matches.
    ''' </summary>
    Private Function Depart_Mach(ByVal wDepart As String, ByVal DepartCnt As Short, ByVal DepartCode() As String) As String
        Dim I As Integer

        Depart_Mach = "NO"
        ' DepartCnt is an upper index, so the array must hold DepartCnt+1 entries.
        If DepartCnt > -1 Then
            For I = 0 To DepartCnt
                If Trim(DepartCode(I)) = Trim(wDepart) Then
                    Depart_Mach = "OK"
                    Exit For
                End If
            Next I
        End If

    End Function
    ''' <summary>
    ''' Tests the record's type against Devicetype(0..DevicetypeCnt); then, if the record has a
    ''' non-blank subtype, replaces that result with the subtype test against
    ''' devicesubtype(0..DevicesubtypeCnt). It returns "OK" or "NO". A count of -1 means an empty
    ''' list.
    ''' </summary>
    Private Function Devicetype_Mach(ByVal wDevicetype As String, ByVal wDevicesubtype As String, ByVal DevicetypeCnt As Short, ByVal Devicetype() As String _
                                     , ByVal DevicesubtypeCnt As Short, ByVal devicesubtype() As String) As String
        Dim I As Integer

        Devicetype_Mach = "NO"
        If DevicetypeCnt > -1 Then
            For I = 0 To DevicetypeCnt
                If Trim(Devicetype(I)) = Trim(wDevicetype) Then
                    Devicetype_Mach = "OK"
                    Exit For
                End If
            Next I
        End If
        ' A non-blank subtype decides alone: type "A" in the list with subtype "x" not in it gives
        ' "NO", while the same type with a blank subtype gives "OK". A null subtype read as " "
        ' counts as blank after Trim.
        If Trim(wDevicesubtype) <> "" Then
            Devicetype_Mach = "NO"
            If DevicesubtypeCnt > -1 Then
                For I = 0 To DevicesubtypeCnt
                    If Trim(devicesubtype(I)) = Trim(wDevicesubtype) Then
                        Devicetype_Mach = "OK"
                        Exit For
                    End If
                Next I
            End If
        End If

    End Function
    ''' <summary>
    ''' Returns the records of pDevArrange(0..pDevice_Cnt) in rDevArrange, reordered by pDispType: 0
    ''' and any unlisted value sort by department, room and device code; 1 sorts by asset number; 2
    ''' sorts by yobi5. It sorts a DataTable of the key values plus ArrangeCode through a DataView,
    ''' then maps each sorted row back to a record by ArrangeCode.
    ''' </summary>
    Public Sub Data_Sort(ByVal pDispType As Integer, ByVal pDevice_Cnt As Short, ByVal pDevArrange() As Type_DevArrange, ByRef rDevArrange() As Type_DevArrange)
        Dim Sort_Table As DataTable = New DataTable("SearchList")
        Dim K As Short
        Dim I As Integer
        K = 0

        ReDim rDevArrange(pDevice_Cnt)
        ' Columns added by name alone are of type String, so every sort here is text order; for
        ' example, "10" comes before "9".
        Select Case pDispType
            Case 0
                ' ArrangeCode is carried along as the fourth column, index 3, so that each sorted
                ' row can be matched back to its record.
                Sort_Table.Columns.Add("departcode")
                Sort_Table.Columns.Add("Roomcode")
                Sort_Table.Columns.Add("devicecode")
                Sort_Table.Columns.Add("ArrangeCode")

                For I = 0 To pDevice_Cnt
                    Sort_Table.Rows.Add(pDevArrange(I).M01_DepartCode, pDevArrange(I).M01_RoomCode, pDevArrange(I).M01_DeviceCode, pDevArrange(I).M01_ArrangeCode)
                Next I
                ' In the sort expression, columns without a direction are ascending, so the whole
                ' key is department, then room, then device code, all ascending.
                Dim DV As New DataView(Sort_Table)

                ' 全てのカラムで並び替え
                DV.Sort = "departcode,Roomcode,devicecode ASC"
                ' For each sorted row, scans the input for the first record with the same
                ' ArrangeCode. With duplicate codes, every such row maps to that first record, so
                ' the other records that share the code do not appear in the output.
                For I = 0 To DV.Count - 1
                    For J As Integer = 0 To pDevice_Cnt
                        ' The comparison is exact and untrimmed; this works because the table
                        ' holds the same strings taken from these records.
                        If DV(I)(3).ToString() = pDevArrange(J).M01_ArrangeCode Then
                            rDevArrange(K) = pDevArrange(J)
                            K = K + 1
                            Exit For
                        End If
                    Next J

                Next I
            ' Asset number alone is the key; ArrangeCode, at index 1 here, is only used to match
            ' rows back to records.
            Case 1
                Sort_Table.Columns.Add("assetno")
                Sort_Table.Columns.Add("ArrangeCode")

                For I = 0 To pDevice_Cnt
                    Sort_Table.Rows.Add(pDevArrange(I).M01_Assetno, pDevArrange(I).M01_ArrangeCode)
                Next I
                Dim DV As New DataView(Sort_Table)

                ' 全てのカラムで並び替え
                DV.Sort = "assetno ASC"
                For I = 0 To DV.Count - 1
                    For J As Integer = 0 To pDevice_Cnt
                        If DV(I)(1).ToString() = pDevArrange(J).M01_ArrangeCode Then
                            rDevArrange(K) = pDevArrange(J)
                            K = K + 1
                            Exit For
                        End If
                    Next J

                Next I
            ' Sorts by spare column 5, so every input record must have its M01_yobi array
            ' allocated.
            Case 2
                Sort_Table.Columns.Add("yobi5")
                Sort_Table.Columns.Add("ArrangeCode")

                For I = 0 To pDevice_Cnt
                    Sort_Table.Rows.Add(pDevArrange(I).M01_yobi(5), pDevArrange(I).M01_ArrangeCode)
                Next I
                Dim DV As New DataView(Sort_Table)

                ' 全てのカラムで並び替え
                DV.Sort = "yobi5 ASC"
                For I = 0 To DV.Count - 1
                    For J As Integer = 0 To pDevice_Cnt
                        If DV(I)(1).ToString() = pDevArrange(J).M01_ArrangeCode Then
                            rDevArrange(K) = pDevArrange(J)
                            K = K + 1
                            Exit For
                        End If
                    Next J

                Next I
            ' Any other display type falls back to the same ordering as type 0.
            Case Else
                Sort_Table.Columns.Add("departcode")
                Sort_Table.Columns.Add("Roomcode")
                Sort_Table.Columns.Add("devicecode")
                Sort_Table.Columns.Add("ArrangeCode")

                For I = 0 To pDevice_Cnt
                    Sort_Table.Rows.Add(pDevArrange(I).M01_DepartCode, pDevArrange(I).M01_RoomCode, pDevArrange(I).M01_DeviceCode, pDevArrange(I).M01_ArrangeCode)
                Next I
                Dim DV As New DataView(Sort_Table)

                ' 全てのカラムで並び替え
                DV.Sort = "departcode,Roomcode,devicecode ASC"
                For I = 0 To DV.Count - 1
                    For J As Integer = 0 To pDevice_Cnt
                        If DV(I)(3).ToString() = pDevArrange(J).M01_ArrangeCode Then
                            rDevArrange(K) = pDevArrange(J)
                            K = K + 1
                            Exit For
                        End If
                    Next J

                Next I

        End Select


    End Sub
    ''' <summary>
    ''' Returns the field named by pItemName as a trimmed string, matching the name without regard
    ''' to case. Numeric fields are converted to text without trimming. "supplement" and unknown
    ''' names give "". DataTable_Create uses this method to fill each column.
    ''' </summary>
    Public Function DataGridView_DataGet(ByVal pItemName As String, ByVal pDevArrange As Type_DevArrange) As String
        Dim wYobiNo As Integer
        DataGridView_DataGet = ""
        wYobiNo = 0
        ' Any name that contains "yobi" is treated as a spare column, and its number is read from
        ' the characters after the first four.
        If InStr(pItemName.ToLower, "yobi") > 0 Then
            ' Val reads leading digits and stops at the first non-digit: "Yobi12" gives 12 and
            ' "yobi5x" gives 5. The result must lie in 0..Yobi_su.
            wYobiNo = Val(pItemName.Substring(4))
            pItemName = "yobi"
        End If
        ' Lowercasing once here lets "ArrangeCode" and "arrangecode" reach the same case.
        Select Case pItemName.ToLower
            Case "delflg"
                DataGridView_DataGet = pDevArrange.M01_delflg
            Case "serialno"
                DataGridView_DataGet = pDevArrange.M01_serialno
            Case "arrangecode"
                DataGridView_DataGet = pDevArrange.M01_ArrangeCode.Trim
            Case "departcode"
                DataGridView_DataGet = pDevArrange.M01_DepartCode.Trim
            Case "roomcode"
                DataGridView_DataGet = pDevArrange.M01_RoomCode.Trim
            Case "devicename"
                DataGridView_DataGet = pDevArrange.M01_DeviceName.Trim
            Case "devicetype"
                DataGridView_DataGet = pDevArrange.M01_DeviceType.Trim
            Case "devicechange"
                DataGridView_DataGet = pDevArrange.M01_DeviceChange.Trim
            Case "devicesubtype"
                DataGridView_DataGet = pDevArrange.M01_DeviceSubtype.Trim
            Case "devicecode"
                DataGridView_DataGet = pDevArrange.M01_DeviceCode.Trim
            Case "icontop"
                DataGridView_DataGet = pDevArrange.M01_IconTop
            Case "icontophig"
                DataGridView_DataGet = pDevArrange.M01_IconTopHig
            Case "iconleft"
                DataGridView_DataGet = pDevArrange.M01_IconLeft
            Case "iconleftwid"
                DataGridView_DataGet = pDevArrange.M01_IconLeftWid
            Case "spliticonleft"
                DataGridView_DataGet = pDevArrange.M01_SplitIconLeft
            Case "spliticontop"
                DataGridView_DataGet = pDevArrange.M01_SplitIconTop
            Case "assetno"
                DataGridView_DataGet = pDevArrange.M01_Assetno.Trim
            Case "macaddress"
                DataGridView_DataGet = pDevArrange.M01_MacAddress.Trim
            Case "mountingdate"
                DataGridView_DataGet = pDevArrange.M01_mountingdate.Trim
            Case "remarks"
                DataGridView_DataGet = pDevArrange.M01_remarks.Trim
            ' No assignment follows, so supplement returns the initial empty string.
            Case "supplement"

            Case "other"
                DataGridView_DataGet = pDevArrange.M01_other.Trim
            Case "yobi"
                DataGridView_DataGet = pDevArrange.M01_yobi(wYobiNo).Trim
            Case "adddate"
                DataGridView_DataGet = pDevArrange.M01_adddate.Trim
            Case "addid"
                DataGridView_DataGet = pDevArrange.M01_addid.Trim
            Case "addterminal"
                DataGridView_DataGet = pDevArrange.M01_addterminal.Trim
            Case "updatedate"
                DataGridView_DataGet = pDevArrange.M01_updatedate.Trim
            Case "updateid"
                DataGridView_DataGet = pDevArrange.M01_updateid.Trim
            Case "updateterminal"
                DataGridView_DataGet = pDevArrange.M01_updateterminal.Trim
            Case Else
                DataGridView_DataGet = ""
        End Select


    End Function
    ''' <summary>
    ''' Writes pInputData into the field named by pItemName. Under the default binary comparison,
    ''' the names are case-sensitive: many fields accept both a capitalised and a lowercase
    ''' spelling, others only lowercase, and any other name is ignored without error. Numeric fields
    ''' go through Val, so "12abc" stores 12 and "abc" stores 0.
    ''' </summary>
    Public Sub DataGridView_DataSet(ByVal pItemName As String, ByVal pInputData As String, ByRef rDevArrange As Type_DevArrange)
        Dim wYobiNo As Integer
        wYobiNo = 0
        ' Only the capitalised prefix is recognised here, so "Yobi12" writes M01_yobi(12), while
        ' "yobi12" matches no case and changes nothing.
        If InStr(pItemName, "Yobi") > 0 Then
            wYobiNo = Val(pItemName.Substring(4))
            pItemName = "Yobi"
        End If
        ' Names are matched as given, with no lowercasing, which is why paired cases appear below.
        Select Case pItemName
            Case "delflg"
                rDevArrange.M01_delflg = pInputData
            Case "serialno"
                rDevArrange.M01_serialno = Val(pInputData)
            Case "ArrangeCode"
                rDevArrange.M01_ArrangeCode = pInputData
            Case "arrangecode"
                rDevArrange.M01_ArrangeCode = pInputData
            Case "DepartCode"
                rDevArrange.M01_DepartCode = pInputData
            Case "departcode"
                rDevArrange.M01_DepartCode = pInputData
            Case "RoomCode"
                rDevArrange.M01_RoomCode = pInputData
            Case "roomcode"
                rDevArrange.M01_RoomCode = pInputData
            Case "DeviceType"
                rDevArrange.M01_DeviceType = pInputData
            Case "devicetype"
                rDevArrange.M01_DeviceType = pInputData
            Case "DeviceChange"
                rDevArrange.M01_DeviceChange = pInputData
            Case "devicechange"
                rDevArrange.M01_DeviceChange = pInputData
            Case "DeviceSubtype"
                rDevArrange.M01_DeviceSubtype = pInputData
            Case "devicesubtype"
                rDevArrange.M01_DeviceSubtype = pInputData
            Case "DeviceCode"
                rDevArrange.M01_DeviceCode = pInputData
            Case "devicecode"
                rDevArrange.M01_DeviceCode = pInputData
            Case "DeviceName"
                rDevArrange.M01_DeviceName = pInputData
            Case "devicename"
                rDevArrange.M01_DeviceName = pInputData
            Case "IconTop"
                rDevArrange.M01_IconTop = Val(pInputData)
            Case "icontop"
                rDevArrange.M01_IconTop = Val(pInputData)
            Case "IconTopHig"
                rDevArrange.M01_IconTopHig = Val(pInputData)
            Case "icontophig"
                rDevArrange.M01_IconTopHig = Val(pInputData)
            Case "IconLeft"
                rDevArrange.M01_IconLeft = Val(pInputData)
            Case "iconleft"
                rDevArrange.M01_IconLeft = Val(pInputData)
            Case "IconLeftWid"
                rDevArrange.M01_IconLeftWid = Val(pInputData)
            Case "iconleftwid"
                rDevArrange.M01_IconLeftWid = Val(pInputData)
            Case "SplitIconLeft"
                rDevArrange.M01_SplitIconLeft = Val(pInputData)
            Case "spliticonleft"
                rDevArrange.M01_SplitIconLeft = Val(pInputData)
            Case "SplitIconTop"
                rDevArrange.M01_SplitIconTop = Val(pInputData)
            Case "spliticontop"
                rDevArrange.M01_SplitIconTop = Val(pInputData)
            Case "Assetno"
                rDevArrange.M01_Assetno = pInputData
            Case "assetno"
                rDevArrange.M01_Assetno = pInputData
            Case "MacAddress"
                rDevArrange.M01_MacAddress = pInputData
            Case "macaddress"
                rDevArrange.M01_MacAddress = pInputData
            Case "mountingdate"
                rDevArrange.M01_mountingdate = pInputData
            Case "remarks"
                rDevArrange.M01_remarks = pInputData
            ' No assignment follows, so supplement values are discarded.
            Case "supplement"

            Case "other"
                rDevArrange.M01_other = pInputData
            ' rDevArrange.M01_yobi must already be allocated, for example by DevArrangeClear, and
            ' wYobiNo must be in 0..Yobi_su.
            Case "Yobi"
                rDevArrange.M01_yobi(wYobiNo) = pInputData
            Case "yobi"
                rDevArrange.M01_yobi(wYobiNo) = pInputData
            Case "adddate"
                rDevArrange.M01_adddate = pInputData
            Case "addid"
                rDevArrange.M01_addid = pInputData
            Case "addterminal"
                rDevArrange.M01_addterminal = pInputData
            Case "updatedate"
                rDevArrange.M01_updatedate = pInputData
            Case "updateid"
                rDevArrange.M01_updateid = pInputData
            Case "updateterminal"
                rDevArrange.M01_updateterminal = pInputData
        End Select

    End Sub
    ''' <summary>
    ''' Resets a record for a new entry: empty strings, zero numbers, and delflg "0" so that the
    ''' record counts as live. It allocates M01_yobi as 0..Yobi_su filled with "", which
    ''' DeviceInsert, DeviceUpdate and DataGridView_DataSet need. Unlike read rows, cleared text
    ''' fields hold "" and not " ".
    ''' </summary>
    Public Sub DevArrangeClear(ByRef Data_DevArrange As Type_DevArrange)

        ReDim Data_DevArrange.M01_yobi(Yobi_su)
        ' "0" is the value that every select filter treats as not deleted.
        Data_DevArrange.M01_delflg = "0"
        Data_DevArrange.M01_serialno = 0
        Data_DevArrange.M01_ArrangeCode = ""
        Data_DevArrange.M01_DepartCode = ""
        Data_DevArrange.M01_RoomCode = ""
        Data_DevArrange.M01_DeviceType = ""
        Data_DevArrange.M01_DeviceChange = ""
        Data_DevArrange.M01_DeviceSubtype = ""
        Data_DevArrange.M01_DeviceCode = ""
        Data_DevArrange.M01_DeviceName = ""
        Data_DevArrange.M01_IconTop = 0
        Data_DevArrange.M01_IconTopHig = 0
        Data_DevArrange.M01_IconLeft = 0
        Data_DevArrange.M01_IconLeftWid = 0
        Data_DevArrange.M01_SplitIconLeft = 0
        Data_DevArrange.M01_SplitIconTop = 0
        Data_DevArrange.M01_Assetno = ""
        Data_DevArrange.M01_MacAddress = ""
        Data_DevArrange.M01_mountingdate = ""
        Data_DevArrange.M01_remarks = ""
        Data_DevArrange.M01_supplement = ""
        Data_DevArrange.M01_other = ""
        Dim H As Integer
        For H = 0 To Yobi_su
            Data_DevArrange.M01_yobi(H) = ""
        Next H

        Data_DevArrange.M01_adddate = ""
        Data_DevArrange.M01_addid = ""
        Data_DevArrange.M01_addterminal = ""
        Data_DevArrange.M01_updatedate = ""
        Data_DevArrange.M01_updateid = ""
        Data_DevArrange.M01_updateterminal = ""
    End Sub
    ''' <summary>
    ''' Counts the live rows whose Yobi3 equals para_SpiltName, optionally within one department. It
    ''' returns 0 when no row matches.
    ''' </summary>
    Public Function IconCount_Floor(ByVal para_SpiltName As String, Optional ByVal P_DepartCode As String = "") As Integer
        Dim objDB As New ClassDB
        Dim Sw As Short
        Dim I As Short
        Dim lngMsgBoxret As Integer
        Dim W_IconCount As Integer

        W_IconCount = 0
        objDB.DB_Connect(cnn, HiKg, HiKan)
        lstrSQL = "select "
        lstrSQL = lstrSQL & "  Yobi3 "
        ' Grouping by Yobi3 under an equality filter yields at most one group, so 件数 is the number
        ' of matching rows.
        lstrSQL = lstrSQL & ", Count(Yobi3) AS 件数 "
        lstrSQL = lstrSQL & " from M01_DevArrange "
        lstrSQL = lstrSQL & " Where delflg = '0'"
        lstrSQL = lstrSQL & " AND   Yobi3 = '" & SqlText(para_SpiltName) & "'"
        ' An empty P_DepartCode counts across all departments.
        If P_DepartCode <> "" Then
            lstrSQL = lstrSQL & " AND departcode = '" & SqlText(P_DepartCode) & "'"
        End If
        lstrSQL = lstrSQL & " Group by  Yobi3 "

        lobjDevice.Open(lstrSQL, cnn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
        ' No rows leave W_IconCount at 0; with one group, the loop reads its count once.
        Do While lobjDevice.EOF = False
            W_IconCount = lobjDevice.Fields("件数").Value

            lobjDevice.MoveNext()
        Loop
        lobjDevice.Close()

        objDB.DB_Disconnect(cnn)
        objDB = Nothing
        Return W_IconCount

    End Function

    ''' <summary>
    ''' Builds a DataTable with one column per 設定Field entry and one row for each record
    ''' pDevArrange(0..pCnt), filling each cell through DataGridView_DataGet. pCnt is an upper
    ''' index, so Device_Cnt can be passed directly, and -1 gives an empty table.
    ''' </summary>
    Public Function DataTable_Create(ByVal pDevArrange() As Type_DevArrange _
                                     , ByVal pCnt As Integer) As DataTable
        Dim dt As DataTable = New DataTable("DevArrange")
        Dim I As Integer
        Dim wYobiNo As Integer
        Dim dr As DataRow
        wYobiNo = 0
        dt = New DataTable()

        ' Spare columns are named "Yobi" plus the number, for example "Yobi5"; other columns keep
        ' their lowercase 設定Field names.
        For I = 0 To UBound(設定Field)
            If InStr(設定Field(I), "yobi") > 0 Then
                wYobiNo = Val(設定Field(I).Substring(4))
                dt.Columns.Add("Yobi" & wYobiNo)
            Else
                dt.Columns.Add(設定Field(I))
            End If
        Next
        dr = Nothing
        ' Each row takes its values in 設定Field order, for every position 0..127.
        For I = 0 To pCnt
            dr = dt.NewRow()
            ' dr.Item looks columns up by name, case-insensitively when no exact match exists, so
            ' the lowercase "yobi5" finds the column "Yobi5".
            For II As Integer = 0 To UBound(設定Field)
                If InStr(設定Field(II), "yobi") > 0 Then
                    wYobiNo = Val(設定Field(II).Substring(4))
                    ' Passing "Yobi" plus the number lets DataGridView_DataGet take its
                    ' spare-column path, which returns M01_yobi(n) trimmed.
                    dr.Item(設定Field(II)) = DataGridView_DataGet("Yobi" & wYobiNo, pDevArrange(I))
                Else
                    dr.Item(設定Field(II)) = DataGridView_DataGet(設定Field(II), pDevArrange(I))
                End If

            Next II
            dt.Rows.Add(dr)

        Next I

        Return dt
    End Function

End Class

''' <summary>DeviceSelect の読込モード</summary>
Public Enum Enum_Get_Order As Short
    ''' <summary>
    ''' Equals the Case 13 branch of DeviceSelect and DeviceGetRows, an exact ArrangeCode match; the
    ''' enum's Short type matches R_Mode, so it can be passed directly.
    ''' </summary>
    GetTargetRowCount = 13  '配置コード指定による取り込みデータ
End Enum
