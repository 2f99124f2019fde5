' Previews one sheet of the Excel file chosen on cPhoneImport in a read-only grid, so the user can
' pick the sheet and start line and see which columns are marked as target and key. Load hides the
' form, applies configured sizes and colours, and fills the sheet combo through Frm_Init. DataIn
' then reads the sheet into Wdt, and MeisaiGrid_Disp binds it, relabels the columns A, B, C… and
' colours their headers. Sheet and start-line changes are written back to cPhoneImport's text
' boxes, and cPhoneImport calls NotifyProcess to recolour headers or set the start line. Flg_Shown
' stops the combo's change event from reloading the sheet until the form has been shown.
Imports DevClassLib
Imports System.Windows.Forms
Imports System.Drawing

Public Class PhoneImpPreview
    ''' <summary>
    ''' Stays False through Load, so setting Cmb_SheetName.SelectedIndex in Frm_Init does not
    ''' trigger a second read of the sheet; the Shown event sets it to True.
    ''' </summary>
    Private Flg_Shown As Boolean = False
    Private R_scale As String = "100"
    ''' <summary>
    ''' excelToDt2 sets this; DataIn treats "ERR" the same as an empty sheet.
    ''' </summary>
    Public PreviewResult As String = "OK"
    ' 作業領域のサイズを取得
    Private SagyouHeight As Integer = Screen.PrimaryScreen.WorkingArea.Height
    Private SagyouWidth As Integer = Screen.PrimaryScreen.WorkingArea.Width
    Public Property MyDialog As Dialog1
    Public Property Wdt As DataTable
    Private MeisaiGrid_Items As Integer
    Private ColorName_Target As String
    Private ColorName_Key As String
    Private Form_MinHeight As Integer
    Private Form_MinWidth As Integer
    ''' <summary>
    ''' Sheet names are used from index 1 to UBound, and index 0 is never read, so sheet number n is
    ''' combo index n - 1.
    ''' </summary>
    Private R_SheetName() As String
    Private R_SheetNo As Long
    Private R_StartLine As Long
    Private R_FontName As String   ' エクセルフォント（名称）
    Private R_FontSize As Decimal  ' エクセルフォント（サイズ）
    ''' <summary>
    ''' Created once, on the first MeisaiGrid_Disp, and reused on every reload; the Disposed handler
    ''' releases it.
    ''' </summary>
    Private Grid_Font As Font

    Public Sub New(sheetName() As String, sheetNo As Integer, startLine As Integer,
                   fontName As String, fontSize As Decimal)
        InitializeComponent()
        ' 初期処理
        R_SheetName = sheetName
        R_SheetNo = sheetNo
        R_StartLine = startLine
        R_FontName = fontName
        R_FontSize = fontSize
    End Sub

    Private Sub Me_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Cursor.Current = Cursors.WaitCursor

        ' Keeps the form hidden while it loads. If the sheet has no data, Load exits here and the
        ' form is never shown.
        Me.Visible = False

        Me.Text = "取込元Excelのプレビュー"
        'Form変数の定義（表示位置設定以外は全て行う）
        Dim ClassCmn1 As New DevClassLib.ClassCommon
        ClassCmn1.All_load(Me, Nothing, "", R_scale, "")
        ' When All_load leaves the position at -1,-1, the form is placed near the top-left corner
        ' instead.
        If Me.Top = -1 And Me.Left = -1 Then
            Me.Top = 2
            Me.Left = 2
        End If

        ' サイズ規定値の読込と、フォームの最大・最小サイズのセット
        Form_MinHeight = cPhoneImport.ImportConfig.M90_yobi15
        Form_MinWidth = cPhoneImport.ImportConfig.M90_yobi16
        ' The form can grow to the primary screen's working area, less 2 pixels of width.
        Me.MaximumSize = New Size(SagyouWidth - 2, SagyouHeight)
        Me.MinimumSize = New Size(Form_MinWidth, Form_MinHeight)

        MeisaiGrid_Items = cPhoneImport.ImportConfig.M90_yobi17
        ColorName_Target = cPhoneImport.ImportConfig.M90_yobi18 ' LightCyan（既定値）
        ColorName_Key = cPhoneImport.ImportConfig.M90_yobi19    ' Gold（既定値）

        Frm_Init() ' 初期値の設定

        ' ダイアログを使って、シートを読み込む
        DataIn()
        ' DataIn leaves Wdt as a new empty table when the read fails or returns no rows, so this
        ' check catches both cases.
        If Wdt.Rows.Count = 0 Then
            Cursor.Current = Cursors.Default
            Exit Sub
        End If

        Me.Visible = True
        MeisaiGrid_Disp()

        cPhoneImport.BtnStart.Focus() '初期項目の設定（他に初期項目がなければ「処理実行」ボタン）
        Cursor.Current = Cursors.Default

    End Sub

    Private Sub PhoneImpPreview_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Flg_Shown = True
    End Sub

    Private Sub PhoneImpPreview_Disposed(sender As Object, e As EventArgs) Handles MyBase.Disposed
        If Grid_Font IsNot Nothing Then
            Grid_Font.Dispose()
            Grid_Font = Nothing
        End If
    End Sub

    Public Sub Frm_Init()

        ' ラベル色の設定
        LblKeyCol.BackColor = Color.FromName(ColorName_Key)
        LblTargetCol.BackColor = Color.FromName(ColorName_Target)

        ' A sheet number larger than the sheet count falls back to sheet 1. That value is also
        ' written to cPhoneImport.TxtSheet so both forms agree. For example, with 3 names, sheet 5
        ' becomes combo index 0.
        TxtLine.Text = R_StartLine  ' 開始行

        ' コンボボックスのデータソース読み込み
        Cmb_SheetName.BeginUpdate()
        Cmb_SheetName.Items.Clear()
        For i As Integer = 1 To UBound(R_SheetName)
            Cmb_SheetName.Items.Add(R_SheetName(i))
        Next i
        Cmb_SheetName.EndUpdate()

        ' シート番号が、シート数より大きい場合
        If R_SheetNo > UBound(R_SheetName) Then
            MessageBox.Show("該当するシートがありませんでした。１シート目を表示します。",
                            "シート番号確認",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Warning)
            ' シート番号をセット
            R_SheetNo = 1
            cPhoneImport.TxtSheet.Text = R_SheetNo
        End If
        ' コンボボックスのシート選択
        Cmb_SheetName.SelectedIndex = R_SheetNo - 1
    End Sub

    Private Sub DataIn()

        ' ダイアログの表示
        MyDialog = New Dialog1("PROGRESSFirst", False)
        MyDialog.Show()

        Cursor.Current = Cursors.WaitCursor

        ' Wdt is replaced before reading. On the error path it therefore stays empty, and Load
        ' relies on that.
        Wdt = New DataTable()

        Dim ClsExcel1 As New DevClassLib.ClassExcel
        Dim excelTable As DataTable
        excelTable = ClsExcel1.excelToDt2("IMPORT", False, MeisaiGrid_Items, cPhoneImport.TxtFile.Text, PreviewResult, R_SheetName(R_SheetNo))

        ' ダイアログの非表示
        MyDialog.Close()
        MyDialog.Dispose()

        ' 対象シートにデータがない場合、処理終了
        If PreviewResult = "ERR" OrElse excelTable.Rows.Count = 0 Then
            MessageBox.Show("シート「" & R_SheetName(R_SheetNo) & "」には取り込みデータがありません。処理を終了します。",
                             "処理結果",
                             MessageBoxButtons.OK,
                             MessageBoxIcon.Information)
            ' Clicked once Show has finished: a button does not click while Load keeps the form hidden.
            BeginInvoke(New MethodInvoker(AddressOf Pf_Close.PerformClick))
            Exit Sub
        End If

        ' Wdt holds a copy of the table excelToDt2 returned, and the grid is bound to that copy.
        Wdt = excelTable.Copy
        MeisaiGrid_Disp()
        Cursor.Current = Cursors.Default

    End Sub

    Private Sub MeisaiGrid_Disp()

        ' クリア処理
        MeisaiGridView.DataSource = Nothing
        MeisaiGridView.Columns.Clear()
        MeisaiGridView.Rows.Clear()

        ' データソースを設定
        MeisaiGridView.DataSource = Wdt

        ' ヘッダーセンタリング、行ヘッダーの折り返し設定
        MeisaiGridView.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        MeisaiGridView.RowHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.True

        ' 項目設定フォントの設定
        If Grid_Font Is Nothing Then
            Grid_Font = New Font(R_FontName, Convert.ToSingle(R_FontSize))
        End If
        MeisaiGridView.Font = Grid_Font

        ' 編集機能なし
        MeisaiGridView.AllowUserToDeleteRows = False
        MeisaiGridView.AllowUserToAddRows = False
        MeisaiGridView.AllowUserToResizeRows = False
        MeisaiGridView.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        MeisaiGridView.ColumnHeadersHeight = 40
        MeisaiGridView.MultiSelect = False

        Dim ColNum As Integer

        ' 列の並べ替え不可
        For Each c As DataGridViewColumn In MeisaiGridView.Columns
            c.SortMode = DataGridViewColumnSortMode.NotSortable
        Next

        ' 列ヘッダーの色
        MeisaiGridView.EnableHeadersVisualStyles = False

        ' ヘッダーの項目名を書き直し
        For i As Integer = 0 To MeisaiGridView.ColumnCount - 1
            MeisaiGridView.Columns(i).HeaderText = ConvertToLetter(i + 1)
            MeisaiGridView.Columns(i).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
        Next

        ' 列選択（対象列デフォルト列名使用）のコード
        cPhoneImport.TargetColumnType = False ' 対象列を入れ替える場合は、列選択のオプションをクリアする
        cPhoneImport.TargetColumnCount = MeisaiGridView.ColumnCount
        cPhoneImport.TargetColumnName = Nothing
        ReDim cPhoneImport.TargetColumnName(MeisaiGridView.ColumnCount)
        For i As Integer = 0 To MeisaiGridView.ColumnCount - 1
            cPhoneImport.TargetColumnName(i) = MeisaiGridView.Columns(i).HeaderText
        Next

        ' 列のバックカラーリセット
        MeisaiGridView.ColumnHeadersDefaultCellStyle.BackColor = System.Drawing.SystemColors.Control
        ' Target columns are coloured first and the key column last, so when a column is both, it
        ' shows the key colour. Indexes outside the grid are skipped.
        For i As Integer = 0 To cPhoneImport.TargetColumnIndex.Length - 1
            ColNum = cPhoneImport.TargetColumnIndex(i) - 1 ' インデックスは0からだが、cPhoneImport.TargetColumnIndexは1から始まるため調整
            If ColNum >= 0 AndAlso ColNum < MeisaiGridView.ColumnCount Then
                MeisaiGridView.Columns(ColNum).HeaderCell.Style.BackColor = LblTargetCol.BackColor
            End If
        Next

        If cPhoneImport.KeyColumnNo >= 1 AndAlso cPhoneImport.KeyColumnNo <= MeisaiGridView.ColumnCount Then
            ' 取込キー列の色設定
            MeisaiGridView.Columns(cPhoneImport.KeyColumnNo - 1).HeaderCell.Style.BackColor = LblKeyCol.BackColor
        End If

        MeisaiGridView.CurrentCell = Nothing
        Pf_Close.Focus()

    End Sub


    ''' <summary>
    ''' Turns a 1-based column number into Excel letters. For 28: iSecond = Int(27/26) = 1 and
    ''' iThird = 28 - 26 = 2, giving "AB". For 52: iSecond = 1 and iThird = 26, giving "AZ". For
    ''' 703: iFirst = Int(676/676) = 1, iSecond = 1 and iThird = 1, giving "AAA". Chr(n + 64) maps 1
    ''' to "A".
    ''' </summary>
    Private Function ConvertToLetter(ColIndex As Integer) As String
        Dim Result As String = String.Empty
        Dim iFirstIndex As Integer
        Try
            ' Up to 702 ("ZZ"), only two letters are needed, so the third-from-right letter stays
            ' 0 and is left out.
            If ColIndex > 702 Then
                iFirstIndex = Int((ColIndex - 26 - 1) / 676)
            End If
            Dim iSecondIndex As Integer = Int((ColIndex - iFirstIndex * 26 * 26 - 1) / 26)
            Dim iThirdIndex As Integer = (ColIndex - iFirstIndex * 26 * 26 - iSecondIndex * 26)

            If iFirstIndex > 0 Then
                Result = Chr(iFirstIndex + 64)
            End If

            If iSecondIndex > 0 Then
                Result &= Chr(iSecondIndex + 64)
            End If

            If iThirdIndex > 0 Then
                Result &= Chr(iThirdIndex + 64)
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return Result
    End Function

    Private Sub Cmb_SheetName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cmb_SheetName.SelectedIndexChanged
        If Flg_Shown = False Then
            Exit Sub
        End If

        Cursor.Current = Cursors.WaitCursor

        ' Runs only after Shown. It reloads the chosen sheet, and on success MeisaiGrid_Disp
        ' replaces cPhoneImport's column names and header colours for the new sheet.
        R_SheetNo = Cmb_SheetName.SelectedIndex + 1 ' Excelシートの開始をテキストに合わせる
        cPhoneImport.TxtSheet.Text = R_SheetNo ' シート番号をテキストに反映
        DataIn()

        If cPhoneImport.IsSelectingColumn Then
            '列選択ダイアログを消去する
            cPhoneImport.MyDialog.flpLbl_Disp("Off")
        End If
        Cursor.Current = Cursors.Default

    End Sub

    Private Sub MeisaiGridView_RowPostPaint(sender As Object, e As DataGridViewRowPostPaintEventArgs) Handles MeisaiGridView.RowPostPaint
        ' 行番号を描画
        Dim flags As TextFormatFlags =
            TextFormatFlags.Right Or
            TextFormatFlags.VerticalCenter

        ' The row header is narrowed by 4 pixels so that the right-aligned number does not touch
        ' the grid edge. Row index 0 is drawn as "1".
        Dim rect As New Rectangle(
            e.RowBounds.Location.X,
            e.RowBounds.Location.Y,
            MeisaiGridView.RowHeadersWidth - 4,
            e.RowBounds.Height)

        ' The row's inherited font and colour are used when set; otherwise the grid's own are
        ' used.
        TextRenderer.DrawText(
            e.Graphics, (e.RowIndex + 1).ToString(),
            If(e.InheritedRowStyle.Font, CType(sender, DataGridView).Font),
            rect,
            If(e.InheritedRowStyle.ForeColor.IsEmpty, CType(sender, DataGridView).ForeColor, e.InheritedRowStyle.ForeColor),
            flags)
    End Sub

    Private Sub TxtStaLine_KeyDown(sender As Object, e As KeyEventArgs) Handles TxtLine.KeyDown
        Select Case e.KeyCode
            Case Keys.Enter
                ' 開始行の入力チェック
                If Not IsNumeric(TxtLine.Text) OrElse Val(TxtLine.Text) < 1 Then
                    MessageBox.Show("１以上の数字で入力してください。", "入力エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If

                If Val(TxtLine.Text) > Wdt.Rows.Count Then
                    MessageBox.Show("データ件数以下の数字で入力してください。", "入力エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If

                ' Only Enter commits the value. It is then copied to cPhoneImport.TxtLine, so the
                ' main form imports from the same line.
                R_StartLine = CLng(TxtLine.Text)
                ' 取込み前選択行（右テキストボックス）の更新
                cPhoneImport.TxtLine.Text = R_StartLine
                ' フォーカスの表示
                Pf_Close.Focus() '他の項目に初期値フォーカスを移す
        End Select
    End Sub

    ''' <summary>
    ''' The form is hidden, not closed, so the same instance and its grid font remain available.
    ''' </summary>
    Private Sub Pf_Close_Click(sender As Object, e As EventArgs) Handles Pf_Close.Click
        Dim ClassCmn1 As New DevClassLib.ClassCommon
        ClassCmn1.All_UNload(Me, "")
        Me.Hide()

    End Sub

    ''' <summary>
    ''' Only "UpdateCols" and "ChangeLine" do anything; any other command is ignored.
    ''' </summary>
    Public Sub NotifyProcess(senderName As String, sendCommand As String, Optional sendValue As Integer = -1, Optional sendOption As String = "")
        Select Case sendCommand
            Case "UpdateCols"
                ' 列のバックカラーリセット
                For i As Integer = 0 To MeisaiGridView.ColumnCount - 1
                    MeisaiGridView.Columns(i).HeaderCell.Style.BackColor = SystemColors.Control
                Next

                ' 対象列にカラーを設定
                Dim columnIndex As Integer
                For i As Integer = 0 To cPhoneImport.TargetColumnIndex.Length - 1
                    columnIndex = cPhoneImport.TargetColumnIndex(i) - 1 ' インデックスは0からだが、cPhoneImport.TargetColumnIndexは1から始まるため調整
                    If columnIndex >= 0 AndAlso columnIndex < MeisaiGridView.ColumnCount Then
                        MeisaiGridView.Columns(columnIndex).HeaderCell.Style.BackColor = LblTargetCol.BackColor
                    End If
                Next

                If cPhoneImport.KeyColumnNo >= 1 AndAlso cPhoneImport.KeyColumnNo <= MeisaiGridView.ColumnCount Then
                    ' 取込キー列の色設定
                    MeisaiGridView.Columns(cPhoneImport.KeyColumnNo - 1).HeaderCell.Style.BackColor = LblKeyCol.BackColor
                End If

            Case "ChangeLine"
                ' This updates only the text box; R_StartLine and cPhoneImport.TxtLine are left
                ' unchanged.
                TxtLine.Text = sendOption

        End Select
    End Sub
End Class
