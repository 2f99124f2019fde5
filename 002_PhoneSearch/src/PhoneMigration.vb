' A Windows Forms window that loads phone-book rows from the M01_Phone table, shows them in a grid
' whose columns come from the PhoneName settings, and merges rows that share the same jcode,
' depart and status into one row. Me_Load reads the settings through GetConfig, builds the grid,
' and calls PhoneRec_Disp, which reads rows into PhoneRec and displays them. A test run or a real
' run copies PhoneRec into the parallel array PhoneRecMerged and folds each later row's numbers
' into the first row of its group. It then shows the result, with changed cells in red and rows to
' be deleted in pink. A real run writes every flagged row back with one UPDATE each, and a
' separate button copies the MDB database file to a backup folder.
Option Explicit On

Imports DevClassLib
Imports ADODB
Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports System.IO
Imports System.Drawing.Drawing2D

Public Class PhoneMigration

    ''' <summary>
    ''' One grid column definition, built from one PhoneName setting record in
    ''' Select_Config_PhoneMigration. Pos is the 1-based grid column, so the column index is Pos -
    ''' 1. Value is the field name handed to ClassPhone.GetFieldData. Width is the width at 100%
    ''' scale.
    ''' </summary>
    Private Structure PhoneName_Type
        Dim No As Integer
        Dim Pos As Integer
        ''' <summary>
        ''' Set to 1 for every Pos other than 999, so 999 is the setting that hides a definition
        ''' from the grid.
        ''' </summary>
        Dim Use As Integer      '0:未使用 1:使用
        Dim Title As String
        Dim Value As String
        Dim Width As Integer
        ''' <summary>
        ''' Only 16, 32 and 64 are acted on in MeisaiGrid_Init. These are the numeric values of
        ''' MiddleLeft, MiddleCenter and MiddleRight in DataGridViewContentAlignment; any other
        ''' number keeps the default alignment.
        ''' </summary>
        Dim Alignment As Integer
        Dim InputFlg As Integer
        Dim ExcelFlg As Integer
    End Structure

    '********************************
    'オンプレ/クラウド対応 2023.06.22
    Private HiKg As String
    Private HiKan As String
    ''' <summary>
    ''' ADODB connection that PhoneRec_Update opens through ClassDB.DB_Connect before a real run and
    ''' closes in its Finally block.
    ''' </summary>
    Private cnn As Connection
    '************************************

    Private Flg_Shown As Boolean = False
    ''' <summary>
    ''' Holds text such as "120%". Every size calculation uses Val(R_scale), which stops at the %
    ''' sign and yields 120, so a width of 100 becomes 100 * 1.2 = 120.
    ''' </summary>
    Private R_scale As String = "100"
    Private IsAdminMode As Boolean = True

    Private SagyouHeight As Integer = Screen.PrimaryScreen.WorkingArea.Height
    Private SagyouWidth As Integer = Screen.PrimaryScreen.WorkingArea.Width
    Private MeisaiGrid_RowHeight As Integer
    Private MeisaiGrid_FontName As String
    Private MeisaiGrid_FontSize As Decimal
    Private Form_MinHeight As Integer
    Private Form_MinWidth As Integer

    ''' <summary>
    ''' "Normal" after MeisaiGrid_Disp and "Merged" after MeisaiGrid_Disp_Merged. PhoneMergeJCode
    ''' checks it so that a run never starts from a grid that already shows merged values.
    ''' </summary>
    Private DispMode As String = ""
    Private PhoneName() As PhoneName_Type
    Private PhoneName_Cnt As Integer
    ''' <summary>
    ''' Number of data columns, equal to the highest Pos in use (capped at 654). The hidden
    ''' record-index column sits right after them.
    ''' </summary>
    Private PhoneCols As Integer
    ''' <summary>
    ''' Rows as read from the database. Index i here matches index i in PhoneRecMerged, and the
    ''' hidden grid column stores that same i for each grid row.
    ''' </summary>
    Private PhoneRec() As ClassPhone.Type_Phone
    ''' <summary>
    ''' Working copy of PhoneRec that the merge changes. PhoneRec stays untouched so
    ''' MeisaiGrid_Disp_Merged can compare each field against its original value.
    ''' </summary>
    Private PhoneRecMerged() As ClassPhone.Type_Phone
    Private PhoneRec_Cnt As Integer
    Private PhoneNameConfig() As ClassConfig.TYPE_Config
    Private PhoneKeySearchConfig() As ClassConfig.TYPE_Config
    Private PhoneMigrationConfig As ClassConfig.TYPE_Config
    Private AdminPassword As String = ""
    Private Authenticated As Boolean = False
    Private Color_Back1 As Color
    Private Color_Back2 As Color
    Private MdbBackupDir As String = ""

    ''' <summary>
    ''' Replaced in Select_Config_PhoneMigration by splitting the configured "|"-separated text.
    ''' </summary>
    Private PhoneTypeList() As String = {""}
    Private OccupationList() As String = {""}
    ''' <summary>
    ''' Offset of the hidden record-index column, counted after the PhoneCols data columns.
    ''' </summary>
    Private Const COL_RecIdx = 0
    Private Const COL_Flg = 1
    ''' <summary>
    ''' Number of columns placed before the data columns; with 0, a Pos of 1 maps to column 0.
    ''' </summary>
    Private Const COL_HeadCnt = 0

    Private R_Proc As String = ""
    Public R_UserCode As String = ""
    Private R_DisplayOptionMode As String = ""
    Private R_DisplayOptionData As String = ""

    ''' <summary>
    ''' SQL text that ClassPhone built for the last read. The Excel export window receives it, so
    ''' the export runs the same query as the grid.
    ''' </summary>
    Private SearchSql As String = ""
    Private SearchTitle As String = "データ移行"

    Public Sub New(proc As String, userCode As String, Optional optMode As String = "", Optional optData As String = "")
        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        R_Proc = proc
        R_UserCode = userCode
        R_DisplayOptionMode = optMode
        R_DisplayOptionData = optData
    End Sub

    ''' <summary>
    ''' Saves the scale and title through Local_Unload, then clears the shared cPhoneMigration
    ''' reference so that a later request creates a new window instead of reusing this closed one.
    ''' </summary>
    Private Sub Me_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Local_Unload()
        cPhoneMigration = Nothing
    End Sub

    Private Sub Me_Load(sender As Object, e As EventArgs) Handles Me.Load

        Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Me.Visible = False
        Dim w_scaleRatio As Integer
        Dim w_Param As String = ""
        Dim w_Sysname As String = ""
        Dim ClsCommon As New ClassCommon
        ' All_load fills w_Param with the text saved by the last All_UNload. Its first "|" field
        ' is the scale that Local_Unload wrote, such as "120%".
        Call ClsCommon.All_load(Me, Nothing, "", w_Param, "", "", 0, 0, 0, 0, 0, 0, w_Sysname)

        Me.Text = "電話帳データ移行"
        Select Case R_Proc
            Case "MergeJCode"
                Me.Text = "電話帳データ移行（処理モード：" & R_Proc & "）"
                LogDisp("【電話情報の移行及びマージ処理】", "Clear")
        End Select

        ' With no caller-supplied user code, the Windows login name is used; it later goes into
        ' the updateid column.
        If R_UserCode = "" Then R_UserCode = Environment.UserName

        'グリッド表示サイズ 50%～200%まで10%刻み
        Cmb_DispScaling.Items.Clear()
        ' Sixteen entries from i*10+50: 0 gives "50%", 15 gives "200%".
        For i As Integer = 0 To 15
            Cmb_DispScaling.Items.Add(Trim(i * 10 + 50) & "%")
        Next
        '画面表示サイズは、ユーザー1行目Keyで指定する
        w_scaleRatio = Val(GetTargetSplitData(0, w_Param, "|"))
        If w_scaleRatio < 50 OrElse w_scaleRatio > 200 Then w_scaleRatio = 100
        R_scale = w_scaleRatio & "%"
        Cmb_DispScaling.Text = R_scale

        ' GetConfig must run first: Button_Load reads PhoneKeySearchConfig, and the grid and
        ' minimum size use values that GetConfig sets.
        Call GetConfig()

        Call Frm_InitialConfig()

        Call Button_Load()

        '画面最小サイズ設定  初期値はどちらも0
        Me.MinimumSize = New System.Drawing.Size(Form_MinWidth, Form_MinHeight)

        ' With no column definitions there is nothing to lay out. The form closes before
        ' PhoneRec_Disp would size the grid from an empty PhoneName array.
        If PhoneName_Cnt = 0 Then
            MessageBox.Show("電話帳一覧のマスタ設定(PhoneName)がありません。マスタ内容を確認してください。", "設定エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()
            Exit Sub
        End If

        '画面データセット
        Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Call PhoneRec_Disp("Init")

        Me.Visible = True
        Windows.Forms.Cursor.Current = Cursors.Default

    End Sub

    Private Sub PhoneMigration_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Set only once the form is on screen. Setting Cmb_DispScaling.Text during Me_Load
        ' therefore does not trigger a rescale of a grid that does not exist yet.
        Flg_Shown = True
    End Sub

    Private Sub Frm_InitialConfig()
        Select Case R_Proc
            Case "MergeJCode"
                ' In MergeJCode mode the Excel export button is hidden.
                BtnExcelOutput.Hide()
        End Select
    End Sub

    Private Sub MeisaiGrid_Init()
        'データGrid初期処理
        '※一度GridのVisibleがTrueになった後で設定した列幅は無効になる。その為設定は表示前に行う。
        GridPhone.Visible = False

        GridPhone.AllowUserToDeleteRows = False
        GridPhone.Columns.Clear()
        GridPhone.Rows.Clear()

        GridPhone.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        GridPhone.RowHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.True
        GridPhone.EnableHeadersVisualStyles = False
        GridPhone.RowsDefaultCellStyle.BackColor = Color_Back1
        GridPhone.AlternatingRowsDefaultCellStyle.BackColor = Color_Back2


        ' One grid column for each position 1..PhoneCols, plus one trailing column for the record
        ' index. Positions that no definition uses stay as blank, untitled columns.
        GridPhone.ColumnCount = COL_HeadCnt + PhoneCols + 1
        For i As Integer = 0 To PhoneName_Cnt - 1
            If PhoneName(i).Use = 1 Then
                ' Scaled width; for example, Width 120 at "150%" gives 180.
                GridPhone.Columns(COL_HeadCnt + PhoneName(i).Pos - 1).Width = PhoneName(i).Width * (Val(R_scale) / 100)
                GridPhone.Columns(COL_HeadCnt + PhoneName(i).Pos - 1).HeaderText = PhoneName(i).Title
                ' Alignment values are matched against the alignment enum's numbers, as noted on
                ' the structure.
                Select Case PhoneName(i).Alignment
                    Case 16
                        GridPhone.Columns(COL_HeadCnt + PhoneName(i).Pos - 1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                    Case 32
                        GridPhone.Columns(COL_HeadCnt + PhoneName(i).Pos - 1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    Case 64
                        GridPhone.Columns(COL_HeadCnt + PhoneName(i).Pos - 1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                End Select
                GridPhone.Columns(COL_HeadCnt + PhoneName(i).Pos - 1).SortMode = DataGridViewColumnSortMode.NotSortable
            End If
        Next

        GridPhone.Font = New Font(MeisaiGrid_FontName, MeisaiGrid_FontSize * (Val(R_scale) / 100))
        GridPhone.AllowUserToDeleteRows = False
        GridPhone.AllowUserToAddRows = False
        GridPhone.AllowUserToResizeRows = False
        GridPhone.MultiSelect = True
        GridPhone.SelectionMode = DataGridViewSelectionMode.FullRowSelect

        ' The record-index column is hidden and read-only, so users never see or edit the PhoneRec
        ' subscript it holds.
        GridPhone.Columns(COL_HeadCnt + PhoneCols + COL_RecIdx).Visible = False
        GridPhone.Columns(COL_HeadCnt + PhoneCols + COL_RecIdx).ReadOnly = True

        GridPhone.Visible = True

        ' With no data columns, the row-number header is hidden as well.
        If PhoneCols = 0 Then GridPhone.RowHeadersVisible = False
    End Sub

    Private Sub MeisaiGrid_Disp()
        DispMode = "Normal"

        ' Setting RowCount to 0 first removes every existing row, including the red and pink cell
        ' styles left behind by MeisaiGrid_Disp_Merged.
        GridPhone.RowCount = 0

        'データ表示
        GridPhone.RowCount = PhoneRec_Cnt   '早い

        Dim GridCnt As Integer = 0

        ' When PhoneCols is 0 no cells are filled, and the final RowCount = GridCnt leaves the
        ' grid empty.
        If PhoneCols > 0 Then
            Dim classFunc As New ClassPhone
            For i As Integer = 0 To PhoneRec_Cnt - 1
                GridPhone.Rows(GridCnt).Height = MeisaiGrid_RowHeight * (Val(R_scale) / 100)
                For n As Integer = 0 To PhoneName_Cnt - 1
                    If PhoneName(n).Use = 1 Then
                        ' Each cell value comes from the record field named in the column
                        ' definition.
                        GridPhone.Item(COL_HeadCnt + PhoneName(n).Pos - 1, GridCnt).Value = classFunc.GetFieldData(PhoneName(n).Value, PhoneRec(i))
                    End If
                Next

                '各レコードのPhoneRec配列での添え字をRecIdxプロパティに格納しておく
                GridPhone.Item(COL_HeadCnt + PhoneCols + COL_RecIdx, GridCnt).Value = i

                GridCnt = GridCnt + 1
            Next
            classFunc = Nothing
        End If
        ' Trims the row count to the rows actually filled: PhoneRec_Cnt rows when columns exist,
        ' otherwise 0.
        GridPhone.RowCount = GridCnt

        'スクロール位置を先頭にする
        If GridPhone.RowCount > 0 Then
            ' Scrolls to the first visible row, which with no hidden rows is row 0.
            For i As Integer = 0 To GridPhone.RowCount - 1
                If GridPhone.Rows(i).Visible Then
                    GridPhone.FirstDisplayedScrollingRowIndex = i
                    Exit For
                End If
            Next
        End If
        'フォーカスなくなるよう変更
        GridPhone.CurrentCell = Nothing

    End Sub

    Private Sub MeisaiGrid_Disp_Merged()
        DispMode = "Merged"

        GridPhone.RowCount = 0

        '移行データ結果表示
        GridPhone.RowCount = PhoneRec_Cnt   '早い

        Dim GridCnt As Integer = 0
        Dim Value As String
        Dim ValueM As String

        If PhoneCols > 0 Then
            Dim WorkFlg As String
            Dim classFunc As New ClassPhone
            For i As Integer = 0 To PhoneRec_Cnt - 1
                GridPhone.Rows(GridCnt).Height = MeisaiGrid_RowHeight * (Val(R_scale) / 100)
                ' Read from the merged copy. "0" means the row is kept; any other value (the merge
                ' sets "9") means it will be deleted.
                WorkFlg = classFunc.GetFieldData("delflg", PhoneRecMerged(i))
                For n As Integer = 0 To PhoneName_Cnt - 1
                    If PhoneName(n).Use = 1 Then
                        Value = classFunc.GetFieldData(PhoneName(n).Value, PhoneRec(i))
                        ValueM = classFunc.GetFieldData(PhoneName(n).Value, PhoneRecMerged(i))

                        ' The grid shows the merged value, not the original.
                        GridPhone.Item(COL_HeadCnt + PhoneName(n).Pos - 1, GridCnt).Value = ValueM
                        ' On kept rows, only fields that the merge filled in turn red. Every cell
                        ' of a row marked for deletion gets a pink background instead.
                        If WorkFlg = "0" Then
                            If Value <> ValueM Then
                                GridPhone.Item(COL_HeadCnt + PhoneName(n).Pos - 1, GridCnt).Style.ForeColor = Color.Red
                            End If
                        Else
                            '削除対象
                            GridPhone.Item(COL_HeadCnt + PhoneName(n).Pos - 1, GridCnt).Style.BackColor = ColorTranslator.FromHtml("#FF9090")
                        End If
                    End If
                Next

                '各レコードのPhoneRec配列での添え字をRecIdxプロパティに格納しておく
                GridPhone.Item(COL_HeadCnt + PhoneCols + COL_RecIdx, GridCnt).Value = i

                GridCnt = GridCnt + 1
            Next
            classFunc = Nothing
        End If
        GridPhone.RowCount = GridCnt

        'スクロール位置を先頭にする
        If GridPhone.RowCount > 0 Then
            For i As Integer = 0 To GridPhone.RowCount - 1
                If GridPhone.Rows(i).Visible Then
                    GridPhone.FirstDisplayedScrollingRowIndex = i
                    Exit For
                End If
            Next
        End If
        'フォーカスなくなるよう変更
        GridPhone.CurrentCell = Nothing

    End Sub

    Private Sub MeisaiGrid_ScaleChange()
        Try
            ' The grid stays hidden while widths, font and row heights change. Any exception is
            ' swallowed, so a failed rescale leaves the grid as it was.
            GridPhone.Visible = False

            For i As Integer = 0 To PhoneName_Cnt - 1
                If PhoneName(i).Use = 1 Then
                    GridPhone.Columns(COL_HeadCnt + PhoneName(i).Pos - 1).Width = PhoneName(i).Width * (Val(R_scale) / 100)
                End If
            Next

            GridPhone.Font = New Font(MeisaiGrid_FontName, MeisaiGrid_FontSize * (Val(R_scale) / 100))
            If PhoneCols > 0 Then
                For i As Integer = 0 To GridPhone.RowCount - 1
                    GridPhone.Rows(i).Height = MeisaiGrid_RowHeight * (Val(R_scale) / 100)
                Next
            End If

            GridPhone.Visible = True
        Catch ex As Exception
        End Try
    End Sub

    Sub Local_Unload()
        Dim ClsCommon As New ClassCommon
        ' Moves a window that sits slightly past the left screen edge (between -1 and -99) back to
        ' 0 before its position is saved.
        If Left < 0 AndAlso Left > -100 Then Left = 0

        ' Saves the scale first and the title after it, joined by "|", in the layout that Me_Load
        ' reads back with GetTargetSplitData(0, ...).
        Call ClsCommon.All_UNload(Me, R_scale & "|" & Text, "", "", 0, 0, 0, 0, 0, 0, "")
    End Sub

    ''' <summary>
    ''' Treats the text as key|value pairs and returns the value of the first key that matches,
    ''' ignoring case. For example, key "B" in "a|1|b|2" gives "2". An odd trailing field is
    ''' ignored, and a missing key gives "".
    ''' </summary>
    Private Function GetTargetSplitData(targetKey As String, srcString As String, Optional delimiter As String = "|") As String
        Dim rtnValue As String = ""
        Dim column() As String = srcString.Split(delimiter)
        Dim keyCount As Integer = column.Length \ 2
        If keyCount > 0 Then
            For i As Integer = 0 To keyCount - 1
                If column(i * 2).ToLower = targetKey.ToLower Then
                    rtnValue = column(i * 2 + 1)
                    Exit For
                End If
            Next
        End If
        Return rtnValue
    End Function

    ''' <summary>
    ''' Returns the field at a 0-based position, or "" when the position is past the end or the
    ''' split fails. For example, position 0 of "120%|Title" gives "120%".
    ''' </summary>
    Private Function GetTargetSplitData(targetIndex As Integer, srcString As String, Optional delimiter As String = "|") As String
        Dim rtnValue As String = ""
        Try
            Dim column() As String = srcString.Split(delimiter)
            Dim keyCount As Integer = column.Length
            If targetIndex < keyCount Then
                rtnValue = column(targetIndex)
            End If
        Catch ex As Exception
        End Try
        Return rtnValue
    End Function

    ''' <summary>
    ''' 行ヘッダーに番号を表示を表示する
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub MeisaiGridView_RowPostPaint(sender As Object, e As DataGridViewRowPostPaintEventArgs) Handles GridPhone.RowPostPaint
        Dim textFormat As TextFormatFlags = TextFormatFlags.Right Or TextFormatFlags.VerticalCenter
        ' The header area of the row, narrowed by 4 pixels so that right-aligned numbers do not
        ' touch the grid lines.
        Dim rect As New Rectangle(e.RowBounds.Location.X, _
                                  e.RowBounds.Location.Y, _
                                  GridPhone.RowHeadersWidth - 4, _
                                  e.RowBounds.Height)
        ' Draws the 1-based row number. When the row style sets no font or color, the grid's own
        ' font and color are used.
        TextRenderer.DrawText(e.Graphics, (e.RowIndex + 1).ToString(), If(e.InheritedRowStyle.Font, CType(sender, DataGridView).Font), rect, If(e.InheritedRowStyle.ForeColor.IsEmpty, CType(sender, DataGridView).ForeColor, e.InheritedRowStyle.ForeColor), textFormat)
    End Sub

    Private Sub GetConfig()
        Call Select_Config_PhoneMigration()

        ' Reads values that Select_Config_PhoneMigration has already made numeric or defaulted, so
        ' Val never sees empty text here.
        MeisaiGrid_RowHeight = Val(PhoneMigrationConfig.M90_yobi2)
        MeisaiGrid_FontName = PhoneMigrationConfig.M90_yobi3
        MeisaiGrid_FontSize = Val(PhoneMigrationConfig.M90_yobi4)
        Form_MinHeight = Val(PhoneMigrationConfig.M90_yobi5)
        Form_MinWidth = Val(PhoneMigrationConfig.M90_yobi6)

        Call Select_Config_Phone()

    End Sub

#Region "PhoneMigration"
    Private Sub Select_Config_PhoneMigration(Optional w_diviceChange As String = "")
        Dim w_ClsConfig As New ClassConfig
        w_ClsConfig.KeyD_Config.M90_configname = "PhoneDisp"
        ' When the PhoneDisp settings cannot be read, the record is cleared, and the defaults
        ' below fill every field this form uses.
        If w_ClsConfig.ConfigSelect(15, w_ClsConfig.KeyD_Config, w_diviceChange) = "NG" Then
            Call w_ClsConfig.ConfigClear(PhoneMigrationConfig)
        Else
            '複数件はない前提
            PhoneMigrationConfig = w_ClsConfig.Get_Back_Config(0)
        End If
        With PhoneMigrationConfig
            If .M90_yobi1.Trim = "" Then .M90_yobi1 = "0"

            ' A value that is not numeric or is negative is replaced. The defaults are a row
            ' height of 21, font size 9.75, minimum height 280 and minimum width 600.
            If IsNumeric(.M90_yobi2) = False OrElse Val(.M90_yobi2) < 0 Then .M90_yobi2 = "21"  'Gridの行の高さ
            If .M90_yobi3.Trim = "" Then .M90_yobi3 = "MS Gothic"  'Gridのフォント名
            If IsNumeric(.M90_yobi4) = False OrElse Val(.M90_yobi4) < 0 Then .M90_yobi4 = "9.75"  'Gridの文字の大きさ
            If IsNumeric(.M90_yobi5) = False OrElse Val(.M90_yobi5) < 0 Then .M90_yobi5 = "280"  'FormのMinHeight
            If IsNumeric(.M90_yobi6) = False OrElse Val(.M90_yobi6) < 0 Then .M90_yobi6 = "600"  'FormのMinWidth
            If .M90_yobi7.Trim = "" Then .M90_yobi7 = "電話|FAX|FAX回線|携帯|PHS|現PHS|IP|固定IP電話|IP電話|固定アナログ|固定|アナログ|スマホ|社給スマホ|社給携帯|社給|直通電話|直通|日病モバイル|日病|モバイル" 'Grid表示:電話リスト
            ' Splitting on "|" turns the type and occupation lists into string arrays.
            PhoneTypeList = .M90_yobi7.Trim.Split("|"c)
            If .M90_yobi8.Trim = "" Then .M90_yobi8 = "#F0FFFF"
            Color_Back1 = ColorTranslator.FromHtml(.M90_yobi8.Trim)
            If .M90_yobi9.Trim = "" Then .M90_yobi9 = "#C0FFFF"
            Color_Back2 = ColorTranslator.FromHtml(.M90_yobi9.Trim)
            If .M90_yobi10.Trim = "" Then .M90_yobi10 = "医師|看護師|コメデ|コメディカル|事務|薬剤師|健診|SE"   '職種名のリスト
            OccupationList = .M90_yobi10.Trim.Split("|"c)
        End With

        Dim recCount As Integer = 0
        w_ClsConfig.KeyD_Config.M90_configname = "PhoneName"
        ' Each PhoneName record becomes one column definition. If the lookup fails, recCount stays
        ' 0 and the form later closes with a settings error.
        If w_ClsConfig.ConfigSelect(14, w_ClsConfig.KeyD_Config, "") <> "NG" Then
            recCount = w_ClsConfig.GetRecordCount
            ' PhoneNameConfig is only resized when the lookup succeeds. Otherwise recCount stays 0
            ' and it is never read.
            ReDim PhoneNameConfig(recCount - 1)
            For i As Integer = 0 To recCount - 1
                PhoneNameConfig(i) = w_ClsConfig.Get_Back_Config(i)
            Next
        End If

        PhoneName_Cnt = recCount
        ReDim PhoneName(PhoneName_Cnt - 1)
        For i As Integer = 0 To PhoneName_Cnt - 1

            ' Convert.ToInt32 throws on non-numeric text, unlike the Val calls below, which return
            ' 0.
            PhoneName(i).No = Convert.ToInt32(PhoneNameConfig(i).M90_number)
            PhoneName(i).Value = PhoneNameConfig(i).M90_value.Trim
            PhoneName(i).Title = PhoneNameConfig(i).M90_yobi1.Trim
            PhoneName(i).Width = Val(PhoneNameConfig(i).M90_yobi2)
            PhoneName(i).Pos = Val(PhoneNameConfig(i).M90_yobi18)
            ' 999 marks a definition as hidden. Every other position, even one beyond the column
            ' count, counts as in use.
            PhoneName(i).Use = If(PhoneName(i).Pos <> 999, 1, 0)
            PhoneName(i).Alignment = Val(PhoneNameConfig(i).M90_yobi4)
            PhoneName(i).ExcelFlg = 1
            PhoneName(i).InputFlg = 0

        Next

        '使用列数取得
        PhoneCols = GetUseCols()

        w_ClsConfig = Nothing
    End Sub

    Private Sub Select_Config_Phone(Optional w_diviceChange As String = "")

        ' Only one PhoneKeySearch record is kept; element 0 is either the first record found or a
        ' cleared record.
        ReDim PhoneKeySearchConfig(0)
        Dim w_ClsConfig As New ClassConfig
        w_ClsConfig.KeyD_Config.M90_configname = "PhoneKeySearch"
        If w_ClsConfig.ConfigSelect(15, w_ClsConfig.KeyD_Config, w_diviceChange) = "NG" Then
            Call w_ClsConfig.ConfigClear(PhoneKeySearchConfig(0))
        Else
            '複数件はない前提
            PhoneKeySearchConfig(0) = w_ClsConfig.Get_Back_Config(0)
        End If
        With PhoneKeySearchConfig(0)
            If .M90_yobi8.Trim = "" Then .M90_yobi8 = ""    '管理者設定モードパスワード
            AdminPassword = .M90_yobi8.Trim
            ' An empty admin password marks the user as already authenticated.
            If AdminPassword = "" Then
                Authenticated = True
            End If

            ' The default image folder is a relative path, so it is resolved against the current
            ' directory when an image loads.
            If .M90_yobi10.Trim = "" Then .M90_yobi10 = "..\..\..\..\DevArrangeJpeg\アイコン(電話ちゃん)\"
            If .M90_yobi13.Trim = "" Then .M90_yobi13 = "医者(電話ちゃん).png"
            If .M90_yobi14.Trim = "" Then .M90_yobi14 = "看護師(電話ちゃん).png"
            If .M90_yobi15.Trim = "" Then .M90_yobi15 = "コメデカル(電話ちゃん).png"
            If .M90_yobi16.Trim = "" Then .M90_yobi16 = "事務(電話ちゃん).png"
            If .M90_yobi22.Trim = "" Then .M90_yobi22 = "Excel出力(電話ちゃん).png"
            If .M90_yobi39.Trim = "" Then .M90_yobi39 = ""  'MDBファイルバックアップ先
            ' An empty backup directory makes BtnBackup_Click fall back to a folder under My
            ' Documents.
            MdbBackupDir = .M90_yobi39.Trim

        End With
        w_ClsConfig = Nothing

    End Sub
#End Region

    ''' <summary>
    ''' Returns the largest Pos among visible definitions and caps it at 654. For example, positions
    ''' 1, 3 and 7 give 7 grid columns, with columns 2 and 4–6 left blank.
    ''' </summary>
    Private Function GetUseCols() As Integer
        Dim rtnCols As Integer = 0
        For i As Integer = 0 To PhoneName_Cnt - 1
            If PhoneName(i).Use = 1 Then
                If PhoneName(i).Pos > rtnCols Then rtnCols = PhoneName(i).Pos
            End If
        Next

        '使用可能な最大列数 654
        'COLUMN SELECTの仕様に制約されます。最大 8192 列。
        'INSERT VALUES の仕様に制約されます。最大 1024 列。
        'UPDATE のリスト row 値で指定できる最大列数 = 1024
        If rtnCols > 654 Then rtnCols = 654

        Return rtnCols
    End Function

    Private Sub PhoneRec_Disp(Optional mode As String = "")

        Call PhoneRec_Read()
        If mode = "Init" Then Call MeisaiGrid_Init()        'データグリッド初期処理
        ' The grid is rebuilt from scratch only on "Init"; "Redisp" keeps the existing columns and
        ' replaces the rows.
        Call MeisaiGrid_Disp()
        LogDisp("　読込レコード：" & GridPhone.RowCount & " 件")
        ' Applies alternating row colors and scrolls to the top. It is not called after
        ' MeisaiGrid_Disp_Merged, so the pink merge highlights are never painted over.
        Call PhoneRec_Filter()
    End Sub

    Public Sub PhoneRec_Read()
        Dim clsPhone As New ClassPhone
        Dim retrycount As Integer = 10
        Select Case R_Proc
            Case "MergeJCode"
                '移行することで不要になるレコード(移行済のレコード)は除く条件にする
                '最終行に移行対象レコードが表示されるよう、不要レコードは前方に配置する
                Dim w_Sql As String = "SELECT * FROM M01_Phone"
                ' Rows already merged away (delflg '9') are excluded, so a rerun sees only live
                ' rows. Groups whose base already holds the numbers then produce no changes.
                w_Sql &= " WHERE delflg = '0'"
                ' These are Access SQL functions. A blank jcode sorts as '99999999', placing those
                ' rows last. Inside one jcode/depart/status group, -InStr puts rows whose syurui
                ' contains PHS ahead of the others: "PHS" gives -1 and sorts before "電話" at 0. The
                ' earlier match wins, so a row that becomes the base is usually a PHS row.
                w_Sql &= " ORDER BY IIf(jcode IS NULL OR Trim(jcode)='','99999999',jcode), depart, status, -1 * InStr(syurui,'PHS'), recordkey"
                retrycount = 0
                clsPhone.RequestSql = w_Sql
        End Select

        PhoneRec = Nothing
        PhoneRec_Cnt = 0
        If clsPhone.PhoneGetRows(retrycount) = "OK" Then
            PhoneRec_Cnt = clsPhone.GetRecordCount
            ReDim PhoneRec(PhoneRec_Cnt - 1)
            For i As Integer = 0 To PhoneRec_Cnt - 1
                PhoneRec(i) = clsPhone.Get_Back_Phone(i)
            Next
        End If
        ' Stored even when the read fails, so the export always uses the SQL of the last read
        ' attempt.
        SearchSql = clsPhone.BuiltSql

        clsPhone = Nothing

    End Sub

    Private Sub Cmb_DispScaling_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cmb_DispScaling.SelectedIndexChanged
        ' Changes made before the form is shown are ignored, as explained at Flg_Shown.
        If Flg_Shown = True Then
            R_scale = Cmb_DispScaling.Text
            Windows.Forms.Cursor.Current = Cursors.WaitCursor
            Call MeisaiGrid_ScaleChange()
            Windows.Forms.Cursor.Current = Cursors.Default
        End If

    End Sub

    Public Sub NotifyProcess(senderName As String, sendCommand As String, Optional sendValue As Integer = -1, Optional sendOption As String = "")
        Select Case sendCommand
            Case ""

        End Select
    End Sub

    Private Sub Button_Load()

        ' If the key-search window is open, its already-loaded Excel button image is reused
        ' instead of reading the file again.
        If cPhoneKeySearch IsNot Nothing Then
            With cPhoneKeySearch
                Button_SetParentImage(BtnExcelOutput, .BtnExcelOutput, "Excel出力")
            End With
            Return
        End If

        Dim w_imgPath As String = PhoneKeySearchConfig(0).M90_yobi10.Trim
        ' Adds a trailing backslash so the file name can be appended: "img" becomes "img\".
        If w_imgPath.EndsWith("\") = False Then w_imgPath = w_imgPath & "\"
        Button_SetImage(BtnExcelOutput, w_imgPath & PhoneKeySearchConfig(0).M90_yobi22, "Excel出力")

    End Sub

    Private Sub Button_SetImage(ByRef targetButton As Button, imagePath As String, caption As String)
        Try
            ' An empty path, or an image that fails to load, leaves a plain text button with no
            ' tooltip.
            If imagePath <> "" Then
                targetButton.BackgroundImage = CreateImage(imagePath)
                targetButton.BackgroundImageLayout = ImageLayout.Zoom       'ボタンにフィットさせる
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

    Private Sub Button_SetParentImage(ByRef targetButton As Button, ByRef parentButton As Button, caption As String)
        Try
            If parentButton.BackgroundImage IsNot Nothing Then
                ' Clone gives this button its own Image object, separate from the parent button's.
                ' If the parent has no image, this button is left unchanged.
                targetButton.BackgroundImage = CType(parentButton.BackgroundImage.Clone(), Image)
                targetButton.BackgroundImageLayout = ImageLayout.Zoom       'ボタンにフィットさせる
                ToolTipBtn.SetToolTip(targetButton, caption)
                targetButton.Text = ""
            End If
        Catch ex As Exception
            targetButton.BackgroundImage = Nothing
            ToolTipBtn.SetToolTip(targetButton, "")
            targetButton.Text = caption
        End Try
    End Sub

    Private Sub PhoneRec_Filter()
        MeisaiGrid_SetBackColor()
        'スクロール位置を先頭にする
        For i As Integer = 0 To GridPhone.RowCount - 1
            If GridPhone.Rows(i).Visible Then
                GridPhone.FirstDisplayedScrollingRowIndex = i
                Exit For
            End If
        Next
    End Sub

    Private Sub BtnRedisp_Click(sender As Object, e As EventArgs) Handles BtnRedisp.Click
        Windows.Forms.Cursor.Current = Cursors.WaitCursor

        Call PhoneRec_Disp("Redisp")

        Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    Private Sub BtnExcelOutput_Click(sender As Object, e As EventArgs) Handles BtnExcelOutput.Click
        ' Only one export window is kept. Any open one is closed and replaced with a window built
        ' from the current SearchSql.
        If cPhoneExport IsNot Nothing Then
            cPhoneExport.Close()
        End If
        cPhoneExport = New PhoneExport("検索", R_UserCode, SearchTitle, SearchSql)
        cPhoneExport.Show()

    End Sub


    Private Sub MeisaiGrid_SetBackColor()
        Dim gridCnt As Integer = 0

        ' Colors alternate by count of visible rows, so hidden rows do not break the stripes.
        For i As Integer = 0 To GridPhone.RowCount - 1
            If GridPhone.Rows(i).Visible Then
                Dim rowBackColor As Color = If(gridCnt Mod 2 = 0, Color_Back1, Color_Back2)
                ' Only cell 0 is checked. A row whose first cell already has the right color is
                ' skipped without touching its other cells.
                If GridPhone.Rows(i).Cells(0).Style.BackColor <> rowBackColor Then
                    For Each gridCell As DataGridViewCell In GridPhone.Rows(i).Cells
                        gridCell.Style.BackColor = rowBackColor
                    Next
                End If
                gridCnt = gridCnt + 1
            End If
        Next
    End Sub

    Private Sub LogDisp(msg As String, Optional mode As String = "")
        Try
            ' "Clear" starts a fresh log; otherwise the message is appended.
            If mode = "Clear" Then
                LstMsg.Items.Clear()
            End If
            LstMsg.Items.Add(msg)
            ' Scrolls the list so the newest message is visible, then repaints it at once because
            ' callers run long loops on the UI thread.
            LstMsg.TopIndex = LstMsg.Items.Count - 1
            LstMsg.Refresh()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub BtnTest_Click(sender As Object, e As EventArgs) Handles BtnTest.Click
        Call PhoneMergeJCode("Test")
    End Sub

    Private Sub BtnStart_Click(sender As Object, e As EventArgs) Handles BtnStart.Click
        If MessageBox.Show("移行処理を実行します。" & vbCrLf & vbCrLf _
                           & "【注意事項】" & vbCrLf _
                           & "事前にDBバックアップと、テスト実行による内容確認を行ってください。" & vbCrLf _
                           & "部門とJ-CODEが一致するレコードは１レコードにマージされます。" & vbCrLf _
                           & "※この処理は何度でも実行できます。", "実行確認", MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) = DialogResult.Cancel Then Exit Sub
        ' A real run (empty mode) writes to the database; BtnTest_Click passes "Test", which only
        ' shows the result.
        Call PhoneMergeJCode()
    End Sub

    Private Sub PhoneMergeJCode(Optional mode As String = "")
        Dim r_baseNo As Integer
        Dim CurrentJCode As String = ""
        Dim CurrentDepart As String = ""
        Dim CurrentStatus As String = ""
        Dim r_nextNo As Integer
        Dim r_nextCnt As Integer = 0
        Dim MergeCnt As Integer         '処理対象件数
        ' After an earlier run, the grid shows merged values and the database may have changed.
        ' The data is read again so that the merge starts from current rows.
        If DispMode = "Merged" Then
            Call PhoneRec_Disp("Redisp")
        End If
        If PhoneRec_Cnt = 0 Then
            MessageBox.Show("対象レコードはありません。", "実行確認", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        LogDisp(If(mode = "Test", "テスト実行", "移行処理") & " 開始 " & Now.ToString("HH:mm:ss"))
        Windows.Forms.Cursor.Current = Cursors.WaitCursor
        ' PhoneRecMerged is rebuilt from PhoneRec on every run, so a test run leaves no changes
        ' behind for the next run.
        ReDim PhoneRecMerged(PhoneRec_Cnt - 1)
        Dim classFunc As New ClassPhone
        For rec_ As Integer = 0 To PhoneRec_Cnt - 1
            Call classFunc.PhoneCopy(PhoneRec(rec_), PhoneRecMerged(rec_))
        Next
        classFunc = Nothing

        MergeCnt = 0
        ' Rows are walked in the order PhoneRec_Read gives them, so one jcode/depart/status group
        ' is always a run of adjacent rows. The first row of each run is the base, and every later
        ' row of the run that gives it a number is merged into it and marked deleted. A blank jcode
        ' always starts a new run, so rows without a code are never merged.
        For i As Integer = 0 To PhoneRec_Cnt - 1
            ' Clears the flag left on the record by any earlier run, so only this pass decides
            ' what is written.
            PhoneRecMerged(i).UpdateFlg = ""
            If PhoneRecMerged(i).M01_JCode.Trim = "" _
            OrElse CurrentJCode <> PhoneRecMerged(i).M01_JCode.Trim _
            OrElse CurrentDepart <> PhoneRecMerged(i).M01_Depart.Trim _
            OrElse CurrentStatus <> PhoneRecMerged(i).M01_Status.Trim Then
                CurrentJCode = PhoneRecMerged(i).M01_JCode.Trim
                CurrentDepart = PhoneRecMerged(i).M01_Depart.Trim
                CurrentStatus = PhoneRecMerged(i).M01_Status.Trim
                r_baseNo = i
                ' The base also moves its own ext/smartphone/outside numbers into its empty typed
                ' fields. For example, a "PHS" base with ext 1234 and an empty phsInPhone gets
                ' phsInPhone = 1234 and counts as one update.
                If PhoneMergeJCode_SetPhone(PhoneRecMerged(r_baseNo), PhoneRecMerged(r_baseNo)) = "1" Then
                    MergeCnt = MergeCnt + 1
                End If
                ' r_nextCnt counts the rows after the base in the current group.
                r_nextCnt = 0
            Else
                r_nextCnt = r_nextCnt + 1
                r_nextNo = i
                ' The return value is the base's flag, so it is cleared first to see whether this
                ' row gave the base a number; only such a row is merged away and marked deleted.
                ' A row whose numbers moved nowhere (電話, FAX, 携帯 ...) stays as it is.
                Dim baseFlg As String = PhoneRecMerged(r_baseNo).UpdateFlg
                PhoneRecMerged(r_baseNo).UpdateFlg = ""
                If PhoneMergeJCode_SetPhone(PhoneRecMerged(r_baseNo), PhoneRecMerged(r_nextNo)) = "1" Then
                    MergeCnt = MergeCnt + 1
                    PhoneRecMerged(r_nextNo).M01_DelFlg = "9"
                    PhoneRecMerged(r_nextNo).UpdateFlg = "1"
                End If
                ' Restores the base's flag from before this row, so a row that contributes nothing
                ' cannot clear an update made earlier. For example, row 0 (PHS 1234) sets the
                ' flag, row 1 (社給) fills companyInPhone and is deleted, and row 2 (電話) changes
                ' nothing. MergeCnt is 2 and the base stays flagged.
                If baseFlg = "1" Then PhoneRecMerged(r_baseNo).UpdateFlg = "1"
            End If
        Next
        LogDisp("　更新対象：" & MergeCnt & " 件")
        'テスト実行時は移行処理結果を参照するため、マージ結果を表示する
        Call MeisaiGrid_Disp_Merged()

        ' A test run ends after showing the result. A real run writes only when at least one
        ' record changed.
        If mode = "Test" Then
            LogDisp("テスト実行 終了 " & Now.ToString("HH:mm:ss"))
        Else
            If MergeCnt = 0 Then
                LogDisp("移行処理 終了 " & Now.ToString("HH:mm:ss"))
                MessageBox.Show("移行が必要なデータはありません。", "データ移行", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                Call PhoneRec_Update()
            End If
        End If

        Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Copies the source row's ext, smartphone and outside numbers into the matching typed fields
    ''' of the base. The type is chosen by substrings of its lowercased syurui, so "IP" and "ip"
    ''' both match, and one type such as "固定IP電話" may fill several field pairs. A base field that is
    ''' not blank is never overwritten. The smartphone number is tried before the outside number, so
    ''' it wins the out field when both exist. The result is the base's UpdateFlg, which also
    ''' reflects earlier changes; this is why the caller clears it first.
    ''' </summary>
    Private Function PhoneMergeJCode_SetPhone(ByRef recBase As ClassPhone.Type_Phone, recSrc As ClassPhone.Type_Phone) As String
        Dim syurui As String = recSrc.M01_Syurui.ToLower
        Dim extNumber As String = recSrc.M01_ExtNumber.Trim
        Dim outsidePhone As String = recSrc.M01_OutsidePhone.Trim
        Dim smartPhone As String = recSrc.M01_SmartPhone.Trim
        '社内内線・PHS-内線 on phsInPhone
        'フォーマット(+9;nnnn;-+9;nnnn;)　2023.03.15
        If syurui.Contains("phs") Then
            If extNumber <> "" Then
                If recBase.M01_PhsInPhone.Trim = "" Then
                    recBase.M01_PhsInPhone = extNumber
                    recBase.UpdateFlg = "1"
                End If
            End If
            'PHS-アプリ on phsOutPhone 2023.05.31
            If smartPhone <> "" Then
                If recBase.M01_PhsOutPhone.Trim = "" Then
                    recBase.M01_PhsOutPhone = smartPhone
                    recBase.UpdateFlg = "1"
                End If
            End If
            If outsidePhone <> "" Then
                If recBase.M01_PhsOutPhone.Trim = "" Then
                    recBase.M01_PhsOutPhone = outsidePhone
                    recBase.UpdateFlg = "1"
                End If
            End If
        End If

        'フォーマット(+9;nnnn;-+9;nnnn;)　2023.03.15
        If syurui.Contains("社給") Then
            If extNumber <> "" Then
                If recBase.M01_CompanyInPhone.Trim = "" Then
                    recBase.M01_CompanyInPhone = extNumber
                    recBase.UpdateFlg = "1"
                End If
            End If
            If smartPhone <> "" Then
                If recBase.M01_CompanyOutPhone.Trim = "" Then
                    recBase.M01_CompanyOutPhone = smartPhone
                    recBase.UpdateFlg = "1"
                End If
            End If
            If outsidePhone <> "" Then
                If recBase.M01_CompanyOutPhone.Trim = "" Then
                    recBase.M01_CompanyOutPhone = outsidePhone
                    recBase.UpdateFlg = "1"
                End If
            End If
        End If

        'フォーマット(+9;nnnn;-+9;nnnn;)　2023.05.12
        If syurui.Contains("ip") Then
            If extNumber <> "" Then
                If recBase.M01_IpInPhone.Trim = "" Then
                    recBase.M01_IpInPhone = extNumber
                    recBase.UpdateFlg = "1"
                End If
            End If
            If smartPhone <> "" Then
                If recBase.M01_IpOutPhone.Trim = "" Then
                    recBase.M01_IpOutPhone = smartPhone
                    recBase.UpdateFlg = "1"
                End If
            End If
            If outsidePhone <> "" Then
                If recBase.M01_IpOutPhone.Trim = "" Then
                    recBase.M01_IpOutPhone = outsidePhone
                    recBase.UpdateFlg = "1"
                End If
            End If
        End If

        'フォーマット(+9;nnnn;-+9;nnnn;)　2023.05.04
        If syurui.Contains("アナログ") Then
            If extNumber <> "" Then
                If recBase.M01_AnalogInPhone.Trim = "" Then
                    recBase.M01_AnalogInPhone = extNumber
                    recBase.UpdateFlg = "1"
                End If
            End If
            If smartPhone <> "" Then
                If recBase.M01_AnalogOutPhone.Trim = "" Then
                    recBase.M01_AnalogOutPhone = smartPhone
                    recBase.UpdateFlg = "1"
                End If
            End If
            If outsidePhone <> "" Then
                If recBase.M01_AnalogOutPhone.Trim = "" Then
                    recBase.M01_AnalogOutPhone = outsidePhone
                    recBase.UpdateFlg = "1"
                End If
            End If
        End If

        'フォーマット(+9;nnnn;-+9;nnnn;)　2023.05.04
        If syurui.Contains("日病") Then
            If extNumber <> "" Then
                If recBase.M01_MobileInPhone.Trim = "" Then
                    recBase.M01_MobileInPhone = extNumber
                    recBase.UpdateFlg = "1"
                End If
            End If
            If smartPhone <> "" Then
                If recBase.M01_MobileOutPhone.Trim = "" Then
                    recBase.M01_MobileOutPhone = smartPhone
                    recBase.UpdateFlg = "1"
                End If
            End If
            If outsidePhone <> "" Then
                If recBase.M01_MobileOutPhone.Trim = "" Then
                    recBase.M01_MobileOutPhone = outsidePhone
                    recBase.UpdateFlg = "1"
                End If
            End If
        End If

        ' "1" when this call or an earlier one changed the base; otherwise whatever the flag held
        ' before.
        Return recBase.UpdateFlg
    End Function

    ''' <summary>
    ''' Doubles single quotes so a value can sit inside a '...' SQL literal; for example, it's
    ''' becomes it''s.
    ''' </summary>
    Private Function SqlText(value As String) As String
        'SQL文字列リテラル用に単一引用符をエスケープする
        Return Replace(value, "'", "''")
    End Function

    ''' <summary>
    ''' Runs one UPDATE per flagged record and returns False if any statement fails. Statements that
    ''' ran before the failure remain applied, and the error message reports how many ran.
    ''' </summary>
    Private Function PhoneRec_Update() As Boolean
        Dim rtnStatus As Boolean = True
        Dim clsDB As New ClassDB
        Dim sql As String = ""
        Dim recCnt As Integer = 0
        Try
            'DBオープン
            Call clsDB.DB_Connect(cnn, HiKg, HiKan)
            '更新
            For i As Integer = 0 To PhoneRec_Cnt - 1
                With PhoneRecMerged(i)
                    ' Only records the merge marked with "1" are written.
                    If .UpdateFlg <> "1" Then Continue For
                    sql = "UPDATE M01_Phone SET"
                    ' A merged-away row gets only delflg '9'; its number columns are left as they
                    ' are. A kept base has all ten typed number columns rewritten from the merged
                    ' record.
                    If .M01_DelFlg = "9" Then
                        sql = sql & " delflg = '9'"
                    ElseIf .UpdateFlg = "1" Then
                        sql = sql & " phsInPhone = '" & SqlText(.M01_PhsInPhone) & "'"        'PHS内線番号
                        sql = sql & ",phsOutPhone = '" & SqlText(.M01_PhsOutPhone) & "'"      'PHS外線番号
                        sql = sql & ",companyInPhone = '" & SqlText(.M01_CompanyInPhone) & "'"        'スマホ内線番号
                        sql = sql & ",companyOutPhone = '" & SqlText(.M01_CompanyOutPhone) & "'"      'スマホ外線番号
                        sql = sql & ",ipInPhone = '" & SqlText(.M01_IpInPhone) & "'"        'IP内線番号
                        sql = sql & ",ipOutPhone = '" & SqlText(.M01_IpOutPhone) & "'"      'IP外線番号
                        sql = sql & ",analogInPhone = '" & SqlText(.M01_AnalogInPhone) & "'"        '固定アナログ内線番号
                        sql = sql & ",analogOutPhone = '" & SqlText(.M01_AnalogOutPhone) & "'"      '固定アナログ外線番号
                        sql = sql & ",mobileInPhone = '" & SqlText(.M01_MobileInPhone) & "'"        'モバイル内線番号
                        sql = sql & ",mobileOutPhone = '" & SqlText(.M01_MobileOutPhone) & "'"      'モバイル外線番号
                    End If
                    ' Both branches end with these audit columns, so each one starts with a comma.
                    ' updateid is the user code prefixed with 移行.
                    sql = sql & ",updatedate = '" & Format(Now, "yyyy/MM/dd HH:mm:ss") & "'"
                    sql = sql & ",updateid = '移行" & SqlText(R_UserCode) & "'"
                    sql = sql & ",updateterminal = '" & System.Net.Dns.GetHostName & "'"
                    ' delflg = '0' in the WHERE clause means a row already deleted elsewhere is
                    ' left alone, and the statement updates nothing.
                    sql = sql & " WHERE delflg = '0'"
                    sql = sql & " AND   recordkey = '" & SqlText(.M01_RecordKey) & "'"
                    cnn.Execute(sql)
                    ' Counts statements executed, not rows the database reports as changed.
                    recCnt = recCnt + 1
                End With
            Next
        Catch ex As Exception
            ' The message includes the failing SQL and the count of statements already run.
            MessageBox.Show("データ更新中にエラーが発生しました。他でデータベースが使用されていないことを確認し、もう一度実行してください。" _
                & vbCrLf & "更新済み件数：" & recCnt _
                & vbCrLf & vbCrLf & ex.Message _
                & vbCrLf & vbCrLf & sql _
                , "データ移行", MessageBoxButtons.OK, MessageBoxIcon.Error)
            rtnStatus = False
        Finally
            'DBクローズ
            Call clsDB.DB_Disconnect(cnn)
        End Try

        ' Logged whether or not the update failed. The completion dialog appears only on success.
        LogDisp("　更新したレコード：" & recCnt & " 件")
        LogDisp("移行処理 終了 " & Now.ToString("HH:mm:ss"))
        If rtnStatus Then
            Dim msg As String = "データ移行が完了しました。"
            If recCnt = 0 Then
                msg &= vbCrLf & "（移行が必要なレコードはありませんでした。）"
            Else
                msg &= vbCrLf & "更新レコード：" & recCnt & " 件"
            End If
            MessageBox.Show(msg, "データ移行", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
        Return rtnStatus
    End Function

    Private Sub BtnBackup_Click(sender As Object, e As EventArgs) Handles BtnBackup.Click
        Dim backupDir As String
        ' Without a configured folder, backups go to 電話MdbBackup under My Documents.
        If MdbBackupDir = "" Then
            Dim myDocument As String = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal)
            backupDir = myDocument + "\電話MdbBackup"
        Else
            ' GetFullPath resolves a relative setting against the current directory; the trailing
            ' backslash is removed because one is added when the file name is built.
            backupDir = System.IO.Path.GetFullPath(MdbBackupDir).TrimEnd("\"c)
        End If
        If MessageBox.Show("データベース(MDBファイル)をバックアップしますか？" _
                & vbCrLf & "バックアップ先：" & backupDir _
                , "MDBバックアップ", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then Exit Sub
        Try
            Dim clsCommon As New ClassCommon
            Dim MDBPath As String = clsCommon.Get_Defalut("MdbPath")
            Dim MdbName As String = clsCommon.Get_Defalut("MdbName")
            ' Takes the part of the database file name before the first dot; for example,
            ' "data.mdb" gives "data".
            Dim dbKeyName As String = GetTargetSplitData(0, MdbName, ".")
            Dim dbOrigin As String = System.IO.Path.GetFullPath(MDBPath & MdbName)
            System.IO.Directory.CreateDirectory(backupDir)
            ' The timestamp goes down to the minute, so two backups within the same minute share
            ' one file name.
            Dim bkFilePath As String = backupDir & "\" & dbKeyName & Now.ToString("yyyyMMddHHmm") & ".mdb"
            ' The final True lets a backup overwrite an existing file of the same name. Any
            ' failure only shows a warning and writes nothing to the log.
            System.IO.File.Copy(dbOrigin, bkFilePath, True)
            LogDisp("バックアップ 完了 " & Now.ToString("HH:mm:ss"))
        Catch ex As Exception
            MessageBox.Show("データベースのバックアップができませんでした。必要な場合は手動でバックアップしてください。" & vbCrLf & ex.Message, "MDBバックアップ", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub
End Class
