' Maps the columns of an Excel sheet onto phone-book fields and imports the sheet's rows into
' M01_Phone. InitForm reads the PhoneKeySearch, PhoneImport, PhoneImportList and PhoneName rows of
' M90_Config into PhoneNameInfo and the MeisaiCol arrays, then Floor_Disp builds one grid per
' MeisaiGrid_Items fields. Clicking a grid cell opens Dialog1 to pick a column, or InputDialog to
' rename a field, and each change is written straight back to M90_Config. Loading a file opens the
' PhoneImpPreview form held in MainProc. BtnStart_Click copies that form's Wdt table, and
' Import_Proc then inserts or updates one phone record per sheet row, matched on the key field
' chosen in CmbField.
Imports System.IO
Imports ADODB
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Net
Imports System.Threading

Public Class PhoneImport

    '************************************************************
    '　ＤＢオ−プン用の変数
    '************************************************************
    Private HiKg As String
    Private HiKan As String

    ''' <summary>
    ''' One connection field shared by DataUpdate and Import_Proc; each opens it, runs a single
    ''' statement or a short series, and disconnects, so no connection stays open between calls.
    ''' </summary>
    Dim cnn As ADODB.Connection
    Dim lstrSQL As String
    ''' <summary>
    ''' Set only in Me_Shown; ImportFormatChange does nothing while it is False, so a radio-button
    ''' click before the form is first shown does not rebuild the grids.
    ''' </summary>
    Private Flg_Shown As Boolean = False

    ''' <summary>
    ''' The primary screen's working area is captured once, when the form object is created;
    ''' Frm_InitialConfig and InitForm use it to cap the form's width and maximum size.
    ''' </summary>
    Dim SagyouHeight As Integer = Screen.PrimaryScreen.WorkingArea.Height
    Dim SagyouWidth As Integer = Screen.PrimaryScreen.WorkingArea.Width

    '============================================================
    Private R_UserCode As String         '利用者コード
    ''' <summary>
    ''' Filled through All_load in InitForm and parsed by Load_IniSetting as "key|value" pairs;
    ''' Local_Unload saves the same "KeyFieldName|title" pair back.
    ''' </summary>
    Private Ini_Other As String = ""
    Private Ini_KeyFieldName As String = ""
    ''' <summary>
    ''' Upper bound for mapped column numbers in TargetCol_Check; while it is 0, BtnStart_Click
    ''' refuses to import and asks for a file.
    ''' </summary>
    Public TargetColumnCount As Integer = 0
    Public TargetColumnName() As String
    Public TargetColumnType As Boolean
    ''' <summary>
    ''' True while a non-modal column-selection Dialog1 is open; it blocks a second dialog in the
    ''' click handler, and BtnStart_Click and Local_Unload close the open dialog when it is set.
    ''' </summary>
    Public IsSelectingColumn As Boolean
    ''' <summary>
    ''' Milliseconds Import_Proc sleeps after each row; it comes from ImportList(0).M90_yobi18,
    ''' which is forced to "0" when it is negative or not numeric.
    ''' </summary>
    Public MeiSleepTime As Integer

    ''' <summary>
    ''' Reset at the start of Import_Proc: Proc_cnt1 to 0, and Proc_cnt2 and Proc_Max to Import_Cnt.
    ''' </summary>
    Public Proc_cnt1 As Integer = 0
    Public Proc_cnt2 As Integer = 0
    Public Proc_Max As Integer = 0
    Public MyDialog As PhoneSearch.Dialog1

    ''' <summary>
    ''' Import_Proc copies its local add, update and skip counts here only after a run that added or
    ''' updated at least one record, just before it shows the INFO_E_Phone dialog.
    ''' </summary>
    Public Import_AddCnt As Integer = 0
    Public Import_UpdCnt As Integer = 0
    Public Import_NoCnt As Integer = 0
    Public Import_Cnt As Integer = 0

    '============================================================
    Public TargetColumnIndex As Integer()
    ''' <summary>
    ''' Sheet column number (A = 1) of the field whose title is selected in CmbField, or 0 when that
    ''' field has no Excel column; if no title matches CmbField.Text, TargetCol_Set leaves the
    ''' previous value in place.
    ''' </summary>
    Public KeyColumnNo As Integer

    ''' <summary>
    ''' Zero-based logical column ids. MeisaiGrid_Meisai matches them, plus one, against the 1-based
    ''' MeisaiCol_Num, while the click handlers compare them with the grid's column position, so
    ''' those clicks only act when a column's "Col" position equals its "No".
    ''' </summary>
    Private Col_Number As Integer = 0
    Private Col_ImportFlg As Integer = 1
    Private Col_ExcelCol As Integer = 2
    Private Col_Arrow As Integer = 3
    Private Col_Name As Integer = 4
    ''' <summary>
    ''' Grids are stored from index 1 to GridCnt; grid i also has TabIndex i, which is how
    ''' MyDialogClosed finds the grid again.
    ''' </summary>
    Private GridView As DataGridView()
    Private GridCnt As Integer
    Private PhoneName() As DevClassLib.ClassConfig.TYPE_Config
    Private PhoneName_Cnt As Integer
    ''' <summary>
    ''' M90_Config column that DataUpdate writes a renamed field title into; Select_Config_PhoneName
    ''' reads Title from the matching M90_yobi1.
    ''' </summary>
    Private TitleField As String = "yobi1"
    ''' <summary>
    ''' Chosen by Select_Config_PhoneName to match the selected import-format radio button (yobi14,
    ''' yobi34 or yobi38), so a saved Excel column lands in the same column set it was read from.
    ''' </summary>
    Private ExcelColField As String = ""
    ''' <summary>
    ''' Parallel to PhoneName: entry i describes config row i, and grid rows map back to it through
    ''' their displayed number minus one.
    ''' </summary>
    Private PhoneNameInfo As PhoneNameInfo_Type()

    Private ImportList() As DevClassLib.ClassConfig.TYPE_Config
    ''' <summary>
    ''' Highest index in ImportList, or -1 when no PhoneImportList rows exist.
    ''' </summary>
    Private ImportList_Cnt As Short
    Private PhoneImportConfig As DevClassLib.ClassConfig.TYPE_Config
    Public ImportConfig As DevClassLib.ClassConfig.TYPE_Config     '列選択ダイアログ(Dialog1)・プレビューの設定
    Private PhoneKeySearchConfig() As DevClassLib.ClassConfig.TYPE_Config
    Private Data_Config As DevClassLib.ClassConfig.TYPE_Config
    Private Data_PhoneRec As DevClassLib.ClassPhone.Type_Phone
    Private sPhoneRec As DevClassLib.ClassPhone.Type_Phone
    'ConfigSelect の読込モード
    Private Enum Procflg
        Config = 14         '設定名で読込（番号順）
        ConfigDevice = 15   '設定名＋デバイス切替で読込（値・番号順）
    End Enum
    Private Excel_Name As String
    Private Start_Line As Integer
    Private Serial_Year As Integer
    Private Serial_Number As Integer

    Private Copy_Num As Integer()
    ''' <summary>
    ''' Password from PhoneKeySearch M90_yobi8 that the title-rename path asks for; an empty
    ''' password makes Select_Config_Phone set Authenticated at once.
    ''' </summary>
    Private AdminPassword As String = ""

    Private Authenticated As Boolean = False

    Private wPhoneRec_Cnt As Integer
    Private pPhoneRec_Cnt As Integer
    Private cPhoneRec_Cnt As Integer

    ''' <summary>
    ''' One entry per PhoneName config row. ExcelCol holds a column letter or "" when the field is
    ''' not imported; EditMode 0 or an ImpOpt1 starting with "固定" marks the field "対象外" in the grid,
    ''' and such fields never get a column from the click handler.
    ''' </summary>
    Private Structure PhoneNameInfo_Type
        Public Number As Integer
        Public FieldName As String
        Public Title As String
        Public ExcelCol As String
        Public EditMode As Integer
        Public Alignment As Integer
        Public ImpOpt1 As String
        Public ImpOpt2 As String
        Public ImpOpt3 As String
    End Structure

    ''' <summary>
    ''' Per-column layout read from the PhoneImportList rows by Row_ConfigInt/Row_ConfigStr; all
    ''' loops read indices 1 to ImportList_Cnt, so index 0 is never used as a column.
    ''' </summary>
    Private MeisaiCol_Num As Integer()
    Private MeisaiCol_Pos As Integer()
    Private MeisaiCol_Use As Integer()
    Private MeisaiCol_Title As String()
    Private MeisaiCol_Width As Integer()
    Private MeisaiCol_Alignment As Integer()

    ''' <summary>
    ''' MeisaiGrid_Col is the column count of every grid, MeisaiGrid_Items the fields per grid, and
    ''' MeisaiGrid_RowNo the number shown on row 0 of the grid currently being filled.
    ''' </summary>
    Private MeisaiGrid_Col As Integer
    Private MeisaiGrid_Items As Integer
    Private MeisaiGrid_FontName As String
    Private MeisaiGrid_FontSize As Decimal
    Private MeisaiGrid_RowNo As Integer                         '******** 画面切替による追加 ********

    Private Form_MinHeight As Integer
    Private Form_MinWidth As Integer
    Private GridWidth As Integer

    ''' <summary>
    ''' Cell that opened the column dialog, kept for MyDialogClosed because the dialog is non-modal.
    ''' </summary>
    Private RowIndex As Integer
    Private ColIndex As Integer

    ''' <summary>
    ''' Snapshot of the preview's table taken by BtnStart_Click; Import_Proc reads only this copy,
    ''' so later changes in the preview do not affect a running import.
    ''' </summary>
    Dim idt As DataTable
    ''' <summary>
    ''' Sheet names returned by Get_SheetName; Excel_Load opens a preview only when this ends up
    ''' non-empty.
    ''' </summary>
    Dim SheetName() As String
    ''' <summary>
    ''' Grid holding the cell that opened the column dialog; MyDialogClosed writes the chosen letter
    ''' into it.
    ''' </summary>
    Private TargetGridView As DataGridView
    '============================================================

    Public Sub New(proc As String, userCode As String)

        ' この呼び出しはデザイナで必要です。
        InitializeComponent()

        ' Kept for the AddId and updateid columns that Import_Proc and DataUpdate write.
        R_UserCode = userCode

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    '起動時、フォームを初期表示状態に設定
    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '============================================================
        Call InitForm()
        '============================================================

    End Sub

    '表示時、フォーカスを設定
    Private Sub Me_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown

        ' Lets ImportFormatChange react to radio-button clicks from now on.
        Flg_Shown = True
    End Sub

    Private Sub InitForm()
        ' The empty constants are passed to All_load as the ini and load section arguments.
        Const IniStr As String = ""
        Const LoadStr As String = ""
        Const procName As String = "Excel取込初期化"

        '============================================================
        Dim wTxtControl As TextBox = Nothing
        Dim UpperStr As String = ""

        Dim W_Top As Integer = 0
        Dim W_Left As Integer = 0
        Dim W_Height As Integer = 0
        Dim W_Width As Integer = 0

        Dim W_TitleWidth As Integer = 0
        Dim W_DataWidth As Integer = 0
        '============================================================

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        ' The form stays hidden while settings are read and grids are built, and is shown again
        ' near the end.
        Me.Visible = False
        '============================================================
        Me.Text = "電話帳 Excel取込"
        '============================================================
        'ヘッダーの設定
        Dim UpperCtrl As String = ""

        Dim cls As New DevClassLib.ClassCommon

        ' All_load receives Ini_Other, which Load_IniSetting parses next.
        Call cls.All_load(Me, wTxtControl, UpperCtrl, IniStr, UpperStr, LoadStr, W_Top, W_Left, W_Height, W_Width, W_TitleWidth, W_DataWidth, Ini_Other)

        ' When the PhoneKeySearch form is open in admin mode, the password prompt for renaming
        ' titles is skipped.
        If MainProc.cPhoneKeySearch IsNot Nothing AndAlso MainProc.cPhoneKeySearch.IsAdminMode = True Then
            Authenticated = True
        End If

        ' A stored position of -1,-1 moves the form to 2,2.
        If Me.Top = -1 And Me.Left = -1 Then
            Me.Top = 2
            Me.Left = 2
        End If

        ' Must follow All_load, which supplies Ini_Other, and precede CmbField_Set, which reads
        ' Ini_KeyFieldName.
        Call Load_IniSetting()

        'プログラムの既定値をセット
        Call Select_Config_Phone()
        ' Select_Config_Phone has already copied AdminPassword out, so it survives
        ' Select_Config_PhoneImport reallocating PhoneKeySearchConfig. PhoneName must load before
        ' the combo and grids, which index PhoneNameInfo.
        Call Select_Config_PhoneName()
        ' PhoneName_Cnt stays -1 when the PhoneName config has no rows; the form closes and clears
        ' its MainProc reference.
        If PhoneName_Cnt < 0 Then
            MessageBox.Show("設定データ(PhoneName)がありません。処理を終了します。", procName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()
            MainProc.cPhoneImport = Nothing
            Exit Sub
        End If

        ' Also sets the serial defaults, grid layout, fonts and sleep time that the following
        ' steps use.
        Call Select_Config_PhoneImport()
        If ImportList_Cnt < 0 Then
            MessageBox.Show("設定データ(ImportList)がありません。処理を終了します。", procName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()
            MainProc.cPhoneImport = Nothing
            Exit Sub
        End If

        '============================================================
        Call CmbField_Set("Init")
        ' GridCnt is still 0 here, so Frm_Resize only sizes the panel; the grids are created later
        ' by Floor_Disp.
        Call Frm_InitialConfig()

        Me.MaximumSize = New Size(SagyouWidth - 2, SagyouHeight)
        Me.MinimumSize = New Size(Form_MinWidth, Form_MinHeight)

        Panel_Import.Hide()

        ' Computes KeyColumnNo from the key field that CmbField_Set has just selected.
        Call TargetCol_Set()

        ' "#Desktop", the default Select_Config_PhoneImport supplies, becomes the desktop folder
        ' with a trailing backslash; any other value is used as the file path.
        Select Case Excel_Name
            Case "#Desktop"
                TxtFile.Text = Environment.GetFolderPath(Environment.SpecialFolder.Desktop) & "\"

            Case Else
                TxtFile.Text = Excel_Name
        End Select

        ' Shown as four digits: a year of 1000 gives "1000" and a number of 1 gives "0001".
        TxtSerialNo1.Text = CStr(Serial_Year).PadLeft(4, "0"c)
        TxtSerialNo2.Text = CStr(Serial_Number).PadLeft(4, "0"c)
        TxtLine.Text = Start_Line
        TxtSheet.Text = "1"

        ' Builds one grid per MeisaiGrid_Items fields from PhoneNameInfo.
        Call Floor_Disp()
        BtnStart.Focus()

        Me.Visible = True

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        ' Only warns; loading continues even when the AddDate field is missing.
        Call CheckDB()

    End Sub

    '■概要
    'フィールド名、入出力キーの初期設定とプルダウンの内容セットを行う
    Private Sub CmbField_Set(Optional mode As String = "Init")
        ' Titles in PhoneNameInfo order, so combo index i is PhoneNameInfo(i).
        Dim str(PhoneNameInfo.Length - 1) As String

        For i As Integer = 0 To PhoneNameInfo.Length - 1
            str(i) = PhoneNameInfo(i).Title
        Next i

        ' "Init" prefers the title saved as KeyFieldName, then the first field named serialno (any
        ' case), and otherwise keeps index 0. "Redisp" refills the list after a rename and
        ' restores the old index.
        Select Case mode
            Case "Init"
                ' Clearing the items changes the selection, which raises
                ' CmbField_SelectedIndexChanged, so TargetCol_Set and the preview notice run
                ' again.
                CmbField.Items.Clear()
                CmbField.Items.AddRange(str)
                If CmbField.Items.Count >= 1 Then
                    CmbField.SelectedIndex = 0
                    If Ini_KeyFieldName <> "" Then
                        If CmbField.Items.Contains(Ini_KeyFieldName) = True Then
                            CmbField.Text = Ini_KeyFieldName
                            Exit Sub
                        End If
                    End If
                    For i As Integer = 0 To PhoneNameInfo.Length - 1
                        If PhoneNameInfo(i).FieldName.ToLower = "serialno" Then
                            CmbField.SelectedIndex = i
                            Exit Sub
                        End If
                    Next i
                End If
            Case "Redisp"
                ' Any exception while restoring the old selection is ignored, leaving whatever
                ' selection the refill produced.
                Try
                    Dim selectedIdx As Integer = CmbField.SelectedIndex
                    CmbField.Items.Clear()
                    CmbField.Items.AddRange(str)
                    CmbField.SelectedIndex = selectedIdx
                Catch ex As Exception
                End Try
        End Select

    End Sub

    Private Sub CheckDB()

        Dim Cls As New DevClassLib.ClassPhone()

        ' Only warns; the form stays usable when the field is missing.
        If Cls.ExistField("adddate") = False Then
            MessageBox.Show("電話帳テーブルに「AddDate」フィールドが存在しません。データベースを最新化してください。", "電話帳初期化処理", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If

    End Sub

    Private Sub Frm_InitialConfig()
        ' Keeps the form inside the working area, then resizes the grid area.
        If Me.Width > SagyouWidth Then
            Me.Width = SagyouWidth - 2
        End If
        Call Frm_Resize()
    End Sub

    'リサイズ処理　（パネルと部品をシートの大きさに合わせリサイズ）
    Private Sub Frm_Resize()

        ' Each grid is 28 pixels shorter than the list panel, the same figure Floor_Disp uses when
        ' it creates them.
        flpDialogList.Height = Panel_Import.Height - 8
        flpDialogList.Width = Panel_Import.Width

        Dim vHeight As Integer
        vHeight = flpDialogList.Height - 28
        ' Runs from 1 to GridCnt because the GridView array is filled from index 1.
        For i As Integer = 1 To GridCnt
            GridView(i).Height = vHeight
        Next

    End Sub

    Private Sub Me_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.ResizeEnd
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Call Frm_InitialConfig()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Opens the file dialog in the folder of the current path, or in the Documents folder when the
    ''' box is blank, and loads the preview once a file is chosen.
    ''' </summary>
    Private Sub Pf_Serch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnFile.Click

        Dim ofd As New OpenFileDialog()

        ofd.FileName = IO.Path.GetFileName(TxtFile.Text)
        If Trim(TxtFile.Text) = "" Then
            ofd.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        Else
            ofd.InitialDirectory = IO.Path.GetDirectoryName(TxtFile.Text)
        End If

        ' There is one filter entry covering .xls, .xlsx and .xlsm.
        ofd.Filter = _
            "Excelファイル(*.xls;*.xlsx;*.xlsm)|*.xls;*.xlsx;*.xlsm"
        ofd.FilterIndex = 2
        ofd.Title = "開くファイルを選択してください。"
        ofd.RestoreDirectory = True
        ofd.CheckFileExists = True
        ofd.CheckPathExists = True

        If ofd.ShowDialog(Me) = DialogResult.OK Then
            TxtFile.Text = ofd.FileName
            Me.Refresh()
            Call Excel_Load()
        End If

    End Sub

    ''' <summary>
    ''' Checks the path, reads the sheet names, resets the start line to its configured default and
    ''' opens the preview; the mapping panel is shown only when the preview reports "OK".
    ''' </summary>
    Private Sub Excel_Load()

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        ' A blank path or a missing file stops here with a message.
        If TxtFile.Text.Trim = "" Then
            MessageBox.Show("ファイル名を指定してください。", "プレビュー表示", MessageBoxButtons.OK, MessageBoxIcon.Information)
            TxtFile.Focus()
            Exit Sub
        End If

        If IO.File.Exists(TxtFile.Text) = False Then
            MessageBox.Show("ファイルが存在しません。", "プレビュー表示", MessageBoxButtons.OK, MessageBoxIcon.Information)
            TxtFile.Focus()
            Exit Sub
        End If

        Dim result As String
        SheetName = Nothing
        Dim cls_Excel As New DevClassLib.ClassExcel
        ' The sheet number comes from TxtSheet through Val, so text that is not numeric gives 0.
        result = cls_Excel.Get_SheetName(TxtFile.Text, Val(TxtSheet.Text), SheetName)
        ' After "NG" the code still checks SheetName, so the preview opens only when names were
        ' returned.
        If result = "NG" Then
            MessageBox.Show("ファイルが存在しないか、破損しています。ファイルを確認してください。", "プレビュー表示", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If

        If SheetName IsNot Nothing AndAlso SheetName.Length > 0 Then

            TxtLine.Text = Start_Line
            ' Clears any selected cell in every grid before the new preview appears.
            For i As Integer = 1 To GridCnt
                GridView(i).CurrentCell = Nothing
            Next

            Call Excel_Preview()
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

            If MainProc.cPhoneImpPreview IsNot Nothing Then
                If MainProc.cPhoneImpPreview.PreviewResult = "OK" Then
                    Panel_Import.Show()
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Only one preview exists at a time: an open one is closed and replaced with a new one built
    ''' from the current sheet names, sheet number, start line and grid font.
    ''' </summary>
    Private Sub Excel_Preview()

        If MainProc.cPhoneImpPreview IsNot Nothing Then
            MainProc.cPhoneImpPreview.Close()
            MainProc.cPhoneImpPreview = Nothing
        End If

        MainProc.cPhoneImpPreview = New PhoneSearch.PhoneImpPreview(SheetName, Val(TxtSheet.Text), Val(TxtLine.Text), MeisaiGrid_FontName, MeisaiGrid_FontSize)
        MainProc.cPhoneImpPreview.Show()

    End Sub

    Private Sub BtnPreview_Click(sender As Object, e As EventArgs) Handles BtnPreview.Click
        Call Excel_Load()
    End Sub

    Private Sub TxtFile_KeyDown(sender As Object, e As KeyEventArgs) Handles TxtFile.KeyDown
        Select Case e.KeyCode
            Case Keys.Enter
                Call Excel_Load()
        End Select

    End Sub

    ''' <summary>
    ''' Rejects values that are not numeric or are below 1; the preview is rebuilt only when one is
    ''' already open, and focus then moves to the start-line box.
    ''' </summary>
    Private Sub TxtSheet_KeyDown(sender As Object, e As KeyEventArgs) Handles TxtSheet.KeyDown
        Select Case e.KeyCode
            Case Keys.Enter
                If IsNumeric(TxtSheet.Text) = False OrElse Val(TxtSheet.Text) < 1 Then
                    MessageBox.Show("１以上の数字で入力してください。", "入力エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If
                If MainProc.cPhoneImpPreview IsNot Nothing Then
                    Excel_Preview()
                End If
                TxtLine.Focus()
        End Select
    End Sub

    ''' <summary>
    ''' Same check as the sheet box; a valid line is passed to the open preview as a "ChangeLine"
    ''' notice with the text as its option.
    ''' </summary>
    Private Sub TxtStaLine_KeyDown(sender As Object, e As KeyEventArgs) Handles TxtLine.KeyDown

        Select Case e.KeyCode
            Case Keys.Enter
                If IsNumeric(TxtLine.Text) = False OrElse Val(TxtLine.Text) < 1 Then
                    MessageBox.Show("１以上の数字で入力してください。", "入力エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If
                If MainProc.cPhoneImpPreview IsNot Nothing Then
                    MainProc.cPhoneImpPreview.NotifyProcess(Me.Name, "ChangeLine", -1, TxtLine.Text)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Handles clicks in any field grid. A click in the Excel column cell opens the column picker
    ''' near the cursor, and a click in the name cell lets the user rename the field after a
    ''' password check.
    ''' </summary>
    Private Sub MeisaiGridView_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs)
        Dim targetGrid As DataGridView = DirectCast(sender, DataGridView)

        ' Screen coordinates of the cursor, used to place the dialogs next to the click.
        Dim clickX As Integer = System.Windows.Forms.Cursor.Position.X
        Dim clickY As Integer = System.Windows.Forms.Cursor.Position.Y

        If e.Button = MouseButtons.Left AndAlso (e.RowIndex >= 0 And e.ColumnIndex >= 0) Then

            Dim selectedCell As DataGridViewCell = targetGrid.Rows(e.RowIndex).Cells(e.ColumnIndex)

            'クリックされた内容をMeisaiColキーから各行Indexに置き換え
            Dim selectedRec As Integer = CInt(targetGrid.Rows(e.RowIndex).Cells(0).Value) - 1   '0から始まる行Index
            Dim txtTitle As String = ""

            Select Case e.ColumnIndex
                Case Col_ExcelCol
                    If PhoneNameInfo(selectedRec).EditMode <> 0 AndAlso Not PhoneNameInfo(selectedRec).ImpOpt1.StartsWith("固定") AndAlso IsSelectingColumn = False Then
                        RowIndex = e.RowIndex
                        ColIndex = e.ColumnIndex
                        IsSelectingColumn = True
                        TargetGridView = targetGrid
                        ' Keeps the 380-pixel-high dialog above the form's bottom edge.
                        If clickY + 380 > Me.Bottom Then
                            clickY = Me.Bottom - 380
                        End If
                        ' The dialog is shown non-modally, so the result is handled later in
                        ' MyDialogClosed using RowIndex, ColIndex and TargetGridView saved above.
                        MyDialog = New Dialog1("COLUMN_PhoneIMP", False, "", clickX, clickY)
                        '############ 「結果セットがあると閉じボタンまたはESCキーで閉じた時のイベントが取得できません。DialogResultでキャンセル（NG）を設定しています。
                        AddHandler MyDialog.FormClosed, AddressOf MyDialogClosed  'デリゲートによる独自イベント
                        MyDialog.Show()
                    End If

                Case Col_Name
                    Dim iDlgX As Integer = clickX
                    Dim iDlgY As Integer = clickY
                    ' Same clamp for the 180-pixel-high input dialog.
                    If clickY + 180 > Me.Bottom Then
                        iDlgY = Me.Bottom - 180
                    End If
                    Dim inputDlg As PhoneSearch.InputDialog
                    ' Once the password has been accepted, Authenticated stays True for the rest
                    ' of the form's life, so later renames skip the prompt.
                    If Authenticated = False Then
                        inputDlg = New PhoneSearch.InputDialog("項目名変更用のパスワードを入力してください。", "パスワード認証", "", iDlgX, iDlgY, "Pass", "")
                        inputDlg.ShowDialog()
                        If inputDlg.Result = "OK" Then
                            Dim responseText As String = inputDlg.ResponseText.Trim
                            inputDlg.Dispose()  '＊使い終わったら破棄
                            ' The trimmed input is compared exactly with AdminPassword; a wrong
                            ' password or a cancelled prompt ends the click.
                            If responseText <> AdminPassword Then
                                MessageBox.Show("パスワードが違います", "パスワード認証", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                Exit Sub
                            Else
                                Authenticated = True
                            End If
                        Else
                            Exit Sub
                        End If
                    End If

                    ' Create a new instance of the InputDialog form with specified values
                    inputDlg = New PhoneSearch.InputDialog("電話帳項目名を入力してください。", "電話帳項目名入力", selectedCell.Value.ToString, iDlgX, iDlgY, "", "")

                    ' Show the dialog modally (blocking usage of other windows)
                    inputDlg.ShowDialog()

                    ' Check the result of the dialog
                    If inputDlg.Result = "OK" Then
                        ' Get the response text from the input dialog
                        Dim responseText As String = inputDlg.ResponseText

                        ' A blank or unchanged title is ignored; otherwise the cell, PhoneNameInfo
                        ' and the PhoneName config row are updated and the combo is refilled with
                        ' the new title.
                        If responseText.Trim <> "" Then
                            txtTitle = responseText.Trim
                            inputDlg.Dispose()  '＊使い終わったら破棄

                            If txtTitle <> PhoneNameInfo(selectedRec).Title Then
                                selectedCell.Value = txtTitle
                                PhoneNameInfo(selectedRec).Title = txtTitle
                                ' Single quotes are doubled so the title can sit inside the SQL
                                ' string literal.
                                Call DataUpdate(PhoneNameInfo(selectedRec).Number, TitleField & " = '" & PhoneNameInfo(selectedRec).Title.Replace("'", "''") & "'")
                                Call CmbField_Set("Redisp")
                            End If
                        End If
                    End If
            End Select

        End If

    End Sub


    ''' <summary>
    ''' Applies the column dialog's result. Cancel, or any result other than OK and Yes, changes
    ''' nothing; OK clears the field's column; Yes assigns the chosen column letter. The change is
    ''' then saved to M90_Config, the grid row is redrawn and the preview is told to refresh its
    ''' columns.
    ''' </summary>
    Private Sub MyDialogClosed(sender As Object, e As FormClosedEventArgs)
        ' The grid's TabIndex equals its GridView index, set in Floor_Disp.
        Dim targetTabIndex As Integer = TargetGridView.TabIndex

        ' Get the response from Dialog1, accounting for the Cancel option
        Dim dlg As Dialog1 = DirectCast(sender, Dialog1)

        Me.Enabled = True
        IsSelectingColumn = False

        If dlg.DialogResult = DialogResult.Cancel Then
            dlg.Dispose()  '＊使い終わったら破棄
            GridView(targetTabIndex).CurrentCell = Nothing
            Exit Sub
        Else
            Dim needUpdate As Boolean = False
            If dlg.DialogResult = DialogResult.OK Then
                TargetGridView.Item(ColIndex, RowIndex).Value = ""
                ' Clearing a field that was imported ("あり") changes the preview's columns, so the
                ' preview must be told.
                If TargetGridView.Item(Col_ImportFlg, RowIndex).Value = "あり" Then
                    needUpdate = True
                End If
                TargetGridView.Item(Col_ImportFlg, RowIndex).Value = "なし"
            ElseIf dlg.DialogResult = DialogResult.Yes Then
                ' The dialog returns a 1-based column number, which is turned into a letter name
                ' such as 28 into "AB".
                Dim excelColName As String = ConvertToLetter(dlg.ResultTxt)
                ' Picking the column the field already has does nothing further.
                If TargetGridView.Item(ColIndex, RowIndex).Value = excelColName Then
                    dlg.Dispose()  '＊使い終わったら破棄
                    GridView(targetTabIndex).CurrentCell = Nothing
                    Exit Sub
                Else
                    needUpdate = True
                    ' A column already used by another field only brings up a warning; the new
                    ' mapping is still saved, so two fields can read the same column.
                    For i As Integer = 0 To PhoneNameInfo.Length - 1
                        If PhoneNameInfo(i).ExcelCol = excelColName Then
                            dlg.Hide()
                            MessageBox.Show(excelColName & " は No." & 1 + i & "「" & PhoneNameInfo(i).Title & "」で既に使用されています。", "設定確認", MessageBoxButtons.OK, MessageBoxIcon.Hand)
                            Exit For
                        End If
                    Next
                    TargetGridView.Item(ColIndex, RowIndex).Value = excelColName
                    TargetGridView.Item(Col_ImportFlg, RowIndex).Value = "あり"
                End If
            Else
                dlg.Dispose()  '＊使い終わったら破棄
                GridView(targetTabIndex).CurrentCell = Nothing
                Exit Sub
            End If

            Dim targetRow As Integer

            Me.Refresh()

            dlg.Dispose()  '＊使い終わったら破棄

            ' Converts the grid row back to the PhoneNameInfo index through the displayed number,
            ' as in the click handler.
            targetRow = CInt(TargetGridView.Rows(RowIndex).Cells(0).Value) - 1
            PhoneNameInfo(targetRow).ExcelCol = TargetGridView.Item(ColIndex, RowIndex).Value

            ' Writes the letter into the format-specific column named by ExcelColField for this
            ' field's PhoneName row.
            Call DataUpdate(PhoneNameInfo(targetRow).Number, ExcelColField & " = '" & PhoneNameInfo(targetRow).ExcelCol & "'")

            'Configが最新化されていないので更新 0～
            PhoneName(targetRow) = Data_Config

            '対象項目を更新
            Call TargetCol_Set()

            ' Recomputes the first displayed number of this grid the same way Floor_Disp does
            ' (grid 1 gives 1, grid 2 with 25 fields per grid gives 26), so the redrawn row keeps
            ' its number.
            If targetTabIndex = 1 Then
                MeisaiGrid_RowNo = targetTabIndex
            Else
                MeisaiGrid_RowNo = (targetTabIndex - 1) * MeisaiGrid_Items + 1
            End If

            For j As Integer = 1 To ImportList_Cnt
                If MeisaiCol_Use(j) = 1 Then
                    Call MeisaiGrid_Meisai(RowIndex, MeisaiCol_Pos(j), MeisaiCol_Num(j), targetRow, TargetGridView)
                End If
            Next

            GridView(targetTabIndex).CurrentCell = Nothing

            BtnPreview.Focus()

            If needUpdate = True Then
                If MainProc.cPhoneImpPreview IsNot Nothing Then
                    MainProc.cPhoneImpPreview.NotifyProcess(Me.Name, "UpdateCols", -1, "")
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Turns a 1-based column number into letters using integer division by 676 and 26. Example: 28
    ''' gives letter_2 = 1 and letter_3 = 2, so "AB"; 703 gives 1, 1 and 1, so "AAA".
    ''' </summary>
    Private Function ConvertToLetter(ByVal colNumber As Integer) As String

        Dim letter As String = String.Empty

        Dim letter_1, letter_2, letter_3 As Integer

        Try

            ' Only numbers above 702 ("ZZ") need a third letter.
            If colNumber > 702 Then
                letter_1 = Int((colNumber - 26 - 1) / 676)
            End If
            letter_2 = Int((colNumber - (letter_1 * 26 * 26) - 1) / 26)
            letter_3 = colNumber - (letter_1 * 26 * 26) - (letter_2 * 26)

            If letter_1 > 0 Then : letter = Chr(letter_1 + 64) : End If
            If letter_2 > 0 Then : letter = letter & Chr(letter_2 + 64) : End If
            If letter_3 > 0 Then : letter = letter & Chr(letter_3 + 64) : End If

        Catch ex As Exception
            Throw ex

        End Try

        Return letter

    End Function

    ''' <summary>
    ''' Remembers, in the grid's Tag, a row that was already selected when the button went down, so
    ''' MouseUp can deselect it; the calls on sender are late-bound.
    ''' </summary>
    Private Sub MeisaiGridView_MouseDown(sender As Object, e As MouseEventArgs)

        Dim hti As Object = sender.HitTest(e.X, e.Y)
        sender.Tag = Nothing

        If hti.Type = DataGridViewHitTestType.RowHeader OrElse hti.Type = DataGridViewHitTestType.Cell Then

            With sender.Rows(hti.RowIndex)
                If .Selected Then
                    sender.Tag = hti.RowIndex
                End If
            End With

        End If

    End Sub

    ''' <summary>
    ''' Releasing any button except the right one over a remembered row deselects it and clears the
    ''' current cell, so clicking a selected row toggles it off.
    ''' </summary>
    Private Sub MeisaiGridView_MouseUp(sender As Object, e As MouseEventArgs)

        Dim targetGrid As DataGridView = DirectCast(sender, DataGridView)

        If TypeOf sender.Tag Is Integer Then
            If e.Button <> MouseButtons.Right Then
                sender.Rows(CInt(sender.Tag)).Selected = False
                targetGrid.CurrentCell = Nothing
            End If
        End If

    End Sub

    ''' <summary>
    ''' Validates the serial boxes, the loaded sheet, the key field mapping and every mapped column,
    ''' copies the preview table, asks for confirmation through INFO_S_Phone and then runs
    ''' Import_Proc.
    ''' </summary>
    Private Sub BtnStart_Click(sender As Object, e As EventArgs) Handles BtnStart.Click

        Const procName As String = "Excel取込処理"

        ' An open column dialog is closed first, which runs MyDialogClosed before the import
        ' starts.
        If IsSelectingColumn = True Then
            MyDialog.Close()
        End If

        If IsNumeric(TxtSerialNo1.Text) = True Then
            Serial_Year = CInt(TxtSerialNo1.Text)
        Else
            MessageBox.Show("連番入力エラー", procName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            TxtSerialNo1.Focus()
            Exit Sub
        End If

        If IsNumeric(TxtSerialNo2.Text) = True Then
            Serial_Number = CInt(TxtSerialNo2.Text)
        Else
            MessageBox.Show("連番入力エラー", procName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            TxtSerialNo2.Focus()
            Exit Sub
        End If

        If TargetColumnCount = 0 Then
            MessageBox.Show("取込元Excelファイルを選択してください。", procName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ' Refreshes KeyColumnNo from the current combo selection; 0 means the chosen key field has
        ' no Excel column.
        Call TargetCol_Set()
        If KeyColumnNo = 0 Then
            MessageBox.Show("取込キーが取込対象として設定されていません。" &
                            "「" & CmbField.Text & "」のExcel列名を指定するか、取込キーのプルダウンリストを取込が「あり」になっている項目に変更してください。", procName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        If TargetCol_Check() = False Then
            Exit Sub
        End If

        ' Relies on the preview form still being open, since its Wdt table is copied here.
        idt = MainProc.cPhoneImpPreview.Wdt.Copy

        Import_Cnt = idt.Rows.Count - (Val(TxtLine.Text) - 1)

        MyDialog = New PhoneSearch.Dialog1("INFO_S_Phone", False, "", -1, -1)

        MyDialog.ShowDialog()

        If MyDialog.DialogResult = DialogResult.Cancel Then
            MyDialog.Dispose()  '＊使い終わったら破棄
            Exit Sub
        End If

        MyDialog.Dispose()  '＊使い終わったら破棄

        Call Import_Proc()

    End Sub

    ''' <summary>
    ''' For each sheet row from the start line it fills Data_PhoneRec from the mapped columns and
    ''' fixed values, reads the key, then inserts a new record or updates the live records with that
    ''' key. It returns False after any exception; rows already written stay written, since no
    ''' transaction is opened here.
    ''' </summary>
    Private Function Import_Proc() As Boolean

        Dim cls As New DevClassLib.ClassPhone
        Dim clsDB As New DevClassLib.ClassDB
        Dim progress As New DevClassLib.Progress

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        Try
            Dim phonekeyFieldName As String = ""
            Dim excelValue As String = ""
            Dim cellValue As String

            ' The key field is the PhoneNameInfo entry whose title is shown in CmbField; when none
            ' matches, phonekeyFieldName stays "".
            For i As Integer = 0 To PhoneNameInfo.Length - 1
                If PhoneNameInfo(i).Title = CmbField.Text Then
                    phonekeyFieldName = PhoneNameInfo(i).FieldName
                    Exit For
                End If
            Next

            Dim addCnt As Integer = 0
            Dim updCnt As Integer = 0
            Dim noUpdCnt As Integer = 0
            Dim errCnt As Integer = 0
            Dim maxCnt As Integer = idt.Rows.Count
            ' The serial boxes are read again here, with implicit conversion from text.
            Dim serialYear As Integer = MainProc.cPhoneImport.TxtSerialNo1.Text
            Dim serialNo As Integer = MainProc.cPhoneImport.TxtSerialNo2.Text
            Dim cnt1 As Integer = 0
            Proc_cnt1 = 0

            Proc_cnt2 = Import_Cnt
            Proc_Max = Import_Cnt

            MyDialog = New PhoneSearch.Dialog1("PROGRESS_Phone", False, "", -1, -1)
            MyDialog.Show()

            Dim isEndLine As Boolean = False

            ' Runs from the 1-based start line to the table's row count; row i is read at
            ' zero-based index i - 1.
            For i As Integer = CInt(Val(TxtLine.Text)) To maxCnt
                Dim searchResult As String
                Dim needAdd As Boolean, skipRow As Boolean
                Dim hasError As Boolean = False

                cls.PhoneClear(Data_PhoneRec)

                ' After an "#END" row, later rows are no longer read and are all counted as
                ' skipped.
                If Not isEndLine Then
                    For j As Integer = 0 To PhoneNameInfo.Length - 1
                        cellValue = ""
                        If PhoneNameInfo(j).ExcelCol <> "" Then
                            Dim colIdx As Integer = AlphaToNum(PhoneNameInfo(j).ExcelCol)
                            ' A column past the table's last column leaves the value empty and
                            ' does not call SetFieldData.
                            If colIdx <= idt.Columns.Count Then
                                cellValue = idt.Rows(i - 1)(colIdx - 1).ToString
                                If PhoneNameInfo(j).FieldName.ToLower = "serialno" AndAlso IsNumeric(cellValue) = False Then
                                    ' A non-numeric serialno counts as an error row, except "#END"
                                    ' when serialno is also the key field, which marks the end of
                                    ' the data.
                                    If cellValue <> "#END" OrElse phonekeyFieldName.ToLower <> "serialno" Then
                                        hasError = True
                                        errCnt += 1
                                        Exit For
                                    Else
                                        ' Taken here: SetFieldData turns it into serialno 0, which
                                        ' would be added as a new row.
                                        isEndLine = True
                                    End If
                                End If
                                Call cls.SetFieldData(PhoneNameInfo(j).FieldName, Data_PhoneRec, cellValue)
                            End If
                        End If
                        ' A fixed value is the text after the first "|" in ImpOpt1, so "固定|0"
                        ' stores "0"; it is applied after any Excel value and overrides it.
                        If PhoneNameInfo(j).ImpOpt1.StartsWith("固定") Then
                            cellValue = GetSplitData(1, PhoneNameInfo(j).ImpOpt1)
                            Call cls.SetFieldData(PhoneNameInfo(j).FieldName, Data_PhoneRec, cellValue)
                        End If

                    Next
                End If

                needAdd = False
                skipRow = False

                If isEndLine Then
                    excelValue = "#END"
                Else
                    If hasError Then
                        excelValue = "#ERR"
                    Else
                        ' The key is read back from the record, so it is in the form SetFieldData
                        ' stored.
                        excelValue = cls.GetFieldData(phonekeyFieldName, Data_PhoneRec).Trim
                    End If
                End If
                ' An empty key always means a new record, without searching.
                If excelValue = "" Then
                    needAdd = True
                ElseIf excelValue = "#END" Then
                    isEndLine = True
                End If

                ' End-marker and error rows are routed to the skipped count.
                If isEndLine OrElse hasError Then
                    skipRow = True
                End If

                If skipRow Then
                    noUpdCnt += 1
                Else
                    If needAdd Then
                        searchResult = "NEW"
                    Else
                        ' One WHERE condition on the key; a serialno key is written as a number,
                        ' any other key as a quoted string.
                        ReDim cls.KeyWhere(0)
                        '検索用のKeyWhereを作る
                        Select Case phonekeyFieldName.ToLower
                            Case "serialno"
                                cls.KeyWhere(0) = phonekeyFieldName & " = " & NumericKeyLiteral(excelValue)
                            Case Else
                                cls.KeyWhere(0) = phonekeyFieldName & " = '" & excelValue.Replace("'", "''") & "'"
                        End Select

                        ' Any result other than "OK" is treated as no match and leads to an
                        ' insert.
                        searchResult = cls.PhoneGetRows(3)
                    End If

                    If searchResult <> "OK" Then
                        ' No matching record found, add a new record at the end of the phone book
                        Data_PhoneRec.M01_RecordKey = serialYear & serialNo.ToString.PadLeft(4, "0")
                        serialNo += 1

                        ' A blank DelFlg defaults to "0", the value the UPDATE's WHERE clause
                        ' matches.
                        If Data_PhoneRec.M01_DelFlg = "" Then
                            Data_PhoneRec.M01_DelFlg = "0"
                        End If
                        Data_PhoneRec.M01_AddDate = Format(Now(), "yyyy/MM/dd HH:mm:ss")
                        Data_PhoneRec.M01_AddId = R_UserCode
                        Data_PhoneRec.M01_AddTerminal = System.Net.Dns.GetHostName()

                        addCnt += 1
                        cls.PhoneInsert(Data_PhoneRec)

                    Else
                        ' Found a match, get the record
                        sPhoneRec = cls.Get_Back_Phone(0)
                        cls.GetRecordCount()

                        Dim updValues As String = ""

                        ' Only editable, mapped fields are written, using the values already
                        ' stored in Data_PhoneRec; check and memo are bracketed as column names.
                        For j As Integer = 0 To PhoneNameInfo.Length - 1
                            Dim targetCol As String = PhoneNameInfo(j).FieldName
                            cellValue = ""
                            If PhoneNameInfo(j).EditMode <> 0 AndAlso PhoneNameInfo(j).ExcelCol <> "" Then

                                cellValue = cls.GetFieldData(PhoneNameInfo(j).FieldName, Data_PhoneRec)
                                If updValues <> "" Then
                                    updValues &= ","
                                End If
                                Select Case targetCol.ToLower
                                    Case "check", "memo"
                                        targetCol = "[" & targetCol & "]"
                                End Select
                                updValues &= targetCol & " = " & "'" & cellValue.Replace("'", "''") & "'"
                            End If
                        Next

                        clsDB.DB_Connect(cnn, HiKg, HiKan)

                        lstrSQL = "UPDATE M01_Phone SET "
                        lstrSQL &= updValues
                        lstrSQL &= ",updatedate      = '" & Format(Now(), "yyyy/MM/dd HH:mm:ss") & "'"
                        lstrSQL &= ",updateid        = '" & R_UserCode & "'"
                        lstrSQL &= ",updateterminal  = '" & System.Net.Dns.GetHostName() & "'"
                        ' Updates every record with DELFLG '0' and the key value, so duplicate
                        ' keys are all updated and counted as one.
                        lstrSQL &= " WHERE DELFLG    = '0'"

                        Select Case phonekeyFieldName.ToLower
                            Case "serialno"
                                lstrSQL &= " AND   " & phonekeyFieldName & " = " & NumericKeyLiteral(excelValue)
                            Case Else
                                lstrSQL &= " AND   " & phonekeyFieldName & " = '" & excelValue.Replace("'", "''") & "'"
                        End Select

                        cnn.Execute(lstrSQL)
                        clsDB.DB_Disconnect(cnn)

                        updCnt += 1
                    End If
                End If

                cnt1 += 1
                System.Threading.Thread.Sleep(MainProc.cPhoneImport.MeiSleepTime)

                MyDialog.Lbl_Progress2.Text = cnt1

                ' Setting the value one past and then back makes the bar show the new value at
                ' once; at Maximum, Maximum is raised by one for the step and then lowered again.
                If MyDialog.ProgressBar1.Value < cnt1 Then
                    If cnt1 < MyDialog.ProgressBar1.Maximum Then
                        MyDialog.ProgressBar1.Value = cnt1 + 1
                        MyDialog.ProgressBar1.Value = cnt1
                    Else
                        MyDialog.ProgressBar1.Maximum += 1
                        MyDialog.ProgressBar1.Value = cnt1 + 1
                        MyDialog.ProgressBar1.Value = cnt1
                        MyDialog.ProgressBar1.Maximum -= 1     'プログレスバーが100%に達すると時間計る時自動リセットされる仕様
                    End If
                Else
                    MyDialog.ProgressBar1.Value = cnt1
                End If
                MyDialog.Refresh()

            Next

            MyDialog.Close()
            MyDialog.Dispose()  '＊使い終わったら破棄

            ' Error rows are reported in a single message after the loop, not per row.
            If errCnt > 0 Then
                MessageBox.Show(errCnt & "件のレコードに問題があったため取込をスキップしました。" & vbCrLf & "数値型の項目に文字が含まれていないか確認してください。", "取込データチェック", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
            ' When any record was added, the PhoneImport config's year (yobi1) is raised by one
            ' and the boxes are reset to the next year and number 0001, so later imports get
            ' different record keys.
            If addCnt > 0 Then
                Import_AddCnt = addCnt
                Import_UpdCnt = updCnt
                Import_NoCnt = noUpdCnt
                MyDialog = New PhoneSearch.Dialog1("INFO_E_Phone", False, "", -1, -1)
                MyDialog.ShowDialog()

                If MyDialog.DialogResult = DialogResult.Cancel Then
                    MyDialog.Dispose()  '＊使い終わったら破棄
                End If

                clsDB.DB_Connect(cnn, HiKg, HiKan)

                serialYear = serialYear + 1
                lstrSQL = "UPDATE M90_Config SET " &
                                        "yobi1 = '" & serialYear & "'" &
                                        " WHERE Configname = 'PhoneImport' AND Number = 0"
                cnn.Execute(lstrSQL)
                clsDB.DB_Disconnect(cnn)

                MainProc.cPhoneImport.TxtSerialNo1.Text = serialYear.ToString.PadLeft(4, "0")

                serialNo = 1
                MainProc.cPhoneImport.TxtSerialNo2.Text = serialNo.ToString.PadLeft(4, "0")

            ElseIf updCnt > 0 Then
                Import_AddCnt = addCnt
                Import_UpdCnt = updCnt
                Import_NoCnt = noUpdCnt
                MyDialog = New PhoneSearch.Dialog1("INFO_E_Phone", False, "", -1, -1)
                MyDialog.ShowDialog()

                If MyDialog.DialogResult = DialogResult.Cancel Then
                    MyDialog.Dispose()  '＊使い終わったら破棄
                End If
            End If

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        Catch ex As Exception

            MessageBox.Show("取込が正常に行われませんでした。" & ex.Message, "取込処理", MessageBoxButtons.OK, MessageBoxIcon.Error)

            If MyDialog IsNot Nothing AndAlso MyDialog.Visible = True Then
                MyDialog.Close()
                MyDialog.Dispose()  '＊使い終わったら破棄
            End If

            Return False
        End Try
        cls = Nothing
        clsDB = Nothing
        Return True

    End Function

    ''' <summary>
    ''' Writes a numeric key as an invariant-culture round-trip number, so "0012" becomes "12"; text
    ''' that is not numeric throws, and Import_Proc's handler ends the import.
    ''' </summary>
    Private Function NumericKeyLiteral(ByVal value As String) As String
        Return CDbl(value).ToString("R", System.Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' P_Sql is one SET fragment such as "yobi1 = '...'"; the change goes to the PhoneName config
    ''' row with the given number, and the update stamps are added.
    ''' </summary>
    Private Sub DataUpdate(P_Number As Integer, P_Sql As String)

        Dim clsDB As New DevClassLib.ClassDB
        clsDB.DB_Connect(cnn, HiKg, HiKan)

        lstrSQL = "UPDATE M90_Config SET "
        lstrSQL += P_Sql
        lstrSQL += ",updatedate       = '" & Format(Now(), "yyyy/MM/dd HH:mm:ss") & "'"
        lstrSQL += ",updateid         = '" & R_UserCode & "'"
        lstrSQL += ",updateterminal   = '" & Net.Dns.GetHostName() & "'"
        lstrSQL += " WHERE configName = 'PhoneName'"
        lstrSQL += " AND   number     = " & P_Number

        cnn.Execute(lstrSQL)

        clsDB.DB_Disconnect(cnn)

    End Sub


    ''' <summary>
    ''' Reads the PhoneKeySearch config in device-switch mode; "NG" leaves a cleared record, so the
    ''' password becomes empty and no prompt is needed.
    ''' </summary>
    Private Sub Select_Config_Phone(Optional ByVal w_diviceChange As String = "")

        ReDim PhoneKeySearchConfig(0)

        Dim cls As New DevClassLib.ClassConfig
        cls.KeyD_Config.M90_configname = "PhoneKeySearch"

        If cls.ConfigSelect(Procflg.ConfigDevice, cls.KeyD_Config, w_diviceChange) = "NG" Then
            cls.ConfigClear(PhoneKeySearchConfig(0))
        Else
            PhoneKeySearchConfig(0) = cls.Get_Back_Config(0)
        End If

        If PhoneKeySearchConfig(0).M90_yobi8.Trim = "" Then
            PhoneKeySearchConfig(0).M90_yobi8 = ""
        End If

        AdminPassword = PhoneKeySearchConfig(0).M90_yobi8.Trim
        If AdminPassword = "" Then
            Authenticated = True
        End If

        cls = Nothing

    End Sub


    ''' <summary>
    ''' Loads the PhoneImport row, filling every blank or non-numeric value with a default before
    ''' use, then reads the PhoneImportList rows that define grid layout, font and the per-column
    ''' arrays.
    ''' </summary>
    Private Sub Select_Config_PhoneImport()

        ReDim PhoneKeySearchConfig(0)

        Dim cls As New DevClassLib.ClassConfig
        cls.KeyD_Config.M90_configname = "PhoneImport"

        If cls.ConfigSelect(Procflg.Config, cls.KeyD_Config, "") = "NG" Then
            cls.ConfigClear(PhoneImportConfig)
        Else
            PhoneImportConfig = cls.Get_Back_Config(0)
        End If

        With PhoneImportConfig

            If .M90_yobi1.Trim = "" OrElse IsNumeric(.M90_yobi1) = False Then
                .M90_yobi1 = "1000"
            End If
            If .M90_yobi2.Trim = "" OrElse IsNumeric(.M90_yobi2) = False Then
                .M90_yobi2 = "0001"
            End If

            If .M90_yobi4.Trim = "" Then
                .M90_yobi4 = "#Desktop"
            End If

            If .M90_yobi6.Trim = "" OrElse IsNumeric(.M90_yobi6) = False Then
                .M90_yobi6 = "2"
            End If

            If .M90_yobi15.Trim = "" OrElse IsNumeric(.M90_yobi15) = False Then
                .M90_yobi15 = "360"
            End If

            If .M90_yobi16.Trim = "" OrElse IsNumeric(.M90_yobi16) = False Then
                .M90_yobi16 = "600"
            End If

            If .M90_yobi17.Trim = "" OrElse IsNumeric(.M90_yobi17) = False Then
                .M90_yobi17 = "100"
            End If

            If .M90_yobi18.Trim = "" Then
                .M90_yobi18 = "LightCyan"
            End If

            If .M90_yobi19.Trim = "" Then
                .M90_yobi19 = "Gold"
            End If

            If .M90_yobi20.Trim = "" OrElse IsNumeric(.M90_yobi20) = False Then
                .M90_yobi20 = "35"
            End If

            If .M90_yobi21.Trim = "" OrElse IsNumeric(.M90_yobi21) = False Then
                .M90_yobi21 = "35"
            End If

            If .M90_yobi22.Trim = "" OrElse IsNumeric(.M90_yobi22) = False Then
                .M90_yobi22 = "80"
            End If

            If .M90_yobi23.Trim = "" OrElse IsNumeric(.M90_yobi23) = False Then
                .M90_yobi23 = "35"
            End If

            If .M90_yobi24.Trim = "" OrElse IsNumeric(.M90_yobi24) = False Then
                .M90_yobi24 = "550"
            End If

            If .M90_yobi25.Trim = "" OrElse IsNumeric(.M90_yobi25) = False Then
                .M90_yobi25 = "450"
            End If

            ' yobi1 and yobi2 seed the serial boxes, yobi4 is the default file path and yobi6 the
            ' default start line; with the defaults these are 1000, 1, "#Desktop" and 2.
            Serial_Year = CInt(Val(PhoneImportConfig.M90_yobi1))
            Serial_Number = CInt(Val(PhoneImportConfig.M90_yobi2))
            Excel_Name = PhoneImportConfig.M90_yobi4
            Start_Line = CInt(Val(PhoneImportConfig.M90_yobi6))

            ImportConfig = PhoneImportConfig

        End With

        ' Stays -1 if the list is missing, which makes InitForm close the form.
        ImportList_Cnt = -1

        cls.KeyD_Config.M90_configname = "PhoneImportList"

        If cls.ConfigSelect(Procflg.Config, cls.KeyD_Config, "") = "NG" Then
            cls = Nothing
            Exit Sub
        Else
            ImportList_Cnt = cls.GetConfig_Cnt()

            ReDim ImportList(ImportList_Cnt)

            For i As Integer = 0 To ImportList_Cnt
                ImportList(i) = cls.Get_Back_Config(i)
            Next

        End If

        If ImportList_Cnt >= 0 Then
            ' Row 0 holds the grid-wide settings; each falls back to a default when not numeric or
            ' not positive (fields per grid 25, font size 9.75, minimum height 400, minimum width
            ' 800, grid width 380).
            With ImportList(0)

                If IsNumeric(.M90_yobi1) = False OrElse CInt(.M90_yobi1) <= 0 Then
                    .M90_yobi1 = "25"
                End If
                MeisaiGrid_Items = CInt(.M90_yobi1)

                If .M90_yobi3.Trim = "" Then
                    .M90_yobi3 = "Meiryo UI"
                End If
                MeisaiGrid_FontName = .M90_yobi3.Trim

                If IsNumeric(.M90_yobi4) = False OrElse CSng(.M90_yobi4) <= 0 Then
                    .M90_yobi4 = "9.75"
                End If
                MeisaiGrid_FontSize = CSng(.M90_yobi4)

                If IsNumeric(.M90_yobi5) = False OrElse CInt(.M90_yobi5) <= 0 Then
                    .M90_yobi5 = "400"
                End If
                Form_MinHeight = CInt(.M90_yobi5)

                If IsNumeric(.M90_yobi6) = False OrElse CInt(.M90_yobi6) <= 0 Then
                    .M90_yobi6 = "800"
                End If
                Form_MinWidth = CInt(.M90_yobi6)

                If IsNumeric(.M90_yobi7) = False OrElse CInt(.M90_yobi7) <= 0 Then
                    .M90_yobi7 = "380"
                End If
                GridWidth = CInt(.M90_yobi7)

                If IsNumeric(.M90_yobi18) = False OrElse CInt(.M90_yobi18) < 0 Then
                    .M90_yobi18 = "0"
                End If
                MeiSleepTime = CInt(.M90_yobi18)
                '......................................................................................
                Dim wHead As String = "PhoneImportList"       '見出し
                ' Each call fills one array, indexed like ImportList, from the setting with the
                ' given heading.
                cls.Row_ConfigInt(wHead, ImportList_Cnt, ImportList, "No", MeisaiCol_Num, 0)
                cls.Row_ConfigInt(wHead, ImportList_Cnt, ImportList, "Col", MeisaiCol_Pos, 0)
                cls.Row_ConfigInt(wHead, ImportList_Cnt, ImportList, "Wd", MeisaiCol_Width, 0)
                cls.Row_ConfigInt(wHead, ImportList_Cnt, ImportList, "使用", MeisaiCol_Use, 0)
                cls.Row_ConfigStr(wHead, ImportList_Cnt, ImportList, "Ttl", MeisaiCol_Title, 0)
                cls.Row_ConfigInt(wHead, ImportList_Cnt, ImportList, "配置", MeisaiCol_Alignment, 0)

                ' The grid column count is the highest "Col" position among used columns.
                MeisaiGrid_Col = cls.GetMaxColNumber(MeisaiCol_Use, MeisaiCol_Pos, ImportList_Cnt + 1)             '値取得

            End With
        End If
        cls = Nothing

    End Sub

    ''' <summary>
    ''' Rebuilds PhoneName and PhoneNameInfo from the PhoneName config; the checked format radio
    ''' button decides which column set supplies the Excel column and import options, and
    ''' ExcelColField is set to match for saving.
    ''' </summary>
    Private Sub Select_Config_PhoneName()

        Dim cls As New DevClassLib.ClassConfig

        ' Stays -1 when no rows are found; PhoneNameInfo then keeps its previous contents.
        PhoneName_Cnt = -1

        cls.KeyD_Config.M90_configname = "PhoneName"

        If cls.ConfigSelect(Procflg.Config, cls.KeyD_Config, "") <> "NG" Then
            PhoneName_Cnt = cls.GetConfig_Cnt()

            ReDim PhoneName(PhoneName_Cnt)
            ReDim PhoneNameInfo(PhoneName_Cnt)

            For i As Integer = 0 To PhoneName_Cnt
                PhoneName(i) = cls.Get_Back_Config(i)
                With PhoneNameInfo(i)
                    .Number = Convert.ToInt32(PhoneName(i).M90_number)
                    .FieldName = PhoneName(i).M90_value.Trim
                    .Title = PhoneName(i).M90_yobi1.Trim
                    .Alignment = Val(PhoneName(i).M90_yobi4)
                    .EditMode = Val(PhoneName(i).M90_yobi5)

                    If RBtnFormat1.Checked = True Then
                        .ExcelCol = PhoneName(i).M90_yobi14.Trim
                        .ImpOpt1 = PhoneName(i).M90_yobi15.Trim
                        .ImpOpt2 = PhoneName(i).M90_yobi16.Trim
                        .ImpOpt3 = PhoneName(i).M90_yobi17.Trim
                    ElseIf RBtnFormat2.Checked = True Then
                        .ExcelCol = PhoneName(i).M90_yobi34.Trim
                        .ImpOpt1 = PhoneName(i).M90_yobi35.Trim
                        .ImpOpt2 = PhoneName(i).M90_yobi36.Trim
                        .ImpOpt3 = PhoneName(i).M90_yobi37.Trim
                    Else
                        .ExcelCol = PhoneName(i).M90_yobi38.Trim
                        .ImpOpt1 = PhoneName(i).M90_yobi39.Trim
                        .ImpOpt2 = PhoneName(i).M90_yobi40.Trim
                        .ImpOpt3 = PhoneName(i).M90_yobi41.Trim
                    End If

                    ' A purely numeric column value such as "3" is cleared, so only letter names
                    ' count as mappings.
                    If IsNumeric(.ExcelCol) Then
                        .ExcelCol = ""
                    End If

                End With
            Next
        End If
        cls = Nothing
        If RBtnFormat1.Checked = True Then
            ExcelColField = "yobi14"
        ElseIf RBtnFormat2.Checked = True Then
            ExcelColField = "yobi34"
        Else
            ExcelColField = "yobi38"
        End If
    End Sub

    ''' <summary>
    ''' Stops at the first mapped field whose column is outside 1 to TargetColumnCount, or whose
    ''' ImpOpt1 is "自動" while it is not the key field.
    ''' </summary>
    Private Function TargetCol_Check() As Boolean
        Const procName As String = "Excel取込処理"

        Dim targetColIndex As Integer
        For i As Integer = 0 To PhoneNameInfo.Length - 1
            If PhoneNameInfo(i).ExcelCol <> "" Then
                targetColIndex = AlphaToNum(PhoneNameInfo(i).ExcelCol)
                If targetColIndex < 1 OrElse targetColIndex > Me.TargetColumnCount Then
                    MessageBox.Show("電話帳項目名「" & PhoneNameInfo(i).Title & "」は取込元Excelファイルに存在しない列（" & PhoneNameInfo(i).ExcelCol & "）が指定されています。設定を変更してください。", procName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                End If
                If PhoneNameInfo(i).ImpOpt1 = "自動" AndAlso PhoneNameInfo(i).Title <> CmbField.Text Then
                    MessageBox.Show("電話帳項目名「" & PhoneNameInfo(i).Title & "」を取込対象にする場合は、取込キー以外には指定できません。" &
                                    vbCrLf & "（取込キーのブルダウンリストを「" & PhoneNameInfo(i).Title & "」に変更してください。）", procName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return False
                End If
            End If
        Next

        Return True

    End Function

    ''' <summary>
    ''' Collects, in PhoneNameInfo order, the column number of every mapped field, for example {1,
    ''' 3} for A and C, and sets KeyColumnNo for the combo's field. With no mappings the array keeps
    ''' one element, 0.
    ''' </summary>
    Private Sub TargetCol_Set()
        'TargetColumnIndexはPhoneNameInfo情報をもとに作成（一括取込用にIndex整理）
        ReDim TargetColumnIndex(0)
        Dim idx As Integer = 0
        For i As Integer = 0 To PhoneNameInfo.Length - 1
            If PhoneNameInfo(i).ExcelCol.Trim <> "" Then
                ReDim Preserve TargetColumnIndex(idx)
                TargetColumnIndex(idx) = CInt(AlphaToNum(PhoneNameInfo(i).ExcelCol))
                idx += 1
            End If
            If PhoneNameInfo(i).Title = CmbField.Text Then
                If PhoneNameInfo(i).ExcelCol = "" Then
                    KeyColumnNo = 0
                Else
                    KeyColumnNo = CInt(AlphaToNum(PhoneNameInfo(i).ExcelCol))
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reads a column name in base 26: "AB" gives 1 × 26 + 2 = 28. The compare is case-sensitive,
    ''' so letters not in the upper-case alphabet add 0; an empty string gives "0". The number is
    ''' returned as text and callers convert it.
    ''' </summary>
    Private Function AlphaToNum(ByVal str As String) As String
        Dim num As Long

        Try
            Dim mlen As Long = Len(str)
            Dim i As Long
            For i = 1 To mlen
                num += InStr(1, "ABCDEFGHIJKLMNOPQRSTUVWXYZ", Mid(str, i, 1), vbBinaryCompare) * 26 ^ (mlen - i)
            Next
        Catch ex As Exception
            Throw ex
        End Try
        Return CStr(num)

    End Function

    ''' <summary>
    ''' Splits the PhoneName entries into grids of MeisaiGrid_Items fields each, laid out left to
    ''' right without wrapping, and wires the three mouse handlers to each grid.
    ''' </summary>
    Private Sub Floor_Disp()

        flpDialogList.Visible = False
        flpDialogList.FlowDirection = FlowDirection.LeftToRight
        flpDialogList.AutoScroll = True
        flpDialogList.WrapContents = False                      '## Falseだとスクロール幅取得が有効になる

        'ユーザーがコントロールを追加している間は、レイアウトエンジンを呼び出さないようにします。
        flpDialogList.SuspendLayout()

        Dim S_DataPos As Integer = 0
        Dim E_DataPos As Integer = -1

        Dim i As Integer

        ' Number of grids = entries (UBound + 1) divided by MeisaiGrid_Items, rounded up. With 30
        ' entries and 25 items: 30 \ 25 = 1, remainder 5, so 2 grids covering indices 0–24 and 25–29.
        GridCnt = (UBound(PhoneName, 1) + 1) \ MeisaiGrid_Items
        If (UBound(PhoneName, 1) + 1) Mod MeisaiGrid_Items > 0 Then
            GridCnt += 1
        End If

        MeisaiGrid_RowNo = 0

        ReDim GridView(GridCnt)

        For i = 1 To GridCnt
            S_DataPos = E_DataPos + 1
            ' The last index of grid i is clamped to the last entry: with 30 entries and 25 per
            ' grid, grid 2 gets 25 to 49, clamped to 29.
            E_DataPos = MeisaiGrid_Items * i - 1

            If E_DataPos > UBound(PhoneName, 1) Then E_DataPos = UBound(PhoneName, 1)

            ' Grid 1 starts numbering at 1 and each later grid at its first index plus one, such
            ' as 26.
            If i = 1 Then
                MeisaiGrid_RowNo = i
            Else
                MeisaiGrid_RowNo = S_DataPos + 1
            End If

            Dim DataGridView As New DataGridView

            DataGridView.Top = 2
            DataGridView.Height = flpDialogList.Height - 28
            DataGridView.Width = GridWidth
            DataGridView.Left = 5

            ' TabIndex doubles as the grid's GridView index for MyDialogClosed.
            DataGridView.TabIndex = i

            Call MeisaiGrid_Disp(S_DataPos, E_DataPos, DataGridView)            '列作成

            AddHandler DataGridView.CellMouseClick, New DataGridViewCellMouseEventHandler(AddressOf MeisaiGridView_CellMouseClick)
            AddHandler DataGridView.MouseDown, New MouseEventHandler(AddressOf MeisaiGridView_MouseDown)
            AddHandler DataGridView.MouseUp, New MouseEventHandler(AddressOf MeisaiGridView_MouseUp)

            flpDialogList.Controls.Add(DataGridView)


            Me.GridView(i) = DataGridView

        Next

        flpDialogList.ResumeLayout()
        flpDialogList.Visible = True

    End Sub

    ''' <summary>
    ''' Builds the columns from the used MeisaiCol entries and fills one row per PhoneNameInfo index
    ''' from S_DataPos to E_DataPos.
    ''' </summary>
    Private Sub MeisaiGrid_Disp(ByVal S_DataPos As Integer, ByVal E_DataPos As Integer, ByRef MeisaiGridView As DataGridView)

        MeisaiGridView.Visible = False
        MeisaiGridView.AllowUserToDeleteRows = False
        MeisaiGridView.Columns.Clear()
        MeisaiGridView.Rows.Clear()

        MeisaiGridView.RowHeadersVisible = False

        MeisaiGridView.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        MeisaiGridView.RowHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.True
        MeisaiGridView.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells

        MeisaiGridView.EnableHeadersVisualStyles = False

        MeisaiGridView.ColumnCount = MeisaiGrid_Col

        For i As Integer = 1 To ImportList_Cnt

            If MeisaiCol_Use(i) = 1 Then
                ' "Col" positions are 1-based, hence the minus one.
                MeisaiGridView.Columns.Item(MeisaiCol_Pos(i) - 1).Width = MeisaiCol_Width(i)
                MeisaiGridView.Columns.Item(MeisaiCol_Pos(i) - 1).HeaderText = Trim(MeisaiCol_Title(i))
                MeisaiGridView.Columns.Item(MeisaiCol_Pos(i) - 1).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                MeisaiGridView.Columns.Item(MeisaiCol_Pos(i) - 1).DefaultCellStyle.WrapMode = DataGridViewTriState.True
                ' 16 and 32 are the DataGridViewContentAlignment values MiddleLeft and
                ' MiddleCenter; any other value keeps the default.
                Select Case MeisaiCol_Alignment(i)
                    Case 16
                        MeisaiGridView.Columns.Item(MeisaiCol_Pos(i) - 1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                    Case 32
                        MeisaiGridView.Columns.Item(MeisaiCol_Pos(i) - 1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                End Select
                MeisaiGridView.Columns.Item(MeisaiCol_Pos(i) - 1).ReadOnly = True
            End If
        Next
        MeisaiGridView.Font = New Font(MeisaiGrid_FontName, Convert.ToSingle(MeisaiGrid_FontSize))

        MeisaiGridView.AllowUserToAddRows = False
        MeisaiGridView.AllowUserToResizeRows = False
        ' Rows are allocated up front and cut back to the number actually filled.
        MeisaiGridView.RowCount = 999

        Dim wRow As Integer = 0
        For i As Integer = S_DataPos To E_DataPos
            For j As Integer = 1 To ImportList_Cnt
                If MeisaiCol_Use(j) = 1 Then
                    Call MeisaiGrid_Meisai(wRow, MeisaiCol_Pos(j), MeisaiCol_Num(j), i, MeisaiGridView)
                End If
            Next
            wRow += 1
        Next
        MeisaiGridView.RowCount = wRow
        MeisaiGridView.ColumnCount = MeisaiGrid_Col
        MeisaiGridView.Visible = True
        MeisaiGridView.CurrentCell = Nothing

    End Sub

    ''' <summary>
    ''' Writes one cell of one field row; iNum is the 1-based logical column id, matched against the
    ''' Col_ constants plus one.
    ''' </summary>
    Private Sub MeisaiGrid_Meisai(ByVal iRow As Integer,
                         ByVal iCol As Integer,
                         ByVal iNum As Integer,
                         ByVal itemIdx As Integer,
                         ByRef MeisaiGridView As DataGridView)

        Dim info As PhoneNameInfo_Type = PhoneNameInfo(itemIdx)

        'MeisaiColキーから各行Indexに置き換え
        Select Case iNum
            Case Col_Number + 1
                ' Running field number: row 0 of a grid whose MeisaiGrid_RowNo is 26 shows 26.
                MeisaiGridView(iCol - 1, iRow).Value = iRow + MeisaiGrid_RowNo

            Case Col_ImportFlg + 1
                ' Fields that are not editable or that have a fixed value show "対象外"; the others
                ' show "あり" or "なし" depending on whether a column is mapped.
                If info.EditMode = 0 Then
                    MeisaiGridView(iCol - 1, iRow).Value = "対象外"
                ElseIf info.ImpOpt1.StartsWith("固定") Then
                    MeisaiGridView(iCol - 1, iRow).Value = "対象外"
                Else
                    If info.ExcelCol = "" Then
                        MeisaiGridView(iCol - 1, iRow).Value = "なし"
                    Else
                        MeisaiGridView(iCol - 1, iRow).Value = "あり"
                    End If
                End If

            Case Col_ExcelCol + 1
                MeisaiGridView(iCol - 1, iRow).Value = info.ExcelCol
                MeisaiGridView(iCol - 1, iRow).ReadOnly = True

            Case Col_Arrow + 1
                If info.ExcelCol = "" Then
                    MeisaiGridView(iCol - 1, iRow).Value = ""
                Else
                    MeisaiGridView(iCol - 1, iRow).Value = "⇒"
                End If

            Case Col_Name + 1
                MeisaiGridView(iCol - 1, iRow).Value = info.Title

        End Select

    End Sub

    ''' <summary>
    ''' Looks up a value in "key|value|key|value" text, ignoring case; a trailing unpaired item is
    ''' ignored, and a missing key gives "".
    ''' </summary>
    Private Function GetSplitData(ByVal targetKey As String, ByVal srcString As String, Optional ByVal delimiter As String = "|") As String

        Dim result As String = ""
        Dim SplitData As String() = srcString.Split(delimiter)
        Dim maxLoop As Integer = SplitData.Length \ 2
        If maxLoop > 0 Then
            For i As Integer = 0 To maxLoop - 1
                If SplitData(i * 2).ToLower = targetKey.ToLower Then
                    result = SplitData(i * 2 + 1)
                    Exit For
                End If
            Next
        End If

        Return result

    End Function

    ''' <summary>
    ''' Returns the item at a zero-based index after splitting, or "" when the index is past the end
    ''' or the split fails.
    ''' </summary>
    Private Function GetSplitData(ByVal targetIndex As Integer, ByVal srcString As String, Optional ByVal delimiter As String = "|") As String

        Dim result As String = ""
        Try
            Dim SplitData As String() = srcString.Split(delimiter)
            Dim maxLoop As Integer = SplitData.Length
            If targetIndex < maxLoop Then
                result = SplitData(targetIndex)
            End If
        Catch ex As Exception
        End Try

        Return result

    End Function

    '別のフォームから操作を通知する処理
    Public Sub NotifyProcess(ByVal senderName As String, ByVal sendCommand As String, Optional sendValue As Integer = 0, Optional sendOption As String = "")
        Select Case sendCommand
            Case "AdminMode"
            Case "ChangeAdminPass"
                AdminPassword = sendOption
        End Select
    End Sub

    Private Sub RBtnFormat1_Click(sender As Object, e As EventArgs) Handles RBtnFormat1.Click
        Call ImportFormatChange()
    End Sub

    Private Sub RBtnFormat2_Click(sender As Object, e As EventArgs) Handles RBtnFormat2.Click
        Call ImportFormatChange()
    End Sub

    Private Sub RBtnFormat3_Click(sender As Object, e As EventArgs) Handles RBtnFormat3.Click
        Call ImportFormatChange()
    End Sub

    ''' <summary>
    ''' Switching the import format rebuilds everything that depends on the column set: the grids
    ''' are removed, PhoneNameInfo is reloaded from the other columns, the grids and key column are
    ''' rebuilt, and an open preview is recreated.
    ''' </summary>
    Private Sub ImportFormatChange()
        If Flg_Shown = True Then
            For i As Integer = 0 To GridView.Length - 1
                flpDialogList.Controls.Remove(GridView(i))
                GridView(i) = Nothing
            Next
            Call Select_Config_PhoneName()
            Call Floor_Disp()
            Call TargetCol_Set()
            If MainProc.cPhoneImpPreview IsNot Nothing Then
                Excel_Preview()
            End If

        End If

    End Sub

    ''' <summary>
    ''' A new key field changes KeyColumnNo, and the open preview is told to refresh its columns.
    ''' </summary>
    Private Sub CmbField_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CmbField.SelectedIndexChanged
        Call TargetCol_Set()
        If MainProc.cPhoneImpPreview IsNot Nothing Then
            MainProc.cPhoneImpPreview.NotifyProcess(Me.Name, "UpdateCols", -1, "")
        End If
    End Sub

    ''' <summary>
    ''' Saves settings and closes the dialogs the form owns, then clears the MainProc reference so a
    ''' new instance can be made.
    ''' </summary>
    Private Sub PhoneImport_Closed(sender As Object, e As EventArgs) Handles MyBase.Closed
        '============================================================
        Call Local_Unload()
        MainProc.cPhoneImport = Nothing
    End Sub

    Public Sub Load_IniSetting()
        ' For example, an Ini_Other of "KeyFieldName|Tel" gives "Tel"; CmbField_Set selects it
        ' only if it is still a field title.
        Ini_KeyFieldName = GetSplitData("KeyFieldName", Ini_Other, "|").Trim
    End Sub

    Private Sub Local_Unload()
        Dim cls As New DevClassLib.ClassCommon
        ' Saved in the same "KeyFieldName|title" form that Load_IniSetting reads.
        Dim IniCtrl As String = "KeyFieldName|" & CmbField.Text
        cls.All_UNload(Me, "", "", "", 0, 0, 0, 0, 0, 0, IniCtrl)
        If IsSelectingColumn Then
            MyDialog.Close()
        End If
        If MainProc.cPhoneImpPreview IsNot Nothing Then
            MainProc.cPhoneImpPreview.Close()
        End If
    End Sub

End Class
