' Shows phone book records in an editable grid and writes edits, replacements and bulk deletions
' straight back to the M01_Phone table. Columns come from the PhoneName configuration (per saved
' slot from PhoneName2 in department mode), and each row stores its PhoneRec index in a hidden
' last column, so edits, replace, delete and highlight find the record after sorting or filtering.
' Loading runs InitForm, DataIn and MeisaiGrid_Disp("Init"); the job-type combo and a closing
' detail form rerun PhoneRec_Read and MeisaiGrid_Disp("Filter"). Column checkbox filters hide
' rows, and search, replace and bulk delete touch only visible rows.
Imports ADODB
Public Class PhoneRecListEdit

    '∇ 起動時のパラメータ
    Private R_UserCode As String
    ''' <summary>
    ''' Only the exact value "Depart" switches the form to department mode: records limited to
    ''' R_DepartName with MaskStatus applied, columns taken from a PhoneName2 slot, and a row menu
    ''' offering only 修正.
    ''' </summary>
    Private R_Proc As String = ""               'Depart=部門別
    Private R_DepartPass As String = ""
    Private R_DepartName As String = ""
    ''' <summary>
    ''' Slot 1–15 choosing which PhoneName2 and PhoneName2Option fields apply; it stays -1 when the
    ''' constructor got no usable number, and in department mode that gives every matched column Pos
    ''' 999, hiding it.
    ''' </summary>
    Private R_ConfigNumber As Integer = -1      '履歴選択　1-15:保存
    Private R_DisplayOptionMode As String = ""
    Private R_DisplayOptionData As String = ""
    '△ 起動時のパラメータ

    '∇ フォーム設定記録項目 ＜初期化＞
    Private Flg_Shown As Boolean = False
    ''' <summary>
    ''' Holds the scale as shown in Cmb_DispScaling, e.g. "120%"; callers take Val of it, which
    ''' stops at the percent sign and yields 120, so widths, row heights and font size are
    ''' multiplied by 1.2.
    ''' </summary>
    Private r_scale As String = "100"

    ' ＜ローカル構造体定義＞
    Private PhoneRec() As DevClassLib.ClassPhone.Type_Phone
    ''' <summary>
    ''' Number of loaded records; 0 after a failed read, and InitForm closes the form when it is
    ''' below 1.
    ''' </summary>
    Private PhoneRec_Cnt As Integer
    ''' <summary>
    ''' Working copy of the record being written, taken from PhoneRec by Save_ChangeRec and
    ''' TargetCell_Replace for its record key and the labels in messages.
    ''' </summary>
    Private Data_PhoneRec As DevClassLib.ClassPhone.Type_Phone
    Private TargetRecordKey As String               '一覧から修正/削除/参照追加した場合それぞれに渡すキー
    Private PhoneName() As DevClassLib.ClassConfig.TYPE_Config
    Private PhoneName_Cnt As Integer
    Private PhoneKeySearchConfig As DevClassLib.ClassConfig.TYPE_Config
    Private PhoneRecListEditConfig As DevClassLib.ClassConfig.TYPE_Config
    Private PhoneNameOptionConfig As DevClassLib.ClassConfig.TYPE_Config
    Private PhoneName2OptionConfig As DevClassLib.ClassConfig.TYPE_Config
    ''' <summary>
    ''' Read from yobi18 of PhoneNameOption, or from the slot field of PhoneName2Option in
    ''' department mode, and limited to 0–100; any other value becomes 0.
    ''' </summary>
    Private FixCol As Integer = 0
    ''' <summary>
    ''' Parsed column settings, one per PhoneName config row and in the same order, so index ii here
    ''' matches PhoneName(ii) and, in department mode, the ii-th PhoneName2 row.
    ''' </summary>
    Private PhoneNameInfo() As PhoneNameInfo_Type
    ''' <summary>
    ''' Highest Pos among used columns, capped at 654; the grid gets PhoneCols + 1 columns, the
    ''' extra one at index PhoneCols holding the record index.
    ''' </summary>
    Private PhoneCols As Integer
    Private EditPassword As String = ""
    Private Authenticated As Boolean = False
    Private Color_Search As Color
    Private Color_Back1 As Color
    Private Color_Back2 As Color
    ''' <summary>
    ''' Comma-separated mask list copied from yobi41 of the key-search form's config and passed to
    ''' ClassPhone only in department mode.
    ''' </summary>
    Private MaskStatus As String = ""
    ''' <summary>
    ''' Offset of the hidden record-index column from PhoneCols; with 0, the index sits in column
    ''' PhoneCols, the one after the last configured column.
    ''' </summary>
    Private Const COL_RecIdx As Integer = 0     '一覧画面：レコードindex


    '△ フォーム設定記録項目

    '∇ DB関連
    Private HiKg As String
    Private HiKan As String
    ''' <summary>
    ''' Shared ADODB connection passed to ClassDB.DB_Connect before each write in Save_ChangeRec,
    ''' TargetCell_Replace and bulk delete, and to DB_Disconnect after it.
    ''' </summary>
    Private cnn As Connection
    Private lstrSQL As String
    '△ DB関連

    Private R_DispType As String = ""                     '職種選択
    Private R_SearchText() As String                      'フリーワード検索作成用
    Private R_SearchBuilding As String = ""               '施設検索作成用
    Private R_SearchFloor As String = ""                  '部屋検索作成用
    Private R_SearchFloorTbl() As String                  '部屋検索対象テーブル作成用
    Private IsAndSearch As Boolean = False          'フリーワード検索用
    Private SagyouHeight As Integer = Screen.PrimaryScreen.WorkingArea.Height      '作業領域の高さ
    Private SagyouWidth As Integer = Screen.PrimaryScreen.WorkingArea.Width        '作業領域の幅

    '∇ 設定読込項目
    '一覧画面情報
    Private MeisaiGrid_RowHeight As Integer
    Private MeisaiGrid_FontName As String
    Private MeisaiGrid_FontSize As Decimal
    Private MeisaiGrid_ColColor As String
    Private MeisaiGrid_BulkChangeColor As String
    Private MeisaiCol_Arrangement() As Integer
    ''' <summary>
    ''' Minimum form size from the config, defaulting to 400 high and 900 wide, applied in InitForm
    ''' once DataIn has read them.
    ''' </summary>
    Private Form_MinHeight As Integer
    Private Form_MinWidth As Integer
    '△ 設定読込項目

    Public Sub New(ByVal proc As String, ByVal userCode As String, Optional ByVal optPass As String = "", Optional ByVal optName As String = "管理者", Optional ByVal optNo As String = "0", Optional ByVal optMode As String = "", Optional ByVal optData As String = "")
        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()
        R_Proc = proc           'MAIN（起動メニュー）／DEPART（部門個別メニュー）
        R_UserCode = userCode
        R_DepartPass = optPass  'パスワード
        R_DepartName = optName  '部門名
        ' 履歴選択（1-15：保存）の場合のみ設定、上記以外は未設定のまま
        If IsNumeric(optNo) Then
            If Val(optNo) > 0 AndAlso Val(optNo) <= 15 Then
                R_ConfigNumber = CInt(optNo)
            End If
        End If
        R_DisplayOptionMode = optMode   '表示オプション 0：管理番号 1：施設 2：施設＋部屋
        R_DisplayOptionData = optData   '施設、部屋
    End Sub

    ''' <summary>
    ''' Builds the whole screen through InitForm, which may close the form again when no column
    ''' settings or records are found; the clipboard is emptied afterwards.
    ''' </summary>
    Private Sub Me_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Call InitForm()
        Clipboard.Clear()
    End Sub
    ''' <summary>
    ''' Flg_Shown stays False through loading so the SelectedIndexChanged handlers of
    ''' Cmb_DispScaling, CmbFilter and CmbField do nothing while InitForm sets their values.
    ''' </summary>
    Private Sub Me_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Shown
        Flg_Shown = True
    End Sub
    ''' <summary>
    ''' Cancel is True on entry only when closing is already being refused, as when row validation
    ''' fails; the user can then drop the unsaved row and close, or keep the form open.
    ''' </summary>
    Private Sub Me_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
        '未更新のレコードがある場合は警告表示
        If e.Cancel Then
            If MessageBox.Show("入力中のレコードの修正を破棄して終了しますか？", "修了確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                e.Cancel = False
            Else
                e.Cancel = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Saves form state through Local_Unload, then clears the MainProc reference to this form.
    ''' </summary>
    Private Sub Me_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles MyBase.FormClosed
        Call Local_Unload()
        MainProc.cPhoneRecListEdit = Nothing
    End Sub
    ''' <summary>
    ''' A left edge between -1 and -99 is set to 0 before the form and the current scale text are
    ''' handed to ClassCommon.All_UNload; -100 or further left is kept.
    ''' </summary>
    Public Sub Local_Unload()
        Dim classCommon As New DevClassLib.ClassCommon
        If Left < 0 AndAlso Left > -100 Then Left = 0
        Call classCommon.All_UNload(Me, r_scale, "", "", 0, 0, 0, 0, 0, 0, "")
    End Sub
    ''' <summary>
    ''' Order matters: stored size and scale come first, then DataIn loads the column settings
    ''' MeisaiGrid_Disp needs; the form is shown only if column settings and at least one record
    ''' exist, otherwise the user is told and the form closes while still hidden.
    ''' </summary>
    Private Sub InitForm()
        Cursor.Current = Cursors.WaitCursor
        Me.Visible = False
        ' 画面タイトルに、起動されたプロシージャ名（操作名）を表示する。
        Me.Text = "一覧入力 【" & R_DepartName & "】"

        ' タイトル得失情報を取得して、フォームサイズ及び位置を復元する。
        Dim scaleText As String = ""
        Dim classCommon As New DevClassLib.ClassCommon()
        ' All_load restores size and position and returns saved text in scaleText, whose first
        ' |-separated element is the scale.
        Call classCommon.All_load(Me, Nothing, "", scaleText, "", "", 0, 0, 0, 0, 0, 0, "")

        '画面の初期位置を LEFT=2、TOP=2 とする。
        If Top = -1 And Left = -1 Then
            Top = 2
            Left = 2
        End If

        ' 表示拡大率の選択メニューを初期化する。
        Cmb_DispScaling.Items.Clear()
        ' Sixteen entries from 50% to 200% in steps of 10: ii = 0 gives 50%, ii = 15 gives 200%.
        For ii As Integer = 0 To 15
            Cmb_DispScaling.Items.Add(Trim(ii * 10 + 50) & "%")
        Next

        ' 保存情報の先頭項目より「表示拡大率」を復元する。
        Dim w_argScaleFind As Integer
        ' The integer overload of GetSplitData takes element 0: saved text "120|…" yields 120 and
        ' the scale "120%"; anything outside 50–200, including an empty or unparsable value (Val
        ' gives 0), falls back to 100.
        w_argScaleFind = Val(GetSplitData(0, scaleText, "|"))
        If w_argScaleFind < 50 OrElse w_argScaleFind > 200 Then
            w_argScaleFind = 100
        End If
        r_scale = CStr(w_argScaleFind) & "%"
        Cmb_DispScaling.Text = r_scale
        Call CmbFilter_Init()
        PnlReplace.Visible = False

        ' DataIn must run before MinimumSize is set, since it reads Form_MinWidth and
        ' Form_MinHeight from the config.
        Call DataIn()
        '最小サイズ設定
        Me.MinimumSize = New Size(Form_MinWidth, Form_MinHeight)
        If PhoneName_Cnt < 0 Then
            MessageBox.Show("電話帳項目データがありません。処理を終了します。", "設定読込", MessageBoxButtons.OK, MessageBoxIcon.Error)
            '閉じる
            Me.Close()
        ElseIf PhoneRec_Cnt < 1 Then
            Dim w_message As String = ""
            ' Department mode names the department in the message; the other mode reports a failed
            ' read, since PhoneRec_Cnt is 0 both for an empty result and for a failed query.
            If R_Proc = "Depart" Then
                w_message = "「" & R_DepartName & "」部門の電話帳レコードは存在しません。"
            Else
                w_message = "電話帳レコードを読み込めませんでした。"
            End If
            Try
                Me.TopMost = True
                Me.TopMost = False
            Catch ex As Exception
            End Try
            MessageBox.Show(w_message & "処理を終了します。", "一覧入力 - レコード読込", MessageBoxButtons.OK, MessageBoxIcon.Error)
            '閉じる
            Me.Close()
        Else
            ' Columns, rows and filters are built while the form is still hidden; it becomes
            ' visible only after the grid is filled.
            Call MeisaiGrid_Disp("Init")
            Me.Visible = True
            Cursor.Current = Cursors.Default
        End If
    End Sub
    ''' <summary>
    ''' The labels here are the exact texts PhoneRec_Read switches on; setting index 0 during load
    ''' reads nothing, because the change handler waits for Flg_Shown.
    ''' </summary>
    Private Sub CmbFilter_Init()
        '職種フィルター
        CmbFilter.Items.Clear()
        CmbFilter.Items.AddRange(New Object() {"全表示", "医師", "看護師", "コメディカル", "事務"})
        CmbFilter.SelectedIndex = 0
    End Sub
    '一覧表示用データを読み込む
    Private Sub DataIn()
        '部門独自設定の列設定を反映
        Call Select_Config_PhoneName()
        '一覧入力設定読込処理（電話帳キーサーチのマスクステータス設定を含む） 
        Call Select_Config_PhoneRecListEdit()
        ' The search and replace boxes take the grid's configured font name but keep their own
        ' size; this needs Select_Config_PhoneRecListEdit to have run first.
        TxtBefore.Font = New Drawing.Font(MeisaiGrid_FontName, TxtBefore.Font.Size)
        TxtAfter.Font = New Drawing.Font(MeisaiGrid_FontName, TxtAfter.Font.Size)
        '一覧記録読込処理
        Me.Text = "一覧入力 【" & R_DepartName & "】 - 全表示"
        ' The first load always uses 全表示, matching CmbFilter's index 0.
        Call PhoneRec_Read("全表示")
    End Sub
    '一覧用データ読込
    Public Sub PhoneRec_Read(dispType As String)
        Dim classPhone As New DevClassLib.ClassPhone
        ' readFormat starts at 10 and is replaced by 104 for 全表示 or 143 for a job type; any other
        ' text keeps 10 and sets no job key.
        Dim readFormat As Integer = 10
        'キー検索情報セット
        classPhone.KeyAndOr = "OR"
        ' Department mode narrows the query to R_DepartName and passes MaskStatus; otherwise both
        ' keys are emptied so all departments are read.
        If R_Proc = "Depart" Then
            classPhone.KeyMaskStatus = MaskStatus   'カンマ区切りのマスク項目（「,電話帳,部屋」など）
            classPhone.KeyD_Phone.M01_Depart = R_DepartName
        Else
            classPhone.KeyMaskStatus = ""
            classPhone.KeyD_Phone.M01_Depart = ""
        End If
        ' Sort order comes from the key-search form's ListEdit order string, so that form must
        ' exist when this runs.
        classPhone.KeyOrderBy = MainProc.cPhoneKeySearch.OrderByString(PhoneKeySearch.OrderByIdx.ListEdit)
        Select Case dispType
            Case "全表示"
                readFormat = 104
            Case "医師"
                readFormat = 143
                classPhone.KeyD_Phone.M01_Occupation = "医師"
            Case "看護師"
                readFormat = 143
                classPhone.KeyD_Phone.M01_Occupation = "看護師"
            Case "コメディカル"
                readFormat = 143
                ' The key text for コメディカル is "コメデ", not the label shown in the combo.
                classPhone.KeyD_Phone.M01_Occupation = "コメデ"
            Case "事務"
                readFormat = 143
                classPhone.KeyD_Phone.M01_Occupation = "事務"
            Case "薬剤師"
                readFormat = 143
                classPhone.KeyD_Phone.M01_Occupation = "薬剤師"
        End Select
        ' The count is reset first so a failed read leaves 0 records rather than the previous
        ' count; PhoneRec itself is not resized then, but nothing past index PhoneRec_Cnt - 1 is
        ' shown.
        PhoneRec_Cnt = 0
        If classPhone.PhoneGetRows(readFormat) = "OK" Then
            PhoneRec_Cnt = classPhone.GetRecordCount()
            ' When the query succeeds with zero rows, ReDim to -1 gives an empty array and the
            ' loop below does not run.
            ReDim PhoneRec(PhoneRec_Cnt - 1)
            For ii As Integer = 0 To PhoneRec_Cnt - 1
                PhoneRec(ii) = classPhone.Get_Back_Phone(CShort(ii))
            Next
        End If
        StatusMessage.Text = PhoneRec_Cnt & "件"
    End Sub
    '一覧表示処理
    Private Sub MeisaiGrid_Disp(mode As String)

        ' The grid stays hidden while it is rebuilt and is shown near the end; "Init" also
        ' rebuilds columns, headers, the field combo and the filter state, while any other mode
        ' only reloads rows into the existing columns.
        MeisaiGridView.Hide()
        Dim cntrow As Integer = 0       'レコードindex

        If mode = "Init" Then
            MeisaiGridView.AllowUserToDeleteRows = False
            ' Mono's grid moves a current cell while its columns are cleared and throws, so none is current.
            MeisaiGridView.CurrentCell = Nothing
            MeisaiGridView.Columns.Clear()
            MeisaiGridView.Rows.Clear()
            MeisaiGridView.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter ' 列ヘッダーセルのコンテンツ配置
            MeisaiGridView.RowHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.True        '行ヘッダーセル内のコンテンツ折り返し表示
            MeisaiGridView.RowHeadersWidth = 52                             ' 行ヘッダ幅の設定
            MeisaiGridView.EnableHeadersVisualStyles = False                '列・行のスタイルを変更できるフラグ
            MeisaiGridView.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
            MeisaiGridView.RowsDefaultCellStyle.BackColor = Color_Back1
            MeisaiGridView.AlternatingRowsDefaultCellStyle.BackColor = Color_Back2     'グリッドの交互に連続する行のセルのデフォルトの配色

            'ヘッダー設定 
            MeisaiGridView.ColumnCount = PhoneCols + 1
            ' Column index is Pos - 1: a setting with Pos 3 and width 100 at 120% becomes column
            ' 2, 120 pixels wide; entries with Use 0 (Pos 999) get no column.
            For ii As Integer = 0 To PhoneName_Cnt - 1
                If PhoneNameInfo(ii).Use = 1 Then
                    MeisaiGridView.Columns(PhoneNameInfo(ii).Pos - 1).Width = PhoneNameInfo(ii).Width * (Val(r_scale) / 100)
                    MeisaiGridView.Columns(PhoneNameInfo(ii).Pos - 1).HeaderText = PhoneNameInfo(ii).Title
                    ' EditMode 1 alone makes a column editable; any other value makes it read-only
                    ' with gray text.
                    If PhoneNameInfo(ii).EditMode = 1 Then
                        MeisaiGridView.Columns(PhoneNameInfo(ii).Pos - 1).ReadOnly = False 'True:編集禁止　False:編集可能
                    Else
                        MeisaiGridView.Columns(PhoneNameInfo(ii).Pos - 1).ReadOnly = True 'True:編集禁止　False:編集可能
                        MeisaiGridView.Columns(PhoneNameInfo(ii).Pos - 1).DefaultCellStyle.ForeColor = Color.Gray
                    End If
                    ' Alignment 16, 32 and 64 map to left, center and right; right alignment is
                    ' also what makes SortCompare sort the column as numbers. Other values keep
                    ' the default alignment.
                    Select Case PhoneNameInfo(ii).Alignment
                        Case 16
                            MeisaiGridView.Columns(PhoneNameInfo(ii).Pos - 1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                        Case 32
                            MeisaiGridView.Columns(PhoneNameInfo(ii).Pos - 1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                        Case 64
                            MeisaiGridView.Columns(PhoneNameInfo(ii).Pos - 1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    End Select
                End If
            Next

            MeisaiGridView.Font = New Drawing.Font(MeisaiGrid_FontName, (MeisaiGrid_FontSize * (Val(r_scale) / 100)))
            MeisaiGridView.AllowUserToDeleteRows = False ' ユーザーはデータグリッドビュー上の行を削除できない
            MeisaiGridView.AllowUserToAddRows = False
            MeisaiGridView.AllowUserToResizeRows = False ' ユーザーはデータグリッドビューの行のサイズを変更できない
            MeisaiGridView.MultiSelect = False
            ' Column PhoneCols is the hidden record-index column written for each row below;
            ' edits, replace, delete and highlight read it to reach PhoneRec.
            MeisaiGridView.Columns(PhoneCols).Visible = False
            MeisaiGridView.Columns(PhoneCols).ReadOnly = True    'Hideを設定してしまうとコピーペーストを禁止できないため、ReadOnly設定を追加する

            '一括置換項目選択部
            CmbField.Items.Clear()
            ' Lists header texts of columns 0 to ColumnCount-2, leaving out the hidden index
            ' column, so a combo index equals a grid column index for TargetCell_SetColor,
            ' TargetCell_Replace and SetFieldNameList.
            For ii As Integer = 0 To MeisaiGridView.ColumnCount - 2
                CmbField.Items.Add(MeisaiGridView.Columns(ii).HeaderText)
            Next
            If CmbField.Items.Count > 0 Then
                CmbField.SelectedIndex = 0
            End If

            ' Rebuilding the columns resets every column filter to Off.
            Call Filter_Init()

        End If

        '行数設定（ヘッダー設定後の行数設定で一瞬列データが操作できなくなる不具合回避のため行数設定前に列設定を行う）
        Try
            ' Setting the count to zero first drops all existing rows, so no values or styles
            ' carry over from the previous list. Mono keeps the current cell of removed rows, so it
            ' is cleared first.
            MeisaiGridView.CurrentCell = Nothing
            MeisaiGridView.RowCount = 0
            MeisaiGridView.RowCount = PhoneRec_Cnt
            Application.DoEvents()
        Catch ex As Exception
        End Try
        '行数設定（機動の遅いPCのため、最大1秒空き時間に行数設定完了を待つ）
        Try
            ' Re-sets RowCount up to ten times, 100 ms apart, until it equals PhoneRec_Cnt; the
            ' loop leaves at the first check when the count already matches, and an exception ends
            ' the wait silently.
            For ii As Integer = 0 To 9
                If MeisaiGridView.RowCount = PhoneRec_Cnt Then Exit For
                MeisaiGridView.RowCount = PhoneRec_Cnt
                Threading.Thread.Sleep(100)
                Application.DoEvents()
            Next
        Catch ex As Exception
        End Try

        cntrow = 0
        ' With no used columns the rows stay empty; PhoneCols > 0 is required before any cell is
        ' written.
        If PhoneCols > 0 Then
            Dim classPhone As New DevClassLib.ClassPhone
            ' Row cntrow receives record ll, so right after loading row i shows PhoneRec(i); the
            ' index written to the hidden column keeps this link once sorting reorders the rows.
            For ll As Integer = 0 To PhoneRec_Cnt - 1
                MeisaiGridView.Rows(cntrow).Height = MeisaiGrid_RowHeight * (Val(r_scale) / 100)
                For ii As Integer = 0 To PhoneName_Cnt - 1
                    If PhoneNameInfo(ii).Use = 1 Then
                        ' ClassPhone.GetFieldData picks the record field by the configured
                        ' FieldName, so the cell text follows the PhoneName settings.
                        MeisaiGridView(PhoneNameInfo(ii).Pos - 1, cntrow).Value = classPhone.GetFieldData(PhoneNameInfo(ii).FieldName, PhoneRec(ll))
                    End If
                Next
                MeisaiGridView(PhoneCols + COL_RecIdx, cntrow).Value = ll    'レコードindex
                cntrow += 1
            Next
        End If
        If mode = "Init" AndAlso PhoneCols = 0 Then
            MeisaiGridView.RowHeadersVisible = False
        End If
        ' Mono makes the first cell current when the rows are made, and CellEnter starts an edit on it while
        ' it is still empty; that edit is cancelled so its empty text is not written over the value, and no
        ' cell is current after drawing.
        MeisaiGridView.CancelEdit()
        MeisaiGridView.CurrentCell = Nothing

        MeisaiGridView.Show()
        PnlFilter.Hide()

        ' Reapplies any active column filters to the freshly loaded rows; after an "Init" rebuild
        ' all filters are Off, so every row stays visible.
        If PhoneRec_Cnt > 0 Then Call PhoneRec_Filter()     ' フィルター処理

    End Sub
    '検索文字ボックス処理
    Private Sub Text_Before_KeyDown(sender As Object, e As KeyEventArgs) Handles TxtBefore.KeyDown

        ' Enter runs the search and, when the replace panel is open, moves focus to the
        ' replacement box so a second Enter triggers the replace through Text_After_KeyDown.
        If e.KeyCode = Keys.Enter Then
            Call TargetCell_SetColor()
            If PnlReplace.Visible Then
                TxtAfter.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Leaving the search box with non-blank text re-runs the search so the highlighting matches
    ''' the text last typed; a blank box leaves the previous highlighting.
    ''' </summary>
    Private Sub Text_Before_LostFocus(sender As Object, e As EventArgs) Handles TxtBefore.LostFocus
        If Trim(TxtBefore.Text) <> "" Then
            Call TargetCell_SetColor()
        End If
    End Sub
    '置換文字ボックス処理
    Private Sub Text_After_KeyDown(sender As Object, e As KeyEventArgs) Handles TxtAfter.KeyDown

        If e.KeyCode = Keys.Enter Then
            ' Enter in the replacement box takes the same path as the replace button.
            BtnReplace.PerformClick()
        End If
    End Sub
    'フィールド名一覧の選択位置を取得
    Private Function GetNameIndex(colIdx As Integer) As Integer

        ' Maps a grid column to its PhoneNameInfo entry by Pos = column + 1: column 2 matches the
        ' entry with Pos 3. Returns -1 for the hidden index column or a column with no setting;
        ' the first match wins.
        GetNameIndex = -1
        For ii As Integer = 0 To PhoneName_Cnt - 1
            If PhoneNameInfo(ii).Pos = colIdx + 1 Then
                GetNameIndex = ii
                Exit For
            End If
        Next

    End Function
    '一覧のセル選択イベント
    Private Sub MeisaiGridView1_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles MeisaiGridView.CellEnter
        ' Only columns whose setting has EditMode 1 go further; the IME mode follows InputMode (0
        ' on, anything else off) and the cell enters edit mode at once with its text selected.
        Try
            Dim w_nameIdx = GetNameIndex(e.ColumnIndex)
            If w_nameIdx < 0 Then Exit Sub
            If PhoneNameInfo(w_nameIdx).EditMode <> 1 Then Exit Sub
            'IME入力モード設定変更
            If PhoneNameInfo(w_nameIdx).InputMode = 0 Then  '0：日本語入力(IME)に切り替える
                MeisaiGridView.ImeMode = ImeMode.[On]
            Else                                                    'PhoneNameInfo(w_nameIdx).InputMode = 1：日本語入力(IME)を使用しない
                MeisaiGridView.ImeMode = ImeMode.[Off]
            End If
            MeisaiGridView.CurrentCell = MeisaiGridView.Rows(e.RowIndex).Cells(e.ColumnIndex)
            MeisaiGridView.BeginEdit(True)
        Catch ex As Exception
            MessageBox.Show("Error:" & ex.Message, "CellEnter", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    'ヘッダークリック時はCurrentCellを外す
    Private Sub MeisaiGridView_ColumnHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles MeisaiGridView.ColumnHeaderMouseClick
        ' Leaves no cell current, which ends any cell edit when a column header is clicked.
        MeisaiGridView.CurrentCell = Nothing
    End Sub
    'レコード番号の印字
    Private Sub MeisaiGridView_RowPostPaint(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowPostPaintEventArgs) Handles MeisaiGridView.RowPostPaint
        ' Draws the 1-based display position, not the record index, into the row header,
        ' right-aligned within the header width less 4 pixels; the row style's font and color are
        ' used when set, otherwise the grid's.
        Dim flags As TextFormatFlags = TextFormatFlags.Right Or TextFormatFlags.VerticalCenter

        '行番号用の矩形を作成
        Dim rect As Rectangle = New Rectangle(e.RowBounds.Location.X, e.RowBounds.Location.Y, MeisaiGridView.RowHeadersWidth - 4, e.RowBounds.Height)

        System.Windows.Forms.TextRenderer.DrawText(e.Graphics, (e.RowIndex + 1).ToString(), If(e.InheritedRowStyle.Font, CType(sender, DataGridView).Font), rect, If(e.InheritedRowStyle.ForeColor.IsEmpty, CType(sender, DataGridView).ForeColor, e.InheritedRowStyle.ForeColor), flags)
    End Sub
    ''' <summary>
    ''' Saves the whole row through Save_ChangeRec when it is dirty; a failed save (a non-numeric
    ''' serial number) cancels so the row keeps focus. Leaving while the close button is the active
    ''' control skips the save, so pending edits are dropped.
    ''' </summary>
    Private Sub MeisaiGridView_RowValidating(ByVal sender As Object, ByVal e As DataGridViewCellCancelEventArgs) Handles MeisaiGridView.RowValidating
        Try
            Dim dgv1 As DataGridView = CType(sender, DataGridView)
            '新しい行ならば、コミットは行わない
            If e.RowIndex = dgv1.NewRowIndex Then
                Exit Sub
            End If
            'もし行が編集されていなければ、コミットは行わない
            If dgv1.IsCurrentRowDirty Then
                If Me.ActiveControl.Name <> BtnClose.Name Then
                    If Not Save_ChangeRec(e.RowIndex) Then
                        e.Cancel = True
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("Error:" & ex.Message, "RowValidating", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ' Mono raises no RowValidating and keeps no dirty state, so there a cell is saved when its edit ends changed.
    Private EditStartValue As String = ""
    Private Sub MeisaiGridView_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles MeisaiGridView.CellBeginEdit
        ' Captures the cell text before editing; CStr of an empty cell gives an empty string, so a
        ' cell left blank does not count as changed.
        EditStartValue = CStr(MeisaiGridView(e.ColumnIndex, e.RowIndex).Value)
    End Sub
    Private Sub MeisaiGridView_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles MeisaiGridView.CellEndEdit
        ' Saves only this cell when its text differs from the value at edit start; ?. keeps a
        ' missing ActiveControl from throwing, and edits ending while the close button is active
        ' are not saved.
        If CStr(MeisaiGridView(e.ColumnIndex, e.RowIndex).Value) <> EditStartValue AndAlso Me.ActiveControl?.Name <> BtnClose.Name Then Save_ChangeRec(e.RowIndex, e.ColumnIndex)
    End Sub
    Private Sub MeisaiGridView_SortCompare(ByVal sender As Object, ByVal e As DataGridViewSortCompareEventArgs) Handles MeisaiGridView.SortCompare
        Try
            ' A numeric sort puts "9" before "10", which a text comparison would reverse; "abc"
            ' and "" both compare as 0 and end up together.
            If MeisaiGridView.Columns(e.Column.Index).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight Then
                ' Right-aligned columns are sorted as numbers, with empty or non-numeric text
                ' counting as 0, while other columns keep the default text comparison.
                e.SortResult = Val(Convert.ToString(e.CellValue1)).CompareTo(Val(Convert.ToString(e.CellValue2)))
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show("Error:" & ex.Message, "SortCompare", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    'セル選択時にはメニューを消す
    Private Sub MeisaiGridView_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles MeisaiGridView.CellMouseDown

        ' A press on a cell ends the multi-selection started by 全選択 and points the search column
        ' combo at the clicked column; a row-header press passes -1, which clears the combo's
        ' selection.
        If MeisaiGridView.MultiSelect Then MeisaiGridView.MultiSelect = False
        Call SetFieldNameList(e.ColumnIndex)

    End Sub
    Private Sub MeisaiGridView_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles MeisaiGridView.CellMouseClick

        ' Right-click on a row header (column -1) opens the record menu for that row; on a column
        ' header (row -1) it opens the select-all menu at the corner, a hint on the job-type
        ' column while a job filter is chosen, or the filter panel under the header. Right-clicks
        ' on data cells do nothing; other buttons only move the search column.
        If e.Button = MouseButtons.Right Then
            If e.RowIndex >= 0 Then
                'アクティブ設定（－１はヘッダーのため除外）
                If e.ColumnIndex = -1 Then
                    Try
                        MeisaiGridView.CurrentCell = MeisaiGridView.Item(0, e.RowIndex)
                    Catch ex As Exception
                    End Try
                    ' The clicked display row travels in MenuPhone.Tag; MenuPhone_ItemClicked
                    ' reads the record index from that row's hidden column, so a sort before the
                    ' click does not matter.
                    MenuPhone.Tag = CStr(e.RowIndex)
                    '削除メニュー分岐処理
                    MenuPhone.Items.Clear()
                    ' Department mode offers only 修正; add, reference-add, delete and bulk delete
                    ' appear only in the other mode.
                    If R_Proc = "Depart" Then
                        MenuPhone.Items.Add("修正")
                    Else
                        MenuPhone.Items.Add("追加")
                        MenuPhone.Items.Add("参照追加")
                        MenuPhone.Items.Add("修正")
                        MenuPhone.Items.Add("削除")
                        MenuPhone.Items.Add(New System.Windows.Forms.ToolStripSeparator())
                        MenuPhone.Items.Add("一括削除")
                    End If
                    'メニュー位置
                    MenuPhone.Show(Cursor.Position)
                End If
            Else
                If e.ColumnIndex = -1 Then      '全選択メニュー
                    MenuPhone.Items.Clear()
                    MenuPhone.Items.Add("全選択")
                    MenuPhone.Show(Cursor.Position)
                ElseIf e.ColumnIndex = PhoneNameInfo(ColOccupation).Pos - 1 AndAlso CmbFilter.Text <> "全表示" Then
                    MessageBox.Show("ここから職種列の絞り込みを行う場合は、事前に左上の職種選択欄で「全表示」を選択してください。", "絞込処理", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    ' The panel is placed at the bottom-left corner of the clicked header cell,
                    ' given in grid coordinates.
                    Dim w_rect As Rectangle = MeisaiGridView.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, False)
                    Call Filter_Create(e.ColumnIndex, w_rect.Location.X, w_rect.Location.Y + w_rect.Size.Height)
                End If
            End If
        Else
            Call SetFieldNameList(e.ColumnIndex)
        End If
    End Sub
    ' Mono raises CellMouseClick for data cells only; clicks on the headers and the corner are passed on here.
    Private Sub MeisaiGridView_MouseClick(sender As Object, e As MouseEventArgs) Handles MeisaiGridView.MouseClick
        Dim ht As DataGridView.HitTestInfo = MeisaiGridView.HitTest(e.X, e.Y)
        Select Case ht.Type
            Case DataGridViewHitTestType.ColumnHeader, DataGridViewHitTestType.RowHeader, DataGridViewHitTestType.TopLeftHeader
                MeisaiGridView_CellMouseClick(sender, New DataGridViewCellMouseEventArgs(ht.ColumnIndex, ht.RowIndex, e.X, e.Y, e))
        End Select
    End Sub
    'メニュー選択
    Private Sub MenuPhone_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles MenuPhone.ItemClicked
        ' rowidx is the display row saved in Tag by the row-header menu; it stays -1 only while
        ' Tag has never been set.
        Dim rowidx As Integer = -1
        If MenuPhone.Tag IsNot Nothing Then rowidx = Val(MenuPhone.Tag)
        MenuPhone.Hide()

        Select Case e.ClickedItem.Text
            Case "全選択"
                'MenuPhone結果：全選択
                MeisaiGridView.MultiSelect = True
                '全行選択（フォーカスが無いとレコード選択にならない）
                MeisaiGridView.Focus()
                MeisaiGridView.SelectAll()
            Case "一括削除"
                '見える行数（表示件数）カウント
                Dim cntrow As Integer = 0
                ' Only visible rows are counted and deleted, so the column filters decide what a
                ' bulk delete removes: of 120 loaded rows with 8 passing the filters, 8 records
                ' are marked.
                For rro As Integer = 0 To MeisaiGridView.RowCount - 1
                    If MeisaiGridView.Rows(rro).Visible Then
                        cntrow += 1
                    End If
                Next

                If cntrow >= 1 Then
                    If MessageBox.Show("現在表示中の" & CStr(cntrow) & "件のレコードを削除します。よろしいですか？", "一括削除", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.No Then Exit Sub
                    'MenuPhone結果：見える行のphoneidxを取り出して削除
                    Dim cntDel As Integer = 0       '削除完了件数

                    ' ∇ データーベース OPEN
                    Try
                        Dim classDB As New DevClassLib.ClassDB

                        classDB.DB_Connect(cnn, HiKg, HiKan)

                        Dim delSql As String              '削除用SQL
                        Dim rowidxDel As Integer
                        For rowidxDel = 0 To MeisaiGridView.RowCount - 1
                            If MeisaiGridView.Rows(rowidxDel).Visible Then
                                Dim phoneidx As Integer = Val(MeisaiGridView.Rows(rowidxDel).Cells(PhoneCols).Value) '一覧のレコードindex→原本レコードindex変換
                                ' Deletion is logical: delflg becomes '9' for the record behind
                                ' the row's hidden index, with single quotes in the key doubled;
                                ' the updates in this form require delflg '0', so a marked record
                                ' no longer receives them.
                                delSql = "UPDATE M01_Phone SET delflg = '9' WHERE recordkey = '" & Replace(PhoneRec(phoneidx).M01_RecordKey, "'", "''") & "'"
                                cnn.Execute(delSql)
                                cntDel += 1
                            End If
                        Next

                        classDB.DB_Disconnect(cnn)

                        MessageBox.Show(CStr(cntDel) & "件のレコードを削除しました。", "一括削除", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Catch ex As Exception
                        ' On an error part-way, the message gives how many of the visible rows had
                        ' already been executed before the failure.
                        MessageBox.Show("レコードを削除できませんでした。（" & cntrow & " 件中 " & cntDel & " 件完了）" & vbNewLine & ex.Message, "一括削除", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                    ' △ データーベース CLOSE

                    Call Phone_Redisp()

                End If
            Case "追加", "修正", "削除", "参照追加"
                '右クリックメニュー処理
                Dim recIdx As Integer = -1
                Try
                    ' A row without a readable index leaves recIdx at -1, and nothing opens.
                    ' "追加" also needs a clicked row, even though it passes no key.
                    recIdx = Val(MeisaiGridView.Item(PhoneCols + COL_RecIdx, rowidx).Value)
                Catch ex As Exception
                    recIdx = -1
                End Try

                ' The clicked item decides the mode passed to PhoneDetail; 追加 sends an empty key
                ' while the other three send the record key of the row's PhoneRec entry.
                If recIdx <> -1 Then
                    Dim w_mode As String
                    TargetRecordKey = ""
                    Select Case (e.ClickedItem.Text)
                        Case "追加"
                            w_mode = "Add"
                        Case "参照追加"
                            w_mode = "RefAdd"
                            TargetRecordKey = PhoneRec(recIdx).M01_RecordKey            '参照追加の場合参照データキーを格納
                        Case "修正"
                            w_mode = "Upd"
                            TargetRecordKey = PhoneRec(recIdx).M01_RecordKey
                        Case "削除"
                            w_mode = "Del"
                            TargetRecordKey = PhoneRec(recIdx).M01_RecordKey
                        Case Else
                            Exit Sub
                    End Select
                    Cursor.Current = Cursors.WaitCursor
                    '古いフォームの解放
                    If Not MainProc.cPhoneDetail Is Nothing Then
                        MainProc.cPhoneDetail.Close()
                    End If
                    MainProc.cPhoneDetail = New PhoneDetail(w_mode, R_UserCode, "", "")
                    MainProc.cPhoneDetail.TargetPhone = TargetRecordKey
                    AddHandler MainProc.cPhoneDetail.FormClosed, AddressOf Phone_DetailInputClose
                    MainProc.cPhoneDetail.Show()
                    Cursor.Current = Cursors.Default
                End If
            Case Else
                Exit Sub
        End Select

    End Sub
    '個人詳細入力フォーム閉じられた時
    Private Sub Phone_DetailInputClose(sender As Object, e As FormClosedEventArgs)

        ' ResultMode from the closed PhoneDetail decides the refresh: Add and Update reload the
        ' list and select the affected record by key, Delete only reloads, and any other value
        ' changes nothing.
        Dim sender2 As PhoneDetail = CType(sender, PhoneDetail)
        Dim resultMode As String = sender2.ResultMode
        Dim targetPhone As String = sender2.TargetPhone

        Select Case resultMode
            Case "Add"
                'トップへスクロールするメソッドがないため再表示する
                Call Phone_Redisp()
                Call PhoneRec_Hilight(targetPhone)
            Case "Update"
                Call Phone_Redisp()
                Call PhoneRec_Hilight(targetPhone)
            Case "Delete"
                Call Phone_Redisp()
        End Select

    End Sub
    '目的の行にスクロールする
    Private Sub PhoneRec_Hilight(targetCode As String)
        ' Scans display rows, resolving each through its hidden index, and selects the first whose
        ' record key equals targetCode; it scrolls only when that row is visible but off screen. A
        ' key not found selects nothing, and errors are ignored.
        Try
            Dim phoneidx As Integer
            For rro As Integer = 0 To MeisaiGridView.RowCount - 1
                phoneidx = Val(MeisaiGridView.Item(PhoneCols + COL_RecIdx, rro).Value) '一覧のレコードindex→原本レコードindex変換
                If PhoneRec(phoneidx).M01_RecordKey = targetCode Then
                    MeisaiGridView.Rows(rro).Selected = True
                    If MeisaiGridView.Rows(rro).Visible AndAlso Not MeisaiGridView.Rows(rro).Displayed Then
                        MeisaiGridView.FirstDisplayedScrollingRowIndex = rro
                    End If
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
    'レコード更新保存処理
    'DataGridView.IsCurrentRowDirty で更新データを判断
    '  （処理）：MeisaiGridView_RowValidating 、 dgv1.IsCurrentRowDirty
    Private Function Save_ChangeRec(rowIdx As Integer, Optional colIdx As Integer = -1) As Boolean

        ' A negative row returns False without touching the database. For colIdx -1 every writable
        ' cell of the row is collected, otherwise only that cell; a non-numeric value in a
        ' serialno field stops the whole save with False before anything is written.
        If rowIdx < 0 Then Exit Function
        Cursor.Current = Cursors.WaitCursor

        Dim phoneidx As Integer
        Dim cellText As String
        Dim lstrParam As String = ""                    'テーブルデータ変数化操作

        Dim nameIdx As Integer

        ' The hidden column holds the PhoneRec index, so a sorted grid still updates the right
        ' record.
        phoneidx = Val(MeisaiGridView.Rows(rowIdx).Cells(PhoneCols + COL_RecIdx).Value)
        Data_PhoneRec = PhoneRec(phoneidx)   '名称が変わっている場合はセットし直し必要！！「DevClassLib.ClassPhone.Type_Phone」に変数名を追加した場合にはセットし直し必要！！

        If colIdx = -1 Then
            For Each w_dgc As DataGridViewCell In MeisaiGridView.Rows(rowIdx).Cells
                ' The hidden index column is read-only, so it never enters the SET list;
                ' GetNameIndex also skips columns without a setting.
                If w_dgc.ReadOnly = False Then
                    cellText = If(w_dgc.Value Is Nothing, "", w_dgc.Value.ToString)
                    nameIdx = GetNameIndex(w_dgc.ColumnIndex)
                    If nameIdx >= 0 Then
                        Dim w_fieldName As String = PhoneNameInfo(nameIdx).FieldName.ToLower
                        If w_fieldName = "serialno" AndAlso Not IsNumeric(cellText) Then
                            '対象データ：シリアル番号は数値のみ入力可能
                            MessageBox.Show("「" & PhoneNameInfo(nameIdx).Title & "」は数値で入力してください。", "入力データチェック", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Return False
                        End If
                        If lstrParam <> "" Then lstrParam = lstrParam & ","
                        ' Builds "FIELD = 'value'" pairs joined by commas, with single quotes
                        ' doubled: the text O'Neil is written as 'O''Neil'.
                        lstrParam = lstrParam & GetCorrectFieldName(PhoneNameInfo(nameIdx).FieldName) & " = '" & Replace(cellText, "'", "''") & "'"

                    End If
                End If
            Next
        Else
            Dim w_dgc As DataGridViewCell = MeisaiGridView.Rows(rowIdx).Cells(colIdx)
            cellText = If(w_dgc.Value Is Nothing, "", w_dgc.Value.ToString)
            nameIdx = GetNameIndex(w_dgc.ColumnIndex)
            If nameIdx >= 0 Then
                Dim w_fieldName As String = PhoneNameInfo(nameIdx).FieldName.ToLower
                If w_fieldName = "serialno" AndAlso Not IsNumeric(cellText) Then
                    '対象データ：シリアル番号は数値のみ入力可能
                    MessageBox.Show("「" & PhoneNameInfo(nameIdx).Title & "」は数値で入力してください。", "入力データチェック", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                End If
                lstrParam = GetCorrectFieldName(PhoneNameInfo(nameIdx).FieldName) & " = '" & Replace(cellText, "'", "''") & "'"

            End If
        End If

        ' ∇ データーベース OPEN
        Dim classDB As New DevClassLib.ClassDB

        classDB.DB_Connect(cnn, HiKg, HiKan)
        lstrSQL = "UPDATE M01_Phone SET " & lstrParam
        ' Every save also stamps the current time, R_UserCode and this machine's host name.
        lstrSQL += ",updatedate     = '" & Format(Now, "yyyy/MM/dd HH:mm:ss") & "'"
        lstrSQL += ",updateid       = '" & Replace(R_UserCode, "'", "''") & "'"
        lstrSQL += ",updateterminal = '" & System.Net.Dns.GetHostName() & "'"

        ' Only a record with delflg '0' is updated, so one already marked deleted stays as it is.
        lstrSQL += " WHERE delflg   = '0'"
        lstrSQL += " AND   recordkey = '" & Replace(Data_PhoneRec.M01_RecordKey, "'", "''") & "'"
        cnn.Execute(lstrSQL)

        classDB.DB_Disconnect(cnn)
        ' △ データーベース CLOSE

        StatusMessage.Text = "No " & CStr(1 + rowIdx) & " (" & PhoneRec(phoneidx).M01_PhoneBook & ")のレコードを更新しました。"
        ' Re-reads the saved record into PhoneRec so later saves and key lookups use the stored
        ' values; the grid cells themselves are not rewritten.
        Call Reload_ChangeRec(phoneidx)
        Return True

    End Function
    '更新後のレコードを再読込み
    Private Sub Reload_ChangeRec(recIdx As Integer)
        ' Reads with readFormat 2 and only the record key set; on a failed read PhoneRec(recIdx)
        ' keeps its previous contents.
        If recIdx >= 0 Then
            'キー検索情報セット
            Dim classPhone As New DevClassLib.ClassPhone
            Dim readFormat As Integer = 2

            classPhone.KeyD_Phone.M01_RecordKey = PhoneRec(recIdx).M01_RecordKey
            If classPhone.PhoneGetRows(readFormat) = "OK" Then
                PhoneRec(recIdx) = classPhone.Get_Back_Phone(0)
            End If
        End If

    End Sub
    'SQL用フィールド名の取得
    Private Function GetCorrectFieldName(fieldName As String) As String

        ' Fields that ClassPhone keeps in yobi columns (inputperson in yobi31 ...) are written there.
        Dim w_classPhone As New DevClassLib.ClassPhone
        Dim w_rec As DevClassLib.ClassPhone.Type_Phone = Nothing
        ' A cleared record has the field set to a tab by SetFieldData; if the tab lands in
        ' M01_Yobi at index n, the SQL column becomes "yobi" & n, otherwise the configured name is
        ' used.
        w_classPhone.PhoneClear(w_rec)
        w_classPhone.SetFieldData(fieldName.Trim, w_rec, vbTab)
        If Array.IndexOf(w_rec.M01_Yobi, vbTab) >= 0 Then fieldName = "yobi" & Array.IndexOf(w_rec.M01_Yobi, vbTab)
        ' The name is upper-cased and trimmed, so "serialno" becomes "SERIALNO"; "memo" and
        ' "check" become "[MEMO]" and "[CHECK]", bracketed as quoted identifiers.
        GetCorrectFieldName = fieldName.ToUpper.Trim
        Select Case GetCorrectFieldName
            Case "CHECK", "MEMO"
                GetCorrectFieldName = "[" & GetCorrectFieldName & "]"   'CHECKとMEMOは[]でくくる
        End Select

    End Function
    '一覧画面：拡大率変更
    Private Sub Cmb_DispScaling_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cmb_DispScaling.SelectedIndexChanged

        ' Ignored until the form is shown, since InitForm sets the combo text itself; afterwards a
        ' new scale rebuilds the grid in "Init" mode, which also resets every column filter.
        If Flg_Shown Then
            r_scale = Cmb_DispScaling.Text
            Call MeisaiGrid_Disp("Init")
        End If
    End Sub
    '一覧画面：対象レコードの文字検索並びに色変更（検索時"Search"(デフォルト）、初期化"Clear")
    Private Function TargetCell_SetColor(Optional mode As String = "Search") As Integer
        TargetCell_SetColor = 0
        Dim findRowCount As Integer = 0
        Dim targetRowIdx As Integer = -1
        Select Case mode
            Case "Search"

                ' Search first clears the previous highlighting by calling itself in Clear mode.
                Call TargetCell_SetColor("Clear")
                Dim searchIdx As Integer = CmbField.SelectedIndex
                Dim serchCol As String = CmbField.Text
                Dim serchTxt As String = TxtBefore.Text
                ' With no column selected the function returns 0 and leaves the status text as it
                ' was.
                If searchIdx < 0 Then Exit Function
                For ii As Integer = 0 To MeisaiGridView.RowCount - 1
                    Dim findRow As Boolean = False
                    ' Hidden rows are skipped, so only rows passing the column filters are
                    ' highlighted and counted.
                    If MeisaiGridView.Rows(ii).Visible Then
                        Dim cellVal2 As DataGridViewCell = MeisaiGridView.Rows(ii).Cells(searchIdx)    '検査対象のセルデータ
                        'コメント：テキストが空(null)の場合空白として検索する
                        Dim txtVal2 As String = If(cellVal2.Value Is Nothing, "", cellVal2.Value.ToString)
                        ' An empty search text matches only empty cells; otherwise ChkExact
                        ' chooses whole-text equality or a substring test. For "3F", a cell "3F"
                        ' matches both ways, "13F東" only when ChkExact is off.
                        If serchTxt = "" Then
                            If txtVal2 = "" Then findRow = True
                        Else
                            If ChkExact.Checked Then
                                If txtVal2 = serchTxt Then findRow = True
                            Else
                                If txtVal2.Contains(serchTxt) Then findRow = True
                            End If
                        End If

                        If findRow Then
                            findRowCount += 1
                            If findRowCount = 1 Then targetRowIdx = ii
                            cellVal2.Style.BackColor = Color_Search
                        End If
                    End If
                Next
                ' Scrolls so the first match in display order is at the top.
                If targetRowIdx >= 0 Then
                    If MeisaiGridView.Rows(targetRowIdx).Visible Then MeisaiGridView.FirstDisplayedScrollingRowIndex = targetRowIdx   'スクロールで最初に検出されたものを表示
                End If
                If findRowCount = 0 Then
                    StatusMessage.Text = "【" & serchCol & "】に「" & serchTxt & "」は見つかりません。"
                Else
                    StatusMessage.Text = "【" & serchCol & "】検索結果「" & serchTxt & "」：" & findRowCount & "件"
                End If

            ' Clear restores the alternating colors by display position: even rows get the
            ' RowsDefaultCellStyle color, odd rows the alternating one; cells not in the search
            ' color keep theirs.
            Case "Clear"
                '検索色の初期化
                For ii As Integer = 0 To MeisaiGridView.RowCount - 1
                    For Each c1 As DataGridViewCell In MeisaiGridView.Rows(ii).Cells
                        If c1.Style.BackColor = Color_Search Then
                            If c1.RowIndex Mod 2 = 0 Then
                                c1.Style.BackColor = MeisaiGridView.RowsDefaultCellStyle.BackColor
                            Else
                                c1.Style.BackColor = MeisaiGridView.AlternatingRowsDefaultCellStyle.BackColor  'グリッドの交互に連続する行のセルのデフォルトの配色
                            End If
                        End If
                    Next
                Next
        End Select
        ' The number of matching rows is returned; TargetCell_Replace shows it as the count to
        ' confirm.
        Return findRowCount

    End Function
    '置換処理（TargetCell_SetColorを呼び出し後処理）
    Private Function TargetCell_Replace() As Integer

        TargetCell_Replace = 0

        ' CmbField's index is also the grid column index. Read-only columns and identical search
        ' and replace texts are rejected before any search.
        Dim replaceIdx As Integer = CmbField.SelectedIndex
        If replaceIdx < 0 Then Exit Function
        Dim replaceCol As String = CmbField.Text
        If MeisaiGridView.Columns(replaceIdx).ReadOnly Then
            MessageBox.Show("【" & replaceCol & "】は変更できません。", "置換", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Function
        End If
        Dim serchTxt As String = TxtBefore.Text
        Dim replaceTxt As String = TxtAfter.Text
        If serchTxt = replaceTxt Then
            MessageBox.Show("検索文字と置換先が同じです。", "置換", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Function
        End If
        ' Runs the search so the rows about to change are highlighted and counted for the
        ' confirmation message.
        Dim findRowCount As Integer = TargetCell_SetColor()

        If findRowCount = 0 Then
            MessageBox.Show("【" & replaceCol & "】に「" & serchTxt & "」は見つかりません。", "置換", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Function
        End If

        Dim message As String = "【" & replaceCol & "】列の置換を行います。"
        message = message & vbCrLf & "置換内容：「" & serchTxt & "」→「" & replaceTxt & "」"
        message = message & vbCrLf & "置換件数：" & CStr(findRowCount) & "件"
        message = message & vbCrLf & "※部分一致の場合、一致した部分のみ置き換えます。"

        If MessageBox.Show(message, "置換", MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) = DialogResult.Cancel Then
            Exit Function
        End If

        Dim counter As Integer = 0          '更新成功件数（カウンター）

        findRowCount = 0                    '対象数
        Dim findRow As Boolean              '対象行判定
        Dim cellVal2 As DataGridViewCell    '検査対象のセルデータ
        Dim textVal2 As String              '検査対象のセル値
        Dim dataidx As Integer              '検査対象のレコードindex
        Dim fieldName As String             '実項目名
        Dim lstrParam As String             'SQL変数

        Dim classDB As New DevClassLib.ClassDB

        Dim rowLabel As String = ""
        Cursor.Current = Cursors.WaitCursor
        Try
            ' One connection serves the whole loop; each matching visible row gets its own UPDATE,
            ' is rewritten on screen and is re-read into PhoneRec.
            classDB.DB_Connect(cnn, HiKg, HiKan)
            For ii As Integer = 0 To MeisaiGridView.RowCount - 1
                rowLabel = CStr(1 + ii) & "行目"
                findRow = False
                If MeisaiGridView.Rows(ii).Visible Then

                    cellVal2 = MeisaiGridView.Rows(ii).Cells(replaceIdx)    '検査対象のセルデータ
                    'コメント：テキストが空(null)の場合、条件は空白
                    textVal2 = If(cellVal2.Value Is Nothing, "", cellVal2.Value.ToString)
                    If serchTxt = "" Then
                        If textVal2 = "" Then findRow = True
                    Else
                        ' The same test as TargetCell_SetColor, so the rows replaced are the rows
                        ' counted. An empty search text matches only empty cells.
                        If If(ChkExact.Checked, textVal2 = serchTxt, textVal2.Contains(serchTxt)) Then findRow = True
                    End If

                    If findRow Then
                        findRowCount += 1

                        dataidx = Val(MeisaiGridView.Rows(ii).Cells(PhoneCols).Value)
                        Data_PhoneRec = PhoneRec(dataidx)   '名称が変わっている場合はセットし直し必要！！「DevClassLib.ClassPhone.Type_Phone」に変数名を追加した場合にはセットし直し必要！！
                        rowLabel &= ", シリアル番号 " & Data_PhoneRec.M01_SerialNo & " (" & Data_PhoneRec.M01_PhoneBook & ")"
                        '置換操作（部分一致の場合、一致した部分をすべて置き換える）
                        If textVal2 = "" Then
                            textVal2 = replaceTxt
                        Else
                            textVal2 = textVal2.Replace(serchTxt, replaceTxt)
                        End If
                        'SQL用フィールド名設定
                        fieldName = GetCorrectFieldName(PhoneNameInfo(GetNameIndex(replaceIdx)).FieldName)

                        lstrParam = fieldName & " = '" & Replace(textVal2, "'", "''") & "'"

                        '実際の更新
                        lstrSQL = "UPDATE M01_Phone SET " & lstrParam
                        lstrSQL += " WHERE delflg   = '0'"
                        lstrSQL += " AND   recordkey = '" & Replace(Data_PhoneRec.M01_RecordKey, "'", "''") & "'"
                        cnn.Execute(lstrSQL)

                        '画面表示
                        MeisaiGridView.Rows(ii).Cells(replaceIdx).Value = textVal2 '画面表示

                        '更新後のレコードを再読込み
                        Call Reload_ChangeRec(dataidx)
                        '更新件数カウントアップ
                        counter += 1
                    End If
                End If
            Next

            ' ∇ データーベース CLOSE
            classDB.DB_Disconnect(cnn)
            ' △ データーベース CLOSE

        Catch ex As Exception
            ' An error stops the loop; the message names the row being processed (display row,
            ' serial number and phone book) and the count already updated is returned.
            MessageBox.Show(rowLabel & "の更新中にエラーがありました。" & vbCrLf & ex.Message, "置換", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return counter
        Finally
            Cursor.Current = Cursors.Default
        End Try

        StatusMessage.Text = CStr(counter) & "件のレコードを更新しました。"

        Return counter

    End Function
    '列設定読込処理
    Private Sub Select_Config_PhoneName()

        Dim w_classConfig As New DevClassLib.ClassConfig
        Dim readIdxName As Integer

        ' PhoneName rows give the base layout: value is the field name, yobi1 the title, yobi2 the
        ' width, yobi3 the input mode, yobi4 the alignment, yobi5 the edit mode and yobi18 the
        ' position.
        PhoneName_Cnt = 0
        w_classConfig.KeyD_Config.M90_configname = "PhoneName"          'seacrchKey.Name : キー名設定
        ' When this read fails PhoneName_Cnt stays 0, PhoneCols becomes 0 and the grid gets no
        ' configured columns.
        If w_classConfig.ConfigSelect(14, w_classConfig.KeyD_Config, "") <> "NG" Then
            PhoneName_Cnt = w_classConfig.GetRecordCount()
            ReDim PhoneName(PhoneName_Cnt - 1)
            ReDim PhoneNameInfo(PhoneName_Cnt - 1)
            For readIdxName = 0 To PhoneName_Cnt - 1
                PhoneName(readIdxName) = w_classConfig.Get_Back_Config(CShort(readIdxName))
                With PhoneNameInfo(readIdxName)
                    .Number = Convert.ToInt32(PhoneName(readIdxName).M90_number)
                    .FieldName = PhoneName(readIdxName).M90_value.Trim()
                    .Title = PhoneName(readIdxName).M90_yobi1.Trim()
                    .Width = Val(PhoneName(readIdxName).M90_yobi2)
                    .InputMode = Val(PhoneName(readIdxName).M90_yobi3)
                    .Alignment = Val(PhoneName(readIdxName).M90_yobi4)
                    .EditMode = Val(PhoneName(readIdxName).M90_yobi5)
                    .Pos = Val(PhoneName(readIdxName).M90_yobi18)
                    ' Pos 999 is the only value that marks an entry unused.
                    .Use = If(.Pos <> 999, 1, 0)
                End With
            Next

        End If

        w_classConfig.KeyD_Config.M90_configname = "PhoneNameOption"    'seacrchKey.Name : キー名設定
        If w_classConfig.ConfigSelect(15, w_classConfig.KeyD_Config, "") = "NG" Then
            Call w_classConfig.ConfigClear(PhoneNameOptionConfig)
        Else
            PhoneNameOptionConfig = w_classConfig.Get_Back_Config(0)
        End If

        With PhoneNameOptionConfig
            ' Outside 0–100 or non-numeric, yobi18 is reset to 0 before FixCol is set: "120" and
            ' "x" both give 0, "5" gives 5.
            If Not IsNumeric(.M90_yobi18) OrElse Val(.M90_yobi18) < 0 OrElse Val(.M90_yobi18) > 100 Then
                .M90_yobi18 = 0
            End If
            FixCol = CInt(.M90_yobi18)
        End With

        ' ＜項目設定：Pos（表示位置）の再設定＞
        If R_Proc = "Depart" Then

            Dim PhoneName2_Cnt As Integer = 0
            Dim PhoneName2 As DevClassLib.ClassConfig.TYPE_Config
            Dim idxName As Integer = 0

            ' ＜項目設定２：Pos（表示位置）の再設定＞
            w_classConfig.KeyD_Config.M90_configname = "PhoneName2"          'seacrchKey.Name : キー名設定
            ' PhoneName2 rows are matched to PhoneName rows by position and field name; a row
            ' beyond the PhoneName count or with another field name is counted in idxName and
            ' skipped, and matched rows take Pos and EditMode from the slot chosen by
            ' R_ConfigNumber.
            If w_classConfig.ConfigSelect(14, w_classConfig.KeyD_Config, "") <> "NG" Then
                PhoneName2_Cnt = w_classConfig.GetRecordCount()
                For readIdxName = 0 To PhoneName2_Cnt - 1
                    PhoneName2 = w_classConfig.Get_Back_Config(CShort(readIdxName))
                    ' ＜項目設定１と項目設定２を照合する＞
                    If readIdxName >= PhoneName.Length OrElse PhoneNameInfo(readIdxName).FieldName <> PhoneName2.M90_value.Trim() Then
                        idxName += 1
                    Else
                        With PhoneNameInfo(readIdxName)
                            ' Slot n reads Pos from yobi(3n+1) and EditMode from yobi(3n+2): slot
                            ' 1 uses yobi4/yobi5, slot 2 yobi7/yobi8, slot 15 yobi46/yobi47. With
                            ' no slot (-1) every matched column gets Pos 999 and is hidden.
                            Select Case R_ConfigNumber
                                Case 1
                                    .Pos = Val(PhoneName2.M90_yobi4)
                                    .EditMode = Val(PhoneName2.M90_yobi5)
                                Case 2
                                    .Pos = Val(PhoneName2.M90_yobi7)
                                    .EditMode = Val(PhoneName2.M90_yobi8)
                                Case 3
                                    .Pos = Val(PhoneName2.M90_yobi10)
                                    .EditMode = Val(PhoneName2.M90_yobi11)
                                Case 4
                                    .Pos = Val(PhoneName2.M90_yobi13)
                                    .EditMode = Val(PhoneName2.M90_yobi14)
                                Case 5
                                    .Pos = Val(PhoneName2.M90_yobi16)
                                    .EditMode = Val(PhoneName2.M90_yobi17)
                                Case 6
                                    .Pos = Val(PhoneName2.M90_yobi19)
                                    .EditMode = Val(PhoneName2.M90_yobi20)
                                Case 7
                                    .Pos = Val(PhoneName2.M90_yobi22)
                                    .EditMode = Val(PhoneName2.M90_yobi23)
                                Case 8
                                    .Pos = Val(PhoneName2.M90_yobi25)
                                    .EditMode = Val(PhoneName2.M90_yobi26)
                                Case 9
                                    .Pos = Val(PhoneName2.M90_yobi28)
                                    .EditMode = Val(PhoneName2.M90_yobi29)
                                Case 10
                                    .Pos = Val(PhoneName2.M90_yobi31)
                                    .EditMode = Val(PhoneName2.M90_yobi32)
                                Case 11
                                    .Pos = Val(PhoneName2.M90_yobi34)
                                    .EditMode = Val(PhoneName2.M90_yobi35)
                                Case 12
                                    .Pos = Val(PhoneName2.M90_yobi37)
                                    .EditMode = Val(PhoneName2.M90_yobi38)
                                Case 13
                                    .Pos = Val(PhoneName2.M90_yobi40)
                                    .EditMode = Val(PhoneName2.M90_yobi41)
                                Case 14
                                    .Pos = Val(PhoneName2.M90_yobi43)
                                    .EditMode = Val(PhoneName2.M90_yobi44)
                                Case 15
                                    .Pos = Val(PhoneName2.M90_yobi46)
                                    .EditMode = Val(PhoneName2.M90_yobi47)
                                Case Else
                                    .Pos = 999
                                    .EditMode = 0
                            End Select
                            .Use = If(.Pos <> 999, 1, 0)
                        End With
                    End If
                Next
                ' A missing PhoneName2 keeps the PhoneName layout and only warns; mismatches are
                ' reported with their count after all rows are processed.
                If PhoneName2_Cnt = 0 Then
                    MessageBox.Show("列情報(PhoneName2)がありません。マスタ設定を確認してください。", "列情報取得", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ElseIf idxName > 0 Then
                    MessageBox.Show("列情報(PhoneName、PhoneName2)のマージエラー。マスタ設定を確認してください。" & vbCrLf & "不一致行：" & idxName & "件", "列情報取得", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End If

            '部門のオプション列
            w_classConfig.KeyD_Config.M90_configname = "PhoneName2Option"
            If w_classConfig.ConfigSelect(15, w_classConfig.KeyD_Config, "") = "NG" Then
                Call w_classConfig.ConfigClear(PhoneName2OptionConfig)
            Else
                PhoneName2OptionConfig = w_classConfig.Get_Back_Config(0)
            End If
            ' The same slot numbering picks FixCol from PhoneName2Option (slot n reads
            ' yobi(3n+1)), overriding the PhoneNameOption value; with no slot rec stays empty, so
            ' FixCol becomes 0.
            With PhoneName2OptionConfig
                Dim rec As String = ""
                Select Case R_ConfigNumber
                    Case 1
                        rec = .M90_yobi4
                    Case 2
                        rec = .M90_yobi7
                    Case 3
                        rec = .M90_yobi10
                    Case 4
                        rec = .M90_yobi13
                    Case 5
                        rec = .M90_yobi16
                    Case 6
                        rec = .M90_yobi19
                    Case 7
                        rec = .M90_yobi22
                    Case 8
                        rec = .M90_yobi25
                    Case 9
                        rec = .M90_yobi28
                    Case 10
                        rec = .M90_yobi31
                    Case 11
                        rec = .M90_yobi34
                    Case 12
                        rec = .M90_yobi37
                    Case 13
                        rec = .M90_yobi40
                    Case 14
                        rec = .M90_yobi43
                    Case 15
                        rec = .M90_yobi46
                End Select
                If Not IsNumeric(rec) OrElse Val(rec) < 0 OrElse Val(rec) > 100 Then
                    rec = 0
                End If
                FixCol = CInt(rec)
            End With
        End If

        w_classConfig = Nothing

        ' PhoneCols must be computed after all Pos overrides, because MeisaiGrid_Disp sizes the
        ' grid from it.
        PhoneCols = GetUseCols()

    End Sub
    ''' <summary>
    ''' Counts grid columns as the highest used Pos, not the number of used entries: used positions
    ''' 1, 3 and 7 give 7, leaving grid columns 1, 3, 4 and 5 without a setting.
    ''' </summary>
    Private Function GetUseCols() As Integer

        GetUseCols = 0
        For ii As Integer = 0 To PhoneName_Cnt - 1
            If PhoneNameInfo(ii).Use = 1 Then
                If PhoneNameInfo(ii).Pos > GetUseCols Then GetUseCols = PhoneNameInfo(ii).Pos
            End If
        Next
        If GetUseCols > 654 Then GetUseCols = 654       '列数上限は654（DataGridViewの仕様による）

    End Function

    '一覧入力設定読込処理
    Private Sub Select_Config_PhoneRecListEdit(Optional ByVal w_diviceChange As String = "")

        ' Reads the key-search form's config directly, so that form must exist before this one
        ' loads; MaskStatus comes from its yobi41.
        PhoneKeySearchConfig = MainProc.cPhoneKeySearch.PhoneKeySearchConfig
        With PhoneKeySearchConfig
            MaskStatus = .M90_yobi41.Trim
        End With
        Dim w_classConfig As New DevClassLib.ClassConfig
        w_classConfig.KeyD_Config.M90_configname = "PhoneRecListEdit"          'seacrchKey.Name : キー名設定
        ' w_diviceChange is passed through to ConfigSelect; DataIn calls this with the default
        ' empty text.
        If w_classConfig.ConfigSelect(15, w_classConfig.KeyD_Config, w_diviceChange) = "NG" Then   '機器チェンジのキー移動用として「w_diviceChange」を設定
            Call w_classConfig.ConfigClear(PhoneRecListEditConfig)
        Else
            PhoneRecListEditConfig = w_classConfig.Get_Back_Config(0)
        End If
        With PhoneRecListEditConfig
            '一覧画面情報：一覧の行高さ
            If Not IsNumeric(.M90_yobi2) OrElse CInt(.M90_yobi2) <= 0 Then
                .M90_yobi2 = "21"
            End If
            MeisaiGrid_RowHeight = CInt(.M90_yobi2)
            '一覧画面情報：一覧のフォント種類
            If .M90_yobi3.Trim = "" Then
                .M90_yobi3 = "Meiryo UI"
            End If
            MeisaiGrid_FontName = .M90_yobi3.Trim
            '一覧画面情報：一覧のフォントサイズ
            If Not IsNumeric(.M90_yobi4) OrElse CSng(.M90_yobi4) <= 0 Then
                .M90_yobi4 = "9.75"
            End If
            MeisaiGrid_FontSize = CSng(.M90_yobi4)
            '一覧画面情報：フォーム最小高さ
            If Not IsNumeric(.M90_yobi5) OrElse CInt(.M90_yobi5) <= 0 Then
                .M90_yobi5 = "400"
            End If
            Form_MinHeight = CInt(.M90_yobi5)
            '一覧画面情報：フォーム最小幅
            If Not IsNumeric(.M90_yobi6) OrElse CInt(.M90_yobi6) <= 0 Then
                .M90_yobi6 = "900"
            End If
            Form_MinWidth = CInt(.M90_yobi6)
            '一覧画面情報：色設定：検索時指定セルバックグラウンド
            If .M90_yobi7.Trim = "" Then
                .M90_yobi7 = "Orange"
            End If
            Color_Search = ColorTranslator.FromHtml(.M90_yobi7.Trim)
            '一覧画面情報：色設定：一覧セルバックグラウンド1
            If .M90_yobi8.Trim = "" Then
                .M90_yobi8 = "#F0FFFF"
            End If
            Color_Back1 = ColorTranslator.FromHtml(.M90_yobi8.Trim)
            '一覧画面情報：色設定：一覧セルバックグラウンド2
            If .M90_yobi9.Trim = "" Then
                .M90_yobi9 = "#C0FFFF"
            End If
            Color_Back2 = ColorTranslator.FromHtml(.M90_yobi9.Trim)
        End With

        w_classConfig = Nothing
    End Sub
    'アイテムから値を検索
    Private Function GetSplitData(targetKey As String, srcString As String, Optional delimiter As String = "|") As String

        ' Treats the text as key|value pairs and returns the value of the first key matching
        ' without regard to case: "Scale|120|Pos|3" with "pos" gives "3". An odd trailing element
        ' is ignored, and no match gives "".
        GetSplitData = ""
        Dim srcArray() As String = srcString.Split(delimiter)
        Dim searchNo As Integer = srcArray.Length \ 2
        If searchNo > 0 Then
            For ii As Integer = 0 To searchNo - 1
                If srcArray(ii * 2).ToLower = targetKey.ToLower Then
                    GetSplitData = srcArray(ii * 2 + 1)
                    Exit For
                End If
            Next
        End If

    End Function
    'インデックスから値を検索
    Private Function GetSplitData(targetIndex As Integer, srcString As String, Optional delimiter As String = "|") As String

        ' Returns element targetIndex of the split text, or "" when the index is past the end:
        ' "120|L|T" with 0 gives "120", with 5 gives ""; a negative index throws inside the Try
        ' and also gives "".
        GetSplitData = ""
        Try
            Dim srcArray() As String = srcString.Split(delimiter)
            Dim searchNo As Integer = srcArray.Length
            If targetIndex < searchNo Then
                GetSplitData = srcArray(targetIndex)
            End If
        Catch ex As Exception
        End Try

    End Function
    '置換
    Private Sub BtnReplace_Click(sender As Object, e As EventArgs) Handles BtnReplace.Click
        Call TargetCell_Replace()
    End Sub
    '置換ボックス表示/非表示
    Private Sub LblRepShow_Click(sender As Object, e As EventArgs) Handles LblRepShow.Click
        ' Opening the panel only shows it; the search text and highlighting stay as they were.
        PnlReplace.Show()
        TxtAfter.Focus()
    End Sub
    Private Sub LblRepClose_Click(sender As Object, e As EventArgs) Handles LblRepClose.Click
        ' Closing the replace panel also removes the search highlighting and empties the
        ' replacement text; the search text stays.
        PnlReplace.Hide()
        Call TargetCell_SetColor("Clear")
        TxtAfter.Text = ""
    End Sub
    '項目選択
    Private Sub SetFieldNameList(colIdx As Integer)

        ' Points CmbField at the clicked column; an index outside the combo's range throws and is
        ' ignored, leaving the selection unchanged.
        Try
            CmbField.SelectedIndex = colIdx
        Catch ex As Exception
            'Verとデータ数に依存するため、エラーになってもスキップさせ操作優先
        End Try

    End Sub
    Private Sub BtnSearch_Click(sender As Object, e As EventArgs) Handles BtnSearch.Click

        TargetCell_SetColor()

    End Sub
    ''' <summary>
    ''' Toggling exact match re-runs a non-empty search at once.
    ''' </summary>
    Private Sub ChkExact_Click(sender As Object, e As EventArgs) Handles ChkExact.Click
        If TxtBefore.Text <> "" Then
            TargetCell_SetColor()
        End If
    End Sub
    '全件表示・職種検索部門
    Private Sub CmbFilter_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CmbFilter.SelectedIndexChanged
        '選択文字列の解除
        CmbFilter.SelectionLength = 0
        ' Reloading waits for Flg_Shown, so CmbFilter_Init setting index 0 during load reads
        ' nothing.
        If Flg_Shown Then
            Call OccupationFilter(CmbFilter.Text)
        End If
    End Sub
    ''' <summary>
    ''' Reloads from the database with the job type currently in CmbFilter, keeping the column
    ''' filters.
    ''' </summary>
    Private Sub Phone_Redisp()
        Call OccupationFilter(CmbFilter.Text)
    End Sub
    Private Sub OccupationFilter(searchText As String)
        ' Moving the current cell first ends any edit in progress, so a pending change is
        ' validated before the rows are replaced; the error is ignored when the grid has fewer
        ' than two columns.
        Try
            If MeisaiGridView.RowCount > 0 Then MeisaiGridView.CurrentCell = MeisaiGridView.Item(1, 0)
        Catch ex As Exception
        End Try

        If MeisaiGridView.MultiSelect Then MeisaiGridView.MultiSelect = False
        R_DispType = searchText
        Me.Text = "一覧入力 【" & R_DepartName & "】 - " & searchText
        Cursor.Current = Cursors.WaitCursor

        ' Reads the records, clears old highlighting, then refills the existing columns in
        ' "Filter" mode so the column filters are reapplied to the new rows.
        Call PhoneRec_Read(R_DispType)
        Call TargetCell_SetColor("Clear")
        Call MeisaiGrid_Disp("Filter")
        Try
            ' Setting and then clearing the current cell leaves the grid scrolled to the top-left
            ' with no cell current.
            If MeisaiGridView.RowCount > 0 Then MeisaiGridView.CurrentCell = MeisaiGridView.Item(0, 0)   ' 一番左上へ移動
        Catch ex As Exception
        End Try
        MeisaiGridView.CurrentCell = Nothing
        Cursor.Current = Cursors.Default
    End Sub
    '×ボタン
    Private Sub BtnClose_Click(sender As Object, e As EventArgs) Handles BtnClose.Click
        Me.Close()
    End Sub
    Private Sub CmbField_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CmbField.SelectedIndexChanged

        ' After load, the IME mode of both the search and the replace box follows the selected
        ' column's InputMode; columns without a setting leave it unchanged.
        If Flg_Shown Then
            Try
                'IME入力モード設定変更
                Dim w_nameIdx = GetNameIndex(CmbField.SelectedIndex)
                If w_nameIdx < 0 Then Exit Sub
                If PhoneNameInfo(w_nameIdx).InputMode = 0 Then  '0：日本語入力(IME)に切り替える
                    TxtBefore.ImeMode = ImeMode.[On]
                Else                                                    'PhoneNameInfo(w_nameIdx).InputMode = 1：日本語入力(IME)を使用しない
                    TxtBefore.ImeMode = ImeMode.[Off]
                End If
                TxtAfter.ImeMode = TxtBefore.ImeMode
            Catch ex As Exception
            End Try
        End If

    End Sub

    '列クリックソート後、検索結果の先頭行を表示
    Private Sub MeisaiGridView_Sorted(sender As Object, e As EventArgs) Handles MeisaiGridView.Sorted
        ' After a sort the highlighted cells have moved; the grid scrolls to the first row, in the
        ' new order, whose cell in the search column still has the search color. With no column
        ' selected, index -1 throws and is ignored.
        Try
            Dim searchIdx As Integer = CmbField.SelectedIndex
            For ii As Integer = 0 To MeisaiGridView.RowCount - 1
                If MeisaiGridView.Rows(ii).Cells(searchIdx).Style.BackColor = Color_Search Then
                    MeisaiGridView.FirstDisplayedScrollingRowIndex = ii
                    Exit For     'スクロールで最初に検出されたものを表示
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Opens the checkbox filter for one column: the panel is placed under the clicked header, kept
    ''' within the grid's width and stretched to the grid's bottom, and a placeholder node shows
    ''' while Filter_TreeViewItems collects the values. FilterCreate stays True while nodes are
    ''' added, so FilterTreeView_NodeMouseClick ignores clicks until the list is complete. Every
    ''' node starts checked, whatever was selected before.
    ''' </summary>
    Private Sub Filter_Create(targetcol As Integer, xGridView As Integer, yGridView As Integer)

        FilterCreate = True
        FilterCol = targetcol
        Cursor.Current = Cursors.WaitCursor
        PnlFilter.Location = New Point(xGridView + MeisaiGridView.Left, yGridView + MeisaiGridView.Top)
        If PnlFilter.Right > MeisaiGridView.Width Then PnlFilter.Left = MeisaiGridView.Width - PnlFilter.Width
        PnlFilter.Height = MeisaiGridView.Height - yGridView - 2
        With FilterTreeView
            .Height = PnlFilter.Height - FilterTreeView.Top - 6
            .Nodes.Clear()
            .Nodes.Add("一覧作成中...")
            .Refresh()
        End With
        BtnFilterDisp.Enabled = True
        PnlFilter.Show()
        Call Filter_TreeViewItems(FilterCol)
        With FilterTreeView
            .Visible = False
            .Nodes.Clear()
            .CheckBoxes = True
            .Scrollable = True
            For ii As Integer = 0 To TreeViewCnt - 1
                .Nodes.Add(TreeViewItems(ii))
                .Nodes(ii).Checked = True
            Next
            .Visible = True
            .Scrollable = False
            .Scrollable = True
        End With
        FilterCreate = False
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Filter state of one grid column. Index 0 of the item and check arrays is the select-all
    ''' entry. The Init arrays and count are filled only while FilterStatus is Off, that is, when
    ''' the column's filter is first opened, and keep that full list so Filter_DispProc can tell
    ''' whether the current selection still covers it.
    ''' </summary>
    Private Structure FilterColumn_Type
        Dim FilterInitItem() As String
        Dim FilterInitItemCount As Integer
        Dim FilterInitCheck() As Boolean
        Dim FilterItem() As String
        Dim FilterItemCount As Integer
        Dim FilterCheck() As Boolean
        Dim FilterStatus As String          ' On or Off
        ''' <summary>
        ''' Resets to one empty item, count 0 and status Off; Filter_Init calls it for every column
        ''' when the grid is rebuilt.
        ''' </summary>
        Public Sub Clear()
            FilterInitItem = {""}
            FilterInitItemCount = 0
            ReDim FilterInitCheck(0)
            FilterItem = {""}
            FilterItemCount = 0
            ReDim FilterCheck(0)
            FilterStatus = "Off"
        End Sub
    End Structure
    ''' <summary>
    ''' True while a filter list is being built; it starts True and Filter_Create sets it back to
    ''' False when done.
    ''' </summary>
    Private FilterCreate As Boolean = True
    ''' <summary>
    ''' One entry per grid column, indexed by column number and sized by Filter_Init.
    ''' </summary>
    Private FilterColumn() As FilterColumn_Type
    ''' <summary>
    ''' Column whose filter panel is open; the apply and clear buttons act on it.
    ''' </summary>
    Private FilterCol As Integer
    ''' <summary>
    ''' Node texts for the open filter: TV_AllSelect first, then the sorted distinct values, then
    ''' TV_Space when blank cells exist; TreeViewCnt counts them.
    ''' </summary>
    Private TreeViewItems() As String
    Private TreeViewCnt As Integer
    ''' <summary>
    ''' Index into PhoneNameInfo of the last setting whose field is occupation; stays 0 when none
    ''' matches.
    ''' </summary>
    Private ColOccupation As Integer
    ''' <summary>
    ''' FiltercolIBColor is used when a filter selects its full list again; FiltercolCBColor and
    ''' FiltercolCFColor, green background and white text, mark a header whose filter narrows the
    ''' rows.
    ''' </summary>
    Private FiltercolIBColor As Color = Color.Empty
    Private FiltercolIFColor As Color = Color.Black
    Private FiltercolCBColor As Color = Color.ForestGreen
    Private FiltercolCFColor As Color = Color.White
    ''' <summary>
    ''' Text of node 0; Filter_DispProc starts at index 1 so it is never a value to match.
    ''' </summary>
    Private Const TV_AllSelect As String = "（すべて選択）"
    ''' <summary>
    ''' Stands for blank cells in the list and is turned back into an empty string when rows are
    ''' matched.
    ''' </summary>
    Private Const TV_Space As String = "（空白）"

    ''' <summary>
    ''' Shows every row first, then lets Filter_DispProc hide rows failing any active column filter,
    ''' so removing or widening a filter brings rows back. The grid is hidden during the pass.
    ''' </summary>
    Private Sub PhoneRec_Filter()

        Try
            MeisaiGridView.Hide()
            For ii As Integer = 0 To MeisaiGridView.RowCount - 1
                MeisaiGridView.Rows(ii).Visible = True
            Next
            Call Filter_DispProc()
            MeisaiGridView.Show()
        Catch ex As Exception
            MessageBox.Show("フィルター処理が正常に完了しませんでした。表示に問題が出ている場合は画面を再表示してください。" & vbCrLf & ex.Message, "フィルター", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

    End Sub

    ''' <summary>
    ''' For each column with status On, collects the checked values (node 0 skipped, TV_Space mapped
    ''' to "") and hides visible rows whose cell text is not among them, so filters on several
    ''' columns combine: with one column keeping "1F" and another keeping "医師", a row stays only if
    ''' both match.
    ''' </summary>
    Private Sub Filter_DispProc()
        Dim filterCnt As Integer
        Dim selectCnt As Integer
        Dim filterKey() As String
        Dim keyCnt As Integer

        If FilterColumn IsNot Nothing Then
            filterCnt = 0
            For ic As Integer = 0 To MeisaiGridView.ColumnCount - 1
                If FilterColumn(ic).FilterStatus = "On" Then filterCnt += 1
            Next
            If filterCnt <> 0 Then
                '対象外の行にvisibleFalse
                For ic As Integer = 0 To MeisaiGridView.Columns.Count - 1
                    If FilterColumn(ic).FilterStatus = "On" Then
                        ReDim filterKey(-1)
                        keyCnt = 0
                        For ii As Integer = 1 To FilterColumn(ic).FilterItemCount - 1
                            If FilterColumn(ic).FilterCheck(ii) Then
                                ReDim Preserve filterKey(keyCnt)
                                If FilterColumn(ic).FilterItem(ii) = TV_Space Then
                                    filterKey(keyCnt) = ""
                                Else
                                    filterKey(keyCnt) = FilterColumn(ic).FilterItem(ii)
                                End If
                                keyCnt += 1
                            End If
                        Next
                        For ii As Integer = 0 To MeisaiGridView.RowCount - 1
                            If MeisaiGridView.Rows(ii).Visible Then
                                If Not filterKey.Contains(CStr(MeisaiGridView(ic, ii).Value)) Then MeisaiGridView.Rows(ii).Visible = False
                            End If
                        Next
                    End If
                Next
                '列内アイテム設定変更チェック
                selectCnt = 0
                For ic As Integer = 0 To MeisaiGridView.Columns.Count - 1
                    If FilterColumn(ic).FilterStatus = "On" Then
                        selectCnt = 0
                        For ii As Integer = 1 To FilterColumn(ic).FilterItemCount - 1
                            If FilterColumn(ic).FilterCheck(ii) Then
                                selectCnt += 1
                            End If
                        Next
                        ' A filter counts as full when its checked values, node 0 excluded, number
                        ' as many as the initial list less its select-all entry: with initial
                        ' items TV_AllSelect, A, B, TV_Space that is 3 checked.
                        If selectCnt = FilterColumn(ic).FilterInitItemCount - 1 Then
                            MeisaiGridView.Columns(ic).HeaderCell.Style.BackColor = FiltercolIBColor
                            MeisaiGridView.Columns(ic).HeaderCell.Style.ForeColor = FiltercolIBColor
                        Else
                            MeisaiGridView.Columns(ic).HeaderCell.Style.BackColor = FiltercolCBColor
                            MeisaiGridView.Columns(ic).HeaderCell.Style.ForeColor = FiltercolCFColor
                        End If
                    End If
                Next
            End If
        End If

    End Sub
    ''' <summary>
    ''' Gives FilterColumn an entry for every grid column (ReDim takes an upper bound, so one spare)
    ''' with every filter Off, and finds where the occupation setting is for the right-click check.
    ''' </summary>
    Private Sub Filter_Init()

        ReDim FilterColumn(MeisaiGridView.Columns.Count)
        For ic As Integer = 0 To MeisaiGridView.Columns.Count - 1
            FilterColumn(ic).Clear()
        Next

        '職種列の取得
        For ic As Integer = 0 To PhoneName_Cnt - 1
            If PhoneNameInfo(ic).FieldName.ToLower = "occupation" Then
                ColOccupation = ic
            End If
        Next

    End Sub
    ''' <summary>
    ''' Builds the node list from cells of targetcol in rows still visible, so other columns'
    ''' filters narrow the choices. Distinct non-blank texts are sorted; empty or whitespace-only
    ''' cells add one TV_Space entry at the end. Example: visible values B, A, "", A give
    ''' TV_AllSelect, A, B, TV_Space and TreeViewCnt 4. Item and check arrays are rebuilt all
    ''' checked; the Init copies only while the filter is still Off.
    ''' </summary>
    Private Sub Filter_TreeViewItems(targetcol As Integer)

        Dim selSpace As Boolean = False
        'targetcol列のアイテムを配列に展開
        Dim filterKey() As String = Nothing
        Dim keyCnt As Integer = 0
        ReDim Preserve filterKey(keyCnt)
        For ii As Integer = 0 To MeisaiGridView.RowCount - 1
            If MeisaiGridView.Item(targetcol, ii).Visible Then
                For ij As Integer = 0 To filterKey.Length - 1
                    If Not filterKey.Contains(Convert.ToString(MeisaiGridView.Item(targetcol, ii).Value)) Then
                        If Convert.ToString(MeisaiGridView.Item(targetcol, ii).Value).Trim = "" Then
                            selSpace = True
                        Else
                            ReDim Preserve filterKey(keyCnt)
                            filterKey(keyCnt) = Convert.ToString(MeisaiGridView.Item(targetcol, ii).Value)
                            keyCnt += 1                                                             '選択リスト用、リスト数管理
                        End If
                    End If
                Next

            End If
        Next

        'アイテム配列の昇順化
        Array.Sort(filterKey)

        Erase TreeViewItems
        TreeViewCnt = keyCnt + 1
        ReDim TreeViewItems(TreeViewCnt)
        TreeViewItems(0) = TV_AllSelect
        For ii As Integer = 0 To keyCnt - 1
            TreeViewItems(ii + 1) = filterKey(ii)
        Next

        If selSpace Then
            ReDim Preserve TreeViewItems(TreeViewCnt)
            TreeViewItems(TreeViewCnt) = TV_Space
            TreeViewCnt += 1
        End If

        ReDim FilterColumn(targetcol).FilterItem(TreeViewCnt)
        ReDim FilterColumn(targetcol).FilterCheck(TreeViewCnt)
        If FilterColumn(targetcol).FilterStatus = "Off" Then
            ReDim FilterColumn(targetcol).FilterInitItem(TreeViewCnt)
            ReDim FilterColumn(targetcol).FilterInitCheck(TreeViewCnt)
            FilterColumn(targetcol).FilterInitItemCount = TreeViewCnt
        End If
        'アイテムリスト設定
        For ii As Integer = 0 To TreeViewCnt - 1
            FilterColumn(targetcol).FilterItem(ii) = TreeViewItems(ii)
            FilterColumn(targetcol).FilterCheck(ii) = True
            If FilterColumn(targetcol).FilterStatus = "Off" Then
                FilterColumn(targetcol).FilterInitItem(ii) = TreeViewItems(ii)
                FilterColumn(targetcol).FilterInitCheck(ii) = True
            End If
        Next
        FilterColumn(targetcol).FilterItemCount = TreeViewCnt

    End Sub

    ''' <summary>
    ''' Applies the panel: the column's filter turns On, every stored check is cleared and then set
    ''' from the node with the same text, and the grid is refiltered; a node whose text is not in
    ''' the stored list changes nothing.
    ''' </summary>
    Private Sub BtnFilterDisp_Click(sender As Object, e As EventArgs) Handles BtnFilterDisp.Click
        Dim cntOn As Integer

        PnlFilter.Hide()
        cntOn = 0
        If FilterColumn(FilterCol).FilterStatus = "Off" Then
            FilterColumn(FilterCol).FilterStatus = "On"
        End If
        For ii As Integer = 0 To FilterColumn(FilterCol).FilterItemCount - 1
            FilterColumn(FilterCol).FilterCheck(ii) = False
        Next
        For ii As Integer = 0 To FilterTreeView.Nodes.Count - 1
            For ij As Integer = 0 To FilterColumn(FilterCol).FilterItemCount - 1
                If FilterTreeView.Nodes(ii).Text = FilterColumn(FilterCol).FilterItem(ij) Then
                    FilterColumn(FilterCol).FilterCheck(ij) = FilterTreeView.Nodes(ii).Checked
                    If Not FilterColumn(FilterCol).FilterCheck(ij) Then
                        Exit For
                    Else
                        cntOn += 1
                        Exit For
                    End If
                End If
            Next
        Next
        Call PhoneRec_Filter()
    End Sub
    ''' <summary>
    ''' Turns this column's filter Off, reapplies the remaining filters and restores the header
    ''' colors; the stored item list stays until the next Filter_Create.
    ''' </summary>
    Private Sub BtnFilterLift_Click(sender As Object, e As EventArgs) Handles BtnFilterLift.Click

        PnlFilter.Hide()
        FilterColumn(FilterCol).FilterStatus = "Off"
        Call PhoneRec_Filter()
        MeisaiGridView.Columns(FilterCol).HeaderCell.Style.BackColor = FiltercolIBColor
        MeisaiGridView.Columns(FilterCol).HeaderCell.Style.ForeColor = FiltercolIBColor

    End Sub
    Private Sub BtnFilterClose_Click(sender As Object, e As EventArgs) Handles BtnFilterClose.Click
        PnlFilter.Hide()
    End Sub
    ''' <summary>
    ''' Keeps node 0 in step with the others and enables the apply button only when something is
    ''' selected. Example with nodes TV_AllSelect, A, B, TV_Space all checked: unchecking B unchecks
    ''' node 0 and sets cnt to 2, so apply stays on; checking B again makes all three checked and
    ''' node 0 is checked again.
    ''' </summary>
    Private Sub FilterTreeView_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles FilterTreeView.NodeMouseClick
        Dim cnt As Integer = 0
        If Not FilterCreate Then
            If e.Node.Index = 0 Then                        'すべて選択
                For ii As Integer = 0 To FilterTreeView.Nodes.Count - 1
                    FilterTreeView.Nodes(ii).Checked = e.Node.Checked
                Next
            ElseIf FilterTreeView.Nodes(0).Checked Then     'すべて選択中の場合
                If Not e.Node.Checked Then
                    FilterTreeView.Nodes(0).Checked = False '選択解除
                    cnt = FilterTreeView.Nodes.Count - 2
                End If
            Else
                For ii As Integer = 1 To FilterTreeView.Nodes.Count - 1
                    If FilterTreeView.Nodes(ii).Checked Then cnt = (cnt + 1)
                Next
                If e.Node.Checked = True AndAlso cnt = FilterTreeView.Nodes.Count - 1 Then FilterTreeView.Nodes(0).Checked = True    'すべて選択
            End If
            If FilterTreeView.Nodes(0).Checked Then
                BtnFilterDisp.Enabled = True
            ElseIf cnt = 0 Then
                BtnFilterDisp.Enabled = False
            Else
                BtnFilterDisp.Enabled = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Clicking a label, not only its checkbox, toggles the node; NodeMouseClick then sees the new
    ''' state.
    ''' </summary>
    Private Sub FilterTreeView_MouseDown(sender As Object, e As MouseEventArgs) Handles FilterTreeView.MouseDown
        Dim tvhit As TreeViewHitTestInfo

        tvhit = FilterTreeView.HitTest(e.Location)
        If tvhit.Location = TreeViewHitTestLocations.Label Then  'アイテムラベル
            tvhit.Node.Checked = Not tvhit.Node.Checked
        End If
    End Sub

    ''' <summary>
    ''' Column setting read from one PhoneName row. Pos is the 1-based grid column and 999 marks the
    ''' entry unused, which Use records as 0; EditMode 1 makes the column editable, InputMode 0
    ''' turns the IME on, and Alignment 16, 32 or 64 sets left, center or right.
    ''' </summary>
    Private Structure PhoneNameInfo_Type
        Dim Number As Integer               '管理No
        Dim FieldName As String        'FieldName
        Dim Title As String            '表示名称
        Dim Width As Integer              '列幅
        Dim InputMode As Integer           '入力モード
        Dim Alignment As Integer            '列配置
        Dim EditMode As Integer         '編集モード
        Dim Pos As Integer             '列位置
        Dim Use As Integer
    End Structure

End Class
