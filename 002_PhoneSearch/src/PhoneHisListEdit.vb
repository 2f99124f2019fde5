' Lists phone-book journal (history) records added since a chosen date in an editable grid, writes
' edited cells back to the M20_MainJournal table, and offers column search and replace, per-column
' check-list filters, display scaling and soft deletion of history rows. Loading reads the column
' layout and the display settings from configuration, then the journal rows, then builds the grid.
' Each grid row carries a hidden index into JournalRec, so edits, deletes and replaces find their
' record even after sorting. Every database change is an UPDATE built as text with quotes escaped,
' followed by a reread of that record or of the whole list. Filters are kept per grid column in
' FilterColumn and are reapplied after each rebuild by hiding rows.
Imports DevClassLib
Imports ADODB
Imports System.Drawing
Imports System.Net

Public Class PhoneHisListEdit

    '----------------------------------------------------------------------------
    ' 変数定義
    '----------------------------------------------------------------------------
    Private HiKg As String
    Private HiKan As String
    Private cnn As ADODB.Connection     ' Connection オブジェクト
    Private lstrSQL As String           ' SQL文格納	



    Private Flg_Shown As Boolean = False
    Private R_Scale As String = "100"

    ''' <summary>
    ''' Records read by PhoneRec_Read, in the order the read returns them; JournalRec_Cnt holds
    ''' their number, and the grid's last, hidden column holds each row's index into this array.
    ''' </summary>
    Private JournalRec() As ClassMainJournal.Type_PhoneMainJournal
    Dim JournalRec_Cnt As Integer
    ''' <summary>
    ''' Working copy of the record being saved or replaced; its journal key forms the WHERE clause
    ''' of the UPDATE.
    ''' </summary>
    Private Data_JournalRec As ClassMainJournal.Type_PhoneMainJournal
    Private TargetRecordKey As String ' 戻り用（他メニュー起動時）

    Private PhoneName() As ClassConfig.TYPE_Config
    Private PhoneName_Cnt As Integer
    Private PhoneHisListEditConfig As ClassConfig.TYPE_Config
    ''' <summary>
    ''' One grid column's settings, unpacked from a PhoneName configuration row by
    ''' Select_Config_PhoneName. Pos is the 1-based grid column, with 999 meaning unused (Use = 0);
    ''' EditMode 1 makes the column editable; InputMode 0 turns the IME on; Alignment holds 16, 32
    ''' or 64.
    ''' </summary>
    Private Structure PhoneNameInfo_Type
        Dim Number As Integer
        Dim FieldName As String
        Dim Title As String
        Dim Width As Integer
        Dim InputMode As Integer
        Dim Alignment As Integer
        Dim EditMode As Integer
        Dim Pos As Integer
        Dim Use As Integer
    End Structure
    Private PhoneNameInfo() As PhoneNameInfo_Type

    ''' <summary>
    ''' Equals the largest Pos in use, so it is also the 0-based index of the hidden record-index
    ''' column that follows the data columns.
    ''' </summary>
    Private PhoneCols As Integer '登録する電話帳項目設定の最大列-1

    Private EditPassword As String = ""
    Private Authenticated As Boolean = False


    ' 色エリア
    Private Color_Search As Color      ' 背景色（列単位）
    Private Color_Back1 As Color
    Private Color_Back2 As Color

    ''' <summary>
    ''' Offset of the hidden record-index column from PhoneCols.
    ''' </summary>
    Private Const COL_RecIdx As Integer = 0  ' DBレコードINDEX

    Private R_DispType As String = ""
    Private R_SearchText() As String
    Private R_SearchBuilding As String = ""
    Private R_SearchFloor As String = ""
    Private R_SearchFloorTbl() As String
    Private IsAndSearch As Boolean = False

    Private Icon_config() As ClassConfig.TYPE_Config
    Private Icon_config_UBound As Integer
    Private Icon_config2() As ClassConfig.TYPE_Config
    Private Icon_config2_UBound As Integer

    Private SagyouHeight As Integer = Screen.PrimaryScreen.WorkingArea.Height
    Private SagyouWidth As Integer = Screen.PrimaryScreen.WorkingArea.Width

    Private MeisaiGrid_RowHeight As Integer   ' 行間隔
    Private MeisaiGrid_FontName As String     ' フォント名
    Private MeisaiGrid_FontSize As Decimal    ' フォントサイズ
    Private MeisaiGrid_ColColor As String     ' 列色
    Private MeisaiGrid_BulkChangeColor As String  ' 一括変更時（初期表示色）
    Private MeisaiCol_Arrangement() As Integer ' DB変更行格納配列

    ' フォーム最小サイズ
    Private Form_MinHeight As Integer
    Private Form_MinWidth As Integer

    Private R_UserCode As String


    ' フィルタ関連
    Private FilterCreate As Boolean = True    ' フィルタ作成中 
    ''' <summary>
    ''' Grid column whose filter panel is open; BtnFilterDisp and BtnFilterLift act on this column.
    ''' </summary>
    Private FilterCol As Integer
    ''' <summary>
    ''' Built by Filter_TreeViewItems: index 0 is TV_AllSelect, then the sorted non-blank values,
    ''' then TV_Space when a blank exists; TreeViewCnt counts them.
    ''' </summary>
    Private TreeViewItems() As String
    Private TreeViewCnt As Integer

    ' TreeViewItem で使用する文字列（処理中は含めない tag にて管理）
    Const TV_AllSelect As String = "（すべて選択）"
    Const TV_Space As String = "（空白）"

    Private ColOccupation As Integer

    ''' <summary>
    ''' Filter state of one grid column. FilterItem and FilterCheck hold the list last shown and
    ''' which entries were kept, entry 0 being the select-all line. The Init arrays are filled only
    ''' while FilterStatus is Off, and Filter_DispProc compares against them to colour the header.
    ''' </summary>
    Private Structure FilterColumn_Type

        Dim FilterInitItem() As String ' 定義用リスト（初期）
        Dim FilterInitItemCount As Integer
        Dim FilterInitCheck() As Boolean

        Dim FilterItem() As String ' 現在の定義済みリスト（現在）
        Dim FilterItemCount As Integer
        Dim FilterCheck() As Boolean
        Dim FilterStatus As String ' 絞込中判定用（On:適用中 Off:未適用）
        Sub Clear()
            FilterInitItem = {""}
            FilterInitItemCount = 0
            FilterInitCheck = New [Boolean](0) {}

            FilterItem = {""}
            FilterItemCount = 0
            FilterCheck = New [Boolean](0) {}

            FilterStatus = "Off"
        End Sub
    End Structure
    ''' <summary>
    ''' Sized by Filter_Init to one entry per grid column plus a spare and indexed by column index;
    ''' it stays Nothing until the first Init display.
    ''' </summary>
    Private FilterColumn() As FilterColumn_Type

    ''' <summary>
    ''' FiltercolIBColor serves as both back and fore colour of a header whose column is not
    ''' narrowed, so both fall back to the inherited style; FiltercolCBColor and FiltercolCFColor
    ''' mark a narrowed column.
    ''' </summary>
    Private FiltercolIBColor As Color = Color.Empty
    Private FiltercolIFColor As Color = Color.Black
    Private FiltercolCBColor As Color = Color.ForestGreen
    Private FiltercolCFColor As Color = Color.White

    ''' <summary>
    ''' R_UserCode is written into updateid by every UPDATE this form issues.
    ''' </summary>
    Public Sub New(ByVal userCode As String)
        InitializeComponent()
        R_UserCode = userCode
    End Sub

    Private Sub Me_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Call InitForm()
        Call Clipboard.Clear()
    End Sub

    '表示完了時処理
    Private Sub Me_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Until Shown fires, the handlers of Cmb_DispScaling and CmbField ignore the changes made
        ' during setup, so the grid isn't rebuilt while loading.
        Flg_Shown = True
    End Sub

    '終了処理
    Private Sub Me_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The prompt appears only when Cancel arrives already set, as when validating the row
        ' being edited fails during closing; Yes lets the close go on, No keeps the form open.
        If e.Cancel Then
            If MessageBox.Show("入力中のレコードの修正を破棄して終了しますか？", "修了確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                e.Cancel = False
            Else
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub Me_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Call Local_Unload()
        '呼び出し元メニューの起動中フォーム変数にNullを設定します
        MainProc.cPhoneHisListEdit = Nothing
    End Sub


    Sub Local_Unload()
        Dim cCom As New ClassCommon

        ' A Left slightly off screen, between -99 and -1, is pulled back to 0 before All_UNload
        ' receives the form.
        If Me.Left < 0 And Me.Left > -100 Then
            Me.Left = 0
        End If

        Call cCom.All_UNload(Me, R_Scale, "", "", 0, 0, 0, 0, 0, 0, "")
    End Sub

    Private Sub InitForm()

        Cursor.Current = Cursors.WaitCursor

        ' The form stays hidden while settings and records load and the grid is built; it is shown
        ' at the end, or closed instead when there is nothing to list.
        Me.Visible = False
        Me.Text = "電話帳ジャーナル 一覧入力"

        Dim scaleText As String = ""
        Dim cCom As New ClassCommon
        Dim iScale As Integer '倍率保存領域
        ' scaleText is read afterwards as a '|'-separated string whose first element is the saved
        ' scale; a position of -1, -1 is moved to 2, 2.
        Call cCom.All_load(Me, Nothing, "", scaleText, "", "", 0, 0, 0, 0, 0, 0, "")
        If Me.Top = -1 And Me.Left = -1 Then
            Me.Top = 2
            Me.Left = 2
        End If

        Call Cmb_DispScaling.Items.Clear()
        ' Offers 50% to 200% in steps of 10: i = 0 gives 50%, i = 15 gives 200%.
        For i As Integer = 0 To 15
            Call Cmb_DispScaling.Items.Add(Trim(i * 10 + 50) + "%") '50%～200%
        Next

        ' Val reads the leading number, so a first element "120" gives 120 and R_Scale "120%";
        ' anything outside 50 to 200, including an empty value read as 0, falls back to 100.
        iScale = Val(GetTargetSplitData(0, scaleText, "|")) '以前のスケールを取得
        If iScale < 50 Or iScale > 200 Then iScale = 100
        R_Scale = iScale & "%"

        Cmb_DispScaling.Text = R_Scale

        PnlReplace.Visible = False
        ' Lists records from 90 days back by default. If this assignment raises ValueChanged, the
        ' reload it starts reaches MeisaiGrid_Disp while PhoneCols is still 0, so no grid is built
        ' there; DataIn and the Init display below do that.
        DateTimePicker1.Value = Now.AddDays(-90)
        Call DataIn()

        ' Form_MinWidth and Form_MinHeight are only known after DataIn has read the
        ' PhoneHisListEdit settings.
        Me.MinimumSize = New System.Drawing.Size(Form_MinWidth, Form_MinHeight)

        If PhoneName_Cnt < 0 Then
            MessageBox.Show("電話帳項目データがありません。処理を終了します。", "設定読込", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()
            Exit Sub
        End If

        ' Zero rows, whether nothing lies in the date range or the read failed, ends the form.
        If JournalRec_Cnt < 1 Then
            MessageBox.Show("電話帳ジャーナルレコードを読み込めませんでした。処理を終了します。", "レコード読込", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()
            Exit Sub
        End If

        Call MeisaiGrid_Disp("Init")
        Me.Visible = True

        Cursor.Current = Cursors.Default

    End Sub


    ' データの読込
    Private Sub DataIn()
        ' Order matters: the column layout first, then the display settings whose font name the
        ' search and replace boxes take, then the records for the current start date.
        Call Select_Config_PhoneName()
        Call Select_Config_PhoneHisListEdit("")
        TxtBefore.Font = New System.Drawing.Font(MeisaiGrid_FontName, TxtBefore.Font.Size)
        TxtAfter.Font = New System.Drawing.Font(MeisaiGrid_FontName, TxtAfter.Font.Size)

        Call PhoneRec_Read()

    End Sub

    ' 電話帳ジャーナルレコード読込
    Sub PhoneRec_Read()

        Dim cPhone As New ClassMainJournal
        Dim InMode As Integer = 101

        ' Only the date part of the picker is used, so the list starts at midnight of that day.
        cPhone.KeyD_Phone.M20_AddDate = DateTimePicker1.Value.ToString("yyyy/MM/dd 00:00:00")

        JournalRec_Cnt = 0
        ' If the read doesn't return OK, the count stays 0 and JournalRec keeps its previous
        ' contents; callers go by JournalRec_Cnt.
        If cPhone.PhoneGetRows(InMode) = "OK" Then

            JournalRec_Cnt = cPhone.GetRecordCount

            ' Resized to exactly the count, indexes 0 to JournalRec_Cnt - 1.
            ReDim JournalRec(JournalRec_Cnt - 1)
            For i As Integer = 0 To JournalRec_Cnt - 1
                JournalRec(i) = cPhone.Get_Back_Phone(i)
            Next

        End If

        StatusMessage.Text = JournalRec_Cnt & "件"

    End Sub

    ''' <summary>
    ''' Builds or refreshes the grid. "Init" recreates every column from PhoneNameInfo (width and
    ''' font scaled by R_Scale, read-only columns grey, alignment codes mapped), refills CmbField
    ''' and resets all filters; any other mode keeps columns and filters and only reloads rows from
    ''' JournalRec. Both end by reapplying the column filters through PhoneRec_Filter.
    ''' </summary>
    Private Sub MeisaiGrid_Disp(ByVal mode As String)
        Dim iRow As Integer

        '強制処理時は何もしない
        If PhoneCols = 0 Then Exit Sub

        MeisaiGridView.Hide()

        If mode = "Init" Then

            MeisaiGridView.AllowUserToDeleteRows = False
            ' Mono's grid moves a current cell while its columns are cleared and throws, so none is current.
            MeisaiGridView.CurrentCell = Nothing
            MeisaiGridView.Columns.Clear()
            MeisaiGridView.Rows.Clear()

            '見出しセルの配置を指定する
            MeisaiGridView.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

            '行ヘッダーセルの折り返しを行う
            MeisaiGridView.RowHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.True

            '現在のカーソル行を記録する為の行ヘッダー幅を更新
            MeisaiGridView.RowHeadersWidth = 52

            MeisaiGridView.EnableHeadersVisualStyles = False '列単位でセルカラーを指定する為

            MeisaiGridView.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText

            MeisaiGridView.RowsDefaultCellStyle.BackColor = Color_Back1
            MeisaiGridView.AlternatingRowsDefaultCellStyle.BackColor = Color_Back2

            ' Example: PhoneCols = 7 gives columns 0 to 7; a setting with Pos p lands in column p
            ' - 1, and column 7 holds the record index.
            MeisaiGridView.ColumnCount = PhoneCols + 1 ' +1は明細はINDEX追加分

            For i As Integer = 0 To PhoneName_Cnt - 1
                If PhoneNameInfo(i).Use = 1 Then

                    ' Width is scaled by the display percentage: Width 100 at "120%" gives
                    ' Val("120%") / 100 = 1.2 and 120 pixels.
                    MeisaiGridView.Columns(PhoneNameInfo(i).Pos - 1).Width = PhoneNameInfo(i).Width * (Val(R_Scale) / 100)
                    MeisaiGridView.Columns(PhoneNameInfo(i).Pos - 1).HeaderText = PhoneNameInfo(i).Title

                    '列の入力設定
                    If PhoneNameInfo(i).EditMode = 1 Then
                        MeisaiGridView.Columns(PhoneNameInfo(i).Pos - 1).ReadOnly = False
                    Else
                        MeisaiGridView.Columns(PhoneNameInfo(i).Pos - 1).ReadOnly = True
                        MeisaiGridView.Columns(PhoneNameInfo(i).Pos - 1).DefaultCellStyle.ForeColor = Color.Gray
                    End If

                    '列の配置設定
                    Select Case PhoneNameInfo(i).Alignment
                        ' The codes are the numeric values of DataGridViewContentAlignment
                        ' MiddleLeft, MiddleCenter and MiddleRight; any other code keeps the
                        ' default alignment.
                        Case 16
                            MeisaiGridView.Columns(PhoneNameInfo(i).Pos - 1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                        Case 32
                            MeisaiGridView.Columns(PhoneNameInfo(i).Pos - 1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                        Case 64
                            MeisaiGridView.Columns(PhoneNameInfo(i).Pos - 1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    End Select

                End If
            Next

            ' フォント、色設定
            MeisaiGridView.Font = New System.Drawing.Font(MeisaiGrid_FontName, CSng(MeisaiGrid_FontSize * (Val(R_Scale) / 100)))

            MeisaiGridView.AllowUserToDeleteRows = False
            MeisaiGridView.AllowUserToAddRows = False
            MeisaiGridView.AllowUserToResizeRows = False
            MeisaiGridView.MultiSelect = False

            MeisaiGridView.Columns(PhoneCols).Visible = False ' 明細レコードINDEX(非表示)
            MeisaiGridView.Columns(PhoneCols).ReadOnly = True

            ' 項目選択コンボボックス セット
            CmbField.Items.Clear()
            ' Only columns with a header text are listed; the hidden index column has none.
            For i As Integer = 0 To MeisaiGridView.ColumnCount - 1
                If MeisaiGridView.Columns(i).HeaderText = "" Then
                Else
                    CmbField.Items.Add(MeisaiGridView.Columns(i).HeaderText)
                End If
            Next
            If CmbField.Items.Count > 0 Then
                CmbField.SelectedIndex = 0
            End If
            ' Recreating the columns resets every filter to Off.
            Call Filter_Init()
        End If

        ' Setting RowCount to 0 first drops all rows, so each row is refilled from scratch below;
        ' a failure here is ignored.
        Try
            MeisaiGridView.CurrentCell = Nothing
            MeisaiGridView.RowCount = 0
            MeisaiGridView.RowCount = JournalRec_Cnt
            Application.DoEvents()
        Catch ex As Exception
            ' >行数の設定が無効です。MeisaiGridView.RowCount の値は 0 以上で Integer.MaxValue(2147483647)以下でなければなりません。<を回避
        End Try

        Try
            ' If the row count did not take, it is set again up to 10 times, 100 ms apart, letting
            ' pending messages run in between.
            For i As Integer = 0 To 9
                If MeisaiGridView.RowCount = JournalRec_Cnt Then
                    Exit For
                Else
                    MeisaiGridView.RowCount = JournalRec_Cnt
                    System.Threading.Thread.Sleep(100)
                    Application.DoEvents()
                End If
            Next
        Catch ex As Exception
        End Try

        ' Mono makes the first cell current when rows are added, and CellEnter starts editing it; the
        ' edit must end before the fill, or ending it later writes the empty edit box over the value.
        MeisaiGridView.CurrentCell = Nothing
        iRow = 0


        ' 一覧作成
        If PhoneCols > 0 Then
            Dim cPhone As New ClassMainJournal
            For r As Integer = 0 To JournalRec_Cnt - 1

                ' Row height is scaled like the widths: 21 at 150% gives 31.5, stored in the
                ' Integer height as 32.
                MeisaiGridView.Rows(iRow).Height = MeisaiGrid_RowHeight * (Val(R_Scale) / 100)

                For p As Integer = 0 To PhoneName_Cnt - 1
                    If PhoneNameInfo(p).Use = 1 Then
                        ' Values come from the field named in the setting via GetFieldData;
                        ' settings with Pos 999 have no column and are skipped.
                        MeisaiGridView.Item(PhoneNameInfo(p).Pos - 1, iRow).Value = cPhone.GetFieldData(PhoneNameInfo(p).FieldName, JournalRec(r))
                    End If
                Next

                ' Stores r, the record's position in JournalRec, so later lookups survive sorting
                ' and filtering.
                MeisaiGridView.Item(PhoneCols + COL_RecIdx, iRow).Value = r

                iRow = iRow + 1
            Next

        End If

        If mode = "Init" Then
            If PhoneCols = 0 Then MeisaiGridView.RowHeadersVisible = False
        End If

        MeisaiGridView.CurrentCell = Nothing
        MeisaiGridView.Show()

        ' Any open filter panel is closed, and the active filters are applied to the new rows.
        PnlFilter.Hide()
        Call PhoneRec_Filter()

    End Sub

    ''' <summary>
    ''' Enter runs a search in the chosen column and, while the replace panel is open, moves on to
    ''' the replacement text; an empty search text looks for empty cells.
    ''' </summary>
    Private Sub Text_Before_KeyDown(sender As Object, e As KeyEventArgs) Handles TxtBefore.KeyDown
        Select Case e.KeyCode
            Case Keys.Enter
                Call TargetCell_SetColor("Search")
                If PnlReplace.Visible = True Then
                    TxtAfter.Focus()
                End If
        End Select
    End Sub

    Private Sub Text_Before_LostFocus(sender As Object, e As EventArgs) Handles TxtBefore.LostFocus
        ' Leaving the box searches only when it holds more than spaces, so leaving an empty box
        ' does not highlight empty cells.
        If Trim(TxtBefore.Text) <> "" Then Call TargetCell_SetColor("Search")
    End Sub

    Private Sub Text_After_KeyDown(sender As Object, e As KeyEventArgs) Handles TxtAfter.KeyDown
        Select Case e.KeyCode
            Case Keys.Enter
                ' Enter in the replacement box runs the same replace as the button.
                Call BtnReplace.PerformClick()
        End Select
    End Sub

    ' 電話帳項目マスタの情報を取得
    Private Function GetNameIndex(ByVal colIdx As Integer) As Integer
        ' Maps a grid column index to its PhoneNameInfo entry by Pos = column + 1 (column 2
        ' matches Pos 3), returning the first match, or -1 for a column with no setting such as
        ' the hidden index column.
        Dim idx As Integer = -1

        For i As Integer = 0 To PhoneName_Cnt - 1
            If PhoneNameInfo(i).Pos = colIdx + 1 Then
                idx = i
                Exit For
            End If
        Next

        Return idx

    End Function

    ''' <summary>
    ''' Entering an editable cell sets the IME to suit the field and opens the editor at once with
    ''' its text selected, so typing replaces the value; read-only and unmapped columns are left
    ''' alone.
    ''' </summary>
    Private Sub MeisaiGridView1_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles MeisaiGridView.CellEnter
        Dim iIdx As Integer = GetNameIndex(e.ColumnIndex)
        If iIdx < 0 Then Exit Sub

        If PhoneNameInfo(iIdx).EditMode = 1 Then

            If PhoneNameInfo(iIdx).InputMode = 0 Then
                MeisaiGridView.ImeMode = ImeMode.On
            Else
                MeisaiGridView.ImeMode = ImeMode.Off
            End If
            MeisaiGridView.CurrentCell = MeisaiGridView.Rows(e.RowIndex).Cells(e.ColumnIndex)
            MeisaiGridView.BeginEdit(True)

        End If

    End Sub

    Private Sub MeisaiGridView_ColumnHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles MeisaiGridView.ColumnHeaderMouseClick
        ' レコード選択のカーソルを件数表示に切り替える
        MeisaiGridView.CurrentCell = Nothing
    End Sub

    ''' <summary>
    ''' Draws the 1-based display position in the row header, right-aligned with a 4-pixel margin,
    ''' in the row's font and colour or the grid's when the row has none; numbers follow screen
    ''' order, so they stay 1, 2, 3 after a sort.
    ''' </summary>
    Private Sub MeisaiGridView_RowPostPaint(sender As Object, e As DataGridViewRowPostPaintEventArgs) Handles MeisaiGridView.RowPostPaint

        Dim flags As TextFormatFlags = TextFormatFlags.Right Or TextFormatFlags.VerticalCenter
        Dim rc As New Rectangle(e.RowBounds.Location.X,
                                e.RowBounds.Location.Y,
                                MeisaiGridView.RowHeadersWidth - 4,
                                e.RowBounds.Height)
        System.Windows.Forms.TextRenderer.DrawText(e.Graphics,
                                                   (e.RowIndex + 1).ToString(),
                                                   If(e.InheritedRowStyle.Font, CType(sender, DataGridView).Font),
                                                   rc,
                                                   If(e.InheritedRowStyle.ForeColor.IsEmpty, CType(sender, DataGridView).ForeColor, e.InheritedRowStyle.ForeColor),
                                                   flags)
    End Sub

    ''' <summary>
    ''' Saves the whole row when it is left with changes. New rows, unchanged rows and moves to the
    ''' close button are skipped; a failed save, such as a non-numeric serialno, cancels the move so
    ''' the row stays current.
    ''' </summary>
    Private Sub MeisaiGridView_RowValidating(sender As Object, e As DataGridViewCellCancelEventArgs) Handles MeisaiGridView.RowValidating

        Dim dgv As DataGridView = CType(sender, DataGridView)

        If e.RowIndex = dgv.NewRowIndex Then Exit Sub

        If dgv.IsCurrentRowDirty = False Then Exit Sub
        If Me.ActiveControl.Name = BtnClose.Name Then Exit Sub
        If Save_ChangeRec(e.RowIndex, -1) = False Then
            e.Cancel = True
        End If
    End Sub


    ' Mono raises no RowValidating and keeps no dirty state, so there a cell is saved when its edit ends changed.
    Private EditStartValue As String = ""
    Private Sub MeisaiGridView_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles MeisaiGridView.CellBeginEdit
        ' Kept as text so CellEndEdit can tell whether the edit changed the value.
        EditStartValue = CStr(MeisaiGridView(e.ColumnIndex, e.RowIndex).Value)
    End Sub

    Private Sub MeisaiGridView_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles MeisaiGridView.CellEndEdit
        ' Only the edited column is saved; an edit that ends on the starting text writes nothing.
        If CStr(MeisaiGridView(e.ColumnIndex, e.RowIndex).Value) <> EditStartValue Then Save_ChangeRec(e.RowIndex, e.ColumnIndex)
    End Sub

    Private Sub MeisaiGridView_SortCompare(sender As Object, e As DataGridViewSortCompareEventArgs) Handles MeisaiGridView.SortCompare
        ' Right-aligned columns compare as numbers, so 9 sorts before 10, and empty or non-numeric
        ' text counts as 0. Other columns keep the default text comparison.
        If MeisaiGridView.Columns(e.Column.Index).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight Then
            ' Val reads only a leading number, so "12-3" compares as 12.
            e.SortResult = Val(Convert.ToString(e.CellValue1)).CompareTo(Val(Convert.ToString(e.CellValue2)))
            e.Handled = True
        End If

    End Sub

    Private Sub MeisaiGridView_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles MeisaiGridView.CellMouseDown
        ' A click ends the multi-selection that 全選択 turned on and points CmbField at the clicked
        ' column, so search and replace act on it.
        If MeisaiGridView.MultiSelect Then MeisaiGridView.MultiSelect = False

        Call SetFieldNameList(e.ColumnIndex)

    End Sub

    Private Sub MeisaiGridView_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles MeisaiGridView.CellMouseClick

        ' Right-click on a row header opens the row menu with 削除 and keeps the row index in
        ' MenuPhone.Tag; on the top-left corner it opens 全選択; on a column header it opens the
        ' filter panel just below that header. A left click only syncs CmbField.
        If e.Button = MouseButtons.Right Then

            If e.RowIndex >= 0 Then
                If e.ColumnIndex = -1 Then
                    Try
                        MeisaiGridView.CurrentCell = MeisaiGridView.Item(0, e.RowIndex)
                    Catch ex As Exception
                        'ソート後はRowIndexエラーとなる
                    End Try
                    MenuPhone.Tag = CStr(e.RowIndex)
                    MenuPhone.Items.Clear()
                    MenuPhone.Items.Add("削除")
                    MenuPhone.Show(Cursor.Position)

                    Exit Sub
                End If
            Else
                If e.ColumnIndex = -1 Then
                    MenuPhone.Items.Clear()
                    MenuPhone.Items.Add("全選択")
                    MenuPhone.Show(Cursor.Position)

                Else

                    ' 選択列の絞込条件が表示されるポジションを取得
                    Dim rect As Rectangle = MeisaiGridView.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, False)
                    ' rect is the header cell's place inside the grid; Filter_Create adds the
                    ' grid's own offset.
                    Filter_Create(e.ColumnIndex, rect.Location.X, rect.Location.Y + rect.Size.Height)
                End If
                Exit Sub
            End If
        Else
            Call SetFieldNameList(e.ColumnIndex)
        End If

    End Sub

    ' Mono raises CellMouseClick for data cells only; clicks on the headers and the corner are passed on here.
    Private Sub MeisaiGridView_MouseClick(sender As Object, e As MouseEventArgs) Handles MeisaiGridView.MouseClick
        ' The hit test gives -1 for the index a header part has no row or column for; the corner
        ' gives -1, -1, which CellMouseClick reads as the 全選択 case.
        Dim ht As DataGridView.HitTestInfo = MeisaiGridView.HitTest(e.X, e.Y)
        Select Case ht.Type
            Case DataGridViewHitTestType.ColumnHeader, DataGridViewHitTestType.RowHeader, DataGridViewHitTestType.TopLeftHeader
                MeisaiGridView_CellMouseClick(sender, New DataGridViewCellMouseEventArgs(ht.ColumnIndex, ht.RowIndex, e.X, e.Y, e))
        End Select
    End Sub

    ''' <summary>
    ''' Handles both menus. 全選択 selects every cell, and copies include header text. 削除 soft-deletes
    ''' history rows by setting delflg to '9' on rows still at '0', stamped with time, user and
    ''' host, then rereads the list; a 修正 entry is matched by recordkey and adddate so its paired
    ''' record goes too, any other entry by its journal key.
    ''' </summary>
    Private Sub MenuPhone_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles MenuPhone.ItemClicked

        Dim iRow As Integer = -1
        Dim recIdx As Integer

        If MenuPhone.Tag IsNot Nothing Then
            ' Tag holds the grid row index stored by the row-header right-click.
            iRow = Val(MenuPhone.Tag)
        End If

        MenuPhone.Hide()

        Select Case e.ClickedItem.Text
            Case "全選択"
                MeisaiGridView.MultiSelect = True
                MeisaiGridView.Focus()
                MeisaiGridView.SelectAll()
            Case "削除"
                ' The hidden column turns the grid row into the JournalRec index, which differs
                ' from the row number after sorting.
                recIdx = Val(MeisaiGridView.Rows(iRow).Cells(PhoneCols).Value)
                Dim strMsg As String = "No " & 1 + iRow & "（" & JournalRec(recIdx).M20_JnlRecordKey & " " & JournalRec(recIdx).M20_PhoneBook & "）の履歴レコードを削除します。" & vbCrLf & vbCrLf & "※電話帳本体のレコードには一切影響しません。"
                If JournalRec(recIdx).M20_DataKbn.StartsWith("修正") Then
                    strMsg = strMsg & vbCrLf & "※ペアの修正履歴の場合は、2レコードまとめて削除します。"
                End If
                If MessageBox.Show(strMsg, "削除確認", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) <> DialogResult.Cancel Then
                    Dim cDB As New ClassDB

                    cDB.DB_Connect(cnn, HiKg, HiKan)

                    lstrSQL = "UPDATE M20_MainJournal SET delflg = '9'"
                    lstrSQL += ",updatedate     = '" & Format(Now(), "yyyy/MM/dd HH:mm:ss") & "'"
                    lstrSQL += ",updateid       = '" & SqlText(R_UserCode) & "'"
                    lstrSQL += ",updateterminal = '" & SqlText(Dns.GetHostName()) & "'"
                    lstrSQL += " WHERE delflg   = '0'"
                    If JournalRec(recIdx).M20_DataKbn.StartsWith("修正") Then
                        lstrSQL += " AND   recordkey = '" & SqlText(JournalRec(recIdx).M20_RecordKey) & "'"
                        lstrSQL += " AND   adddate = '" & SqlText(JournalRec(recIdx).M20_AddDate) & "'"
                    Else
                        lstrSQL += " AND   jnlrecordkey = '" & SqlText(JournalRec(recIdx).M20_JnlRecordKey) & "'"
                    End If

                    ' Both forms of the WHERE clause can match more than one row.
                    cnn.Execute(lstrSQL, , CommandTypeEnum.adCmdUnknown)

                    cDB.DB_Disconnect(cnn)

                    Call Phone_Redisp()

                End If

        End Select

    End Sub

    ' 対象レコード（JNLレコードキー完全一致）の再検索と選択
    Private Sub PhoneRec_Hilight(ByVal targetCode As String)
        ' Selects the first grid row whose record has the given journal key and scrolls to it only
        ' if it is visible but off screen; exceptions, such as an index out of range, are
        ' swallowed.
        Dim recIdx As Integer

        Try
            For i As Integer = 0 To MeisaiGridView.RowCount - 1
                recIdx = Val(MeisaiGridView.Item(PhoneCols + COL_RecIdx, i).Value)
                If JournalRec(recIdx).M20_JnlRecordKey = targetCode Then
                    MeisaiGridView.Rows(i).Selected = True
                    If MeisaiGridView.Rows(i).Visible = True Then
                        If MeisaiGridView.Rows(i).Displayed = False Then
                            MeisaiGridView.FirstDisplayedScrollingRowIndex = i
                        End If
                    End If
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try

    End Sub


    ' レコード情報の更新
    Private Function Save_ChangeRec(ByVal rowIdx As Integer, Optional ByVal colIdx As Integer = -1) As Boolean

        ' Writes the edited values of grid row rowIdx to M20_MainJournal. colIdx -1 sends every
        ' editable cell of the row, another value only that cell; a non-numeric serialno stops
        ' with a message and False before any database work. On success the status line names the
        ' row and the record is reread into JournalRec.
        If rowIdx < 0 Then Return False

        Dim iMainjournalNo As Integer

        Cursor.Current = Cursors.WaitCursor

        Dim setdata As String = ""

        Dim chgVal As String
        Dim y As Integer
        Dim csName As String
        Dim iNameIdx As Integer

        ' The hidden index column gives the JournalRec entry whose journal key identifies the row
        ' in the table.
        iMainjournalNo = Val(MeisaiGridView.Rows(rowIdx).Cells(PhoneCols).Value)

        Data_JournalRec = JournalRec(iMainjournalNo)

        ' コマンド実行オプションセット
        If colIdx = -1 Then '行がフォーカスされ行を変更した時

            For Each d As DataGridViewCell In MeisaiGridView.Rows(rowIdx).Cells
                If d.ReadOnly = False Then

                    ' Empty cells are written as empty strings, not NULL.
                    chgVal = If((d.Value Is Nothing), "", d.Value.ToString())

                    iNameIdx = GetNameIndex(d.ColumnIndex)

                    If iNameIdx >= 0 Then

                        csName = PhoneNameInfo(iNameIdx).FieldName.ToLower()
                        ' Field names are compared in lower case, so SerialNo and SERIALNO are
                        ' checked as well.
                        If csName = "serialno" Then
                            If Not IsNumeric(chgVal) Then
                                MessageBox.Show("「" & PhoneNameInfo(iNameIdx).Title & "」は数値で入力してください。", "入力データチェック", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                Return False
                            End If
                        End If

                        If setdata <> "" Then setdata += ","
                        ' Builds for example NAME = 'a',[MEMO] = 'b' from the row's editable
                        ' columns, in column order.
                        setdata += GetCorrectFieldName(PhoneNameInfo(iNameIdx).FieldName) & " = '" & SqlText(chgVal) & "'"
                    End If
                End If
            Next

        Else
            With MeisaiGridView.Rows(rowIdx).Cells(colIdx)

                chgVal = If((.Value Is Nothing), "", .Value.ToString())

                iNameIdx = GetNameIndex(.ColumnIndex)

                If iNameIdx >= 0 Then

                    csName = PhoneNameInfo(iNameIdx).FieldName.ToLower()
                    If csName = "serialno" Then
                        If Not IsNumeric(chgVal) Then
                            MessageBox.Show("「" & PhoneNameInfo(iNameIdx).Title & "」は数値で入力してください。", "入力データチェック", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Return False
                        End If
                    End If

                    setdata = GetCorrectFieldName(PhoneNameInfo(iNameIdx).FieldName) & " = '" & SqlText(chgVal) & "'"

                End If

            End With
        End If


        Dim cDB As New ClassDB

        cDB.DB_Connect(cnn, HiKg, HiKan)

        ' 更新
        lstrSQL = "UPDATE M20_MainJournal SET " & setdata
        lstrSQL += ",updatedate     = '" & Format(Now(), "yyyy/MM/dd HH:mm:ss") & "'"
        lstrSQL += ",updateid       = '" & SqlText(R_UserCode) & "'"
        lstrSQL += ",updateterminal = '" & SqlText(Dns.GetHostName()) & "'"
        ' Only records not soft-deleted are updated; the journal key picks the history entry.
        lstrSQL += " WHERE delflg   = '0'"
        lstrSQL += " AND   jnlrecordkey = '" & SqlText(Data_JournalRec.M20_JnlRecordKey) & "'"

        Call cnn.Execute(lstrSQL, , CommandTypeEnum.adCmdUnknown)

        'コネクションのクローズ
        cDB.DB_Disconnect(cnn)

        StatusMessage.Text = "No " & 1 + rowIdx & "（" & JournalRec(iMainjournalNo).M20_JnlRecordKey & " " & JournalRec(iMainjournalNo).M20_PhoneBook & "）のレコードを更新しました。"

        ' Rereads the record so JournalRec matches the table; the grid cells already show the new
        ' values.
        Call Reload_ChangeRec(iMainjournalNo)

        Cursor.Current = Cursors.Default

        Return True

    End Function

    ' 更新後のレコードの再読込
    Private Sub Reload_ChangeRec(ByVal recIdx As Integer)
        ' Replaces JournalRec(recIdx) with a fresh read by its journal key and leaves it unchanged
        ' when the read fails; the grid is not touched.
        If recIdx < 0 Then Exit Sub

        Dim cPhone As New ClassMainJournal
        Dim InMode As Integer

        InMode = 2
        cPhone.KeyD_Phone.M20_JnlRecordKey = JournalRec(recIdx).M20_JnlRecordKey  ' キーセット
        If cPhone.PhoneGetRows(InMode) = "OK" Then

            JournalRec(recIdx) = cPhone.Get_Back_Phone(0)

        End If

    End Sub

    ''' <summary>
    ''' Upper-cases and trims the field name; CHECK and MEMO are wrapped in square brackets so the
    ''' SQL reads them as column names, e.g. " memo" becomes [MEMO].
    ''' </summary>
    Private Function GetCorrectFieldName(ByVal fieldName As String) As String
        Dim fld As String = fieldName.ToUpper.Trim
        If fld = "CHECK" Or fld = "MEMO" Then
            fld = "[" & fld & "]"
        End If
        Return fld
    End Function

    ' SQL文字列リテラル用に単一引用符をエスケープ
    Private Function SqlText(ByVal value As String) As String
        ' Doubles every single quote so the value stays inside its literal, e.g. O'Hara becomes
        ' O''Hara; Nothing becomes an empty string.
        If value Is Nothing Then Return ""
        Return value.Replace("'", "''")
    End Function

    Private Sub Cmb_DispScaling_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cmb_DispScaling.SelectedIndexChanged
        ' Ignored until the form is shown, since InitForm sets the text itself; afterwards a new
        ' scale rebuilds the grid with Init, which also resets all filters.
        If Flg_Shown = True Then
            R_Scale = Me.Cmb_DispScaling.Text
            Call MeisaiGrid_Disp("Init")
        End If
    End Sub

    ''' <summary>
    ''' "Search" first clears old highlights, then colours every visible cell of the CmbField column
    ''' that contains the text, or is empty when the text is empty, scrolls to the first hit and
    ''' returns the hit count; "Clear" restores row colours and returns 0. Hidden rows are neither
    ''' counted nor coloured.
    ''' </summary>
    Private Function TargetCell_SetColor(Optional ByVal mode As String = "Search") As Integer

        Dim HitIdx As Integer = 0
        Dim FirstHitIdx As Integer = -1

        Select Case mode

            Case "Search"

                Call TargetCell_SetColor("Clear")

                ' CmbField's index is used directly as the grid column index.
                Dim k As Integer = CmbField.SelectedIndex
                Dim itemname As String = CmbField.Text
                Dim searchword As String = TxtBefore.Text
                Dim hit As Boolean
                Dim cCell As DataGridViewCell
                Dim strData As String

                If k < 0 Then Return 0

                For i As Integer = 0 To MeisaiGridView.RowCount - 1
                    hit = False
                    If MeisaiGridView.Rows(i).Visible = True Then
                        cCell = MeisaiGridView.Rows(i).Cells(k)
                        strData = If((cCell.Value Is Nothing), "", cCell.Value.ToString())
                        If searchword = "" Then
                            ' 空列検索
                            If strData = "" Then hit = True
                        Else
                            ' Contains compares ordinally and case-sensitively, so every character
                            ' must match exactly.
                            If strData.Contains(searchword) Then hit = True
                        End If
                        If hit Then

                            HitIdx += 1

                            If HitIdx = 1 Then FirstHitIdx = i
                            cCell.Style.BackColor = Color_Search

                        End If
                    End If
                Next

                If FirstHitIdx >= 0 Then
                    If MeisaiGridView.Rows(FirstHitIdx).Visible = True Then
                        MeisaiGridView.FirstDisplayedScrollingRowIndex = FirstHitIdx
                    End If
                End If

                If HitIdx = 0 Then
                    StatusMessage.Text = "【" & itemname & "】に「" & searchword & "」は見つかりません。"
                Else
                    StatusMessage.Text = "【" & itemname & "】検索結果「" & searchword & "」：" & HitIdx & "件"
                End If

            Case "Clear"
                Dim cCell As DataGridViewCell
                For i As Integer = 0 To MeisaiGridView.RowCount - 1
                    For Each cCell In MeisaiGridView.Rows(i).Cells
                        ' Only highlighted cells are touched; even rows get the default back
                        ' colour and odd rows the alternating one, matching the grid's own
                        ' striping.
                        If cCell.Style.BackColor = Color_Search Then
                            If cCell.RowIndex Mod 2 = 0 Then
                                cCell.Style.BackColor = MeisaiGridView.RowsDefaultCellStyle.BackColor
                            Else
                                cCell.Style.BackColor = MeisaiGridView.AlternatingRowsDefaultCellStyle.BackColor
                            End If
                        End If
                    Next
                Next
        End Select

        Return HitIdx

    End Function

    ''' <summary>
    ''' Replaces text in the CmbField column on each visible row and saves each changed record. It
    ''' stops early for no field, a read-only column, identical texts, no hits or a cancel,
    ''' returning 0; otherwise it returns the number of rows written.
    ''' </summary>
    Private Function TargetCell_Replace() As Integer
        Dim k As Integer = CmbField.SelectedIndex
        If k < 0 Then Return 0

        Dim itemName As String = CmbField.Text

        If MeisaiGridView.Columns(k).ReadOnly Then
            MessageBox.Show("【" & itemName & "】は変更できません。", "置換", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return 0
        End If

        Dim beforeStr As String = TxtBefore.Text
        Dim afterstr As String = TxtAfter.Text

        ' Equal texts would rewrite every hit with the same value.
        If beforeStr = afterstr Then
            MessageBox.Show("検索文字と置換先が同じです。", "置換", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return 0
        End If

        ' The search also highlights the hits, so they show behind the confirmation.
        Dim hitCnt As Integer = TargetCell_SetColor("Search")
        If hitCnt = 0 Then
            MessageBox.Show("【" & itemName & "】に「" & beforeStr & "」は見つかりません。", "置換", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return 0
        End If

        Dim strMsg As String = "【" & itemName & "】列の置換を行います。"
        strMsg += vbCrLf & "置換内容：「" & beforeStr & "」→「" & afterstr & "」"
        strMsg += vbCrLf & "置換件数：" & hitCnt & "件"
        strMsg += vbCrLf & "※部分一致の場合、一致した部分のみ置き換えます。"

        If MessageBox.Show(strMsg, "置換", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) = Windows.Forms.DialogResult.Cancel Then
            Return 0
        End If

        Dim updCnt As Integer = 0
        ' The count is rebuilt during the loop; updCnt is what is returned.
        hitCnt = 0

        Dim hit As Boolean
        Dim cCell As DataGridViewCell
        Dim strData As String
        Dim recIdx As Integer
        Dim nameIdx As Integer
        Dim setStr As String
        Dim cDB As New ClassDB
        Dim sqlMsg As String = ""

        Cursor.Current = Cursors.WaitCursor
        Try
            ' Rows hidden by a filter are skipped, as they were in the count confirmed above.
            For i As Integer = 0 To MeisaiGridView.RowCount - 1
                If MeisaiGridView.Rows(i).Visible = False Then Continue For
                sqlMsg = 1 + i & "行目"
                hit = False
                cCell = MeisaiGridView.Rows(i).Cells(k)
                strData = If((cCell.Value Is Nothing), "", cCell.Value.ToString())
                If beforeStr = "" Then
                    ' 空列検索
                    If strData = "" Then hit = True
                Else
                    If strData.Contains(beforeStr) Then hit = True
                End If
                If hit Then

                    hitCnt += 1

                    recIdx = Val(MeisaiGridView.Rows(i).Cells(PhoneCols).Value)
                    Data_JournalRec = JournalRec(recIdx)
                    sqlMsg += ", ジャーナルレコードキー " & Data_JournalRec.M20_JnlRecordKey & " (" & Data_JournalRec.M20_PhoneBook & ")"
                    ' An empty hit, from an empty search text, becomes the replacement; otherwise
                    ' every occurrence is replaced, e.g. 東京 → 東京都 turns 東京支店 into 東京都支店 and 東京東京
                    ' into 東京都東京都.
                    If strData = "" Then
                        strData = afterstr
                    Else
                        strData = strData.Replace(beforeStr, afterstr)
                    End If

                    ' GetNameIndex maps column k to its setting to get the table field name.
                    nameIdx = GetNameIndex(k)

                    setStr = GetCorrectFieldName(PhoneNameInfo(nameIdx).FieldName) & " = '" & SqlText(strData) & "'"

                    ' A connection is opened and closed for each row, so rows already written stay
                    ' written if a later one fails.
                    cDB.DB_Connect(cnn, HiKg, HiKan)

                    ' 置換
                    lstrSQL = "UPDATE M20_MainJournal SET " & setStr
                    lstrSQL += ",updatedate     = '" & Format(Now(), "yyyy/MM/dd HH:mm:ss") & "'"
                    lstrSQL += ",updateid       = '" & SqlText(R_UserCode) & "'"
                    lstrSQL += ",updateterminal = '" & SqlText(Dns.GetHostName()) & "'"
                    lstrSQL += " WHERE delflg   = '0'"
                    lstrSQL += " AND   jnlrecordkey = '" & SqlText(Data_JournalRec.M20_JnlRecordKey) & "'"

                    Call cnn.Execute(lstrSQL, , CommandTypeEnum.adCmdUnknown)

                    'コネクションのクローズ
                    cDB.DB_Disconnect(cnn)

                    ' The cell is set to the new text, and the record itself is reread into
                    ' JournalRec.
                    MeisaiGridView.Rows(i).Cells(k).Value = strData
                    Call Reload_ChangeRec(recIdx)

                    updCnt += 1

                End If
            Next
        Catch ex As Exception
            ' sqlMsg names the failing row, e.g. 3行目 with its journal key; the number of rows
            ' written before it is returned.
            MessageBox.Show(sqlMsg & "の更新中にエラーがありました。" & vbCrLf & ex.Message, "置換", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return updCnt
        Finally
            Cursor.Current = Cursors.Default
        End Try

        StatusMessage.Text = updCnt & "件のレコードを更新しました。"

        Return updCnt

    End Function

    ''' <summary>
    ''' Loads DevIcon or DevIcon2 configuration rows into Icon_config or Icon_config2, taking
    ''' GetConfig_Cnt as the array's upper bound; a result of NG leaves the arrays as they were.
    ''' </summary>
    Private Sub Select_Config(ByVal configName As String, Optional ByVal w_diviceChange As String = "")

        Dim Icon_config_Cnt As Integer
        Dim cCON As New ClassConfig
        cCON.KeyD_Config.M90_configname = configName

        If cCON.ConfigSelect(15, cCON.KeyD_Config, w_diviceChange) = "NG" Then

        Else

            Select Case configName
                Case "DevIcon"
                    Icon_config_UBound = cCON.GetConfig_Cnt ' レコード全件取得
                    ReDim Preserve Icon_config(Icon_config_UBound)
                    For i As Integer = 0 To Icon_config_UBound
                        Icon_config(i) = cCON.Get_Back_Config(i)
                    Next

                Case "DevIcon2"
                    Icon_config2_UBound = cCON.GetConfig_Cnt
                    ReDim Preserve Icon_config2(Icon_config2_UBound)
                    For i As Integer = 0 To Icon_config2_UBound
                        Icon_config2(i) = cCON.Get_Back_Config(i)
                    Next

            End Select

        End If

    End Sub


    ''' <summary>
    ''' Reads the PhoneName settings into PhoneName and PhoneNameInfo, one entry per configuration
    ''' row, then sets PhoneCols and warns when no positioned column is editable. A result of NG
    ''' leaves PhoneName_Cnt at 0 and the arrays unchanged.
    ''' </summary>
    Private Sub Select_Config_PhoneName()

        Dim cCON As New ClassConfig

        PhoneName_Cnt = 0
        cCON.KeyD_Config.M90_configname = "PhoneName"

        If cCON.ConfigSelect(14, cCON.KeyD_Config, "") = "NG" Then
        Else

            PhoneName_Cnt = cCON.GetRecordCount
            ' Both arrays get one more slot than the count; only 0 to PhoneName_Cnt - 1 are
            ' filled.
            ReDim PhoneName(PhoneName_Cnt)
            ReDim PhoneNameInfo(PhoneName_Cnt)
            For i As Integer = 0 To PhoneName_Cnt - 1
                PhoneName(i) = cCON.Get_Back_Config(i)

                With PhoneNameInfo(i)
                    .Number = Convert.ToInt32(PhoneName(i).M90_number)
                    ' Columns of the configuration row map as follows: value is the table field,
                    ' yobi1 the header, yobi2 the width, yobi3 the input mode, yobi4 the alignment
                    ' code, yobi47 the edit mode and yobi46 the grid position.
                    .FieldName = PhoneName(i).M90_value.Trim
                    .Title = PhoneName(i).M90_yobi1.Trim
                    .Width = Val(PhoneName(i).M90_yobi2)
                    .InputMode = Val(PhoneName(i).M90_yobi3)
                    .Alignment = Val(PhoneName(i).M90_yobi4)
                    .EditMode = Val(PhoneName(i).M90_yobi47)
                    .Pos = Val(PhoneName(i).M90_yobi46)

                    ' Pos 999 marks a field that gets no grid column.
                    If .Pos <> 999 Then
                        .Use = 1
                    Else
                        .Use = 0
                    End If

                End With
            Next
        End If
        cCON = Nothing

        PhoneCols = GetUseCols()

        ' Warns when no setting has both a position above 0 and an edit mode above 0; the form
        ' still opens.
        Dim bFind As Boolean = False
        For i As Integer = 0 To PhoneName_Cnt - 1
            If PhoneNameInfo(i).Pos > 0 Then
                If PhoneNameInfo(i).EditMode > 0 Then
                    bFind = True
                    Exit For
                End If
            End If
        Next

        If bFind = False Then
            MessageBox.Show("入力画面の設定情報がありません。マスタを最新化してください。", "設定読込", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If

    End Sub

    ' 使用列数の計算
    Private Function GetUseCols() As Integer
        ' Returns the largest Pos among used settings, so gaps count: Pos 2, 7 and 5 give 7 and a
        ' grid of 8 columns with the index column. The result is capped at 654, and is 0 when
        ' nothing is used, which makes MeisaiGrid_Disp do nothing.
        Dim iColMax As Integer = 0

        For i As Integer = 0 To PhoneName_Cnt - 1
            If PhoneNameInfo(i).Use = 1 Then
                If PhoneNameInfo(i).Pos > iColMax Then
                    iColMax = PhoneNameInfo(i).Pos
                End If
            End If
        Next
        If iColMax > 654 Then iColMax = 654 ' DataGridView.ColumnCount最大値 10000

        Return iColMax

    End Function

    ''' <summary>
    ''' Reads the PhoneHisListEdit display settings, or a cleared record when the read returns NG,
    ''' and fills each empty or invalid value with a default before copying it: row height 21, font
    ''' Meiryo UI at 9.75, minimum form 400 by 800, search colour Orange and two row colours.
    ''' </summary>
    Private Sub Select_Config_PhoneHisListEdit(Optional ByVal w_diviceChange As String = "")

        Dim cCON As New ClassConfig
        cCON.KeyD_Config.M90_configname = "PhoneHisListEdit"

        If cCON.ConfigSelect(15, cCON.KeyD_Config, w_diviceChange) = "NG" Then
            cCON.ConfigClear(PhoneHisListEditConfig)
        Else
            PhoneHisListEditConfig = cCON.Get_Back_Config(0)
        End If

        With PhoneHisListEditConfig

            ' 行間隔
            If Not IsNumeric(.M90_yobi2) OrElse CInt(.M90_yobi2) <= 0 Then
                .M90_yobi2 = "21"
            End If

            MeisaiGrid_RowHeight = .M90_yobi2

            ' フォント名
            If .M90_yobi3.Trim = "" Then .M90_yobi3 = "Meiryo UI"
            MeisaiGrid_FontName = .M90_yobi3.Trim

            ' フォントサイズ
            If Not IsNumeric(.M90_yobi4) OrElse CSng(.M90_yobi4) <= 0 Then
                .M90_yobi4 = "9.75"
            End If
            MeisaiGrid_FontSize = .M90_yobi4

            ' フォームの高さ、幅（最小）
            If Not IsNumeric(.M90_yobi5) OrElse CInt(.M90_yobi5) <= 0 Then
                .M90_yobi5 = "400"
            End If
            Form_MinHeight = .M90_yobi5

            If Not IsNumeric(.M90_yobi6) OrElse CInt(.M90_yobi6) <= 0 Then
                .M90_yobi6 = "800"
            End If
            Form_MinWidth = .M90_yobi6

            'フォームの色
            If .M90_yobi7.Trim = "" Then .M90_yobi7 = "Orange"
            ' FromHtml accepts colour names such as Orange as well as #RRGGBB values.
            Color_Search = ColorTranslator.FromHtml(.M90_yobi7.Trim)

            If .M90_yobi8.Trim = "" Then .M90_yobi8 = "#F0FFFF"
            Color_Back1 = ColorTranslator.FromHtml(.M90_yobi8.Trim)

            If .M90_yobi9.Trim = "" Then .M90_yobi9 = "#C0FFFF"
            Color_Back2 = ColorTranslator.FromHtml(.M90_yobi9.Trim)

        End With

        cCON = Nothing

    End Sub

    ''' <summary>
    ''' Reads key|value pairs and returns the value after the first key that matches
    ''' case-insensitively, or an empty string. Example: "Scale|120|Pos|3" with "pos" gives 3; a
    ''' trailing key without a value is ignored because only Length \ 2 pairs are read.
    ''' </summary>
    Private Function GetTargetSplitData(ByVal targetKey As String, ByVal srcString As String, Optional ByVal delimiter As String = "|") As String
        Dim outData As String = ""
        Dim srcData() As String
        Dim cnt As Integer

        srcData = srcString.Split(delimiter)

        cnt = srcData.Length \ 2
        If cnt > 0 Then
            For i As Integer = 0 To cnt - 1
                If srcData(i * 2).ToLower = targetKey.ToLower Then
                    outData = srcData(i * 2 + 1)
                    Exit For
                End If
            Next
        End If

        GetTargetSplitData = outData

    End Function

    ''' <summary>
    ''' Returns element targetIndex of the split string, e.g. index 0 of "120|x" gives 120; an index
    ''' past the end, or any exception, gives an empty string.
    ''' </summary>
    Private Function GetTargetSplitData(ByVal targetIndex As Integer, ByVal srcString As String, Optional ByVal delimiter As String = "|") As String
        Dim outData As String = ""
        Dim srcData() As String
        Dim cnt As Integer

        Try
            srcData = srcString.Split(delimiter)
            cnt = srcData.Length
            If targetIndex < cnt Then
                outData = srcData(targetIndex)
            End If
        Catch ex As Exception
        End Try

        GetTargetSplitData = outData

    End Function

    Private Sub BtnReplace_Click(sender As Object, e As EventArgs) Handles BtnReplace.Click
        Call TargetCell_Replace()
    End Sub

    Private Sub LblRepShow_Click(sender As Object, e As EventArgs) Handles LblRepShow.Click
        ' Opens the replace panel and puts the cursor in the replacement box.
        PnlReplace.Show()
        TxtAfter.Focus()
    End Sub

    Private Sub LblRepClose_Click(sender As Object, e As EventArgs) Handles LblRepClose.Click
        ' Closing the panel also removes the search highlights and empties the replacement text.
        PnlReplace.Hide()
        Call TargetCell_SetColor("Clear")
        TxtAfter.Text = ""
    End Sub


    ''' <summary>
    ''' Selects the CmbField entry at the grid column index; an index the combo rejects is ignored.
    ''' </summary>
    Private Sub SetFieldNameList(ByVal colIdx As Integer)
        Try
            CmbField.SelectedIndex = colIdx
        Catch ex As Exception
        End Try
    End Sub


    Private Sub BtnSearch_Click(sender As Object, e As EventArgs) Handles BtnSearch.Click
        Call TargetCell_SetColor("Search")
    End Sub

    ''' <summary>
    ''' Used after deletes and date changes: rereads the records for the current start date and
    ''' refreshes the rows, keeping the columns and the active filters.
    ''' </summary>
    Private Sub Phone_Redisp()
        Call Phone_Filter()
    End Sub

    Private Sub Phone_Filter()
        If MeisaiGridView.MultiSelect Then MeisaiGridView.MultiSelect = False
        Cursor.Current = Cursors.WaitCursor
        ' Highlights are cleared before the rows are replaced.
        Call PhoneRec_Read()
        Call TargetCell_SetColor("Clear")
        Call MeisaiGrid_Disp("Filter")
        Try
            ' The first cell is made current and then cleared, leaving no current cell; on an
            ' empty grid the first step fails silently.
            MeisaiGridView.CurrentCell = MeisaiGridView.Item(0, 0)
        Catch ex As Exception
        End Try

        MeisaiGridView.CurrentCell = Nothing

        Cursor.Current = Cursors.Default
    End Sub

    Private Sub BtnClose_Click(sender As Object, e As EventArgs) Handles BtnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' After the form is shown, picking a field sets the IME of both text boxes the way CellEnter
    ''' does for the grid: on for InputMode 0, off otherwise.
    ''' </summary>
    Private Sub CmbField_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CmbField.SelectedIndexChanged
        If Flg_Shown = True Then
            Dim iIdx As Integer
            Try
                iIdx = GetNameIndex(CmbField.SelectedIndex)
                If iIdx < 0 Then Exit Sub

                If PhoneNameInfo(iIdx).InputMode = 0 Then
                    TxtBefore.ImeMode = ImeMode.On
                Else
                    TxtBefore.ImeMode = ImeMode.Off
                End If
                TxtAfter.ImeMode = TxtBefore.ImeMode
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' After a sort, scrolls to the first row whose cell in the CmbField column is still
    ''' highlighted, since the highlight stays with the cell as rows move.
    ''' </summary>
    Private Sub MeisaiGridView_Sorted(sender As Object, e As EventArgs) Handles MeisaiGridView.Sorted

        Dim field As Integer = CmbField.SelectedIndex

        For row As Integer = 0 To MeisaiGridView.RowCount - 1
            If MeisaiGridView.Rows(row).Cells(field).Style.BackColor = Color_Search Then
                MeisaiGridView.FirstDisplayedScrollingRowIndex = row
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' Opens the filter panel for targetcol at the given grid position, pulled left when it would
    ''' pass the grid's right edge and stretched to the grid's bottom; a placeholder node shows
    ''' while Filter_TreeViewItems builds the list. FilterCreate stays True while nodes are added
    ''' and checked, so NodeMouseClick does nothing then. Every node starts checked, whatever the
    ''' column's current filter.
    ''' </summary>
    Private Sub Filter_Create(ByVal targetcol As Integer, ByVal xGridView As Integer, ByVal yGridView As Integer)

        FilterCreate = True
        FilterCol = targetcol
        Cursor.Current = Cursors.WaitCursor

        PnlFilter.Location = New Point(xGridView + MeisaiGridView.Left, yGridView + MeisaiGridView.Top)
        If PnlFilter.Right > MeisaiGridView.Width Then
            PnlFilter.Left = MeisaiGridView.Width - PnlFilter.Width
        End If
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

            For i As Integer = 0 To TreeViewCnt - 1
                .Nodes.Add(TreeViewItems(i))
                .Nodes(i).Checked = True
            Next

            .Visible = True
            .Scrollable = False '"（すべて選択）"ノードが見切れる問題の対応
            .Scrollable = True

        End With
        FilterCreate = False
        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Shows every row again, then lets Filter_DispProc hide the rows the active filters exclude,
    ''' so filters always work on the full list; the grid is hidden meanwhile.
    ''' </summary>
    Private Sub PhoneRec_Filter()

        MeisaiGridView.Hide()

        For i As Integer = 0 To MeisaiGridView.RowCount - 1
            MeisaiGridView.Rows(i).Visible = True
        Next

        Call Filter_DispProc() ' フィルタの適用

        MeisaiGridView.Show()

    End Sub

    ''' <summary>
    ''' Applies every column whose filter is On in turn, so a row stays only if each such column's
    ''' value is among that column's checked entries. Afterwards a narrowed column's header turns
    ''' white on green, and a column with all its first-built entries checked gets the plain style
    ''' back.
    ''' </summary>
    Private Sub Filter_DispProc()

        Dim AppliedCount As Integer
        Dim FilterItemsChkCnt As Integer

        If FilterColumn Is Nothing Then Exit Sub

        ' 適用数チェック
        AppliedCount = 0

        ' With no active filter nothing is hidden and header colours are left as they are.
        For i As Integer = 0 To MeisaiGridView.ColumnCount - 1
            If FilterColumn(i).FilterStatus = "On" Then AppliedCount += 1
        Next
        If AppliedCount = 0 Then Exit Sub ' 不要

        For Col As Integer = 0 To MeisaiGridView.Columns.Count - 1
            If FilterColumn(Col).FilterStatus = "On" Then

                ' Collects the checked entries, skipping entry 0, the select-all line; TV_Space
                ' becomes an empty string so it matches empty cells.
                Dim chekedItem(-1) As String
                Dim itemCnt As Integer = 0
                '絞込数分ループ
                For f = 1 To FilterColumn(Col).FilterItemCount - 1
                    If FilterColumn(Col).FilterCheck(f) Then
                        ReDim Preserve chekedItem(itemCnt)
                        If FilterColumn(Col).FilterItem(f) = TV_Space Then
                            chekedItem(itemCnt) = ""
                        Else
                            chekedItem(itemCnt) = FilterColumn(Col).FilterItem(f)
                        End If
                        itemCnt += 1
                    End If
                Next

                For Row As Integer = 0 To MeisaiGridView.RowCount - 1
                    If MeisaiGridView.Rows(Row).Visible Then
                        If Not chekedItem.Contains(CStr(MeisaiGridView(Col, Row).Value)) Then
                            MeisaiGridView.Rows(Row).Visible = False
                        End If
                    End If
                Next
            End If
        Next

        FilterItemsChkCnt = 0
        For Col As Integer = 0 To MeisaiGridView.Columns.Count - 1
            If FilterColumn(Col).FilterStatus = "On" Then
                FilterItemsChkCnt = 0
                For f = 1 To FilterColumn(Col).FilterItemCount - 1
                    If FilterColumn(Col).FilterCheck(f) Then
                        FilterItemsChkCnt += 1
                    End If
                Next

                ' Example: a first list of select-all plus A, B and C gives FilterInitItemCount 4;
                ' with A, B and C checked the count is 3 = 4 - 1, so the header is plain.
                If FilterItemsChkCnt = FilterColumn(Col).FilterInitItemCount - 1 Then ' "すべて選択"を含んでいる為

                    '【項目名】の表示色
                    MeisaiGridView.Columns(Col).HeaderCell.Style.BackColor = FiltercolIBColor
                    MeisaiGridView.Columns(Col).HeaderCell.Style.ForeColor = FiltercolIBColor

                Else

                    '【項目名】の表示色
                    MeisaiGridView.Columns(Col).HeaderCell.Style.BackColor = FiltercolCBColor
                    MeisaiGridView.Columns(Col).HeaderCell.Style.ForeColor = FiltercolCFColor

                End If
            End If
        Next


    End Sub

    ' 初回の絞込構造体データセット
    Private Sub Filter_Init()
        ' The array has one entry more than there are columns; every column starts Off with empty
        ' lists.
        ReDim FilterColumn(MeisaiGridView.Columns.Count)
        For Col As Integer = 0 To MeisaiGridView.Columns.Count - 1
            FilterColumn(Col).Clear()
        Next

        '初期チェック用
        For i As Integer = 0 To PhoneName_Cnt - 1
            ' ColOccupation ends up as the setting index of the last field named occupation,
            ' compared in lower case.
            If PhoneNameInfo(i).FieldName.ToLower = "occupation" Then
                ColOccupation = i
            End If
        Next

    End Sub

    ' TreeView用のデータリストを作成（バグ（？）対応）
    Private Sub Filter_TreeViewItems(ByVal targetcol As Integer)

        ' Collects distinct values of targetcol from visible rows only, so values other filters
        ' already hide aren't offered. Blank or space-only values fold into one TV_Space entry
        ' placed last; the rest are sorted. Example: A, blank, B, A gives select-all, A, B,
        ' TV_Space and TreeViewCnt 4.
        Dim existsSpace As Boolean = False '「（空白）」追加対象
        Dim existsItem() As String = Nothing '取得結果リスト管理配列
        Dim w_Cnt As Integer = 0 '取得数
        ReDim Preserve existsItem(w_Cnt)

        For row As Integer = 0 To MeisaiGridView.RowCount - 1
            If MeisaiGridView.Item(targetcol, row).Visible = True Then
                For j As Integer = 0 To existsItem.Length - 1
                    If Not existsItem.Contains(Convert.ToString(MeisaiGridView.Item(targetcol, row).Value)) Then
                        If Convert.ToString(MeisaiGridView.Item(targetcol, row).Value).Trim = "" Then
                            existsSpace = True
                        Else
                            ReDim Preserve existsItem(w_Cnt)
                            existsItem(w_Cnt) = Convert.ToString(MeisaiGridView.Item(targetcol, row).Value)
                            w_Cnt += 1
                        End If
                    End If
                Next
            End If
        Next
        Array.Sort(existsItem)

        TreeViewItems = Nothing
        TreeViewCnt = w_Cnt + 1
        ReDim TreeViewItems(TreeViewCnt)
        TreeViewItems(0) = TV_AllSelect
        For i As Integer = 0 To w_Cnt - 1
            TreeViewItems(i + 1) = existsItem(i)
        Next

        If existsSpace Then
            ReDim Preserve TreeViewItems(TreeViewCnt)
            TreeViewItems(TreeViewCnt) = TV_Space
            TreeViewCnt += 1
        End If


        ' 初期リスト見出しの再設定
        ReDim FilterColumn(targetcol).FilterItem(TreeViewCnt)
        ReDim FilterColumn(targetcol).FilterCheck(TreeViewCnt)

        ' The Init lists are set only while the column's filter is Off, so they keep the list from
        ' which the column was first narrowed.
        If FilterColumn(targetcol).FilterStatus = "Off" Then
            ReDim FilterColumn(targetcol).FilterInitItem(TreeViewCnt)
            ReDim FilterColumn(targetcol).FilterInitCheck(TreeViewCnt)

            FilterColumn(targetcol).FilterInitItemCount = TreeViewCnt

        End If

        For j As Integer = 0 To TreeViewCnt - 1 'フィルタのデフォルトデータセット
            FilterColumn(targetcol).FilterItem(j) = TreeViewItems(j)
            FilterColumn(targetcol).FilterCheck(j) = True

            If FilterColumn(targetcol).FilterStatus = "Off" Then
                FilterColumn(targetcol).FilterInitItem(j) = TreeViewItems(j)
                FilterColumn(targetcol).FilterInitCheck(j) = True
            End If
        Next
        FilterColumn(targetcol).FilterItemCount = TreeViewCnt

    End Sub


    '選択個所で データ一覧を作成
    Private Sub BtnFilterDisp_Click(sender As Object, e As EventArgs) Handles BtnFilterDisp.Click
        ' Marks the column's filter On, records which listed entries stay checked by matching node
        ' text, then reapplies all filters.
        PnlFilter.Hide()

        Dim SelectedCount As Integer = 0
        Dim iIdx As Integer = FilterCol

        If FilterColumn(iIdx).FilterStatus = "Off" Then FilterColumn(iIdx).FilterStatus = "On"

        ' All checks are cleared first, so entries without a matching node count as unchecked.
        For j As Integer = 0 To FilterColumn(iIdx).FilterItemCount - 1
            FilterColumn(iIdx).FilterCheck(j) = False
        Next

        For i As Integer = 0 To FilterTreeView.Nodes.Count - 1
            For j As Integer = 0 To FilterColumn(iIdx).FilterItemCount - 1
                If FilterTreeView.Nodes(i).Text = FilterColumn(iIdx).FilterItem(j) Then
                    FilterColumn(iIdx).FilterCheck(j) = FilterTreeView.Nodes(i).Checked
                    If FilterColumn(iIdx).FilterCheck(j) = False Then
                        Exit For
                    End If
                    SelectedCount = SelectedCount + 1
                    Exit For
                End If
            Next
        Next

        Call PhoneRec_Filter()

    End Sub

    Private Sub BtnFilterLift_Click(sender As Object, e As EventArgs) Handles BtnFilterLift.Click
        ' Turns the open column's filter Off, reapplies the others and restores the column's plain
        ' header.
        PnlFilter.Hide()
        FilterColumn(FilterCol).FilterStatus = "Off"
        Call PhoneRec_Filter()

        'データグリッド見出しの初期設定色
        MeisaiGridView.Columns(FilterCol).HeaderCell.Style.BackColor = FiltercolIBColor
        MeisaiGridView.Columns(FilterCol).HeaderCell.Style.ForeColor = FiltercolIBColor

    End Sub

    Private Sub BtnFilterClose_Click(sender As Object, e As EventArgs) Handles BtnFilterClose.Click
        PnlFilter.Hide()
    End Sub

    '「すべて選択」のクリックイベント
    Private Sub FilterTreeView_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles FilterTreeView.NodeMouseClick

        ' Once the list is built, keeps the select-all node in step with the others: clicking it
        ' checks or clears all, clearing any other node clears it, and checking the last unchecked
        ' node sets it again. The OK button is disabled only when select-all is off and no other
        ' node is checked.
        Dim WorkfilterItemSelected As Integer = 0 '選択内容取得用退避数値

        If Not FilterCreate Then

            If e.Node.Index = 0 Then
                For i As Integer = 0 To FilterTreeView.Nodes.Count - 1
                    FilterTreeView.Nodes(i).Checked = e.Node.Checked
                Next
            Else
                If FilterTreeView.Nodes(0).Checked = True Then
                    If e.Node.Checked = False Then
                        FilterTreeView.Nodes(0).Checked = False
                        ' Unchecking one node of a fully checked list leaves Count - 2 checked,
                        ' e.g. 3 when the list is select-all plus 4 values.
                        WorkfilterItemSelected = FilterTreeView.Nodes.Count - 2
                    End If
                Else
                    For i As Integer = 1 To FilterTreeView.Nodes.Count - 1
                        If FilterTreeView.Nodes(i).Checked = True Then
                            WorkfilterItemSelected = WorkfilterItemSelected + 1
                        End If
                    Next
                    ' Count - 1 is the number of value nodes, so all of them checked sets
                    ' select-all again.
                    If e.Node.Checked AndAlso WorkfilterItemSelected = FilterTreeView.Nodes.Count - 1 Then
                        FilterTreeView.Nodes(0).Checked = True
                    End If
                End If
            End If
            '「すべて選択」がFalseの時に項目が１つも選択されていない場合は、決定ボタンを無効化する
            If FilterTreeView.Nodes(0).Checked = True Then
                BtnFilterDisp.Enabled = True
            ElseIf WorkfilterItemSelected = 0 Then
                BtnFilterDisp.Enabled = False
            Else
                BtnFilterDisp.Enabled = True
            End If
        End If

    End Sub

    ' ノードの余だい部分をクリックしてもチェックON-OFFを切り替える
    Private Sub FilterTreeView_MouseDown(sender As Object, e As MouseEventArgs) Handles FilterTreeView.MouseDown
        Dim hitTestInfo As TreeViewHitTestInfo = FilterTreeView.HitTest(e.Location)
        ' Only hits on the label itself toggle here; the checkbox handles its own clicks.
        If hitTestInfo.Location = TreeViewHitTestLocations.Label Then
            hitTestInfo.Node.Checked = Not hitTestInfo.Node.Checked
        End If
    End Sub

    Private Sub DateTimePicker1_ValueChanged(sender As Object, e As EventArgs) Handles DateTimePicker1.ValueChanged
        ' A new start date rereads and redisplays the list, keeping columns and filters.
        Call Phone_Redisp()
    End Sub
End Class
