' Shows a help window with one tab per help section for the chosen menu, and a read-only grid
' listing each operation, its description and a manual name. The four Pf_Manual buttons pick the
' menu digit, and Set_TabCont builds tabs for that digit. Switching tabs calls MeisaiGrid_Disp
' with the digit plus the tab number, which reloads the grid from DevClassLib.ClassName lookups
' keyed by R_NameDivision. Double-clicking a manual cell opens a PDF through Help_PDF. Help_Excel
' separately opens a HELP workbook in Excel through COM. MeisaiGrid_Set must run before any
' MeisaiGrid_Disp call, because it creates the grid columns.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.IO

Public Class DevHelp

    ''デザインがおかしくなる事があるので、Excel処理は前面に出さない！


    Dim objExcel As Object = Nothing    '// EXCELアプリケーション
    ''' <summary>
    ''' Kept at class level rather than inside Help_Excel so that its Finally block can release
    ''' whichever COM references were acquired before a failure.
    ''' </summary>
    Dim objWorkBooks As Object = Nothing '// EXCELワークブックス
    Dim objWorkBook As Object = Nothing '// EXCELワークブック
    Dim objIconSheet As Object = Nothing '// EXCELシート作成シート
    Dim objDrawSheet As Object = Nothing '// EXCELシート作成済みシート
    Dim objSheet As Object = Nothing   '// EXCELシート
    Dim objRange As Object = Nothing   '// EXCELレンジ
    Dim objShape As Object = Nothing   '// EXCELシェイプ
    Dim objShapes As Object = Nothing   '// EXCELシェイプコレクション

    ''' <summary>
    ''' Name-division key, set once in the constructor and used as M09_namedivision in both the tab
    ''' lookup and the grid lookup.
    ''' </summary>
    Dim R_NameDivision As String
    ''' <summary>
    ''' Menu digit from the most recent Set_TabCont call; the tab handler prefixes it to the tab
    ''' number to form the grid key.
    ''' </summary>
    Dim R_linkdivision As String
    Dim R_linkdivision2 As String

    ''' <summary>
    ''' MeisaiGrid_Set sets widths, alignment and titles for column indexes 0 to 2 individually, so
    ''' changing this count also requires changing those lines.
    ''' </summary>
    Dim Grid_Col As Integer = 3
    ''' <summary>
    ''' Read once when the form object is created, and only from the primary screen; both Load and
    ''' Frm_InitialConfig clamp the window against these values.
    ''' </summary>
    Dim Sagyou_heigth As Integer = Screen.PrimaryScreen.WorkingArea.Height      '作業領域の高さを取得
    Dim Sagyou_width As Integer = Screen.PrimaryScreen.WorkingArea.Width       '作業領域の幅を取得

    ''' <summary>
    ''' The division is stored before InitializeComponent so it is already set when the Load handler
    ''' builds tabs and grid rows; callers that pass nothing get "K08".
    ''' </summary>
    Public Sub New(Optional helpDiv As String = "K08")
        R_NameDivision = helpDiv    '機能ID
        '
        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()
        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        '
    End Sub

    ''' <summary>
    ''' Order matters here: the form is sized first, the grid columns are created, then
    ''' Set_TabCont("1") sets R_linkdivision, and only then is grid key "11" shown.
    ''' </summary>
    Private Sub DevHelp_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim wClass As New DevClassLib.ClassCommon()

        '// フォームを非表示に
        Me.Visible = False
        Me.Text = "HELP"

        '// 初期化処理
        wClass.All_load(Me, Nothing, "", "", "", "", 0, 0, 0, 0, 0, 0, "")

        ' Only when both Top and Left are -1 after All_load is the window placed at (2,2); any
        ' other position is kept as it is.
        If (Me.Top = -1) And (Me.Left = -1) Then
            Me.Top = 2
            Me.Left = 2
        End If
        If Me.Width > Sagyou_width Then
            Me.Width = Sagyou_width - 2
        End If
        If Me.Height > Sagyou_heigth Then
            ' The height is trimmed by the current Top, so a window starting lower is made shorter
            ' to stay on screen.
            Me.Height = Sagyou_heigth - Me.Top
        End If

        Call Frm_InitialConfig()

        '// フォームのサイズ変更時のサイズ変更
        Me.MinimumSize = New Size(780, 600)

        Call MeisaiGrid_Set()

        Call Set_TabCont("1")

        Call MeisaiGrid_Disp("11")
    End Sub

    Private Sub Me_ResizeEnd(sender As Object, e As EventArgs) Handles MyBase.ResizeEnd
        'マウスカーソルを砂時計にする
        Cursor.Current = Cursors.WaitCursor
        '初期化
        Frm_InitialConfig()
        'マウスカーソルを元に戻す
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Also runs after every user resize, so a window dragged larger than the working area is
    ''' pulled back inside it.
    ''' </summary>
    Private Sub Frm_InitialConfig()

        If Me.Width > Sagyou_width Then                          '幅が作業領域を超えていたら、
            Me.Width = Sagyou_width - 2                          '２を引き、ウィンドウの幅に合わせる
        End If

        ' Example: with a working height of 1040, Top 100 and Height 1000, 1100 >= 1040, so Height
        ' becomes 1040 - 100 - 20 = 920.
        If Me.Top + Me.Height >= Sagyou_heigth Then          '上を加味した高さより作業領域の高さを超えていたら
            Me.Height = Sagyou_heigth - Me.Top - 20          '作業領域に収まる高さにする
        End If

    End Sub

    ' *********************************************************************************
    '　処理概要: [pf Manu Click]コントロールのClickイベント
    '　引き数　: (i)   sender As System.Object              :コントロールセット
    '           : (i)   e As System.EventArgs               :未使用
    '　戻り値  :  なし
    ' *********************************************************************************
    Private Sub Pf_Manual1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Pf_Manual1.Click
        Call Set_TabCont("1")
        Call MeisaiGrid_Disp("11")

        ' The selected menu button turns yellow and the others take Pf_Close's colour, so exactly
        ' one button is highlighted; the other three handlers follow the same pattern with their
        ' own digit.
        Pf_Manual1.BackColor = Color.Yellow
        Pf_Manual2.BackColor = Pf_Close.BackColor
        Pf_Manual3.BackColor = Pf_Close.BackColor
        Pf_Manual4.BackColor = Pf_Close.BackColor
    End Sub
    ' *********************************************************************************
    '　処理概要: [pf Manu Click]コントロールのClickイベント
    '　引き数　: (i)   sender As System.Object              :コントロールセット
    '           : (i)   e As System.EventArgs               :未使用
    '　戻り値  :  なし
    ' *********************************************************************************
    Private Sub Pf_Manual2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Pf_Manual2.Click
        Call Set_TabCont("2")
        Call MeisaiGrid_Disp("21")

        Pf_Manual1.BackColor = Pf_Close.BackColor
        Pf_Manual2.BackColor = Color.Yellow
        Pf_Manual3.BackColor = Pf_Close.BackColor
        Pf_Manual4.BackColor = Pf_Close.BackColor
    End Sub
    ' *********************************************************************************
    '　処理概要: [pf Manu Click]コントロールのClickイベント
    '　引き数　: (i)   sender As System.Object              :コントロールセット
    '           : (i)   e As System.EventArgs               :未使用
    '　戻り値  :  なし
    ' *********************************************************************************
    Private Sub Pf_Manual3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Pf_Manual3.Click
        Call Set_TabCont("3")
        Call MeisaiGrid_Disp("31")

        Pf_Manual1.BackColor = Pf_Close.BackColor
        Pf_Manual2.BackColor = Pf_Close.BackColor
        Pf_Manual3.BackColor = Color.Yellow
        Pf_Manual4.BackColor = Pf_Close.BackColor
    End Sub
    ' *********************************************************************************
    '　処理概要: [pf Manu Click]コントロールのClickイベント
    '　引き数　: (i)   sender As System.Object              :コントロールセット
    '           : (i)   e As System.EventArgs               :未使用
    '　戻り値  :  なし
    ' *********************************************************************************
    Private Sub Pf_Manual4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Pf_Manual4.Click
        Call Set_TabCont("4")
        Call MeisaiGrid_Disp("41")

        Pf_Manual1.BackColor = Pf_Close.BackColor
        Pf_Manual2.BackColor = Pf_Close.BackColor
        Pf_Manual3.BackColor = Pf_Close.BackColor
        Pf_Manual4.BackColor = Color.Yellow
    End Sub


    ''' <summary>
    ''' Rebuilds every tab for one menu digit. Each name record returned for (R_NameDivision, digit)
    ''' becomes one tab, in the order the records come back.
    ''' </summary>
    Private Sub Set_TabCont(para_linkdivision As String)
        Dim wClass As New DevClassLib.ClassName()     '項目名

        ' Existing tabs are removed first, so switching menus never leaves tabs from the previous
        ' menu.
        TabControl.TabPages.Clear()
        TabControl.Padding = New Point(0, 0)                  '空欄の設定(X,Y)
        R_linkdivision = para_linkdivision
        wClass.KeyD_Name.M09_namedivision = R_NameDivision
        wClass.KeyD_Name.M09_linkdivision1 = Trim(para_linkdivision)
        If wClass.NameSelect(14) = "OK" Then
            ' GetName_Cnt() is treated as the last index, so the loop runs from 0 through it; -1
            ' means there are no records, and the loop body is then skipped.
            For Cnt As Integer = 0 To wClass.GetName_Cnt()
                TabControl.TabPages.Add(Cnt)             'Tabを追加

                ' Example: a name "設定" becomes the tab text " 設定 ".
                Dim name As String = " " & Trim(wClass.Back_Name(Cnt).M09_namename) & " "   'タブの長さを均一化するため前後に空白スペースを入れて表示
                TabControl.TabPages(Cnt).Text = name   'タブの名称

                TabControl.TabPages(Cnt).Tag = wClass.Back_Name(Cnt).M09_namecode         '採番(項目コード)

            Next Cnt
        End If

        ' Tab 0 is selected only when at least one record came back; with no tabs, SelectedIndex
        ' is left unchanged.
        If wClass.GetName_Cnt() <> -1 Then
            TabControl.SelectedIndex = 0
        End If

    End Sub

    Private Sub TabControl_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl.SelectedIndexChanged

        Dim SelectNo As Integer = TabControl.SelectedIndex
        ' A missing selection (-1, for example while tabs are being cleared) is treated as the
        ' first tab.
        If SelectNo = -1 Then
            SelectNo = 0
        End If

        ' Example: menu "2" with the third tab selected (index 2) gives key "2" & "3" = "23".
        Call MeisaiGrid_Disp(R_linkdivision & Trim(CStr(SelectNo + 1)))


    End Sub

    ' *********************************************************************************
    '　機能：構成要素を設定する
    '　引数：なし
    '　備考：
    ' *********************************************************************************
    Private Sub MeisaiGrid_Set()
        ' The grid stays hidden until MeisaiGrid_Disp fills it and makes it visible.
        DataGridView1.Visible = False

        'ヘッダーを非表示
        DataGridView1.RowHeadersVisible = False

        '選択色変更
        DataGridView1.EnableHeadersVisualStyles = False
        DataGridView1.ColumnHeadersDefaultCellStyle.BackColor = Color.LightGreen

        DataGridView1.DefaultCellStyle.SelectionBackColor = Color.White
        DataGridView1.DefaultCellStyle.SelectionForeColor = Color.Black

        'データグリッドビュー列ヘッダーの高さ変更をユーザー操作で可能に
        DataGridView1.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.EnableResizing

        '//項目数を設定する
        DataGridView1.ColumnCount = Grid_Col

        '//コントロールの高さと幅を設定する
        DataGridView1.ColumnHeadersHeight = 30
        DataGridView1.Columns(0).Width = 150
        DataGridView1.Columns(1).Width = 410
        DataGridView1.Columns(2).Width = 150
        '//文字カーソル中央
        DataGridView1.Columns(0).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
        DataGridView1.Columns(1).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
        DataGridView1.Columns(2).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
        '//項目名を設定する
        DataGridView1.Columns(0).HeaderText = "操　作"
        DataGridView1.Columns(1).HeaderText = "内　　容"
        DataGridView1.Columns(2).HeaderText = "マニュアル"

        'フォント変更
        DataGridView1.Font = New Font("メイリオ", "9.75")

        ' 追跡
        DataGridView1.AllowUserToDeleteRows = False

        ' 追跡
        DataGridView1.AllowUserToAddRows = False
        DataGridView1.AllowUserToResizeRows = True

        '改行表示
        DataGridView1.DefaultCellStyle.WrapMode = DataGridViewTriState.True
        ' Together with WrapMode True, each row grows to fit wrapped text; MeisaiGrid_Disp's fixed
        ' 28-pixel height is a starting value that auto-sizing can override.
        DataGridView1.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders

        For Each c As DataGridViewColumn In DataGridView1.Columns
            'コラムの自動ソートを禁止
            c.SortMode = DataGridViewColumnSortMode.NotSortable
        Next

    End Sub

    ' *********************************************************************************
    '　機能：構成要素を設定する
    '　引数：なし
    '　備考：
    ' *********************************************************************************
    Private Sub MeisaiGrid_Disp(ByVal w_Mode As String)
        ' Fills the grid for one key: each record returned for (R_NameDivision, w_Mode) becomes a
        ' row holding the name, shortname1 and shortname2 in columns 0 to 2.
        Dim wClass As New DevClassLib.ClassName()     '項目名

        DataGridView1.Visible = False

        DataGridView1.Rows.Clear()
        DataGridView1.RowCount = 100

        '//読み取り専用に設定する
        DataGridView1.ReadOnly = True

        ' Holds the last filled row index. It starts at 1, so when no records come back the grid
        ' still keeps two blank rows.
        Dim WY As Integer = 1

        wClass.KeyD_Name.M09_namedivision = R_NameDivision
        ' Val converts the text key to a number, e.g. "21" becomes 21, before it is assigned as
        ' the link-division key.
        wClass.KeyD_Name.M09_linkdivision1 = Val(w_Mode)
        If wClass.NameSelect(14) = "OK" Then
            For LopCnt As Integer = 0 To wClass.GetName_Cnt()
                With wClass.Back_Name(LopCnt)

                    DataGridView1.Rows(LopCnt).Height = 28

                    DataGridView1(0, LopCnt).Style.BackColor = Color.LightGray
                    DataGridView1(0, LopCnt).Value = .M09_namename
                    '

                    DataGridView1(1, LopCnt).Style.BackColor = Color.White
                    DataGridView1(1, LopCnt).Value = .M09_shortname1
                    '

                    DataGridView1(2, LopCnt).Style.BackColor = Color.White
                    DataGridView1(2, LopCnt).Value = .M09_shortname2
                    'マニュアル

                    '
                    WY = LopCnt
                End With
            Next
        End If

        ' Example: three records leave WY = 2, so RowCount becomes 3 and the remaining 97 blank
        ' rows are dropped.
        DataGridView1.RowCount = WY + 1

        DataGridView1.Visible = True

        ' RowCount is at least 1 here, so row 0 always exists for this cell.
        DataGridView1.CurrentCell = DataGridView1.Item(1, 0)


        ' Focus moves to the close button so the grid does not keep keyboard focus after a reload.
        Pf_Close.Focus()

        wClass = Nothing


    End Sub

    Private Sub DataGridView1_CellMouseMove(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridView1.CellMouseMove

        ' The hand cursor appears only over column 2 cells with non-blank text, matching the cells
        ' that the double-click handler will open.
        If e.ColumnIndex = 2 Then 'マニュアル
            If e.RowIndex >= 0 Then
                Dim Manual As String = Trim(DataGridView1.Item(2, e.RowIndex).Value)
                If Manual = "" Then
                    Cursor.Current = Cursors.Default
                Else
                    Cursor.Current = Cursors.Hand 'ポインタを指の形に
                End If
            End If
        Else
            Cursor.Current = Cursors.Default 'ポインタを元に戻す
        End If

    End Sub

    Private Sub DataGridView1_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellDoubleClick

        ' Header rows (RowIndex -1) and other columns are ignored, and blank manual names never
        ' reach Help_PDF.
        If e.ColumnIndex = 2 AndAlso e.RowIndex >= 0 Then 'マニュアル
            Dim Manual As String = DataGridView1.Item(2, e.RowIndex).Value
            If Trim(Manual) <> "" Then
                Help_PDF(Manual)
            End If

        End If

    End Sub

    ''' <summary>
    ''' HelpのPDFファイル表示
    ''' </summary>
    ''' <param name="w_ManualName"></param>
    Public Sub Help_PDF(w_ManualName As String)

        '// プロセスの初期設定用の情報
        Dim Info As New ProcessStartInfo
        '// プロセスオブジェクト
        Dim hProc As New Process
        Dim FindFile As New ArrayList
        Dim FileName As String = ""
        Dim wClass As New DevClassLib.ClassCommon
        Dim Log_FileFind As String
        Log_FileFind = ""

        ' Example: manual name "A01" becomes "\A01.PDF", which is appended to the two configured
        ' path values from Get_Defalut.
        Log_FileFind = "\" & w_ManualName & ".PDF"

        '//マウスポインタを待機など(クルクル)にします
        Cursor.Current = Cursors.WaitCursor

        ' 初期化


        FileName = wClass.Get_Defalut("資料先Path") & wClass.Get_Defalut("ManualPath") & Log_FileFind

        ' A failed start, such as a missing file or no program to open it, is shown in an error
        ' box instead of propagating to the grid's event handler.
        Try

            '// 実行するファイル名（パス名）をセット
            Info.FileName = FileName

            '// コンソールウィンドウを開かない
            Info.CreateNoWindow = False
            '// ウィンドウ表示状態
            Info.WindowStyle = ProcessWindowStyle.Normal

            '// プロセスオブジェクト
            hProc.StartInfo = Info

            '// 起動
            hProc.Start()

        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message, "エラー", System.Windows.Forms.MessageBoxButtons.OK)
        End Try
        ' Disposed on both the success and the failure path; this releases only the Process object
        ' and does not close any program it started.
        hProc.Dispose()

        '// マウスカーソルの形を元に戻す
        Cursor.Current = Cursors.Default

        wClass = Nothing

    End Sub
    ''' <summary>
    ''' First asks for confirmation, then checks that HELP.xlsx exists under the configured Excel
    ''' folder and can be opened for reading, and only then starts Excel through COM.
    ''' </summary>
    Public Sub Help_Excel()

        Dim wClass As New DevClassLib.ClassCommon

        Dim w_FileName As String = ""
        Dim returnCode As System.Windows.Forms.DialogResult
        Dim w_msg As String = ""
        Dim Log_FileFind As String
        Log_FileFind = ""

        Log_FileFind = "HELP.xlsx"

        w_msg = "この処理を行うと、" & vbCrLf & "Excelを起動して" & _
            "【" & Log_FileFind & "】" & _
            "にデータを出力します。" & vbCrLf & vbCrLf & _
            ""

        returnCode = MessageBox.Show(w_msg, "処理確認", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation)

        ' Cancel or closing the dialog ends the method before the cursor or Excel is touched.
        If returnCode <> System.Windows.Forms.DialogResult.OK Then
            wClass = Nothing
            Exit Sub
        End If

        '//マウスポインタを待機など(クルクル)にします
        Cursor.Current = Cursors.WaitCursor

        Dim wProcConfm As String = "OK"

        Dim wPath As String = ""                    'ファイルパス
        Dim w_TgtPath As String                       'ファイル名（パス付）
        Dim wFileName As String = ""
        wPath = wClass.Get_Defalut("資料先Path") & wClass.Get_Defalut("XslPath")


        Dim FileName2 As String = ""
        Try
            'ファイルの存在確認
            Dim FileNames() As String = System.IO.Directory.GetFiles(wPath, Log_FileFind)

            ' When no matching file exists, the method stops before Excel is created.
            If FileNames.Length = 0 Then
                MsgBox("HELP（Excelファイル）がありません。" & vbCrLf &
                "処理を中止します。", MsgBoxStyle.OkOnly, "処理結果")
                wClass = Nothing
                Exit Sub
            End If

            For Each System_Name As String In FileNames
                'アクセス権等のチェック
                w_TgtPath = System_Name
                ' The file is opened with FileShare.ReadWrite and closed immediately; it serves
                ' only as an access test, and fs.Name supplies the path passed to Excel.
                If System.IO.File.Exists(w_TgtPath) Then

                    Dim fs As New System.IO.FileStream( _
                        w_TgtPath, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
                    '開けたときの処理
                    wFileName = fs.Name
                    'ファイルを閉じる
                    fs.Close()

                    ' Only the first match is used.
                    Exit For
                Else
                    System.Windows.Forms.MessageBox.Show("このファイルは他のユーザーが使用中です。")
                    wClass = Nothing
                    Exit Sub
                End If
            Next
        Catch ex As Exception
            ' Any exception from the directory or file checks ends the method with this message,
            ' so Excel is never started.
            System.Windows.Forms.MessageBox.Show("このファイルは他のユーザーが使用中です。" & ex.ToString)
            wClass = Nothing
            Exit Sub
        End Try
        Try

            ' Late-bound COM: every objExcel member call is resolved at run time, so a missing
            ' Excel installation surfaces as an exception caught below.
            objExcel = CreateObject("Excel.Application") '// EXCELアプリケーション生成

            Dim strPath As String

            strPath = System.IO.Path.GetFullPath(wFileName)
            '// 非表示にする
            objExcel.Visible = False
            ' Excel is kept hidden, with its alerts turned off, while the workbook opens, and is
            ' shown only after the sheet has been activated.
            objExcel.DisplayAlerts = False

            objWorkBooks = objExcel.Workbooks '// ワークブックコレクション取得

            objWorkBook = objWorkBooks.Open(strPath)  '// ワークブックを開く

            ' A workbook without this sheet name throws here, and the Catch block then marks
            ' wProcConfm as "ERR".
            objSheet = objWorkBook.Sheets("ルーム設定") '// ワークシートを取得

            objSheet.activate()

            Cursor.Current = Cursors.Default            'ポインタを元に戻す

            objExcel.Visible = True

        Catch e As Exception
            MsgBox(e.Message, MsgBoxStyle.OkOnly, "Excel")
            wProcConfm = "ERR"
        Finally

            '// ワークブック解放
            If IsNothing(objWorkBook) = False Then
                Marshal.ReleaseComObject(objWorkBook)
                objWorkBook = Nothing
            End If
            '// ワークブックコレクション解放
            If IsNothing(objWorkBooks) = False Then
                Marshal.ReleaseComObject(objWorkBooks)
                objWorkBooks = Nothing
            End If
            '// ワークシートコレクション解放
            If IsNothing(objSheet) = False Then
                Marshal.ReleaseComObject(objSheet)
                objSheet = Nothing
            End If

            ' On success the COM reference is released without Quit, so the opened Excel stays
            ' running for the user; on failure Excel is quit first.
            If wProcConfm = "OK" Then       ''いったんエクセルはそのままにしておく　上級ユーザ用
                '// EXCELアプリケーション解放
                If IsNothing(objExcel) = False Then
                    Marshal.ReleaseComObject(objExcel)
                    objExcel = Nothing
                End If
            Else
                '// EXCELアプリケーション解放
                If IsNothing(objExcel) = False Then
                    objExcel.Quit()
                    Marshal.ReleaseComObject(objExcel)
                    objExcel = Nothing
                End If
            End If
            '// ガーベージコレクター（不要なデータの開放）の強制呼び出し
            GC.Collect()
        End Try

        '//マウスポインタを元に戻す
        Cursor.Current = Cursors.Default

        wClass = Nothing


    End Sub
    ' *********************************************************************************
    '　処理概要: [閉じる]ボタンのイベント
    '　引き数　: (i)   sender As System.Object              :コントロールセット
    '           : (i)   e As System.EventArgs               :未使用
    '　戻り値  :  なし
    ' *********************************************************************************
    Private Sub Pf_Close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Pf_Close.Click
        ' Closing raises FormClosed, which runs Local_Unload and clears MainProc.cDevHelp.
        Me.Close()
    End Sub


    ' *********************************************************************************
    '　処理概要: コントロールの初期化処理
    '　引き数　: なし
    '　戻り値  :  なし
    ' *********************************************************************************
    Public Sub Local_Unload()
        Dim wClass As New DevClassLib.ClassCommon

        ' Called only from FormClosed, so it runs once per window after the form has closed.
        wClass.All_UNload(Me, "100", "", "", 0, 0, 0, 0, 0, 0, "")

    End Sub
    ' *********************************************************************************
    '　処理概要: フォームを閉じた後のイベント
    '　参　考　FormClosed イベントでは、メソッドから FormClosingEventArgs クラスの
    '　　　　　　Cancel プロパティを True に設定しても、フォームはキャンセルされず、
    '       　閉じることを防ぐにはフォーム　イベントをキャンセルする必要がある
    '　引き数　: (i)   sender As System.Object              :コントロールセット
    '           : (i)   e As System.Windows.Forms.FormClosedEventArgs
    '　戻り値  :  なし
    ' *********************************************************************************
    Private Sub DevHelp_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Call Local_Unload()

        ' Clears the shared reference so MainProc no longer points at this closed form.
        MainProc.cDevHelp = Nothing
    End Sub

End Class
