''' <summary>
''' Shows a preview grid of phone records, laid out by the per-column Excel settings, and writes the
''' shown tab, every tab or the checked tabs to Excel or CSV through DevClassLib.ClassOutput.
''' Loading runs in a fixed order: Select_Config reads the column and display settings,
''' Frm_InitialConfig builds the tabs for the calling screen (R_Proc), PhoneRec_Read fills PhoneRec
''' for the selected tab, and MeisaiGrid_Init then MeisaiGrid_Disp or MeisaiGrid_Disp_Multi lay out
''' and fill MeisaiGridView. Both output paths read from MeisaiGridView, so multi-tab export selects
''' each tab in turn and lets the tab-change handler reload the grid before each write. Flg_Shown
''' keeps the tab and target handlers from reloading while the form is still being set up. A filter
''' taken from cPhoneKeySearch or cPhoneDisp applies only until the tab or the output target
''' changes.
''' </summary>
Public Class PhoneExpPreview

    ''' <summary>
    ''' Stays False until the Shown event; the tab and target change handlers check it, so tab
    ''' selection and combo setup done during Load don't trigger a reload.
    ''' </summary>
    Private Flg_Shown As Boolean = False

    ''' <summary>
    ''' Display scale in percent, read with Val and divided by 100 for column widths, row heights
    ''' and font size; at "100" the factor is 1. It is also handed to All_UNload on close.
    ''' </summary>
    Private R_Scale As String = "100"
    ''' <summary>
    ''' Working-area size of the primary screen, taken when the form is created; Load and
    ''' Frm_InitialConfig keep the form inside it.
    ''' </summary>
    Private Sagyou_Height As Integer = Screen.PrimaryScreen.WorkingArea.Height
    Private Sagyou_Width As Integer = Screen.PrimaryScreen.WorkingArea.Width
    ''' <summary>
    ''' Chooses the display path: True uses MeisaiGrid_Disp with one row per record, False uses
    ''' MeisaiGrid_Disp_Multi with one row per phone type. It also selects the 50音 column settings
    ''' and whether MaskStatus is applied when reading.
    ''' </summary>
    Private IsAdminMode As Boolean = False
    ''' <summary>
    ''' One entry per PhoneName config record, built in Select_Config; entries with Use = 1 place
    ''' their field (Value) into grid column Pos - 1.
    ''' </summary>
    Private Structure OutputFormat_Type
        Dim ExcelCol As String          'PhoneNameサブシスに記録されたセル位置（A,F,X2等)
        Dim Pos As Integer              '↑のセル位置を数値に変換（26進表記となっているため)
        Dim Use As Integer              '↑のセル位置に項目を出力するか(設定の有無）
        Dim Title As String
        Dim Value As String
        ''' <summary>
        ''' Width in pixels before scaling, taken from M90_yobi2 or overridden by the ColWidth
        ''' option.
        ''' </summary>
        Dim Width As Integer
        ''' <summary>
        ''' 16, 32 or 64 select left, centre or right alignment in MeisaiGrid_Init; right-aligned
        ''' columns also sort numerically.
        ''' </summary>
        Dim Alignment As Integer
        Dim Prefix As String            '0.a  Prefix                               '接頭辞     項目データの前に付加する辞
        Dim Suffix As String            '0.b  Suffix                               '接尾辞
    End Structure
    Private OutputFormat() As OutputFormat_Type
    ''' <summary>
    ''' Titles of columns whose prefix is "TEL:", each followed by "|", passed to every Excel_Output
    ''' call.
    ''' </summary>
    Private HyperLinkTargetCols As String = ""
    ''' <summary>
    ''' Number of grid columns, the highest Pos in use as capped by GetUseCols; 0 means there are no
    ''' column settings, and the fill loops are skipped.
    ''' </summary>
    Private MeisaiGrid_Col As Integer = 0
    Private MeisaiGrid_Items As Integer
    Private MeisaiGrid_RowHeight As Integer
    Private MeisaiGrid_FontName As String
    Private MeisaiGrid_FontSize As Decimal
    Private Form_MinHeight As Integer
    Private Form_MinWidth As Integer
    ''' <summary>
    ''' Status filter text from M90_yobi41, handed to ClassPhone as KeyMaskStatus when not in admin
    ''' mode.
    ''' </summary>
    Private MaskStatus As String = ""
    ''' <summary>
    ''' Ten order-by strings copied from cPhoneKeySearch and indexed by OrderByIdx; all blank when
    ''' cPhoneKeySearch is Nothing.
    ''' </summary>
    Private OrderByString(9) As String

    Private PhoneName() As DevClassLib.ClassConfig.TYPE_Config
    Private PhoneName_Cnt As Integer                         'PhoneNameのレコードカウンタ
    Private PhoneKeySearchConfig As DevClassLib.ClassConfig.TYPE_Config
    Private PhoneExpPreview_Config As DevClassLib.ClassConfig.TYPE_Config

    Private AdminPassword As String = ""           '管理者パスワード
    Private Authenticated As Boolean = False       '管理者パスワード認証済み

    ''' <summary>
    ''' Values 0 to 3 index OrderByString; PhoneRec_Read uses Kana for the kana-row tabs and その他,
    ''' and All for 全表示.
    ''' </summary>
    Public Enum OrderByIdx                                  'クエリ発行時にViewのどのOrderByを適用するか
        Name
        Kana
        Number
        All
    End Enum

    ''' <summary>
    ''' Records read for the current tab. Only the first PhoneRec_Cnt entries count, since the early
    ''' exits in PhoneRec_Read zero the count without clearing the array.
    ''' </summary>
    Private PhoneRec() As DevClassLib.ClassPhone.Type_Phone
    Private PhoneRec_Cnt As Integer                     'Phoneテーブルでヒットしたレコードカウンタ
    ''' <summary>
    ''' PhoneRec expanded to one entry per phone type by MeisaiGrid_Disp_Multi; rebuilt on each
    ''' call.
    ''' </summary>
    Private PhoneRecMulti() As DevClassLib.ClassPhone.Type_Phone
    Private PhoneRecMulti_Cnt As Integer                     'PhoneテーブルでヒットしたレコードカウンタMulti
    ''' <summary>
    ''' Entry of a personal list: AllText is the raw "key|option" text, RecordKey the part before
    ''' the first "|", OptData the part after it, blank if absent.
    ''' </summary>
    Private Structure PersonalList_Type
        Dim AllText As String
        Dim RecordKey As String
        Dim OptData As String
    End Structure
    Private PersonalList() As PersonalList_Type
    Private PersonalList_Cnt As Integer
    ''' <summary>
    ''' Tab captions for パーソナル and スペシャル: four defaults that stored names can overwrite or extend up
    ''' to ten.
    ''' </summary>
    Private PersonalTabName() As String
    Private PersonalTabName_Cnt As Integer

    Private R_Proc As String
    ''' <summary>
    ''' 2 selects mobile mode for the label, the column set and the file names; 1 selects the normal
    ''' column set in Select_Config. Values other than 1 and 2 take the mobile column set but the
    ''' normal label and file names.
    ''' </summary>
    Private R_DispType As Integer
    ''' <summary>
    ''' Meaning depends on R_Proc: for 50音 the tab index to preselect, for 検索 a title suffix for the
    ''' window and the file, for パーソナル and スペシャル an option text where "NormalDisp:ON" turns on admin
    ''' mode.
    ''' </summary>
    Private R_DisplayOptionMode As String = ""
    ''' <summary>
    ''' For 50音 the expected caption of the preselected tab; for 検索 the query text handed to
    ''' ClassPhone as RequestSql, where blank means no rows.
    ''' </summary>
    Private R_DisplayOptionData As String = ""
    Private R_UserCode As String = ""
    ''' <summary>
    ''' True while the grid should show only keys from the caller's filtered list; set in
    ''' Frm_InitialConfig and cleared when the caller has no filter or when the tab or target
    ''' changes.
    ''' </summary>
    Private HasFilter As Boolean = False
    ''' <summary>
    ''' Code used to look up the personal list and the tab names; for スペシャル it is the value read
    ''' into AdminPassword, otherwise R_UserCode.
    ''' </summary>
    Private R_DispUserCode As String = ""

    ''' <summary>
    ''' Stores the caller's context only; all reading and layout happen in Load, so these values are
    ''' fixed before the form is built.
    ''' </summary>
    Public Sub New(proc As String, dispType As Integer, userCode As String, Optional optMode As String = "", Optional optData As String = "")
        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        R_Proc = proc
        R_DispType = dispType
        R_DisplayOptionMode = optMode
        R_DisplayOptionData = optData
        R_UserCode = userCode

    End Sub

    ''' <summary>
    ''' Builds the whole form while it is hidden and shows it only once the grid is filled.
    ''' IsAdminMode is settled first because Select_Config picks the 50音 column sets from it, and
    ''' Select_Config runs before Frm_InitialConfig because the personal tab names are looked up
    ''' with R_DispUserCode and the minimum size comes from its config.
    ''' </summary>
    Private Sub Me_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim cls_LC As New DevClassLib.ClassCommon
        Dim CtrMode As String
        Dim CtrError As String

        Cursor.Current = Cursors.WaitCursor
        Me.Visible = False

        Me.Text = "Excel出力内容プレビュー"

        ' For the list screens admin mode comes from the option text; other screens take it from
        ' cPhoneKeySearch, and it stays False when that is Nothing.
        If {"パーソナル", "スペシャル"}.Contains(R_Proc) Then
            If R_DisplayOptionMode.Contains("NormalDisp:ON") Then IsAdminMode = True Else IsAdminMode = False
        Else
            If cPhoneKeySearch IsNot Nothing Then IsAdminMode = cPhoneKeySearch.IsAdminMode
        End If

        CtrMode = ""
        CtrError = ""

        'フォーム表示にともなうコントロール配置初期設定－－－－－－－－－－－－－－－－－－－－－－－－－－－
        cls_LC.All_load(Me, Nothing, "", CtrMode, "", "", 0, 0, 0, 0, 0, 0, CtrError)
        '表示位置，モード等遷移NO
        'フォームの大きさ設定
        If Me.Top = -1 And Me.Left = -1 Then
            Me.Top = 2
            Me.Left = 2
            Me.Width = Sagyou_Width - 2
            Me.Height = Sagyou_Height - Me.Top
        End If
        ' Restored sizes larger than the working area are trimmed so the form stays on screen.
        If Me.Width > Sagyou_Width Then
            Me.Width = Sagyou_Width - 2
        End If

        If Me.Height > Sagyou_Height Then
            Me.Height = Sagyou_Height - Me.Top
        End If

        '参照する設定類をまとめてSELECT
        Select_Config()

        Frm_InitialConfig()
        Me.MinimumSize = New Size(Form_MinWidth, Form_MinHeight)

        Cursor.Current = Cursors.WaitCursor

        ' Only the 50音 screen reads the tab preselected by Frm_InitialConfig; other screens read
        ' tab 0.
        If R_Proc = "50音" Then
            PhoneRec_Read(TabMain.SelectedIndex)
        Else
            PhoneRec_Read()
        End If

        'Excelの場合だけでいい気がするけど、処理は何発か後ろだしInitは必要そうだな
        MeisaiGrid_Init()
        If IsAdminMode Then
            MeisaiGrid_Disp()
        Else
            MeisaiGrid_Disp_Multi()
        End If

        Visible = True

        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Set only after Load has finished, which lets the tab and target handlers reload the grid
    ''' from now on.
    ''' </summary>
    Private Sub Me_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Flg_Shown = True
    End Sub

    Private Sub Me_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        '終了処理
        Local_Unload()

    End Sub

    ''' <summary>
    ''' Brings the size back to at least the configured minimum after a manual resize.
    ''' </summary>
    Private Sub PhoneExpPreview_ResizeEnd(sender As Object, e As EventArgs) Handles MyBase.ResizeEnd
        If Me.Height < Form_MinHeight Then Me.Height = Form_MinHeight
        If Me.Width < Form_MinWidth Then Me.Width = Form_MinWidth
    End Sub

    ''' <summary>
    ''' Builds the tab set for R_Proc and then copies every tab caption into ChkListTarget, so
    ''' checklist item i always matches tab i, which OutputFile relies on when exporting checked
    ''' tabs.
    ''' </summary>
    Private Sub Frm_InitialConfig()
        MeisaiGridView.Visible = False
        If Me.Width > Sagyou_Width Then
            Me.Width = Sagyou_Width - 2
        End If
        MeisaiGridView.Visible = True

        Select Case R_DispType
            Case 2
                LblOutMode.Text = "モバイル用"
            Case Else
                LblOutMode.Text = "通常"
        End Select

        ' Target index 0 means all tabs, 1 the shown tab and 2 the checked tabs; OutputFile and
        ' the CSV button test these indexes.
        CmbTarget.Items.Clear()
        CmbTarget.Items.AddRange({"全てのタブ", "表示中のタブ", "任意のタブ"})
        CmbTarget.SelectedIndex = 0

        TabMain.TabPages.Clear()
        Select Case R_Proc
            Case "パーソナル", "スペシャル"
                PersonalList_TabNameLoad()
                ' Pages are added only as needed, so with six names six tabs are made, captioned
                ' in order.
                For tabIdx As Integer = 0 To PersonalTabName_Cnt - 1
                    If tabIdx >= TabMain.TabPages.Count Then TabMain.TabPages.Add("")
                    TabMain.TabPages(tabIdx).Text = PersonalTabName(tabIdx)
                Next
            Case "50音"
                ' Ten kana-row tabs at indexes 0 to 9, followed by その他 at 10 and 全表示 at 11;
                ' PhoneRec_Read builds its filter from these captions.
                Dim moji As String = "アカサタナハマヤラワ"
                For idx As Integer = 0 To moji.Length - 1
                    TabMain.TabPages.Add(moji.Substring(idx, 1) & "行")
                Next
                TabMain.TabPages.Add("その他")
                TabMain.TabPages.Add("全表示")
                ' The preselected index must also carry the caption the caller sent; e.g. mode "3"
                ' with data "タ行" selects the fourth tab and turns on the filter. Val of empty or
                ' non-numeric text is 0, so such a mode is compared against the first tab.
                Dim selectedTabIdx As Integer = Val(R_DisplayOptionMode)
                If selectedTabIdx >= 0 Then
                    If selectedTabIdx < TabMain.TabCount AndAlso TabMain.TabPages(selectedTabIdx).Text = R_DisplayOptionData Then
                        HasFilter = True
                        LblFilter.Show()
                        TabMain.SelectedIndex = selectedTabIdx
                        ' Setting the text to an existing item selects that item, i.e. target
                        ' index 1.
                        CmbTarget.Text = "表示中のタブ"
                    Else
                        MessageBox.Show("タブ情報がメイン画面と一致しないため、自動絞込機能はOFFとなります。",
                                        "プレビュー初期表示", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If
                End If
            Case "検索"
                ' Search results always form one tab and export only the shown grid, so the target
                ' choice is locked.
                Me.Text = "Excel出力内容プレビュー　" & R_DisplayOptionMode
                TabMain.TabPages.Add("検索結果")
                CmbTarget.Text = "表示中のタブ"
                CmbTarget.Enabled = False
                HasFilter = True
                LblFilter.Show()
            Case Else
                ' Any other caller gets a single tab with its own name; PhoneRec_Read returns no
                ' rows for it.
                TabMain.TabPages.Add(R_Proc)
        End Select

        '表示対象のタブカスタマイズ用リストへの投入
        ChkListTarget.Items.Clear()
        For idx As Integer = 0 To TabMain.TabCount - 1
            ChkListTarget.Items.Add(TabMain.TabPages(idx).Text)
        Next
        PnlCheck.BringToFront()

    End Sub

    ''' <summary>
    ''' Rebuilds the columns from OutputFormat: it creates MeisaiGrid_Col columns, then gives each
    ''' used entry its scaled width, title and alignment at column Pos - 1. Columns no entry points
    ''' to keep their defaults. It must run after Select_Config and before either fill method.
    ''' </summary>
    Private Sub MeisaiGrid_Init()
        Dim idx As Integer

        MeisaiGridView.Visible = False

        '編集不可行表示属性DataGrid初期設定(グリッドに定数項目データをセットする場合に使用）
        Me.MeisaiGridView.AllowUserToDeleteRows = False
        ' 以前のデータをクリア
        Me.MeisaiGridView.Columns.Clear()
        Me.MeisaiGridView.Rows.Clear()
        'カラムヘッダーの文字の中央ぞろえ
        Me.MeisaiGridView.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        'headerにかかる項目文字の改行
        Me.MeisaiGridView.RowHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.True
        Me.MeisaiGridView.EnableHeadersVisualStyles = False
        'カラム数設定（必要な最大カラム数を設定する（不要カラムの非表示は後段にて行う））
        Me.MeisaiGridView.ColumnCount = MeisaiGrid_Col
        For idx = 0 To PhoneName_Cnt - 1
            If OutputFormat(idx).Use = 1 Then
                ' Width is scaled by R_Scale; e.g. width 120 stays 120 at "100" and would become
                ' 180 at "150".
                Me.MeisaiGridView.Columns(OutputFormat(idx).Pos - 1).Width = OutputFormat(idx).Width * (Val(R_Scale) / 100)
                '見出し名
                Me.MeisaiGridView.Columns(OutputFormat(idx).Pos - 1).HeaderText = OutputFormat(idx).Title
                Select Case OutputFormat(idx).Alignment
                    Case 16
                        Me.MeisaiGridView.Columns(OutputFormat(idx).Pos - 1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                    Case 32
                        Me.MeisaiGridView.Columns(OutputFormat(idx).Pos - 1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    Case 64
                        Me.MeisaiGridView.Columns(OutputFormat(idx).Pos - 1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    ' Any other code leaves the column at the grid's default alignment.
                    Case Else
                End Select

            End If
        Next idx

        'フォント設定
        Me.MeisaiGridView.Font = New Font(MeisaiGrid_FontName, Convert.ToDouble(MeisaiGrid_FontSize) * (Val(R_Scale) / 100))
        'GRID移動不可設定(ユーザアクセス不可）
        Me.MeisaiGridView.AllowUserToDeleteRows = False
        Me.MeisaiGridView.AllowUserToAddRows = False
        Me.MeisaiGridView.AllowUserToResizeRows = False
        Me.MeisaiGridView.MultiSelect = False
        Me.MeisaiGridView.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        '行ヘッダの非表示
        MeisaiGridView.Visible = True
        ' With no column there is nothing to number, so the row header is hidden.
        If MeisaiGrid_Col = 0 Then MeisaiGridView.RowHeadersVisible = False

    End Sub

    ''' <summary>
    ''' Fills one grid row per PhoneRec entry. RowCount is first set to the full count, kept rows
    ''' are written from row 0 on through GridPoint, and RowCount is cut back to GridPoint at the
    ''' end, so filtered-out records leave no gaps.
    ''' </summary>
    Private Sub MeisaiGrid_Disp()
        Dim GridPoint As Integer
        Dim index As Integer
        Dim colidx As Integer
        Dim flg As Boolean
        ' Placeholder list, replaced by the caller's keys when a filter is active.
        Dim filteredPhoneList As String() = {""}

        MeisaiGridView.RowCount = PhoneRec_Cnt
        GridPoint = 0

        '絞込状態を反映
        If HasFilter Then
            ' If the caller form is gone or no longer filtering, the filter is dropped and its
            ' label hidden, so all records show.
            Select Case R_Proc
                Case "50音"
                    If cPhoneKeySearch Is Nothing Then
                        HasFilter = False
                        LblFilter.Hide()
                    Else
                        If cPhoneKeySearch.IsFiltering Then
                            filteredPhoneList = cPhoneKeySearch.GetFilteredItems("")
                        Else
                            HasFilter = False
                            LblFilter.Hide()
                        End If
                    End If
                Case "検索"
                    If cPhoneDisp Is Nothing Then
                        HasFilter = False
                        LblFilter.Hide()
                    Else
                        If cPhoneDisp.IsFiltering Then
                            filteredPhoneList = cPhoneDisp.GetFilteredItems("")
                        Else
                            HasFilter = False
                            LblFilter.Hide()
                        End If
                    End If
            End Select
        End If

        If MeisaiGrid_Col > 0 Then 'ExcelExportの設定行が一つも無ければ、ここは全部すっとばす
            Dim cPhone As New DevClassLib.ClassPhone
            Dim cData As String

            For index = 0 To MeisaiGridView.RowCount - 1 'フィルタリングされたデータ数分ループ
                flg = True
                If HasFilter Then
                    ' Records whose key is not in the caller's filtered list are skipped.
                    If filteredPhoneList.Contains(PhoneRec(index).M01_RecordKey) = False Then
                        flg = False
                    End If
                End If
                If flg Then
                    '行の高さを設定
                    MeisaiGridView.Rows(GridPoint).Height = MeisaiGrid_RowHeight * (Val(R_Scale) / 100)
                    For colidx = 0 To PhoneName_Cnt - 1
                        If OutputFormat(colidx).Use = 1 Then
                            Select Case OutputFormat(colidx).Value.ToLower
                                ' These phone fields go through TelNumberFormat, e.g.
                                ' "12345678901" becomes "123-4567-8901".
                                Case "smartphone", "outsidephone", "phsoutphone", "companyoutphone", "ipoutphone", "analogoutphone", "mobileoutphone",
                                         "extnumber", "phsinphone", "companyinphone", "ipinphone", "analoginphone", "mobileinphone"
                                    cData = TelNumberFormat(cPhone.GetFieldData(OutputFormat(colidx).Value, PhoneRec(index)))
                                Case Else
                                    cData = cPhone.GetFieldData(OutputFormat(colidx).Value, PhoneRec(index))
                            End Select
                            ' The prefix is added only to non-blank values, so an empty phone
                            ' field stays empty instead of showing the prefix alone.
                            If cData.Trim <> "" Then cData = OutputFormat(colidx).Prefix & cData 'サフィックス未実装に付き暫定対応

                            MeisaiGridView.Item(OutputFormat(colidx).Pos - 1, GridPoint).Value = cData
                        End If
                    Next
                    GridPoint += 1
                End If
            Next
        End If

        MeisaiGridView.RowCount = GridPoint
        LblRecCnt.Text = CType(MeisaiGridView.RowCount, String) & " 件"
        ' Scrolls to the top only when rows exist, since the first displayed index needs a valid
        ' row.
        If MeisaiGridView.RowCount > 0 Then MeisaiGridView.FirstDisplayedScrollingRowIndex = 0
        ' Clearing the current cell leaves no row highlighted after filling.
        MeisaiGridView.CurrentCell = Nothing
        BtnExcelOutput.Focus()


    End Sub

    ''' <summary>
    ''' Used outside admin mode. Builds PhoneRecMulti with one entry per phone type that has an
    ''' inside or outside number, writing the type label into M01_Syurui, the formatted inside
    ''' number into M01_ExtNumber and the outside number into M01_SmartPhone, then fills the grid
    ''' from it with the same filtering and compaction as MeisaiGrid_Disp.
    ''' </summary>
    Private Sub MeisaiGrid_Disp_Multi()
        Dim GridPoint As Integer
        Dim index As Integer
        Dim colidx As Integer

        ' The three arrays run in parallel: index i gives the label and the inside and outside
        ' field names of one phone type, and OptData 1 to 5 selects index 0 to 4.
        Dim sTelBrand() As String = {"PHS", "社給", "IP", "アナログ", "日病"}
        Dim sInFields() As String = {"phsInPhone", "companyInPhone", "ipInPhone", "analogInPhone", "mobileInPhone"}
        Dim sOutFields() As String = {"phsOutPhone", "companyOutPhone", "ipOutPhone", "analogOutPhone", "mobileOutPhone"}

        Dim cPhone As New DevClassLib.ClassPhone

        Dim idxOrg As Integer
        Dim idxBrand As Integer

        Dim cData As String
        Dim flg As Boolean
        Dim inTel As String
        Dim outTel As String

        Dim flgPerSpe As Boolean
        Dim filteredPhoneList As String() = {""}
        ' On the list screens a stored option limits a record to a single phone type.
        flgPerSpe = (R_Proc = "パーソナル" OrElse R_Proc = "スペシャル")
        MeisaiGridView.RowCount = PhoneRec_Cnt
        GridPoint = 0

        If HasFilter Then
            Select Case R_Proc
                Case "50音"
                    If cPhoneKeySearch Is Nothing Then
                        HasFilter = False
                        LblFilter.Hide()
                    Else
                        If cPhoneKeySearch.IsFiltering Then
                            filteredPhoneList = cPhoneKeySearch.GetFilteredItems("")
                        Else
                            HasFilter = False
                            LblFilter.Hide()
                        End If
                    End If
                Case "検索"
                    If cPhoneDisp Is Nothing Then
                        HasFilter = False
                        LblFilter.Hide()
                    Else
                        If cPhoneDisp.IsFiltering Then
                            filteredPhoneList = cPhoneDisp.GetFilteredItems("")
                        Else
                            HasFilter = False
                            LblFilter.Hide()
                        End If
                    End If
            End Select
        End If


        PhoneRecMulti = Nothing
        PhoneRecMulti_Cnt = 0
        '一旦Typeなしの全項目Loadを行う
        For idxOrg = 0 To PhoneRec_Cnt - 1
            ReDim Preserve PhoneRecMulti(PhoneRecMulti_Cnt)
            ' The first copy of each record is reused for its first phone type with numbers, so a
            ' record gets one row per such type and at least one row.
            cPhone.PhoneCopy(PhoneRec(idxOrg), PhoneRecMulti(PhoneRecMulti_Cnt))
            Dim idxFirst As Integer = PhoneRecMulti_Cnt
            Dim countIdx As Integer = 0 '各個人の初出以外はレコード生成
            With PhoneRecMulti(idxFirst)
                .MultiFlg = "0"
                .OriginalIndex = idxOrg
            End With

            'パーソナル又はスペシャル画面から起動された場合、出力対象は登録された一件のTypeのみ
            If flgPerSpe AndAlso Val(PhoneRec(idxOrg).OptData) >= 1 AndAlso Val(PhoneRec(idxOrg).OptData) <= 5 Then

                ' e.g. OptData "2" gives index 1, and only that type's numbers go into the single
                ' row, even when both are blank.
                Dim idxBrandSel As Integer = Val(PhoneRec(idxOrg).OptData) - 1

                inTel = cPhone.GetFieldData(sInFields(idxBrandSel), PhoneRecMulti(idxFirst))
                outTel = cPhone.GetFieldData(sOutFields(idxBrandSel), PhoneRecMulti(idxFirst))

                PhoneRecMulti(PhoneRecMulti_Cnt).M01_Syurui = sTelBrand(idxBrandSel)
                PhoneRecMulti(PhoneRecMulti_Cnt).M01_ExtNumber = TelNumberFormat(inTel)
                PhoneRecMulti(PhoneRecMulti_Cnt).M01_SmartPhone = TelNumberFormat(outTel)


            Else
                For idxBrand = 0 To sTelBrand.Length - 1
                    inTel = cPhone.GetFieldData(sInFields(idxBrand), PhoneRecMulti(idxFirst))
                    outTel = cPhone.GetFieldData(sOutFields(idxBrand), PhoneRecMulti(idxFirst))
                    ' Example: a record with a PHS inside number and an IP outside number gives
                    ' two rows, the first copy with the PHS label and a new copy with MultiIndex 2
                    ' and the IP label, both with MultiFlg "1". A record with no numbers keeps one
                    ' row with its fields untouched.
                    If inTel <> "" Or outTel <> "" Then
                        If countIdx <> 0 Then
                            PhoneRecMulti_Cnt += 1
                            ReDim Preserve PhoneRecMulti(PhoneRecMulti_Cnt)
                            cPhone.PhoneCopy(PhoneRec(idxOrg), PhoneRecMulti(PhoneRecMulti_Cnt))

                            PhoneRecMulti(PhoneRecMulti_Cnt).MultiFlg = "1"
                            PhoneRecMulti(PhoneRecMulti_Cnt).OriginalIndex = idxOrg
                            PhoneRecMulti(PhoneRecMulti_Cnt).MultiIndex = idxBrand
                            PhoneRecMulti(PhoneRecMulti_Cnt).MultiCnt = idxBrand

                            PhoneRecMulti(idxFirst).MultiFlg = "1"
                        End If
                        PhoneRecMulti(PhoneRecMulti_Cnt).M01_Syurui = sTelBrand(idxBrand)
                        PhoneRecMulti(PhoneRecMulti_Cnt).M01_ExtNumber = TelNumberFormat(inTel)
                        PhoneRecMulti(PhoneRecMulti_Cnt).M01_SmartPhone = TelNumberFormat(outTel)
                        countIdx += 1
                    End If
                Next
            End If

            ' Moves past the last entry written for this record, so the next record starts in a
            ' fresh slot.
            PhoneRecMulti_Cnt += 1
        Next

        ' The grid is sized to the expanded count before the filter decides which rows stay.
        MeisaiGridView.RowCount = PhoneRecMulti_Cnt
        If MeisaiGrid_Col > 0 Then 'ExcelExportの設定行が一つも無ければ、ここは全部すっとばす

            For index = 0 To MeisaiGridView.RowCount - 1 'フィルタリングされたデータ数分ループ

                flg = True
                If HasFilter Then
                    ' The filter compares the original record key, so every expanded row of a
                    ' matching record is kept.
                    If filteredPhoneList.Contains(PhoneRecMulti(index).M01_RecordKey) = False Then
                        flg = False
                    End If
                End If
                If flg Then
                    '行の高さを設定
                    MeisaiGridView.Rows(GridPoint).Height = MeisaiGrid_RowHeight * (Val(R_Scale) / 100)
                    For colidx = 0 To PhoneName_Cnt - 1
                        If OutputFormat(colidx).Use = 1 Then
                            ' The phone fields set above are already formatted; other fields are
                            ' shown as stored.
                            cData = cPhone.GetFieldData(OutputFormat(colidx).Value, PhoneRecMulti(index))
                            If cData.Trim <> "" Then cData = OutputFormat(colidx).Prefix & cData 'サフィックス未実装に付き暫定対応
                            MeisaiGridView.Item(OutputFormat(colidx).Pos - 1, GridPoint).Value = cData
                        End If
                    Next
                    GridPoint += 1
                End If
            Next
        End If
        MeisaiGridView.RowCount = GridPoint
        LblRecCnt.Text = CType(MeisaiGridView.RowCount, String) & " 件"
        If MeisaiGridView.RowCount > 0 Then MeisaiGridView.FirstDisplayedScrollingRowIndex = 0
        MeisaiGridView.CurrentCell = Nothing
        BtnExcelOutput.Focus()

    End Sub

    ''' <summary>
    ''' Inserts hyphens only into a trimmed, numeric, 11-character string with no hyphen, as 3-4-4:
    ''' "12345678901" becomes "123-4567-8901". Anything else, such as a 10-digit string, comes back
    ''' trimmed but otherwise unchanged, and an exception also returns that trimmed value.
    ''' </summary>
    Private Function TelNumberFormat(tel As String, Optional mode As String = "-") As String
        Dim retVal As String

        tel = tel.Trim
        retVal = tel

        Try

            Select Case mode
                Case "-"
                    If tel.Length = 11 AndAlso IsNumeric(tel) AndAlso InStr(tel, "-") = 0 Then
                        retVal = tel.Substring(0, 3) & "-" & tel.Substring(3, 4) & "-" & tel.Substring(7, 4)
                    End If
            End Select

        Catch ex As Exception

        End Try

        Return retVal
    End Function

    ''' <summary>
    ''' Hands the scale and window title, joined with "|", to All_UNload together with the display
    ''' type, then clears cPhoneExpPreview; runs from FormClosed.
    ''' </summary>
    Public Sub Local_Unload()
        '終了処理
        Dim CLS As New DevClassLib.ClassCommon
        CLS.All_UNload(Me, R_Scale & "|" & Text, "", "", 0, 0, 0, 0, 0, 0, CType(R_DispType, String) & "|")
        cPhoneExpPreview = Nothing
    End Sub

    Private Sub BtnExcelOutput_Click(sender As Object, e As EventArgs) Handles BtnExcelOutput.Click
        OutputFile("Excel")
    End Sub

    Private Sub BtnCSVOutput_Click(sender As Object, e As EventArgs) Handles BtnCSVOutput.Click
        ' CSV output takes only the grid as shown, so any other target choice is refused.
        If CmbTarget.SelectedIndex <> 1 Then
            MessageBox.Show("CSV出力を行うには、出力対象を「表示中のタブ」としてください。",
                            "CSV出力", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        OutputFile("CSV")
    End Sub

    ''' <summary>
    ''' Works out the screen name, the file name and a confirmation message, then either writes the
    ''' shown grid in one call (target 1, or any 検索 call) or writes each targeted tab in turn as one
    ''' Excel job. Cancelling the confirmation or an empty result ends without output.
    ''' </summary>
    Private Sub OutputFile(fileType As String)
        Dim orgScreenName As String = "電話帳"
        Dim headerStr As String = ""
        Dim titleText As String = ""
        Dim outType As String = "Excel"
        ' Any file type other than "CSV", compared case-insensitively, gives Excel.
        If fileType.ToUpper = "CSV" Then outType = "CSV"
        Select Case R_Proc
            Case "パーソナル"
                orgScreenName = "パーソナルリスト"
            Case "スペシャル"
                orgScreenName = "スペシャルリスト"
            Case "50音"
                orgScreenName = "電話帳50音"
            Case "検索"
                headerStr = "Title"
                titleText = "電話帳検索結果 " & R_DisplayOptionMode
                ' Search output is a single grid, so an empty one stops here whatever the target.
                If MeisaiGridView.RowCount = 0 Then
                    MessageBox.Show("出力データがありません。",
                                    "データ出力", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
        End Select
        Dim outFileName As String = "電話帳"
        Dim fileTailStr = ""

        Dim outPageMsg As String

        Select Case CmbTarget.SelectedIndex
            Case 0 '全てのタブ
                If R_Proc = "検索" Then
                    outPageMsg = "検索結果を出力します。"
                    If HasFilter Then
                        outPageMsg &= vbCrLf & "※検索結果画面の絞込状態が反映されています。"
                    End If
                    ' The file name is the tab caption followed by today's date as yyyyMMdd.
                    outFileName = TabMain.TabPages(TabMain.SelectedIndex).Text & Now.ToString("yyyyMMdd")
                Else
                    outPageMsg = "全てのタブ（" & TabMain.TabCount & "タブ）を出力します。" & vbCrLf & "※項目数が0件のタブはスキップされます。"
                End If
            Case 1 '表示中のタブ
                ' Index -1 means no tab is selected, which ends without output.
                If TabMain.SelectedIndex >= 0 Then
                    If MeisaiGridView.RowCount <= 0 Then
                        MessageBox.Show("出力データがありません。",
                                        "データ出力", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                    outFileName = TabMain.TabPages(TabMain.SelectedIndex).Text
                    outPageMsg = "表示中のタブ（" & outFileName & "）を出力します。"
                    If HasFilter Then
                        outPageMsg &= vbCrLf & "※電話帳メイン画面の絞込状態が反映されています。"
                    End If

                Else
                    Exit Sub
                End If
            Case 2 'チェックされたタブ
                If ChkListTarget.CheckedItems.Count <= 0 Then
                    MessageBox.Show("出力対象をチェックしてください。",
                                    "データ出力", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                outPageMsg = "チェックされたタブ（" & ChkListTarget.CheckedItems.Count & "タブ）を出力します。" & vbCrLf & "※項目数が0件のタブはスキップされます。"
            Case Else
                Exit Sub
        End Select

        If MessageBox.Show(outPageMsg, "データ出力", MessageBoxButtons.OKCancel, MessageBoxIcon.Information) = DialogResult.Cancel Then Exit Sub

        ' Mobile display appends "Mobile" to the screen name and passes "TEL" as the file tail.
        If R_DispType = 2 Then '画面の表示モードが携帯用なら
            orgScreenName &= "Mobile"
            fileTailStr = "TEL"
        End If

        Dim cls_Out As New DevClassLib.ClassOutput

        Dim rtn As String
        Dim outStartRow As Integer = 2
        Dim outLastRow As Integer = 0
        Dim lastRtn As String = ""
        Dim tabIdx As Integer
        Dim orgUserCode As String

        tabIdx = CmbTarget.SelectedIndex

        ' Only the パーソナル screen passes the user code to Excel_Output; other screens pass blank.
        orgUserCode = If(R_Proc = "パーソナル", R_UserCode, "")

        If tabIdx = 1 OrElse R_Proc = "検索" Then '表示中のタブが選択されている場合，変数とLoopを使わずデータ出力を行う
            If outType = "CSV" Then
                Dim csvHeader As String = ""
                Dim csvDestPath As String = orgScreenName & "_" & outFileName
                Dim csvDestfilename As String = "" '空の場合、csvDestpath + ".csv" となる
                ' The checkbox adds the "NoHeader" flag to the header argument of CSV_Output.
                If ChkNoHeader.Checked Then csvHeader &= "NoHeader"
                rtn = cls_Out.CSV_Output(R_Proc, MeisaiGridView, csvDestPath, csvDestfilename, csvHeader)
                If rtn = "OK" Then
                    MessageBox.Show("CSVへの出力が完了しました。", "データ出力", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                ' One call with "DataOutput" writes the whole grid; a search passes "Title" and
                ' its title text as the header.
                cls_Out.Excel_Output("DataOutput", MeisaiGrid_FontName, Convert.ToInt32(MeisaiGrid_FontSize), MeisaiGridView,
                                    outStartRow, orgScreenName, outFileName, fileTailStr, HyperLinkTargetCols, orgUserCode, headerStr, titleText, "")
            End If
        Else 'Tab指定をLoopで見ていく
            Dim tmpTabSelectedIndex As Integer
            Dim prog As New DevClassLib.Progress 'Progressバー生成…暫定対応 全てのタブを対象とする場合、件数が多いため必須

            prog.Proc_cnt1 = 0
            ' The progress maximum is the number of targeted tabs: the checked items for target 2,
            ' every tab otherwise.
            prog.Proc_cnt2 = If(tabIdx = 2, ChkListTarget.CheckedItems.Count, TabMain.TabCount)
            prog.Proc_Max = prog.Proc_cnt2

            prog.TopMost = True
            prog.Show()
            prog.TitleText = "Excelに出力中"
            Dim outRows As Integer = 0

            Dim outFunction As String

            Dim targetFlg As Boolean

            tmpTabSelectedIndex = TabMain.SelectedIndex

            For idx = 0 To TabMain.TabCount - 1
                'SELECTするタブのインデックスを変えるだけでITEMS、GRID、Titleが変わってくれるらしい。素晴らしい。
                prog.ProgressValue = outRows

                ' For target 2 a tab is written only if its checklist item is checked; checklist
                ' index idx matches tab idx.
                targetFlg = False
                If tabIdx = 2 Then
                    targetFlg = ChkListTarget.GetItemChecked(idx)
                Else
                    targetFlg = True
                End If
                If targetFlg Then
                    ' Selecting the tab fires TabMain_SelectedIndexChanged, which reloads the grid
                    ' for that tab before it is written; the tab already shown when the loop
                    ' reaches it keeps its current grid, since selecting the same index raises no
                    ' change.
                    TabMain.SelectedIndex = idx
                    If MeisaiGridView.RowCount > 0 Then
                        ' The first written tab starts the Excel job and later ones append to it;
                        ' tabs with no rows are skipped and not counted.
                        If outLastRow = 0 Then
                            outFunction = "DataOutputStart"
                        Else
                            outFunction = "DataOutputNext"
                        End If
                        outFileName = TabMain.TabPages(idx).Text
                        lastRtn = cls_Out.Excel_Output(outFunction, MeisaiGrid_FontName, Convert.ToInt32(MeisaiGrid_FontSize), MeisaiGridView,
                                                        outStartRow, orgScreenName, outFileName, fileTailStr, HyperLinkTargetCols, orgUserCode, "", "", "")
                        ' Any result other than "OK" stops the loop, and the closing call below is
                        ' then skipped.
                        If lastRtn <> "OK" Then
                            'もし異常終了した場合、何が起きてもPrgressは消す
                            Exit For
                        End If
                        outLastRow += 1
                    End If
                    ' outRows counts targeted tabs for the progress bar, whether or not they had
                    ' rows.
                    outRows += 1
                End If
            Next

            prog.Close()
            prog.Dispose()

            ' outLastRow counts the tabs written; zero means every targeted tab was empty.
            If outLastRow > 0 Then

                'Excel終了時にDataSheetをクローズ
                If lastRtn = "OK" Then
                    cls_Out.Excel_Output("DataOutputEnd", MeisaiGrid_FontName, Convert.ToInt32(MeisaiGrid_FontSize), MeisaiGridView,
                                        outStartRow, orgScreenName, outFileName, fileTailStr, HyperLinkTargetCols, orgUserCode, "", "", "")

                    ' After a successful checked-tab export the checklist panel folds up.
                    If tabIdx = 2 Then PnlCheck_Switch("Close")
                End If

            Else
                MessageBox.Show("出力データがありません。",
                            "データ出力", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            ' Restores the user's tab, which reloads its grid through the change handler.
            TabMain.SelectedIndex = tmpTabSelectedIndex

        End If

    End Sub

    ''' <summary>
    ''' Clicking a header, e.g. to sort, leaves no current cell highlighted.
    ''' </summary>
    Private Sub MeisaiGridView_ColumnHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles MeisaiGridView.ColumnHeaderMouseClick
        MeisaiGridView.CurrentCell = Nothing
    End Sub

    ''' <summary>
    ''' Together with MouseUp, lets a click on an already-selected row deselect it: MouseDown keeps
    ''' the row index in Tag only when that row was selected beforehand, and MouseUp then clears the
    ''' selection for any button but the right one.
    ''' </summary>
    Private Sub MeisaiGridView_MouseDown(sender As Object, e As MouseEventArgs) Handles MeisaiGridView.MouseDown
        Dim ht As Object = sender.HitTest(e.X, e.Y)
        sender.Tag = Nothing

        'セルの上でクリックされた時、その行のインデックスをDataGridView.Tagプロパティに記憶する
        If ht.Type = DataGridViewHitTestType.RowHeader OrElse
                ht.Type = DataGridViewHitTestType.Cell Then
            If sender.Rows(ht.RowIndex).Selected Then
                'すでに選択されていた場合は、解除しないようにする
                sender.Tag = ht.RowIndex
            End If
        End If
    End Sub

    Private Sub MeisaiGridView_MouseUp(sender As Object, e As MouseEventArgs) Handles MeisaiGridView.MouseUp
        If TypeOf sender.Tag Is Integer AndAlso
                e.Button <> Windows.Forms.MouseButtons.Right Then
            '記憶されているインデックスのセルをクリックされたものとする
            sender.Rows(CType(sender.Tag, Integer)).Selected = False
            MeisaiGridView.CurrentCell = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Row numbers are 1-based and drawn right-aligned 4 pixels inside the header edge, in the
    ''' row's font and colour, with the grid's own as fallback.
    ''' </summary>
    Private Sub MeisaiGridView_RowPostPaint(sender As Object, e As DataGridViewRowPostPaintEventArgs) Handles MeisaiGridView.RowPostPaint
        '行ヘッダのセルに行番号を表示する
        Dim flgs As TextFormatFlags = TextFormatFlags.Right Or TextFormatFlags.VerticalCenter
        Dim rect As New Rectangle(e.RowBounds.Location.X,
            e.RowBounds.Location.Y,
            MeisaiGridView.RowHeadersWidth - 4,
            e.RowBounds.Height)

        'DataGridView.RowHeadersDefaultCellStyleを使うともうちょっと細かい設定ができる
        TextRenderer.DrawText(e.Graphics,
            (e.RowIndex + 1).ToString(),
            If(e.InheritedRowStyle.Font, CType(sender, DataGridView).Font),
            rect,
            If(e.InheritedRowStyle.ForeColor.IsEmpty, CType(sender, DataGridView).ForeColor, e.InheritedRowStyle.ForeColor),
            flgs)
    End Sub

    ''' <summary>
    ''' Without this handler the grid compares text, so "10" sorts before "9"; here right-aligned
    ''' columns compare Val results, putting 9 before 10. Columns with other alignments keep the
    ''' text comparison.
    ''' </summary>
    Private Sub MeisaiGridView_SortCompare(sender As Object, e As DataGridViewSortCompareEventArgs) Handles MeisaiGridView.SortCompare
        '数値列ごとのソートに対応（対象：右揃え列）
        If MeisaiGridView.Columns(e.Column.Index).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight Then
            ' Cell values in right-aligned columns are read as numbers, with empty or non-numeric
            ' text counting as 0. The comparison of the two values gives the order.
            e.SortResult = Val(Convert.ToString(e.CellValue1)).CompareTo(Val(Convert.ToString(e.CellValue2)))
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Reads all settings before the form is built: shared values from cPhoneKeySearch, the grid
    ''' and form sizes from the PhoneExpPreview config record, and the column layout from the
    ''' PhoneName records into OutputFormat. Missing or invalid numbers are replaced by defaults
    ''' written back into PhoneExpPreview_Config.
    ''' </summary>
    Private Sub Select_Config()
        Dim cConfig As New DevClassLib.ClassConfig
        Dim index As Integer

        ' When cPhoneKeySearch is Nothing the structure keeps its initial values.
        If cPhoneKeySearch IsNot Nothing Then PhoneKeySearchConfig = cPhoneKeySearch.PhoneKeySearchConfig

        With PhoneKeySearchConfig
            AdminPassword = .M90_yobi8.Trim
            ' A blank M90_yobi8 marks Authenticated as already true.
            If AdminPassword = "" Then Authenticated = True
            ' A blank M90_yobi41 is filled with the default status text before it is copied to
            ' MaskStatus.
            If .M90_yobi41.Trim = "" Then .M90_yobi41 = "使用中|公開" '有効、退職の設定（暫定）
            MaskStatus = .M90_yobi41.Trim

        End With 'PhoneKeySearchConfig

        R_DispUserCode = If(R_Proc = "スペシャル", AdminPassword, R_UserCode)

        If cPhoneKeySearch IsNot Nothing Then
            For index = 0 To 9
                OrderByString(index) = cPhoneKeySearch.OrderByString(index)
            Next
        Else
            For index = 0 To 9
                OrderByString(index) = ""
            Next
        End If

        cConfig.KeyD_Config.M90_configname = "PhoneExpPreview"
        ' A result of "NG" clears the structure, so every value below falls back to its default.
        If cConfig.ConfigSelect(14, cConfig.KeyD_Config, "") <> "NG" Then
            PhoneExpPreview_Config = cConfig.Get_Back_Config(0)

        Else
            cConfig.ConfigClear(PhoneExpPreview_Config)
        End If

        With PhoneExpPreview_Config
            ' e.g. "0", "-3" or "abc" in M90_yobi1 all become "25"; OrElse skips the conversion
            ' for non-numeric text, and each following value is checked the same way.
            If Not IsNumeric(.M90_yobi1) OrElse CType(.M90_yobi1, Integer) <= 0 Then .M90_yobi1 = "25"
            MeisaiGrid_Items = CType(.M90_yobi1, Integer)
            '行の高さ
            If Not IsNumeric(.M90_yobi2) OrElse CType(.M90_yobi2, Integer) <= 0 Then .M90_yobi2 = "21"
            MeisaiGrid_RowHeight = CType(.M90_yobi2, Integer)
            'フォント
            If .M90_yobi3.Trim = "" Then .M90_yobi3 = "Meiryo UI"
            MeisaiGrid_FontName = .M90_yobi3.Trim
            If Not IsNumeric(.M90_yobi4) OrElse CType(.M90_yobi4, Single) <= 0 Then .M90_yobi4 = "9.75"
            MeisaiGrid_FontSize = CType(.M90_yobi4, Single)
            If Not IsNumeric(.M90_yobi5) OrElse CType(.M90_yobi5, Integer) <= 0 Then .M90_yobi5 = "280"
            Form_MinHeight = CType(.M90_yobi5, Integer)
            If Not IsNumeric(.M90_yobi6) OrElse CType(.M90_yobi6, Integer) <= 0 Then .M90_yobi6 = "750"
            Form_MinWidth = CType(.M90_yobi6, Integer)
            '列設定のLoad
            ReDim OutputFormat(0)
            PhoneName_Cnt = 0
            'Phone Fieldの定義履歴の読込
            cConfig.KeyD_Config.M90_configname = "PhoneName"
            ' On "NG" PhoneName_Cnt stays 0 and no columns are defined.
            If cConfig.ConfigSelect(14, cConfig.KeyD_Config, "") <> "NG" Then
                PhoneName_Cnt = cConfig.GetRecordCount()
                ReDim PhoneName(PhoneName_Cnt - 1)

                For index = 0 To PhoneName_Cnt - 1
                    PhoneName(index) = cConfig.Get_Back_Config(CType(index, Short))
                Next

            End If 'ExcelExportの設定行が一つも無ければ、ここで止まる認識

            If PhoneName_Cnt > 0 Then

                ReDim OutputFormat(PhoneName_Cnt - 1)
                Dim Temporary As String
                Dim tmpWidth As String
                For index = 0 To PhoneName_Cnt - 1
                    With OutputFormat(index)
                        '電話帳項目テーブルの補正←テキストで取られていることが前提
                        .Value = PhoneName(index).M90_value.Trim
                        .Title = PhoneName(index).M90_yobi1.Trim
                        .Width = CType(Val(PhoneName(index).M90_yobi2), Integer)

                        ' Each screen and mode reads its own pair of fields: Temporary gets the
                        ' option text, such as "Prefix|TEL:|ColWidth|120", and ExcelCol the column
                        ' letters.
                        If R_DispType = 1 Then '通常モードの場合 Normal
                            Select Case R_Proc
                                Case "パーソナル", "スペシャル"
                                    Temporary = PhoneName(index).M90_yobi23.Trim
                                    .ExcelCol = PhoneName(index).M90_yobi24.Trim
                                Case "50音"
                                    If IsAdminMode Then
                                        Temporary = PhoneName(index).M90_yobi21.Trim
                                        .ExcelCol = PhoneName(index).M90_yobi20.Trim
                                    Else
                                        Temporary = PhoneName(index).M90_yobi27.Trim
                                        .ExcelCol = PhoneName(index).M90_yobi28.Trim
                                    End If
                                Case "検索"
                                    Temporary = PhoneName(index).M90_yobi11.Trim
                                    .ExcelCol = PhoneName(index).M90_yobi12.Trim
                                Case Else
                                    Temporary = PhoneName(index).M90_yobi27.Trim
                                    .ExcelCol = PhoneName(index).M90_yobi28.Trim
                            End Select

                        Else 'モバイルモードの場合
                            Temporary = PhoneName(index).M90_yobi31.Trim
                            .ExcelCol = PhoneName(index).M90_yobi32.Trim
                        End If

                        ' The column letters become a 1-based position, e.g. "F" gives 6 and "AB"
                        ' gives 28; blank letters turn the entry off.
                        .Pos = AlphaToNum(.ExcelCol)
                        .Use = If(.ExcelCol = "", "0", "1")
                        .Alignment = Val(PhoneName(index).M90_yobi4)



                        '0.a  Prefix                               '接頭辞     項目データの前に付加する辞
                        .Prefix = GetTargetSplitData("Prefix", Temporary).Trim

                        ' ToUpper makes the match case-insensitive, so "tel:" qualifies too.
                        Select Case .Prefix.ToUpper 'プレフィックスがある列は、ハイパーリンクの対象とする
                            Case "TEL:"
                                HyperLinkTargetCols &= .Title & "|"
                        End Select

                        '0.b  Suffix                               '接尾辞     項目データの後に付加する辞
                        .Suffix = ""
                        '0.c  ColWidth
                        tmpWidth = GetTargetSplitData("ColWidth", Temporary).Trim
                        ' A ColWidth option overrides the width from M90_yobi2; Val of non-numeric
                        ' text gives 0.
                        If tmpWidth <> "" Then .Width = CType(Val(tmpWidth), Integer)

                    End With

                Next

                '列の使用数を割り出し
                MeisaiGrid_Col = GetUseCols()

            End If

        End With

        ' With no usable column the grid stays empty and this warning is shown, but loading goes
        ' on.
        If MeisaiGrid_Col = 0 Then
            MessageBox.Show("Excel出力の列設定がありません。マスタを最新化するか、設定画面より管理者が列の登録を行ってください。",
                            "設定読込", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If


        cConfig = Nothing
    End Sub

    ''' <summary>
    ''' Returns the highest Pos among used entries, which is the column count the grid needs; e.g.
    ''' used positions 2, 6 and 27 give 27. The result is capped at 654.
    ''' </summary>
    Private Function GetUseCols() As Integer
        Dim retVal As Integer = 0
        Dim idx As Integer

        For idx = 0 To PhoneName_Cnt - 1
            If OutputFormat(idx).Use = 1 Then
                If OutputFormat(idx).Pos > retVal Then
                    retVal = OutputFormat(idx).Pos
                End If
            End If
        Next

        If retVal > 654 Then retVal = 654

        Return retVal
    End Function

    ''' <summary>
    ''' Loads one tab's personal list from the P01 name record whose code is R_DispUserCode for tab
    ''' 0 and R_DispUserCode &amp; ":" &amp; (tab + 1) otherwise, e.g. "X:3" for tab 2. Up to 50
    ''' slots are read in order, each "key|option"; blank keys are skipped and repeated key-option
    ''' pairs are kept once. A failed read leaves the list empty.
    ''' </summary>
    Private Sub PersonalList_Load(tabIdx As Integer)
        If tabIdx < 0 Then Exit Sub
        Dim rtn As String
        Dim cName As DevClassLib.ClassName
        Dim NameSelect_Rtn As DevClassLib.ClassName.TYPE_Name
        Dim record As PersonalList_Type
        Dim arrHiretu() As String
        Dim flgSame As Boolean

        PersonalList_Cnt = 0
        ReDim PersonalList(0)
        cName = New DevClassLib.ClassName

        cName.KeyD_Name.M09_namedivision = "P01"
        cName.KeyD_Name.M09_namecode = If(tabIdx = 0, R_DispUserCode, R_DispUserCode & ":" & (1 + tabIdx))

        rtn = cName.NameSelect(13)
        If rtn <> "OK" Then Exit Sub

        NameSelect_Rtn = cName.Get_Back_Name(0)

        For cnt = 1 To 50
            record.AllText = NameSelect_Rtn.yobiTbl(cnt).Trim

            arrHiretu = Split(record.AllText, "|")
            record.RecordKey = arrHiretu(0).Trim

            record.OptData = If(arrHiretu.Length >= 2, arrHiretu(1).Trim, "")
            If record.RecordKey <> "" Then '行IDがブランクではなく
                flgSame = False
                For index = 0 To PersonalList_Cnt - 1
                    ' Duplicates are judged on key and option together, so a record listed with
                    ' two different options stays twice and later yields two rows.
                    If PersonalList(index).RecordKey = record.RecordKey AndAlso
                        PersonalList(index).OptData = record.OptData Then
                        flgSame = True
                        Exit For
                    End If
                Next
                If Not flgSame Then
                    ReDim Preserve PersonalList(PersonalList_Cnt)
                    PersonalList(PersonalList_Cnt) = record
                    PersonalList_Cnt += 1
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sets the ClassPhone keys for the calling screen and tab, reads the matching rows into
    ''' PhoneRec and resets PhoneRecMulti. A negative tab index, an empty list or query, or an
    ''' unknown screen ends with PhoneRec_Cnt at 0 through ReadExit.
    ''' </summary>
    Private Sub PhoneRec_Read(Optional tabIdx As Integer = 0)
        Dim Loadpoint As Integer = 0
        Dim successCnt As Integer
        Dim rtn As String

        If tabIdx < 0 Then Exit Sub
        'Phoneを読み直し
        Loadpoint = 0
        successCnt = 0
        Dim cPhone As New DevClassLib.ClassPhone
        ' Admin mode reads without the status mask.
        cPhone.KeyMaskStatus = If(IsAdminMode, "", MaskStatus)

        Select Case R_Proc
            Case "パーソナル", "スペシャル"
                PersonalList_Load(tabIdx)
                If PersonalList_Cnt = 0 Then
                    PhoneRec_Cnt = 0
                    GoTo ReadExit
                End If

                Loadpoint = 16

                Dim reIDs() As String 'レコードのID(PersonalList().RecordKey)だけを取り出したarrayにする
                ReDim reIDs(PersonalList.Length - 1)
                For i = 0 To PersonalList.Length - 1
                    ' Single quotes are doubled and duplicates removed before joining; e.g. keys
                    ' A, B'C and A give 'A','B''C'.
                    reIDs(i) = PersonalList(i).RecordKey.Replace("'", "''")
                Next

                cPhone.KeyIN_Phone = "'" & String.Join("','", reIDs.Distinct) & "'"
            Case "50音"
                Dim moji As String = TabMain.TabPages(tabIdx).Text
                Dim tmpKanaNameFilter As String = ""
                ' Kana-row tabs pass a character-class pattern for their row as M01_KanaName with
                ' the kana order; その他 passes a pattern over the whole kana range, and 全表示 sets no
                ' name filter and uses the All order.
                If moji.EndsWith("行") Then
                    Select Case moji.Substring(0, 1)
                        Case "ア"
                            tmpKanaNameFilter = "[ア-オァ-ォ]"
                        Case "カ"
                            tmpKanaNameFilter = "[カ-コ]"
                        Case "サ"
                            tmpKanaNameFilter = "[サ-ソ]"
                        Case "タ"
                            tmpKanaNameFilter = "[タ-トッ]"
                        Case "ナ"
                            tmpKanaNameFilter = "[ナ-ノ]"
                        Case "ハ"
                            tmpKanaNameFilter = "[ハ-ホ]"
                        Case "マ"
                            tmpKanaNameFilter = "[マ-モ]"
                        Case "ヤ"
                            tmpKanaNameFilter = "[ヤ-ヨャ-ョ]"
                        Case "ラ"
                            tmpKanaNameFilter = "[ラ-ロ]"
                        Case "ワ"
                            tmpKanaNameFilter = "[ワヲンヰヱ]"
                    End Select
                    Loadpoint = 15
                    cPhone.KeyOrderBy = OrderByString(OrderByIdx.Kana)
                    cPhone.KeyD_Phone.M01_KanaName = tmpKanaNameFilter
                ElseIf moji = "その他" Then
                    Loadpoint = 151
                    cPhone.KeyOrderBy = OrderByString(OrderByIdx.Kana)
                    cPhone.KeyD_Phone.M01_KanaName = "[ア-ンァ-ォッャ-ョヲヰヱ]"
                Else
                    Loadpoint = 103
                    cPhone.KeyOrderBy = OrderByString(OrderByIdx.All)
                End If
            Case "検索"
                ' An empty query means there is no search to run.
                If R_DisplayOptionData.Trim = "" Then
                    PhoneRec_Cnt = 0
                    GoTo ReadExit
                Else
                    Loadpoint = 0
                    cPhone.RequestSql = R_DisplayOptionData
                End If
            Case Else
                '行があるとは思えないが…
                PhoneRec_Cnt = 0
                GoTo ReadExit
        End Select

        PhoneRec = Nothing
        PhoneRec_Cnt = 0
        rtn = cPhone.PhoneGetRows(Loadpoint)
        ' On any result but "OK" PhoneRec stays Nothing with a count of 0.
        If rtn = "OK" Then
            PhoneRec_Cnt = cPhone.GetRecordCount()
            ReDim PhoneRec(PhoneRec_Cnt - 1)
            For index = 0 To PhoneRec_Cnt - 1
                PhoneRec(index) = cPhone.Get_Back_Phone(index)

                successCnt += 1
            Next
        End If

        PhoneRecMulti = Nothing
        PhoneRecMulti_Cnt = 0

        ' The list screens reorder the rows into list order and attach each entry's option.
        If R_Proc = "パーソナル" OrElse R_Proc = "スペシャル" Then
            PersonalList_Sort()
        End If

ReadExit:
        cPhone = Nothing

    End Sub

    ''' <summary>
    ''' Rebuilds PhoneRec in PersonalList order from a copy of the read rows, giving each list entry
    ''' the first record with its key and copying the entry's OptData onto it. Entries with no
    ''' matching record are dropped, and a key listed twice yields two rows: list K2|1, K1, K2|3
    ''' over records K1, K2 gives K2 with 1, K1 with blank, K2 with 3.
    ''' </summary>
    Private Sub PersonalList_Sort()
        Dim idx1 As Integer
        Dim idx2 As Integer
        Dim recCntTmp As Integer
        If PhoneRec IsNot Nothing AndAlso
            PhoneRec.Count <> 0 Then

            Dim tmpPhoneRec() As DevClassLib.ClassPhone.Type_Phone = PhoneRec.Clone
            recCntTmp = PhoneRec_Cnt
            ReDim PhoneRec(0)
            PhoneRec_Cnt = 0
            Dim recOutCnt As Integer = 0

            For idx1 = 0 To PersonalList_Cnt - 1
                'PersonalListの順番に出力
                For idx2 = 0 To recCntTmp - 1
                    If tmpPhoneRec(idx2).M01_RecordKey = PersonalList(idx1).RecordKey Then
                        ReDim Preserve PhoneRec(recOutCnt)
                        PhoneRec(recOutCnt) = tmpPhoneRec(idx2)
                        PhoneRec(recOutCnt).OptData = PersonalList(idx1).OptData
                        recOutCnt += 1
                        Exit For
                    End If
                Next
            Next
            PhoneRec_Cnt = recOutCnt
        End If
    End Sub

    ''' <summary>
    ''' "TabChange" re-reads the selected tab and refills the existing columns; "NoLoad" rebuilds
    ''' the columns and refills from the data already read; any other mode re-reads tab 0 and
    ''' rebuilds everything.
    ''' </summary>
    Public Sub MeisaiGrid_ReDisp(Optional mode As String = "")
        Cursor.Current = Cursors.WaitCursor
        Select Case mode
            Case "TabChange"
                PhoneRec_Read(TabMain.SelectedIndex)
                If IsAdminMode Then
                    MeisaiGrid_Disp()
                Else
                    MeisaiGrid_Disp_Multi()
                End If
            Case "NoLoad"
                MeisaiGrid_Init()
                If IsAdminMode Then
                    MeisaiGrid_Disp()
                Else
                    MeisaiGrid_Disp_Multi()
                End If
            Case Else
                PhoneRec_Read()
                MeisaiGrid_Init()
                If IsAdminMode Then
                    MeisaiGrid_Disp()
                Else
                    MeisaiGrid_Disp_Multi()
                End If
        End Select
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Reads the letters as a base-26 number with A=1 to Z=26, each letter weighted by 26 to the
    ''' power of the number of letters after it: "AB" is 1×26 + 2 = 28 and "AA" is 27. Empty text
    ''' gives 0, a character outside A–Z adds 0 at its place, and an exception is passed on to the
    ''' caller.
    ''' </summary>
    Private Function AlphaToNum(str As String) As Integer
        Dim i As Long
        Dim ret As Long
        Try
            Dim strLen As Long = Len(str)
            For i = 1 To strLen
                ret = ret + (InStr(1, "ABCDEFGHIJKLMNOPQRSTUVWXYZ",
                              Mid(str, CType(i, Integer), 1)) * 26 ^
                              (strLen - i))
            Next
        Catch ex As Exception
            Throw ex
        End Try
        Return CType(ret, Integer)
    End Function

    ''' <summary>
    ''' Starts from four default captions, then reads the P01 name records for R_DispUserCode and,
    ''' for codes from R_DispUserCode (tab 0) through R_DispUserCode &amp; ":10" (tab 9), puts each
    ''' non-blank short name on its tab, growing the list when a tab past the defaults has a record.
    ''' </summary>
    Private Sub PersonalList_TabNameLoad()
        If R_Proc = "スペシャル" Then
            PersonalTabName = {"共用1", "共用2", "共用3", "共用4"}

        Else
            PersonalTabName = {"電話帳1", "電話帳2", "電話帳3", "電話帳4"}
        End If
        PersonalTabName_Cnt = PersonalTabName.Length
        Dim cName As New DevClassLib.ClassName
        Dim rtn As String
        Dim NameSelect_Rtn As DevClassLib.ClassName.TYPE_Name
        cName.KeyD_Name.M09_namedivision = "P01"
        cName.KeyD_Name.M09_namecode = R_DispUserCode
        rtn = cName.NameSelect(18)
        Dim recCnt As Integer
        Dim tmpUserCode As String
        Dim tmpTabName As String
        If rtn = "OK" Then
            recCnt = cName.GetRecordCount
            For idx1 = 0 To 9
                tmpUserCode = If(idx1 = 0, R_DispUserCode, R_DispUserCode & ":" & (1 + idx1))

                For idx2 = 0 To recCnt - 1
                    If cName.Get_Back_Name(idx2).M09_namecode = tmpUserCode Then
                        'ユーザコードは一致=タブ名称を上書き
                        If idx1 >= PersonalTabName_Cnt Then
                            'タブの初期名称が不足している場合はタブ名リストを拡大
                            PersonalTabName_Cnt = idx1 + 1
                            ReDim Preserve PersonalTabName(PersonalTabName_Cnt - 1)
                        End If
                        tmpTabName = cName.Get_Back_Name(idx2).M09_shortname1.Trim
                        If tmpTabName <> "" Then PersonalTabName(idx1) = tmpTabName
                    End If
                Next
            Next
        End If

    End Sub

    ''' <summary>
    ''' Once the form is shown, changing the tab drops the caller's filter and reloads the grid for
    ''' the new tab.
    ''' </summary>
    Private Sub TabMain_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabMain.SelectedIndexChanged
        If Flg_Shown Then
            HasFilter = False
            LblFilter.Hide()
            MeisaiGrid_ReDisp("TabChange")
        End If
    End Sub

    Private Sub CmbTarget_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CmbTarget.SelectedIndexChanged
        If Flg_Shown Then
            ' The filtered rows are read again unfiltered, or the current tab would go out filtered.
            Dim hadFilter As Boolean = HasFilter
            HasFilter = False
            LblFilter.Hide()
            If hadFilter Then MeisaiGrid_ReDisp("TabChange")

            ' Index 2 shows the checklist panel, unfolded.
            If CmbTarget.SelectedIndex = 2 Then
                PnlCheck.Show()
                PnlCheck_Switch("Open")
            Else
                PnlCheck.Hide()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The checklist's OK button starts Excel output, which then uses the checked tabs.
    ''' </summary>
    Private Sub BtnCheckOK_Click(sender As Object, e As EventArgs) Handles BtnCheckOK.Click
        BtnExcelOutput.PerformClick()
    End Sub

    Private Sub BtnChkClose_Click(sender As Object, e As EventArgs) Handles BtnChkClose.Click
        ' BtnCheckOK's visibility tells whether the panel is currently open.
        If BtnCheckOK.Visible Then
            PnlCheck_Switch("Close")
        Else
            PnlCheck_Switch("Open")
        End If
    End Sub

    ''' <summary>
    ''' "Open" shows the button and the checklist and enlarges the panel; "Close" shrinks the panel
    ''' to the toggle-button strip, which cuts off the checklist. Any other mode does nothing.
    ''' </summary>
    Private Sub PnlCheck_Switch(mode As String)
        If mode = "Open" Then
            BtnCheckOK.Show()
            ChkListTarget.Show()
            BtnChkClose.Text = "▲"
            PnlCheck.Height = 175
            BtnChkClose.Top = 142
        ElseIf mode = "Close" Then
            BtnCheckOK.Hide()
            BtnChkClose.Text = "▼"
            PnlCheck.Height = 32
            BtnChkClose.Top = 2
        End If
    End Sub

    ''' <summary>
    ''' Reads "key|value|key|value" text and returns the value after the first key equal to
    ''' targetKey, ignoring case; a missing key or a trailing unpaired item gives "". e.g.
    ''' "Prefix|TEL:|ColWidth|120" splits into 4 items, 4 \ 2 = 2 pairs, and "ColWidth" gives "120".
    ''' </summary>
    Private Function GetTargetSplitData(targetKey As String, srcString As String, Optional delimiter As String = "|") As String
        Dim tmpArr() As String
        Dim idx As Integer
        Dim limit As Integer
        Dim retVal As String = ""

        tmpArr = srcString.Split(delimiter)

        limit = tmpArr.Length \ 2

        If limit > 0 Then
            For idx = 0 To limit - 1
                If tmpArr(idx * 2).ToLower = targetKey.ToLower Then
                    retVal = tmpArr(idx * 2 + 1)
                    Exit For
                End If
            Next
        End If

        Return retVal
    End Function

    ''' <summary>
    ''' Returns the item at the 0-based targetIndex of the split text, or "" when the index is past
    ''' the end; an exception, such as from a negative index, also gives "".
    ''' </summary>
    Private Function GetTargetSplitData(targetIndex As Integer, srcString As String, Optional delimiter As String = "|") As String
        Dim tmpArr() As String
        Dim limit As Integer
        Dim retVal As String = ""

        Try
            tmpArr = srcString.Split(delimiter)

            limit = tmpArr.Length

            If targetIndex < limit Then retVal = tmpArr(targetIndex)

        Catch ex As Exception

        End Try

        Return retVal
    End Function

End Class
