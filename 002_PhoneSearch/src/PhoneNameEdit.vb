Imports System.Runtime.InteropServices
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports ADODB
Imports DevClassLib.ClassConfig
Imports DevClassLib
''' <summary>
''' Edits the header settings of phone directory items. Each grid row is one item: its title, its
''' width, and, for the target picked in CmbTarget, its display position and its Excel output
''' column. Select_Config reads item records into working arrays beside untouched snapshots, along
''' with layout, department and export settings; DataIn_List and MeisaiGrid_Disp then build and fill
''' MeisaiGridView. Edits, pastes and deletions reach the working arrays through DataSave, and an
''' open PhoneNamePreview is notified after each change. Save_ChangeData compares working arrays
''' with snapshots and updates changed records, while a separate panel edits departments and stores
''' them through Save_DepartSetting.
''' </summary>
Public Class PhoneNameEdit
    '-------------------------------------------------------------------------------
    '   クラス変数領域
    '-------------------------------------------------------------------------------
    Public ResultMode As String
    ''' <summary>
    ''' Save_ChangeData and Save_DepartSetting both hand this one record set to ConfigUpdate_Open
    ''' and ConfigUpdate, so every record update made by the form goes through it.
    ''' </summary>
    Private lobjRec As New Recordset '接続に使用したレコードセットオブジェクト
    ''' <summary>
    ''' Becomes True only in the Shown event. The scaling and target combo handlers ignore changes
    ''' until then, because Load sets the combo text and selection before the grids are complete.
    ''' </summary>
    Private Flg_Shown As Boolean = False
    ''' <summary>
    ''' Holds text such as "100" at first and "120%" once Load or the scaling combo sets it. Every
    ''' use reads it with Val, which stops at the percent sign, so "120%" gives a factor of 1.2.
    ''' </summary>
    Private R_scale As String = "100"
    ''' <summary>
    ''' Working area of the primary screen, taken when the form object is created. Load uses this
    ''' height and the width minus 2 as the form's maximum size.
    ''' </summary>
    Private SagyouHeight As Integer = Screen.PrimaryScreen.WorkingArea.Height
    Private SagyouWidth As Integer = Screen.PrimaryScreen.WorkingArea.Width

    ''' <summary>
    ''' Per-record column settings read from the "PhoneNameEdit" records and indexed by record
    ''' number. DataIn_List copies entries from 1 onward into the MeisaiCol arrays below.
    ''' </summary>
    Private wMeisaiCol_Num() As Integer
    Private wMeisaiCol_Pos() As Integer
    Private wMeisaiCol_Use() As Integer
    Private wMeisaiCol_Title() As String
    Private wMeisaiCol_Value() As String
    Private wMeisaiCol_Width() As Integer
    Private wMeisaiCol_InputYesNo() As Integer
    Private wMeisaiCol_inputMode() As Integer
    Private wMeisaiCol_Length() As Integer
    Private wMeisaiCol_Alignment() As Integer
    Private wMeisaiCol_Type() As String

    ''' <summary>
    ''' Column settings used by the grid, indexed from 1 by entry. MeisaiCol_InputYesNo,
    ''' MeisaiCol_inputMode and MeisaiCol_Length are indexed by the column's 1-based grid position
    ''' instead, so lookups use the grid column index plus one.
    ''' </summary>
    Private MeisaiCol_Num() As Integer
    Private MeisaiCol_Pos() As Integer
    Private MeisaiCol_Use() As Integer
    Private MeisaiCol_Title() As String
    Private MeisaiCol_Value() As String
    Private MeisaiCol_Width() As Integer
    Private MeisaiCol_InputYesNo() As Integer
    Private MeisaiCol_inputMode() As Integer
    Private MeisaiCol_Length() As Integer
    Private MeisaiCol_Alignment() As Integer
    Private MeisaiCol_Type() As String

    Private MeisaiGrid_Col As Integer
    Private MeisaiGrid_Items As Integer
    ''' <summary>
    ''' Row height, font name and font size for both grids at 100% scale, taken from the first
    ''' layout record with fallbacks of 21 and 9.75 for height and size. Every use multiplies them
    ''' by the current scale.
    ''' </summary>
    Private MeisaiGrid_RowHeight As Integer
    Private MeisaiGrid_FontName As String
    Private MeisaiGrid_FontSize As Single

    ''' <summary>
    ''' Minimum form size from the same record, defaulting to 400 high and 550 wide, applied as
    ''' MinimumSize in Load.
    ''' </summary>
    Private Form_MinHeight As Integer
    Private Form_MinWidth As Integer
    ''' <summary>
    ''' Fixed column indices of MeisaiGridView for the item number, title, width, display position
    ''' and Excel output column. The grid is always built with COLUMN_COUNT of them.
    ''' </summary>
    Private Const COL_No As Integer = 0
    Private Const COL_Title As Integer = 1
    Private Const COL_Width As Integer = 2
    Private Const COL_Pos As Integer = 3
    Private Const COL_ExcelCol As Integer = 4 'Excel出力列

    Private Const COLUMN_COUNT As Integer = 5

    ''' <summary>
    ''' Working copies of the "PhoneName" and "PhoneName2" records that edits change. The _UBound
    ''' values are upper bounds and stay -1 when nothing was read. MeisaiGrid_Disp, DataSave and
    ''' Save_ChangeData read PhoneName2Config at the same index as PhoneNameConfig.
    ''' </summary>
    Public PhoneNameConfig() As DevClassLib.ClassConfig.TYPE_Config
    Public PhoneNameConfig_UBound As Integer
    Public PhoneName2Config() As DevClassLib.ClassConfig.TYPE_Config
    Public PhoneName2Config_UBound As Integer
    ''' <summary>
    ''' Save_ChangeData compares the working copies against these. It replaces an entry after its
    ''' record is updated, so a second save finds no difference for that item.
    ''' </summary>
    Private wNameConfig() As DevClassLib.ClassConfig.TYPE_Config      '読込時の内容（変更確認用）
    Private wName2Config() As DevClassLib.ClassConfig.TYPE_Config     '読込時の内容（変更確認用）
    ''' <summary>
    ''' Department password records; the first two each carry fifteen departments in fixed field
    ''' triples, which Select_Config unpacks into DepartPass.
    ''' </summary>
    Private PhonePasswordConfig() As DevClassLib.ClassConfig.TYPE_Config
    Private PhonePasswordConfig_Cnt As Integer
    Private Data_Config As DevClassLib.ClassConfig.TYPE_Config
    ''' <summary>
    ''' Export settings from the "PhoneExport" record, or a cleared record when none is found.
    ''' Fields 20 to 25 get numeric defaults when blank or non-numeric, and the result is then
    ''' copied to ExportConfig.
    ''' </summary>
    Private PhoneExportConfig As DevClassLib.ClassConfig.TYPE_Config
    Public ExportConfig As DevClassLib.ClassConfig.TYPE_Config     '列選択ダイアログ(Dialog1)の設定

    ''' <summary>
    ''' Layout records. Entry 0 holds grid and form sizes, and entries from 1 describe grid columns.
    ''' Load caps the upper bound at 5, so at most five column entries are used.
    ''' </summary>
    Private wPhoneNameEdit() As DevClassLib.ClassConfig.TYPE_Config
    Private wPhoneNameEdit_Cnt As Integer ' 旧マスタ互換
    ''' <summary>
    ''' Number of column entries copied by DataIn_List. The header loop in MeisaiGrid_Disp and the
    ''' width loop in MeisaiGrid_ScalingChange run from 1 to this value.
    ''' </summary>
    Private wList_Cnt As Integer

    ''' <summary>
    ''' Department entries, 15 for each password record read; DepartPass_Cnt is 0, 15 or 30.
    ''' </summary>
    Private DepartPass() As DepartPasswordType
    Private DepartPass_Cnt As Integer
    Private copyRowIndex As Integer
    Private copyColIndex As Integer
    Private pasteText As String
    ''' <summary>
    ''' One slot per grid row; a row holding -1 is written back by DataSave. Each handler that
    ''' changes cells re-creates the array first, so earlier marks never carry over.
    ''' </summary>
    Private TargetRows() As Integer
    ''' <summary>
    ''' Top-left cell of the selection, found by Get_LeftCol. Delete returns the current cell here
    ''' afterwards, and the insert pair advances row by row while a paste runs.
    ''' </summary>
    Private startRowIndex As Integer
    Private startColIndex As Integer
    Private insertRowIndex As Integer
    Private insertColIndex As Integer
    ''' <summary>
    ''' True while the column-name dialog is open. It stops a second click from opening another
    ''' dialog, and FormClosed uses it to close the open one.
    ''' </summary>
    Private IsMyDialogShowing As Boolean
    Private MyDialog As Dialog1
    ''' <summary>
    ''' Grid cell whose click opened the dialog; MyDialog_FormClosed writes the chosen column name
    ''' back into this cell.
    ''' </summary>
    Private RowIndex As Integer
    Private ColIndex As Integer
    ''' <summary>
    ''' Number of letter names in TargetColumnName, set to the item upper bound plus 10, with names
    ''' starting at "A".
    ''' </summary>
    Public TargetColumnCount As Integer = 0
    Public TargetColumnName() As String  'エクセル列名

    ''' <summary>
    ''' Index of the selected display target. Values 0 to 3 are the fixed lists stored in
    ''' PhoneNameConfig; values 4 to 18 are department layouts 1 to 15 stored in PhoneName2Config.
    ''' </summary>
    Public RadioButton_List As Integer = 0
    ''' <summary>
    ''' Preview size from the layout record, defaulting to 200 high and 600 wide.
    ''' </summary>
    Public PreviewForm_Height As Integer
    Public PreviewForm_Width As Integer
    ''' <summary>
    ''' User name stamped on each record update. An empty value from the constructor makes Load use
    ''' the current user name from the environment.
    ''' </summary>
    Private R_UserCode As String = ""

    ''' <summary>
    ''' Column indices and 100% widths of the department grid; the widths are multiplied by the
    ''' scale factor wherever they are applied.
    ''' </summary>
    Private COL_DP_No As Integer = 0
    Private COL_DP_Name As Integer = 1
    Private COL_DP_Pass As Integer = 2
    Private COL_DP_SetNo As Integer = 3
    Private COLWIDTH_No As Integer = 30
    Private COLWIDTH_Name As Integer = 120
    Private COLWIDTH_Pass As Integer = 120
    Private COLWIDTH_SetNo As Integer = 100
    '-------------------------------------------------------------------------------
    '   一般手続領域
    '-------------------------------------------------------------------------------
    Public Sub New(Optional userCode As String = "")
        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        R_UserCode = userCode
    End Sub

    ''' <summary>
    ''' Hides the form while it is built and reads the saved scale from the string filled by
    ''' ClassCommon.All_load. It then loads configuration, builds the target combo and the
    ''' department grid, and fills and shows the item grid. An empty item set closes the form before
    ''' any grid is built.
    ''' </summary>
    Private Sub Me_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Me.Visible = False
        Me.Text = "電話帳見出し情報の編集"
        Dim w_savedScale As String = ""

        Dim w_menuStr As String = ""
        Dim wScale As Integer
        Dim lClass As New DevClassLib.ClassCommon

        lClass.All_load(Me, Nothing, "", w_savedScale, "", "", 0, 0, 0, 0, 0, 0, w_menuStr)

        ' A position of exactly -1,-1 after All_load is treated as unset and moved to the top-left
        ' corner.
        If Me.Top = -1 And Me.Left = -1 Then
            Me.Top = 0
            Me.Left = 0
        End If
        If R_UserCode = "" Then R_UserCode = Environment.UserName  ' 2016.10.25
        ' ユーザー情報（スケール）

        Cmb_DispScaling.Items.Clear()
        ' Sixteen choices from 50% to 200% in steps of 10: i = 0 gives "50%" and i = 15 gives
        ' "200%".
        For i As Integer = 0 To 15
            Cmb_DispScaling.Items.Add(Trim(i * 10 + 50) & "%")
        Next
        ' The saved scale is the first "|"-separated field; for "120|…", Val gives 120 and the
        ' combo shows "120%". Values outside 50 to 200 fall back to 100, including a missing or
        ' non-numeric field that Val reads as 0.
        wScale = Val(GetSplitData(0, w_savedScale, "|"))
        If wScale < 50 OrElse wScale > 200 Then wScale = 100
        R_scale = CStr(wScale) & "%"
        Cmb_DispScaling.Text = R_scale

        Select_Config()
        ' Entry 5 of the layout records must carry the Excel output column marker. Otherwise the
        ' layout is in an older format: the user is warned, but loading continues.
        If wPhoneNameEdit_Cnt >= 5 AndAlso wPhoneNameEdit(5).M90_value <> "出力列" Then
            MessageBox.Show("列設定(PhoneNameEdit)が旧型式です。マスタ設定を最新化してから再度実行してください。", "設定読込", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
        ' Only layout entries 1 to 5 are used, matching the five grid columns.
        If wPhoneNameEdit_Cnt > 5 Then wPhoneNameEdit_Cnt = 5
        Me.MaximumSize = New Size(SagyouWidth - 2, SagyouHeight)
        Me.MinimumSize = New Size(Form_MinWidth, Form_MinHeight)

        If PhoneNameConfig_UBound < 0 Then
            MessageBox.Show("電話帳項目データがありません。処理を終了します。", "設定読込", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Close()
            Exit Sub
        End If
        ' Order matters here. Init_Form needs DepartPass from Select_Config, and MeisaiGrid_Disp
        ' needs the MeisaiCol arrays that DataIn_List fills.
        Init_Form()
        RadioButton_List = 0 ' default
        DataIn_List()
        MeisaiGrid_Disp("On")

        Me.Visible = True
        MeisaiGridView.Focus()
        System.Windows.Forms.Cursor.Current = Cursors.Default

        ' Stays empty unless Save_ChangeData updates a record, which sets it to "Update".
        ResultMode = ""

    End Sub
    Private Sub PhoneNameEdit_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Me.Flg_Shown = True
    End Sub
    ''' <summary>
    ''' Fills CmbTarget with the four fixed lists and fifteen department layouts and widens its
    ''' drop-down to fit. It then resets the department panel grid. Saving department settings calls
    ''' it again, so the layout labels pick up the new department names.
    ''' </summary>
    Private Sub Init_Form()

        Me.CmbTarget.Items.Clear()
        ' These strings give combo indices 0 to 3; the last one contains a comma but is a single
        ' item. With the fifteen layouts added below, the list has 19 entries, matching
        ' RadioButton_List values 0 to 18.
        Me.CmbTarget.Items.AddRange(New Object() {"50音", "パーソナル", "検索結果", "50音 (管理者), 一覧入力"})

        ' カスタマイズ対象をコンボに入れる
        If True Then
            ' Each layout label gets a number padded to two characters. After a separator come the
            ' names of every department whose SetNo equals that layout. For example, two
            ' departments with SetNo 3 both appear, joined by ", ", on combo entry 6.
            Dim COUNT_DateView As Integer = 15
            Dim DateViewName(COUNT_DateView - 1) As String
            For i As Integer = 0 To COUNT_DateView - 1
                DateViewName(i) = "部門一覧入力 " & CStr(1 + i).PadLeft(2)
                Dim strPasword As String = ""
                For c = 0 To Me.DepartPass_Cnt - 1
                    If Me.DepartPass(c).SetNo = (i + 1) Then
                        If strPasword <> "" Then strPasword += ", "
                        strPasword += Me.DepartPass(c).DepartName
                    End If
                Next
                If strPasword <> "" Then
                    DateViewName(i) &= "：" & strPasword
                End If
            Next


            Me.CmbTarget.Items.AddRange(DateViewName)

        End If
        ' Selecting index 0 during Load does not reach the grid, because the change handler waits
        ' for Flg_Shown.
        Me.CmbTarget.SelectedIndex = 0
        ' コンボの最大幅
        Dim w_DropWd As Integer = Me.CmbTarget.DropDownWidth
        For Each w_cbi As Object In Me.CmbTarget.Items
            Dim dwi As Integer = TextRenderer.MeasureText(w_cbi.ToString, Me.CmbTarget.Font).Width
            If dwi > w_DropWd Then w_DropWd = dwi
        Next
        Me.CmbTarget.DropDownWidth = w_DropWd     '適切な幅を設定する


        ' Keeps the department panel above the item grid for when BtnDepartEdit_Click shows it.
        Me.PnlDepartEdit.BringToFront()
        Me.LblDepartEditGuide.Text = "部門用一覧入力の設定を行います。"
        Call Me.Init_GridDepartEdit()

    End Sub
    ''' <summary>
    ''' Rebuilds the four-column department grid with scaled widths and the item grid's scaled font.
    ''' Rows are added later by BtnDepartEdit_Click. At 120%, for example, the name column becomes
    ''' 144 pixels wide.
    ''' </summary>
    Private Sub Init_GridDepartEdit()
        Me.GridDepartEdit.AllowUserToDeleteRows = False
        Me.GridDepartEdit.Columns.Clear()
        Me.GridDepartEdit.Rows.Clear()

        Me.GridDepartEdit.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        Me.GridDepartEdit.RowHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.True
        Me.GridDepartEdit.RowHeadersVisible = False

        Me.GridDepartEdit.EnableHeadersVisualStyles = False

        Me.GridDepartEdit.ColumnCount = 4 ' 項目数

        ' The number column is grey and read-only. The other three are edited by the user and
        ' checked by GridDepartEdit_RowValidating and BtnDepartOK_Click.
        With Me.GridDepartEdit.Columns(Me.COL_DP_No)
            .HeaderText = ""
            .Width = CInt(Me.COLWIDTH_No * (Val(Me.R_scale) / 100))
            .SortMode = DataGridViewColumnSortMode.NotSortable
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .DefaultCellStyle.BackColor = SystemColors.Control
            .ReadOnly = True
        End With
        With Me.GridDepartEdit.Columns(Me.COL_DP_Name)
            .HeaderText = "部門名"
            .Width = CInt(Me.COLWIDTH_Name * (Val(Me.R_scale) / 100))
            .SortMode = DataGridViewColumnSortMode.NotSortable
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
        End With
        With Me.GridDepartEdit.Columns(Me.COL_DP_Pass)
            .HeaderText = "パスワード"
            .Width = CInt(Me.COLWIDTH_Pass * (Val(Me.R_scale) / 100))
            .SortMode = DataGridViewColumnSortMode.NotSortable
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
        End With
        With Me.GridDepartEdit.Columns(Me.COL_DP_SetNo)
            .HeaderText = "レイアウト番号 (1～15)"
            .Width = CInt(Me.COLWIDTH_SetNo * (Val(Me.R_scale) / 100))
            .SortMode = DataGridViewColumnSortMode.NotSortable
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        End With

        Me.GridDepartEdit.Font = New System.Drawing.Font(Me.MeisaiGrid_FontName, CSng(Me.MeisaiGrid_FontSize * (Val(Me.R_scale) / 100)))
        Me.GridDepartEdit.AllowUserToDeleteRows = False
        Me.GridDepartEdit.AllowUserToAddRows = False
        Me.GridDepartEdit.AllowUserToResizeRows = False
    End Sub
    ''' <summary>
    ''' Counts unsaved items with a check-only pass. When there are any, Yes saves before closing,
    ''' No closes without saving, and Cancel keeps the form open. A failed check returns -1, which
    ''' is not above zero, so closing then goes ahead without asking.
    ''' </summary>
    Private Sub PhoneNameEdit_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Select Case Me.Save_ChangeData("CheckOnly")
            Case Is > 0
                Select Case MessageBox.Show("変更箇所を保存してから終了しますか？", "終了確認", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                    Case Windows.Forms.DialogResult.Cancel
                        e.Cancel = True
                        Exit Sub
                    Case Windows.Forms.DialogResult.Yes
                        ' 保存してから続行
                    Case Else
                        Exit Sub
                End Select
                Call Me.Save_ChangeData()
        End Select
    End Sub
    ''' <summary>
    ''' Passes the form and scale to All_UNload through Local_Unload and closes the column-name
    ''' dialog if it is still open. It also closes the preview and clears this form's shared
    ''' reference in MainProc.
    ''' </summary>
    Private Sub Me_FormClosed(sender As System.Object, e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Local_Unload()
        If Me.IsMyDialogShowing Then
            MyDialog.Close()
        End If

        MainProc.cPhoneNamePreview?.Close()
        MainProc.cPhoneNameEdit = Nothing

    End Sub
    '----------------------------------------------------------------------------------
    '   Local Unload
    '----------------------------------------------------------------------------------
    Public Sub Local_Unload()
        Dim lClass As New DevClassLib.ClassCommon
        ' A left edge between -1 and -99 is stored as 0; positions farther to the left are kept as
        ' they are.
        If Me.Left < 0 AndAlso Me.Left > -100 Then Me.Left = 0
        lClass.All_UNload(Me, R_scale, "", "", 0, 0, 0, 0, 0, 0, "")
    End Sub
    '----------------------------------------------------------------------------------
    '   Grid 表示
    '----------------------------------------------------------------------------------
    Private Sub MeisaiGrid_Disp(ByVal w_syori As String)
        Dim wNowDisp As String
        Dim wNowDispEx As String
        Dim i As Integer
        Dim wScaleRate As Double

        wScaleRate = Val(Me.R_scale) / 100

        If w_syori = "On" Then
            ' Hidden while the columns are rebuilt and shown again at the end.
            Me.MeisaiGridView.Visible = False

            Me.MeisaiGridView.AllowUserToDeleteRows = False
            Me.MeisaiGridView.Columns.Clear()
            Me.MeisaiGridView.Rows.Clear()

            Me.MeisaiGridView.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            Me.MeisaiGridView.RowHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.True
            Me.MeisaiGridView.RowHeadersVisible = False

            Me.MeisaiGridView.EnableHeadersVisualStyles = False
            Me.MeisaiGridView.ColumnCount = COLUMN_COUNT  ' 項目数
            ' Column Title
            For i = 1 To Me.wList_Cnt
                If MeisaiCol_Use(i) = 1 Then

                    MeisaiGridView.Columns(MeisaiCol_Pos(i) - 1).Width = CInt(MeisaiCol_Width(i) * wScaleRate)

                    MeisaiGridView.Columns(MeisaiCol_Pos(i) - 1).HeaderText = MeisaiCol_Title(i)
                    ' The column of the first configured entry gets the grey control background.
                    If i = 1 Then
                        MeisaiGridView.Columns(MeisaiCol_Pos(i) - 1).DefaultCellStyle.BackColor = SystemColors.Control
                    End If
                    ' Alignment codes 16, 32 and 64 select left, centre and right; any other code
                    ' leaves the default alignment.
                    Select Case MeisaiCol_Alignment(i)
                        Case 16
                            MeisaiGridView.Columns(MeisaiCol_Pos(i) - 1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                        Case 32
                            MeisaiGridView.Columns(MeisaiCol_Pos(i) - 1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                        Case 64
                            MeisaiGridView.Columns(MeisaiCol_Pos(i) - 1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    End Select

                    ' Editability and maximum length are looked up by position, the index under
                    ' which DataIn_List stored them. A length of 0 or less leaves the cell
                    ' unlimited, and lengths 1 and 3 also steer the paste and delete handlers.
                    If Me.MeisaiCol_InputYesNo(MeisaiCol_Pos(i)) = 1 Then
                        MeisaiGridView.Columns(MeisaiCol_Pos(i) - 1).ReadOnly = False
                    Else
                        MeisaiGridView.Columns(MeisaiCol_Pos(i) - 1).ReadOnly = True
                    End If
                    If Me.MeisaiCol_Length(MeisaiCol_Pos(i)) > 0 Then
                        DirectCast(Me.MeisaiGridView.Columns(MeisaiCol_Pos(i) - 1), DataGridViewTextBoxColumn).MaxInputLength = Me.MeisaiCol_Length(MeisaiCol_Pos(i))
                    End If

                End If
            Next
            Me.MeisaiGridView.Font = New System.Drawing.Font(Me.MeisaiGrid_FontName, CSng(Me.MeisaiGrid_FontSize * (Val(Me.R_scale) / 100)))
            Me.MeisaiGridView.AllowUserToDeleteRows = False
            Me.MeisaiGridView.AllowUserToAddRows = False
            Me.MeisaiGridView.AllowUserToResizeRows = False
            Me.MeisaiGridView.MultiSelect = True
        End If


        ' One row per item. The No column shows the 1-based item number, and DataSave maps each
        ' row back to its item through this value rather than the row index.
        MeisaiGridView.RowCount = PhoneNameConfig_UBound + 1
        For i = 0 To PhoneNameConfig_UBound

            MeisaiGridView.Rows(i).Height = CInt(Me.MeisaiGrid_RowHeight * wScaleRate)

            MeisaiGridView(COL_No, i).Value = 1 + i
            MeisaiGridView(COL_Title, i).Value = PhoneNameConfig(i).M90_yobi1
            MeisaiGridView(COL_Width, i).Value = PhoneNameConfig(i).M90_yobi2

            wNowDisp = ""
            wNowDispEx = ""
            ' Lists 0 to 3 take position and Excel column from PhoneNameConfig, the Excel field
            ' being two above the position field (26/28, 22/24, 10/12, 18/20). Department layouts
            ' 4 to 18 take position from PhoneName2Config fields 4, 7, 10 … 46, three apart, and
            ' leave Excel blank. List 6 (layout 3), for example, reads field 10.
            Select Case RadioButton_List
                Case 0 ' 50音
                    wNowDisp = PhoneNameConfig(i).M90_yobi26
                    wNowDispEx = PhoneNameConfig(i).M90_yobi28 ' Excel出力
                Case 1 ' Person
                    wNowDisp = PhoneNameConfig(i).M90_yobi22
                    wNowDispEx = PhoneNameConfig(i).M90_yobi24 ' Excel出力
                Case 2 ' Disp
                    wNowDisp = PhoneNameConfig(i).M90_yobi10
                    wNowDispEx = PhoneNameConfig(i).M90_yobi12 ' Excel出力
                Case 3 ' ADMIN
                    wNowDisp = PhoneNameConfig(i).M90_yobi18
                    wNowDispEx = PhoneNameConfig(i).M90_yobi20 ' Excel出力
                Case 4 ' 部門 1
                    wNowDisp = PhoneName2Config(i).M90_yobi4
                Case 5 ' 部門 2
                    wNowDisp = PhoneName2Config(i).M90_yobi7
                Case 6 ' 部門 3
                    wNowDisp = PhoneName2Config(i).M90_yobi10
                Case 7 ' 部門 4
                    wNowDisp = PhoneName2Config(i).M90_yobi13
                Case 8 ' 部門 5
                    wNowDisp = PhoneName2Config(i).M90_yobi16
                Case 9 ' 部門 6
                    wNowDisp = PhoneName2Config(i).M90_yobi19
                Case 10 ' 部門 7
                    wNowDisp = PhoneName2Config(i).M90_yobi22
                Case 11 ' 部門 8
                    wNowDisp = PhoneName2Config(i).M90_yobi25
                Case 12 ' 部門 9
                    wNowDisp = PhoneName2Config(i).M90_yobi28
                Case 13 ' 部門 10
                    wNowDisp = PhoneName2Config(i).M90_yobi31
                Case 14 ' 部門 11
                    wNowDisp = PhoneName2Config(i).M90_yobi34
                Case 15 ' 部門 12
                    wNowDisp = PhoneName2Config(i).M90_yobi37
                Case 16 ' 部門 13
                    wNowDisp = PhoneName2Config(i).M90_yobi40
                Case 17 ' 部門 14
                    wNowDisp = PhoneName2Config(i).M90_yobi43
                Case 18 ' 部門 15
                    wNowDisp = PhoneName2Config(i).M90_yobi46
            End Select
            MeisaiGridView(COL_Pos, i).Value = wNowDisp
            MeisaiGridView(COL_ExcelCol, i).Value = wNowDispEx
        Next

        If w_syori = "On" Then Me.MeisaiGridView.Visible = True

        ' 複数行の場合に、改行して表示する設定
        MeisaiGridView.DefaultCellStyle.WrapMode = DataGridViewTriState.True
        ' Wrapped text, with rows auto-sized to the displayed cells, lets titles that span several
        ' lines show in full.
        MeisaiGridView.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.DisplayedCellsExceptHeaders
        ' Leaves no current cell after the grid is filled.
        MeisaiGridView.CurrentCell = Nothing
    End Sub
    '----------------------------------------------------------------------------------
    '----------------------------------------------------------------------------------
    Private Sub MeisaiGrid_ScalingChange()
        ' スケーリング変更

        Dim i As Integer
        Dim wScaleRate As Double
        wScaleRate = Val(Me.R_scale) / 100
        For i = 1 To Me.wList_Cnt
            If MeisaiCol_Use(i) = 1 Then

                Me.MeisaiGridView.Columns(MeisaiCol_Pos(i) - 1).Width = CInt(MeisaiCol_Width(i) * wScaleRate)


            End If
        Next
        Me.MeisaiGridView.Font = New System.Drawing.Font(Me.MeisaiGrid_FontName, CSng(Me.MeisaiGrid_FontSize * wScaleRate))
        For i = 0 To Me.MeisaiGridView.RowCount - 1
            Me.MeisaiGridView.Rows(i).Height = CInt(Me.MeisaiGrid_RowHeight * wScaleRate)

        Next


        ' カスタマイズ対象
        GridDepartEdit.Columns(Me.COL_DP_No).Width = CInt(Me.COLWIDTH_No * (Val(Me.R_scale) / 100))
        GridDepartEdit.Columns(Me.COL_DP_Name).Width = CInt(Me.COLWIDTH_Name * (Val(Me.R_scale) / 100))
        GridDepartEdit.Columns(Me.COL_DP_Pass).Width = CInt(Me.COLWIDTH_Pass * (Val(Me.R_scale) / 100))
        GridDepartEdit.Columns(Me.COL_DP_SetNo).Width = CInt(Me.COLWIDTH_SetNo * (Val(Me.R_scale) / 100))
        Me.GridDepartEdit.Font = New System.Drawing.Font(Me.MeisaiGrid_FontName, CSng(Me.MeisaiGrid_FontSize * wScaleRate))
        For i = 0 To Me.GridDepartEdit.RowCount - 1
            Me.GridDepartEdit.Rows(i).Height = CInt(Me.MeisaiGrid_RowHeight * wScaleRate)
        Next
    End Sub
    ''' <summary>
    ''' Turns the input method on for columns whose input mode is 0 and off for all others, looked
    ''' up by column index plus one.
    ''' </summary>
    Private Sub MeisaiGridView1_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles MeisaiGridView.CellEnter
        Dim Mydgv As DataGridView = CType(sender, DataGridView)
        Dim wrow As DataGridViewRow = Mydgv.Rows(e.RowIndex)
        Dim wCell As DataGridViewCell = wrow.Cells(e.ColumnIndex)
        If MeisaiCol_inputMode(e.ColumnIndex + 1) = 0 Then
            Me.MeisaiGridView.ImeMode = ImeMode.[On]
        Else
            Me.MeisaiGridView.ImeMode = ImeMode.Off
        End If
    End Sub
    ''' <summary>
    ''' A left click on the Excel column opens Dialog1 near the mouse pointer without blocking the
    ''' form and remembers the clicked cell; MyDialog_FormClosed handles the result. Department
    ''' layouts have no Excel column, so there the click only shows a notice. Title-column clicks
    ''' fall into an empty case and do nothing.
    ''' </summary>
    Private Sub MeisaiGridView_CellMouseClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles MeisaiGridView.CellMouseClick
        If e.Button = MouseButtons.Left Then
            If e.RowIndex >= 0 Then
                Select Case e.ColumnIndex
                    Case Me.COL_Title
                    Case Me.COL_ExcelCol
                        ' 「列名」列をクリックした
                        If Me.RadioButton_List >= 4 Then
                            ' 部門設定
                            Call MessageBox.Show("「部門一覧入力」ではExcel出力列の設定は未使用です。", "列名設定", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If
                        Dim Mydgv As DataGridView = CType(sender, DataGridView)
                        Dim wrow As DataGridViewRow = Mydgv.Rows(e.RowIndex)
                        Dim wCell As DataGridViewCell = wrow.Cells(e.ColumnIndex)
                        Dim wRowIndex = CInt(Me.MeisaiGridView.Rows(e.RowIndex).Cells(COL_No).Value) - 1 ' No

                        Dim cursorX As Integer = Windows.Forms.Cursor.Position.X
                        Dim cursorY As Integer = Windows.Forms.Cursor.Position.Y
                        ' One dialog at a time: while one is open, further clicks are ignored
                        ' until its FormClosed handler clears the flag.
                        If IsMyDialogShowing = False Then
                            RowIndex = e.RowIndex
                            ColIndex = e.ColumnIndex
                            IsMyDialogShowing = True
                            MyDialog = New Dialog1("COLUMN_NameEdit", False, "", cursorX, cursorY)
                            AddHandler MyDialog.FormClosed, AddressOf Me.MyDialog_FormClosed
                            MyDialog.Show()
                        End If
                        Exit Sub
                End Select
            End If
        End If
    End Sub
    Private Sub MeisaiGridView_CellValidating(ByVal sender As Object, ByVal e As DataGridViewCellValidatingEventArgs) Handles MeisaiGridView.CellValidating
    End Sub
    ''' <summary>
    ''' Ctrl+C arrives as character code 3 and Ctrl+V as 22. The grid's own Ctrl+C does the copying;
    ''' this handler only records the top-left selected cell. Pasting is done here so values can be
    ''' adjusted per column and written back to the configuration.
    ''' </summary>
    Private Sub MeisaiGridView_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MeisaiGridView.KeyPress
        Select Case Asc(e.KeyChar)
            Case 3 ' Ctrl+C
                Me.startRowIndex = Me.MeisaiGridView.CurrentCell.RowIndex
                Me.startColIndex = Me.MeisaiGridView.CurrentCell.ColumnIndex
                Call Me.Get_LeftCol(startRowIndex, startColIndex)
            Case 22 ' Ctrl+V
                ' More than one selected cell turns on copyMode, which limits the paste to the
                ' selected block. A single selected cell lets clipboard data run right and down
                ' until the grid ends.
                Dim selectionCount As Integer = Me.MeisaiGridView.SelectedCells.Count
                Dim copyMode As String = "Off"
                If selectionCount > 1 Then copyMode = "On"
                Me.insertRowIndex = Me.MeisaiGridView.CurrentCell.RowIndex
                Me.insertColIndex = Me.MeisaiGridView.CurrentCell.ColumnIndex
                Call Me.Get_LeftCol(insertRowIndex, insertColIndex)
                ' 貼り付け先の先頭セル番号を保持
                Dim insertStartCol As Integer = insertColIndex
                Dim InsertStartRow As Integer = insertRowIndex
                ' Treats the current cell as the right-hand end of the selection. With columns 2
                ' to 4 selected and the current cell in column 4, copyColCount is 3, and six
                ' selected cells give pasteRows 2.
                Dim copyColCount As Integer = Me.MeisaiGridView.CurrentCell.ColumnIndex - insertColIndex + 1
                If Not Me.MeisaiGridView.CurrentCell Is Nothing Then
                    pasteText = Clipboard.GetText
                    If Not String.IsNullOrEmpty(pasteText) Then
                        ' CRLF and lone CR breaks become LF and trailing breaks are dropped, so
                        ' copied text ending in a newline adds no empty row.
                        pasteText = pasteText.Replace(vbCrLf, ControlChars.Lf)
                        pasteText = pasteText.Replace(vbCr, ControlChars.Lf)
                        pasteText = pasteText.TrimEnd(ControlChars.Lf)
                        Dim cliparr() As String = pasteText.Split(ControlChars.Lf)
                        ReDim TargetRows(Me.PhoneNameConfig_UBound)
                        Dim OverRows As Integer
                        Dim pasteRows As Integer = CInt(selectionCount / copyColCount)
                        Dim wFor = pasteRows
                        If wFor < 1 Then wFor = 1
                        Dim wAmari As Integer = 0
                        Dim wOver As Integer = 0
                        Dim ColExte As Integer = 0
                        Dim PasteMode As String = "Off"
                        ' With several clipboard lines, wFor is how many times the block repeats
                        ' to cover the selected rows. Six rows and 2 lines give 3 passes. Five
                        ' rows and 2 lines give 2 + 1 = 3 passes, and the row limit stops the
                        ' third pass after one line. A single line repeats once per selected row.
                        If cliparr.Length > 1 Then
                            wAmari = wFor Mod cliparr.Length
                            wFor \= cliparr.Length
                            wFor += wAmari
                        End If
                        ' When the selection is wider than the clipboard's first line, the block
                        ' is pasted once per selected column. Each pass restarts at the first row,
                        ' and ColExte moves one column right; it starts at 0 because it is raised
                        ' before use. A single copied column therefore fills every selected
                        ' column.
                        If copyColCount > cliparr(0).Split(ControlChars.Tab).Length Then
                            PasteMode = "On"
                            ColExte = -1
                            wFor = copyColCount
                        End If
                        Dim wGrid As DataGridView = CType(sender, DataGridView)
                        For i As Integer = 0 To wFor - 1
                            If PasteMode = "On" Then
                                insertRowIndex = InsertStartRow
                                ColExte += 1
                            End If

                            For Each clipText As String In cliparr
                                ' Stops at the last grid row and, in copyMode, after the last
                                ' selected row.
                                If insertRowIndex >= Me.MeisaiGridView.RowCount Then
                                    Exit For
                                ElseIf copyMode = "On" AndAlso insertRowIndex >= InsertStartRow + pasteRows Then
                                    Exit For
                                End If
                                Dim SpsData() As String
                                Dim w As Integer
                                SpsData = clipText.Split(ControlChars.Tab)
                                For h As Integer = 0 To SpsData.Length - 1
                                    ' Skips data for columns past the grid's end or, in copyMode,
                                    ' past the selection's right edge.
                                    If insertColIndex + h + ColExte >= Me.MeisaiGridView.Columns.Count Then
                                        Exit For
                                    ElseIf copyMode = "On" AndAlso insertColIndex + h + ColExte >= insertStartCol + copyColCount Then
                                        Exit For
                                    End If
                                    ' Read-only columns keep their value even when the clipboard
                                    ' has data for them.
                                    If Not Me.MeisaiGridView.Columns(insertColIndex + h + ColExte).ReadOnly Then
                                        Dim wCell As DataGridViewTextBoxCell = DirectCast(wGrid.Rows(insertRowIndex).Cells(insertColIndex + h + ColExte), DataGridViewTextBoxCell)
                                        ' One-character cells accept only "1"; anything else
                                        ' pasted becomes "0". In three-character cells a pasted
                                        ' "0" becomes "50" for a "Length" column and "999"
                                        ' otherwise. Other values go in unchanged.
                                        If wCell.MaxInputLength = 1 Then
                                            If SpsData(h) = "1" Then
                                                MeisaiGridView(insertColIndex + h + ColExte, insertRowIndex).Value = SpsData(h)
                                            Else
                                                MeisaiGridView(insertColIndex + h + ColExte, insertRowIndex).Value = "0"
                                            End If
                                        ElseIf wCell.MaxInputLength = 3 Then
                                            If SpsData(h) = "0" Then
                                                If MeisaiCol_Type(insertColIndex + h + ColExte + 1) = "Length" Then
                                                    MeisaiGridView(insertColIndex + h + ColExte, insertRowIndex).Value = "50"
                                                Else
                                                    MeisaiGridView(insertColIndex + h + ColExte, insertRowIndex).Value = "999"
                                                End If
                                            Else
                                                MeisaiGridView(insertColIndex + h + ColExte, insertRowIndex).Value = SpsData(h)
                                            End If
                                        Else
                                            MeisaiGridView(insertColIndex + h + ColExte, insertRowIndex).Value = SpsData(h)
                                        End If
                                    End If
                                Next
                                ' Marks the row even if every column in it was read-only; DataSave
                                ' then simply writes the same values again.
                                Me.TargetRows(insertRowIndex) = -1
                                insertRowIndex += 1
                            Next
                        Next
                        ' Writes the pasted rows to the working arrays, notifies an open preview
                        ' and returns the current cell to the paste start.
                        Call Me.DataSave(Me.TargetRows)
                        MainProc.cPhoneNamePreview?.NotifyProcess(Me.Name, "ValueChange", Me.RadioButton_List, "")
                        Me.MeisaiGridView.CurrentCell = Me.MeisaiGridView(insertStartCol, InsertStartRow)
                    End If
                End If

        End Select
    End Sub
    ''' <summary>
    ''' Back or Delete resets each selected editable cell to a default rather than emptying it.
    ''' One-character cells get "0", three-character cells get "50" or "999" depending on column
    ''' type, and any other length gets "100". The affected rows are then saved and the preview
    ''' notified.
    ''' </summary>
    Private Sub MeisaiGridView_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MeisaiGridView.KeyUp
        Dim myKeyCode As Keys = e.KeyCode
        Select Case e.KeyCode
            Case Keys.Back, Keys.Delete
                startRowIndex = Me.MeisaiGridView.CurrentCell.RowIndex
                startColIndex = Me.MeisaiGridView.CurrentCell.ColumnIndex
                Call Me.Get_LeftCol(startRowIndex, startColIndex)
                ReDim TargetRows(Me.PhoneNameConfig_UBound)
                For Each w_Mycell As DataGridViewCell In Me.MeisaiGridView.SelectedCells
                    Dim wGrid As DataGridView = CType(sender, DataGridView)
                    Dim wCell As DataGridViewTextBoxCell = DirectCast(wGrid.Rows(w_Mycell.RowIndex).Cells(w_Mycell.ColumnIndex), DataGridViewTextBoxCell)
                    If Not Me.MeisaiGridView.Columns(w_Mycell.ColumnIndex).ReadOnly Then
                        If wCell.MaxInputLength = 1 Then
                            MeisaiGridView(w_Mycell.ColumnIndex, w_Mycell.RowIndex).Value = "0"
                        ElseIf wCell.MaxInputLength = 3 Then
                            If MeisaiCol_Type(w_Mycell.ColumnIndex + 1) = "Length" Then
                                MeisaiGridView(w_Mycell.ColumnIndex, w_Mycell.RowIndex).Value = "50"
                            Else
                                MeisaiGridView(w_Mycell.ColumnIndex, w_Mycell.RowIndex).Value = "999"
                            End If
                        Else
                            MeisaiGridView(w_Mycell.ColumnIndex, w_Mycell.RowIndex).Value = "100"
                        End If
                        Me.TargetRows(w_Mycell.RowIndex) = -1
                    End If
                Next
                Call Me.DataSave(Me.TargetRows)
                MainProc.cPhoneNamePreview?.NotifyProcess(Me.Name, "ValueChange", Me.RadioButton_List, "")
                Me.MeisaiGridView.CurrentCell = Me.MeisaiGridView(startColIndex, startRowIndex)
        End Select
    End Sub
    ''' <summary>
    ''' Puts the row index in the grid's Tag when the press lands on the header or a cell of a row
    ''' that was already selected. MouseUp then deselects that row, so clicking a selected row
    ''' toggles it off. Right-button releases leave the selection as it is.
    ''' </summary>
    Private Sub MeisaiGridView_MouseDown(sender As Object, e As MouseEventArgs) Handles MeisaiGridView.MouseDown
        Dim ht As Object = sender.HitTest(e.X, e.Y)
        sender.Tag = Nothing

        If ht.Type = DataGridViewHitTestType.RowHeader OrElse
            ht.Type = DataGridViewHitTestType.Cell Then

            If sender.Rows(ht.RowIndex).Selected Then
                sender.Tag = ht.RowIndex
            End If
        End If
    End Sub


    Private Sub MeisaiGridView_MouseUp(sender As Object, e As MouseEventArgs) Handles MeisaiGridView.MouseUp
        If TypeOf sender.Tag Is Integer AndAlso
            e.Button <> MouseButtons.Right Then

            sender.Rows(CInt(sender.Tag)).Selected = False

            MeisaiGridView.CurrentCell = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Checks the current cell of a changed row with IsValidationError. A refused value shows an
    ''' error and cancels the move. An accepted one is saved through DataSave for that row alone,
    ''' followed by a preview notification. TargetRows is indexed by grid row; DataSave maps that
    ''' row to its item.
    ''' </summary>
    Private Sub MeisaiGridView_RowValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles MeisaiGridView.RowValidating
        Dim wGridView As DataGridView = CType(sender, DataGridView)
        Dim wCell As DataGridViewCell = wGridView.Rows(e.RowIndex).Cells(e.ColumnIndex)
        Dim wCellTexBox As DataGridViewTextBoxCell = DirectCast(wGridView.Rows(e.RowIndex).Cells(e.ColumnIndex), DataGridViewTextBoxCell)
        If e.RowIndex <> wGridView.NewRowIndex Then
            'newCellがDirty状態の時だけ、検証を行う
            If wGridView.IsCurrentRowDirty OrElse RowEdited Then
                Dim wRowIndex = CInt(Me.MeisaiGridView.Rows(e.RowIndex).Cells(COL_No).Value) - 1 ' No
                Dim newValue As String
                Dim textError As String = ""
                ReDim TargetRows(Me.PhoneNameConfig_UBound)
                TargetRows(e.RowIndex) = -1

                ' Read-only cells are never checked, but the row is still saved.
                If Not wCell.ReadOnly Then
                    newValue = If(wCell.Value Is Nothing, "", wCell.Value.ToString())
                    If IsValidationError(wCellTexBox.MaxInputLength, newValue, e.ColumnIndex, textError) = True Then
                        MessageBox.Show(textError, "入力エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        wCell.Selected = True
                        '(2)エラーの時はキャンセル
                        e.Cancel = True
                        If RowEdited Then wCell.Value = EditStartValue
                    End If
                End If
                If Not e.Cancel Then Call Me.DataSave(Me.TargetRows)
                If Not e.Cancel Then MainProc.cPhoneNamePreview?.NotifyProcess(Me.Name, "ValueChange", Me.RadioButton_List, "")
                ' On the ordinary validation path the current cell goes straight back into edit
                ' mode, whether or not the value was accepted.
                If Not RowEdited Then Me.MeisaiGridView.BeginEdit(True)
            End If
        End If
    End Sub

    ' Mono raises no RowValidating and its IsCurrentRowDirty misses committed edits, so a cell whose
    ' edit ended changed is validated and saved here (the grid is moving on, so no edit is restarted and
    ' a refused value is put back to the value from before the edit).
    Private EditStartValue As String = ""
    Private RowEdited As Boolean = False
    Private Sub MeisaiGridView_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles MeisaiGridView.CellBeginEdit
        ' Captures the cell text before editing, for the comparison in CellEndEdit and for
        ' restoring a refused value.
        EditStartValue = CStr(MeisaiGridView(e.ColumnIndex, e.RowIndex).Value)
    End Sub
    Private Sub MeisaiGridView_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles MeisaiGridView.CellEndEdit
        ' Equal text before and after means nothing to validate. The flag is cleared after the
        ' call, so later RowValidating events take the ordinary path.
        RowEdited = CStr(MeisaiGridView(e.ColumnIndex, e.RowIndex).Value) <> EditStartValue
        If RowEdited Then MeisaiGridView_RowValidating(sender, New DataGridViewCellCancelEventArgs(e.ColumnIndex, e.RowIndex))
        RowEdited = False
    End Sub

    ''' <summary>
    ''' Sorts width and position numerically through Val, so "100" follows "99" instead of coming
    ''' before "2". Blank or non-numeric cells count as 0, and other columns keep the grid's text
    ''' order.
    ''' </summary>
    Private Sub MeisaiGridView_SortCompare(sender As Object, e As DataGridViewSortCompareEventArgs) Handles MeisaiGridView.SortCompare
        Select Case e.Column.Index
            Case COL_Width, COL_Pos
                e.SortResult = Val(Convert.ToString(e.CellValue1)).CompareTo(Val(Convert.ToString(e.CellValue2)))
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Finds the top-left corner of the selected block containing the given cell and returns it
    ''' through both ByRef arguments. It walks diagonally up-left while cells are selected, then
    ''' left along the row, then up the column. With rows 2 to 4 and columns 1 to 3 selected, a
    ''' start at column 3 row 4 stops at column 1 row 2.
    ''' </summary>
    Private Sub Get_LeftCol(ByRef RowIndex As Integer, ByRef ColIndex As Integer)
        Do While 0 <= ColIndex And 0 <= RowIndex And Me.MeisaiGridView(ColIndex, RowIndex).Selected
            ColIndex -= 1
            RowIndex -= 1
            ' VB's And evaluates every operand, so the loop condition alone would index the grid
            ' at -1; this exit leaves the loop first. The upward walk below needs the same exit,
            ' while the leftward walk uses AndAlso.
            If ColIndex < 0 Or RowIndex < 0 Then Exit Do
        Loop
        ColIndex += 1
        RowIndex += 1
        If Not ColIndex = 0 And Me.MeisaiGridView(ColIndex, RowIndex).Selected Then
            ColIndex -= 1
            Do While 0 <= ColIndex AndAlso Me.MeisaiGridView(ColIndex, RowIndex).Selected
                ColIndex -= 1
            Loop
            ColIndex += 1
        End If
        If Not RowIndex = 0 And Me.MeisaiGridView(ColIndex, RowIndex).Selected Then
            RowIndex -= 1
            Do While 0 <= RowIndex And Me.MeisaiGridView(ColIndex, RowIndex).Selected
                RowIndex -= 1
                If RowIndex < 0 Then Exit Do
            Loop
            RowIndex += 1
        End If
    End Sub
    ''' <summary>
    ''' For each row marked -1, finds the item's record through the No column, writes every editable
    ''' cell into it and stores it back. Title goes to field 1, width to field 2, and position to
    ''' the current list's field, mirroring MeisaiGrid_Disp. Excel column cells are skipped; the
    ''' dialog handler and BtnExcelColCreate_Click write that field directly.
    ''' </summary>
    Private Sub DataSave(ByVal TargetRows() As Integer)
        Dim NameRow_Work As DevClassLib.ClassConfig.TYPE_Config
        Dim w_string As String
        Dim Name2Row_Work As DevClassLib.ClassConfig.TYPE_Config
        Name2Row_Work = New DevClassLib.ClassConfig.TYPE_Config
        For i As Integer = 0 To PhoneNameConfig_UBound
            If TargetRows(i) = -1 Then
                Dim PhoneNo As Integer = CInt(Me.MeisaiGridView.Rows(i).Cells(COL_No).Value) - 1 'No
                NameRow_Work = PhoneNameConfig(PhoneNo)
                ' Department layouts write to the PhoneName2 record with the same index. For lists
                ' 0 to 3 that record is neither read nor stored.
                If Me.RadioButton_List >= 4 Then Name2Row_Work = PhoneName2Config(PhoneNo)

                For Each w_Mycell As DataGridViewCell In Me.MeisaiGridView.Rows(i).Cells
                    If w_Mycell.ReadOnly Then Continue For

                    w_string = If(w_Mycell.Value Is Nothing, "", w_Mycell.Value.ToString)
                    Select Case w_Mycell.ColumnIndex
                        Case COL_ExcelCol
                        Case COL_Title
                            NameRow_Work.M90_yobi1 = w_string
                        Case COL_Width
                            NameRow_Work.M90_yobi2 = w_string
                        Case COL_Pos '表示にする
                            Select Case Me.RadioButton_List
                                Case 0 ' 50音
                                    NameRow_Work.M90_yobi26 = w_string
                                Case 1 ' Person
                                    NameRow_Work.M90_yobi22 = w_string
                                Case 2 ' Disp
                                    NameRow_Work.M90_yobi10 = w_string
                                Case 3 ' ADMIN
                                    NameRow_Work.M90_yobi18 = w_string

                                Case 4 ' 部門 1
                                    Name2Row_Work.M90_yobi4 = w_string
                                Case 5 ' 部門 2
                                    Name2Row_Work.M90_yobi7 = w_string
                                Case 6 ' 部門 3
                                    Name2Row_Work.M90_yobi10 = w_string
                                Case 7 ' 部門 4
                                    Name2Row_Work.M90_yobi13 = w_string
                                Case 8 ' 部門 5
                                    Name2Row_Work.M90_yobi16 = w_string
                                Case 9 ' 部門 6
                                    Name2Row_Work.M90_yobi19 = w_string
                                Case 10 ' 部門 7
                                    Name2Row_Work.M90_yobi22 = w_string
                                Case 11 ' 部門 8
                                    Name2Row_Work.M90_yobi25 = w_string
                                Case 12 ' 部門 9
                                    Name2Row_Work.M90_yobi28 = w_string
                                Case 13 ' 部門 10
                                    Name2Row_Work.M90_yobi31 = w_string
                                Case 14 ' 部門 11
                                    Name2Row_Work.M90_yobi34 = w_string
                                Case 15 ' 部門 12
                                    Name2Row_Work.M90_yobi37 = w_string
                                Case 16 ' 部門 13
                                    Name2Row_Work.M90_yobi40 = w_string
                                Case 17 ' 部門 14
                                    Name2Row_Work.M90_yobi43 = w_string
                                Case 18 ' 部門 15
                                    Name2Row_Work.M90_yobi46 = w_string
                            End Select

                    End Select
                Next
                ' Both records go back into their arrays after all cells are applied, so the
                ' changes sit in the working arrays that Save_ChangeData compares.
                PhoneNameConfig(PhoneNo) = NameRow_Work
                If Me.RadioButton_List >= 4 Then
                    PhoneName2Config(PhoneNo) = Name2Row_Work
                End If

                Continue For

            End If
        Next


    End Sub
    ''' <summary>
    ''' Returns True, with a message, for a position outside 1 to 654 other than 999, a width
    ''' outside 1 to 65535, or non-numeric text in either column. Titles and Excel columns always
    ''' pass. "700" and "0" are refused as positions, while "999" and "654" are accepted.
    ''' </summary>
    Private Function IsValidationError(ByVal textLength As Integer, ByVal targetText As String, ByVal targetCol As Integer, ByRef errMsg As String) As Boolean
        Dim ret As Boolean = False
        Dim err As Boolean = False
        Dim wVal As Integer
        errMsg = ""
        Select Case targetCol
            Case COL_Pos
                If IsNumeric(targetText) Then
                    wVal = CInt(targetText)
                    If wVal <= 0 OrElse (wVal > 654 AndAlso wVal <> 999) Then
                        err = True
                    End If
                Else
                    err = True
                End If
                If err Then
                    errMsg = "1から654までの数字（または999）を入力してください。"
                    ret = True
                End If
            Case COL_Width
                If IsNumeric(targetText) Then
                    wVal = CInt(targetText)
                    If wVal <= 0 OrElse wVal > 65535 Then
                        err = True
                    End If
                Else
                    err = True
                End If
                If err Then
                    errMsg = "1から65535までの数字を入力してください。"
                    ret = True
                End If
            Case COL_Title
            Case COL_ExcelCol
        End Select
        Return ret
    End Function
    ''' <summary>
    ''' Reads each configuration group this form needs through ClassConfig, one ConfigSelect per
    ''' group name; a result of "NG" leaves that group empty or at defaults. Item groups are copied
    ''' into working arrays next to their snapshots, and the snapshots change only when a save
    ''' updates a record.
    ''' </summary>
    Private Sub Select_Config()

        Dim lClass As New DevClassLib.ClassConfig
        Dim Fcnt As Integer = -1

        ' --------  電話帳データ  -----
        lClass.KeyD_Config.M90_configname = "PhoneName"

        ' GetConfig_Cnt is used as an upper bound, so Fcnt + 1 records are copied. If Fcnt stays
        ' -1, the arrays are empty and Load closes the form.
        If lClass.ConfigSelect(14, lClass.KeyD_Config, "") <> "NG" Then
            Fcnt = lClass.GetConfig_Cnt()
            ReDim wNameConfig(Fcnt)
            For i As Integer = 0 To Fcnt
                wNameConfig(i) = lClass.Get_Back_Config(i)
            Next
        End If
        PhoneNameConfig_UBound = Fcnt
        ReDim PhoneNameConfig(PhoneNameConfig_UBound)
        For i As Integer = 0 To PhoneNameConfig_UBound
            PhoneNameConfig(i) = wNameConfig(i)
        Next
        ' Letter names for ten more columns than the item upper bound. An upper bound of 29 (30
        ' items) gives 39 names, "A" to "AM".
        Me.TargetColumnCount = Fcnt + 10
        ReDim Me.TargetColumnName(Me.TargetColumnCount - 1)
        For i As Integer = 0 To Me.TargetColumnCount - 1
            Me.TargetColumnName(i) = ConvertToLetter(1 + i)

        Next

        ' --------  電話帳データ2 -----
        Fcnt = -1
        lClass.KeyD_Config.M90_configname = "PhoneName2"

        If lClass.ConfigSelect(14, lClass.KeyD_Config, "") <> "NG" Then
            Fcnt = lClass.GetConfig_Cnt()
            ReDim wName2Config(Fcnt)
            For i As Integer = 0 To Fcnt
                wName2Config(i) = lClass.Get_Back_Config(i)
            Next
        End If
        Me.PhoneName2Config_UBound = Fcnt
        ReDim PhoneName2Config(Me.PhoneName2Config_UBound)
        For i As Integer = 0 To Me.PhoneName2Config_UBound
            PhoneName2Config(i) = wName2Config(i)
        Next

        PhonePasswordConfig_Cnt = 0
        ' --------  部門情報  -----
        lClass.KeyD_Config.M90_configname = "PhonePassword"
        If lClass.ConfigSelect(14, lClass.KeyD_Config, "") <> "NG" Then
            ' Here GetRecordCount is used as a count rather than an upper bound, so the array
            ' holds exactly that many records.
            PhonePasswordConfig_Cnt = lClass.GetRecordCount
            ReDim PhonePasswordConfig(PhonePasswordConfig_Cnt - 1)
            For i As Integer = 0 To PhonePasswordConfig_Cnt - 1
                PhonePasswordConfig(i) = lClass.Get_Back_Config(i)
            Next
        End If


        DepartPass_Cnt = 0
        ' Each password record stores fifteen departments as triples starting at field 4:
        ' password, name, layout number. Department k uses fields 4+3k, 5+3k and 6+3k, so k = 14
        ' uses fields 46 to 48. Layout numbers pass through Val, so blank text becomes 0, meaning
        ' no layout.
        If Me.PhonePasswordConfig_Cnt >= 1 Then


            Dim SetNo As Integer

            Me.DepartPass_Cnt = 15
            ReDim Me.DepartPass(Me.DepartPass_Cnt - 1)
            With PhonePasswordConfig(0)

                Me.DepartPass(0).Password = .M90_yobi4.Trim
                Me.DepartPass(0).DepartName = .M90_yobi5.Trim
                SetNo = CInt(Val(.M90_yobi6))
                Me.DepartPass(0).SetNo = SetNo

                Me.DepartPass(1).Password = .M90_yobi7.Trim
                Me.DepartPass(1).DepartName = .M90_yobi8.Trim
                SetNo = CInt(Val(.M90_yobi9))
                Me.DepartPass(1).SetNo = SetNo

                Me.DepartPass(2).Password = .M90_yobi10.Trim
                Me.DepartPass(2).DepartName = .M90_yobi11.Trim
                SetNo = CInt(Val(.M90_yobi12))
                Me.DepartPass(2).SetNo = SetNo

                Me.DepartPass(3).Password = .M90_yobi13.Trim
                Me.DepartPass(3).DepartName = .M90_yobi14.Trim
                SetNo = CInt(Val(.M90_yobi15))
                Me.DepartPass(3).SetNo = SetNo

                Me.DepartPass(4).Password = .M90_yobi16.Trim
                Me.DepartPass(4).DepartName = .M90_yobi17.Trim
                SetNo = CInt(Val(.M90_yobi18))
                Me.DepartPass(4).SetNo = SetNo

                Me.DepartPass(5).Password = .M90_yobi19.Trim
                Me.DepartPass(5).DepartName = .M90_yobi20.Trim
                SetNo = CInt(Val(.M90_yobi21))
                Me.DepartPass(5).SetNo = SetNo

                Me.DepartPass(6).Password = .M90_yobi22.Trim
                Me.DepartPass(6).DepartName = .M90_yobi23.Trim
                SetNo = CInt(Val(.M90_yobi24))
                Me.DepartPass(6).SetNo = SetNo

                Me.DepartPass(7).Password = .M90_yobi25.Trim
                Me.DepartPass(7).DepartName = .M90_yobi26.Trim
                SetNo = CInt(Val(.M90_yobi27))
                Me.DepartPass(7).SetNo = SetNo

                Me.DepartPass(8).Password = .M90_yobi28.Trim
                Me.DepartPass(8).DepartName = .M90_yobi29.Trim
                SetNo = CInt(Val(.M90_yobi30))
                Me.DepartPass(8).SetNo = SetNo

                Me.DepartPass(9).Password = .M90_yobi31.Trim
                Me.DepartPass(9).DepartName = .M90_yobi32.Trim
                SetNo = CInt(Val(.M90_yobi33))
                Me.DepartPass(9).SetNo = SetNo

                Me.DepartPass(10).Password = .M90_yobi34.Trim
                Me.DepartPass(10).DepartName = .M90_yobi35.Trim
                SetNo = CInt(Val(.M90_yobi36))
                Me.DepartPass(10).SetNo = SetNo

                Me.DepartPass(11).Password = .M90_yobi37.Trim
                Me.DepartPass(11).DepartName = .M90_yobi38.Trim
                SetNo = CInt(Val(.M90_yobi39))
                Me.DepartPass(11).SetNo = SetNo

                Me.DepartPass(12).Password = .M90_yobi40.Trim
                Me.DepartPass(12).DepartName = .M90_yobi41.Trim
                SetNo = CInt(Val(.M90_yobi42))
                Me.DepartPass(12).SetNo = SetNo

                Me.DepartPass(13).Password = .M90_yobi43.Trim
                Me.DepartPass(13).DepartName = .M90_yobi44.Trim
                SetNo = CInt(Val(.M90_yobi45))
                Me.DepartPass(13).SetNo = SetNo

                Me.DepartPass(14).Password = .M90_yobi46.Trim
                Me.DepartPass(14).DepartName = .M90_yobi47.Trim
                SetNo = CInt(Val(.M90_yobi48))
                Me.DepartPass(14).SetNo = SetNo

            End With
        End If
        ' A second record extends the list to 30, keeping the first fifteen through ReDim
        ' Preserve; records after the second are not unpacked.
        If Me.PhonePasswordConfig_Cnt >= 2 Then

            Dim SetNo As Integer

            Me.DepartPass_Cnt = 30
            ReDim Preserve Me.DepartPass(Me.DepartPass_Cnt - 1)
            With PhonePasswordConfig(1)

                Me.DepartPass(15).Password = .M90_yobi4.Trim
                Me.DepartPass(15).DepartName = .M90_yobi5.Trim
                SetNo = CInt(Val(.M90_yobi6))
                Me.DepartPass(15).SetNo = SetNo

                Me.DepartPass(16).Password = .M90_yobi7.Trim
                Me.DepartPass(16).DepartName = .M90_yobi8.Trim
                SetNo = CInt(Val(.M90_yobi9))
                Me.DepartPass(16).SetNo = SetNo

                Me.DepartPass(17).Password = .M90_yobi10.Trim
                Me.DepartPass(17).DepartName = .M90_yobi11.Trim
                SetNo = CInt(Val(.M90_yobi12))
                Me.DepartPass(17).SetNo = SetNo

                Me.DepartPass(18).Password = .M90_yobi13.Trim
                Me.DepartPass(18).DepartName = .M90_yobi14.Trim
                SetNo = CInt(Val(.M90_yobi15))
                Me.DepartPass(18).SetNo = SetNo

                Me.DepartPass(19).Password = .M90_yobi16.Trim
                Me.DepartPass(19).DepartName = .M90_yobi17.Trim
                SetNo = CInt(Val(.M90_yobi18))
                Me.DepartPass(19).SetNo = SetNo

                Me.DepartPass(20).Password = .M90_yobi19.Trim
                Me.DepartPass(20).DepartName = .M90_yobi20.Trim
                SetNo = CInt(Val(.M90_yobi21))
                Me.DepartPass(20).SetNo = SetNo

                Me.DepartPass(21).Password = .M90_yobi22.Trim
                Me.DepartPass(21).DepartName = .M90_yobi23.Trim
                SetNo = CInt(Val(.M90_yobi24))
                Me.DepartPass(21).SetNo = SetNo

                Me.DepartPass(22).Password = .M90_yobi25.Trim
                Me.DepartPass(22).DepartName = .M90_yobi26.Trim
                SetNo = CInt(Val(.M90_yobi27))
                Me.DepartPass(22).SetNo = SetNo

                Me.DepartPass(23).Password = .M90_yobi28.Trim
                Me.DepartPass(23).DepartName = .M90_yobi29.Trim
                SetNo = CInt(Val(.M90_yobi30))
                Me.DepartPass(23).SetNo = SetNo

                Me.DepartPass(24).Password = .M90_yobi31.Trim
                Me.DepartPass(24).DepartName = .M90_yobi32.Trim
                SetNo = CInt(Val(.M90_yobi33))
                Me.DepartPass(24).SetNo = SetNo

                Me.DepartPass(25).Password = .M90_yobi34.Trim
                Me.DepartPass(25).DepartName = .M90_yobi35.Trim
                SetNo = CInt(Val(.M90_yobi36))
                Me.DepartPass(25).SetNo = SetNo

                Me.DepartPass(26).Password = .M90_yobi37.Trim
                Me.DepartPass(26).DepartName = .M90_yobi38.Trim
                SetNo = CInt(Val(.M90_yobi39))
                Me.DepartPass(26).SetNo = SetNo

                Me.DepartPass(27).Password = .M90_yobi40.Trim
                Me.DepartPass(27).DepartName = .M90_yobi41.Trim
                SetNo = CInt(Val(.M90_yobi42))
                Me.DepartPass(27).SetNo = SetNo

                Me.DepartPass(28).Password = .M90_yobi43.Trim
                Me.DepartPass(28).DepartName = .M90_yobi44.Trim
                SetNo = CInt(Val(.M90_yobi45))
                Me.DepartPass(28).SetNo = SetNo

                Me.DepartPass(29).Password = .M90_yobi46.Trim
                Me.DepartPass(29).DepartName = .M90_yobi47.Trim
                SetNo = CInt(Val(.M90_yobi48))
                Me.DepartPass(29).SetNo = SetNo

            End With
        End If

        ' --------  旧型式設定  -----
        wPhoneNameEdit_Cnt = -1
        lClass.KeyD_Config.M90_configname = "PhoneNameEdit"
        If lClass.ConfigSelect(14, lClass.KeyD_Config, "") <> "NG" Then
            wPhoneNameEdit_Cnt = lClass.GetConfig_Cnt()
            ReDim wPhoneNameEdit(wPhoneNameEdit_Cnt)
            For i As Integer = 0 To wPhoneNameEdit_Cnt
                wPhoneNameEdit(i) = lClass.Get_Back_Config(i)
            Next
        End If
        ' ------------------------------------------------------------------------------
        ' 以下、旧型式 使用チェック
        ' ------------------------------------------------------------------------------
        If wPhoneNameEdit_Cnt >= 0 Then
            With wPhoneNameEdit(0)
                ' 一覧の行数（不足分は初期値を設定）
                If IsNumeric(.M90_yobi1) = False OrElse CInt(.M90_yobi1) <= 0 Then
                    .M90_yobi1 = "25"
                End If
                Me.MeisaiGrid_Items = CInt(.M90_yobi1)

                ' 一覧の行高さ（不足分は初期値を設定）
                If IsNumeric(.M90_yobi2) = False OrElse CInt(.M90_yobi2) <= 0 Then
                    .M90_yobi2 = "21"
                End If
                Me.MeisaiGrid_RowHeight = CInt(.M90_yobi2)

                ' 一覧の文字フォント（不足分は初期値を設定）
                If .M90_yobi3.Trim = "" Then
                    .M90_yobi3 = "Meiryo UI"
                End If
                Me.MeisaiGrid_FontName = .M90_yobi3.Trim
                ' 一覧の文字サイズ（不足分は初期値を設定）
                If IsNumeric(.M90_yobi4) = False OrElse CSng(.M90_yobi4) <= 0.0 Then
                    .M90_yobi4 = "9.75"
                End If
                Me.MeisaiGrid_FontSize = CSng(.M90_yobi4)

                ' 最低高さ
                If IsNumeric(.M90_yobi5) = False OrElse CInt(.M90_yobi5) <= 0 Then
                    .M90_yobi5 = "400"
                End If
                Me.Form_MinHeight = CInt(.M90_yobi5)

                ' 最低幅
                If IsNumeric(.M90_yobi6) = False OrElse CInt(.M90_yobi6) <= 0 Then
                    .M90_yobi6 = "550"
                End If
                Me.Form_MinWidth = CInt(.M90_yobi6)

                ' プレビュー最低高さ
                If IsNumeric(.M90_yobi9) = False OrElse CInt(.M90_yobi9) <= 0 Then
                    .M90_yobi9 = "200"
                End If
                Me.PreviewForm_Height = CInt(.M90_yobi9)

                ' プレビュー最低幅
                If IsNumeric(.M90_yobi10) = False OrElse CInt(.M90_yobi10) <= 0 Then
                    .M90_yobi10 = "600"
                End If
                Me.PreviewForm_Width = CInt(.M90_yobi10)
            End With

            Dim pgName As String = "PhoneNameEdit"

            ' Each call passes one key name and one array to be filled from the layout records.
            ' DataIn_List later reads these arrays from index 1 to the capped upper bound.
            lClass.Row_ConfigInt(pgName, wPhoneNameEdit_Cnt, wPhoneNameEdit, "No", wMeisaiCol_Num, 0)
            lClass.Row_ConfigInt(pgName, wPhoneNameEdit_Cnt, wPhoneNameEdit, "Col", wMeisaiCol_Pos, 0)
            lClass.Row_ConfigInt(pgName, wPhoneNameEdit_Cnt, wPhoneNameEdit, "Wd", wMeisaiCol_Width, 0)
            lClass.Row_ConfigInt(pgName, wPhoneNameEdit_Cnt, wPhoneNameEdit, "使用", wMeisaiCol_Use, 0)
            lClass.Row_ConfigStr(pgName, wPhoneNameEdit_Cnt, wPhoneNameEdit, "Ttl", wMeisaiCol_Title, 0)
            lClass.Row_ConfigStr(pgName, wPhoneNameEdit_Cnt, wPhoneNameEdit, "値", wMeisaiCol_Value, 0)
            lClass.Row_ConfigInt(pgName, wPhoneNameEdit_Cnt, wPhoneNameEdit, "配置", wMeisaiCol_Alignment, 0)
            lClass.Row_ConfigStr(pgName, wPhoneNameEdit_Cnt, wPhoneNameEdit, "図面縮小率S", wMeisaiCol_Type, 0)
            lClass.Row_ConfigInt(pgName, wPhoneNameEdit_Cnt, wPhoneNameEdit, "入力", wMeisaiCol_InputYesNo, 0)
            lClass.Row_ConfigInt(pgName, wPhoneNameEdit_Cnt, wPhoneNameEdit, "Mode", wMeisaiCol_inputMode, 0)
            lClass.Row_ConfigInt(pgName, wPhoneNameEdit_Cnt, wPhoneNameEdit, "Ser", wMeisaiCol_Length, 0)
        End If

        ' --------  Phone Export --- 
        lClass.KeyD_Config.M90_configname = "PhoneExport" ' 2024.01.22  

        ' A missing export record is replaced by a cleared one, so the default checks below always
        ' have a record to work on.
        If lClass.ConfigSelect(14, lClass.KeyD_Config, "") = "NG" Then
            lClass.ConfigClear(PhoneExportConfig)
        Else
            PhoneExportConfig = lClass.Get_Back_Config(0)
        End If
        With PhoneExportConfig
            If .M90_yobi20.Trim = "" OrElse IsNumeric(.M90_yobi20) = False Then .M90_yobi20 = "35"
            If .M90_yobi21.Trim = "" OrElse IsNumeric(.M90_yobi21) = False Then .M90_yobi21 = "35"
            If .M90_yobi22.Trim = "" OrElse IsNumeric(.M90_yobi22) = False Then .M90_yobi22 = "80"
            If .M90_yobi23.Trim = "" OrElse IsNumeric(.M90_yobi23) = False Then .M90_yobi23 = "35"
            If .M90_yobi24.Trim = "" OrElse IsNumeric(.M90_yobi24) = False Then .M90_yobi24 = "550"
            If .M90_yobi25.Trim = "" OrElse IsNumeric(.M90_yobi25) = False Then .M90_yobi25 = "450"


        End With
        ' ExportConfig 用に本マスタの値を設定する
        ExportConfig = PhoneExportConfig

        lClass = Nothing
    End Sub
    ''' <summary>
    ''' Copies layout entries 1 to wPhoneNameEdit_Cnt into the 1-based MeisaiCol arrays and counts
    ''' them in wList_Cnt. The arrays are one larger than the upper bound. Input flag, length and
    ''' input mode are stored at each entry's position, which must fall within that size.
    ''' </summary>
    Private Sub DataIn_List()
        Dim w_List_Col As Integer


        Dim pg_Item As Integer
        Dim lClass As DevClassLib.ClassConfig

        pg_Item = 1
        Me.wList_Cnt = 0

        ReDim MeisaiCol_Num(wPhoneNameEdit_Cnt + 1)
        ReDim MeisaiCol_Pos(wPhoneNameEdit_Cnt + 1)
        ReDim MeisaiCol_Width(wPhoneNameEdit_Cnt + 1)
        ReDim MeisaiCol_Use(wPhoneNameEdit_Cnt + 1)
        ReDim MeisaiCol_Title(wPhoneNameEdit_Cnt + 1)
        ReDim MeisaiCol_Value(wPhoneNameEdit_Cnt + 1)
        ReDim MeisaiCol_Alignment(wPhoneNameEdit_Cnt + 1)
        ReDim MeisaiCol_Type(wPhoneNameEdit_Cnt + 1)

        ReDim MeisaiCol_InputYesNo(wPhoneNameEdit_Cnt + 1)
        ReDim MeisaiCol_Length(wPhoneNameEdit_Cnt + 1)
        ReDim MeisaiCol_inputMode(wPhoneNameEdit_Cnt + 1)

        For w_List_Col = 1 To wPhoneNameEdit_Cnt
            MeisaiCol_Num(pg_Item) = wMeisaiCol_Num(w_List_Col)
            MeisaiCol_Pos(pg_Item) = wMeisaiCol_Pos(w_List_Col)
            MeisaiCol_Width(pg_Item) = wMeisaiCol_Width(w_List_Col)
            MeisaiCol_Use(pg_Item) = wMeisaiCol_Use(w_List_Col)
            MeisaiCol_Title(pg_Item) = wMeisaiCol_Title(w_List_Col)
            MeisaiCol_Value(pg_Item) = wMeisaiCol_Value(w_List_Col)
            MeisaiCol_Alignment(pg_Item) = wMeisaiCol_Alignment(w_List_Col)
            MeisaiCol_Type(pg_Item) = wMeisaiCol_Type(w_List_Col)
            '--- 追加項目
            Me.MeisaiCol_InputYesNo(Me.MeisaiCol_Pos(pg_Item)) = wMeisaiCol_InputYesNo(w_List_Col)
            Me.MeisaiCol_Length(Me.MeisaiCol_Pos(pg_Item)) = Me.wMeisaiCol_Length(w_List_Col)
            Me.MeisaiCol_inputMode(Me.MeisaiCol_Pos(pg_Item)) = Me.wMeisaiCol_inputMode(w_List_Col)

            Me.wList_Cnt += 1

            pg_Item += 1
        Next

        lClass = New DevClassLib.ClassConfig
        ' MeisaiGrid_Col receives what Row_Count returns for the use flags and positions of the
        ' copied entries.
        MeisaiGrid_Col = lClass.Row_Count(MeisaiCol_Use, MeisaiCol_Pos, CShort(Me.wList_Cnt))
    End Sub
    ''' <summary>
    ''' Ignores the change made while loading. Afterwards the chosen text, such as "80%", becomes
    ''' R_scale and both grids are rescaled.
    ''' </summary>
    Private Sub Cmb_DispScaling_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cmb_DispScaling.SelectedIndexChanged
        If Me.Flg_Shown Then
            R_scale = Cmb_DispScaling.Text
            Me.MeisaiGrid_ScalingChange()
        End If
    End Sub

    ''' <summary>
    ''' Replaces any open preview with a new one for the current target list. The MainProc reference
    ''' is what other handlers notify and what FormClosed closes.
    ''' </summary>
    Private Sub BtnPreview_Click(sender As Object, e As EventArgs) Handles BtnPreview.Click

        MainProc.cPhoneNamePreview?.Close()
        MainProc.cPhoneNamePreview = New PhoneNamePreview(Me.Name, RadioButton_List)
        MainProc.cPhoneNamePreview.Show()

    End Sub

    ''' <summary>
    ''' Asks only when the check-only pass finds changes: OK saves and closes the form, while Cancel
    ''' returns without saving. With nothing changed it says so and stays open. A failed save
    ''' returns -1 after its own error message, and the form also stays open.
    ''' </summary>
    Private Sub BtnSave_Click(sender As Object, e As EventArgs) Handles BtnSave.Click
        Dim saveCount As Integer = Save_ChangeData("CheckOnly")
        If saveCount = 0 Then
            ' 無いとおもう
        ElseIf MessageBox.Show("変更箇所を保存して終了します。", "保存", MessageBoxButtons.OKCancel, MessageBoxIcon.None) = Windows.Forms.DialogResult.Cancel Then
            ' 保存せずキャンセル
            Exit Sub
        Else
            ' 保存する
            saveCount = Save_ChangeData()
        End If

        If saveCount = 0 Then
            Call MessageBox.Show("変更されたデータはありません。", "保存", MessageBoxButtons.OK, MessageBoxIcon.Information)
        ElseIf saveCount >= 0 Then
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Compares each item's working records with the snapshots. In "CheckOnly" mode it counts items
    ''' with any difference. Otherwise it updates each such item's PhoneName and/or PhoneName2
    ''' record and counts records, so one item can add 2. Any exception returns -1, with a message
    ''' only outside check-only mode.
    ''' </summary>
    Private Function Save_ChangeData(Optional ByVal saveMode As String = "") As Integer
        ' 戻り値は「保存データの件数」、CheckOnlyでデータがある場合、保存処理は行わない
        Dim recordCount As Integer = 0
        Dim lClass As New DevClassLib.ClassConfig

        Dim msgWork As String = ""
        Try
            Dim changeMoji1 As Boolean
            Dim changeMoji2 As Boolean
            Dim changeDateNo As Integer = 0
            Dim changeItem As String = ""
            Dim changeValue As String = ""
            For i As Integer = 0 To Me.PhoneNameConfig_UBound
                changeMoji1 = False
                changeMoji2 = False
                msgWork = CStr(i)
                ' Fields are tried in a fixed order and only the first difference is described;
                ' changeItem and changeValue only feed msgWork. The flag alone decides whether the
                ' whole record is written. Excel columns compare with surrounding spaces ignored,
                ' names and positions exactly.
                If PhoneNameConfig(i).M90_yobi1 <> wNameConfig(i).M90_yobi1 Then
                    changeMoji1 = True
                    changeItem = "Name"
                    changeValue = wNameConfig(i).M90_yobi1 & " → " & PhoneNameConfig(i).M90_yobi1
                ElseIf PhoneNameConfig(i).M90_yobi2 <> wNameConfig(i).M90_yobi2 Then
                    changeMoji1 = True
                    changeItem = "Width"
                    changeValue = wNameConfig(i).M90_yobi2 & " → " & PhoneNameConfig(i).M90_yobi2



                ElseIf PhoneNameConfig(i).M90_yobi26 <> wNameConfig(i).M90_yobi26 Then
                    changeMoji1 = True
                    changeItem = "Pos_50音"
                    changeValue = wNameConfig(i).M90_yobi26 & " → " & PhoneNameConfig(i).M90_yobi26
                ElseIf PhoneNameConfig(i).M90_yobi22 <> wNameConfig(i).M90_yobi22 Then
                    changeMoji1 = True
                    changeItem = "Pos_パーソナル"
                    changeValue = wNameConfig(i).M90_yobi22 & " → " & PhoneNameConfig(i).M90_yobi22
                ElseIf PhoneNameConfig(i).M90_yobi10 <> wNameConfig(i).M90_yobi10 Then
                    changeMoji1 = True
                    changeItem = "Pos_検索結果"
                    changeValue = wNameConfig(i).M90_yobi10 & " → " & PhoneNameConfig(i).M90_yobi10
                ElseIf PhoneNameConfig(i).M90_yobi18 <> wNameConfig(i).M90_yobi18 Then
                    changeMoji1 = True
                    changeItem = "Pos_50音Admin"
                    changeValue = wNameConfig(i).M90_yobi18 & " → " & PhoneNameConfig(i).M90_yobi18
                ElseIf PhoneNameConfig(i).M90_yobi28.Trim <> wNameConfig(i).M90_yobi28.Trim Then
                    changeMoji1 = True
                    changeItem = "ExcelCol_50音"
                    changeValue = wNameConfig(i).M90_yobi28 & " → " & PhoneNameConfig(i).M90_yobi28
                ElseIf PhoneNameConfig(i).M90_yobi24.Trim <> wNameConfig(i).M90_yobi24.Trim Then
                    changeMoji1 = True
                    changeItem = "ExcelCol_パーソナル"
                    changeValue = wNameConfig(i).M90_yobi24 & " → " & PhoneNameConfig(i).M90_yobi24
                ElseIf PhoneNameConfig(i).M90_yobi12.Trim <> wNameConfig(i).M90_yobi12.Trim Then
                    changeMoji1 = True
                    changeItem = "ExcelCol_検索結果"
                    changeValue = wNameConfig(i).M90_yobi12 & " → " & PhoneNameConfig(i).M90_yobi12
                ElseIf PhoneNameConfig(i).M90_yobi20.Trim <> wNameConfig(i).M90_yobi20.Trim Then
                    changeMoji1 = True
                    changeItem = "ExcelCol_50音Admin"
                    changeValue = wNameConfig(i).M90_yobi20 & " → " & PhoneNameConfig(i).M90_yobi20
                End If
                    ' 部門対応
                    If PhoneName2Config(i).M90_yobi4.Trim <> wName2Config(i).M90_yobi4.Trim Then
                        changeMoji2 = True
                        changeItem = "Pos_部門 1"
                        changeValue = wName2Config(i).M90_yobi4 & " → " & PhoneName2Config(i).M90_yobi4
                    ElseIf PhoneName2Config(i).M90_yobi7.Trim <> wName2Config(i).M90_yobi7.Trim Then
                        changeMoji2 = True
                        changeItem = "Pos_部門 2"
                        changeValue = wName2Config(i).M90_yobi7 & " → " & PhoneName2Config(i).M90_yobi7
                    ElseIf PhoneName2Config(i).M90_yobi10.Trim <> wName2Config(i).M90_yobi10.Trim Then
                        changeMoji2 = True
                        changeItem = "Pos_部門 3"
                        changeValue = wName2Config(i).M90_yobi10 & " → " & PhoneName2Config(i).M90_yobi10
                    ElseIf PhoneName2Config(i).M90_yobi13.Trim <> wName2Config(i).M90_yobi13.Trim Then
                        changeMoji2 = True
                        changeItem = "Pos_部門 4"
                        changeValue = wName2Config(i).M90_yobi13 & " → " & PhoneName2Config(i).M90_yobi13
                    ElseIf PhoneName2Config(i).M90_yobi16.Trim <> wName2Config(i).M90_yobi16.Trim Then
                        changeMoji2 = True
                        changeItem = "Pos_部門 5"
                        changeValue = wName2Config(i).M90_yobi16 & " → " & PhoneName2Config(i).M90_yobi16
                    ElseIf PhoneName2Config(i).M90_yobi19.Trim <> wName2Config(i).M90_yobi19.Trim Then
                        changeMoji2 = True
                        changeItem = "Pos_部門 6"
                        changeValue = wName2Config(i).M90_yobi19 & " → " & PhoneName2Config(i).M90_yobi19
                    ElseIf PhoneName2Config(i).M90_yobi22.Trim <> wName2Config(i).M90_yobi22.Trim Then
                        changeMoji2 = True
                        changeItem = "Pos_部門 7"
                        changeValue = wName2Config(i).M90_yobi22 & " → " & PhoneName2Config(i).M90_yobi22
                    ElseIf PhoneName2Config(i).M90_yobi25.Trim <> wName2Config(i).M90_yobi25.Trim Then
                        changeMoji2 = True
                        changeItem = "Pos_部門 8"
                        changeValue = wName2Config(i).M90_yobi25 & " → " & PhoneName2Config(i).M90_yobi25
                    ElseIf PhoneName2Config(i).M90_yobi28.Trim <> wName2Config(i).M90_yobi28.Trim Then
                        changeMoji2 = True
                        changeItem = "Pos_部門 9"
                        changeValue = wName2Config(i).M90_yobi28 & " → " & PhoneName2Config(i).M90_yobi28
                    ElseIf PhoneName2Config(i).M90_yobi31.Trim <> wName2Config(i).M90_yobi31.Trim Then
                        changeMoji2 = True
                        changeItem = "Pos_部門 10"
                        changeValue = wName2Config(i).M90_yobi31 & " → " & PhoneName2Config(i).M90_yobi31
                    ElseIf PhoneName2Config(i).M90_yobi34.Trim <> wName2Config(i).M90_yobi34.Trim Then
                        changeMoji2 = True
                        changeItem = "Pos_部門 11"
                        changeValue = wName2Config(i).M90_yobi34 & " → " & PhoneName2Config(i).M90_yobi34
                    ElseIf PhoneName2Config(i).M90_yobi37.Trim <> wName2Config(i).M90_yobi37.Trim Then
                        changeMoji2 = True
                        changeItem = "Pos_部門 12"
                        changeValue = wName2Config(i).M90_yobi37 & " → " & PhoneName2Config(i).M90_yobi37
                    ElseIf PhoneName2Config(i).M90_yobi40.Trim <> wName2Config(i).M90_yobi40.Trim Then
                        changeMoji2 = True
                        changeItem = "Pos_部門 13"
                        changeValue = wName2Config(i).M90_yobi40 & " → " & PhoneName2Config(i).M90_yobi40
                    ElseIf PhoneName2Config(i).M90_yobi43.Trim <> wName2Config(i).M90_yobi43.Trim Then
                        changeMoji2 = True
                        changeItem = "Pos_部門 14"
                        changeValue = wName2Config(i).M90_yobi43 & " → " & PhoneName2Config(i).M90_yobi43
                    ElseIf PhoneName2Config(i).M90_yobi46.Trim <> wName2Config(i).M90_yobi46.Trim Then
                        changeMoji2 = True
                        changeItem = "Pos_部門 15"
                        changeValue = wName2Config(i).M90_yobi46 & " → " & PhoneName2Config(i).M90_yobi46
                    End If
                If changeMoji1 = True OrElse changeMoji2 = True Then
                    msgWork &= " " & PhoneNameConfig(i).M90_yobi1 & " (" & changeItem & ") [" & changeValue & "]"
                    If saveMode = "CheckOnly" Then
                        recordCount += 1
                    Else
                        If changeMoji1 = True Then
                            Data_Config = PhoneNameConfig(i)
                            ' Opens the record by its M90_line value, stamps update time, user and
                            ' host name, and writes it. The snapshot is refreshed only when the
                            ' open returns "OK", so a failed open leaves the change pending for
                            ' the next save or close check.
                            If lClass.ConfigUpdate_Open(Data_Config.M90_line, lobjRec) = "OK" Then
                                Data_Config.M90_updatedate = Format(Now, "yyyy/MM/dd HH:mm:ss")
                                Data_Config.M90_updateid = Me.R_UserCode
                                Data_Config.M90_updateterminal = System.Net.Dns.GetHostName()
                                lClass.ConfigUpdate(Data_Config, lobjRec)
                                recordCount += 1
                                ResultMode = "Update"
                                wNameConfig(i) = PhoneNameConfig(i)

                            End If
                        End If
                        If changeMoji2 = True Then
                            Data_Config = PhoneName2Config(i)
                            If lClass.ConfigUpdate_Open(Data_Config.M90_line, lobjRec) = "OK" Then
                                Data_Config.M90_updatedate = Format(Now, "yyyy/MM/dd HH:mm:ss")
                                Data_Config.M90_updateid = Me.R_UserCode
                                Data_Config.M90_updateterminal = System.Net.Dns.GetHostName()
                                lClass.ConfigUpdate(Data_Config, lobjRec)
                                recordCount += 1
                                ResultMode = "Update"
                                wName2Config(i) = PhoneName2Config(i)

                            End If
                        End If
                    End If

                End If
            Next

            ' msgWork starts with the item index on each pass, so an exception message names the
            ' item being processed.
            Return recordCount

        Catch exp As Exception
            If saveMode <> "CheckOnly" Then
                MessageBox.Show("データを正しく保存できませんでした。(" & msgWork & ")" & vbCrLf & exp.Message, "保存", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            Return -1
        End Try

    End Function
    ''' <summary>
    ''' Packs DepartPass back into the first and, when present, second password record, using the
    ''' field triples Select_Config read; layout 0 is stored as blank text. Returns True with a
    ''' notice when at least one record was written. Otherwise it returns False, after an error
    ''' message if an exception occurred.
    ''' </summary>
    Private Function Save_DepartSetting() As Boolean
        Dim ret As Boolean = False
        Dim lClass As New DevClassLib.ClassConfig

        Dim msgWork As String = ""
        Try
            Dim recordCount As Integer = 0
            If PhonePasswordConfig.Length >= 1 Then
                With PhonePasswordConfig(0)
                    .M90_yobi4 = Me.DepartPass(0).Password.Trim
                    .M90_yobi5 = Me.DepartPass(0).DepartName.Trim
                    .M90_yobi6 = If(Me.DepartPass(0).SetNo = 0, "", CStr(Me.DepartPass(0).SetNo))
                    .M90_yobi7 = Me.DepartPass(1).Password.Trim
                    .M90_yobi8 = Me.DepartPass(1).DepartName.Trim
                    .M90_yobi9 = If(Me.DepartPass(1).SetNo = 0, "", CStr(Me.DepartPass(1).SetNo))
                    .M90_yobi10 = Me.DepartPass(2).Password.Trim
                    .M90_yobi11 = Me.DepartPass(2).DepartName.Trim
                    .M90_yobi12 = If(Me.DepartPass(2).SetNo = 0, "", CStr(Me.DepartPass(2).SetNo))
                    .M90_yobi13 = Me.DepartPass(3).Password.Trim
                    .M90_yobi14 = Me.DepartPass(3).DepartName.Trim
                    .M90_yobi15 = If(Me.DepartPass(3).SetNo = 0, "", CStr(Me.DepartPass(3).SetNo))
                    .M90_yobi16 = Me.DepartPass(4).Password.Trim
                    .M90_yobi17 = Me.DepartPass(4).DepartName.Trim
                    .M90_yobi18 = If(Me.DepartPass(4).SetNo = 0, "", CStr(Me.DepartPass(4).SetNo))
                    .M90_yobi19 = Me.DepartPass(5).Password.Trim
                    .M90_yobi20 = Me.DepartPass(5).DepartName.Trim
                    .M90_yobi21 = If(Me.DepartPass(5).SetNo = 0, "", CStr(Me.DepartPass(5).SetNo))
                    .M90_yobi22 = Me.DepartPass(6).Password.Trim
                    .M90_yobi23 = Me.DepartPass(6).DepartName.Trim
                    .M90_yobi24 = If(Me.DepartPass(6).SetNo = 0, "", CStr(Me.DepartPass(6).SetNo))
                    .M90_yobi25 = Me.DepartPass(7).Password.Trim
                    .M90_yobi26 = Me.DepartPass(7).DepartName.Trim
                    .M90_yobi27 = If(Me.DepartPass(7).SetNo = 0, "", CStr(Me.DepartPass(7).SetNo))
                    .M90_yobi28 = Me.DepartPass(8).Password.Trim
                    .M90_yobi29 = Me.DepartPass(8).DepartName.Trim
                    .M90_yobi30 = If(Me.DepartPass(8).SetNo = 0, "", CStr(Me.DepartPass(8).SetNo))
                    .M90_yobi31 = Me.DepartPass(9).Password.Trim
                    .M90_yobi32 = Me.DepartPass(9).DepartName.Trim
                    .M90_yobi33 = If(Me.DepartPass(9).SetNo = 0, "", CStr(Me.DepartPass(9).SetNo))
                    .M90_yobi34 = Me.DepartPass(10).Password.Trim
                    .M90_yobi35 = Me.DepartPass(10).DepartName.Trim
                    .M90_yobi36 = If(Me.DepartPass(10).SetNo = 0, "", CStr(Me.DepartPass(10).SetNo))
                    .M90_yobi37 = Me.DepartPass(11).Password.Trim
                    .M90_yobi38 = Me.DepartPass(11).DepartName.Trim
                    .M90_yobi39 = If(Me.DepartPass(11).SetNo = 0, "", CStr(Me.DepartPass(11).SetNo))
                    .M90_yobi40 = Me.DepartPass(12).Password.Trim
                    .M90_yobi41 = Me.DepartPass(12).DepartName.Trim
                    .M90_yobi42 = If(Me.DepartPass(12).SetNo = 0, "", CStr(Me.DepartPass(12).SetNo))
                    .M90_yobi43 = Me.DepartPass(13).Password.Trim
                    .M90_yobi44 = Me.DepartPass(13).DepartName.Trim
                    .M90_yobi45 = If(Me.DepartPass(13).SetNo = 0, "", CStr(Me.DepartPass(13).SetNo))
                    .M90_yobi46 = Me.DepartPass(14).Password.Trim
                    .M90_yobi47 = Me.DepartPass(14).DepartName.Trim
                    .M90_yobi48 = If(Me.DepartPass(14).SetNo = 0, "", CStr(Me.DepartPass(14).SetNo))

                    ' The copy is taken after the fields are filled, so the update writes the new
                    ' department values.
                    Data_Config = PhonePasswordConfig(0)
                    If lClass.ConfigUpdate_Open(Data_Config.M90_line, lobjRec) = "OK" Then
                        Data_Config.M90_updatedate = Format(Now, "yyyy/MM/dd HH:mm:ss")
                        Data_Config.M90_updateid = Me.R_UserCode
                        Data_Config.M90_updateterminal = System.Net.Dns.GetHostName()
                        lClass.ConfigUpdate(Data_Config, lobjRec)
                        recordCount += 1
                    End If

                End With
            End If
            If PhonePasswordConfig.Length >= 2 Then
                With PhonePasswordConfig(1)
                    .M90_yobi4 = Me.DepartPass(15).Password.Trim
                    .M90_yobi5 = Me.DepartPass(15).DepartName.Trim
                    .M90_yobi6 = If(Me.DepartPass(15).SetNo = 0, "", CStr(Me.DepartPass(15).SetNo))
                    .M90_yobi7 = Me.DepartPass(16).Password.Trim
                    .M90_yobi8 = Me.DepartPass(16).DepartName.Trim
                    .M90_yobi9 = If(Me.DepartPass(16).SetNo = 0, "", CStr(Me.DepartPass(16).SetNo))
                    .M90_yobi10 = Me.DepartPass(17).Password.Trim
                    .M90_yobi11 = Me.DepartPass(17).DepartName.Trim
                    .M90_yobi12 = If(Me.DepartPass(17).SetNo = 0, "", CStr(Me.DepartPass(17).SetNo))
                    .M90_yobi13 = Me.DepartPass(18).Password.Trim
                    .M90_yobi14 = Me.DepartPass(18).DepartName.Trim
                    .M90_yobi15 = If(Me.DepartPass(18).SetNo = 0, "", CStr(Me.DepartPass(18).SetNo))
                    .M90_yobi16 = Me.DepartPass(19).Password.Trim
                    .M90_yobi17 = Me.DepartPass(19).DepartName.Trim
                    .M90_yobi18 = If(Me.DepartPass(19).SetNo = 0, "", CStr(Me.DepartPass(19).SetNo))
                    .M90_yobi19 = Me.DepartPass(20).Password.Trim
                    .M90_yobi20 = Me.DepartPass(20).DepartName.Trim
                    .M90_yobi21 = If(Me.DepartPass(20).SetNo = 0, "", CStr(Me.DepartPass(20).SetNo))
                    .M90_yobi22 = Me.DepartPass(21).Password.Trim
                    .M90_yobi23 = Me.DepartPass(21).DepartName.Trim
                    .M90_yobi24 = If(Me.DepartPass(21).SetNo = 0, "", CStr(Me.DepartPass(21).SetNo))
                    .M90_yobi25 = Me.DepartPass(22).Password.Trim
                    .M90_yobi26 = Me.DepartPass(22).DepartName.Trim
                    .M90_yobi27 = If(Me.DepartPass(22).SetNo = 0, "", CStr(Me.DepartPass(22).SetNo))
                    .M90_yobi28 = Me.DepartPass(23).Password.Trim
                    .M90_yobi29 = Me.DepartPass(23).DepartName.Trim
                    .M90_yobi30 = If(Me.DepartPass(23).SetNo = 0, "", CStr(Me.DepartPass(23).SetNo))
                    .M90_yobi31 = Me.DepartPass(24).Password.Trim
                    .M90_yobi32 = Me.DepartPass(24).DepartName.Trim
                    .M90_yobi33 = If(Me.DepartPass(24).SetNo = 0, "", CStr(Me.DepartPass(24).SetNo))
                    .M90_yobi34 = Me.DepartPass(25).Password.Trim
                    .M90_yobi35 = Me.DepartPass(25).DepartName.Trim
                    .M90_yobi36 = If(Me.DepartPass(25).SetNo = 0, "", CStr(Me.DepartPass(25).SetNo))
                    .M90_yobi37 = Me.DepartPass(26).Password.Trim
                    .M90_yobi38 = Me.DepartPass(26).DepartName.Trim
                    .M90_yobi39 = If(Me.DepartPass(26).SetNo = 0, "", CStr(Me.DepartPass(26).SetNo))
                    .M90_yobi40 = Me.DepartPass(27).Password.Trim
                    .M90_yobi41 = Me.DepartPass(27).DepartName.Trim
                    .M90_yobi42 = If(Me.DepartPass(27).SetNo = 0, "", CStr(Me.DepartPass(27).SetNo))
                    .M90_yobi43 = Me.DepartPass(28).Password.Trim
                    .M90_yobi44 = Me.DepartPass(28).DepartName.Trim
                    .M90_yobi45 = If(Me.DepartPass(28).SetNo = 0, "", CStr(Me.DepartPass(28).SetNo))
                    .M90_yobi46 = Me.DepartPass(29).Password.Trim
                    .M90_yobi47 = Me.DepartPass(29).DepartName.Trim
                    .M90_yobi48 = If(Me.DepartPass(29).SetNo = 0, "", CStr(Me.DepartPass(29).SetNo))

                    Data_Config = PhonePasswordConfig(1)
                    If lClass.ConfigUpdate_Open(Data_Config.M90_line, lobjRec) = "OK" Then
                        Data_Config.M90_updatedate = Format(Now, "yyyy/MM/dd HH:mm:ss")
                        Data_Config.M90_updateid = Me.R_UserCode
                        Data_Config.M90_updateterminal = System.Net.Dns.GetHostName()
                        lClass.ConfigUpdate(Data_Config, lobjRec)
                        recordCount += 1
                    End If
                End With
            End If
            If recordCount > 0 Then
                MessageBox.Show("部門設定を保存しました。カスタマイズ対象一覧を再表示します。", "部門設定の確定", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ret = True
            End If
        Catch exp As Exception
            MessageBox.Show("データを正しく保存できませんでした。(" & msgWork & ")" & vbCrLf & exp.Message, "部門設定の確定", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
        Return ret
    End Function

    ''' <summary>
    ''' After confirmation, sets each item's Excel column for the current list from its display
    ''' position: 1 gives "A", 3 gives "C", 28 gives "AB". Positions of 0 or less, 999 and above 654
    ''' give a blank name. Both the grid cell and the item's record, found through the No column,
    ''' are updated.
    ''' </summary>
    Private Sub BtnExcelColCreate_Click(sender As Object, e As EventArgs) Handles BtnExcelColCreate.Click
        If Me.RadioButton_List >= 4 Then
            ' 部門設定
            Call MessageBox.Show("「部門一覧入力」ではExcel出力列の設定は未使用です。", "列名自動設定", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        If MessageBox.Show("表示列と同じ並び順で、Excel出力列名を自動設定します。" & vbCrLf &
                           "（1、2、3、4… を A、B、C、D… に変換）", "列名自動作成", MessageBoxButtons.OKCancel, MessageBoxIcon.None) = Windows.Forms.DialogResult.Cancel Then
            '終了する
            Exit Sub
        End If

        Dim wPos As Integer
        Dim wColName As String
        Dim wRowIndex As Integer
        For i As Integer = 0 To Me.PhoneNameConfig_UBound
            ' Val reads a blank cell as 0, which produces a blank name.
            wPos = Val(Me.MeisaiGridView(COL_Pos, i).Value)
            If wPos <= 0 OrElse wPos = 999 OrElse wPos > 654 Then
                wColName = ""
            Else
                wColName = ConvertToLetter(wPos)
            End If
            Me.MeisaiGridView(COL_ExcelCol, i).Value = wColName

            wRowIndex = CInt(Me.MeisaiGridView.Rows(i).Cells(COL_No).Value) - 1
            With PhoneNameConfig(wRowIndex)
                Select Case Me.RadioButton_List
                    Case 0
                        .M90_yobi28 = wColName
                    Case 1
                        .M90_yobi24 = wColName
                    Case 2
                        .M90_yobi12 = wColName
                    Case 3
                        .M90_yobi20 = wColName
                End Select
            End With

        Next

    End Sub
    ''' <summary>
    ''' 列番号 (1 ～) を列名 (A, B, …) に変換して返す
    ''' </summary>
    Private Function ConvertToLetter(ByVal colNumber As Integer) As String
        Dim result As String = String.Empty
        Dim dividend As Integer
        Dim modulo As Integer
        Dim digit As Integer
        Dim unitCode As Integer
        Dim letter As String
        Dim prefix As String = ""
        Dim ex As Integer
        Dim mx As Integer
        Dim lx As Integer

        Try
            ex = 0
            If colNumber > 702 Then
                ex = CInt(Int((colNumber - 26 - 1) / 676))
            End If
            mx = CInt(Int((colNumber - ex * 26 * 26 - 1) / 26))
            lx = colNumber - (ex * 26 * 26) - (mx * 26)

            If ex > 0 Then prefix = Chr(ex + 64)
            If mx > 0 Then prefix &= Chr(mx + 64)
            If lx > 0 Then prefix &= Chr(lx + 64)

        Catch ex1 As Exception
            Throw ex1
        End Try
        Return prefix

    End Function
    ''' <summary>
    ''' Handles the dialog's result for the remembered cell. Cancel, or any other unlisted result,
    ''' changes nothing; OK clears the name; Yes converts the returned value as a column number to
    ''' letters. Every path disposes the dialog and clears the current cell.
    ''' </summary>
    Private Sub MyDialog_FormClosed(sender As Object, e As FormClosedEventArgs)
        Dim wDialog As Dialog1 = DirectCast(sender, Dialog1)
        Me.Enabled = True
        IsMyDialogShowing = False

        If wDialog.DialogResult = Windows.Forms.DialogResult.Cancel Then
            wDialog.Dispose()
            MeisaiGridView.CurrentCell = Nothing
            Exit Sub
        ElseIf wDialog.DialogResult = Windows.Forms.DialogResult.OK Then
            Me.MeisaiGridView(Me.ColIndex, Me.RowIndex).Value = ""
        ElseIf wDialog.DialogResult = Windows.Forms.DialogResult.Yes Then

            Dim strColName As String = ConvertToLetter(wDialog.ResultTxt)
            Dim strCol As String
            ' Choosing the name the cell already has ends here, so a cell is never reported as
            ' clashing with itself.
            If (Me.MeisaiGridView(Me.ColIndex, Me.RowIndex).Value = strColName) Then
                wDialog.Dispose()
                MeisaiGridView.CurrentCell = Nothing
                Exit Sub
            End If

            ' Scans the current list for an item already using the name and warns about the first
            ' match. The warning does not stop the assignment just below.
            For i As Integer = 0 To Me.PhoneNameConfig_UBound
                strCol = ""
                Select Case Me.RadioButton_List
                    Case 0
                        strCol = PhoneNameConfig(i).M90_yobi28
                    Case 1
                        strCol = PhoneNameConfig(i).M90_yobi24
                    Case 2
                        strCol = PhoneNameConfig(i).M90_yobi12
                    Case 3
                        strCol = PhoneNameConfig(i).M90_yobi20
                End Select
                If strCol = strColName Then
                    wDialog.Hide()
                    MessageBox.Show(strColName & " は No." & CStr(1 + i) & "「" & PhoneNameConfig(i).M90_yobi1 &
                                    "」で既に使用されています。", "設定確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit For
                End If
            Next
            Me.MeisaiGridView(Me.ColIndex, Me.RowIndex).Value = strColName
        Else
            wDialog.Dispose()
            MeisaiGridView.CurrentCell = Nothing
            Exit Sub
        End If
        ' Copies the cell value, blank or new letters, into the item's record for the current
        ' list, found through the No column; the Select Case covers lists 0 to 3 only.
        Me.Refresh()
        wDialog.Dispose()
        Dim wRowIndex = CInt(Me.MeisaiGridView.Rows(Me.RowIndex).Cells(COL_No).Value) - 1
        Dim wColName As String = CStr(MeisaiGridView(Me.ColIndex, Me.RowIndex).Value)
        Select Case Me.RadioButton_List
            Case 0
                PhoneNameConfig(wRowIndex).M90_yobi28 = wColName
            Case 1
                PhoneNameConfig(wRowIndex).M90_yobi24 = wColName
            Case 2
                PhoneNameConfig(wRowIndex).M90_yobi12 = wColName
            Case 3
                PhoneNameConfig(wRowIndex).M90_yobi20 = wColName
        End Select
        MeisaiGridView.CurrentCell = Nothing
    End Sub

    ''' <summary>
    ''' Makes the selected combo index the target list and shows its full text as a tooltip. It then
    ''' rebuilds the grid and tells the preview which list is now displayed.
    ''' </summary>
    Private Sub CmbTarget_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CmbTarget.SelectedIndexChanged
        If Flg_Shown Then '部門情報読込が外にあるので、起動時に読まれてしまうので。
            Me.RadioButton_List = CmbTarget.SelectedIndex
            ToolTip1.SetToolTip(CmbTarget, CmbTarget.Text)
            MeisaiGrid_Disp("On")
            MainProc.cPhoneNamePreview?.NotifyProcess(Me.Name, "TypeChange", Me.RadioButton_List, "")
        End If
    End Sub
    ''' <summary>
    ''' Reads pairs laid out as "key|value|key|value" and returns the value after the first
    ''' case-insensitive key match, or "" when there is none. An odd trailing element is never
    ''' compared: for "Scale|120|Font" and key "scale" the result is "120".
    ''' </summary>
    Private Function GetSplitData(ByVal targetKey As String, ByVal srcString As String, Optional ByVal delimiter As String = "|") As String
        Dim ret As String = ""
        Dim srcArr() As String
        ' srcStringを配列に
        srcArr = srcString.Split(CChar(delimiter))
        Dim i As Integer = srcArr.Length \ 2
        If i > 0 Then
            For j As Integer = 0 To i - 1
                If srcArr(j * 2).ToLower = targetKey.ToLower Then
                    ret = srcArr(j * 2 + 1)
                    Exit For
                End If
            Next

        End If
        Return ret
    End Function
    ''' <summary>
    ''' Returns the field at a 0-based index, or "" when the index is past the end. A negative index
    ''' or a null source raises an exception that is caught and also yields "".
    ''' </summary>
    Private Function GetSplitData(ByVal targetIndex As Integer, ByVal srcString As String, Optional ByVal delimiter As String = "|") As String
        Dim ret As String = ""
        Dim srcArr() As String
        Dim arrLen As Integer
        Try
            ' srcStringを配列に
            srcArr = srcString.Split(CChar(delimiter))
            arrLen = srcArr.Length
            If targetIndex < arrLen Then
                ret = srcArr(targetIndex)
            End If

        Catch ex As Exception

        End Try
        Return ret

    End Function
    ''' <summary>
    ''' Loads all DepartPass entries into the department grid, numbered from 1 with layout 0 shown
    ''' blank, and shows the panel. Nothing is written back until BtnDepartOK_Click.
    ''' </summary>
    Private Sub BtnDepartEdit_Click(sender As Object, e As EventArgs) Handles BtnDepartEdit.Click
        Dim SetNo As Integer

        Me.GridDepartEdit.RowCount = Me.DepartPass_Cnt
        Dim wScaleRate As Double
        wScaleRate = Val(Me.R_scale) / 100
        For i As Integer = 0 To Me.DepartPass_Cnt - 1
            Me.GridDepartEdit.Rows(i).Height = CInt(Me.MeisaiGrid_RowHeight * wScaleRate)
            Me.GridDepartEdit(Me.COL_DP_No, i).Value = CStr(1 + i)

            Me.GridDepartEdit(Me.COL_DP_Name, i).Value = Me.DepartPass(i).DepartName
            Me.GridDepartEdit(Me.COL_DP_Pass, i).Value = Me.DepartPass(i).Password
            SetNo = Me.DepartPass(i).SetNo
            Me.GridDepartEdit(Me.COL_DP_SetNo, i).Value = If(SetNo = 0, "", CStr(SetNo))
        Next
        Me.PnlDepartEdit.Show()
    End Sub

    ''' <summary>
    ''' Checks every layout number first and stops at the first one that is neither blank nor within
    ''' 1 to 15; non-numeric text counts as 0. On error, no data changes. It then copies names,
    ''' passwords and layouts into DepartPass and saves the password records; on success it rebuilds
    ''' the target combo and hides the panel.
    ''' </summary>
    Private Sub BtnDepartOK_Click(sender As Object, e As EventArgs) Handles BtnDepartOK.Click
        ' SetNo は 1 ～ 15 にする
        Dim wBad As Boolean = False
        Dim wErrMsg As String = ""
        Dim chkVal As Double
        Dim wValStr As String
        Dim wCell As DataGridViewCell
        Dim wRowIndex As Integer
        For i As Integer = 0 To Me.GridDepartEdit.RowCount - 1
            If wBad = True Then Exit For
            For colNo As Integer = 1 To Me.GridDepartEdit.ColumnCount - 1
                Select Case colNo
                    Case Me.COL_DP_Name, Me.COL_DP_Pass
                    Case Me.COL_DP_SetNo
                        wCell = Me.GridDepartEdit(colNo, i)
                        wValStr = If(wCell.Value Is Nothing, "", wCell.Value.ToString)
                        If wValStr.Trim = "" Then Continue For
                        chkVal = Val(wValStr)
                        If chkVal < 1 OrElse chkVal > 15 Then
                            wBad = True
                            wErrMsg = "レイアウト番号は 1～15 を入力してください。"
                            Exit For
                        End If
                End Select
            Next
        Next
        If wBad = True Then
            MessageBox.Show(wErrMsg, "入力エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        ' DepartPass に一覧の値を設定する
        For i As Integer = 0 To Me.GridDepartEdit.RowCount - 1
            ' Grid rows beyond DepartPass_Cnt leave the whole handler, and the save below is
            ' skipped.
            If i >= Me.DepartPass_Cnt Then Exit Sub
            With Me.DepartPass(i)
                .DepartName = If(Me.GridDepartEdit(Me.COL_DP_Name, i).Value Is Nothing, "", Me.GridDepartEdit(Me.COL_DP_Name, i).Value.ToString)
                .Password = If(Me.GridDepartEdit(Me.COL_DP_Pass, i).Value Is Nothing, "", Me.GridDepartEdit(Me.COL_DP_Pass, i).Value.ToString)
                ' Val reads blank text as 0, so an emptied layout cell means no layout.
                .SetNo = If(Me.GridDepartEdit(Me.COL_DP_SetNo, i).Value Is Nothing, 0, Val(Me.GridDepartEdit(Me.COL_DP_SetNo, i).Value.ToString))

            End With
        Next

        If Me.Save_DepartSetting Then
            Me.Init_Form()
            Me.PnlDepartEdit.Hide()
        End If
    End Sub


    Private Sub BtnDepartClose_Click(sender As Object, e As EventArgs) Handles BtnDepartClose.Click
        Me.PnlDepartEdit.Hide()
    End Sub

    ''' <summary>
    ''' Rejects a layout number outside 1 to 15 when leaving a changed row and keeps the user on
    ''' that cell with an error. Blank is allowed, and names and passwords are not checked.
    ''' </summary>
    Private Sub GridDepartEdit_RowValidating(sender As Object, e As DataGridViewCellCancelEventArgs) Handles GridDepartEdit.RowValidating
        Dim wGridView As DataGridView = CType(sender, DataGridView)
        Dim wCell As DataGridViewCell = wGridView.Rows(e.RowIndex).Cells(e.ColumnIndex)
        Dim wCellTexBox As DataGridViewTextBoxCell = DirectCast(wGridView.Rows(e.RowIndex).Cells(e.ColumnIndex), DataGridViewTextBoxCell)
        If e.RowIndex <> wGridView.NewRowIndex Then
            'newCellがDirty状態の時だけ、検証を行う
            If wGridView.IsCurrentRowDirty Then
                Dim newValue As String = If(wCell.Value Is Nothing, "", wCell.Value.ToString())
                Dim chkValue As Double
                Dim textError As Boolean = False
                Dim errMsg As String = ""
                Select Case e.ColumnIndex
                    Case Me.COL_DP_Name, Me.COL_DP_Pass
                    Case Me.COL_DP_SetNo
                        If newValue <> "" Then
                            chkValue = Val(newValue)
                            If chkValue < 1 OrElse chkValue > 15 Then
                                textError = True
                                errMsg = "レイアウト番号は 1～15 を入力してください。"
                            End If

                        End If
                End Select
                If textError = True Then
                    MessageBox.Show(errMsg, "入力エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    wCell.Selected = True
                    'エラーの時はキャンセル
                    e.Cancel = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' One department entry: password, name and layout number, where 0 means none. Select_Config
    ''' fills the array, the department grid edits it and Save_DepartSetting writes it back.
    ''' </summary>
    Private Structure DepartPasswordType
        Public Password As String
        Public DepartName As String
        Public SetNo As Integer
    End Structure
End Class
