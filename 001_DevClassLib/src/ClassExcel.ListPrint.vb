' Exports a DataGridView into a copy of an Excel workbook template through late-bound COM
' automation, asks the user where to save it, and leaves Excel open on success. Excel_Print uses
' Proc to pick the template and default file name, asks for confirmation, checks that the template
' exists and is not locked, and opens it in a hidden Excel instance held in the class-level
' objExcel, objWorkBooks, objWorkBook, objSheet and objDrawSheet fields. For most Proc values it
' writes a title, a header row at Midasi_Gyo and all grid cells in one array assignment. It then
' applies number formats for the count variants, can place a drawing with icons on sheet 1, and
' trims template rows and columns left past the data. FacilityAssetsMeisai hands each sheet to
' FacilityAssets_Excel_Print instead. The Finally block releases the COM fields and quits Excel
' only when the run failed.
Imports System.IO
Imports System.Threading

Partial Public Class ClassExcel

    ''' <summary>
    ''' エクセル出力処理
    ''' </summary>
    ''' <param name="FloorName">階</param>
    ''' <param name="Proc">処理フラグ</param>
    ''' <param name="DataGridView">エクセルデータ</param>
    ''' <param name="Midasi_Gyo">エクセル行No</param>
    ''' <param name="Path">ピクチャーパス</param>
    ''' <param name="DeviceChange">有・無</param>
    Public Function Excel_Print(ByVal Proc As String, ByVal XslDir As String,
                                ByVal FontName As String, ByVal FontSize As Integer,
                                ByVal FloorName As String, ByVal DepName As String,
                                ByVal DataGridView As DataGridView,
                                ByVal Midasi_Gyo As Integer,
                                Optional ByVal MonitorSize As Integer = 1, Optional ByVal Path As String = "",
                                Optional ByVal DeviceChange As String = "1", Optional ByVal DrawRate As Decimal = 0,
                                Optional ByVal IconHeigh As Integer = 0, Optional ByVal IconWidth As Integer = 0,
                                Optional ByVal TargetIcon() As ClassConfig.TYPE_Config = Nothing, Optional ByVal TargetIcon_cnt As Integer = 0,
                                Optional ByVal DepartCode As String = "",
                                Optional ByVal Order As String = "",
                                Optional ByVal SleepTime As Integer = 0,
                                Optional DspCount As Integer = 0,
                                Optional ByVal SheetsNo As Integer = 1,
                                Optional ByVal SheetsCnt As Integer = 1) As String
        ' The function result starts as "NG" and becomes "OK" only at the very end when ResultCd
        ' is still "OK", so every early Exit Function below reports "NG".
        Excel_Print = "NG"
        ' An empty grid ends the run before any Excel work, so every later step can assume at
        ' least one data row.
        If DataGridView.Rows.Count = 0 Then
            MsgBox("Excelに出力する項目がありません。" & vbNewLine &
                   "［保守管理］詳細一覧項目登録画面で確認してください。",
                   MsgBoxStyle.OkOnly, "処理結果")
            Exit Function
        End If
        ' Supplies configuration values through Get_Defalut for the template folder, the output
        ' folder and the "#desktop" switch. It is set to Nothing on every exit path.
        Dim p_classCommon As New ClassCommon
        Dim Message1 As String
        Dim Template As String = ""
        Dim Sheet_Cnt As Integer
        Dim Handou As Integer
        ' Column letter where both the data block and the drawing anchor start. Data is written
        ' from column A, so the № serial column, when present, is column A.
        Dim HandouColumn As String = "A"
        Dim WriteColumn As String = "A"
        Dim FileName1, pFileName, ResultCd, wrkYosin, SheetsName As String
        Dim CP As Progress = Nothing
        Dim Post_Colmn As Integer
        Dim Lastcell_R As String
        Dim Reg_col As Integer = 1
        Dim DataGridView_Cnt As Integer
        Dim MeiKey_Cnt As Integer
        Dim MeiKey_Dummy_Cnt As Integer
        Dim FileName_Rec As System.IO.FileInfo
        Dim XlsFilePath As String
        ' Each recognised Proc fixes the template, the confirmation wording and the default save
        ' name. For example, Proc "DataOutput" with Order "2" uses 一覧表.xlsx and proposes
        ' データ出力2.xlsx. Any other Proc value shows a message and returns "NG".
        Select Case Proc
            Case "Meisai"
                Message1 = "「詳細出力」"
                ' A non-empty Path means a drawing is to be inserted. In that case the template
                ' has a drawing sheet first and the list second. MonitorSize 9 selects the wide
                ' template, and every size anchors the picture at row Handou 3.
                If Path <> "" Then
                    Select Case MonitorSize
                        Case 1
                            Template = "一覧表スクエア.xlsx"
                            Handou = 3
                        Case 9
                            Template = "一覧表ワイド.xlsx"
                            Handou = 3
                        Case Else
                            Template = "一覧表スクエア.xlsx"
                            Handou = 3
                    End Select
                    FileName1 = "(図面付一覧).xlsx"
                Else
                    Template = "一覧表図面なし.xlsx"
                    FileName1 = "(一覧).xlsx"
                End If
            Case "AllMeisai"
                Message1 = "「詳細出力」"
                Template = "一覧表.xlsx"
                FileName1 = "詳細一覧" & Order & ".xlsx"
            Case "DataOutput"
                Message1 = "「データ出力」"
                Template = "一覧表.xlsx"
                FileName1 = "データ出力" & Order & ".xlsx"
            Case "Cnt"
                Message1 = "「集計出力」"
                Template = "集計表.xlsx"
                FileName1 = "(集計).xlsx"
            Case "CntTotal"
                Message1 = "「集計出力」"
                Template = "集計表Total.xlsx"
                FileName1 = "台数集計（部署別種別）.xlsx"
            Case "Input"
                Message1 = "「詳細出力」"
                Template = "一覧表図面なし.xlsx"
                FileName1 = "(入力).xlsx"
            Case "FacilityAssetsMeisai"
                Message1 = "「資産管理詳細出力」"
                Template = "資産管理一覧表.xlsx"
                ' SheetsNo becomes part of the default name, so each numbered call proposes a
                ' distinct file such as 資産管理詳細一覧2.xlsx.
                FileName1 = "資産管理詳細一覧" & SheetsNo & ".xlsx"
            Case "FacilityAssetsCnt"
                Message1 = "「資産管理集計出力」"
                Template = "資産管理集計表.xlsx"
                FileName1 = "資産管理集計表" & Order & ".xlsx"
            Case Else
                MsgBox("該当する処理はありません。" & vbNewLine &
                       "処理を中止します。",
                       MsgBoxStyle.OkOnly, "処理結果")

                p_classCommon = Nothing
                Exit Function
        End Select
        ' For FacilityAssetsMeisai only the call with SheetsNo 1 asks for confirmation, and any
        ' other SheetsNo goes straight to output. All other Proc values always ask, and Cancel
        ' returns "NG".
        If Proc = "FacilityAssetsMeisai" Then
            If SheetsNo <> 1 Then
            Else
                If MessageBox.Show("この処理" & Message1 & "を行うと、" & vbNewLine &
                      "Excelを起動して【" & Template & "】にデータを出力します。" & vbNewLine &
                      vbNewLine & "よろしいですか？", "処理確認", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) _
                        <> DialogResult.OK Then
                    p_classCommon = Nothing
                    Exit Function
                End If
            End If
        Else
            If MessageBox.Show("この処理" & Message1 & "を行うと、" & vbNewLine &
                  "Excelを起動して【" & Template & "】にデータを出力します。" & vbNewLine &
                  vbNewLine & "よろしいですか？", "処理確認", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) _
                    <> DialogResult.OK Then
                p_classCommon = Nothing
                Exit Function
            End If
        End If

        Cursor.Current = Cursors.WaitCursor
        ResultCd = "OK"

        SheetsName = ""
        Sheet_Cnt = 1
        wrkYosin = ""
        Post_Colmn = 1
        ' The template folder is the value Get_Defalut returns for 資料先Path joined to the value it
        ' returns for the key passed in XslDir. XslDir is a settings key, not a folder.
        XlsFilePath = p_classCommon.Get_Defalut("資料先Path") & p_classCommon.Get_Defalut(XslDir)
        FileName_Rec = New FileInfo(XlsFilePath & "\" & Template)
        ' pFileName holds the template's full path. It is later normalised into SheetsName and
        ' opened directly, so the template file itself is what Excel edits until it is saved under
        ' a new name.
        pFileName = System.IO.Path.Combine(FileName_Rec.DirectoryName, FileName_Rec.Name)

        If Not FileName_Rec.Exists Then
            MsgBox(Template & "がありません。" & vbNewLine &
                   "処理を中止します。",
                   MsgBoxStyle.OkOnly, "処理結果")
            p_classCommon = Nothing
            Exit Function
        End If
        Try
            ' Renaming the template to .BK and straight back fails while another process holds the
            ' file open. That failure is reported as "in use by another user" and ends the run
            ' with "NG" before Excel is started.
            FileName_Rec.MoveTo(XlsFilePath & "\" & Template & ".BK")
            FileName_Rec.MoveTo(XlsFilePath & "\" & Template)
            pFileName = System.IO.Path.Combine(FileName_Rec.DirectoryName, pFileName)
        Catch ex As Exception
            MessageBox.Show(FileName_Rec.Name & "は他のユーザーが使用中です。", "処理結果", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            p_classCommon = Nothing
            Exit Function
        End Try

        Try

            ' A new Excel instance is created by ProgID, and all later member calls on it are
            ' late-bound. It stays hidden with alerts suppressed while it is being filled.
            objExcel = CreateObject("Excel.Application")
            SheetsName = System.IO.Path.GetFullPath(pFileName)

            objExcel.Visible = False            ' Excelを表示する場合はTrue
            objExcel.DisplayAlerts = False      ' 警告表示を消す
            objWorkBooks = objExcel.Workbooks   ' Excelワークブックコレクション
            'Open
            objWorkBook = objWorkBooks.Open(SheetsName) ' Excelを開く
            ' With a drawing, the list goes to sheet 2 and sheet 1 is kept for the picture.
            ' Otherwise sheet 1 takes the list, except for FacilityAssetsMeisai, which fills
            ' sheets 1 to SheetsCnt.
            If Path <> "" Then
                objSheet = objWorkbook.Sheets(2)
                objWorkbook.Sheets(2).cells.ClearContents() 'クリア Sheets(No).cells.clear で書式・図も綺麗にきえるけど、カラーとかLineもきえる
            Else
                If Proc = "FacilityAssetsMeisai" Then
                    ' Every sheet from 1 to SheetsCnt receives the same grid and settings through
                    ' FacilityAssets_Excel_Print. objSheet is left pointing at sheet SheetsCnt,
                    ' which is the sheet activated next.
                    For SheetsBreak As Integer = 1 To SheetsCnt
                        objSheet = objWorkbook.Sheets(SheetsBreak)
                        FacilityAssets_Excel_Print(FontName, FontSize, DataGridView, Midasi_Gyo, DepName, objExcel, objSheet, SleepTime, DspCount)
                    Next
                Else
                    objSheet = objWorkbook.Sheets(1)
                    objWorkbook.Sheets(1).cells.ClearContents() 'クリア Sheets(No).cells.clear で書式・図も綺麗にきえるけど、カラーとかLineもきえる
                End If
            End If
            objSheet.activate()
            Dim wrkDataRange As String = ""
            Sheet_Cnt = 1
            wrkYosin = ""
            Post_Colmn = 1
            ' FacilityAssets_Excel_Print has written the assets list above.
            If DataGridView.Rows.Count <> 0 AndAlso Proc <> "FacilityAssetsMeisai" Then
                ' A non-blank FloorName builds the title only for Meisai, Input and Cnt. For
                ' example, FloorName " 3F " and DepName "総務" give "3F-総務" for Meisai, and "3F"
                ' alone for Cnt.
                If Trim(FloorName) <> "" AndAlso (Proc = "Meisai" OrElse Proc = "Input" OrElse Proc = "Cnt") Then
                    Select Case Proc
                        Case "Meisai", "Input"
                            wrkYosin = Trim(FloorName) & "-" & Trim(DepName)
                        Case "Cnt"
                            wrkYosin = Trim(FloorName)
                        Case Else
                            wrkYosin = ""
                    End Select
                Else
                    Select Case Proc
                        Case "Meisai", "Cnt", "Input"
                            wrkYosin = DepName
                        Case "CntTotal"
                            wrkYosin = "台数集計（部署別種別）"
                        Case "AllMeisai"
                            wrkYosin = "詳細一覧" & Order
                        Case "DataOutput"
                            wrkYosin = "データ出力" & Order
                        Case "FacilityAssetsCnt"
                            wrkYosin = "資産管理集計表＜" & Order & "＞"
                            objWorkbook.Sheets(1).Name = Order
                        Case Else
                            wrkYosin = ""
                    End Select
                End If



                'Sheets(No)で指定  指定番号に移す
                objSheet.cells(Sheet_Cnt, 1).Value = wrkYosin
                ' The title in wrkYosin also names the sheets. With a drawing, sheet 1 gets the
                ' title plus 図面 and sheet 2 gets the plain title. Excel rejects sheet names longer
                ' than 31 characters or containing : \ / ? * [ ], and such a name throws into the
                ' outer Catch.
                If Path <> "" Then
                    objWorkBook.Sheets(1).Name = wrkYosin & "図面"
                    objWorkBook.Sheets(2).Name = wrkYosin
                Else
                    objWorkBook.Sheets(1).Name = wrkYosin
                End If
                ' Only the header row is centred and wrapped, so long header texts grow downward
                ' instead of spilling into neighbouring cells.
                objSheet.Rows(Midasi_Gyo).HorizontalAlignment = 位置中央
                objSheet.Rows(Midasi_Gyo).VerticalAlignment = 位置中央
                objSheet.Rows(Midasi_Gyo).Wraptext = True
                'フォント名
                objSheet.Cells().Font.Name = FontName
                objSheet.Cells().Font.Size = FontSize

                ' The font for every cell is set first, and the title cell is then enlarged to 18.
                ' When the header row is row 1 the title cell lies inside the header row, so it
                ' keeps the normal size.
                If Midasi_Gyo <> Sheet_Cnt Then
                    objSheet.Cells(Sheet_Cnt, 1).Font.Size = 18
                End If

                '連番Falg(1:あり/0:なし)

                For ColumnCnt As Integer = 0 To DataGridView.Columns.Count - 1           'データ列ループ
                    ' If the grid already has a column headed 連番, Post_Colmn drops to 0 and no
                    ' extra № serial column is generated. Otherwise Post_Colmn stays 1 and column
                    ' A is reserved for the serial number.
                    If Trim(DataGridView.Columns(ColumnCnt).HeaderText) = "連番" Then
                        Post_Colmn = 0
                        Exit For
                    End If
                Next

                '項目名称（列ごと）

                If Post_Colmn = 1 Then
                    ' The № header goes in column A of the header row with a fixed width of 6.13
                    ' characters. The grid headers then start one column to the right.
                    objSheet.Cells(Midasi_Gyo, Reg_col).Value = "№"
                    Lastcell_R = objSheet.Cells(Midasi_Gyo, Reg_col).Address(RowAbsolute:=False, ColumnAbsolute:=False)
                    objSheet.range(Lastcell_R).columnwidth = 6.13
                End If

                For ColumnCnt As Integer = 0 To DataGridView.Columns.Count - 1           'データ列ループ
                    Dim Obj_Column As DataGridViewColumn = DataGridView.Columns(ColumnCnt)
                    ' Header i lands in sheet column i + 1 + Post_Colmn. With the serial column,
                    ' grid column 0 goes to column B; without it, grid column 0 goes to column A.
                    objSheet.Cells(Midasi_Gyo, ColumnCnt + Reg_col + Post_Colmn).Value = Obj_Column.HeaderText
                    Lastcell_R = objSheet.Cells(Midasi_Gyo, ColumnCnt + Reg_col + Post_Colmn).Address(RowAbsolute:=False, ColumnAbsolute:=False)
                    ' The grid column's pixel width is scaled by 0.118 into an Excel character
                    ' width, so a 100-pixel grid column becomes width 11.8.
                    objSheet.range(Lastcell_R).columnwidth = Obj_Column.Width * 0.118
                Next
                ' The buffer has one row per grid row and Columns.Count + 1 columns, leaving room
                ' for the serial number. For example, 3 rows and 4 columns give indexes 0..2 by
                ' 0..4.
                Dim table(DataGridView.Rows.Count - 1, DataGridView.Columns.Count) As String
                MeiKey_Cnt = 0
                MeiKey_Dummy_Cnt = 0
                DataGridView_Cnt = DataGridView.Rows.Count() * 10
                ' The Progress window is shown topmost while the buffer is filled, and its maximum
                ' is the grid row count.
                CP = New Progress
                CP.Proc_cnt1 = 0
                CP.Proc_cnt2 = DataGridView.Rows.Count
                CP.Proc_Max = DataGridView.Rows.Count()
                CP.TopMost = True
                CP.Show()
                For RowCnt As Integer = 0 To DataGridView.Rows.Count - 1             'データ行ループ
                    Dim ii As Integer = 0

                    For ColumnCnt As Integer = 0 To DataGridView.Columns.Count - 1           'データ列ループ
                        ' The serial number is written once per row, just before the first grid
                        ' column. It counts 1, 2, 3 … down the rows, and ii then moves past it so
                        ' the grid cells follow in the next buffer columns.
                        If Post_Colmn = 1 AndAlso ColumnCnt = 0 Then
                            MeiKey_Cnt += 1
                            table(RowCnt, ColumnCnt) = MeiKey_Cnt
                            ii += 1
                        End If
                        Dim CellValue As String = ""
                        ' Cells holding Nothing become empty strings, and every other value is
                        ' stored as its ToString text. Numbers therefore reach Excel as text until
                        ' the paste-multiply step below converts them.
                        If Not DataGridView.Rows(RowCnt).Cells(ColumnCnt).Value Is Nothing Then
                            CellValue = DataGridView.Rows(RowCnt).Cells(ColumnCnt).Value.ToString
                        End If
                        table(RowCnt, ii) = CellValue
                        ii += 1
                    Next
                    MeiKey_Dummy_Cnt += 1
                    ' SleepTime defaults to 0, which only gives up the rest of the thread's time
                    ' slice. A larger value slows each row by that many milliseconds.
                    Thread.Sleep(SleepTime)
                    CP.Lbl_Progress2.Text = MeiKey_Dummy_Cnt
                    ' Setting the bar one step past the count and then back makes a WinForms
                    ' ProgressBar draw the new position at once instead of animating toward it.
                    If CP.ProgressBar1.Value < MeiKey_Dummy_Cnt Then
                        If MeiKey_Dummy_Cnt < CP.ProgressBar1.Maximum Then
                            CP.ProgressBar1.Value = MeiKey_Dummy_Cnt + 1
                            CP.ProgressBar1.Value = MeiKey_Dummy_Cnt
                        Else
                            ' At the last row the count equals Maximum, and Value may not exceed
                            ' Maximum. Maximum is therefore raised by one around the overshoot and
                            ' lowered again. For example, with 3 rows: Maximum 4, Value 4, Value
                            ' 3, Maximum 3.
                            CP.ProgressBar1.Maximum += 1
                            CP.ProgressBar1.Value = MeiKey_Dummy_Cnt + 1
                            CP.ProgressBar1.Value = MeiKey_Dummy_Cnt
                            CP.ProgressBar1.Maximum -= 1
                        End If
                    Else
                        CP.ProgressBar1.Value = MeiKey_Dummy_Cnt
                    End If
                    CP.ProgressBar1.Value = MeiKey_Dummy_Cnt
                    CP.Lbl_Progress2.Update()
                Next
                ' The target range runs from column A of the row under the header to the cell at
                ' the last data row and column Columns.Count + 1. For example, 3 rows, 4 columns
                ' and Midasi_Gyo 2 give A3:E5, matching the 3 by 5 buffer.
                Lastcell_R = objSheet.Cells(DataGridView.Rows.Count + Midasi_Gyo, DataGridView.Columns.Count + 1).Address(RowAbsolute:=False, ColumnAbsolute:=False)
                wrkDataRange = HandouColumn & CType(Midasi_Gyo + 1, String) & ":" & Lastcell_R
                ' Assigning the whole 2-D array writes every cell in one COM call instead of one
                ' round trip per cell.
                objSheet.Range(wrkDataRange) = table
                ' The count variants get the formatting passes below, so the Progress window
                ' switches to a single "processing sheet" message with the bar and counters
                ' hidden.
                If Proc = "Cnt" OrElse Proc = "CntTotal" OrElse Proc = "FacilityAssetsCnt" Then
                    CP.Lbl_Progress1.Text = "ＥＸＣＥＬシートを加工しています。少々、お待ち下さい。･･･"
                    CP.ProgressBar1.Visible = False
                    CP.Lbl_Progress2.Visible = False
                    CP.Lbl_Progress3.Visible = False
                    CP.Lbl_Progress4.Visible = False
                    CP.Lbl_Progress1.Update()
                End If
                Dim Goukei_Flg As Boolean = False

                Select Case Proc
                    Case "Cnt"
                        ' The first row below the data serves as a scratch cell. It is given the
                        ' value 1 and a number format, then copied so the format can be multiplied
                        ' into data cells. That row is deleted again in the trimming step.
                        objSheet.Range("A" & CType(DataGridView.Rows.Count + Midasi_Gyo + 1, String)).Select()
                        objExcel.Selection.NumberFormatLocal = "#_);(0)"
                        objExcel.ActiveCell.FormulaR1C1 = "1"
                        objSheet.Range("A" & CType(DataGridView.Rows.Count + Midasi_Gyo + 1, String)).Select()
                        objExcel.Selection.Copy()

                        ' Only columns strictly to the right of the first header starting with 合計
                        ' are processed here, because the flag is set on that column and used from
                        ' the next one. Their rows run from the first data row to the row before
                        ' the last, since the last data row is formatted separately as the total
                        ' row.
                        For ColumnCnt2 As Integer = 0 To DataGridView.Columns.Count - 1
                            If Goukei_Flg = False Then
                                If Trim(DataGridView.Columns(ColumnCnt2).HeaderText).StartsWith("合計") Then
                                    Goukei_Flg = True
                                End If
                            Else
                                WriteColumn = ConvertToLetter(ColumnCnt2 + 2)
                                objSheet.Range(WriteColumn & CType(Midasi_Gyo + 1, String) & ":" & WriteColumn & CType(DataGridView.Rows.Count + Midasi_Gyo - 1, String)).Select()
                                ' Paste 12 (values and number formats) with Operation 4 (multiply)
                                ' multiplies each target by the scratch 1. Numeric text therefore
                                ' becomes real numbers carrying the scratch cell's format, while
                                ' the values stay the same.
                                objExcel.Selection.PasteSpecial(Paste:=12, Operation:=4, SkipBlanks:=False, Transpose:=False)
                            End If
                        Next

                        Goukei_Flg = False
                        ' This pass starts at the 合計 column itself and stops after it because of
                        ' the Exit For. It handles each data row except the last one by one.
                        For ColumnCnt2 As Integer = 0 To DataGridView.Columns.Count - 1
                            If Goukei_Flg = False Then
                                If Trim(DataGridView.Columns(ColumnCnt2).HeaderText).StartsWith("合計") Then
                                    Goukei_Flg = True
                                End If
                            End If
                            If Goukei_Flg = True Then
                                WriteColumn = ConvertToLetter(ColumnCnt2 + 2)
                                'No
                                For HandouInx As Integer = Midasi_Gyo + 1 To DataGridView.Rows.Count + Midasi_Gyo - 1
                                    ' Cells whose text begins with "(0)" are pasted from scratch
                                    ' cell B, which uses format "(0)". All other cells use scratch
                                    ' cell A with "0_);(0)". Both scratch cells are rewritten and
                                    ' recopied on every row, so the clipboard always matches the
                                    ' cell being processed.
                                    If Trim(objSheet.Cells(HandouInx, ColumnCnt2 + 2).Value).StartsWith("(0)") Then
                                        'セル
                                        objSheet.Range("B" & CType(DataGridView.Rows.Count + Midasi_Gyo + 1, String)).Select()
                                        objExcel.Selection.NumberFormatLocal = "(0)"
                                        objExcel.ActiveCell.FormulaR1C1 = "1"
                                        objSheet.Range("B" & CType(DataGridView.Rows.Count + Midasi_Gyo + 1, String)).Select()
                                        objExcel.Selection.Copy()
                                    Else
                                        objSheet.Range("A" & CType(DataGridView.Rows.Count + Midasi_Gyo + 1, String)).Select()
                                        objExcel.Selection.NumberFormatLocal = "0_);(0)"
                                        objExcel.ActiveCell.FormulaR1C1 = "1"
                                        objSheet.Range("A" & CType(DataGridView.Rows.Count + Midasi_Gyo + 1, String)).Select()
                                        objExcel.Selection.Copy()
                                    End If
                                    objSheet.Range(WriteColumn & CType(HandouInx, String)).Select()
                                    objExcel.Selection.PasteSpecial(Paste:=12, Operation:=4, SkipBlanks:=False, Transpose:=False)
                                Next

                                Exit For
                            End If
                        Next

                        Goukei_Flg = False
                        ' The last data row is treated as the totals row. From the 合計 column
                        ' onward, every column with a non-blank header gets the "0_);(0)" format
                        ' there.
                        For ColumnCnt2 As Integer = 0 To DataGridView.Columns.Count - 1
                            Dim objColumn As DataGridViewColumn = DataGridView.Columns(ColumnCnt2)
                            If Goukei_Flg = False Then
                                If Trim(objColumn.HeaderText).StartsWith("合計") Then
                                    Goukei_Flg = True
                                End If
                            End If
                            If Goukei_Flg = True AndAlso Trim(objColumn.HeaderText) <> "" Then
                                objSheet.Range("A" & CType(DataGridView.Rows.Count + Midasi_Gyo + 1, String)).Select()
                                objExcel.Selection.NumberFormatLocal = "0_);(0)"
                                objExcel.ActiveCell.FormulaR1C1 = "1"
                                objSheet.Range("A" & CType(DataGridView.Rows.Count + Midasi_Gyo + 1, String)).Select()
                                objExcel.Selection.Copy()
                                WriteColumn = ConvertToLetter(ColumnCnt2 + 2)
                                objSheet.Range(WriteColumn & CType(DataGridView.Rows.Count + Midasi_Gyo, String)).Select()
                                objExcel.Selection.PasteSpecial(Paste:=12, Operation:=4, SkipBlanks:=False, Transpose:=False)
                            End If

                        Next

                    ' Unlike Cnt, CntTotal includes the 合計 column itself in the range paste,
                    ' because the paste is not in an Else branch. It covers all data rows except
                    ' the last.
                    Case "CntTotal"
                        objSheet.Range("A" & CType(DataGridView.Rows.Count + Midasi_Gyo + 1, String)).Select()
                        objExcel.Selection.NumberFormatLocal = "#_);(0)"
                        objExcel.ActiveCell.FormulaR1C1 = "1"
                        objSheet.Range("A" & CType(DataGridView.Rows.Count + Midasi_Gyo + 1, String)).Select()

                        objExcel.Selection.Copy()

                        For ColumnCnt2 As Integer = 0 To DataGridView.Columns.Count - 1
                            If Goukei_Flg = False Then
                                If Trim(DataGridView.Columns(ColumnCnt2).HeaderText).StartsWith("合計") Then
                                    Goukei_Flg = True
                                End If
                            End If
                            If Goukei_Flg = True Then
                                WriteColumn = ConvertToLetter(ColumnCnt2 + 2)
                                objSheet.Range(WriteColumn & CType(Midasi_Gyo + 1, String) & ":" & WriteColumn & CType(DataGridView.Rows.Count + Midasi_Gyo - 1, String)).Select()
                                objExcel.Selection.PasteSpecial(Paste:=12, Operation:=4, SkipBlanks:=False, Transpose:=False)
                            End If
                        Next

                        Goukei_Flg = False
                        ' On the totals row, each column from 合計 onward chooses the "(0)" or the
                        ' "0_);(0)" scratch cell according to whether its own text begins with
                        ' "(0)", then pastes it into that one cell.
                        For ColumnCnt2 As Integer = 0 To DataGridView.Columns.Count - 1
                            If Goukei_Flg = False Then
                                If Trim(DataGridView.Columns(ColumnCnt2).HeaderText).StartsWith("合計") Then
                                    Goukei_Flg = True
                                End If
                            End If
                            If Goukei_Flg = True Then
                                'No
                                If Trim(objSheet.Cells(DataGridView.Rows.Count + Midasi_Gyo, ColumnCnt2 + 2).Value).StartsWith("(0)") Then
                                    'セル
                                    objSheet.Range("B" & CType(DataGridView.Rows.Count + Midasi_Gyo + 1, String)).Select()
                                    objExcel.Selection.NumberFormatLocal = "(0)"
                                    objExcel.ActiveCell.FormulaR1C1 = "1"
                                    objSheet.Range("B" & CType(DataGridView.Rows.Count + Midasi_Gyo + 1, String)).Select()
                                    objExcel.Selection.Copy()
                                Else
                                    'セル
                                    objSheet.Range("A" & CType(DataGridView.Rows.Count + Midasi_Gyo + 1, String)).Select()
                                    objExcel.Selection.NumberFormatLocal = "0_);(0)"
                                    objExcel.ActiveCell.FormulaR1C1 = "1"
                                    objSheet.Range("A" & CType(DataGridView.Rows.Count + Midasi_Gyo + 1, String)).Select()
                                    objExcel.Selection.Copy()
                                End If

                                WriteColumn = ConvertToLetter(ColumnCnt2 + 2)
                                objSheet.Range(WriteColumn & CType(DataGridView.Rows.Count + Midasi_Gyo, String)).Select()
                                objExcel.Selection.PasteSpecial(Paste:=12, Operation:=4, SkipBlanks:=False, Transpose:=False)
                            End If
                        Next
                    ' For the asset summary, only columns headed 台数 or 金額 are converted. They use
                    ' the "#,###" format over every data row, including the last one.
                    Case "FacilityAssetsCnt"
                        objSheet.Range("A" & CType(DataGridView.Rows.Count + Midasi_Gyo + 1, String)).Select()
                        objExcel.Selection.NumberFormatLocal = "#,###"
                        objExcel.ActiveCell.FormulaR1C1 = "1"
                        objSheet.Range("A" & CType(DataGridView.Rows.Count + Midasi_Gyo + 1, String)).Select()
                        objExcel.Selection.Copy()

                        For ColumnCnt2 As Integer = 0 To DataGridView.Columns.Count - 1
                            Dim objColumn As DataGridViewColumn = DataGridView.Columns(ColumnCnt2)
                            If Trim(objColumn.HeaderText) = "台数" Or Trim(objColumn.HeaderText) = "金額" Then
                                WriteColumn = ConvertToLetter(ColumnCnt2 + 2)
                                objSheet.Range(WriteColumn & CType(Midasi_Gyo + 1, String) & ":" & WriteColumn & CType(DataGridView.Rows.Count + Midasi_Gyo, String)).Select()
                                objExcel.Selection.PasteSpecial(Paste:=12, Operation:=4, SkipBlanks:=False, Transpose:=False)
                            End If
                        Next
                End Select

                ' The Progress window is closed here on the normal path. The Finally block closes
                ' it only if it is still open.
                CP.Close()
                CP.Dispose()
                Dim DrawColumn, Pictures As Integer
                Dim DataColumn1 As Long
                Dim DataColumn2 As Long
                If Proc = "Meisai" Then
                    DrawColumn = 0
                    If Path <> "" Then
                        ' The drawing sheet is sheet 1. Both MonitorSize branches place the title
                        ' in A1 at size 18 and anchor the picture at row Handou, which is A3.
                        objDrawSheet = objWorkbook.Sheets(1)
                        If MonitorSize = 9 Then
                            objDrawSheet = objWorkbook.Sheets(1)
                            objDrawSheet.activate()
                            objDrawSheet.Range(HandouColumn & CType(1, String)).Value = wrkYosin
                            objDrawSheet.Range(HandouColumn & CType(1, String)).Font.Size = 18

                            objDrawSheet.Range(HandouColumn & CType(Handou, String)).Select()
                            objDrawSheet.Pictures.Insert(Path).select()
                            ' With True as the second argument, each scale factor is relative to
                            ' the picture's original size. A DrawRate of 0.5 therefore halves the
                            ' inserted image whatever its current size.
                            objExcel.Selection.ShapeRange.ScaleWidth(DrawRate, True)
                            objExcel.Selection.ShapeRange.ScaleHeight(DrawRate, True)
                            Pictures = objDrawSheet.Pictures(1).height
                            ' TargetIcon_cnt defaults to 0, so this branch runs unless the caller
                            ' passes -1 or less. Icon_Add is called with row offset Handou + 29,
                            ' which is 32.
                            If TargetIcon_cnt > -1 Then
                                DrawColumn = 29
                                ' objSheet is pointed at the drawing sheet for the Icon_Add call
                                ' and then put back on sheet 2. Page setup and row and column
                                ' trimming below therefore act on the list sheet.
                                objSheet = objWorkbook.Sheets(1)
                                Icon_Add(TargetIcon, TargetIcon_cnt, Handou + DrawColumn)
                                objSheet = objWorkbook.Sheets(2)
                            End If
                        Else
                            objDrawSheet = objWorkbook.Sheets(1)
                            objDrawSheet.activate()
                            objDrawSheet.Range(HandouColumn & CType(1, String)).Value = wrkYosin
                            objDrawSheet.Range(HandouColumn & CType(1, String)).Font.Size = 18

                            objDrawSheet.Range(HandouColumn & CType(Handou, String)).Select()
                            objDrawSheet.Pictures.Insert(Path).select()
                            objExcel.Selection.ShapeRange.ScaleWidth(DrawRate, True)
                            objExcel.Selection.ShapeRange.ScaleHeight(DrawRate, True)
                            Pictures = objDrawSheet.Pictures(1).height
                            If TargetIcon_cnt > -1 Then
                                DrawColumn = 29
                                objSheet = objWorkbook.Sheets(1)
                                Icon_Add(TargetIcon, TargetIcon_cnt, Handou + DrawColumn)
                                objSheet = objWorkbook.Sheets(2)
                            End If
                        End If
                        objSheet.activate()
                        ' Both sizes repeat rows 1 and 2 on each printed page of the list sheet.
                        ' The wide layout then reactivates the drawing sheet.
                        If MonitorSize = 9 Then
                            With objSheet.PageSetup
                                .PrintTitleRows = "$1:$2"
                                .PrintTitleColumns = ""
                            End With
                            objDrawSheet.activate()
                        Else
                            With objSheet.PageSetup
                                .PrintTitleRows = "$1:$2"
                                .PrintTitleColumns = ""
                            End With
                        End If
                    Else
                        With objSheet.PageSetup
                            .PrintTitleRows = "$1:$2"
                            .PrintTitleColumns = ""
                        End With
                    End If
                Else
                    With objSheet.PageSetup
                        ' The other variants repeat every row from the title down to the header
                        ' row Midasi_Gyo, so a deeper header area is printed in full on each page.
                        .PrintTitleRows = "$1:$" & Midasi_Gyo
                        .PrintTitleColumns = ""
                    End With
                End If

                Select Case Proc
                    Case "Meisai", "AllMeisai", "DataOutput", "Cnt", "CntTotal", "Input", "FacilityAssetsCnt"
                        ' Everything from the first row after the data down to the last used row
                        ' is deleted. For example, 10 rows under header row 2 leave rows 13 onward
                        ' to be removed if the template used them.
                        DataColumn1 = DataGridView.Rows.Count + Midasi_Gyo + 1
                        DataColumn2 = CType(objSheet.UsedRange.Rows.Count, Long)
                        ' This deletes template rows left below the data. It also removes the
                        ' scratch cells, which sit on the first row after the data.
                        If DataColumn2 >= DataColumn1 Then
                            objSheet.Range(DataColumn1 & ":" & DataColumn2).Delete()
                        End If
                        ' Columns past the grid columns plus the serial column are removed. For
                        ' example, 4 grid columns with the № column keep A to E and delete from F
                        ' to the last used column.
                        DataColumn1 = DataGridView.Columns.Count + Post_Colmn + 1
                        DataColumn2 = CType(objSheet.UsedRange.Columns.Count, Long)
                        If DataColumn2 >= DataColumn1 Then
                            objSheet.Range(objSheet.Cells(1, DataColumn1), objSheet.Cells(1, DataColumn2)).EntireColumn.Delete()
                        End If
                End Select
            End If
            Cursor.Current = Cursors.Default
            If ResultCd = "OK" Then
                Dim Pathname, AppOutputPath As String
                ' The value "#desktop", compared without regard to case, saves to the user's
                ' desktop. Any other value is treated as a path relative to the 資料先Path setting.
                AppOutputPath = p_classCommon.Get_Defalut("XslOutPath")
                If AppOutputPath.ToLower = "#desktop" Then
                    Pathname = System.Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
                Else
                    Pathname = p_classCommon.Get_Defalut("資料先Path") & AppOutputPath
                End If

                Dim FileNmae As String
                ' With a blank DepartCode the default name is used unchanged. Otherwise Meisai and
                ' Input prefix "code-department", as in "0102-総務(一覧).xlsx", and Cnt prefixes the
                ' first two code characters and the floor, as in "01-3F(集計).xlsx".
                If Trim(DepartCode) = "" Then
                    FileNmae = FileName1
                    System.IO.Path.GetFullPath(Pathname & "\" & FileName1)
                Else
                    Select Case Proc
                        Case "Meisai", "Input"
                            FileNmae = DepartCode & "-" & DepName & FileName1
                            System.IO.Path.GetFullPath(Pathname & "\" & DepartCode & "-" & DepName & FileName1)
                        Case "Cnt"
                            ' For Cnt, DepartCode must have at least two characters. A shorter
                            ' code throws, the outer Catch reports it, and Excel is quit.
                            FileNmae = DepartCode.Substring(0, 2) & "-" & FloorName & FileName1
                            System.IO.Path.GetFullPath(Pathname & "\" & DepartCode.Substring(0, 2) & "-" & FloorName & FileName1)
                        Case "FacilityAssetsMeisai"
                            FileNmae = FileName1
                            System.IO.Path.GetFullPath(Pathname & "\" & FileName1)
                        Case Else
                            FileNmae = FileName1
                            System.IO.Path.GetFullPath(Pathname & "\" & FileName1)
                    End Select
                End If
                Dim fname As String = ""
                Dim fname_menu As String = ""
                Try
                    ' The dialog proposes the built name in the output folder. Any exception from
                    ' the dialog leaves fname empty, which the code handles the same way as a
                    ' cancelled save.
                    Using SF As SaveFileDialog = New SaveFileDialog
                        SF.Title = "名前を付けて保存"
                        SF.Filter = "Excelファイル|*.xlsx"
                        SF.FileName = FileNmae
                        SF.InitialDirectory = System.IO.Path.GetFullPath(Pathname)
                        If SF.ShowDialog = DialogResult.OK Then
                            fname = SF.FileName
                        End If

                    End Using
                Catch ex As Exception
                    Exit Try
                End Try
                If Trim(fname) <> "" Then
                    Dim FileName_Rec2 As FileInfo
                    FileName_Rec2 = New FileInfo(fname)
                    Dim Ins_FileName As String = FileName_Rec2.Name

                    ' A new file is saved directly. An existing file is first renamed to .BK and
                    ' back, which fails while another process has it open, so a locked file is
                    ' never overwritten.
                    If FileName_Rec2.Exists = False Then
                        objWorkBook.saveas(fname)
                        fname_menu = FileName_Rec2.Name
                    Else
                        Try
                            FileName_Rec2.MoveTo(FileName_Rec2.DirectoryName & "\" & FileName_Rec2.Name & ".BK")
                            FileName_Rec2.MoveTo(FileName_Rec2.DirectoryName & "\" & Ins_FileName)
                            objWorkBook.saveas(fname)
                            fname_menu = Ins_FileName
                        Catch ex As Exception
                            ' When the chosen file is locked, nothing is saved. The workbook stays
                            ' open under the template's name, and that name is used to find the
                            ' Excel window.
                            fname_menu = Template
                            MessageBox.Show("【" & FileName_Rec2.Name & "】は" & vbNewLine &
                        "他のユーザーが使用中のため保存できませんでした。" & vbNewLine &
                        "【" & Template & "】のファイル名で表示のみ行います。", "処理結果", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        End Try
                    End If
                Else
                    ' On cancel the filled workbook is only shown, still under the template's file
                    ' name.
                    fname_menu = Template
                    MessageBox.Show("【名前を付けて保存】はキャンセルされました。" & vbNewLine &
                        "【" & Template & "】のファイル名で表示のみ行います。", "処理結果", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                End If
                ' Excel is made visible and its window is looked up by the file name now shown in
                ' its title bar. If that lookup throws, the outer Catch marks the run as failed.
                objExcel.Visible = True
                AppActivate(fname_menu)
                ' The user is left on sheet 1 with A1 selected, which is the drawing sheet when a
                ' picture was inserted.
                objSheet = objWorkBook.Sheets(1)
                objSheet.activate()
                objSheet.Cells(1, 1).Select()
            End If
        Catch ex As Exception
            ' Any failure inside the Excel work is shown to the user, and ResultCd becomes "ERR".
            ' That makes the function return "NG" and makes the Finally block quit Excel.
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Excel")
            ResultCd = "ERR"

        Finally
            ' The Progress window is closed here only if an exception skipped the normal close.
            If CP IsNot Nothing AndAlso Not CP.IsDisposed Then
                CP.Close()
                CP.Dispose()
            End If
            ' Each COM reference held in the class fields is released and cleared. Later runs
            ' therefore start from Nothing rather than reusing stale objects from an instance that
            ' may be gone.
            If Not IsNothing(objWorkBook) Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objWorkBook)
                objWorkBook = Nothing
            End If
            If Not IsNothing(objWorkBooks) Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objWorkBooks)
                objWorkBooks = Nothing
            End If
            If Not IsNothing(objSheet) Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objSheet)
                objSheet = Nothing
            End If

            ' On success Excel is only released, not quit, so the visible workbook stays open for
            ' the user. On failure the hidden instance is quit so it does not linger.
            If ResultCd = "OK" Then
                If Not IsNothing(objExcel) Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(objExcel)
                    objExcel = Nothing
                End If
            Else
                If Not IsNothing(objExcel) Then
                    objExcel.Quit()
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(objExcel)
                    objExcel = Nothing
                End If
            End If

            ' Forcing a collection lets the runtime finalise any remaining COM wrappers, so the
            ' Excel process is not kept alive by unreleased references.
            GC.Collect()

        End Try

        Cursor.Current = Cursors.Default
        ' Only a run that reaches this point with ResultCd "OK" reports "OK". This includes a run
        ' where the save was cancelled or the chosen file was locked.
        If ResultCd = "OK" Then
            Excel_Print = "OK"
        End If
        p_classCommon = Nothing

    End Function

End Class
