' Lists the inquiry journal records for one chosen date in a grid whose columns come from
' configuration. Edits, pastes and clears in the grid are written straight back to M60_PhJournal.
' Rows can be narrowed per column through a checkbox tree panel, and inquiries not yet sent are
' mailed through Outlook. On load, the window state and select key are read first, then the screen
' config, the column config and the send config, before the grid is built. Each grid row keeps the
' index of its source element in PhJournalRec in a hidden last column, and saving, recolouring and
' double-click all go back through that index.
Imports ADODB
Imports DevClassLib
Imports DevClassLib.ClassDB


''' <summary>
''' One open instance is referenced from MainProc.cPhoneContactList, and that reference is cleared
''' when the form closes. Other forms ask the list to refresh through NotifyProcess.
''' </summary>
Public Class PhoneContactList

    ''' <summary>
    ''' HiKg and HiKan are passed unchanged with cnn to DB_Connect on every database write in this
    ''' form.
    ''' </summary>
    Private HiKg As String               '秘匿ランダム数字
    Private HiKan As String              '秘匿ランダム文字

    ''' <summary>
    ''' Shared by PhJournalRec_Save, UpdateContact and TxtAddress_Save. Each of them connects, runs
    ''' one statement and disconnects, so no connection stays open between calls.
    ''' </summary>
    Private cnn As ADODB.Connection      'ADO Connection
    Private lstrSQL As String            'SQL文

    ''' <summary>
    ''' Gates the scaling, checkbox and date handlers. The values Me_Load assigns to those controls
    ''' therefore trigger no redisplay before the first Shown event.
    ''' </summary>
    Private Flg_Shown As Boolean = False        '初回表示
    ''' <summary>
    ''' Holds either a bare number or a percent text such as "120%". Every width, font size and row
    ''' height is multiplied by Val(R_scale) / 100. Val stops at the percent sign, so "120%" gives a
    ''' factor of 1.2.
    ''' </summary>
    Private R_scale As String = "100"           '画面表示倍率
    ''' <summary>
    ''' Taken from the first field of the saved select key. When it is not blank, GetConfig parses
    ''' it into the date picker instead of using the configured days-back default.
    ''' </summary>
    Private R_Date As String                    '前画面の入力日付

    ''' <summary>
    ''' Read once when the form object is created. Only the width is used, to put the form against
    ''' the right edge on a first load.
    ''' </summary>
    Private SagyouHeight As Integer = Screen.PrimaryScreen.WorkingArea.Height
    Private SagyouWidth As Integer = Screen.PrimaryScreen.WorkingArea.Width

    ''' <summary>
    ''' These four values come from the PhoneContactListMain config in GetConfig. MeisaiGrid_Cols is
    ''' the highest used Pos rather than a count of used entries.
    ''' </summary>
    Private MeisaiGrid_RowHeight As Integer                 '明細行高
    Private MeisaiGrid_FontName As String                   '明細フォント名
    Private MeisaiGrid_FontSize As Decimal                  '明細フォントサイズ
    Private MeisaiGrid_Cols As Integer                      '明細使用列数

    ''' <summary>
    ''' One column definition built by GetConfig from a PhoneContactList config row. Pos is the
    ''' 1-based grid column, and Value is the record field name handed to GetFieldData and
    ''' SetFieldData. Only entries with Use = 1 are displayed or saved through.
    ''' </summary>
    Private Structure PhoneContactList_Type
        Public No As Integer            'No
        Public Pos As Integer           '表示順
        Public Use As Integer           '使用フラグ
        Public Title As String          'タイトル
        Public Value As String          '項目値
        Public Width As Integer         '幅
        ''' <summary>
        ''' MeisaiGrid_Disp maps 16 to left, 32 to centre and 64 to right. Any other value leaves
        ''' the default alignment. Right alignment also makes the column sort numerically in
        ''' GridView1_SortCompare.
        ''' </summary>
        Public Alignment As Integer     '寄せ
        Public InputFlg As Integer      '入力フラグ
        Public inputMode As Integer     '入力モード
        Public EditFirmat As String     '表示修正フォーマット
    End Structure
    ''' <summary>
    ''' Kept in config order, not column order. Code that starts from a grid column searches for the
    ''' entry whose Pos equals column index + 1.
    ''' </summary>
    Private h() As PhoneContactList_Type        '配列内容
    Private PhoneContact_Cnt As Integer         'phoneconfig レコード数
    ''' <summary>
    ''' Also supplies the three row colours and the default number of days back for the date picker.
    ''' </summary>
    Private PhoneContactMain As DevClassLib.ClassConfig.TYPE_Config        '画面設定(PhoneContactListMain)
    Private PhoneContactConfig() As DevClassLib.ClassConfig.TYPE_Config    '列設定(PhoneContactList)

    Private Color_Back1 As Color                'GridView背景色１
    Private Color_Back2 As Color                'GridView背景色２
    Private Color_Back3 As Color                '完了列背景色

    Private Form_MinHeight As Integer           '画面最小高さ
    Private Form_MinWidth As Integer            '画面最小幅

    ''' <summary>
    ''' Holds the records for the picker's date, read by PhJournalRec_Read. Grid rows point into
    ''' this array through the hidden column, so it is only replaced together with a full rewrite of
    ''' the grid rows in PhoneContact_Proc.
    ''' </summary>
    Private PhJournalRec() As DevClassLib.ClassPhJournal.Type_PhJournal
    Private PhJournalRec_Cnt As Integer         'PhJournal 読込レコード数

    ''' <summary>
    ''' Filled by AutoSendMail and read by MailSend through its recIdx argument. It is kept apart
    ''' from PhJournalRec, so a mail run does not disturb the grid's record indexes.
    ''' </summary>
    Private AutoSendRec() As DevClassLib.ClassPhJournal.Type_PhJournal
    Private AutoSendRec_Cnt As Integer          'PhJournal 未送信レコード数
    ''' <summary>
    ''' Field M90_yobi11 is the recipient address for the mail run and for TxtAddress. Field
    ''' M90_yobi13 is the attachment subfolder name.
    ''' </summary>
    Private AutoSendConfig As DevClassLib.ClassConfig.TYPE_Config           '自動送信設定(PhoneContact)

    Private copyRowIndex As Integer         'コピー行番号
    Private copyColIndex As Integer         '       列番号
    Private spasteText As String
    Private pasteText As String
    ''' <summary>
    ''' Marker array indexed by grid row. A value of -1 marks the row for PhJournalRec_Save, and
    ''' every other value is skipped. It is reallocated, and so zero-filled, before each save, which
    ''' leaves unmarked rows at 0.
    ''' </summary>
    Private TargetRows() As Integer
    ''' <summary>
    ''' Set by CellEndEdit when an edit changed the text. Cleared only after a row save, so it can
    ''' carry over to the next row left.
    ''' </summary>
    Private RowEdited As Boolean            ' 編集確定済みの行あり
    ''' <summary>
    ''' Captured in CellBeginEdit so that CellEndEdit can tell a real change from an edit that left
    ''' the text the same.
    ''' </summary>
    Private EditStartValue As Object        ' 編集開始時の値

    ''' <summary>
    ''' Filled by GetLeftCol on copy or delete. After a delete, the current cell is moved back to
    ''' this position.
    ''' </summary>
    Private startRowIndex As Integer        '開始行番号
    Private startColIndex As Integer        '      列番号
    ''' <summary>
    ''' The paste loop advances insertRowIndex one row at a time. pasteRowIndex keeps the starting
    ''' row.
    ''' </summary>
    Private insertRowIndex As Integer       '挿入行番号
    Private insertColIndex As Integer       '     列番号

    '誤字変換候補ワード
    Private PersonalList() As String
    Private PersonalList_Cnt As Integer
    Private SpecialList() As String
    Private SpecialList_Cnt As Integer

    '列
    Private Const COL_RecIdx = 0
    Private Const COL_Flg = COL_RecIdx + 1
    ''' <summary>
    ''' No columns come before the configured ones, so config Pos p lands in grid column p - 1. The
    ''' hidden index column sits at MeisaiGrid_Cols + COL_RecIdx. With 8 configured columns it is
    ''' column 8, the ninth and last.
    ''' </summary>
    Private Const COL_HeadCnt = 0

    ''' <summary>
    ''' Set by the constructor. An empty value is replaced by the Windows user name on load. It is
    ''' written into updateid on saves and passed to PhoneContactAns.
    ''' </summary>
    Public R_UserCode As String = ""        'user code

    ''' <summary>
    ''' Built on load from the default document path plus the attachment subfolder, and always ends
    ''' with a backslash. MailSend appends the record's file name to it.
    ''' </summary>
    Private AttachmentPath As String = ""   '添付ファイル格納Path

    '絞込み
    Private FilterCreate As Boolean = True              '再帰閉ループ防止スイッチ
    ''' <summary>
    ''' Column whose filter panel is open. The filter, lift and node handlers act on this column
    ''' only.
    ''' </summary>
    Private FilterCol As Integer                        '選択列インデックス

    ''' <summary>
    ''' Slot 0 holds the select-all label, then come the sorted distinct values, then the blank
    ''' label if any blank cell was seen. TreeViewCnt counts the slots in use.
    ''' </summary>
    Private TreeViewItems() As String                   '表示項目
    Private TreeViewCnt As Integer                      '表示項目数
    Private ColOccupation As Integer                    '職種表示位置
    ''' <summary>
    ''' A header that is not narrowed gets Color.Empty for both back and fore colour. A narrowed
    ''' header gets green on white.
    ''' </summary>
    Private FiltercolIBColor As Color = Color.Empty
    Private FiltercolIFColor As Color = Color.Black
    Private FiltercolCBColor As Color = Color.ForestGreen
    Private FiltercolCFColor As Color = Color.White
    Private Const TV_AllSelect As String = "（すべて選択）"
    ''' <summary>
    ''' Stands in the tree for blank cells. Filter_DispProc turns it back into "" before comparing
    ''' it with cell text.
    ''' </summary>
    Private Const TV_Space As String = "（空白）"


    '絞込み
    Private FilterColumn() As FilterColumn_Type

    ''' <summary>
    ''' Per-column filter state, indexed by grid column. The Init arrays record the item list from
    ''' the first time the column's tree is built while its status is Off. FilterItem and
    ''' FilterCheck hold the latest list and choices. Slot 0 of each array is the select-all entry,
    ''' so checks are read from index 1. FilterStatus is "On" once the filter button has been
    ''' pressed for the column.
    ''' </summary>
    Private Structure FilterColumn_Type
        Public FilterInitItem() As String
        Public FilterInitItemCount As Integer
        Public FilterInitCheck() As Boolean
        Public FilterItem() As String
        Public FilterItemCount As Integer
        Public FilterCheck() As Boolean
        Public FilterStatus As String
        ''' <summary>
        ''' Resets the column to a single empty slot with count 0 and status "Off". Filter_DispProc
        ''' then ignores the column until it is narrowed again.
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


#Region "画面初期表示"
    ''' <summary>
    ''' InitializeComponent must run before the user code is stored, because it creates the controls
    ''' used on load.
    ''' </summary>
    Public Sub New(ByVal userCode As String)
        InitializeComponent()

        R_UserCode = userCode           'User Code 取得
    End Sub
    ''' <summary>
    ''' A black foreground marks the address box as being edited. BtnEditAddress sets it, and both
    ''' Enter and Escape set it back to gray. The prompt appears only when the text differs from the
    ''' stored address. Yes saves, No closes without saving, and Cancel keeps the form open.
    ''' </summary>
    Private Sub Me_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If TxtAddress.ForeColor = Color.Black Then
            'テキスト変更済み
            If Not TxtAddress.Text = AutoSendConfig.M90_yobi11.Trim Then
                Select Case MessageBox.Show("送信先アドレスが編集中です。保存しますか？",
                                        "設定変更",
                                        MessageBoxButtons.YesNoCancel,
                                        MessageBoxIcon.Question)
                    Case DialogResult.Yes
                        TxtAddress_Save()
                    Case DialogResult.Cancel
                        e.Cancel = True
                End Select
            End If
        End If
    End Sub


    ''' <summary>
    ''' Window state is saved before the MainProc reference is released. Local_Unload still reads
    ''' the form's position and controls at this point.
    ''' </summary>
    Private Sub Me_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Call Local_Unload()   '画面位置・大きさ保存処理
        MainProc.cPhoneContactList = Nothing
    End Sub
    ''' <summary>
    ''' Stores the scale, the title and a select key such as "2020/01/31|True|" through All_UNload.
    ''' Me_Load reads the select key back by position: field 0 is the picker date and field 1 is the
    ''' unprocessed-only checkbox.
    ''' </summary>
    Public Sub Local_Unload()
        Dim cCom As New DevClassLib.ClassCommon

        ' Only a small overhang past the left edge is pulled back. A Left of -40 becomes 0, while
        ' -150 is kept as it is.
        If Me.Left < 0 _
                AndAlso Me.Left > -100 Then
            Me.Left = 0
        End If

        '選択されている値を連結
        Dim SelectKey As String
        SelectKey = DateTimePicker1.Value.ToString("yyyy/MM/dd") & "|" _
            & CheckBox1.Checked & "|"

        ' The first "|"-separated field is the scale text. Me_Load reads the scale from field 0 of
        ' R_StartUp.
        Call cCom.All_UNload(Me, R_scale & "|" & Me.Text, "", "", 0, 0, 0, 0, 0, 0, SelectKey)

    End Sub
    ''' <summary>
    ''' Order matters here: the saved state comes first, then GetConfig (which needs R_Date), then
    ''' Select_Config_Contact (needed for the address box and the attachment path). The records are
    ''' read only after that. The form stays hidden until the grid is filled.
    ''' </summary>
    Private Sub Me_Load(sender As Object, e As System.EventArgs) Handles Me.Load

        Dim cCom As New DevClassLib.ClassCommon

        'マウスカーソルを砂時計表示にセット
        Cursor.Current = Cursors.WaitCursor

        Visible = False

        ControlBox = True

        MaximizeBox = False     '最大化Button不活性(False)
        MinimizeBox = True      '最小化Button活性(True)

        Dim R_StartUp As String = ""
        Dim R_SelectKey As String = ""
        ' Restores the window position and size, and returns the startup text and the select key
        ' through R_StartUp and R_SelectKey.
        Call cCom.All_load(Me, Nothing, "", R_StartUp, "", "", 0, 0, 0, 0, 0, 0, R_SelectKey)

        If R_UserCode = "" Then
            '未指定の場合は、当該PC にてサインインされているユーザを代入
            R_UserCode = Environment.UserName
        End If


        '画面表示処理
        Me.Text = "問合せ一覧"
        LblCount.Text = ""

        ' Top and Left both equal to -1 is taken as no stored position. The form is then placed 2
        ' pixels from the top and right edges of the primary working area.
        If Me.Top = -1 And Me.Left = -1 Then
            Me.Top = 2
            Me.Left = SagyouWidth - Me.Width - 2
        End If

        'スケーリングコンボボックス
        Cmb_DispScaling.Items.Clear()
        ' Gives 16 entries, from 50% to 200% in steps of 10.
        For i As Integer = 0 To 15
            Cmb_DispScaling.Items.Add(Trim(i * 10 + 50) & "%")
        Next i

        '表示倍率
        Dim w_scale As Integer
        ' Val reads the leading digits, so "120%|..." gives 120. A result of 0 (text that is not
        ' numeric) or any value outside 50 to 200 falls back to 100. A stored 125 passes the check
        ' even though the combo box lists only multiples of 10.
        w_scale = CInt(Val(GetTargetSplitData(0, R_StartUp, "|")))
        If w_scale < 50 _
                OrElse w_scale > 200 Then
            w_scale = 100
        End If

        R_scale = w_scale & "%"
        Cmb_DispScaling.Text = R_scale      '表示倍率設定

        'DateTimePickerフォーマットの設定
        DateTimePicker1.Format = DateTimePickerFormat.Custom
        DateTimePicker1.CustomFormat = "yyyy年M月d日(ddd)"

        R_Date = GetTargetSplitData(0, R_SelectKey, "|")       '選択日時

        '未処理のみ表示CheckBox
        If GetTargetSplitData(1, R_SelectKey, "|") = "True" Then
            CheckBox1.Checked = True
        Else
            CheckBox1.Checked = False
        End If

        ' Must run after R_Date is set, because it chooses the date picker's starting value from
        ' R_Date.
        Call GetConfig()            'config get
        ' Fills AutoSendConfig, which the next lines read for the address box and the attachment
        ' folder.
        Call Select_Config_Contact()    '通知に使用するメアドを取得


        'フォーム最小サイズ設定
        Me.MinimumSize = New Size(Form_MinWidth, Form_MinHeight)

        '送信先アドレス設定
        TxtAddress.Text = AutoSendConfig.M90_yobi11.Trim

        '添付ファイル格納Path
        AttachmentPath = cCom.Get_Defalut("資料先Path") & AutoSendConfig.M90_yobi13
        ' A path that starts with ".." is resolved against the current directory. The backslash
        ' added below lets MailSend append a file name directly.
        If AttachmentPath.StartsWith("..") Then
            AttachmentPath = System.IO.Path.GetFullPath(AttachmentPath)
        End If
        If Not AttachmentPath.EndsWith("\") Then
            AttachmentPath += "\"
        End If
        ' A failure to create the folder is ignored. MailSend attaches a file only when it exists,
        ' so a missing folder just means no attachment.
        Try
            System.IO.Directory.CreateDirectory(AttachmentPath)
        Catch ex As Exception
            '失敗した場合、無視して処理を継続
        End Try

        Frm_InitialConfig()         'config情報をもとに、画面再構成


        ' With no column definitions the grid cannot be built, so the form closes before any
        ' records are read.
        If PhoneContact_Cnt = 0 Then
            MessageBox.Show("問合せ一覧のマスタ設定(PhoneContactList)がありません。マスタ内容を確認してください。",
                            "設定エラー",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Error)
            Me.Close()
            Exit Sub
        End If

        'マウスカーソルを砂時計表示にセット
        Cursor.Current = Cursors.WaitCursor
        '問合せ一覧編集処理
        Call PhoneContact_Proc("Init")

        '画面表示
        Visible = True

        'マウスカーソルを通常に戻す
        Cursor.Current = Cursors.Default

    End Sub
    ''' <summary>
    ''' The mail run starts only here, after the form is visible, so its message panel shows on a
    ''' drawn form. It can block while Outlook is queried.
    ''' </summary>
    Private Sub Me_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        Flg_Shown = True            '初回表示完了

        Label1.Focus()
        '未送信チェック & 送信
        Call AutoSendMail()
    End Sub

    ''' <summary>
    ''' Keeps the message panel above the grid so that AutoSendMail's progress text is visible over
    ''' the list.
    ''' </summary>
    Private Sub Frm_InitialConfig()

        'メッセージパネルを前面に表示
        PnlMsg.BringToFront()
    End Sub
#End Region


#Region "画面処理"
    '明細の編集処理
    'mode:""=この処理にて、PhJournalRecを再読込
    'mode:"Init"=初回処理
    'mode:"Redisp"= 再処理
    Private Sub PhoneContact_Proc(Optional mode As String = "")


        ' Rereads the selected date's records on every call. The grid rows must be rewritten right
        ' after, because their hidden indexes refer to the old array.
        Call PhJournalRec_Read(0)             '問合せ対象取得

        ' Only "Init" rebuilds the columns and resets all filter state. "Redisp" keeps both, and
        ' PhoneJournalRec_Filter then reapplies the kept filters to the new rows.
        Call MeisaiGrid_Disp(mode)           '明細データ表示

        ' The count covers the rows left after the unprocessed-only checkbox. It is taken before
        ' the column filters hide any rows.
        LblCount.Tag = GridView1.RowCount
        LblCount.Text = LblCount.Tag.ToString & "件"

        '最後にフィルター処理
        Call PhoneJournalRec_Filter()

    End Sub
    '明細GridVIew表示
    Private Sub MeisaiGrid_Disp(Optional ByVal mode As String = "Init")

        ' On "Init", columns, styles and filter state are rebuilt, and the grid stays hidden while
        ' this happens. On any other mode, only the row contents below are rewritten.
        If mode = "Init" Then
            GridView1.Visible = False
            '明細GridView表示
            GridView1.AllowUserToDeleteRows = False     '※これを設定しないとエラー
            GridView1.Columns.Clear()
            GridView1.Rows.Clear()
            GridView1.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            GridView1.RowHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.True    ' .True .False
            GridView1.EnableHeadersVisualStyles = False
            GridView1.RowsDefaultCellStyle.BackColor = Color_Back1
            GridView1.AlternatingRowsDefaultCellStyle.BackColor = Color_Back2
            ' One more column than the highest used Pos. With highest Pos 8 this gives 9 columns,
            ' the last being the hidden index column. A Pos with no used entry keeps a default,
            ' untitled column.
            GridView1.ColumnCount = COL_HeadCnt + MeisaiGrid_Cols + 1
            For i As Integer = 0 To PhoneContact_Cnt - 1
                With h(i)

                    If .Use = 1 Then
                        ' Width 120 at "150%" becomes CInt(120 * 1.5) = 180.
                        GridView1.Columns(COL_HeadCnt + .Pos - 1).Width = CInt(.Width * (Val(R_scale) / 100))
                        GridView1.Columns(COL_HeadCnt + .Pos - 1).HeaderText = .Title

                        Select Case .Alignment

                            Case 16 '左寄せ
                                GridView1.Columns(COL_HeadCnt + .Pos - 1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

                            Case 32 '中央揃え
                                GridView1.Columns(COL_HeadCnt + .Pos - 1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                            Case 64 '右寄せ
                                GridView1.Columns(COL_HeadCnt + .Pos - 1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                        End Select
                        ' InputFlg = 1 makes the column editable. Editable columns are the ones
                        ' CellEnter opens for editing and PhJournalRec_Save writes back.
                        If .InputFlg = 1 Then
                            GridView1.Columns(COL_HeadCnt + .Pos - 1).ReadOnly = False       '変更可能
                        Else
                            GridView1.Columns(COL_HeadCnt + .Pos - 1).ReadOnly = True        '変更不能
                        End If

                    End If

                End With
            Next

            ' The font size is scaled like the widths. A size of 9.75 at "120%" becomes 11.7.
            GridView1.Font = New Font(MeisaiGrid_FontName, MeisaiGrid_FontSize * (Val(R_scale) / 100))

            GridView1.AllowUserToDeleteRows = False      '行削除を許可(True)する：しない(False)
            GridView1.AllowUserToAddRows = False     '行追加を許可(True)する：しない(False)
            GridView1.AllowUserToResizeRows = False      '行サイズを変更を許可(True)：しない(False)
            GridView1.MultiSelect = False            '複数行選択を許可(True)する：しない(False)
            GridView1.DefaultCellStyle.WrapMode = DataGridViewTriState.True '.True or.False
            GridView1.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells

            '明細GridViewのrecordkey列は非表示
            GridView1.Columns(COL_HeadCnt + MeisaiGrid_Cols + COL_RecIdx).ReadOnly = True
            ' The index column is read-only, fixed in width and not sortable, so sorting never
            ' reorders by it. CellPainting paints its cells over, so the numbers stay invisible.
            GridView1.Columns(COL_HeadCnt + MeisaiGrid_Cols + COL_RecIdx).Resizable = DataGridViewTriState.False ' true or false
            GridView1.Columns(COL_HeadCnt + MeisaiGrid_Cols + COL_RecIdx).SortMode = DataGridViewColumnSortMode.NotSortable
            GridView1.Columns(COL_HeadCnt + MeisaiGrid_Cols + COL_RecIdx).Width = CInt(30 * (Val(R_scale) / 100))

            ' Every column's filter returns to Off on "Init". A new date loaded with "Redisp"
            ' keeps the filters chosen before.
            Filter_Init()           'フィルター情報初期化
        End If

        '明細部表示処理
        GridView1.RowCount = PhJournalRec_Cnt

        ' Rows are first allocated for every record, and xPos is the next row to fill. At the end,
        ' RowCount is cut to xPos, so skipped records leave no gaps. For example, 10 records with
        ' 3 completed and the checkbox on give 7 rows.
        Dim xPos As Integer = 0
        If MeisaiGrid_Cols > 0 Then
            Dim cPhj As New ClassPhJournal

            For iPos = 0 To PhJournalRec_Cnt - 1
                Dim t_flg As Boolean = True

                'filter
                If CheckBox1.Checked Then
                    ' A non-blank M60_Yobi(3) marks the record as completed. With the checkbox on,
                    ' those records get no grid row at all.
                    If Not Trim(PhJournalRec(iPos).M60_Yobi(3)) = "" Then
                        t_flg = False
                    End If
                End If

                'データセット
                If t_flg Then
                    '氏名・連絡先用の括弧位置
                    Dim index1 As Integer
                    Dim index2 As Integer
                    ' The name and the contact are cut from M60_iraimanager around the first "("
                    ' and ")". For "AB(123)", index1 is 2 and index2 is 6, so the name is
                    ' Substring(0, 2) = "AB" and the contact is Substring(3, 3) = "123".
                    index1 = PhJournalRec(iPos).M60_iraimanager.IndexOf("(")
                    index2 = PhJournalRec(iPos).M60_iraimanager.IndexOf(")")

                    For i As Integer = 0 To PhoneContact_Cnt - 1
                        If h(i).Use = 1 Then
                            Select Case h(i).Title
                                ' With a format set, the stored text is parsed as a date and then
                                ' reformatted. For example, format "MM/dd" shows only month and
                                ' day. With no format, the raw field text is shown.
                                Case "登録日付"
                                    Dim t_date As Date
                                    If Not Trim(h(i).EditFirmat) = "" Then
                                        t_date = Date.Parse(cPhj.GetFieldData(h(i).Value, PhJournalRec(iPos)))
                                        GridView1(h(i).Pos - 1, xPos).Value = t_date.ToString(Trim(h(i).EditFirmat))
                                    Else
                                        GridView1(h(i).Pos - 1, xPos).Value = cPhj.GetFieldData(h(i).Value, PhJournalRec(iPos))
                                    End If

                                Case "氏名"
                                    GridView1(h(i).Pos - 1, xPos).Value = PhJournalRec(iPos).M60_iraimanager.Substring(0, index1)

                                Case "連絡先"
                                    GridView1(h(i).Pos - 1, xPos).Value = PhJournalRec(iPos).M60_iraimanager.Substring(index1 + 1, index2 - index1 - 1)

                                Case Else
                                    GridView1(h(i).Pos - 1, xPos).Value = cPhj.GetFieldData(h(i).Value, PhJournalRec(iPos))
                            End Select

                        End If
                    Next

                    '背景色更新 => 完了列に値がある場合
                    If Not Trim(PhJournalRec(iPos).M60_Yobi(3)) = "" Then
                        ' Completed rows get Color_Back3 on the row style. PhoneJournalRec_Filter
                        ' then repaints cell styles over this.
                        GridView1.Rows(xPos).DefaultCellStyle.BackColor = Color_Back3
                    End If

                    '行高さ修正
                    GridView1.Rows(xPos).Height = CInt(MeisaiGrid_RowHeight * (Val(R_scale) / 100))

                    'iPos(読込元PhJournalRecの要素index)をHide列にセット
                    GridView1(COL_HeadCnt + MeisaiGrid_Cols + COL_RecIdx, xPos).Value = iPos
                    ' xPos advances only for records that were shown. This keeps grid row and
                    ' record index apart, and the hidden column links the two.
                    xPos = xPos + 1
                End If

            Next
            ' The ClassPhJournal instance here serves only as a field accessor through
            ' GetFieldData. It is not used to read rows.
            cPhj = Nothing
        End If

        'フィルター後の最終行数（0クリア）セット
        GridView1.RowCount = xPos

        '先頭表示行セット
        If GridView1.RowCount > 0 Then
            ' Scrolls to the first visible row. After "Redisp", rows hidden by the previous filter
            ' may still be hidden here.
            For xPos = 0 To GridView1.RowCount - 1

                If GridView1.Rows(xPos).Visible = True Then
                    GridView1.FirstDisplayedScrollingRowIndex = xPos
                    Exit For
                End If
            Next

        End If

        If mode = "Init" Then
            GridView1.Visible = True
            ' With no configured columns, the row headers are hidden as well. The grid then shows
            ' no data.
            If MeisaiGrid_Cols = 0 Then
                GridView1.RowHeadersVisible = False
            End If
        End If

        '初期状態で入力モードになる不具合対応
        GridView1.CurrentCell = Nothing

    End Sub

    '問合せ絞込結果再表示
    Private Sub PhoneJournalRec_Filter()
        ' All rows are made visible again first, because Filter_DispProc can only hide rows.
        ' Without this, rows hidden by a filter that has since changed would stay hidden.
        Dim i As Integer

        '全件表示
        For i = 0 To GridView1.RowCount - 1
            GridView1.Rows(i).Visible = True
        Next

        'フィルタ初期化（全チェック）
        PnlFilter.Hide()
        ' The panel is hidden, and the stored state of every column is applied again. Columns
        ' combine as AND, because each column only hides rows that are still visible.
        Call Filter_DispProc()

        '背景色更新
        MeisaiGrid_SetBackColor()
        ' Striping runs first, over visible rows only. This pass then paints completed rows over
        ' the stripes with Color_Back3, so the order of the two calls decides which colour wins.
        MeisaiGrid_ChangeBackColor()

        'Filter済み調査
        For i = 0 To GridView1.RowCount - 1
            If GridView1.Rows(i).Visible = True Then
                GridView1.FirstDisplayedScrollingRowIndex = i
                Exit For
            End If
        Next

    End Sub
#End Region


#Region "各イベント処理"
    '表示倍率変更時
    Private Sub Cmb_DispScaling_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles Cmb_DispScaling.SelectedIndexChanged

        ' Before the first Shown event, this event is caused by Me_Load setting the text, and the
        ' grid is not built yet.
        If Flg_Shown = True Then


            ' The combo text keeps the "%" sign. Val still reads the number, so "80%" scales by
            ' 0.8.
            R_scale = Cmb_DispScaling.Text

            'マウスカーソル：砂時計
            Cursor.Current = Cursors.WaitCursor

            Call MeisaiGrid_ScaleChange()       'Scale変更時の再表示処理

            'マウスカーソル：デフォルト
            Cursor.Current = Cursors.Default

            Label1.Focus()

        Else
            '初回表示時処理は無し
        End If
    End Sub

    'チェックボックス変更時
    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged
        ' This rewrites the rows from the records already in memory and does not reread the
        ' database, unlike the date change handler.
        If Flg_Shown = True Then
            Call MeisaiGrid_Disp("Redisp")
            LblCount.Tag = GridView1.RowCount
            LblCount.Text = LblCount.Tag.ToString & "件"
            ' The reused rows still carry the last filter's visibility, so the column filters run
            ' again; this also recolours the rows.
            Call PhoneJournalRec_Filter()
        End If
    End Sub

    '日付変更時
    Private Sub DateTimePicker1_ValueChanged(sender As Object, e As EventArgs) Handles DateTimePicker1.ValueChanged
        ' The new date's records are read and shown, and the filter choices made for the earlier
        ' date stay in force.
        If Flg_Shown = True Then
            Call PhoneContact_Proc("Redisp")    '問合せ一覧編集処理
            Label1.Focus()
        End If
    End Sub

    'GridView1 データセルEnter時に、入力モードを切り替え、編集可能モードに遷移する
    Private Sub GridView1_CellEnter(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles GridView1.CellEnter
        ' The config entry is the one whose Pos is the column index + 1. inputMode 0 turns IME on;
        ' any other value turns it off.
        Dim dgv As DataGridView = CType(sender, DataGridView)

        'データGrid
        If Not GridView1.Columns(e.ColumnIndex).ReadOnly Then

            '入力制限チェック
            Dim t_Control As DataGridViewCell = dgv.Rows(e.RowIndex).Cells(e.ColumnIndex)


            '入力モード
            If h(Array.FindIndex(h, Function(x) x.Pos = e.ColumnIndex - COL_HeadCnt + 1)).inputMode = 0 Then
                GridView1.ImeMode = ImeMode.On
            Else
                GridView1.ImeMode = ImeMode.Off
            End If

            '編集可能モードに遷移
            GridView1.CurrentCell = GridView1.Rows(e.RowIndex).Cells(e.ColumnIndex)
            ' Starting the edit as soon as a cell is entered means typing replaces the value at
            ' once. BeginEdit(True) selects the whole cell text.
            GridView1.BeginEdit(True)

        End If
    End Sub

    'GridView1 マウスクリック時イベント
    ' Mono raises no CellMouseClick for a header click, only ColumnHeaderMouseClick.
    Private Sub GridView1_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles GridView1.CellMouseClick, GridView1.ColumnHeaderMouseClick
        Dim dgv As DataGridView = CType(sender, DataGridView)

        ' Only a right-click on a column header opens the filter panel. Header cells have RowIndex
        ' -1, and ColumnIndex -1 is the top-left corner, which is skipped.
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            If e.RowIndex = -1 AndAlso e.ColumnIndex <> -1 Then
                'Filter Create
                Dim CellLeft As Rectangle = GridView1.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, False)
                ' The panel is placed just under the clicked header cell. The position is given
                ' relative to the grid and is moved into form coordinates in Filter_Create.
                Filter_Create(e.ColumnIndex, CellLeft.Location.X, CellLeft.Location.Y + CellLeft.Size.Height)
            End If
        End If


    End Sub
    'Grid枠線の表示外し処理
    Private Sub GridView1_CellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs) Handles GridView1.CellPainting
        ' Only the hidden index column is painted over with the grid background. Its stored
        ' numbers stay readable to code but are never drawn.
        If e.ColumnIndex = COL_HeadCnt + MeisaiGrid_Cols + COL_RecIdx Then
            Dim gridBrush As Brush = New SolidBrush(GridView1.BackgroundColor)
            e.Graphics.FillRectangle(gridBrush, e.CellBounds)
            e.Handled = True

        End If
    End Sub

    'クリック時の選択背景色クリア
    Private Sub GridView1_ColumnHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles GridView1.ColumnHeaderMouseClick
        ' A header click also runs GridView1_CellMouseClick through its Handles list. Clearing the
        ' current cell here only removes the selection highlight.
        GridView1.CurrentCell = Nothing
    End Sub

    'コピー&貼付処理
    Private Sub GridView1_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles GridView1.KeyPress
        ' The key codes are Ctrl+C (3) and Ctrl+V (22). Copy only records the top-left selected
        ' cell. Nothing is put on the clipboard by this handler.
        Dim asciiCode As Integer = Asc(e.KeyChar)

        Select Case asciiCode
            Case 3

                If IsNothing(GridView1.CurrentCell) Then
                    Exit Sub
                End If

                '選択範囲の左上を取得して、開始行列番号にセット
                startRowIndex = GridView1.CurrentCell.RowIndex
                startColIndex = GridView1.CurrentCell.ColumnIndex
                Call GetLeftCol(startRowIndex, startColIndex)
            Case 22

                If IsNothing(GridView1.CurrentCell) Then
                    Exit Sub
                End If

                '選択範囲が複数か、先に取得する
                Dim selectCount As Integer = GridView1.SelectedCells.Count
                Dim selectMulti As String = "Off"
                If selectCount > 1 Then
                    selectMulti = "On"
                End If

                '選択範囲の左上を取得して、ペースト開始セル行列番号を取得する
                insertRowIndex = GridView1.CurrentCell.RowIndex
                insertColIndex = GridView1.CurrentCell.ColumnIndex
                Call GetLeftCol(insertRowIndex, insertColIndex)
                Dim pasteRowIndex As Integer = insertRowIndex
                Dim pasteColIndex As Integer = insertColIndex

                '貼り付け可能範囲は（分割コピー数）で、左上位置から始まるので、入力可能範囲（分割数）を取得
                Dim pasteColCount As Integer = GridView1.CurrentCell.ColumnIndex - insertColIndex + 1

                '単一行もしくは矩形区間が選択されている場合に処理を実行
                If GridView1.CurrentCell IsNot Nothing Then
                    pasteText = Clipboard.GetText()
                    If Not String.IsNullOrEmpty(pasteText) Then
                        ' Line endings are normalized to LF, and trailing LFs are dropped.
                        ' Spreadsheet text "a\tb\r\n" then yields one row and not an empty second
                        ' one.
                        pasteText = pasteText.Replace(vbCrLf, vbLf)
                        pasteText = pasteText.Replace(vbCr, vbLf)
                        pasteText = pasteText.TrimEnd(vbLf)

                        Dim rowlist() As String
                        rowlist = pasteText.Split(vbLf)

                        ' Sized from the record count. Each pasted row index is marked -1 for the
                        ' save below.
                        ReDim TargetRows(PhJournalRec_Cnt)

                        Dim copyRowCount As Integer = CInt(selectCount / pasteColCount)
                        ' copyRowCount is selected cells / paste width: 6 cells over 2 columns
                        ' give 3 rows. At least one pass is always made.
                        Dim wRowMax As Integer = copyRowCount
                        If wRowMax < 1 Then
                            wRowMax = 1
                        End If

                        ' With several clipboard lines, the pass count becomes rows \ lines + rows
                        ' Mod lines. Three selected rows and two clipboard lines give 1 + 1 = 2
                        ' passes. The row bound stops any write below the selection. With one
                        ' clipboard line, three rows give three passes, so the line repeats down
                        ' the selection.
                        Dim wMod As Integer = 0             '未処理残件数
                        Dim colIdx As Integer = 0           'ペースト列（input）index
                        Dim sKaigyou As Integer = 0         '増加改行数
                        Dim sDefaultCopy As String = "Off"  '分割コピー貼付する場合On

                        '貼り付けデータ内に、改行文字がある場合
                        If rowlist.Length > 1 Then

                            '貼り付け行数に余りがある場合 =>セット済み行数を、一つ貼り付ける分ずらす 
                            wMod = wRowMax Mod rowlist.Length
                            '貼付データ配列数で１回の貼付行数を割る
                            wRowMax = wRowMax \ rowlist.Length

                            '未処理残件数分の配列を追加
                            wRowMax = wRowMax + wMod

                        End If

                        '貼り付けデータのSplit文字数が分割コピー数より多い場合、デフォルト分割コピーモードにする
                        If pasteColCount > rowlist(0).Split(vbTab).Length Then
                            ' The selection is wider than the clipboard's first line. Each pass
                            ' restarts at the top row and shifts the target column by one more.
                            ' Selecting 3 columns on one row and pasting "x" runs passes with
                            ' offsets 0, 1 and 2, which writes "x" into all three columns.
                            sDefaultCopy = "On"
                            sKaigyou = -1
                            wRowMax = pasteColCount
                        End If

                        For i As Integer = 0 To wRowMax - 1
                            If sDefaultCopy = "On" Then
                                insertRowIndex = pasteRowIndex
                                sKaigyou = sKaigyou + 1
                            End If

                            For Each tmpstr As String In rowlist
                                ' Stops at the grid's last row and, for a multi-cell selection, at
                                ' the bottom of the selected rows.
                                If insertRowIndex >= GridView1.RowCount OrElse
                                  (selectMulti = "On" AndAlso insertRowIndex >= pasteRowIndex + copyRowCount) Then
                                    'クリップボードの行数に対して貼り付け先セルの行数が下回る場合処理終了
                                    Exit For
                                End If


                                Dim colArr() As String
                                colArr = tmpstr.Split(vbTab)

                                Dim tmparrLen As Integer = colArr.Length - 1
                                colIdx = 0
                                'ペースト列インデックス初期化
                                For colIdx = 0 To tmparrLen
                                    ' Extra clipboard fields are dropped at the grid's right edge
                                    ' and, for a multi-cell selection, at the right edge of the
                                    ' selection.
                                    If insertColIndex + colIdx + sKaigyou >= GridView1.Columns.Count OrElse
                                        (selectMulti = "On" AndAlso insertColIndex + colIdx + sKaigyou >= pasteColIndex + pasteColCount) Then
                                        'ペースト範囲を超える場合、オーバー分スキップ
                                        Exit For
                                    End If

                                    '読取専用の場合はスキップ
                                    If Not GridView1.Columns(insertColIndex + colIdx + sKaigyou).ReadOnly Then
                                        ' A read-only column still uses up its clipboard field, so
                                        ' later fields land in the columns under their original
                                        ' positions.
                                        GridView1(insertColIndex + colIdx + sKaigyou, insertRowIndex).Value = colArr(colIdx)
                                    End If

                                Next

                                '更新対象レコード-rowindex配列[rowIndex] = index
                                TargetRows(insertRowIndex) = -1

                                insertRowIndex += 1
                            Next
                        Next

                        '更新
                        Call PhJournalRec_Save(TargetRows)

                        '最後にペースト開始セルに移動
                        GridView1.CurrentCell = GridView1(pasteColIndex, pasteRowIndex)

                    End If
                End If


        End Select

    End Sub

    'Delete or BackSpace処理
    Private Sub GridView1_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles GridView1.KeyUp
        ' Back or Delete empties every editable selected cell and saves the touched rows at once.
        ' Read-only columns keep their values.
        Dim code As Keys = e.KeyCode
        Select Case code
            Case Keys.Back, Keys.Delete

                If IsNothing(GridView1.CurrentCell) Then
                    Exit Sub
                End If

                '選択範囲の左上を取得して、開始行列番号にセット
                startRowIndex = GridView1.CurrentCell.RowIndex
                startColIndex = GridView1.CurrentCell.ColumnIndex
                ' Only the top-left position is needed here, to put focus back after the save.
                Call GetLeftCol(startRowIndex, startColIndex)


                ReDim TargetRows(PhJournalRec_Cnt)


                For Each tmpCell As DataGridViewCell In GridView1.SelectedCells
                    '読取専用の場合はスキップ
                    If GridView1.Columns(tmpCell.ColumnIndex).ReadOnly Then
                        Continue For
                    End If
                    GridView1(tmpCell.ColumnIndex, tmpCell.RowIndex).Value = Nothing

                    '更新対象レコード-rowindex配列[rowIndex] = index
                    TargetRows(tmpCell.RowIndex) = -1
                Next


                ' The save turns the emptied cells into "" for every editable field of each marked
                ' row.
                Call PhJournalRec_Save(TargetRows)

                '最後にフォーカスを開始セルに移動
                GridView1.CurrentCell = GridView1(startColIndex, startRowIndex)
        End Select
    End Sub

    '複数行選択対応
    Private Sub GridView1_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles GridView1.MouseDown
        ' Declared as Object, so sender is late-bound. The row index goes into Tag only when the
        ' press lands on a row that is already selected.
        Dim hti As Object = sender.HitTest(e.X, e.Y)
        sender.Tag = Nothing
        If (hti.Type = DataGridViewHitTestType.RowHeader _
                OrElse hti.Type = DataGridViewHitTestType.Cell) Then
            If sender.Rows(hti.RowIndex).Selected Then
                sender.Tag = hti.RowIndex
            End If
        End If
    End Sub
    '複数行選択対応
    Private Sub GridView1_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles GridView1.MouseUp
        ' A left-click release on that row deselects it, so clicking a selected row toggles it
        ' off. A right-click keeps the selection.
        If TypeOf sender.Tag Is Integer Then
            If e.Button = System.Windows.Forms.MouseButtons.Right Then
                'Nothing
            Else
                sender.Rows(CInt(sender.Tag)).Selected = False
                GridView1.CurrentCell = Nothing

            End If

        End If
    End Sub

    ''' <summary>
    ''' Numbers are RowIndex + 1, drawn right-aligned 4 pixels inside the header. Rows hidden by a
    ''' filter are not painted, so the visible numbering can have gaps.
    ''' </summary>
    Private Sub GridView1_RowPostPaint(sender As Object, e As DataGridViewRowPostPaintEventArgs) Handles GridView1.RowPostPaint
        '行ヘッダーの描画が完了した後に、行番号を描画する
        Dim SF As TextFormatFlags = TextFormatFlags.Right Or TextFormatFlags.VerticalCenter
        Dim R As Rectangle = New Rectangle(e.RowBounds.Location.X,
                                           e.RowBounds.Location.Y,
                                           GridView1.RowHeadersWidth - 4,
                                           e.RowBounds.Height)
        System.Windows.Forms.TextRenderer.DrawText(e.Graphics, (e.RowIndex + 1).ToString(), If(e.InheritedRowStyle.Font, CType(sender, DataGridView).Font), R, If(e.InheritedRowStyle.ForeColor.IsEmpty, CType(sender, DataGridView).ForeColor, e.InheritedRowStyle.ForeColor), SF)

    End Sub

    ' Mono raises no RowValidating and its IsCurrentRowDirty misses committed edits, so an edit
    ' that changed the cell is remembered here and the row is saved on RowLeave as well.
    Private Sub GridView1_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles GridView1.CellBeginEdit
        EditStartValue = GridView1(e.ColumnIndex, e.RowIndex).Value
    End Sub
    Private Sub GridView1_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles GridView1.CellEndEdit
        ' Both values are compared as text, and CStr(Nothing) is "". Emptying a cell that was
        ' already empty therefore does not count as a change. Once set, the flag stays set until a
        ' row save clears it.
        RowEdited = RowEdited OrElse CStr(EditStartValue) <> CStr(GridView1(e.ColumnIndex, e.RowIndex).Value)
    End Sub

    '行確定時の更新処理
    Private Sub GridView1_RowValidating(sender As Object, e As Object) Handles GridView1.RowValidating, GridView1.RowLeave
        ' e is late-bound so that one handler serves both RowValidating and RowLeave, whose
        ' argument types both carry RowIndex and ColumnIndex.
        Dim senderGrid As DataGridView = CType(sender, DataGridView)

        Dim t_Control As DataGridViewCell = senderGrid.Rows(e.RowIndex).Cells(e.ColumnIndex)

        ' NewRowIndex is -1 here because adding rows is turned off. Any row whose cells changed is
        ' saved once, and only that row is marked.
        If e.RowIndex <> senderGrid.NewRowIndex AndAlso (senderGrid.IsCurrentRowDirty OrElse RowEdited) Then
            '更新処理
            ReDim TargetRows(PhJournalRec_Cnt)

            '更新対象レコード-rowindex配列[rowIndex] = index
            TargetRows(e.RowIndex) = -1

            Call PhJournalRec_Save(TargetRows)
            RowEdited = False

        End If

    End Sub

    '右寄せ列は数値としてソート
    Private Sub GridView1_SortCompare(sender As Object, e As DataGridViewSortCompareEventArgs) Handles GridView1.SortCompare
        ' Right-aligned columns are compared as numbers, with empty or non-numeric text counting
        ' as 0.
        If GridView1.Columns(e.Column.Index).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight Then
            ' Compared by value, "10" sorts after "9", whereas as text it would sort before.
            e.SortResult = Val(Convert.ToString(e.CellValue1)).CompareTo(Val(Convert.ToString(e.CellValue2)))
            e.Handled = True
        End If
    End Sub

    'ソート終了時
    Private Sub GridView1_Sorted(sender As Object, e As EventArgs) Handles GridView1.Sorted
        '背景色更新 
        MeisaiGrid_SetBackColor()
        ' Cell styles move with their rows when the grid sorts. The stripes are recomputed in
        ' display order, and then the completed rows are painted over them.
        MeisaiGrid_ChangeBackColor()
    End Sub

    '左上セルの行列取得
    Private Sub GetLeftCol(ByRef RowIndex As Integer, ByRef ColIndex As Integer)
        '列方向循環処理
        While (0 <= ColIndex And 0 <= RowIndex And GridView1(ColIndex, RowIndex).Selected)
            ColIndex = ColIndex - 1
            RowIndex = RowIndex - 1
            If ColIndex < 0 OrElse RowIndex < 0 Then
                Exit While
            End If
        End While

        '最後に一つずらして左上列を取得
        ColIndex = ColIndex + 1
        RowIndex = RowIndex + 1

        '上のセル選択
        If ColIndex <> 0 And GridView1(ColIndex, RowIndex).Selected = True Then
            ColIndex = ColIndex - 1

            '同一列で選択が外れるまで処理ループ
            While 0 <= ColIndex AndAlso GridView1(ColIndex, RowIndex).Selected = True
                ColIndex = ColIndex - 1
            End While

            '最後に一つずらして左上列を取得
            ColIndex = ColIndex + 1
        End If


        If RowIndex <> 0 And GridView1(ColIndex, RowIndex).Selected = True Then
            RowIndex = RowIndex - 1

            '同一列で選択が外れるまで処理ループ
            While 0 <= RowIndex And GridView1(ColIndex, RowIndex).Selected = True
                RowIndex = RowIndex - 1
                If RowIndex < 0 Then
                    Exit While
                End If
            End While


            '最後に一つずらして左上列を取得
            RowIndex = RowIndex + 1
        End If

    End Sub

#End Region

#Region "問合せ一覧データ操作処理"
    '問合せデータ更新
    Private Sub PhJournalRec_Save(ByVal TargetRows() As Integer)

        'マウスカーソルを砂時計表示にセット
        Cursor.Current = Cursors.WaitCursor

        ' For each marked grid row, one UPDATE is built from every editable cell in that row. Each
        ' of these fields is also set in the in-memory record, so that later colouring and display
        ' use the new values.
        Dim R_rno As Integer                 'PhJournakRec索引
        Dim R_Inputstr As String
        Dim R_SQLstr As String
        Dim R_PhJournalRec As ClassPhJournal.Type_PhJournal
        Dim wColor As Color

        Dim cDB As New DevClassLib.ClassDB
        Dim cPhj As New ClassPhJournal

        Dim i As Integer
        ' Runs over every index of TargetRows, and acts only on the entries marked -1.
        For i = 0 To PhJournalRec_Cnt

            If TargetRows(i) = -1 Then
                R_SQLstr = ""
                ' The hidden column maps the grid row back to its record, so the save stays
                ' correct after sorting or filtering.
                R_rno = GridView1.Rows(i).Cells(COL_HeadCnt + MeisaiGrid_Cols + COL_RecIdx).Value
                R_PhJournalRec = PhJournalRec(R_rno)

                '項目毎に更新データを生成
                For Each tmpCell As DataGridViewCell In GridView1.Rows(i).Cells
                    ' Read-only cells, including the hidden index column, are left out of the
                    ' statement.
                    If tmpCell.ReadOnly Then
                        Continue For
                    End If
                    ' An empty cell is saved as "". The cell value is also rewritten as a string,
                    ' so later text comparisons see the same value.
                    R_Inputstr = If(tmpCell.Value Is Nothing, "", tmpCell.Value.ToString)
                    '戻し入れて、更新内容を纏めておく
                    tmpCell.Value = R_Inputstr
                    '対象項目のフィールド名を取得
                    Dim R_MemberName As String = ""
                    For xPos As Integer = 0 To PhoneContact_Cnt - 1
                        ' The field name comes from the config entry whose Pos is column index +
                        ' 1. With no matching entry the name stays "".
                        If h(xPos).Pos = tmpCell.ColumnIndex + 1 Then
                            R_MemberName = h(xPos).Value
                            Exit For
                        End If
                    Next


                    ' Fragments are joined with "'," and the closing quote is added when lstrSQL
                    ' is built. Two fields A and B with values x and y give "A = 'x',B = 'y" and
                    ' then "A = 'x',B = 'y'".
                    If Trim(R_SQLstr) = "" Then
                        R_SQLstr = R_MemberName & " = " & "'" & SqlEscape(R_Inputstr)
                    Else
                        R_SQLstr = R_SQLstr & "'," & R_MemberName & " = " & "'" & SqlEscape(R_Inputstr)
                    End If

                    '最後に、表示Dataを更新する
                    cPhj.SetFieldData(R_MemberName, PhJournalRec(R_rno), R_Inputstr)

                Next

                ' One connect and disconnect per row. A failure shows a message for that row only,
                ' and the loop goes on with the next row.
                Call cDB.DB_Connect(cnn, HiKg, HiKan)       'DB Connect
                Try
                '問合せデータ
                lstrSQL = "UPDATE M60_PhJournal SET " & R_SQLstr & "'"
                lstrSQL = lstrSQL & ",updatedate           = '" & Format(Now, "yyyy/MM/dd HH:mm:ss") & "'"
                lstrSQL = lstrSQL & ",updateid             = '" & SqlEscape(R_UserCode) & "'"
                lstrSQL = lstrSQL & ",updateterminal       = '" & System.Net.Dns.GetHostName & "'"
                ' Only rows with delflg '0' are updated, and the row is matched by its numeric
                ' recordkey.
                lstrSQL = lstrSQL & " Where delflg         = '0'"   '取消し以外
                lstrSQL = lstrSQL & " AND   recordkey      = " & R_PhJournalRec.M60_recordkey

                cnn.Execute(lstrSQL)
                Catch ex As Exception
                    MessageBox.Show("問合せデータの更新に失敗しました。" & vbCrLf & "エラー内容：" & ex.Message, "問合せ一覧", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Finally
                Call cDB.DB_Disconnect(cnn)       'DB Disconnect
                End Try

                '完了欄に値が入っている場合は色を着ける
                If Not Trim(PhJournalRec(R_rno).M60_Yobi(3)) = "" Then
                    For Each tmpCell As DataGridViewCell In GridView1.Rows(i).Cells
                        tmpCell.Style.BackColor = Color_Back3
                    Next

                Else
                    '通常時、色をつけなおす
                    wColor = If(i Mod 2 = 0, Color_Back1, Color_Back2)
                    If Not GridView1.Rows(i).Cells(0).Style.BackColor = wColor Then
                        For Each tmpCell As DataGridViewCell In GridView1.Rows(i).Cells
                            tmpCell.Style.BackColor = wColor
                        Next
                    End If
                End If

            End If
        Next


        'マウスカーソルを戻す
        Cursor.Current = Cursors.Default

    End Sub

    'SQL文字列のエスケープ
    Private Function SqlEscape(ByVal value As String) As String
        ' Doubles each single quote so the text stays inside its quoted SQL literal. "it's"
        ' becomes "it''s". Nothing becomes "".
        If value Is Nothing Then
            Return ""
        End If
        Return value.Replace("'", "''")
    End Function
#End Region



#Region "問合せ一覧Config情報"

    Private Sub GetConfig(Optional ByVal w_diviceChange As String = "")

        ' Reads two config groups. PhoneContactListMain holds screen settings and PhoneContactList
        ' holds column definitions. ConfigSelect returning "NG" means no row was found.
        Dim cCon As New DevClassLib.ClassConfig

        '問合せ一覧表示関連
        cCon.KeyD_Config.M90_configname = "PhoneContactListMain"

        '問合せ一覧初期表示Config取得
        If cCon.ConfigSelect(15, cCon.KeyD_Config, w_diviceChange) = "NG" Then
            ' On "NG" the record is cleared, and every setting below then falls back to its
            ' built-in default.
            Call cCon.ConfigClear(PhoneContactMain)
        Else
            PhoneContactMain = cCon.Get_Back_Config(0)
        End If

        With PhoneContactMain
            '行高さ
            If Not IsNumeric(.M90_yobi2) OrElse Val(.M90_yobi2) < 0 Then
                .M90_yobi2 = "21"
            End If
            MeisaiGrid_RowHeight = CInt(Val(.M90_yobi2))

            'フォント名
            If .M90_yobi3.Trim = "" Then
                .M90_yobi3 = "Meiryo UI"
            End If

            MeisaiGrid_FontName = .M90_yobi3

            'フォントサイズ
            If Not IsNumeric(.M90_yobi4) OrElse Val(.M90_yobi4) < 0 Then
                .M90_yobi4 = "9.75"
            End If
            MeisaiGrid_FontSize = Val(.M90_yobi4)

            'フォームMinheight
            If Not IsNumeric(.M90_yobi5) OrElse Val(.M90_yobi5) < 0 Then
                .M90_yobi5 = "280"
            End If
            Form_MinHeight = CInt(Val(.M90_yobi5))

            'フォームMinWidth
            If Not IsNumeric(.M90_yobi6) OrElse Val(.M90_yobi6) < 0 Then
                .M90_yobi6 = "800"
            End If
            Form_MinWidth = CInt(Val(.M90_yobi6))

            'Color_Back1
            If .M90_yobi8.Trim = "" Then
                .M90_yobi8 = "#FFFFFF"
            End If
            ' FromHtml takes "#RRGGBB" text. "#F0FFFF" gives red 240, green 255 and blue 255.
            Color_Back1 = ColorTranslator.FromHtml(.M90_yobi8.Trim)

            'Color_Back2
            If .M90_yobi9.Trim = "" Then
                .M90_yobi9 = "#F0FFFF"
            End If
            Color_Back2 = ColorTranslator.FromHtml(.M90_yobi9.Trim)

            'Color_Back3
            If .M90_yobi11.Trim = "" Then
                .M90_yobi11 = "#D3D3D3"
            End If
            Color_Back3 = ColorTranslator.FromHtml(.M90_yobi11.Trim)

            'DateTimePickerの既定値取得
            If Trim(R_Date) = "" Then
                If .M90_yobi10.Trim = "" Then
                    .M90_yobi10 = "30"
                End If
                Dim dtToday As Date = Now.Date
                DateTimePicker1.Value = dtToday.AddDays(-Val(.M90_yobi10))
            Else
                '呼出元画面で選択されていた日付をセット
                DateTimePicker1.Value = Date.Parse(R_Date)
            End If


        End With
        '-----------------------------------------------------------------------------------------------------

        '問合せデータグリッド関連
        cCon.KeyD_Config.M90_configname = "PhoneContactList"

        '問合せマスタカラム
        If cCon.ConfigSelect(14, cCon.KeyD_Config, "") <> "NG" Then

            '問合せマスタレコードカウント取得
            PhoneContact_Cnt = cCon.GetRecordCount()

            ' On "NG", PhoneContact_Cnt keeps its earlier value, which is 0 on a first load. With
            ' 0, h becomes an empty array and Me_Load closes the form.
            ReDim PhoneContactConfig(PhoneContact_Cnt - 1)

            '問合せマスタ全件データを格納
            For xPos As Integer = 0 To PhoneContact_Cnt - 1
                PhoneContactConfig(xPos) = cCon.Get_Back_Config(xPos)
            Next

        End If

        '問合せマスタテーブル配列にデータを格納
        ReDim h(PhoneContact_Cnt - 1)
        ' Config fields map to the column definition as follows: yobi1 to Pos, yobi2 to Width,
        ' yobi3 to Use, yobi4 to Title, yobi6 to InputFlg, yobi7 to inputMode, yobi8 to the date
        ' format and yobi9 to Alignment. Val turns non-numeric text into 0.
        For i As Integer = 0 To PhoneContact_Cnt - 1
            With h(i)
                .No = CInt(PhoneContactConfig(i).M90_number)
                .Value = PhoneContactConfig(i).M90_value.Trim
                .Title = PhoneContactConfig(i).M90_yobi4.Trim
                .Width = CInt(Val(PhoneContactConfig(i).M90_yobi2))
                .Pos = CInt(Val(PhoneContactConfig(i).M90_yobi1))
                .Use = CInt(Val(PhoneContactConfig(i).M90_yobi3))
                .Alignment = CInt(Val(PhoneContactConfig(i).M90_yobi9))
                .InputFlg = CInt(Val(PhoneContactConfig(i).M90_yobi6))
                .inputMode = CInt(Val(PhoneContactConfig(i).M90_yobi7))
                .EditFirmat = PhoneContactConfig(i).M90_yobi8
            End With
        Next

        '明細に使用する列数を計算
        MeisaiGrid_Cols = GetUseCols()

        cCon = Nothing
    End Sub
    ''' <summary>
    ''' Returns the highest Pos among used entries, not their count. Used Pos values 1, 2 and 5 give
    ''' 5, so grid columns 2 and 3 exist without definitions.
    ''' </summary>
    Private Function GetUseCols() As Integer
        Dim w_cols As Integer = 0
        For i As Integer = 0 To PhoneContact_Cnt - 1
            With h(i)
                If .Use = 1 Then
                    If .Pos > w_cols Then
                        w_cols = .Pos
                    End If
                End If
            End With
        Next
        '使用列数の上限
        If w_cols > 654 Then
            w_cols = 654
        End If

        Return w_cols
    End Function
#End Region


#Region "問合せデータ操作処理"

    '問合せデータ読込み
    Public Sub PhJournalRec_Read(ByVal tabIdx As Integer)

        ' Clears the array and count first. If the read does not return "OK", the grid shows no
        ' rows.
        Dim cPhj As New ClassPhJournal

        Dim R_Pos As Integer = 0
        PhJournalRec = Nothing
        PhJournalRec_Cnt = 0

        '対象日付をキーにセット
        cPhj.KeyD_PhJournal.M60_AddDate = DateTimePicker1.Value.ToString("yyyy/MM/dd")

        If cPhj.PhJournalGetRows(R_Pos) = "OK" Then
            '問合せ一覧の件数を取得
            PhJournalRec_Cnt = cPhj.GetRecordCount

            ReDim PhJournalRec(PhJournalRec_Cnt - 1)
            For i As Integer = 0 To PhJournalRec_Cnt - 1
                PhJournalRec(i) = cPhj.Get_Back_PhJournal(i)
            Next
        End If

        cPhj = Nothing

    End Sub

    '表示倍率変更時の再表示処理
    Private Sub MeisaiGrid_ScaleChange()

        ' Widths, font and cell values are rewritten for the same rows in source order, which
        ' replaces any sort. The index column is rewritten too, so lookups still match. An error is
        ' shown, and the list is shown again.
        Dim cPhj As New ClassPhJournal

        Try

            '一覧非表示
            GridView1.Visible = False

            '表示幅再設定
            For i As Integer = 0 To PhoneContact_Cnt - 1
                With h(i)
                    If .Use = 1 Then
                        ' Only widths, the font and the cell values change. Rows that the checkbox
                        ' excludes are skipped, so xPos lines up with the rows that
                        ' MeisaiGrid_Disp built.
                        GridView1.Columns(COL_HeadCnt + .Pos - 1).Width = CInt(.Width * (Val(R_scale) / 100))
                    End If
                End With
            Next

            GridView1.Font = New Font(MeisaiGrid_FontName, MeisaiGrid_FontSize * (Val(R_scale) / 100))


            '明細部表示処理
            Dim xPos As Integer = 0
            If MeisaiGrid_Cols > 0 Then
                For iPos = 0 To PhJournalRec_Cnt - 1
                    Dim t_flg As Boolean = True

                    'filter
                    If CheckBox1.Checked Then
                        If Not Trim(PhJournalRec(iPos).M60_Yobi(3)) = "" Then
                            t_flg = False
                        End If
                    End If


                    If t_flg Then
                        '氏名・連絡先用の括弧位置
                        Dim index1 As Integer
                        Dim index2 As Integer
                        index1 = PhJournalRec(iPos).M60_iraimanager.IndexOf("(")
                        index2 = PhJournalRec(iPos).M60_iraimanager.IndexOf(")")

                        For i As Integer = 0 To PhoneContact_Cnt - 1
                            If h(i).Use = 1 Then
                                Select Case h(i).Title
                                    Case "登録日付"
                                        Dim t_date As Date
                                        If Not Trim(h(i).EditFirmat) = "" Then
                                            t_date = Date.Parse(cPhj.GetFieldData(h(i).Value, PhJournalRec(iPos)))
                                            GridView1(h(i).Pos - 1, xPos).Value = t_date.ToString(Trim(h(i).EditFirmat))
                                        Else
                                            GridView1(h(i).Pos - 1, xPos).Value = cPhj.GetFieldData(h(i).Value, PhJournalRec(iPos))
                                        End If

                                    Case "氏名"
                                        GridView1(h(i).Pos - 1, xPos).Value = PhJournalRec(iPos).M60_iraimanager.Substring(0, index1)

                                    Case "連絡先"
                                        GridView1(h(i).Pos - 1, xPos).Value = PhJournalRec(iPos).M60_iraimanager.Substring(index1 + 1, index2 - index1 - 1)

                                    Case Else
                                        GridView1(h(i).Pos - 1, xPos).Value = cPhj.GetFieldData(h(i).Value, PhJournalRec(iPos))
                                End Select

                            End If
                        Next

                        '行高さ修正
                        GridView1.Rows(xPos).Height = CInt(MeisaiGrid_RowHeight * (Val(R_scale) / 100))

                        'iPos(読込元PhJournalRecの要素index)をHide列にセット
                        GridView1(COL_HeadCnt + MeisaiGrid_Cols + COL_RecIdx, xPos).Value = iPos
                        xPos = xPos + 1

                    End If
                Next
            End If

        Catch ex As Exception
            MessageBox.Show("表示倍率の変更に失敗しました。" & vbCrLf & "エラー内容：" & ex.Message, "問合せ一覧", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            '一覧表示
            GridView1.Visible = True
            cPhj = Nothing
        End Try
    End Sub

#End Region

#Region "絞込み処理"

    '項目選択メニューをマウス位置に作成
    Private Sub Filter_Create(targetcol As Integer, xGridView As Integer, yGridView As Integer)
        Dim fi As Integer

        ' FilterCreate is True while the nodes are added and checked, which makes
        ' FilterTreeView_NodeMouseClick return at once.
        FilterCreate = True
        FilterCol = targetcol
        ' The list is built from the column's visible cells, so filters on other columns already
        ' limit the choices.
        Filter_TreeViewItems(FilterCol)

        With FilterTreeView
            .Visible = False

            .Nodes.Clear()

            'NodeのCheckを追加
            .CheckBoxes = True
            .Scrollable = True
            For fi = 0 To TreeViewCnt - 1
                .Nodes.Add(TreeViewItems(fi))
                ' Every node starts checked, whatever was chosen for this column before.
                .Nodes(fi).Checked = True
            Next

            .Visible = True

            .Scrollable = False
            .Scrollable = True
        End With

        FilterCreate = False

        ' The grid-relative header position is moved by the grid's offset on the form. The panel
        ' is then pulled left if it would run past the grid's right edge.
        PnlFilter.Location = New Point(xGridView + GridView1.Left, yGridView + GridView1.Top)

        If PnlFilter.Right > GridView1.Width Then
            PnlFilter.Left = GridView1.Width - PnlFilter.Width
        End If

        ' The filter button is enabled every time the panel opens, since every node starts
        ' checked.
        BtnFilterDisp.Enabled = True
        PnlFilter.Show()

    End Sub
    '絞込み表示処理
    Private Sub Filter_DispProc()
        Dim FilterColCount As Integer
        Dim i As Integer
        Dim j As Integer
        Dim t_Count As Integer


        ' FilterColumn is Nothing until Filter_Init has run, and then nothing is filtered.
        If FilterColumn Is Nothing Then

        Else
            '絞込中の列数カウント
            FilterColCount = 0
            For i = 0 To GridView1.ColumnCount - 1
                If FilterColumn(i).FilterStatus = "On" Then
                    FilterColCount += 1
                End If
            Next

            If FilterColCount = 0 Then
                '絞込み中の列が無い場合なにもしない
            Else
                For i = 0 To GridView1.Columns.Count - 1
                    If FilterColumn(i).FilterStatus = "On" Then
                        Dim FilterItemEnabled() As String
                        ReDim FilterItemEnabled(-1)
                        t_Count = 0
                        ' Starts at 1 to skip the select-all entry. The blank label is turned into
                        ' "" so that it matches empty cells.
                        For j = 1 To FilterColumn(i).FilterItemCount - 1
                            If FilterColumn(i).FilterCheck(j) = True Then
                                ReDim Preserve FilterItemEnabled(t_Count)
                                If FilterColumn(i).FilterItem(j) = TV_Space Then
                                    FilterItemEnabled(t_Count) = ""
                                Else
                                    FilterItemEnabled(t_Count) = FilterColumn(i).FilterItem(j)
                                End If

                                t_Count += 1
                            End If
                        Next j
                        For j = 0 To GridView1.RowCount - 1
                            If GridView1.Rows(j).Visible = True Then
                                ' CStr of an empty cell is "", which matches a checked blank
                                ' entry. Rows already hidden are not tested again, which makes the
                                ' columns combine as AND.
                                If Not FilterItemEnabled.Contains(CStr(GridView1(i, j).Value)) Then
                                    'Not Found            
                                    GridView1.Rows(j).Visible = False
                                Else
                                    'Found
                                End If
                            End If
                        Next
                    End If
                Next

                '. Filter色設定
                For i = 0 To GridView1.Columns.Count - 1
                    If FilterColumn(i).FilterStatus = "On" Then
                        t_Count = 0
                        For j = 1 To FilterColumn(i).FilterItemCount - 1
                            If FilterColumn(i).FilterCheck(j) = True Then
                                t_Count += 1
                            End If
                        Next
                        ' If every item that was in the first list is checked, the header goes
                        ' back to plain colours. Otherwise it is shown as narrowed.
                        If t_Count = FilterColumn(i).FilterInitItemCount - 1 Then
                            GridView1.Columns(i).HeaderCell.Style.BackColor = FiltercolIBColor
                            GridView1.Columns(i).HeaderCell.Style.ForeColor = FiltercolIBColor
                        Else
                            GridView1.Columns(i).HeaderCell.Style.BackColor = FiltercolCBColor
                            GridView1.Columns(i).HeaderCell.Style.ForeColor = FiltercolCFColor
                        End If
                    End If
                Next

            End If
        End If

    End Sub
    '絞込み情報初期化
    Private Sub Filter_Init()
        Dim fi As Integer

        '絞込み情報初期化
        ReDim FilterColumn(GridView1.Columns.Count)
        ' Clears one FilterColumn entry for each grid column, which sets each status to "Off".
        For fi = 0 To GridView1.Columns.Count - 1
            FilterColumn(fi).Clear()
        Next

    End Sub
    '項目生成（選択列）
    Private Sub Filter_TreeViewItems(targetcol As Integer)
        Dim fi As Integer
        Dim mi As Integer
        Dim t_item() As String
        Dim t_count As Integer
        Dim t_Space As Boolean = False


        '選択列の表示中の項目を重複なしで取得、昇順ソート
        ReDim t_item(0)
        t_count = 0
        ' Collects the distinct non-blank texts of visible rows and notes whether any blank cell
        ' was seen. Duplicates are skipped by checking t_item.
        For fi = 0 To GridView1.RowCount - 1
            '表示項目のみ項目TreeNodeを追加
            If GridView1(targetcol, fi).Visible = True Then
                For mi = 0 To t_item.Length - 1

                    If Not t_item.Contains(Convert.ToString(GridView1(targetcol, fi).Value)) Then
                        'Not Found            
                        If Convert.ToString(GridView1(targetcol, fi).Value).Trim = "" Then
                            '空白項目あり
                            t_Space = True
                        Else

                            ReDim Preserve t_item(t_count)
                            t_item(t_count) = Convert.ToString(GridView1(targetcol, fi).Value)
                            t_count += 1
                        End If
                    Else
                        'Found
                    End If
                Next
            End If
        Next

        '昇順ソート
        Array.Sort(t_item)

        'Listクリア
        TreeViewItems = Nothing
        '（すべて選択）を最初に追加
        TreeViewCnt = t_count + 1
        ' Values "B", "A", "" and "A" give [select-all, "A", "B", blank label], so TreeViewCnt
        ' becomes 4.
        ReDim TreeViewItems(TreeViewCnt)
        TreeViewItems(0) = TV_AllSelect
        For fi = 0 To t_count - 1
            TreeViewItems(fi + 1) = t_item(fi)
        Next
        '空白
        If t_Space = True Then
            ReDim Preserve TreeViewItems(TreeViewCnt)
            TreeViewItems(TreeViewCnt) = TV_Space
            TreeViewCnt += 1
        End If

        ' The current item list is replaced every time. The Init copy is taken only while the
        ' column is not yet narrowed, so it keeps the full list from before the first filter.
        ReDim FilterColumn(targetcol).FilterItem(TreeViewCnt)
        ReDim FilterColumn(targetcol).FilterCheck(TreeViewCnt)
        If FilterColumn(targetcol).FilterStatus = "Off" Then
            ReDim FilterColumn(targetcol).FilterInitItem(TreeViewCnt)
            ReDim FilterColumn(targetcol).FilterInitCheck(TreeViewCnt)
            FilterColumn(targetcol).FilterInitItemCount = TreeViewCnt
        End If
        For fi = 0 To TreeViewCnt - 1
            FilterColumn(targetcol).FilterItem(fi) = TreeViewItems(fi)
            FilterColumn(targetcol).FilterCheck(fi) = True
            If FilterColumn(targetcol).FilterStatus = "Off" Then
                FilterColumn(targetcol).FilterInitItem(fi) = TreeViewItems(fi)
                FilterColumn(targetcol).FilterInitCheck(fi) = True
            End If
        Next
        FilterColumn(targetcol).FilterItemCount = TreeViewCnt


    End Sub
    '絞込み実行時イベント
    Private Sub BtnFilterDisp_Click(sender As Object, e As EventArgs) Handles BtnFilterDisp.Click
        Dim t_chk_on_counter As Integer
        Dim i As Integer
        Dim j As Integer

        PnlFilter.Hide()

        'チェックの値をFilterInfoに反映
        'check数カウント
        t_chk_on_counter = 0

        '絞込状態設定
        If FilterColumn(FilterCol).FilterStatus = "Off" Then
            'もし存在しなければON状態にする
            FilterColumn(FilterCol).FilterStatus = "On"
        End If
        'FilterInfo内容更新
        For j = 0 To FilterColumn(FilterCol).FilterItemCount - 1

            ' All checks are cleared first, and then each node's check is copied to the item with
            ' the same text. An item with no node stays unchecked.
            FilterColumn(FilterCol).FilterCheck(j) = False

        Next

        For i = 0 To FilterTreeView.Nodes.Count - 1

            For j = 0 To FilterColumn(FilterCol).FilterItemCount - 1

                If FilterTreeView.Nodes(i).Text = FilterColumn(FilterCol).FilterItem(j) Then
                    FilterColumn(FilterCol).FilterCheck(j) = FilterTreeView.Nodes(i).Checked
                    If FilterColumn(FilterCol).FilterCheck(j) = False Then
                        Exit For
                    End If

                    ' Checkされている場合
                    t_chk_on_counter += 1

                    Exit For
                End If
            Next j

        Next


        '絞込再表示
        Call PhoneJournalRec_Filter()

    End Sub

    '絞込み解除時イベント
    Private Sub BtnFilterLift_Click(sender As Object, e As EventArgs) Handles BtnFilterLift.Click

        PnlFilter.Hide()
        ' Only this column's filter is dropped, and the others are applied again by the redisplay.
        FilterColumn(FilterCol).FilterStatus = "Off"


        '絞込再表示
        Call PhoneJournalRec_Filter()

        GridView1.Columns(FilterCol).HeaderCell.Style.BackColor = FiltercolIBColor
        GridView1.Columns(FilterCol).HeaderCell.Style.ForeColor = FiltercolIBColor

    End Sub
    '問合せ絞込み画面CloseButton
    Private Sub BtnFilterClose_Click(sender As Object, e As EventArgs) Handles BtnFilterClose.Click
        PnlFilter.Hide()
    End Sub


    Private Sub FilterTreeView_NodeMouseClick(sender As Object, e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles FilterTreeView.NodeMouseClick
        ' Keeps the select-all node in step with the item nodes, and enables the filter button
        ' only when something stays checked.
        Dim t_chk_on_counter As Integer = 0
        'Check数初期化

        '再起閉ループ防止
        If FilterCreate = True Then
            ' Returns while Filter_Create is filling the tree.
            Exit Sub
        End If

        'TreeViewのノードがマウスクリックでcheck状態を変更完了した際に発生
        'check状態のノード数を取得し、すべてcheck時に選択列の条件なし
        'それ以外の場合は選択条件あり（初期状態に戻すBTN有）

        With FilterTreeView

            ' Checking or unchecking select-all sets every node the same way.
            If e.Node.Index = 0 Then
                'Checkすべて選択操作した場合は
                'すべてのCheckの状態を操作されたノードのチェックと同じにセット
                For i As Integer = 0 To .Nodes.Count - 1
                    .Nodes(i).Checked = e.Node.Checked
                Next
            Else
                '個別にCheck操作した場合の処理
                If .Nodes(0).Checked Then

                    'TopがCheck済みの状態から任意のノードをUnCheckした場合
                    If Not e.Node.Checked Then
                        'TopをunCheck
                        .Nodes(0).Checked = False
                        'UnCheckが発生しているのでカウント初期値は最大チェック数-1
                        t_chk_on_counter = .Nodes.Count - 2
                    End If

                Else

                    '節目以外がUnCheck済みの状態から、残り一つのノードをCheck操作した場合
                    'Check数カウント
                    For i As Integer = 1 To .Nodes.Count - 1
                        If .Nodes(i).Checked Then
                            t_chk_on_counter += 1
                        End If
                    Next

                    ' Checking the last unchecked item while every other item is checked turns
                    ' select-all back on.
                    If e.Node.Checked AndAlso t_chk_on_counter = .Nodes.Count - 1 Then
                        'すべてのノードがチェック状態だった場合
                        .Nodes(0).Checked = True

                    End If
                End If
            End If

            If .Nodes(0).Checked Then
                'TopがCheck済みの場合
                BtnFilterDisp.Enabled = True
            Else
                ' With nothing checked, the button is disabled, so a filter that hides every row
                ' cannot be applied.
                If t_chk_on_counter = 0 Then
                    'TopもCheckされていないしノードもCheckされていない場合
                    BtnFilterDisp.Enabled = False
                Else
                    'それ以外の場合はCheck済み-有効化
                    BtnFilterDisp.Enabled = True
                End If
            End If

        End With

    End Sub

    ''' <summary>
    ''' A click on the node text also flips the check. NodeMouseClick then sees the new state.
    ''' </summary>
    Private Sub FilterTreeView_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles FilterTreeView.MouseDown
        'ラベルクリックでもチェック状態を切り替える
        Dim ht As TreeViewHitTestInfo = FilterTreeView.HitTest(e.Location)
        If ht.Location = TreeViewHitTestLocations.Label Then
            ht.Node.Checked = Not ht.Node.Checked
        End If

    End Sub

#End Region

#Region "背景色セット"
    ''' <summary>
    ''' Stripes by position among visible rows, so the shading alternates on screen even when rows
    ''' are hidden. A row is repainted only when its first cell's colour differs from the wanted
    ''' one.
    ''' </summary>
    Private Sub MeisaiGrid_SetBackColor()
        Dim t_Count As Integer = 0
        Dim wColor As Color
        Dim i As Integer

        For i = 0 To GridView1.RowCount - 1
            If GridView1.Rows(i).Visible Then
                wColor = If(t_Count Mod 2 = 0, Color_Back1, Color_Back2)

                If Not GridView1.Rows(i).Cells(0).Style.BackColor = wColor Then
                    For Each tmpCell As DataGridViewCell In GridView1.Rows(i).Cells
                        tmpCell.Style.BackColor = wColor
                    Next
                End If

                t_Count += 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' Finds each visible row's record through the hidden column. Rows whose completion field is
    ''' not blank are painted Color_Back3 over the stripes.
    ''' </summary>
    Private Sub MeisaiGrid_ChangeBackColor()
        '完了列に値ある行は色を着ける。

        Dim rno As Integer
        Dim i As Integer
        For i = 0 To GridView1.RowCount - 1
            If GridView1.Rows(i).Visible Then

                rno = GridView1.Rows(i).Cells(COL_HeadCnt + MeisaiGrid_Cols + COL_RecIdx).Value
                If Not Trim(PhJournalRec(rno).M60_Yobi(3)) = "" Then
                    For Each tmpCell As DataGridViewCell In GridView1.Rows(i).Cells
                        tmpCell.Style.BackColor = Color_Back3
                    Next
                End If
            End If
        Next
    End Sub
#End Region

#Region "Get filtered items"
    ''' <summary>
    ''' True when any column filter hides a row. Records excluded by the checkbox have no grid row,
    ''' so they do not count.
    ''' </summary>
    Public Function IsFiltering() As Boolean
        For i As Integer = 0 To GridView1.RowCount - 1
            If GridView1.Rows(i).Visible = False Then
                Return True
            End If
        Next
        Return False
    End Function
    '絞込み状況にある表示中レコードキー（Values）取得
    Public Function GetFilteredItems(Optional ByVal mode As String = "") As String()
        ' Returns the recordkeys of visible rows in display order. With no visible rows the result
        ' is {""}. An error stops the loop and returns the keys collected up to that point.
        Dim tmpRetVal() As String = {""}
        Try
            Dim rCount As Integer = 0
            For x_Count As Integer = 0 To GridView1.RowCount - 1
                If GridView1.Rows(x_Count).Visible = True Then
                    Dim rno As Integer = CInt(Val(GridView1(COL_HeadCnt + MeisaiGrid_Cols + COL_RecIdx, x_Count).Value))
                    ReDim Preserve tmpRetVal(rCount)
                    tmpRetVal(rCount) = PhJournalRec(rno).M60_recordkey
                    rCount += 1
                End If
            Next
        Catch ex As Exception

        End Try

        Return tmpRetVal

    End Function
#End Region

#Region "共通関数"
    ''' <summary>
    ''' Returns the field at a 0-based position, or "" when there is no such field. "120%|Title"
    ''' gives "120%" for index 0 and "" for index 5. Only the first character of delimiter is used.
    ''' A Nothing source ends up as "".
    ''' </summary>
    Private Function GetTargetSplitData(targetIndex As Integer, srcString As String, Optional delimiter As String = "|") As String
        Dim tmpTargetString As String = ""
        Try
            Dim tmpstr() As String = srcString.Split(CChar(delimiter))
            Dim tStrCnt As Integer = tmpstr.Length

            If targetIndex < tStrCnt Then
                tmpTargetString = tmpstr(targetIndex)
            End If

        Catch ex As Exception

        End Try

        Return tmpTargetString

    End Function

#End Region

#Region "明細行ダブルクリックイベント"

    Private Sub GridView1_CellMouseDoubleClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles GridView1.CellMouseDoubleClick
        Try
            ' Header double-clicks have RowIndex -1 and are ignored.
            If e.RowIndex < 0 Then
                Exit Sub
            End If

            Dim w_rowIdx As Integer = CInt(Val(GridView1.Rows(e.RowIndex).Cells(COL_HeadCnt + MeisaiGrid_Cols + COL_RecIdx).Value))       '列index
            Dim w_recordKey As String = PhJournalRec(w_rowIdx).M60_recordkey

            ' Only one answer form is kept open. Any earlier one is closed before a new one opens
            ' in "Upd" mode.
            If MainProc.cPhoneContactAns IsNot Nothing Then
                MainProc.cPhoneContactAns.Close()
                MainProc.cPhoneContactAns = Nothing
            End If

            MainProc.cPhoneContactAns = New PhoneContactAns("Upd", R_UserCode, "", "")

            '修正対象となる問合せレコードキーセット
            MainProc.cPhoneContactAns.TargetRecordKey = Val(w_recordKey)
            MainProc.cPhoneContactAns.Show()

        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "状況変更Notice"
    ''' <summary>
    ''' Only "UpdateAnswer" is acted on; the sender name and the other arguments are not read. The
    ''' refresh rereads the current date's records and keeps the column filters.
    ''' </summary>
    Public Sub NotifyProcess(senderName As String, sendCommand As String, Optional sendValue As Integer = -1, Optional sendOption As String = "")
        Select Case sendCommand
            Case "UpdateAnswer"
                '問合せ修正完了時、再描画
                Call PhoneContact_Proc("Redisp")
        End Select
    End Sub
#End Region

#Region "未送信をまとめて処理"
    '未送信メールの代理送信
    Private Sub AutoSendMail()

        ' Reads the records returned by PhJournalGetRows(2) and sends each through Outlook. The
        ' flag is set only after a send succeeds. The panel text reports the counts, and the grid
        ' is redrawn only when the run reaches the end.
        Dim cPhj As New ClassPhJournal

        Try
            ' The button stays off until this run ends, as DoEvents below lets its clicks run.
            BtnAutoSend.Enabled = False
            TxtMsg.Text = "【未送信チェック＆メール自動送信】"
            TxtMsg.Text &= vbCrLf & "未送信メッセージを確認しています。"
            PnlMsg.Show()

            Dim iGetRec As Integer = 2
            AutoSendRec = Nothing
            AutoSendRec_Cnt = 0
            If cPhj.PhJournalGetRows(iGetRec) = "OK" Then
                '未送信データの件数を取得
                AutoSendRec_Cnt = cPhj.GetRecordCount
                ReDim AutoSendRec(AutoSendRec_Cnt - 1)
                For i As Integer = 0 To AutoSendRec_Cnt - 1
                    AutoSendRec(i) = cPhj.Get_Back_PhJournal(CShort(i))
                Next
            End If

            TxtMsg.Text &= vbCrLf & "未送信メッセージは " & AutoSendRec_Cnt & " 件です。"

            ' Returning here still runs Finally, so the button is enabled again.
            If AutoSendRec_Cnt = 0 Then
                TxtMsg.Text &= vbCrLf & "チェック完了。"
                Exit Sub
            End If

            'Outlook設定情報取得
            Dim OutlookAddress() As String = GetOutlookMailAddress()
            ' The first Outlook account's address becomes the sender. An empty list, which
            ' includes any failure while reading the accounts, stops the run.
            If OutlookAddress.Length = 0 Then
                TxtMsg.Text &= vbCrLf & "Outlook未設定のため、この端末から送信できません。"
                Exit Sub
            End If

            Dim OkCnt As Integer = 0        'send 成功
            Dim NgCnt As Integer = 0        'send 失敗

            For recIdx As Integer = 0 To AutoSendRec_Cnt - 1

                'send Mail
                Dim result As Boolean = MailSend(recIdx, OutlookAddress(0))

                'send mail result
                If result = False Then
                    '成功していない場合エラー件数加算
                    NgCnt += 1
                Else
                    '成功している場合sendflgを更新
                    OkCnt += 1

                    ' A failed flag update is reported in the panel, but the mail has already gone
                    ' and still counts as a success.
                    result = UpdateContact(Val(AutoSendRec(recIdx).M60_recordkey), "SendFlg", "送信")
                    If Not result Then
                        TxtMsg.Text &= vbCrLf & "フラグ更新失敗（" & AutoSendRec(recIdx).M60_recordkey & "）"
                    End If

                End If

                ' DoEvents refreshes the panel between sends. It also lets other clicks run in
                ' mid-loop; BtnAutoSend is off until the run ends.
                System.Windows.Forms.Application.DoEvents()

            Next

            ' Reached only when at least one record was tried. The early-exit paths above skip the
            ' redisplay.
            TxtMsg.Text &= vbCrLf & "送信成功： " & OkCnt & " 件"
            If NgCnt > 0 Then
                TxtMsg.Text &= vbCrLf & "送信失敗： " & NgCnt & " 件"
            End If

            TxtMsg.Text &= vbCrLf & "処理完了。"

            '再描画
            Call PhoneContact_Proc("Redisp")

        Catch ex As Exception

            MessageBox.Show("未送信メールの代理送信処理が失敗しました。「未送信チェック」ボタンで再実行しても同様のエラーになる場合は、別な端末で実行してください。" & vbCrLf & "エラー内容：" & ex.Message, "代理送信(AutoSendMail)", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            BtnAutoSend.Enabled = True
            cPhj = Nothing
        End Try


    End Sub
    ''' <summary>
    ''' Builds one mail from AutoSendRec(recIdx). The recipient comes from the send config, the
    ''' subject includes M60_Yobi(1), and the body carries the inquirer, the address, the question
    ''' and any attachment note. A failure shows a message and returns False, so the caller moves on
    ''' to the next record.
    ''' </summary>
    Private Function MailSend(ByVal recIdx As Integer, ByVal mailAddressFrom As String) As Boolean

        MailSend = False

        Try

            Dim objMail As Object = CreateObject("Outlook.Application")

            'MailItemクラスのオブジェクトを作成
            Dim objMessage As Object = objMail.CreateItem(0)

            With AutoSendRec(recIdx)

                '宛先情報-DB情報を参照
                objMessage.To = AutoSendConfig.M90_yobi11
                objMessage.Subject = "電話問い合わせ（" & .M60_Yobi(1) & "）"
                Dim maildata As String = "【問合せ者】"
                maildata &= .M60_iraidepart & "：" & .M60_iraimanager & vbCrLf & vbCrLf
                maildata &= "【アドレス】" & .M60_mailaddress & "　※管理者による代理送信" & vbCrLf & vbCrLf

                maildata &= "【問合せ内容】" & vbCrLf
                maildata &= .M60_question
                If Not .M60_Yobi(2).Trim = "" Then
                    maildata &= vbCrLf & vbCrLf & "■添付ファイル情報：" & .M60_Yobi(2)
                End If
                objMessage.body = maildata

                '添付ファイル

                Dim t_file As String
                ' The attachment is the file named in M60_Yobi(11) under AttachmentPath, added
                ' only if it exists. A missing file sends the mail without it.
                If Not .M60_Yobi(11).Trim = "" Then
                    t_file = AttachmentPath & .M60_Yobi(11)
                    If System.IO.File.Exists(t_file) = True Then
                        objMessage.Attachments.Add(t_file, 1, 1)
                    End If
                End If
            End With


            '送信アドレスセット
            '差出人メールアドレス
            Dim OutlookAccount As Object = GetOutlookAccount(objMail, mailAddressFrom)
            ' With no account matching the address, Outlook's default account sends the mail.
            If Not OutlookAccount Is Nothing Then
                objMessage.SendUsingAccount = OutlookAccount
            End If

            'Mailを送信する
            objMessage.Send()

            MailSend = True

        Catch ex As Exception
            MessageBox.Show("未送信メールの代理送信処理が失敗しました。「未送信チェック」ボタンで再実行しても同様のエラーになる場合は、別な端末で実行してください。" & vbCrLf & "エラー内容：" & ex.Message, "代理送信(MailSend)", MessageBoxButtons.OK, MessageBoxIcon.Error)
            MailSend = False
        End Try

    End Function

    '未送信チェック＆メール送信
    Private Sub BtnMsgClose_Click(sender As Object, e As EventArgs) Handles BtnMsgClose.Click
        PnlMsg.Hide()
    End Sub
    Private Sub BtnAutoSend_Click(sender As Object, e As EventArgs) Handles BtnAutoSend.Click
        Call AutoSendMail()
    End Sub
    ''' <summary>
    ''' Returns a single space for DBNull and the item itself for any other value.
    ''' </summary>
    Private Function Type_Null(ByVal item As Object) As Object
        If IsDBNull(item) Then
            Return " "
        Else
            Return item
        End If
    End Function


    'アプリケーションからOutlookのSmtpAddressを取得する
    Private Function GetOutlookMailAddress() As String()
        ' Collects the SMTP address of each Outlook account in the order Outlook lists them. Any
        ' error returns the addresses gathered so far, or an empty array.
        Dim tmpArray() As String = {}
        Dim item As Integer = 0
        Try
            Dim objMail As Object = CreateObject("Outlook.Application")
            Dim objNs As Object = objMail.Session
            Dim objAccounts As Object
            objAccounts = objNs.Accounts

            For Each objAccount As Object In objAccounts
                ReDim Preserve tmpArray(item)
                tmpArray(item) = objAccount.SmtpAddress
                item = item + 1
            Next objAccount
        Catch ex As Exception

        End Try
        Return tmpArray
    End Function
    'OutlookApplicationオブジェクトからOutlookAccountを取得する
    Private Function GetOutlookAccount(ByVal app As Object, ByVal smtpAddress As String) As Object
        Try
            Dim objAccounts As Object = app.Session.Accounts
            For Each objAccount As Object In objAccounts
                If objAccount.SmtpAddress = smtpAddress Then
                    'アドレスが一致する場合Accountオブジェクトを返す
                    Return objAccount
                End If
            Next objAccount
        Catch ex As Exception

        End Try
        '一致するアカウントが無い場合
        Return Nothing
    End Function
#End Region

#Region "通知に使用できるメールアドレスの設定内容を取得"
    ''' <summary>
    ''' Loads the PhoneContact config into AutoSendConfig. On "NG" the record is cleared. The
    ''' attachment subfolder then falls back to its default name, while the recipient stays blank.
    ''' </summary>
    Private Sub Select_Config_Contact(Optional ByVal w_diviceChange As String = "")

        Dim cCon As New DevClassLib.ClassConfig

        cCon.KeyD_Config.M90_configname = "PhoneContact"

        '通知に使用できるメールアドレスConfig取得
        If cCon.ConfigSelect(15, cCon.KeyD_Config, w_diviceChange) = "NG" Then
            Call cCon.ConfigClear(AutoSendConfig)
        Else
            AutoSendConfig = cCon.Get_Back_Config(0)
        End If


        '添付ファイルPath設定
        If AutoSendConfig.M90_yobi13.Trim = "" Then
            AutoSendConfig.M90_yobi13 = "DevArrangeAttachment"
        End If

    End Sub
#End Region

#Region "未送信Send完了FLgセット"
    ''' <summary>
    ''' Only the "SendFlg" mode writes, setting yobi10 to strData. Any other mode returns False
    ''' without touching the database. Any error returns False after closing a connection that is
    ''' still open.
    ''' </summary>
    Private Function UpdateContact(ByVal recordKey As Long, ByVal mode As String, ByVal strData As String) As Boolean

        UpdateContact = True

        Dim cDB As New DevClassLib.ClassDB

        Try
            Dim strSQL As String = "UPDATE M60_PhJournal SET "
            Select Case mode
                Case "SendFlg"
                    strSQL = strSQL & "yobi10 = '" & strData & "'"
                Case Else
                    Return False
            End Select

            strSQL = strSQL & " WHERE recordkey = " & recordKey
            strSQL = strSQL & "   AND delflg = '0'"

            Call cDB.DB_Connect(cnn, HiKg, HiKan)
            cnn.Execute(strSQL)
            Call cDB.DB_Disconnect(cnn)

        Catch ex As Exception
            UpdateContact = False
            If cnn IsNot Nothing AndAlso cnn.State <> ADODB.ObjectStateEnum.adStateClosed Then cDB.DB_Disconnect(cnn)
        End Try


    End Function


#End Region

#Region "送信アドレス確認・修正"
    '変更押下時
    Private Sub BtnEditAddress_Click(sender As Object, e As EventArgs) Handles BtnEditAddress.Click
        ' Pressing the button again while editing does nothing. The black text colour is what
        ' FormClosing checks.
        If TxtAddress.ReadOnly Then
            TxtAddress.ReadOnly = False
            TxtAddress.ForeColor = Color.Black
            TxtAddress.Focus()
            TxtAddress.SelectAll()
            LblAddressTitle2.Show()
        End If

    End Sub

    ''' <summary>
    ''' Enter saves and then leaves edit mode whether or not the save happened. The confirmation
    ''' appears only when the text changed and the update succeeded. Escape restores the stored
    ''' address.
    ''' </summary>
    Private Sub TxtAddress_KeyDown(sender As Object, e As KeyEventArgs) Handles TxtAddress.KeyDown
        Select Case e.KeyCode
            Case Keys.Enter
                '更新処理
                If TxtAddress_Save() Then
                    MessageBox.Show("送信先アドレスを更新しました。",
                                    "設定変更",
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.Information)
                End If
                TxtAddress.SelectionStart = 0
                TxtAddress.SelectionLength = 0
                TxtAddress.ReadOnly = True
                TxtAddress.ForeColor = Color.Gray
                BtnEditAddress.Focus()
                LblAddressTitle2.Hide()

            Case Keys.Escape
                TxtAddress.Text = AutoSendConfig.M90_yobi11.Trim
                TxtAddress.SelectionStart = 0
                TxtAddress.SelectionLength = 0
                TxtAddress.ReadOnly = True
                TxtAddress.ForeColor = Color.Gray
                BtnEditAddress.Focus()
                LblAddressTitle2.Hide()

        End Select

    End Sub

    ''' <summary>
    ''' Returns False when the text is unchanged or when any error occurs. AutoSendConfig is updated
    ''' only after the UPDATE has run, so a failed write leaves the stored address as it was.
    ''' </summary>
    Private Function TxtAddress_Save() As Boolean
        TxtAddress_Save = False
        Try
            If Not TxtAddress.Text = AutoSendConfig.M90_yobi11.Trim Then

                'Update処理
                Dim lcDB As New DevClassLib.ClassDB
                Call lcDB.DB_Connect(cnn, HiKg, HiKan)

                Dim strSQL As String = "UPDATE M90_Config SET yobi11 = '" & SqlEscape(TxtAddress.Text) & "' WHERE Configname = 'PhoneContact'"
                cnn.Execute(strSQL)

                Call lcDB.DB_Disconnect(cnn)

                AutoSendConfig.M90_yobi11 = TxtAddress.Text
                TxtAddress_Save = True
            End If
        Catch ex As Exception

        End Try

    End Function


    Private Sub TxtAddress_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TxtAddress.KeyPress
        ' Marks the Enter character as handled, so Enter only triggers the save in KeyDown and
        ' puts no character into the box.
        If e.KeyChar = ChrW(Keys.Return) Then
            e.Handled = True
        End If

    End Sub


#End Region


End Class
