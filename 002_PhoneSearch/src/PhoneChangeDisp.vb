' Shows phone-directory changes from a chosen start date in a grid: PhoneRec_Read fetches journal
' rows, MeisaiGrid_Disp_Change turns new, edited and deleted records into one row per changed
' field, and a hidden last column maps each grid row back to PhoneRec. Configuration must load
' before the grid is built, because column positions, widths, fonts and the fields to compare all
' come from it. Header right-clicks open a checkbox filter whose per-column state in FilterColumn
' survives refreshes and is reapplied after each reload. Row right-clicks open detail and edit
' forms kept in MainProc, some behind a password unless admin mode is on.
Option Explicit On

Imports DevClassLib

Public Class PhoneChangeDisp

    ''' <summary>
    ''' Only stores the call arguments; nothing is read or displayed until Load. An empty dispType
    ''' falls back to the history mode text. The start date is kept as given and checked later in
    ''' Frm_InitialConfig.
    ''' </summary>
    Sub New(dispType As String, startDate As String, Optional optMode As String = "", Optional optData As String = "", Optional userCode As String = "")
        'このコールは、Windows フォーム デザイナで必要です。
        InitializeComponent()
        '追加処理
        '呼び元ステータス
        R_DispType = dispType
        If R_DispType = "" Then R_DispType = "履歴"
        '開始日
        R_StartDate = startDate
        'オプション条件
        R_DisplayOptionMode = optMode
        R_DisplayOptionData = optData
        'ユーザーコード
        R_UserCode = userCode
    End Sub

    Dim HiKg As String
    Dim HiKan As String
    Dim cnn As ADODB.Connection

    ''' <summary>
    ''' Set only in the Shown handler. Cmb_DispScaling_SelectedIndexChanged ignores changes until
    ''' then, so filling and presetting the zoom combo during Load does not rescale a grid that is
    ''' still being built.
    ''' </summary>
    Dim Flg_Shown As Boolean = False            '初回表示済ステータス

    ''' <summary>
    ''' Holds the zoom as combo text such as "120%". Every size calculation uses Val(R_scale) / 100,
    ''' and Val reads only the leading digits, so "120%" gives a factor of 1.2.
    ''' </summary>
    Dim R_scale As String = "100"               '拡大率
    Dim IsAdminMode As Boolean = False          '管理者モード
    Dim SagyouHeight As Integer = Screen.PrimaryScreen.WorkingArea.Height               '作業領域高さ
    Dim SagyouWidth As Integer = Screen.PrimaryScreen.WorkingArea.Width                 '作業領域幅

    Dim TabName As String           'タブ名

    Dim MeisaiGrid_RowHeight As Integer
    Dim MeisaiGrid_FontName As String
    Dim MeisaiGrid_FontSize As Decimal
    Dim MeisaiCol_Arrangement() As Integer
    Dim MeisaiGrid_USBnumber As String
    Dim Form_MinHeight As Integer
    Dim Form_MinWidth As Integer

    ''' <summary>
    ''' One entry per PhoneName configuration record, filled by Select_Config_PhoneChangeDisp. Index
    ''' order follows the configuration, while Pos decides the grid column.
    ''' </summary>
    Dim PhoneName() As PhoneName_Type
    Dim PhoneName_Cnt As Integer

    ''' <summary>
    ''' Number of configuration-driven grid columns, equal to the highest Pos of any used item. The
    ''' change-description columns start right after it.
    ''' </summary>
    Dim PhoneCols As Integer
    ''' <summary>
    ''' Raw journal rows from PhoneRec_Read. The hidden record-index column of every grid row points
    ''' into this array, so it must not be replaced without rebuilding the grid rows.
    ''' </summary>
    Dim PhoneRec() As ClassMainJournal.Type_PhoneMainJournal
    Dim PhoneRec_Cnt As Integer
    ''' <summary>
    ''' Working list rebuilt by the display routines. In the change view each element is one changed
    ''' field, so one or two PhoneRec entries can yield several elements.
    ''' </summary>
    Dim PhoneRecMulti() As ClassMainJournal.Type_PhoneMainJournal     'PhoneRec同内容(種類「社給携帯」「IP」使用時は多項目を単項目化)
    Dim PhoneRecMulti_Cnt As Integer
    Dim AdminPassword As String = ""
    Dim Authenticated As Boolean = False            '認証済

    ''' <summary>
    ''' Stripe colors parsed from configuration. Color_Back1 goes to the first visible row and to
    ''' every second visible row after it.
    ''' </summary>
    Dim Color_Back1 As Color                'グリッドの色分け
    Dim Color_Back2 As Color

    Dim MaskStatus As String = ""           'マスターのステータスマスク値
    Dim WithPhoneType As Boolean = False        '種類同時使用ステータス
    Dim WithOccupation As Boolean = False       '職種同時使用ステータス
    Dim MaxPastDays As Integer = 0              '再表示最大日数
    Dim SyuruiDispName As String = ""               '種類入力項目名

    ''' <summary>
    ''' Offsets of the four change columns and the hidden index column, counted from the first
    ''' column after the PhoneCols configured ones. With PhoneCols = 6 the edit-field column is
    ''' index 6 and the record index is index 10.
    ''' </summary>
    Const COL_EditField = 0         '一覧表示列：修正項目
    Const COL_Before = 1            '一覧表示列：修正前
    Const COL_After = 2             '一覧表示列：修正後
    Const COL_EditDate = 3          '一覧表示列：修正日
    Const COL_RecIdx = 4            '一覧表示列：レコードインデックス
    Const COL_Flg = 1               '一覧表示列：確認済 チェック項目の列の決定
    Const COL_HeadCnt = 0           '一覧列数カウント項目
    ''' <summary>
    ''' Base widths in pixels for the change columns. MeisaiGrid_ScaleChange multiplies them by the
    ''' zoom factor.
    ''' </summary>
    Const COLWIDTH_EditField = 110  '一覧表示列：修正項目
    Const COLWIDTH_Before = 150     '一覧表示列：修正前
    Const COLWIDTH_After = 150      '一覧表示列：修正後
    Const COLWIDTH_EditDate = 90    '一覧表示列：修正日

    Dim R_DispType As String = ""               '表示モード
    Dim R_UserCode As String = ""               '引数：ユーザーコード
    Dim R_StartDate As String = ""              '引数：表示開始日
    Dim R_SearchBuilding As String = ""         '引数：表示棟名称内容
    Dim R_SearchFloor As String = ""            '引数：表示階内容
    Dim R_SearchFloorTbl() As String            '引数：表示階
    Dim R_DisplayOptionMode As String = ""      '引数：表示オプションモード
    Dim R_DisplayOptionData As String = ""      '引数：表示オプション条件
    Dim SearchSql As String = ""                '主マスタ検索用SQL文
    Dim SearchTitle As String = ""              '検索項目
    ''' <summary>
    ''' True while Filter_Create is filling the tree view, so FilterTreeView_NodeMouseClick ignores
    ''' clicks on a list that is still being built.
    ''' </summary>
    Dim FilterCreate As Boolean = True          '絞込条件設定中ステータス
    Dim FilterCol As Integer                    '絞込対象列
    Dim TreeViewItems() As String               '絞込対象項目テーブル
    Dim TreeViewCnt As Integer                  '絞込対象項目数

    ''' <summary>
    ''' Header colors for restoring a column and for marking it as filtered. Filter_DispProc and
    ''' BtnFilterLift_Click switch between these two pairs.
    ''' </summary>
    Dim FiltercolIBColor As Color = Color.Empty 'フィルター中カラム色（初期値）
    Dim FiltercolIFColor As Color = Color.Black
    Dim FiltercolCBColor As Color = Color.ForestGreen 'フィルター中カラム色（変更値）
    Dim FiltercolCFColor As Color = Color.White

    ''' <summary>
    ''' Text of the first tree node, which toggles every entry, and of the entry that stands for
    ''' blank cells. Filter_DispProc maps the blank entry back to an empty string before comparing
    ''' cell values.
    ''' </summary>
    Const TV_AllSelect As String = "（すべて選択）"     'フィルター用
    Const TV_Space As String = "（空白）"


    '効果：フィルタリング用情報構造（列単位）
    '　外：フィルタリング状態テーブル（列数分）
    Private Structure FilterColumn_Type
        ''' <summary>
        ''' The Init arrays capture the list seen when filtering of the column began (status Off)
        ''' and are not rebuilt while the status stays On. The current arrays are rebuilt every time
        ''' the panel opens. Index 0 of each list is the select-all entry.
        ''' </summary>
        Dim FilterInitItem() As String                  '初期フィルタリング項目テーブル（全項目）
        Dim FilterInitItemCount As Integer              '初期フィルタリング項目テーブル数
        Dim FilterInitCheck() As Boolean                '初期フィルタリング項目対応チェック状態テーブル
        Dim FilterItem() As String                      '現在フィルタリング項目テーブル
        Dim FilterItemCount As Integer                  '現在フィルタリング項目テーブル数
        Dim FilterCheck() As Boolean                    '現在フィルタリング項目対応チェック状態テーブル
        Dim FilterStatus As String                      '絞込状況：On→フィルタリング中　Off→未フィルタリング

        ''' <summary>
        ''' Resets to one-element placeholder arrays and status Off, so the next
        ''' Filter_TreeViewItems call also rebuilds the Init lists.
        ''' </summary>
        Public Sub Clear()
            Me.FilterInitItem = {""}
            Me.FilterInitItemCount = 0
            ReDim Me.FilterInitCheck(0)
            Me.FilterItem = {""}
            Me.FilterItemCount = 0
            ReDim Me.FilterCheck(0)
            Me.FilterStatus = "Off"
        End Sub
    End Structure
    ''' <summary>
    ''' Indexed by grid column. It is sized by Filter_Init and kept across refreshes, which is how
    ''' an active filter gets reapplied to freshly loaded rows.
    ''' </summary>
    Dim FilterColumn() As FilterColumn_Type         'フィルタリング情報テーブル

    ''' <summary>
    ''' Pos is 1-based: the item lands in grid column Pos - 1, and 999 marks an item that is not
    ''' shown. DispFlg decides whether the field takes part in change comparison: 1 means every new
    ''' record, deletion and edit pair, 2 means edit pairs only.
    ''' </summary>
    Private Structure PhoneName_Type
        Dim No As Integer                           '番号
        Dim Pos As Integer                          '列位置（999：出力しない）
        Dim Use As Integer                          '使用区分（初期処理にて再設定）　1:使用　0:未使用
        Dim Title As String                         '見出し名称
        Dim Value As String                         '取得データ

        Dim Width As Integer                        '幅
        Dim Alignment As Integer                    '文字位置（16:左詰め、32:中央、64:右詰め）
        Dim InputFlg As Integer                     '入力区分                               0:対象外(EDIT-READONLY)、1:任意入力(EDIT-NOTNULL)、2:入力必須(EDIT-NULL)
        Dim ExcelFlg As Integer                     'Excelステータス                         0:対象外、1:出力対象
        Dim EditMode As Integer                     '項目修正モード                         0:非対象(READONLY)　1:修正対象(EDIT)
        Dim DispFlg As Integer                      '項目表示ステータス                     0:非対象(READONLY)　1:修正前後、2:修正後のみ
    End Structure

    ''' <summary>
    ''' Raw configuration records. PhoneKeySearchConfig is taken from the search screen when that
    ''' screen is open and otherwise keeps its default value.
    ''' </summary>
    Dim PhoneNameConfig() As DevClassLib.ClassConfig.TYPE_Config
    Dim PhoneKeySearchConfig As DevClassLib.ClassConfig.TYPE_Config
    Dim PhoneChangeDispConfig As DevClassLib.ClassConfig.TYPE_Config
    Dim HyperLinkTargetCols As String = ""
    ''' <summary>
    ''' Saves settings through Local_Unload first, then clears the shared MainProc slot so nothing
    ''' keeps using the closed form.
    ''' </summary>
    Private Sub Me_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Unload 処理
        Local_Unload()
        MainProc.cPhoneChangeDisp = Nothing
    End Sub
    ' Form Me のロード
    Private Sub Me_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Builds the screen while it is hidden. After the common load call, GridCellManageFilePath
        ' is read for its first pipe field, which holds the saved zoom. Configuration is read
        ' before Frm_InitialConfig and before the grid, because both use its values.
        Dim clsCommon As New ClassCommon

        Cursor.Current = Cursors.WaitCursor
        Me.Visible = False

        Dim GridCellManageFilePath As String = ""       'グリッドセル情報管理テキストファイルパス
        Dim strMsg As String = ""

        '共通初期処理
        Dim wScale As Integer
        clsCommon.All_load(Me, Nothing,
                           "", GridCellManageFilePath,
                           "", "", 0,
                           0, 0, 0, 0, 0,
                           strMsg)

        ' Without a caller-supplied user code, the logon name of the current Windows user is used.
        If R_UserCode = "" Then
            R_UserCode = Environment.UserName
        End If

        Text = "変更情報表示"

        '管理者モード判断
        If IsNothing(MainProc.cPhoneKeySearch) = False Then     '通常の呼び出し元は電話帳一覧（入力）
            IsAdminMode = MainProc.cPhoneKeySearch.IsAdminMode
        End If
        '拡大率設定
        Cmb_DispScaling.Items.Clear()
        ' Fills 16 zoom choices from 50% to 200% in steps of 10: i = 0 gives 50% and i = 15 gives
        ' 200%.
        For i = 0 To 15
            Cmb_DispScaling.Items.Add(Trim(CStr(i * 10 + 50)) & "%")
        Next

        ' Anything outside 50 to 200 falls back to 100, including non-numeric text, which Val
        ' turns into 0. A saved "130" becomes "130%" in the combo.
        wScale = CInt(Val(GetTargetSplitData(0, GridCellManageFilePath)))
        If wScale < 50 OrElse wScale > 200 Then
            wScale = 100
        End If
        R_scale = CStr(wScale) & "%"
        Cmb_DispScaling.Text = R_scale

        '設定ファイル読込処理
        GetConfig()

        '初期処理
        Frm_InitialConfig()

        'ボタンイメージセット
        Button_Load()

        '最小Size設定
        Me.MinimumSize = New System.Drawing.Size(Form_MinWidth, Form_MinHeight)

        ' With no PhoneName records there are no columns to build, so the form closes before any
        ' grid work.
        If PhoneName_Cnt = 0 Then
            MessageBox.Show("電話帳一覧のマスタ設定(PhoneName)がありません。マスタ内容を確認してください。", "設定エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()
            Exit Sub
        End If

        '初期表示
        Cursor.Current = Cursors.WaitCursor
        ' Init mode also builds the grid columns and filter tables before the first data display.
        PhoneRec_Disp("Init")

        Me.Visible = True
        Cursor.Current = Cursors.Default
    End Sub
    Private Sub PhoneChangeDisp_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Flg_Shown = True
    End Sub
    Private Sub Frm_InitialConfig()
        ' An invalid or empty start date is replaced by today minus the configured day count; with
        ' the default "14" it becomes two weeks before today. Assigning DateTimePicker1.Value can
        ' raise ValueChanged, which starts a refresh through BtnRedisp.
        If Not IsDate(R_StartDate) Then
            R_StartDate = Now.AddDays(Val(PhoneKeySearchConfig.M90_yobi43) * -1).ToString("yyyy/MM/dd")
        End If
        DateTimePicker1.Value = R_StartDate

        LblCount.Text = ""
        ' The auto-display checkbox mirrors the search screen's setting and is written back in
        ' Local_Unload.
        If IsNothing(MainProc.cPhoneKeySearch) = False Then     '通常の呼び出し元は電話帳一覧（入力）
            ChkChangeDisp.Checked = MainProc.cPhoneKeySearch.Ini_ChangeDispAuto
        End If
        ' Shows the configured help text, which Select_Config_PhoneChangeDisp fills with a default
        ' when blank.
        LblMsg.Text = PhoneChangeDispConfig.M90_yobi13
    End Sub
    ''' <summary>
    ''' Rebuilds all columns, so it runs only on the first display; later refreshes keep the columns
    ''' and replace only rows. The total column count is PhoneCols, plus the four change columns,
    ''' plus the hidden index column (COL_RecIdx + 1 = 5), so PhoneCols = 6 gives 11 columns.
    ''' Positions that no item uses remain as untitled columns.
    ''' </summary>
    Private Sub MeisaiGrid_Init()
        If PhoneCols = 0 Then Exit Sub

        GridPhone.Visible = False

        GridPhone.AllowUserToDeleteRows = False

        '項目初期化
        GridPhone.Columns.Clear()
        GridPhone.Rows.Clear()

        'ヘッダのスタイル
        GridPhone.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        GridPhone.RowHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.True
        'ヘッダのスタイルを有効にする
        GridPhone.EnableHeadersVisualStyles = False

        '奇数・偶数行のデフォルト背景色設定
        GridPhone.RowsDefaultCellStyle.BackColor = Color_Back1
        GridPhone.AlternatingRowsDefaultCellStyle.BackColor = Color_Back2

        '列数設定
        '　修正項目、修正前、修正後、修正日、レコードインデックス
        GridPhone.ColumnCount = COL_HeadCnt + PhoneCols + COL_RecIdx + 1

        '表示項目見出し再設定
        For i As Integer = 0 To PhoneName_Cnt - 1
            ' Only used items get a header. Their width is scaled by the zoom, so a width of 100
            ' at 120% becomes 120.
            If PhoneName(i).Use = 1 Then
                With GridPhone.Columns(COL_HeadCnt + PhoneName(i).Pos - 1)
                    .Width = PhoneName(i).Width * (Val(R_scale) / 100)
                    .HeaderText = PhoneName(i).Title

                    ' Alignment codes from configuration are 16 for left, 32 for center and 64 for
                    ' right; any other value leaves the default. Right alignment also makes
                    ' MeisaiGridView_SortCompare compare the column as numbers.
                    Select Case PhoneName(i).Alignment
                        Case 16
                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                        Case 32
                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                        Case 64
                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    End Select
                    'デフォルトインストールのままだと、MODE:Programmaticallyのソートが利用できる仕様のため、都度コードを追加しなければ解除できない。従ってMODE:NonSortableで対策とした。
                    .SortMode = DataGridViewColumnSortMode.NotSortable
                End With
            End If
        Next

        '　修正項目、修正前、修正後、修正日、レコードインデックス
        With GridPhone.Columns(COL_HeadCnt + PhoneCols + COL_EditField)
            ' The change columns sit directly after the configured ones. Before-values are gray
            ' and after-values black by default; MeisaiGrid_Disp_Change can still set colors per
            ' row.
            .HeaderText = "修正項目"
            .Width = COLWIDTH_EditField
            'デフォルトインストールのままだと、MODE:Programmaticallyのソートが利用できる仕様のため、都度コードを追加しなければ解除できない。従ってMODE:NonSortableで対策とした。
            .SortMode = DataGridViewColumnSortMode.NotSortable
        End With

        With GridPhone.Columns(COL_HeadCnt + PhoneCols + COL_Before)
            .HeaderText = "修正前"
            .Width = COLWIDTH_Before
            .DefaultCellStyle.ForeColor = Color.Gray
            'デフォルトインストールのままだと、MODE:Programmaticallyのソートが利用できる仕様のため、都度コードを追加しなければ解除できない。従ってMODE:NonSortableで対策とした。
            .SortMode = DataGridViewColumnSortMode.NotSortable
        End With
        With GridPhone.Columns(COL_HeadCnt + PhoneCols + COL_After)
            .HeaderText = "修正後"
            .Width = COLWIDTH_After
            .DefaultCellStyle.ForeColor = Color.Black
            'デフォルトインストールのままだと、MODE:Programmaticallyのソートが利用できる仕様のため、都度コードを追加しなければ解除できない。従ってMODE:NonSortableで対策とした。
            .SortMode = DataGridViewColumnSortMode.NotSortable
        End With
        With GridPhone.Columns(COL_HeadCnt + PhoneCols + COL_EditDate)
            .HeaderText = "修正日"
            .Width = COLWIDTH_EditDate
            'デフォルトインストールのままだと、MODE:Programmaticallyのソートが利用できる仕様のため、都度コードを追加しなければ解除できない。従ってMODE:NonSortableで対策とした。
            .SortMode = DataGridViewColumnSortMode.NotSortable
        End With

        ' Font size follows the zoom, so a size of 9.75 at 80% gives 7.8.
        GridPhone.Font = New Font(MeisaiGrid_FontName, MeisaiGrid_FontSize * (Val(R_scale) / 100))

        GridPhone.AllowUserToDeleteRows = False

        GridPhone.AllowUserToAddRows = False
        GridPhone.AllowUserToResizeRows = False

        'セル複数選択可否
        GridPhone.MultiSelect = True      '複数行選択
        GridPhone.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        'レコードインデックス
        GridPhone.Columns(COL_HeadCnt + PhoneCols + COL_RecIdx).Visible = False
        ' The hidden index column is the only link from a grid row back to PhoneRec. Every row
        ' action reads it, so it must stay consistent with the arrays.
        GridPhone.Columns(COL_HeadCnt + PhoneCols + COL_RecIdx).ReadOnly = True

        'フィルタ情報初期化
        Filter_Init()

        '一覧表示
        GridPhone.Visible = True
        'エリアが取れない場合は行ヘッダーを非表示とする
        If PhoneCols = 0 Then
            GridPhone.RowHeadersVisible = False
        End If
    End Sub
    ''' <summary>
    ''' Shows one grid row per journal record, without pairing. Phone-number fields pass through
    ''' TelNumberFormat, and the index column holds the record's own position.
    ''' </summary>
    Private Sub MeisaiGrid_Disp()
        If PhoneCols = 0 Then Exit Sub

        '明細行数設定
        GridPhone.RowCount = 0
        ' Setting the count to 0 first discards the old rows, so the new rows start in their
        ' default state.
        GridPhone.RowCount = PhoneRec_Cnt - 0
        Dim targetRow As Integer = 0

        If PhoneCols > 0 Then
            Dim clsPhone As New ClassMainJournal

            'データセット
            For targetcnt As Integer = 0 To PhoneRec_Cnt - 1
                '行高さ設定
                GridPhone.Rows(targetRow).Height = MeisaiGrid_RowHeight * (Val(R_scale) / 100)
                For i As Integer = 0 To PhoneName_Cnt - 1
                    If PhoneName(i).Use = 1 Then
                        Select Case PhoneName(i).Value.ToLower
                            ' Field names are compared in lower case. These phone fields are shown
                            ' in 3-4-4 form when they hold 11 plain digits.
                            Case "smartphone", "outsidephone", "phsoutphone", "companyoutphone", "ipoutphone", "analogoutphone", "mobileoutphone", "extnumber", "phsinphone", "companyinphone", "ipinphone", "analoginphone", "mobileinphone"
                                GridPhone.Item(COL_HeadCnt + PhoneName(i).Pos - 1, targetRow).Value = TelNumberFormat(clsPhone.GetFieldData(PhoneName(i).Value, PhoneRec(targetcnt)))
                            Case Else
                                GridPhone.Item(COL_HeadCnt + PhoneName(i).Pos - 1, targetRow).Value = clsPhone.GetFieldData(PhoneName(i).Value, PhoneRec(targetcnt))
                        End Select
                    End If
                Next
                GridPhone.Item(COL_HeadCnt + PhoneCols + COL_RecIdx, targetRow).Value = targetcnt

                targetRow += 1
            Next

        End If

        GridPhone.RowCount = targetRow

        'レコードを表示する一番初めの行にスクロールする
        If GridPhone.RowCount > 0 Then
            ' Scrolls to the first visible row, skipping rows hidden by a filter.
            For i As Integer = 0 To GridPhone.RowCount - 1
                If GridPhone.Rows(i).Visible Then
                    GridPhone.FirstDisplayedScrollingRowIndex = i
                    Exit For
                End If
            Next
        End If

        ' Clearing the current cell leaves no row highlighted after a reload.
        GridPhone.CurrentCell = Nothing

    End Sub
    ''' <summary>
    ''' Splits each journal record into one row per phone type that has an inside or outside number.
    ''' The five type pairs are checked in order: the first hit reuses the copied record, and each
    ''' further hit appends another copy. Every copy keeps OriginalIndex, so grid actions reach the
    ''' same PhoneRec entry.
    ''' </summary>
    Private Sub MeisaiGrid_Disp_Multi()
        Dim MultiSyuruiName() As String = {"phsInPhone", "companyInPhone", "ipInPhone", "analogInPhone", "mobileInPhone"}
        Dim MultiSyuruiBefore() As String = {"phsOutPhone", "companyOutPhone", "ipOutPhone", "analogOutPhone", "mobileOutPhone"}
        Dim SyuruiDisp() As String = Split(SyuruiDispName, "|")
        Dim tmpBefore As String
        Dim tmpAfter As String
        Dim MultiF As Boolean

        ' The display names are expected as five pipe-separated names, matching the five field
        ' pairs. A different count is truncated or padded to five, and padded entries hold
        ' Nothing.
        If SyuruiDisp.Length <> 5 Then
            ReDim Preserve SyuruiDisp(4)
        End If

        '明細行数設定
        Dim targetRow As Integer = 0

        Dim clsPhone As New ClassMainJournal
        '項目初期化
        '明細行数設定
        GridPhone.RowCount = 0

        'マスター一覧データをコピー
        PhoneRecMulti = Nothing
        PhoneRecMulti_Cnt = 0

        Dim rix As Integer
        Dim rdx As Integer
        Dim Syurui As String
        Dim AddF As Boolean
        Dim BeforeSm As String
        Dim AfterSm As String
        Dim BeforeMb As String
        Dim AfterMb As String
        Dim SmartPhoneSm As String
        For tmpCount As Integer = 0 To PhoneRec_Cnt - 1
            ReDim Preserve PhoneRecMulti(PhoneRecMulti_Cnt)
            clsPhone.PhoneCopy(PhoneRec(tmpCount), PhoneRecMulti(PhoneRecMulti_Cnt))

            rix = PhoneRecMulti_Cnt
            rdx = 0

            'オリジナルレコードインデックス設定（再ソート時に必要）
            PhoneRecMulti(rix).MultiFlg = "0"
            ' MultiFlg 0 marks a record that produced a single row. Once a second type is found,
            ' the first row and every added copy get 1.
            PhoneRecMulti(rix).OriginalIndex = tmpCount
            'レコードコピー
            For tsi = 0 To MultiSyuruiName.Length - 1
                BeforeSm = clsPhone.GetFieldData(MultiSyuruiName(tsi), PhoneRecMulti(rix))
                AfterSm = clsPhone.GetFieldData(MultiSyuruiBefore(tsi), PhoneRecMulti(rix))
                ' A record with a company inside number 100 and an IP outside number 200 yields
                ' two rows: the second type name with extension 100, then the third type name with
                ' smartphone 200.
                If BeforeSm <> "" Or AfterSm <> "" Then
                    If rdx <> 0 Then
                        'レコード追加
                        PhoneRecMulti_Cnt += 1
                        ReDim Preserve PhoneRecMulti(PhoneRecMulti_Cnt)
                        clsPhone.PhoneCopy(PhoneRec(tmpCount), PhoneRecMulti(PhoneRecMulti_Cnt))
                        'オリジナルレコードインデックス設定（再ソート時に必要）
                        PhoneRecMulti(PhoneRecMulti_Cnt).MultiFlg = "1"
                        PhoneRecMulti(PhoneRecMulti_Cnt).OriginalIndex = tmpCount
                        PhoneRecMulti(rix).MultiFlg = "1"
                    End If

                    '種類
                    PhoneRecMulti(PhoneRecMulti_Cnt).M20_Syurui = SyuruiDisp(tsi)
                    '内線
                    PhoneRecMulti(PhoneRecMulti_Cnt).M20_ExtNumber = TelNumberFormat(BeforeSm)
                    'スマートフォン
                    PhoneRecMulti(PhoneRecMulti_Cnt).M20_SmartPhone = TelNumberFormat(AfterSm)

                    rdx += 1
                End If
            Next
            ' Moves past the last row written for this record, so the next record starts in a
            ' fresh slot.
            PhoneRecMulti_Cnt += 1
        Next

        GridPhone.RowCount = PhoneRecMulti_Cnt
        targetRow = 0
        If PhoneCols > 0 Then
            'データセット
            For targetcnt As Integer = 0 To PhoneRecMulti_Cnt - 1
                '行高さ設定
                GridPhone.Rows(targetRow).Height = MeisaiGrid_RowHeight * (Val(R_scale) / 100)
                For i As Integer = 0 To PhoneName_Cnt - 1
                    If PhoneName(i).Use = 1 Then
                        GridPhone.Item(COL_HeadCnt + PhoneName(i).Pos - 1, targetRow).Value = clsPhone.GetFieldData(PhoneName(i).Value, PhoneRecMulti(targetcnt))
                    End If
                Next
                GridPhone.Item(COL_HeadCnt + PhoneCols + COL_RecIdx, targetRow).Value = PhoneRecMulti(targetcnt).OriginalIndex

                targetRow += 1
            Next

            clsPhone = Nothing

        End If

        GridPhone.RowCount = targetRow

        'レコードを表示する一番初めの行にスクロールする
        If GridPhone.RowCount > 0 Then
            For i As Integer = 0 To GridPhone.RowCount - 1
                If GridPhone.Rows(i).Visible Then
                    GridPhone.FirstDisplayedScrollingRowIndex = i
                    Exit For
                End If
            Next
        End If

        GridPhone.CurrentCell = Nothing

    End Sub
    ''' <summary>
    ''' Turns journal rows into one grid row per changed field. A new registration and a
    ''' before-deletion row are each compared against a blank record. An edit is expected as two
    ''' consecutive rows, before then after or after then before, with the same record key and add
    ''' date; a lone or unmatched edit row produces nothing.
    ''' </summary>
    Private Sub MeisaiGrid_Disp_Change()
        If PhoneCols = 0 Then Exit Sub

        '項目初期化
        Dim clsChange As New ClassMainJournal
        Dim BeforeRec As New ClassMainJournal.Type_PhoneMainJournal
        Dim AfterRec As New ClassMainJournal.Type_PhoneMainJournal
        Dim ChangeRec As New ClassMainJournal.Type_PhoneMainJournal

        '明細行数設定
        GridPhone.CurrentCell = Nothing
        GridPhone.RowCount = 0

        'マスター一覧データをコピー
        PhoneRecMulti = Nothing
        PhoneRecMulti_Cnt = 0

        Dim multiRecordExec As Boolean = False
        Dim strChange As Boolean
        Dim strBefore As Boolean
        Dim strAfter As Boolean
        Dim wEditdate As Date
        Dim wTargetField As String
        Dim wBeforeData As String
        Dim wAfterData As String
        Dim rix As Integer
        Dim ChengeField As String
        'データセット
        For targetcnt As Integer = 0 To PhoneRec_Cnt - 1
            ChengeField = ""
            ' The second row of a matched edit pair was already used with the previous row, so
            ' this iteration only resets the flag.
            If multiRecordExec = True Then
                multiRecordExec = False
            Else
                rix = PhoneRecMulti_Cnt
                'レコードコピー
                clsChange.PhoneClear(BeforeRec)
                clsChange.PhoneCopy(PhoneRec(targetcnt), BeforeRec)
                ' The add date of the first row serves as the edit date. It is cut to yyyy/MM/dd
                ' when it parses as a date; otherwise it is shown as stored.
                BeforeRec.EditDate = BeforeRec.M20_AddDate
                If IsDate(BeforeRec.EditDate) Then
                    wEditdate = BeforeRec.EditDate
                    BeforeRec.EditDate = wEditdate.ToString("yyyy/MM/dd")
                End If
                strChange = False
                strBefore = False
                strAfter = False
                Select Case BeforeRec.M20_DataKbn
                    ' For a new record AfterRec holds the record and ChangeRec is blank, so every
                    ' compared field with a value differs and becomes an addition row.
                    Case "新規登録"
                        clsChange.PhoneCopy(BeforeRec, AfterRec)
                        clsChange.PhoneClear(ChangeRec)
                        strChange = True
                    Case "修正前"
                        clsChange.PhoneCopy(BeforeRec, ChangeRec)
                        ' An edit-before row at the end of the list has no partner and produces
                        ' nothing.
                        If targetcnt + 1 >= PhoneRec_Cnt Then
                            '該当データだけのケース
                            Continue For
                        End If
                        ' The next row is paired only when its key and add date match. Otherwise
                        ' this row is skipped and the next row is examined on its own.
                        clsChange.PhoneCopy(PhoneRec(targetcnt + 1), AfterRec)
                        AfterRec.EditDate = BeforeRec.EditDate
                        'レコード比較(修正前後対)
                        If ChangeRec.M20_RecordKey = AfterRec.M20_RecordKey AndAlso ChangeRec.M20_AddDate = AfterRec.M20_AddDate Then
                            strAfter = True
                            strChange = True
                            multiRecordExec = True
                        Else
                            Continue For
                        End If

                    ' The mirror case: this row is the after-state and the next row supplies the
                    ' before-state.
                    Case "修正後"
                        clsChange.PhoneCopy(BeforeRec, AfterRec)
                        If targetcnt + 1 >= PhoneRec_Cnt Then
                            '該当データだけのケース
                            Continue For
                        End If
                        clsChange.PhoneCopy(PhoneRec(targetcnt + 1), ChangeRec)
                        'レコード比較(修正前後対)
                        If ChangeRec.M20_RecordKey = AfterRec.M20_RecordKey AndAlso ChangeRec.M20_AddDate = AfterRec.M20_AddDate Then
                            strAfter = True
                            strChange = True
                            multiRecordExec = True
                        Else
                            Continue For
                        End If

                    ' For a deletion the stored record is the before-state and AfterRec is blank.
                    ' strBefore makes the output rows copy from the deleted record.
                    Case "削除前"
                        clsChange.PhoneCopy(BeforeRec, ChangeRec)
                        clsChange.PhoneClear(AfterRec)
                        strBefore = True
                        strChange = True
                    Case Else
                End Select
                If strChange Then
                    For tmpCount As Integer = 0 To PhoneName_Cnt - 1
                        ' DispFlg 1 fields are compared for every change kind, and DispFlg 2
                        ' fields only for edit pairs. Identical before and after values produce no
                        ' row.
                        If PhoneName(tmpCount).DispFlg = 1 OrElse (PhoneName(tmpCount).DispFlg = 2 AndAlso strAfter = True) Then
                            wTargetField = PhoneName(tmpCount).Value
                            wBeforeData = clsChange.GetFieldData(wTargetField, ChangeRec)
                            wAfterData = clsChange.GetFieldData(wTargetField, AfterRec)
                            If wBeforeData = wAfterData Then
                                Continue For
                            End If
                            'レコード追加
                            ReDim Preserve PhoneRecMulti(PhoneRecMulti_Cnt)
                            If strBefore Then
                                clsChange.PhoneCopy(ChangeRec, PhoneRecMulti(PhoneRecMulti_Cnt))
                            Else
                                clsChange.PhoneCopy(AfterRec, PhoneRecMulti(PhoneRecMulti_Cnt))
                            End If
                            With PhoneRecMulti(PhoneRecMulti_Cnt)
                                '修正項目
                                .EditField = PhoneName(tmpCount).Title

                                ChengeField = PhoneName(tmpCount).Value.ToLower

                                Select Case ChengeField
                                    Case "smartphone", "outsidephone", "phsoutphone", "companyoutphone", "ipoutphone", "analogoutphone", "mobileoutphone", "extnumber", "phsinphone", "companyinphone", "ipinphone", "analoginphone", "mobileinphone"
                                        '修正前
                                        .Before = TelNumberFormat(wBeforeData)
                                        '修正後
                                        .After = TelNumberFormat(wAfterData)
                                    Case Else
                                        '修正前
                                        .Before = wBeforeData
                                        '修正後
                                        .After = wAfterData
                                End Select

                                'オリジナルレコードインデックス設定（再ソート時に必要）
                                .OriginalIndex = targetcnt
                                PhoneRecMulti_Cnt += 1
                            End With
                        End If
                    Next
                End If
            End If
        Next

        GridPhone.RowCount = PhoneRecMulti_Cnt
        Dim targetRow As Integer = 0
        If PhoneCols > 0 Then
            'データセット
            For targetcnt As Integer = 0 To PhoneRecMulti_Cnt - 1
                '行高さ設定
                GridPhone.Rows(targetRow).Height = MeisaiGrid_RowHeight * (Val(R_scale) / 100)
                For i As Integer = 0 To PhoneName_Cnt - 1
                    If PhoneName(i).Use = 1 Then
                        With GridPhone.Item(COL_HeadCnt + PhoneName(i).Pos - 1, targetRow)
                            Select Case PhoneName(i).Value.ToLower
                                Case "smartphone", "outsidephone", "phsoutphone", "companyoutphone", "ipoutphone", "analogoutphone", "mobileoutphone", "extnumber", "phsinphone", "companyinphone", "ipinphone", "analoginphone", "mobileinphone"
                                    .Value = TelNumberFormat(clsChange.GetFieldData(PhoneName(i).Value, PhoneRecMulti(targetcnt)))
                                Case Else
                                    .Value = clsChange.GetFieldData(PhoneName(i).Value, PhoneRecMulti(targetcnt))
                            End Select
                        End With
                    End If
                Next
                ' Labels the change. New records get 新規 and blue text, and deletions get 削除 and
                ' tomato text. For edit pairs, an empty before value counts as an addition (追加),
                ' an empty after value as a removal (削除), and anything else as a modification
                ' (修正). For example, an extension going from "100" to "" becomes 削除 followed by
                ' the field title.
                With GridPhone.Item(COL_HeadCnt + PhoneCols + COL_EditField, targetRow)
                    Select Case PhoneRecMulti(targetcnt).M20_DataKbn
                        Case "新規登録"
                            .Value = "新規:" & PhoneRecMulti(targetcnt).EditField
                            GridPhone.Rows(targetRow).DefaultCellStyle.ForeColor = Color.Blue
                        Case "削除前"
                            .Value = "削除:" & PhoneRecMulti(targetcnt).EditField
                            GridPhone.Rows(targetRow).DefaultCellStyle.ForeColor = Color.Tomato
                        Case Else
                            Select Case True
                                Case PhoneRecMulti(targetcnt).Before.Trim = ""
                                    .Value = "追加:" & PhoneRecMulti(targetcnt).EditField
                                Case PhoneRecMulti(targetcnt).After.Trim = ""
                                    .Value = "削除:" & PhoneRecMulti(targetcnt).EditField
                                Case Else
                                    .Value = "修正:" & PhoneRecMulti(targetcnt).EditField
                            End Select

                    End Select
                End With
                With GridPhone.Item(COL_HeadCnt + PhoneCols + COL_Before, targetRow)
                    .Value = PhoneRecMulti(targetcnt).Before
                    Select Case PhoneRecMulti(targetcnt).M20_DataKbn
                        Case "新規登録", "削除前"
                        Case Else
                            .Style.ForeColor = Color.Gray
                    End Select
                    If PhoneRecMulti(targetcnt).Before = "" Then
                        .Value = ""
                    End If
                End With
                With GridPhone.Item(COL_HeadCnt + PhoneCols + COL_After, targetRow)
                    .Value = PhoneRecMulti(targetcnt).After
                    Select Case PhoneRecMulti(targetcnt).M20_DataKbn
                        Case "新規登録", "削除前"
                        Case Else
                            .Style.ForeColor = Color.Black
                    End Select
                    If PhoneRecMulti(targetcnt).After = "" Then
                        .Value = ""
                    End If
                End With
                GridPhone.Item(COL_HeadCnt + PhoneCols + COL_EditDate, targetRow).Value = PhoneRecMulti(targetcnt).EditDate
                Select Case PhoneRecMulti(targetcnt).M20_DataKbn
                    Case "新規登録", "削除前"
                    Case Else
                End Select
                'レコードインデックス設定
                GridPhone.Item(COL_HeadCnt + PhoneCols + COL_RecIdx, targetRow).Value = PhoneRecMulti(targetcnt).OriginalIndex

                targetRow += 1
            Next

            clsChange = Nothing

        End If

        GridPhone.RowCount = targetRow

        'レコードを表示する一番初めの行にスクロールする
        If GridPhone.RowCount > 0 Then
            For i As Integer = 0 To GridPhone.RowCount - 1
                If GridPhone.Rows(i).Visible Then
                    GridPhone.FirstDisplayedScrollingRowIndex = i
                    Exit For
                End If
            Next
        End If

        GridPhone.CurrentCell = Nothing

    End Sub
    ''' <summary>
    ''' Trims the input and, in "-" mode, inserts dashes only when the text is exactly 11
    ''' characters, numeric and dash-free, so "01234567890" becomes "012-3456-7890". Any other
    ''' input, including 10-digit numbers, comes back trimmed. Exceptions inside the formatting are
    ''' swallowed.
    ''' </summary>
    Private Function TelNumberFormat(tel As String, Optional mode As String = "-") As String
        tel = tel.Trim
        TelNumberFormat = tel
        Try
            Select Case mode
                Case "-"
                    If Len(tel) = 11 AndAlso IsNumeric(tel) AndAlso InStr(tel, "-") = 0 Then
                        TelNumberFormat = tel.Substring(0, 3) & "-" & tel.Substring(3, 4) & "-" & tel.Substring(7, 4)
                    End If
            End Select
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Reapplies the zoom to column widths, the font and row heights without reloading rows. Any
    ''' exception is swallowed.
    ''' </summary>
    Private Sub MeisaiGrid_ScaleChange()
        Try
            GridPhone.Visible = False
            For i As Integer = 0 To PhoneName_Cnt - 1
                If PhoneName(i).Use = 1 Then
                    GridPhone.Columns(COL_HeadCnt + PhoneName(i).Pos - 1).Width = PhoneName(i).Width * (Val(R_scale) / 100)
                End If
            Next
            '　修正項目、修正前、修正後、修正日、レコードインデックス
            GridPhone.Columns(COL_HeadCnt + PhoneCols + COL_EditField).Width = COLWIDTH_EditField * (Val(R_scale) / 100)
            GridPhone.Columns(COL_HeadCnt + PhoneCols + COL_Before).Width = COLWIDTH_Before * (Val(R_scale) / 100)
            GridPhone.Columns(COL_HeadCnt + PhoneCols + COL_After).Width = COLWIDTH_After * (Val(R_scale) / 100)
            GridPhone.Columns(COL_HeadCnt + PhoneCols + COL_EditDate).Width = COLWIDTH_EditDate * (Val(R_scale) / 100)

            GridPhone.Font = New Font(MeisaiGrid_FontName, MeisaiGrid_FontSize * (Val(R_scale) / 100))

            If PhoneCols > 0 Then
                For i As Integer = 0 To GridPhone.RowCount - 1
                    '行高さ設定
                    GridPhone.Rows(i).Height = MeisaiGrid_RowHeight * (Val(R_scale) / 100)
                Next
            End If
            GridPhone.Visible = True
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Writes the auto-display choice back to the search screen. The zoom goes first in the
    ''' pipe-separated string passed to the common unload, the same field position Me_Load reads the
    ''' saved zoom from.
    ''' </summary>
    Public Sub Local_Unload()
        If IsNothing(MainProc.cPhoneKeySearch) = False Then     '通常の呼び出し元は電話帳一覧（入力）
            MainProc.cPhoneKeySearch.Ini_ChangeDispAuto = ChkChangeDisp.Checked
        End If

        Dim FormPos As String = ""
        Dim clsCommon As New ClassCommon

        ' A form left slightly past the left edge, by up to 99 pixels, is moved back to 0 before
        ' its position is saved. Positions further off are kept.
        If Me.Left < 0 AndAlso Me.Left > -100 Then
            'ホーム座標戻し
            Me.Left = 0
        End If

        '共通終了処理
        clsCommon.All_UNload(Me, R_scale & "|" & Text, "", "", 0, 0, 0, 0, 0, 0, FormPos)
    End Sub
    ' Mono raises CellMouseClick for data cells only; a click on a column header comes as ColumnHeaderMouseClick.
    Private Sub GridPhone_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles GridPhone.CellMouseClick, GridPhone.ColumnHeaderMouseClick
        ' Right-click only. On a data row it selects that row and shows the row menu. On a column
        ' header (RowIndex -1) it opens the filter panel just below the header cell, using the
        ' rectangle from GetCellDisplayRectangle.
        If e.Button = MouseButtons.Right Then
            Dim targetGrid As DataGridView = CType(sender, DataGridView)
            '右クリックされたセルを選択する
            If e.RowIndex >= 0 Then
                targetGrid.Rows(e.RowIndex).Selected = True
                '行を選択している場合はメニューを表示する
                MenuPhone.Tag = targetGrid.Name

                ' The menu is rebuilt on every show because TabMain_MouseClick reuses the same
                ' menu with different items.
                MenuPhone.Items.Clear()
                MenuPhone.Items.Add("詳細情報表示")
                MenuPhone.Items.Add(New ToolStripSeparator())
                MenuPhone.Items.Add("ジャーナル一覧入力")

                MenuPhone.Show(Cursor.Position)
            Else
                If e.ColumnIndex <> -1 Then
                    Dim rc As Rectangle = GridPhone.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, False)
                    Filter_Create(e.ColumnIndex, rc.Location.X, rc.Location.Y + rc.Size.Height)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Serves both the row menu and the tab menu. The target row is the current row when one exists
    ''' and at least one row is selected; otherwise it is the row of the first selected cell. It
    ''' stays -1 when neither gives a row.
    ''' </summary>
    Private Sub MenuPhone_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles MenuPhone.ItemClicked
        If MenuPhone.Tag Is Nothing Then
            MenuPhone.Tag = ""
        End If
        Dim rowIdx As Integer = -1
        If GridPhone.CurrentRow Is Nothing Then
            Try
                rowIdx = GridPhone.SelectedCells(0).RowIndex
            Catch ex As Exception
            End Try
        Else
            If GridPhone.SelectedRows.Count > 0 Then
                rowIdx = GridPhone.CurrentRow.Cells(0).RowIndex
            End If
        End If

        'クリックされた項目に対応する処理を行う
        Dim itemStr As String = e.ClickedItem.Text
        '表示中のコンテキストメニューを閉じる（ユーザー入力でメッセージBOXが続く場合不可解な表示になる）
        MenuPhone.Hide()
        ' Dispatch is by menu text, so the captions added when the menus are built must match
        ' these cases exactly. With several rows selected, the user confirms which row is used;
        ' the message shows it 1-based.
        Select Case itemStr
            Case "詳細情報表示"
                If GridPhone.SelectedRows.Count > 1 Then
                    If MessageBox.Show("複数のレコードが選択されています。" & CStr(rowIdx + 1) & "行目を参照しますか？", itemStr, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                        Exit Sub
                    End If
                End If
                Phone_DetailReferenceStart(rowIdx, "ReadOnlyAll")
            Case "ジャーナル一覧入力"
                Phone_HisListEditStart()
            Case "詳細入力"
                If GridPhone.SelectedRows.Count > 1 Then
                    If MessageBox.Show("複数のレコードが選択されています。" & CStr(rowIdx + 1) & "行目を編集しますか？", itemStr, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                        Exit Sub
                    End If
                End If
                Phone_DetailInputStart(rowIdx, "Upd")
            Case "全項目入力"
                If GridPhone.SelectedRows.Count > 1 Then
                    If MessageBox.Show("複数のレコードが選択されています。" & CStr(rowIdx + 1) & "行目を編集しますか？", itemStr, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                        Exit Sub
                    End If
                End If
                Phone_RecordEditStart(rowIdx)
            Case "レコード追加"
                Phone_DetailInputStart(rowIdx, "Add")
            Case "レコード参照追加"
                If GridPhone.SelectedRows.Count > 1 Then
                    If MessageBox.Show("複数のレコードが選択されています。" & CStr(rowIdx + 1) & "行目を参照しますか？", itemStr, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                        Exit Sub
                    End If
                End If
                Phone_DetailInputStart(rowIdx, "RefAdd")
            Case "レコード削除"
                If GridPhone.SelectedRows.Count > 1 Then
                    MessageBox.Show("複数のレコードが選択されています。単独で選択してください。", itemStr, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    Phone_DetailInputStart(rowIdx, "Del")
                End If
            ' Both refresh captions reload the data and reapply any active filters.
            Case "再表示", "一覧再表示"
                Cursor.Current = Cursors.WaitCursor
                PhoneRec_Disp("Redisp")
                Cursor.Current = Cursors.Default
        End Select

    End Sub
    ''' <summary>
    ''' Runs alongside GridPhone_CellMouseClick on header clicks and clears the current cell, so no
    ''' row stays highlighted.
    ''' </summary>
    Private Sub MeisaiGridView_ColumnHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles GridPhone.ColumnHeaderMouseClick
        'ヘッダークリック時のセル位置クリア
        GridPhone.CurrentCell = Nothing
    End Sub
    ''' <summary>
    ''' Treats the text as key|value pairs and returns the value of the first key that matches
    ''' case-insensitively, or an empty string. "Scale|120|Font|9" with key "font" returns "9". An
    ''' unpaired trailing item is never used as a key.
    ''' </summary>
    Private Function GetTargetSplitData(ByVal targetKey As String, ByVal srcString As String, Optional delimiter As String = "|") As String
        Dim retTitle As String = ""
        Dim tmpSplitted() As String

        tmpSplitted = srcString.Split(delimiter)
        Dim maxCnt As Integer = tmpSplitted.Length \ 2
        If maxCnt > 0 Then
            For i As Integer = 0 To maxCnt - 1
                If tmpSplitted(i * 2).ToLower = targetKey.ToLower Then
                    retTitle = tmpSplitted(i * 2 + 1)
                    Exit For
                End If
            Next
        End If
        GetTargetSplitData = retTitle
    End Function
    ''' <summary>
    ''' Returns the item at a zero-based position, or an empty string when the position is past the
    ''' end. "120|Title" at 0 gives "120", and at 5 gives "". Errors are swallowed.
    ''' </summary>
    Private Function GetTargetSplitData(ByVal targetIndex As Integer, ByVal srcString As String, Optional delimiter As String = "|") As String
        Dim retTitle As String = ""
        Dim tmpSplitted() As String

        Try
            tmpSplitted = srcString.Split(delimiter)
            Dim maxCnt As Integer = tmpSplitted.Length
            If targetIndex < maxCnt Then
                retTitle = tmpSplitted(targetIndex)
            End If
        Catch ex As Exception

        End Try

        GetTargetSplitData = retTitle
    End Function
    ''' <summary>
    ''' sender is typed Object, so HitTest, Tag and Rows are resolved at run time. Tag is cleared on
    ''' every press. It is set to the row index only when the pressed row header or cell belongs to
    ''' a row that is already selected; MouseUp uses that value to toggle the row off.
    ''' </summary>
    Private Sub MeisaiGridView_MouseDown(sender As Object, e As MouseEventArgs) Handles GridPhone.MouseDown
        Dim ht As Object = sender.HitTest(e.X, e.Y)
#Disable Warning BC42016 ' 型 'Object' から型 'Integer' への暗黙的な変換を実行しています。
        sender.Tag = Nothing
#Enable Warning BC42016 ' 型 'Object' から型 'Integer' への暗黙的な変換を実行しています。
        If ht.Type = DataGridViewHitTestType.RowHeader OrElse
            ht.Type = DataGridViewHitTestType.Cell Then
            If CBool(sender.Rows(ht.RowIndex).Selected) = True Then
#Disable Warning BC42016 ' 型 'Object' から型 'Integer' への暗黙的な変換を実行しています。
                sender.Tag = ht.RowIndex
#Enable Warning BC42016 ' 型 'Object' から型 'Integer' への暗黙的な変換を実行しています。
            End If
        End If
    End Sub
    ''' <summary>
    ''' Releasing any button other than the right one on a row remembered by MouseDown deselects
    ''' that row. Right clicks keep the selection for the context menu.
    ''' </summary>
    Private Sub MeisaiGridView_MouseUp(sender As Object, e As MouseEventArgs) Handles GridPhone.MouseUp
        '選択済の行をクリックした場合、選択を解除する
        If TypeOf sender.Tag Is Integer Then
            If e.Button <> Windows.Forms.MouseButtons.Right Then
                sender.Rows(CInt(sender.Tag)).Selected = False
                GridPhone.CurrentCell = Nothing
            End If
        End If
    End Sub
    ''' <summary>
    ''' Draws the 1-based row number right-aligned and vertically centered in the row header, after
    ''' the row has been painted. The rectangle is 4 pixels narrower than the header to leave a
    ''' right margin. The row style's font is used when set; otherwise the grid font is used.
    ''' </summary>
    Private Sub MeisaiGridView_RowPostPaint(sender As Object, e As DataGridViewRowPostPaintEventArgs) Handles GridPhone.RowPostPaint
        'RowPostPaintイベントハンドラでPaint処理
        '行番号の書式
        Dim sFormat As TextFormatFlags = TextFormatFlags.Right Or TextFormatFlags.VerticalCenter

        '行ヘッダーのセルと同じ大きさの四角を作成（ 4はマージン）
        Dim rect As New Rectangle(
            e.RowBounds.Location.X,
            e.RowBounds.Location.Y,
            GridPhone.RowHeadersWidth - 4,
            e.RowBounds.Height)

        '上記で作成した四角の中に行番号を描画する
        TextRenderer.DrawText(
            e.Graphics,
            (e.RowIndex + 1).ToString(),
            If(e.InheritedRowStyle.Font, CType(sender, DataGridView).Font),
            rect,
            Color.Black,
            sFormat)
    End Sub
    Private Sub MeisaiGridView_SortCompare(sender As Object, e As DataGridViewSortCompareEventArgs) Handles GridPhone.SortCompare
        ' Right-aligned columns compare as numbers, so 9 sorts before 10 instead of after it as
        ' text. Empty or non-numeric text counts as 0.
        If GridPhone.Columns(e.Column.Index).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight Then
            e.SortResult = Val(Convert.ToString(e.CellValue1)).CompareTo(Val(Convert.ToString(e.CellValue2)))
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Sorting changes row order, so the stripes are recomputed from each row's visible position.
    ''' </summary>
    Private Sub GridPhone_Sorted(sender As Object, e As EventArgs) Handles GridPhone.Sorted
        MeisaiGrid_SetBackColor()
    End Sub
    ''' <summary>
    ''' Loads this screen's settings, which already have defaults applied, so Val gives usable
    ''' numbers. The search screen's settings are loaded only when that screen is open.
    ''' </summary>
    Private Sub GetConfig()
        TabName = "修正履歴"
        Select_Config_PhoneChangeDisp()

        MeisaiGrid_RowHeight = Val(PhoneChangeDispConfig.M90_yobi2)
        MeisaiGrid_FontName = PhoneChangeDispConfig.M90_yobi3
        MeisaiGrid_FontSize = Val(PhoneChangeDispConfig.M90_yobi4)
        Form_MinHeight = Val(PhoneChangeDispConfig.M90_yobi11)
        Form_MinWidth = Val(PhoneChangeDispConfig.M90_yobi12)

        If IsNothing(MainProc.cPhoneKeySearch) = False Then Select_Config_Phone()
    End Sub
    ''' <summary>
    ''' Reads configuration set 15 for this screen and falls back to a cleared record on NG. Blank,
    ''' negative or non-numeric values are replaced with defaults. It then reads the PhoneName set
    ''' 14, which defines every column.
    ''' </summary>
    Private Sub Select_Config_PhoneChangeDisp(Optional w_diviceChange As String = "")
        Dim clsConfig As New ClassConfig
        With clsConfig.KeyD_Config
            .M90_configname = "PhoneChangeDisp"                 '設定ファイル種類（共通）

            Select Case clsConfig.ConfigSelect(15, clsConfig.KeyD_Config, w_diviceChange)
                Case "NG"    '異常終了
                    clsConfig.ConfigClear(PhoneChangeDispConfig)
                Case Else
                    PhoneChangeDispConfig = clsConfig.Get_Back_Config(0)
            End Select

            With PhoneChangeDispConfig
                If .M90_yobi1.Trim = "" Then .M90_yobi1 = "0"
                ' Defaults are a row height of 21, a font size of 9.75, two stripe colors in HTML
                ' notation, a minimum height of 280 and a minimum width of 1020.
                If Not IsNumeric(.M90_yobi2) OrElse Val(.M90_yobi2) < 0 Then .M90_yobi2 = "21"  'データ行高さ
                If .M90_yobi3.Trim = "" Then .M90_yobi3 = "MS Gothic"                           'フォント名
                If Not IsNumeric(.M90_yobi4) OrElse Val(.M90_yobi4) < 0 Then .M90_yobi4 = "9.75" 'フォントサイズ
                If .M90_yobi8.Trim = "" Then .M90_yobi8 = "#F0FFFF"                             '背景色（偶数）
                Color_Back1 = System.Drawing.ColorTranslator.FromHtml(.M90_yobi8.Trim)
                If .M90_yobi9.Trim = "" Then .M90_yobi9 = "#C0FFFF"                             '背景色（奇数）
                Color_Back2 = System.Drawing.ColorTranslator.FromHtml(.M90_yobi9.Trim)
                If Not IsNumeric(.M90_yobi11) OrElse Val(.M90_yobi11) < 0 Then .M90_yobi11 = "280"  '最小の高さ
                If Not IsNumeric(.M90_yobi12) OrElse Val(.M90_yobi12) < 0 Then .M90_yobi12 = "1020" '最小の幅
                If .M90_yobi13.Trim = "" Then .M90_yobi13 = "※表示開始日を変えることで過去の変更内容の確認ができます。" '表示メッセージ
            End With

            '項目設定関連マスタ
            Dim retCount As Integer = 0
            Dim spritStr As String
            .M90_configname = "PhoneName"                       '設定ファイル種類（共通）
            ' When the read fails, retCount stays 0, PhoneName becomes an empty array, and Me_Load
            ' closes the form.
            If clsConfig.ConfigSelect(14, clsConfig.KeyD_Config, "") <> "NG" Then        '9(異常終了)以外
                retCount = clsConfig.GetRecordCount()
                ReDim PhoneNameConfig(retCount - 1)
                For tmpCount As Integer = 0 To retCount - 1
                    PhoneNameConfig(tmpCount) = clsConfig.Get_Back_Config(tmpCount)
                Next

            End If

            PhoneName_Cnt = retCount     '項目数
            ReDim PhoneName(PhoneName_Cnt - 1)
            For i As Integer = 0 To PhoneName_Cnt - 1
                '電話帳設定
                With PhoneName(i)
                    .No = CInt(PhoneNameConfig(i).M90_number)
                    .Value = PhoneNameConfig(i).M90_value.Trim
                    .Title = PhoneNameConfig(i).M90_yobi1.Trim                  '（予備1…見出し名）
                    .Width = Val(PhoneNameConfig(i).M90_yobi2)                  '（予備2…幅（ピクセル）
                    .Pos = Val(PhoneNameConfig(i).M90_yobi44)                   '（予備44…list位置(Clo)）
                    ' Use is derived only from Pos: 999 hides an item, and every other value
                    ' counts as used.
                    .Use = If(Me.PhoneName(i).Pos <> 999, 1, 0)
                    .Alignment = Val(PhoneNameConfig(i).M90_yobi4)              '（予備4…アライメント（16:左詰め、32:中央、64:右詰め）
                    .ExcelFlg = 1                                               'Excelステータス 1:出力対象
                    .InputFlg = 0                                               '入力区分 0:対象外(EDIT-READONLY)
                    .EditMode = Val(PhoneNameConfig(i).M90_yobi5)
                    spritStr = PhoneNameConfig(i).M90_yobi45.Trim
                    ' DispFlg is the first pipe field of M90_yobi45, so "2|xyz" yields 2 and blank
                    ' text yields 0.
                    .DispFlg = Val(GetTargetSplitData(0, spritStr))
                End With
            Next

            ' PhoneCols comes from the highest used Pos. When it is zero there is no grid, and
            ' every grid routine exits early.
            PhoneCols = GetUseCols()
            If PhoneCols = 0 Then
                MessageBox.Show("履歴表示用の設定がありません。マスタを確認してください。", "設定読込", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

            '表示中項目確認
            retCount = 0
            ' If no item has DispFlg 1 or more, every item with EditMode 1 gets DispFlg 1 after a
            ' warning, so edits are still compared.
            For i As Integer = 0 To PhoneName_Cnt - 1
                If PhoneName(i).DispFlg >= 1 Then
                    retCount = 1
                    Exit For
                End If
            Next
            If retCount = 0 Then
                MessageBox.Show("履歴表示対象項目が未設定のため、編集可能項目全てを表示対象とします。", "設定読込", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                For i As Integer = 0 To PhoneName_Cnt - 1
                    If PhoneName(i).EditMode = 1 Then
                        PhoneName(i).DispFlg = 1
                    End If
                Next
            End If
        End With
        clsConfig = Nothing
    End Sub

    ''' <summary>
    ''' Takes the search screen's settings and fills blanks. These cover the admin password (an
    ''' empty one marks the user as authenticated), the image folder and export image file, the five
    ''' type display names, the mask status passed to the journal query, and the day count that sets
    ''' the default start date.
    ''' </summary>
    Private Sub Select_Config_Phone()
        PhoneKeySearchConfig = MainProc.cPhoneKeySearch.PhoneKeySearchConfig
        '管理者モードパスワード取得
        With PhoneKeySearchConfig
            AdminPassword = .M90_yobi8.Trim
            If AdminPassword = "" Then Authenticated = True
            '電話帳イメージ格納フォルダパス
            If .M90_yobi10.Trim = "" Then .M90_yobi10 = "..\..\..\..\DevArrangeJpeg\アイコン(電話ちゃん)\"
            'Excel出力
            If .M90_yobi22.Trim = "" Then .M90_yobi22 = "Excel出力(電話ちゃん).png"             'Excel出力伝票

            '種類名称
            If .M90_yobi40.Trim = "" Then .M90_yobi40 = "PHS|社給携帯|IP|アナログ|日病モバイル"
            SyuruiDispName = .M90_yobi40.Trim
            'マスクステータス
            If .M90_yobi41.Trim = "" Then .M90_yobi41 = "使用中|公開"
            MaskStatus = .M90_yobi41.Trim
            '再表示最大日数
            If Not IsNumeric(.M90_yobi43) OrElse Val(.M90_yobi43) < 0 Then .M90_yobi43 = "14"
            MaxPastDays = Val(.M90_yobi43)
        End With
    End Sub
    ''' <summary>
    ''' Returns the largest Pos among used items, capped at 654. Pos values 1, 3 and 7 give 7, which
    ''' leaves positions 2, 4, 5 and 6 untitled.
    ''' </summary>
    Private Function GetUseCols() As Integer
        '使用列数取得処理
        Dim retValue As Integer = 0
        For i As Integer = 0 To PhoneName_Cnt - 1
            If PhoneName(i).Use = 1 Then   '使用区分が「使用」のものを対象とする
                If PhoneName(i).Pos > retValue Then
                    retValue = PhoneName(i).Pos
                End If
            End If
        Next
        If retValue > 654 Then retValue = 654

        GetUseCols = retValue
    End Function
    ''' <summary>
    ''' Reload order: fetch rows, build columns on the first call only, clear any sort arrow on
    ''' refresh, rebuild the change rows, record the row count, then reapply saved filters. The
    ''' count label is set before filtering, so it includes hidden rows.
    ''' </summary>
    Private Sub PhoneRec_Disp(Optional mode As String = "")
        '一覧再表示（非表示なら表示する）
        PhoneRec_Read()

        If mode = "Init" Then
            '初期化のみ実施する
            MeisaiGrid_Init()
        End If
        If mode = "Redisp" AndAlso Not IsNothing(GridPhone.SortedColumn) Then
            GridPhone.SortedColumn.HeaderCell.SortGlyphDirection = SortOrder.None
        End If

        MeisaiGrid_Disp_Change()            '一覧表示（変更情報）

        LblCount.Tag = GridPhone.RowCount
        LblCount.Text = LblCount.Tag.ToString() & "件"

        PhoneRec_Filter()
    End Sub
    ''' <summary>
    ''' Selects the first grid row whose record key matches. It scrolls that row to the top only
    ''' when the row is visible but off screen. When a record has several change rows, only the
    ''' first is selected. Errors, such as an empty record list, are swallowed.
    ''' </summary>
    Private Sub PhoneRec_Hilight(targetCode As String)
        '該当レコードをハイライト
        Try
            GridPhone.ClearSelection()
            Dim recIdx As Integer

            For i As Integer = 0 To GridPhone.RowCount - 1
                recIdx = Val(GridPhone.Item(COL_HeadCnt + PhoneCols + COL_RecIdx, i).Value)
                If PhoneRec(recIdx).M20_RecordKey = targetCode Then
                    GridPhone.Rows(i).Selected = True
                    If GridPhone.Rows(i).Visible = False OrElse GridPhone.Rows(i).Displayed = True Then Exit For
                    GridPhone.FirstDisplayedScrollingRowIndex = i
                    Exit For
                End If
            Next

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Queries journal rows from the picker date at midnight, with the configured mask status and
    ''' the fetch-only access mode 102. On any result other than OK, PhoneRec stays Nothing with a
    ''' count of 0. The generated SQL is kept in SearchSql.
    ''' </summary>
    Public Sub PhoneRec_Read()
        With New ClassMainJournal
            'マスクステータス
            .KeyMaskStatus = MaskStatus
            'アクセスモード
            Dim accessMode As Integer = 102      '取得のみ
            'キー項目整理
            .KeyD_Phone.M20_AddDate = DateTimePicker1.Value.ToString("yyyy/MM/dd 00:00:00")

            PhoneRec = Nothing
            PhoneRec_Cnt = 0

            If .PhoneGetRows(accessMode) = "OK" Then
                PhoneRec_Cnt = .GetRecordCount
                ReDim PhoneRec(PhoneRec_Cnt - 1)

                For i As Integer = 0 To PhoneRec_Cnt - 1
                    PhoneRec(i) = .Get_Back_Phone(i)
                Next
            End If
            '種類同時使用のデータ表示用
            'マスター一覧データをコピー
            PhoneRecMulti = Nothing
            PhoneRecMulti_Cnt = 0
            SearchSql = .BuiltSql
        End With
    End Sub
    ''' <summary>
    ''' Applies only after Shown. New text such as "150%" becomes R_scale and drives the rescale.
    ''' </summary>
    Private Sub Cmb_DispScaling_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cmb_DispScaling.SelectedIndexChanged
        If Flg_Shown = True Then
            R_scale = Cmb_DispScaling.Text
            Cursor.Current = Cursors.WaitCursor
            MeisaiGrid_ScaleChange()
            Cursor.Current = Cursors.Default
        End If
    End Sub

    Private Function ConvDelimiter(srcStr As String, Optional delimiter As String = " ") As String
        Dim ret As String = ""
        ret = srcStr
        ret = ret.Replace("、", delimiter)
        ret = ret.Replace("､", delimiter)
        ret = ret.Replace("，", delimiter)
        ret = ret.Replace(",", delimiter)
        ret = ret.Replace("｜", delimiter)
        ret = ret.Replace("|", delimiter)
        ret = ret.Replace("　", delimiter)          '全角空白区切り
        Do While ret.Contains(delimiter & delimiter)
            ret = ret.Replace(delimiter & delimiter, delimiter)
        Loop

        ret = ret.TrimStart(delimiter).TrimEnd(delimiter)
        ConvDelimiter = ret
    End Function
    ''' <summary>
    ''' Only the user-change, admin-mode and admin-password commands change state here. Admin mode
    ''' turns on only when sendValue is 1. UpdatePersonalTab and Hilight are accepted and ignored.
    ''' </summary>
    Public Sub NotifyProcess(senderName As String, sendCommand As String,
                             Optional sendValue As Integer = -1, Optional sendOption As String = "")
        'MainForm（親）からのコール時実行処理
        'senderName：呼び出し元の種類（MainForm, lgList, Phone, Output, Change, Update）
        'sendMessage：処理種類
        '　System：システム処理、Filer：画面ロード、AutoTimer：自動再起動、FirstContact：ファーストコンタクト、FollowContact：フォローコンタクト、TodaySchedule：今日のスケジュール、Work：仕掛中、QuickJump：クイックジャンプ、
        '　ChangeSizeMode：画面モード変更、RightDispmodeChange：右画面モード変更、resized：合わせ窓変更、Moved：移動、ZindexClick：本画面選択、Ini_Close：初期化用閉じる、
        '　LogoffTokyoServer：LogオフTokyoサーバー、LogoffOsakaServer：LogオフOsakaサーバー、LogoffTokyoServer：LogオンTokyoサーバー、Refresh：メインテーブル出荷明細クリア、Redisp：一覧再表示、
        '　Dispmode：一覧表示対象変更、ChangeLeftUser：担当者選択、UpDateColor：担当者色変更、UpdateNewMessage：新着メッセージIN、ViewReload：一覧再表示

        'senderValue：データ（Integer）
        'sendOption：データ（String）追加日時|追加番号|区分

        '関連電文処理
        Select Case sendCommand
            Case "UpdatePersonalTab", "Hilight"
            Case "ChangeUser"
                R_UserCode = sendOption
            Case "AdminMode"
                IsAdminMode = (sendValue = 1)
            Case "ChangeAdminPass"      '後から変更された管理者モードパスワード取得
                AdminPassword = sendOption
        End Select

    End Sub
    ''' <summary>
    ''' Closes any open detail form and opens a new one in the given mode. Except for Add, the
    ''' selected row's hidden index supplies the record key. A close handler refreshes this list
    ''' when the detail form reports a change.
    ''' </summary>
    Private Sub Phone_DetailInputStart(rowIndex As Integer, Optional mode As String = "Upd")
        If IsNothing(MainProc.cPhoneDetail) = False Then MainProc.cPhoneDetail.Close()
        MainProc.cPhoneDetail = New PhoneDetail(mode, R_UserCode, "", "")

        Dim recIdx As Integer = 0
        Select Case mode
            Case "Add"
            Case Else
                recIdx = Val(GridPhone.Item(COL_HeadCnt + PhoneCols + COL_RecIdx, rowIndex).Value)
                MainProc.cPhoneDetail.TargetPhone = PhoneRec(recIdx).M20_RecordKey
        End Select
        AddHandler MainProc.cPhoneDetail.FormClosed, AddressOf Phone_DetailInputClose
        MainProc.cPhoneDetail.Show()
    End Sub
    ''' <summary>
    ''' Needs admin mode or the admin password. The read-only detail form gets no close handler, so
    ''' closing it does not refresh this list.
    ''' </summary>
    Private Sub Phone_DetailReferenceStart(rowIndex As Integer, Optional mode As String = "ReadOnlyAll")
        If IsAdminMode OrElse InputPassword("データ参照用のパスワードを入力してください。") Then
            If IsNothing(MainProc.cPhoneDetailRef) = False Then MainProc.cPhoneDetailRef.Close()
            MainProc.cPhoneDetailRef = New PhoneDetail(mode, R_UserCode, "", "")
            Dim recIdx As Integer = Val(GridPhone.Item(COL_HeadCnt + PhoneCols + COL_RecIdx, rowIndex).Value)
            MainProc.cPhoneDetailRef.TargetPhone = PhoneRec(recIdx).M20_RecordKey
            MainProc.cPhoneDetailRef.Show()
        End If
    End Sub
    ''' <summary>
    ''' After an update, add or delete, the list is reloaded and the affected record is reselected.
    ''' Any other result leaves the grid untouched.
    ''' </summary>
    Private Sub Phone_DetailInputClose(sender As Object, e As FormClosedEventArgs)
        Dim FormResult As PhoneDetail = CType(sender, PhoneDetail)
        Dim ResultMode As String = FormResult.ResultMode
        Dim TargetCode As String = FormResult.TargetPhone
        Select Case ResultMode
            Case "Update", "Add", "Delete"
                PhoneRec_Disp("Redisp")
                PhoneRec_Hilight(TargetCode)
        End Select
    End Sub
    ''' <summary>
    ''' Setting TopMost on and then off brings the newly shown form to the front without keeping it
    ''' above other windows.
    ''' </summary>
    Private Sub Phone_HisListEditStart()
        If IsAdminMode OrElse InputPassword("一覧入力用のパスワードを入力してください。") Then
            If IsNothing(MainProc.cPhoneHisListEdit) = False Then MainProc.cPhoneHisListEdit.Close()
            MainProc.cPhoneHisListEdit = New PhoneHisListEdit(R_UserCode)
            MainProc.cPhoneHisListEdit.Show()
            Try
                MainProc.cPhoneHisListEdit.TopMost = True
                MainProc.cPhoneHisListEdit.TopMost = False
            Catch ex As Exception
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Password-guarded like the other editors. Only an Update result from the record editor
    ''' refreshes this list.
    ''' </summary>
    Private Sub Phone_RecordEditStart(rowIndex As Integer)
        If IsAdminMode OrElse InputPassword("全項目入力用のパスワードを入力してください。") Then
            Dim recIdx As Integer = Val(GridPhone.Item(COL_HeadCnt + PhoneCols + COL_RecIdx, rowIndex).Value)
            Dim cordKey As String = PhoneRec(recIdx).M20_RecordKey
            If IsNothing(MainProc.cPhoneRecEdit) = False Then MainProc.cPhoneRecEdit.Close()
            MainProc.cPhoneRecEdit = New PhoneRecEdit(cordKey, R_UserCode)
            AddHandler MainProc.cPhoneRecEdit.FormClosed, AddressOf PhoneRecEditClose
            MainProc.cPhoneRecEdit.Show()
        End If
    End Sub
    Private Sub PhoneRecEditClose(sender As Object, e As FormClosedEventArgs)
        Dim FormResult As PhoneRecEdit = CType(sender, PhoneRecEdit)
        Dim ResultMode As String = FormResult.ResultMode
        Dim TargetCode As String = FormResult.TargetCode
        Select Case ResultMode
            Case "Update"
                PhoneRec_Disp("Redisp")
                PhoneRec_Hilight(TargetCode)
        End Select
    End Sub

#Region "Button"
    ''' <summary>
    ''' Reuses the search screen's export button image when that screen is open. Otherwise it builds
    ''' the path from the configured folder, adding a trailing backslash when missing, plus the
    ''' configured file name.
    ''' </summary>
    Private Sub Button_Load()
        If IsNothing(MainProc.cPhoneKeySearch) = False Then     '通常の呼び出し元は電話帳一覧（入力）
            With MainProc.cPhoneKeySearch
                Button_SetParentImage(BtnExcelOutput, .BtnExcelOutput, "Excel出力")     'Excel出力
            End With
        Else                                                    '呼び出し元が無い場合は設定のイメージを使用する
            Dim ImageDir As String = PhoneKeySearchConfig.M90_yobi10.Trim
            If ImageDir.EndsWith("\") = False Then ImageDir &= "\"
            Button_SetImage(BtnExcelOutput, ImageDir & PhoneKeySearchConfig.M90_yobi22, "Excel出力")        'Excel出力
        End If
    End Sub
    ''' <summary>
    ''' With an image, the button shows it zoomed, uses the caption as its tooltip and has no text.
    ''' An empty path or any load error falls back to showing the caption as text.
    ''' </summary>
    Private Sub Button_SetImage(ByRef targetButton As Button, imagePath As String, caption As String)
        Try
            If imagePath <> "" Then
                targetButton.BackgroundImage = CreateImage(imagePath)
                targetButton.BackgroundImageLayout = ImageLayout.Zoom
                ToolTipBtn.SetToolTip(targetButton, caption)
                targetButton.Text = ""
            Else
                targetButton.BackgroundImage = Nothing
                ToolTipBtn.SetToolTip(targetButton, "")
                targetButton.Text = caption
            End If
        Catch ex As Exception
            targetButton.BackgroundImage = Nothing
            ToolTipBtn.SetToolTip(targetButton, "")
            targetButton.Text = caption
        End Try
    End Sub
    Public Shared Function CreateImage(ByVal filename As String) As Image
        Return PhoneKeySearch.CreateImage(filename)
    End Function
    ''' <summary>
    ''' The parent's image is cloned, so each button holds its own image object. A parent without an
    ''' image leaves this button unchanged.
    ''' </summary>
    Private Sub Button_SetParentImage(ByRef targetButton As Button, ByRef parentButton As Button, caption As String)
        Try
            If parentButton.BackgroundImage IsNot Nothing Then
                targetButton.BackgroundImage = CType(parentButton.BackgroundImage.Clone, Image)
                targetButton.BackgroundImageLayout = ImageLayout.Zoom
                ToolTipBtn.SetToolTip(targetButton, caption)
                targetButton.Text = ""
            End If
        Catch ex As Exception
            targetButton.BackgroundImage = Nothing
            ToolTipBtn.SetToolTip(targetButton, "")
            targetButton.Text = caption
        End Try
    End Sub

#End Region

#Region "TreeView Filter"
    ''' <summary>
    ''' Shows every row again before Filter_DispProc hides rows, so a cleared filter brings rows
    ''' back. Stripes are then recomputed for the visible rows, and the view scrolls to the first
    ''' one.
    ''' </summary>
    Private Sub PhoneRec_Filter()
        'フィルタ中レコードを表示する
        For i As Integer = 0 To GridPhone.RowCount - 1
            GridPhone.Rows(i).Visible = True
        Next
        PnlFilter.Hide()
        Filter_DispProc()
        MeisaiGrid_SetBackColor()
        'レコード（表示中）を表示する一番初めの行にスクロールする
        For i As Integer = 0 To GridPhone.RowCount - 1
            If GridPhone.Rows(i).Visible Then
                GridPhone.FirstDisplayedScrollingRowIndex = i
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' Opens the password dialog at the cursor unless a position is given, and moves it up so its
    ''' lower 180 pixels stay above the form's bottom. User mode compares against optData; every
    ''' other mode compares against the admin password. The trimmed entry must match exactly, and a
    ''' cancel or mismatch returns False.
    ''' </summary>
    Private Function InputPassword(Optional prompt As String = "パスワードを入力してください。",
                                   Optional title As String = "パスワード認証",
                                   Optional posX As Integer = -1, Optional posY As Integer = -1,
                                   Optional mode As String = "", Optional optData As String = "") As Boolean
        If posX = -1 AndAlso posY = -1 Then
            posX = Cursor.Position.X
            posY = Cursor.Position.Y
        End If
        If posY + 180 > Me.Bottom Then
            posY = Me.Bottom - 180
        End If

        '管理者とそれ以外で処理を分ける⇒呼出元で処理しても良い
        Dim inputPass As String
        Select Case mode.Trim
            Case "User"
                inputPass = optData
            Case Else
                inputPass = AdminPassword
        End Select

        With New InputDialog(prompt, title, "", posX, posY,
                             "Pass", "")
            .ShowDialog()
            If .Result = "OK" Then
                '管理者モードへの移行では入力具合をチェックしている
                Dim resPass As String = .ResponseText.Trim
                .Dispose()

                If resPass <> inputPass Then
                    MessageBox.Show("パスワードが違います", title, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                End If
                Return True
            Else
                .Dispose()
                Return False
            End If
        End With
    End Function
    Private Sub BtnRedisp_Click(sender As Object, e As EventArgs) Handles BtnRedisp.Click
        Cursor.Current = Cursors.WaitCursor
        PhoneRec_Disp("Redisp")
        Cursor.Current = Cursors.Default
    End Sub
    ''' <summary>
    ''' Removes dashes before the numeric test, so "03-1234" passes. The array overload returns True
    ''' only when every item passes, and also returns True for an empty array.
    ''' </summary>
    Private Function IsPhoneNumber(targetText As String) As Boolean
        If IsNumeric(targetText.Replace("-", "")) Then
            IsPhoneNumber = True
        Else
            IsPhoneNumber = False
        End If
    End Function
    Private Function IsPhoneNumber(targetText() As String) As Boolean
        For ictr As Integer = 0 To targetText.Length - 1
            If IsNumeric(targetText(ictr).Replace("-", "")) = False Then
                IsPhoneNumber = False
                Exit Function
            End If
        Next
        IsPhoneNumber = True
    End Function
#End Region

    Private Sub BtnExcelOutput_Click(sender As Object, e As EventArgs) Handles BtnExcelOutput.Click
        ExcelOutput()
    End Sub

    ''' <summary>
    ''' Refuses an empty grid, then asks for confirmation using the selected tab's title. It passes
    ''' the grid itself and that title to the shared output routine, with the title row set to 2.
    ''' </summary>
    Private Sub ExcelOutput()
        Dim OutputSheetName As String = "電話帳"
        Dim EndCol As String = "DeleteEndCol"
        Dim optData As String = "1"
        If GridPhone.RowCount = 0 Then
            MessageBox.Show("出力データがありません。", "Excel出力", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        Dim hyperLinkWords As String = ""
        If TabMain.SelectedIndex >= 0 Then
            Dim msg As String = TabMain.TabPages(TabMain.SelectedIndex).Text
            If MessageBox.Show(msg & "を出力します。", "Excel出力", MessageBoxButtons.OKCancel, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If
            Dim classOutput As New DevClassLib.ClassOutput
            Dim titleRow As Integer = 2
            Dim userCode As String = ""
            'PhoneリストView用
            classOutput.Excel_Output("DataOutput", MeisaiGrid_FontName, MeisaiGrid_FontSize,
                                     GridPhone, titleRow, OutputSheetName, msg, hyperLinkWords,
                                     HyperLinkTargetCols, userCode, EndCol, optData, "")

        End If
    End Sub

    ''' <summary>
    ''' A right-click on the tab strip offers a single refresh item, which MenuPhone_ItemClicked
    ''' handles.
    ''' </summary>
    Private Sub TabMain_MouseClick(sender As Object, e As MouseEventArgs) Handles TabMain.MouseClick
        If e.Button = MouseButtons.Right Then
            MenuPhone.Items.Clear()
            MenuPhone.Items.Add("再表示")

            MenuPhone.Show(Cursor.Position)
        End If
    End Sub

#Region "TreeViewによる絞込　サブルーチン"
    '機能：フィルタリング初期処理（スタート条件設定）
    '入：絞込処理対象の列、表示位置
    '出：絞込項目一覧をTreeViewに表示する
    '外：処理テーブル=FilterColumn=構造体FilterColumn_Type
    Private Sub Filter_Create(targetcol As Integer, xGridView As Integer, yGridView As Integer)
        ' Opens the filter panel under the clicked header, kept inside the grid's width and
        ' stretched down to the grid's bottom. A placeholder node shows while values are
        ' collected, and the final list starts fully checked. FilterCreate stays True until the
        ' list is complete.
        FilterCreate = True                                 'フィルタ設定開始を宣言する
        FilterCol = targetcol                               'フィルタ対象列を設定する
        'カーソルを砂時計にする
        Cursor.Current = Cursors.WaitCursor

        '絞込設定部表示位置再設定
        PnlFilter.Location = New Point(xGridView + GridPhone.Left, yGridView + GridPhone.Top)
        If PnlFilter.Right > GridPhone.Width Then
            PnlFilter.Left = GridPhone.Width - PnlFilter.Width
        End If
        PnlFilter.Height = GridPhone.Height - yGridView - 2
        With FilterTreeView
            .Height = PnlFilter.Height - FilterTreeView.Top - 6
            .Nodes.Clear()
            .Nodes.Add("一覧作成中...")
            .Refresh()
        End With

        BtnFilterDisp.Enabled = True
        '絞込条件設定を表示する
        PnlFilter.Show()
        '絞込項目選択対象選択処理
        Filter_TreeViewItems(FilterCol)
        'TreeView初期処理
        With FilterTreeView
            .Visible = False
            .Nodes.Clear()
            .CheckBoxes = True          'チェックボックス使用
            .Scrollable = True
            'フィルタリング項目挿入
            For i As Integer = 0 To TreeViewCnt - 1
                .Nodes.Add(TreeViewItems(i))
                .Nodes(i).Checked = True    '初期状態は全選択
            Next
            .Visible = True
            .Scrollable = False
            .Scrollable = True
        End With

        FilterCreate = False                                'フィルタ設定終了を宣言する
        'カーソルを元に戻す
        Cursor.Current = Cursors.Default
    End Sub

    '機能：フィルタリング処理（フィルタリングに含まれるレコードは表示を保持する・含まれないレコードは表示対象から除外する）
    '入：未設定
    '出：フィルタリング処理にかかったレコードのみ表示
    '外：処理テーブル=FilterColumn=構造体FilterColumn_Type
    Private Sub Filter_DispProc()
        ' Columns combine with AND: each active column hides still-visible rows whose text is not
        ' among its checked entries, and a row already hidden by one column is not checked again.
        ' Index 0 (select-all) is skipped. The blank entry matches empty cells because CStr of an
        ' empty cell gives an empty string.
        If FilterColumn IsNot Nothing Then
            Dim cnt As Integer = 0

            For i As Integer = 0 To Me.GridPhone.ColumnCount - 1
                If FilterColumn(i).FilterStatus = "On" Then
                    cnt += 1            '	現在選択中の項目数
                End If
            Next

            If cnt <> 0 Then
                'レコードのすべてを走査する
                For j As Integer = 0 To Me.GridPhone.Columns.Count - 1
                    If FilterColumn(j).FilterStatus = "On" Then
                        Dim tmpItem() As String = {}            'フィルタリングに選択された項目
                        Dim k2 As Integer = 0
                        For k As Integer = 1 To FilterColumn(j).FilterItemCount - 1
                            'フィルタリングに選択された項目を設定する
                            If FilterColumn(j).FilterCheck(k) = True Then
                                ReDim Preserve tmpItem(k2)
                                tmpItem(k2) = If(FilterColumn(j).FilterItem(k) = TV_Space, "", FilterColumn(j).FilterItem(k))
                                k2 += 1
                            End If
                        Next

                        For m As Integer = 0 To Me.GridPhone.RowCount - 1
                            If GridPhone.Rows(m).Visible Then
                                If Not tmpItem.Contains(CStr(GridPhone.Item(j, m).Value)) Then
                                    '選択比較にて非該当の場合にレコード表示をfalseとする。
                                    GridPhone.Rows(m).Visible = False
                                End If
                            End If
                        Next
                    End If
                Next

                For k As Integer = 0 To Me.GridPhone.Columns.Count - 1
                    If FilterColumn(k).FilterStatus = "On" Then
                        Dim cntt As Integer = 0
                        For tkn As Integer = 1 To FilterColumn(k).FilterItemCount - 1
                            If FilterColumn(k).FilterCheck(tkn) = True Then
                                cntt += 1            '	現在選択中の項目数
                            End If
                        Next
                        ' A column whose checked count equals its initial list length minus the
                        ' select-all entry gets its original header colors back; any other count
                        ' marks it as filtered. With an initial list of select-all, A, B and C,
                        ' checking all three restores the colors.
                        If cntt = FilterColumn(k).FilterInitItemCount - 1 Then '	初期項目数と一致は色を戻す
                            GridPhone.Columns(k).HeaderCell.Style.BackColor = FiltercolIBColor
                            GridPhone.Columns(k).HeaderCell.Style.ForeColor = FiltercolIBColor
                        Else	'初期状態選択が一致しない場合、フィルター中の色に設定する
                            GridPhone.Columns(k).HeaderCell.Style.BackColor = FiltercolCBColor
                            GridPhone.Columns(k).HeaderCell.Style.ForeColor = FiltercolCFColor
                        End If
                    End If
                Next
            End If
        End If
    End Sub

    '機能：フィルタリング初期処理
    '出：FilterColumn(0 to 列数)
    Private Sub Filter_Init()
        ' Allocates one filter record per grid column and sets each to Off. It runs from
        ' MeisaiGrid_Init, so filters reset only when the columns are rebuilt.
        ReDim FilterColumn(Me.GridPhone.Columns.Count)

        For i As Integer = 0 To Me.GridPhone.Columns.Count - 1
            FilterColumn(i).Clear()
        Next
    End Sub

    '機能：フィルタリング一覧作成処理
    '入：項目割り当て位置
    '出：フィルタリング一覧に含まれる項目（FilterColumn.FilterInitItem）
    '		含まれる項目数（FilterInitItemCount）
    '		選択されているか（各項目毎）（FilterColumn.FilterInitCheck）
    '		構成項目（現在フィルタリング結果に含まれる項目)：初期一覧＝全項目（FilterColumn.FilterItem）
    '		構成項目数：初期一覧＝全項目（FilterColumn.FilterItemCount）
    '		選択されているか（各項目毎）（FilterColumn.FilterCheck）
    '外：FilterColumn=構造体FilterColumn_Type
    Private Sub Filter_TreeViewItems(targetcol As Integer)
        ' Collects the distinct non-blank texts from the column's visible rows and sorts them. The
        ' list is select-all, then the sorted values, then the blank entry when any visible cell
        ' is empty or Nothing; visible values B, A, empty and B give four entries. Values hidden
        ' by any active filter, including this column's own, do not appear.
        Dim nullsw As Boolean = False
        Dim tmpItem() As String = Nothing
        Dim usecnt As Integer = 0

        ReDim Preserve tmpItem(usecnt)
        For i As Integer = 0 To Me.GridPhone.RowCount - 1
            '対象の行が表示中（filterで非表示となっていない）の場合に処理する
            If Me.GridPhone.Item(targetcol, i).Visible Then
                If Me.GridPhone.Item(targetcol, i).Value Is Nothing Then
                    nullsw = True
                Else
                    If Not tmpItem.Contains(Me.GridPhone.Item(targetcol, i).Value.ToString) Then
                        'tmpItem()に比較値が無い場合
                        If Me.GridPhone.Item(targetcol, i).Value.ToString.Trim = "" Then
                            nullsw = True
                        Else
                            'tmpItem()に比較値を設定する
                            ReDim Preserve tmpItem(usecnt)
                            tmpItem(usecnt) = Me.GridPhone.Item(targetcol, i).Value.ToString
                            usecnt += 1
                        End If
                    End If
                End If
            End If
        Next

        'ソートを行う
        Array.Sort(tmpItem)
        'フィルタリング情報テーブル初期化(フィルタリング情報テーブル作成)
        TreeViewItems = Nothing
        'tmpItemから選択一覧表示用テーブルを作成する
        TreeViewCnt = usecnt + 1
        ReDim TreeViewItems(TreeViewCnt)
        '最初の項目には「すべて選択」を挿入する
        TreeViewItems(0) = TV_AllSelect
        'usecnt分tmpItem内容をコピーする
        For i As Integer = 0 To usecnt - 1
            TreeViewItems(i + 1) = tmpItem(i)
        Next

        If nullsw = True Then	'カラムに空白が含まれる場合は「（空白）」を追加
            ReDim Preserve TreeViewItems(TreeViewCnt)
            TreeViewItems(TreeViewCnt) = TV_Space
            TreeViewCnt += 1
        End If

        ' The current lists are rebuilt every time, with every entry checked. The initial lists
        ' are replaced only while the column's status is Off, so they keep the full list from when
        ' filtering began.
        ReDim FilterColumn(targetcol).FilterItem(TreeViewCnt)
        ReDim FilterColumn(targetcol).FilterCheck(TreeViewCnt)
        If FilterColumn(targetcol).FilterStatus = "Off" Then
            ReDim FilterColumn(targetcol).FilterInitItem(TreeViewCnt)
            ReDim FilterColumn(targetcol).FilterInitCheck(TreeViewCnt)
            FilterColumn(targetcol).FilterInitItemCount = TreeViewCnt
        End If

        For i As Integer = 0 To TreeViewCnt - 1
            FilterColumn(targetcol).FilterItem(i) = TreeViewItems(i)
            FilterColumn(targetcol).FilterCheck(i) = True
            'フィルターステータスが「解除」の場合は初期一覧も作成する
            If FilterColumn(targetcol).FilterStatus = "Off" Then
                FilterColumn(targetcol).FilterInitItem(i) = TreeViewItems(i)
                FilterColumn(targetcol).FilterInitCheck(i) = True
            End If
        Next

        FilterColumn(targetcol).FilterItemCount = TreeViewCnt

    End Sub

    ''' <summary>
    ''' Marks the column active and clears all stored checks. It then copies each tree node's check
    ''' state to the entry with the same text before reapplying all filters.
    ''' </summary>
    Private Sub BtnFilterDisp_Click(sender As Object, e As EventArgs) Handles BtnFilterDisp.Click
        PnlFilter.Hide()                                            'フィルタ設定を非表示にする
        'ユーザーからのキャンセルは行えない
        Dim selectNodeCnt As Integer = 0

        If FilterColumn(FilterCol).FilterStatus = "Off" Then FilterColumn(FilterCol).FilterStatus = "On"		'フィルタステータスが解除なら選択中にする
        For j As Integer = 0 To FilterColumn(FilterCol).FilterItemCount - 1
            FilterColumn(FilterCol).FilterCheck(j) = False          '一端チェック状態をアンチェックする
        Next
        For i As Integer = 0 To FilterTreeView.Nodes.Count - 1
            For j As Integer = 0 To FilterColumn(FilterCol).FilterItemCount - 1
                'どの項目にチェックがどのように設定されているかを状態として保存する
                If FilterTreeView.Nodes(i).Text = FilterColumn(FilterCol).FilterItem(j) Then
                    FilterColumn(FilterCol).FilterCheck(j) = FilterTreeView.Nodes(i).Checked    '表示可否状態をCheckBox選択状態と設定する
                    If FilterColumn(FilterCol).FilterCheck(j) = False Then Exit For             '未選択は残り設定なし（判定不要）
                    selectNodeCnt += 1                                                          '選択数カウントを行う
                    Exit For                                                                    '次Nodeへ
                End If
            Next
        Next
        'レコードの再表示を行う(フィルタリング処理)
        PhoneRec_Filter()
    End Sub
    ''' <summary>
    ''' Setting the status to Off removes the column from Filter_DispProc, and the next time the
    ''' panel opens its initial list is rebuilt.
    ''' </summary>
    Private Sub BtnFilterLift_Click(sender As Object, e As EventArgs) Handles BtnFilterLift.Click
        '設定条件を取り消し（全項目リスト表示での再表示処理を行う）
        PnlFilter.Hide()                                            'フィルタ設定を非表示にする
        FilterColumn(FilterCol).FilterStatus = "Off"                'フィルタステータスを「解除」にする

        'レコードの再表示を行う(フィルタリング処理)
        PhoneRec_Filter()

        GridPhone.Columns(FilterCol).HeaderCell.Style.BackColor = FiltercolIBColor
        GridPhone.Columns(FilterCol).HeaderCell.Style.ForeColor = FiltercolIBColor
    End Sub

    Private Sub BtnFilterClose_Click(sender As Object, e As EventArgs) Handles BtnFilterClose.Click
        'メニュー非表示
        PnlFilter.Hide()
    End Sub
    ''' <summary>
    ''' Keeps select-all consistent, treating e.Node.Checked as the state after the click. Toggling
    ''' select-all sets every node. Unchecking another node while select-all is on clears
    ''' select-all, and checking a node that completes the set turns it back on. The apply button is
    ''' disabled only when nothing is checked; unchecking one of 4 values leaves 3 checked and the
    ''' button enabled.
    ''' </summary>
    Private Sub FilterTreeView_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles FilterTreeView.NodeMouseClick
        Dim nodecnt As Integer = 0

        If FilterCreate = False Then
            If e.Node.Index = 0 Then
                '	Itemは（全選択）＝"（すべて選択）"
                'Nodeアイテム数分すべてチェック状態と連動
                For i As Integer = 0 To FilterTreeView.Nodes.Count - 1
                    FilterTreeView.Nodes(i).Checked = e.Node.Checked
                Next
            Else	'項目が（全選択）でない場合
                If FilterTreeView.Nodes(0).Checked = True Then	'（全選択）にチェックが設定されているなら
                    If e.Node.Checked = False Then	'自身のチェック状態を設定
                        FilterTreeView.Nodes(0).Checked = False	'（全選択）のチェック状態をFALSEにする
                        nodecnt = FilterTreeView.Nodes.Count - 2
                    End If
                Else	'（全選択）にチェックが設定されていない場合
                    For i As Integer = 1 To FilterTreeView.Nodes.Count - 1	'先頭行を除く行のチェック状態をカウント
                        If FilterTreeView.Nodes(i).Checked = True Then nodecnt += 1
                    Next
                    If e.Node.Checked = True AndAlso nodecnt = FilterTreeView.Nodes.Count - 1 Then	'全項目がチェックされた場合
                        FilterTreeView.Nodes(0).Checked = True	'（すべて選択）にチェックを入れる
                    End If
                End If
            End If

            If FilterTreeView.Nodes(0).Checked = True Then
                BtnFilterDisp.Enabled = True
            Else
                If nodecnt = 0 Then
                    BtnFilterDisp.Enabled = False
                Else
                    BtnFilterDisp.Enabled = True
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' A click on the label text also toggles the check, not only a click on the box.
    ''' </summary>
    Private Sub FilterTreeView_MouseDown(sender As Object, e As MouseEventArgs) Handles FilterTreeView.MouseDown
        'マウスの場所にあるノードを取得する
        Dim ht As TreeViewHitTestInfo = FilterTreeView.HitTest(e.Location)
        '項目名の部分でクリックされたかを調べる
        If ht.Location = TreeViewHitTestLocations.Label Then
            'チェック状態を逆にする
            ht.Node.Checked = Not ht.Node.Checked
        End If
    End Sub
    ''' <summary>
    ''' Stripes by position among visible rows, so hidden rows do not break the alternation: visible
    ''' rows 0, 2 and 3 get the first, second and first color. Only rows whose first cell has a
    ''' different color are rewritten.
    ''' </summary>
    Private Sub MeisaiGrid_SetBackColor()
        Dim ridx As Integer = 0
        Dim targetcolor As Color
        For i As Integer = 0 To GridPhone.RowCount - 1
            If Me.GridPhone.Rows(i).Visible = True Then
                targetcolor = If(ridx Mod 2 = 0, Color_Back1, Color_Back2)
                If Me.GridPhone.Rows(i).Cells(0).Style.BackColor <> targetcolor Then
                    For Each targetcell As DataGridViewCell In Me.GridPhone.Rows(i).Cells
                        targetcell.Style.BackColor = targetcolor
                    Next
                End If
                ridx += 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' True when any row is hidden, whichever column hid it.
    ''' </summary>
    Public Function IsFiltering() As Boolean
        For i As Integer = 0 To GridPhone.RowCount - 1
            If Me.GridPhone.Rows(i).Visible = False Then
                IsFiltering = True
                Exit Function
            End If
        Next
        IsFiltering = False
    End Function

    ''' <summary>
    ''' Returns the record keys of visible rows in grid order, read through the hidden index column.
    ''' Several change rows of one record give repeated keys, and with no visible row the result is
    ''' a single empty string. An error stops collection and returns what was gathered so far.
    ''' </summary>
    Public Function GetFilteredItems(Optional mode As String = "") As String()
        Dim retStrs() As String = {""}
        Try
            Dim ridx As Integer
            Dim usecnt As Integer = 0

            For i As Integer = 0 To Me.GridPhone.RowCount - 1
                If Me.GridPhone.Rows(i).Visible Then
                    ridx = Val(Me.GridPhone.Item(COL_HeadCnt + PhoneCols + COL_RecIdx, i).Value)
                    ReDim Preserve retStrs(usecnt)
                    retStrs(usecnt) = PhoneRec(ridx).M20_RecordKey
                    usecnt += 1
                End If
            Next
        Catch ex As Exception
        End Try
        GetFilteredItems = retStrs
    End Function
#End Region

    ''' <summary>
    ''' Changing the start date refreshes through the button's click handler, the same path as
    ''' pressing refresh.
    ''' </summary>
    Private Sub DateTimePicker1_ValueChanged(sender As Object, e As EventArgs) Handles DateTimePicker1.ValueChanged
        BtnRedisp.PerformClick()
    End Sub
End Class
