''' <summary>
''' パーソナル一覧 / スペシャル一覧. One tab per list in M09_Name "P01": the owner code (the user code,
''' or for スペシャル the admin password) is tab 1 and "code:n" is tab n; yobi1..yobi50 hold
''' "RecordKey|type no" and shortname1 the tab name. The grid shows the M01_Phone records of the
''' shown tab in list order. In スペシャル mode the form is named "PhoneSpecial", which is how the
''' forms it notifies tell the two apart.
''' </summary>
Partial Public Class PhonePersonal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' One grid column from the PhoneName config: Value is the field name handed to GetFieldData,
    ''' Pos is the 1-based grid column, and Use becomes 0 when Pos is 999.
    ''' </summary>
    Private Structure PhoneName_Type
        Dim Value As String
        Dim Title As String
        Dim Width As Integer
        Dim Pos As Integer
        Dim Use As Integer
        Dim Alignment As Integer
    End Structure
    ''' <summary>
    ''' One list entry parsed from a yobi slot "RecordKey|type no"; OptData keeps the type no as
    ''' text and is empty when the slot has no "|".
    ''' </summary>
    Private Structure PersonalList_Type
        Dim RecordKey As String
        Dim OptData As String
    End Structure

    Public PersonalID As String = ""                                                    ' 表示中のパーソナルID（利用者コード）
    Private R_Mode As String = ""                                                       ' パーソナル / スペシャル
    ''' <summary>
    ''' -1 means no position was passed; Me_Load moves the form only when both R_X and R_Y are 0 or
    ''' more.
    ''' </summary>
    Private R_X As Integer = -1
    Private R_Y As Integer = -1
    Private IsAdminMode As Boolean = False
    Private AdminPassword As String = ""
    ''' <summary>
    ''' A "|"-separated list of statuses, sent as KeyMaskStatus only when admin mode is off.
    ''' </summary>
    Private MaskStatus As String = ""
    Private SyuruiDispName As String = ""
    ''' <summary>
    ''' Stays False while PersonalList_TabNameLoad clears and re-adds the tab pages, so the
    ''' SelectedIndexChanged events those calls raise do not read records before the grid and tabs
    ''' are ready.
    ''' </summary>
    Private Flg_Load As Boolean = False

    Private PhonePersonalConfig As DevClassLib.ClassConfig.TYPE_Config
    Private MeisaiGrid_RowHeight As Integer
    Private MeisaiGrid_FontName As String
    Private MeisaiGrid_FontSize As Decimal
    Private PhoneName() As PhoneName_Type
    Private PhoneName_Cnt As Integer
    Private PhoneCols As Integer
    ''' <summary>
    ''' PersonalList and PhoneRec are rebuilt by PhoneRec_Read each time a tab is shown. The grid's
    ''' hidden last column stores indexes into PhoneRec, so PhoneRec_Hilight and BtnDelete_Click
    ''' depend on PhoneRec still matching the rows on screen.
    ''' </summary>
    Private PersonalList() As PersonalList_Type
    Private PersonalList_Cnt As Integer
    Private PhoneRec() As DevClassLib.ClassPhone.Type_Phone
    Private PhoneRec_Cnt As Integer

    ' optMode / optData: no caller passes any option.
    Sub New(mode As String, userCode As String, x As Integer, y As Integer, optMode As String, optData As String)
        InitializeComponent()
        R_Mode = mode
        PersonalID = userCode
        R_X = x
        R_Y = y
        ' The name is set before Load, and it is sent as senderName in every notification this
        ' form raises.
        If R_Mode = "スペシャル" Then Me.Name = "PhoneSpecial"
    End Sub

    Private Sub Me_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim Pubfunc As New DevClassLib.ClassCommon
        Cursor.Current = Cursors.WaitCursor
        Pubfunc.All_load(Me, Nothing, "", "", "", "", 0, 0, 0, 0, 0, 0, "")
        ' An explicit position wins. Otherwise a form left at (-1,-1) is placed at (2,2).
        If R_X >= 0 AndAlso R_Y >= 0 Then
            Me.Location = New Point(R_X, R_Y)
        ElseIf Me.Top = -1 AndAlso Me.Left = -1 Then
            Me.Top = 2
            Me.Left = 2
        End If
        Me.Text = If(R_Mode = "スペシャル", "スペシャル一覧", "パーソナル一覧 (" & PersonalID & ")")

        ' The order matters. MeisaiGrid_Init needs PhoneName and PhoneCols from GetConfig, and the
        ' tabs must exist before Flg_Load opens the way to PhoneRec_Disp, which reads the selected
        ' tab.
        GetConfig()
        MeisaiGrid_Init()
        PersonalList_TabNameLoad()
        Flg_Load = True
        PhoneRec_Disp()
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub Me_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Dim Cls_Common As New DevClassLib.ClassCommon
        ' A left edge between -99 and -1 is pulled back to 0 before All_UNload runs.
        If Me.Left < 0 AndAlso Me.Left > -100 Then Me.Left = 0
        Cls_Common.All_UNload(Me, "", "", "", 0, 0, 0, 0, 0, 0, "")
        ' Clears whichever shared reference this mode uses, cPhoneSpecial or cPhonePersonal.
        If R_Mode = "スペシャル" Then cPhoneSpecial = Nothing Else cPhonePersonal = Nothing
    End Sub

#Region "コンフィグデータ取得"
    Private Sub GetConfig()
        Dim ConfigCls As New DevClassLib.ClassConfig

        ConfigCls.KeyD_Config.M90_configname = "PhonePersonal"
        ' On "NG" the cleared config falls through to the defaults below.
        If ConfigCls.ConfigSelect(15, ConfigCls.KeyD_Config, "") = "NG" Then
            ConfigCls.ConfigClear(PhonePersonalConfig)
        Else
            PhonePersonalConfig = ConfigCls.Get_Back_Config(0)
        End If
        With PhonePersonalConfig
            ' A non-numeric or negative value falls back to a default. For example, a yobi2 of
            ' "abc" becomes "21", so rows are 21 high; a blank font name becomes MS Gothic and a
            ' bad size becomes 9.75.
            If Not IsNumeric(.M90_yobi2) OrElse Val(.M90_yobi2) < 0 Then .M90_yobi2 = "21"
            If .M90_yobi3.Trim = "" Then .M90_yobi3 = "MS Gothic"
            If Not IsNumeric(.M90_yobi4) OrElse Val(.M90_yobi4) < 0 Then .M90_yobi4 = "9.75"
            MeisaiGrid_RowHeight = Val(.M90_yobi2)
            MeisaiGrid_FontName = .M90_yobi3.Trim
            MeisaiGrid_FontSize = Val(.M90_yobi4)
        End With

        ' 管理者モード、管理者パスワード（スペシャルのキー）、電話種別名、表示する状態はメイン画面の設定に従う
        If cPhoneKeySearch IsNot Nothing Then
            IsAdminMode = cPhoneKeySearch.IsAdminMode
            AdminPassword = cPhoneKeySearch.PhoneKeySearchConfig.M90_yobi8.Trim
            SyuruiDispName = cPhoneKeySearch.PhoneKeySearchConfig.M90_yobi40.Trim
            MaskStatus = cPhoneKeySearch.PhoneKeySearchConfig.M90_yobi41.Trim
        End If
        ' The five names are in the same order as listIn and listOut in PhoneRec_Disp, which is
        ' type no 1 to 5.
        If SyuruiDispName = "" Then SyuruiDispName = "PHS|社給携帯|IP|アナログ|日病モバイル"
        If MaskStatus = "" Then MaskStatus = "使用中|公開"

        ' 列位置はPhoneNameのyobi22（999は非表示）
        PhoneName_Cnt = 0
        PhoneCols = 0
        ConfigCls.KeyD_Config.M90_configname = "PhoneName"
        ' On "NG" the count stays 0, ReDim PhoneName(-1) gives an empty array and PhoneCols stays
        ' 0, so the grid gets only its hidden index column.
        If ConfigCls.ConfigSelect(14, ConfigCls.KeyD_Config, "") <> "NG" Then PhoneName_Cnt = ConfigCls.GetRecordCount()
        ReDim PhoneName(PhoneName_Cnt - 1)
        For ii As Integer = 0 To PhoneName_Cnt - 1
            With ConfigCls.Get_Back_Config(ii)
                PhoneName(ii).Value = .M90_value.Trim
                PhoneName(ii).Title = .M90_yobi1.Trim
                PhoneName(ii).Width = Val(.M90_yobi2)
                PhoneName(ii).Alignment = Val(.M90_yobi4)
                PhoneName(ii).Pos = Val(.M90_yobi22)
            End With
            ' PhoneCols is the highest Pos among the used columns. With Pos values 1, 3 and 999,
            ' PhoneCols is 3, the grid has 4 columns and column index 3 is the hidden index.
            PhoneName(ii).Use = If(PhoneName(ii).Pos = 999, 0, 1)
            If PhoneName(ii).Use = 1 AndAlso PhoneName(ii).Pos > PhoneCols Then PhoneCols = PhoneName(ii).Pos
        Next
    End Sub
#End Region

#Region "タブ"
    ' パーソナル: 利用者コード、スペシャル: 管理者パスワード
    Private Function ListOwnerCode() As String
        Return If(R_Mode = "スペシャル", AdminPassword, PersonalID)
    End Function

    Private Function ListNameCode(tabIdx As Integer) As String
        ' With the owner code "A100", tab index 0 gives "A100" and tab index 2 gives "A100:3".
        Return If(tabIdx = 0, ListOwnerCode(), ListOwnerCode() & ":" & (1 + tabIdx))
    End Function

    ''' <summary>
    ''' Same rule as the tab names of PhoneKeySearch and PhoneDisp (and so their add menus): four
    ''' default names, and every P01 row "code" / "code:n" names tab 1 / tab n.
    ''' </summary>
    Private Sub PersonalList_TabNameLoad()
        Dim clsName As New DevClassLib.ClassName
        ' The four default tabs always exist, even when the owner has no P01 rows.
        Dim tabNames() As String = If(R_Mode = "スペシャル", {"共用1", "共用2", "共用3", "共用4"}, {"電話帳1", "電話帳2", "電話帳3", "電話帳4"})
        Dim cd As String = ListOwnerCode()
        Dim nmCode As String
        Dim tbInd As Integer

        clsName.KeyD_Name.M09_namedivision = "P01"
        clsName.KeyD_Name.M09_namecode = cd
        ' A blank owner code skips the lookup, so only the defaults are shown.
        If cd.Trim <> "" AndAlso clsName.NameSelect(18) = "OK" Then
            For n As Integer = 0 To clsName.GetRecordCount() - 1
                nmCode = clsName.Get_Back_Name(n).M09_namecode
                ' Example: with cd "A100", the code "A100:6" gives Val("6")-1 = 5, so the array
                ' grows to six names. A code whose suffix is not a number gives -1 and is skipped,
                ' and the range check caps the tabs at 99.
                tbInd = If(nmCode = cd, 0, Val(nmCode.Replace(cd & ":", "")) - 1)
                If tbInd >= 0 AndAlso tbInd < 99 Then
                    ' Growing the array leaves any tabs between the old end and tbInd without a
                    ' P01 name.
                    If tbInd >= tabNames.Length Then ReDim Preserve tabNames(tbInd)
                    ' A blank shortname1 keeps the default name for that tab.
                    If clsName.Get_Back_Name(n).M09_shortname1.Trim <> "" Then tabNames(tbInd) = clsName.Get_Back_Name(n).M09_shortname1.Trim
                End If
            Next
        End If

        ' Clearing and adding pages change SelectedIndex, and Flg_Load keeps those events from
        ' reloading.
        TabMain.TabPages.Clear()
        For Each tn As String In tabNames
            TabMain.TabPages.Add(tn)
        Next
    End Sub

    Private Sub TabMain_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabMain.SelectedIndexChanged
        If Flg_Load Then PhoneRec_Disp()
    End Sub

    ' タブを右クリックして名称変更
    Private Sub TabMain_MouseClick(sender As Object, e As MouseEventArgs) Handles TabMain.MouseClick
        ' Only a right-click counts, and GetTabRect finds which tab header holds the click point.
        If e.Button <> MouseButtons.Right Then Exit Sub
        For tabIdx As Integer = 0 To TabMain.TabCount - 1
            If TabMain.GetTabRect(tabIdx).Contains(e.Location) Then
                Dim cInputDialog As New InputDialog("タブの名称を入力してください。", "タブ名称変更", TabMain.TabPages(tabIdx).Text, Cursor.Position.X, Cursor.Position.Y, "", "")
                cInputDialog.ShowDialog()
                ' Cancel or a blank name leaves the tab unchanged.
                If cInputDialog.Result = "OK" AndAlso cInputDialog.ResponseText.Trim <> "" Then
                    PersonalTab_Rename(tabIdx, cInputDialog.ResponseText.Trim)
                End If
                cInputDialog.Dispose()
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes the name to shortname1 of the tab's P01 row (a new row if the tab has none yet) and
    ''' tells the main and search windows, whose add menus list the same tab names.
    ''' </summary>
    Private Sub PersonalTab_Rename(tabIdx As Integer, tabName As String)
        Dim objCls As New DevClassLib.ClassName
        Dim rstName As DevClassLib.ClassName.TYPE_Name
        Dim lobjName As New ADODB.Recordset

        objCls.KeyD_Name.M09_namedivision = "P01"
        ' NameSelect(13) looks up the tab's exact P01 code. If that lookup or the update open does
        ' not return "OK", the Else branch inserts a new row instead.
        objCls.KeyD_Name.M09_namecode = ListNameCode(tabIdx)
        If objCls.NameSelect(13) = "OK" AndAlso objCls.NameUpdate_Open(ListNameCode(tabIdx), lobjName, "P01") = "OK" Then
            rstName = objCls.Get_Back_Name(0)
            rstName.M09_shortname1 = tabName
            ' The update stamp records the shown PersonalID and the local host name.
            rstName.M09_updatedate = Format(Now, "yyyy/MM/dd HH:mm:ss")
            rstName.M09_updateid = PersonalID
            rstName.M09_updateterminal = System.Net.Dns.GetHostName()
            objCls.NameUpdate_T(rstName, lobjName)
        Else
            rstName = Nothing
            objCls.NameClear(rstName)
            rstName.M09_namedivision = "P01"
            rstName.M09_namecode = ListNameCode(tabIdx)
            rstName.M09_shortname1 = tabName
            rstName.M09_line = 60000
            rstName.M09_adddate = Format(Now, "yyyy/MM/dd HH:mm:ss")
            rstName.M09_addid = PersonalID
            rstName.M09_addterminal = System.Net.Dns.GetHostName()
            objCls.NameInsert_T(rstName)
        End If

        ' Only this tab's label is changed here; the tabs are not rebuilt.
        TabMain.TabPages(tabIdx).Text = tabName
        ' Me.Name tells the receivers whether the personal or the special list was renamed.
        cPhoneKeySearch?.NotifyProcess(Me.Name, "UpdatePersonalTab", tabIdx, tabName)
        cPhoneDisp?.NotifyProcess(Me.Name, "UpdatePersonalTab", tabIdx, tabName)
    End Sub
#End Region

#Region "電話レコード一覧"
    ''' <summary>
    ''' Reads the shown tab's list and its M01_Phone records (in list order, each carrying its type
    ''' no in OptData; records the mask hides or that are deleted drop out).
    ''' </summary>
    Private Sub PhoneRec_Read(tabIdx As Integer)
        Dim objName As New DevClassLib.ClassName
        Dim cPhone As New DevClassLib.ClassPhone
        Dim lobjPersonalList As PersonalList_Type
        Dim strWork() As String
        Dim keys() As String

        ' Resetting first means every early exit below leaves an empty list. ReDim (0) keeps one
        ' unused slot while the counts are 0.
        PersonalList_Cnt = 0
        ReDim PersonalList(0)
        PhoneRec_Cnt = 0
        ReDim PhoneRec(0)
        ' SelectedIndex is -1 when there is no tab.
        If tabIdx < 0 Then Exit Sub

        objName.KeyD_Name.M09_namedivision = "P01"
        objName.KeyD_Name.M09_namecode = ListNameCode(tabIdx)
        If objName.NameSelect(13) <> "OK" Then Exit Sub
        ' Slots yobi1 to yobi50 are read in order, and that order becomes the list order.
        For lintCnt As Integer = 1 To 50
            strWork = Split(objName.Get_Back_Name(0).yobiTbl(lintCnt).Trim, "|")
            lobjPersonalList.RecordKey = strWork(0).Trim
            lobjPersonalList.OptData = If(strWork.Length >= 2, strWork(1).Trim, "")
            ' IndexOf compares both fields, so only exact repeats are dropped. "K1|2" twice keeps
            ' one entry, while "K1|2" and "K1|3" keep two. Blank keys are skipped.
            If lobjPersonalList.RecordKey = "" OrElse Array.IndexOf(PersonalList, lobjPersonalList, 0, PersonalList_Cnt) >= 0 Then Continue For
            ReDim Preserve PersonalList(PersonalList_Cnt)
            PersonalList(PersonalList_Cnt) = lobjPersonalList
            PersonalList_Cnt += 1
        Next
        If PersonalList_Cnt = 0 Then Exit Sub

        ' Quotes are doubled for the SQL IN list, and Distinct removes keys that are listed with
        ' several type nos. The keys K1 and O'B give 'K1','O''B'.
        ReDim keys(PersonalList_Cnt - 1)
        For i As Integer = 0 To PersonalList_Cnt - 1
            keys(i) = PersonalList(i).RecordKey.Replace("'", "''")
        Next
        cPhone.KeyIN_Phone = "'" & String.Join("','", keys.Distinct) & "'"
        ' Admin mode passes an empty mask, so no status is filtered out.
        cPhone.KeyMaskStatus = If(IsAdminMode, "", MaskStatus)
        If cPhone.PhoneGetRows(16) <> "OK" Then Exit Sub

        ' The outer loop keeps list order. A key the query did not return drops out, and a key
        ' listed with two type nos yields two PhoneRec entries copied from the same row.
        For i As Integer = 0 To PersonalList_Cnt - 1
            For k As Integer = 0 To cPhone.GetRecordCount() - 1
                If cPhone.Get_Back_Phone(k).M01_RecordKey = PersonalList(i).RecordKey Then
                    ReDim Preserve PhoneRec(PhoneRec_Cnt)
                    PhoneRec(PhoneRec_Cnt) = cPhone.Get_Back_Phone(k)
                    PhoneRec(PhoneRec_Cnt).OptData = PersonalList(i).OptData
                    PhoneRec_Cnt += 1
                    Exit For
                End If
            Next
        Next
    End Sub

    Private Sub MeisaiGrid_Init()
        GridPhone.Columns.Clear()
        GridPhone.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        GridPhone.EnableHeadersVisualStyles = False
        ' One column per position up to PhoneCols, plus the hidden index column.
        GridPhone.ColumnCount = 0 + PhoneCols + 1
        For i As Integer = 0 To PhoneName_Cnt - 1
            If PhoneName(i).Use = 1 Then
                ' Pos is 1-based, so Pos 1 is column 0.
                GridPhone.Columns(0 + PhoneName(i).Pos - 1).Width = PhoneName(i).Width
                GridPhone.Columns(0 + PhoneName(i).Pos - 1).HeaderText = PhoneName(i).Title
                ' Only 16, 32 and 64 are mapped; any other value keeps the column's default
                ' alignment.
                Select Case PhoneName(i).Alignment
                    Case 16
                        GridPhone.Columns(0 + PhoneName(i).Pos - 1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                    Case 32
                        GridPhone.Columns(0 + PhoneName(i).Pos - 1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    Case 64
                        GridPhone.Columns(0 + PhoneName(i).Pos - 1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                End Select
            End If
        Next
        GridPhone.Font = New Font(MeisaiGrid_FontName, Convert.ToSingle(MeisaiGrid_FontSize))
        GridPhone.AllowUserToAddRows = False
        GridPhone.AllowUserToDeleteRows = False
        GridPhone.AllowUserToResizeRows = False
        ' Multi-select lets BtnDelete_Click remove several entries at once.
        GridPhone.MultiSelect = True
        GridPhone.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        ''index（PhoneRecの添字）
        GridPhone.Columns(0 + PhoneCols + 0).Visible = False
    End Sub

    ''' <summary>
    ''' One row per record in admin mode. Otherwise, as in the main window, one row per phone type
    ''' with a number, or only the listed type when the entry has a type no (1-5).
    ''' </summary>
    Private Sub PhoneRec_Disp()
        ' The arrays are parallel. Index 0 to 4 matches type no 1 to 5 and titles(0) to titles(4).
        Dim listIn() As String = {"phsInPhone", "companyInPhone", "ipInPhone", "analogInPhone", "mobileInPhone"}
        Dim listOut() As String = {"phsOutPhone", "companyOutPhone", "ipOutPhone", "analogOutPhone", "mobileOutPhone"}
        Dim titles() As String = Split(SyuruiDispName, "|")
        ' Forces exactly five titles so titles(idx) never goes out of range. "A|B|C" keeps A, B
        ' and C and leaves the last two empty; extra names are cut off.
        If titles.Length <> 5 Then ReDim Preserve titles(4)
        Dim cPhone As New DevClassLib.ClassPhone
        Dim rec As DevClassLib.ClassPhone.Type_Phone
        Dim typeNo As Integer
        Dim rowAdded As Boolean

        ' The selected tab is read again from the database on every display.
        PhoneRec_Read(TabMain.SelectedIndex)
        GridPhone.Rows.Clear()
        For i As Integer = 0 To PhoneRec_Cnt - 1
            rowAdded = False
            ' An empty or non-numeric OptData gives 0, which means any type.
            typeNo = Val(PhoneRec(i).OptData)
            If Not IsAdminMode Then
                For idx As Integer = 0 To 4
                    ' A type no from 1 to 5 limits the row to that one slot.
                    If typeNo >= 1 AndAlso typeNo <= 5 AndAlso typeNo <> idx + 1 Then Continue For
                    rec = PhoneRec(i)
                    ' A copy of the record gets that type's inside and outside numbers in
                    ' ExtNumber and SmartPhone, so the standard number columns show per-type
                    ' numbers.
                    rec.M01_ExtNumber = cPhone.GetFieldData(listIn(idx), PhoneRec(i))
                    rec.M01_SmartPhone = cPhone.GetFieldData(listOut(idx), PhoneRec(i))
                    ' For typeNo 0, a record with only PHS and IP numbers gives two rows. For
                    ' typeNo 3, the IP row is shown even when both of its numbers are blank.
                    If rec.M01_ExtNumber = "" AndAlso rec.M01_SmartPhone = "" AndAlso typeNo <> idx + 1 Then Continue For
                    rec.M01_Syurui = titles(idx)
                    MeisaiGrid_AddRow(rec, i)
                    rowAdded = True
                Next
            End If
            ' In admin mode, or when no type produced a row, the record gets one plain row.
            If Not rowAdded Then MeisaiGrid_AddRow(PhoneRec(i), i)
        Next
        ' The count is of records, not grid rows, since one record can take several rows.
        LblCount.Text = PhoneRec_Cnt & "件"
        ' Clearing the current cell leaves no row highlighted after a reload.
        GridPhone.CurrentCell = Nothing
        ' 削除はメイン画面の一覧に書き込む: パーソナルはその利用者の一覧、スペシャルは追加と同じく管理者モードのみ
        BtnDelete.Enabled = If(R_Mode = "スペシャル", IsAdminMode, PersonalID = cPhoneKeySearch?.R_UserCode)
    End Sub

    Private Sub MeisaiGrid_AddRow(ByRef rec As DevClassLib.ClassPhone.Type_Phone, recIdx As Integer)
        Dim cPhone As New DevClassLib.ClassPhone
        Dim r As Integer = GridPhone.Rows.Add()
        GridPhone.Rows(r).Height = MeisaiGrid_RowHeight
        For i As Integer = 0 To PhoneName_Cnt - 1
            If PhoneName(i).Use = 1 Then
                ' Number fields go through TelNumberFormat; other fields are shown as GetFieldData
                ' returns them.
                Select Case PhoneName(i).Value.ToLower
                    Case "smartphone", "outsidephone", "phsoutphone", "companyoutphone", "ipoutphone", "analogoutphone", "mobileoutphone",
                         "extnumber", "phsinphone", "companyinphone", "ipinphone", "analoginphone", "mobileinphone"
                        GridPhone.Item(0 + PhoneName(i).Pos - 1, r).Value = TelNumberFormat(cPhone.GetFieldData(PhoneName(i).Value, rec))
                    Case Else
                        GridPhone.Item(0 + PhoneName(i).Pos - 1, r).Value = cPhone.GetFieldData(PhoneName(i).Value, rec)
                End Select
            End If
        Next
        ' The hidden column holds the PhoneRec index, so all type rows of one record share it.
        GridPhone.Item(0 + PhoneCols + 0, r).Value = recIdx
    End Sub

    ' 11桁の数字のみ 3-4-4 に区切る
    Private Function TelNumberFormat(ByVal tel As String) As String
        tel = tel.Trim
        ' "09012345678" becomes "090-1234-5678". Ten digits, or a value with a hyphen, is returned
        ' trimmed but unchanged.
        If tel.Length = 11 AndAlso IsNumeric(tel) AndAlso InStr(tel, "-") = 0 Then
            Return tel.Substring(0, 3) & "-" & tel.Substring(3, 4) & "-" & tel.Substring(7, 4)
        End If
        Return tel
    End Function

    ''' <summary>
    ''' Selects the first row of "RecordKey|type no". As in the senders' duplicate check, an empty
    ''' type no on either side matches any type.
    ''' </summary>
    Private Sub PhoneRec_Hilight(targetData As String)
        Dim strWork() As String = Split(targetData, "|")
        Dim strKey As String = strWork(0).Trim
        ' With no "|", strSyurui is empty and matches any type.
        Dim strSyurui As String = If(strWork.Length >= 2, strWork(1).Trim, "")
        Dim k As Integer
        GridPhone.ClearSelection()
        For i As Integer = 0 To GridPhone.RowCount - 1
            ' The hidden column maps the grid row back to its PhoneRec entry.
            k = Val(GridPhone.Item(0 + PhoneCols + 0, i).Value)
            ' The target "K1" selects the first K1 row of any type, and a stored entry with an
            ' empty OptData matches any requested type.
            If PhoneRec(k).M01_RecordKey = strKey AndAlso
                (PhoneRec(k).OptData = strSyurui OrElse PhoneRec(k).OptData = "" OrElse strSyurui = "") Then
                GridPhone.Rows(i).Selected = True
                ' Scrolls only when the matched row is off screen.
                If Not GridPhone.Rows(i).Displayed Then GridPhone.FirstDisplayedScrollingRowIndex = i
                Exit For
            End If
        Next
    End Sub
#End Region

    Private Sub BtnExcelOutput_Click(sender As Object, e As EventArgs) Handles BtnExcelOutput.Click
        ' 管理者モードではプレビューもレコード単位（NormalDisp）で表示する
        MainProc.cPhoneExport?.Close()
        MainProc.cPhoneExport = New PhoneExport(R_Mode, PersonalID, If(IsAdminMode, "NormalDisp:ON", ""), "")
        MainProc.cPhoneExport.Show()
    End Sub

    ''' <summary>
    ''' Removes the entries of the selected rows from the shown tab's list; the main window writes the
    ''' tab's P01 row as its adds do (PersonalList_DbWrite).
    ''' </summary>
    Private Sub BtnDelete_Click(sender As Object, e As EventArgs) Handles BtnDelete.Click
        ' Selected rows become "RecordKey|OptData" entries through the hidden index. Distinct
        ' folds the several type rows of one entry, so three selected rows of K1 with no type give
        ' one "K1|".
        Dim entries() As String = GridPhone.SelectedRows.Cast(Of DataGridViewRow).Select(Function(r) PhoneRec(CInt(r.Cells(0 + PhoneCols + 0).Value))).Select(Function(p) p.M01_RecordKey & "|" & p.OptData).Distinct().ToArray()
        If entries.Length = 0 OrElse MessageBox.Show("選択した項目を一覧から削除します。よろしいですか？", "削除", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.No Then Exit Sub
        ' Passes the shown tab and "スペシャル" or "" as the mode, then redraws from the database.
        cPhoneKeySearch.PersonalList_Remove(TabMain.SelectedIndex, If(R_Mode = "スペシャル", R_Mode, ""), entries)
        PhoneRec_Disp()
    End Sub

    ''' <summary>
    ''' Hilight / UpdatePersonal (sendValue: tab index, sendOption: "RecordKey|type no") show that
    ''' tab, UpdatePersonal re-reading it, and select the entry. AdminMode (1 on, else off)
    ''' re-reads the list. ChangeAdminPass changes the key of the スペシャル lists.
    ''' </summary>
    Public Sub NotifyProcess(senderName As String, sendCommand As String, Optional sendValue As Integer = -1, Optional sendOption As String = "")
        Select Case sendCommand
            Case "Hilight", "UpdatePersonal"
                ' A tab index outside the current tabs is ignored, so nothing is shown or
                ' selected.
                If sendValue < 0 OrElse sendValue >= TabMain.TabCount Then Exit Sub
                If TabMain.SelectedIndex <> sendValue Then
                    TabMain.SelectedIndex = sendValue                                   ' SelectedIndexChangedで再読込
                ElseIf sendCommand = "UpdatePersonal" Then
                    PhoneRec_Disp()
                End If
                ' Runs after any reload, so the selection is made against the current rows.
                PhoneRec_Hilight(sendOption)
            Case "AdminMode"
                ' Any value other than 1 turns admin mode off, and the redraw applies or drops the
                ' status mask.
                IsAdminMode = (sendValue = 1)
                PhoneRec_Disp()
            Case "ChangeAdminPass"
                ' Only the stored key changes. Later reads and renames use it through
                ' ListOwnerCode, while the tab names already shown stay as they are.
                AdminPassword = sendOption
        End Select
    End Sub

End Class
