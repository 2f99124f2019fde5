' Exports the contents of a Windows Forms DataGridView either to an Excel workbook built from a
' template through late-bound COM automation, or to a Shift_JIS CSV file. Excel_Output is driven
' by a mode string. A single DataOutput call handles a one-sheet export, while a DataOutputStart
' call, any number of DataOutputNext calls and a final DataOutputEnd call build one workbook with
' a sheet per grid. The Excel application, workbook and current sheet are kept in fields between
' those calls, so the sequence must run on the same instance and in that order. The private
' helpers add tel: hyperlinks, escape CSV fields, make sheet names that do not clash and read
' values out of |-separated option strings.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Public Class ClassOutput

    'Excelへの出力

    Private objExcel = Nothing
    Private objWorkBooks = Nothing
    Private objWorkBook = Nothing
    Private objSheet = Nothing

    ''' <summary>
    ''' Passed to the horizontal and vertical alignment of the header row.
    ''' </summary>
    Private Const Xls位置中央 = -4108
    Private Const Xls下移動 = -4121
    Private Const Xls垂直改頁 = -4135

    ''' <summary>
    ''' Copies of the optional arguments of the latest Excel_Output call, read later by
    ''' CreateHyperLink and by the column-trimming step; each call overwrites them.
    ''' </summary>
    Private R_HyperLinkWords As String = ""
    Private R_HyperLinkCols As String = ""
    Private R_UserCode As String = ""
    Private R_DisplayOptionMode As String = ""
    Private R_DisplayOptionData As String = ""
    Private R_DisplayOptionData2 As String = ""

    ''' <summary>
    ''' Returns "OK" on success and "NG" otherwise; an exception during the transfer is shown in a
    ''' message box and also ends as "NG". titleRow is the sheet row that receives the grid headers,
    ''' data begins on the row after it, and row 1 holds a heading line. optMode picks the heading
    ''' source (Title, Title(2)) and column trimming (DeleteEndCol, DeleteEndColStartCol), with the
    ''' numbers read from optData.
    ''' </summary>
    Public Function Excel_Output(ByVal proc As String, ByVal fontName As String, ByVal fontSize As Integer, ByVal dataGridView As DataGridView,
                                 ByVal titleRow As Integer, ByVal orderName As String, ByVal sheetName As String,
                                 Optional ByVal hyperLinkWords As String = "", Optional ByVal hyperLinkCols As String = "",
                                 Optional ByVal userCode As String = "", Optional ByVal optMode As String = "", Optional ByVal optData As String = "", Optional ByVal optData2 As String = "") As String

        ' Stays "NG" until the very end, where it becomes "OK" only if the Excel phase finished
        ' with wRet still "OK".
        Dim wOutMode As String = "NG"
        Dim wXslName As String = ""
        Dim wExcelName As String = ""

        Dim wWorksheetChkflg = True
        Dim wExeclChkflg = True
        Dim wWorksheetSelectflg = False
        Dim wDataChkflg = True

        Dim wExcelEndflg = True

        R_HyperLinkWords = hyperLinkWords
        R_HyperLinkCols = hyperLinkCols

        R_UserCode = userCode

        R_DisplayOptionMode = optMode
        R_DisplayOptionData = optData
        R_DisplayOptionData2 = optData2

        ' Each mode sets which phases run: keeping the template as the output sheet or copying it,
        ' starting Excel, adding a sheet to the open workbook, writing data, and saving and
        ' releasing. An unknown mode stops before anything is opened.
        Select Case proc
            Case "DataOutput"
                wWorksheetChkflg = True     'テンプレートはコピーしてシートとして追加
                wExeclChkflg = True         'Excelオープン実行（新規作成）
                wWorksheetSelectflg = False 'シートコピーの実行
                wDataChkflg = True          'データ転送
                wExcelEndflg = True         'Book保存処理と終了処理の実行

            Case "DataOutputStart"          '一覧表で使用する場合
                wWorksheetChkflg = False    'テンプレートはコピーをしない
                wExeclChkflg = True         'Excelオープン実行（新規作成）
                wWorksheetSelectflg = False 'シートコピーの実行
                wDataChkflg = True          'データ転送
                wExcelEndflg = False        'Book保存処理と終了処理処理後にさらにデータ出力を行う場合 「保存処理と終了処理OFF」

            Case "DataOutputNext"           '一覧表で使用する場合
                wWorksheetChkflg = False    'テンプレートはコピーをしない
                wExeclChkflg = False        'Excelオープン実行（新規作成）しない
                wWorksheetSelectflg = True  'シートコピーの実行
                wDataChkflg = True          'データ転送
                wExcelEndflg = False        'Book保存処理と終了処理処理後にさらにデータ出力を行う場合 「保存処理と終了処理OFF」

            Case "DataOutputEnd"            '一覧表で使用する場合
                wWorksheetChkflg = False    'テンプレートはコピーをしない
                wExeclChkflg = False        'Excelオープン実行（新規作成）しない
                wWorksheetSelectflg = False 'シートコピーの実行
                wDataChkflg = False         'データ転送の実行しない
                wExcelEndflg = True         'Book保存処理と終了処理の実行

            Case Else
                MessageBox.Show("該当する処理はありません。（" & proc & "）" & vbCrLf & "処理を中止します。", "データ出力", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return wOutMode

        End Select

        ' DataOutputEnd writes no data, so the grid is not inspected in that mode; AndAlso keeps
        ' dataGridView.Rows from being evaluated there.
        If (wDataChkflg = True) AndAlso (dataGridView.Rows.Count = 0) Then
            MessageBox.Show("出力データがありません。終了します。", "データ出力", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return wOutMode
        End If

        Select Case proc

            Case "DataOutput",
                 "DataOutputStart",
                 "DataOutputNext",
                 "DataOutputEnd"
                wXslName = "一覧表.xlsx"
                If wWorksheetChkflg = True Then
                    ' Only the single-call mode puts the sheet name into the file name. For
                    ' example, order "A", sheet "B" and user "U" give A_B_U.xlsx, while the
                    ' multi-sheet modes give A_U.xlsx; without a user code that segment is
                    ' dropped.
                    wExcelName = orderName & "_" & sheetName & If(R_UserCode <> "", "_" & R_UserCode, "") & ".xlsx"
                Else
                    wExcelName = orderName & If(R_UserCode <> "", "_" & R_UserCode, "") & ".xlsx"
                End If

            Case Else
                wExcelName = "データ出力（" & orderName & "）.xlsx"
        End Select

        Dim wClass As ClassCommon = New ClassCommon
        Cursor.Current = Cursors.WaitCursor

        '-----------------------------------------------------------------
        Dim wXslPath As String = ""
        ' Only the modes that start Excel need the template. It is looked up by name in the
        ' configured document folder, and a missing template ends the call with "NG".
        If wExeclChkflg = True Then
            Try
                Dim wFiles() = IO.Directory.GetFiles(wClass.Get_Defalut("資料先Path") & wClass.Get_Defalut("XslPath"), wXslName)
                If wFiles.Length = 0 Then
                    MessageBox.Show(wXslName & "がありません。" & vbCrLf & "処理を中止します。", "データ出力", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    wClass = Nothing
                    Return wOutMode
                End If

                '　Excelのフルパス名
                For Each wFile In wFiles
                    If System.IO.File.Exists(wFile) = True Then
                        ' The file is opened for reading with sharing allowed only to obtain its
                        ' full name from FileStream.Name, and it is closed again straight away.
                        Dim bag As New System.IO.FileStream(wFile, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.ReadWrite)
                        wXslPath = bag.Name
                        bag.Close()
                        Exit For
                    End If
                    MessageBox.Show("このファイルは他のユーザーが使用中です。")
                    wClass = Nothing
                    Return wOutMode
                Next

            Catch ex As Exception
                MessageBox.Show("このファイルは他のユーザーが使用中です。" & ex.Message, "データ出力", MessageBoxButtons.OK, MessageBoxIcon.Error)
                wClass = Nothing
                Return wOutMode
            End Try

        End If

        '-----------------------------------------------------------------
        Dim wRet As String = "OK"
        Try
            Dim wRow As Integer = 1
            Dim wStCol As Integer = 1
            Dim wColmun As Integer = 1
            Dim wAddress As String
            If wExeclChkflg = True Then
                '   Excel  オープン
                objExcel = CreateObject("Excel.Application")        'Excel起動

                '   オプション
                objExcel.Visible = False         'Excelの表示[表示]
                objExcel.DisplayAlerts = False   'エラーメッセージの表示を制御

                objWorkBooks = objExcel.Workbooks
                ' Opening read-only leaves the template untouched; the result is written later
                ' with SaveAs under a new name.
                objWorkBook = objWorkBooks.Open(System.IO.Path.GetFullPath(wXslPath), ReadOnly:=True)     'テンプレートをReadOnlyで開く
                objSheet = objWorkBook.Sheets(1)

                '----------------------------------------
                If wWorksheetChkflg = False Then
                    '「一覧表」からコールされる場合は「一覧表」自身をコピーする。
                    objWorkBook.Sheets(1).Copy(After:=objSheet)
                    ' In the multi-sheet modes the template sheet is copied behind itself and the
                    ' copy becomes the output sheet. Sheet 1 then stays as a pattern for
                    ' DataOutputNext and is deleted by DataOutputEnd.
                    objSheet = objWorkBook.Sheets(2)
                End If

                '指定されたシート名称でＵＰＤＡＴＥ
                If sheetName <> "" Then
                    ' The name is made unique against the sheets already in the book, so a second
                    ' "Sales" becomes "Sales(1)".
                    objSheet.Name = CreateUniqueSheetName(objWorkBook, sheetName)
                End If

                '各種初期処理---------------------------------

                objWorkBook.Sheets(1).cells.ClearContents()             'Sheet 1  cell clear

                ' Sheet 1 has just had its values cleared. In DataOutput mode it is the output
                ' sheet itself and starts empty but keeps the template formatting; in
                ' DataOutputStart it becomes the blank pattern.
                objSheet.activate()                                     'Sheetをアクティブにする(画面に表示される)
            End If

            '----------------------------------------
            If wWorksheetSelectflg = True Then
                ' Copies the cleared sheet 1 behind the sheet written last, so sheets appear in
                ' call order. The next line relies on Excel making the new copy the active sheet.
                objWorkBook.Sheets(1).Copy(After:=objSheet)
                objSheet = objWorkBook.ActiveSheet

                objSheet.cells.ClearContents()                '全セルをクリア

                objSheet.Name = CreateUniqueSheetName(objWorkBook, sheetName)

            End If

            '----------------------------------------
            If wDataChkflg = True Then

                Select Case proc
                    Case "DataOutput",
                         "DataOutputStart",
                         "DataOutputNext"
                        ' Heading in row 1: mode "Title" (exact match) uses optData, any mode
                        ' containing "Title(2)" uses optData2, and otherwise the order name is
                        ' shown with the sheet name in parentheses.
                        Select Case R_DisplayOptionMode
                            Case "Title"        '1行で2列作成するとき用 value引継指定
                                objSheet.Cells(wRow, 1).Value = R_DisplayOptionData
                            Case Else
                                If R_DisplayOptionMode.Contains("Title(2)") Then
                                    objSheet.Cells(wRow, 1).Value = R_DisplayOptionData2
                                Else
                                    objSheet.Cells(wRow, 1).Value = orderName & " (" & sheetName & ")"
                                End If
                        End Select
                    Case Else
                        objSheet.Cells(wRow, 1).Value = "データ出力" & orderName
                End Select

                ' Formatting targets titleRow, the header row, while the heading text goes to row
                ' 1.
                objSheet.Rows(titleRow).HorizontalAlignment = Xls位置中央         '位置設定
                objSheet.Rows(titleRow).VerticalAlignment = Xls位置中央           '位置設定
                objSheet.Rows(titleRow).Wraptext = True                          '折り返しあり

                objSheet.Cells.Font.Name = fontName                                       'フォント設定
                objSheet.Cells.Font.Size = fontSize                                       'サイズ設定


                ' Runs after the whole sheet was set to fontSize, so only a separate heading row
                ' ends up at 18 points. When titleRow is 1, the header cells written below
                ' overwrite the heading in A1.
                If titleRow <> wRow Then
                    objSheet.cells(wRow, 1).Font.Size = 18
                End If

                ' wColmun is a 0/1 column offset. The value 1 adds a leading "№" column with
                ' generated sequence numbers; it becomes 0 when the grid already has a column
                ' headed 連番.
                For intCol As Integer = 0 To dataGridView.Columns.Count - 1                     '先頭カラムは「連番」ならセット
                    If Trim(dataGridView.Columns(intCol).HeaderText) = "連番" Then
                        wColmun = 0
                        Exit For
                    End If
                Next

                If wColmun = 1 Then
                    objSheet.Cells(titleRow, wStCol).Value = "№"                                'タイトル名称
                    wAddress = objSheet.Cells(titleRow, wStCol).Address(RowAbsolute:=False, ColumnAbsolute:=False)
                    objSheet.Range(wAddress).columnwidth = 6.13                                  'セルの幅
                End If

                '-------------------------------------------------------------------------------------------------------

                '列幅設定＆タイトル名称
                For intCol As Integer = 0 To dataGridView.Columns.Count - 1
                    Dim column As DataGridViewColumn = dataGridView.Columns(intCol)
                    ' Headers land after the offset, so with the № column grid column 0 goes to
                    ' sheet column 2. Widths scale the grid's pixel width, so a width of 100
                    ' becomes 11.8.
                    objSheet.Cells(titleRow, intCol + wStCol + wColmun).Value = column.HeaderText
                    wAddress = objSheet.Cells(titleRow, intCol + wStCol + wColmun).Address(RowAbsolute:=False, ColumnAbsolute:=False)
                    objSheet.Range(wAddress).columnwidth = column.Width * 0.118               'セルの幅
                Next

                '出力配列の設定
                Dim wOutData(dataGridView.Rows.Count - 1, dataGridView.Columns.Count) As String             '返戻値の定義(行,項目)
                ' The array has one column more than the grid to hold the sequence number. With
                ' the № column, index 0 receives the running number and cell values shift right by
                ' one. Without it, values start at index 0 and the last index stays empty.
                Dim wSeq As Integer = 0
                For row As Integer = 0 To dataGridView.Rows.Count - 1
                    Dim intHensu As Integer = 0
                    For col As Integer = 0 To dataGridView.Columns.Count - 1
                        If wColmun = 1 AndAlso col = 0 Then
                            wSeq += 1
                            wOutData(row, col) = wSeq
                            intHensu = intHensu + 1

                        End If
                        Dim wStr As String = ""
                        If dataGridView.Rows(row).Cells(col).Value IsNot Nothing Then wStr = dataGridView.Rows(row).Cells(col).Value.ToString
                        wOutData(row, intHensu) = wStr                       '項目の値作成
                        intHensu = intHensu + 1
                    Next
                Next

                '終端セルの示すラベルを採ってくる。
                wAddress = objSheet.Cells(dataGridView.Rows.Count + titleRow, dataGridView.Columns.Count + 1).Address(RowAbsolute:=False, ColumnAbsolute:=False)
                '終端セルが A1:○1○1 なら A1:AA121 など

                Dim wAddress2 As String = "A" & (titleRow + 1) & ":" & wAddress
                ' Writes the whole array in one assignment to a block that starts at column A
                ' under the header row. For example, 5 rows, 3 grid columns and titleRow 3 give
                ' end cell D8 and range A4:D8, which matches the 5 x 4 array.
                objSheet.Range(wAddress2) = wOutData                    'シートに値セット

                With objSheet.PageSetup
                    ' Rows 1 to titleRow repeat on each printed page, for example "$1:$3".
                    .PrintTitleRows = "$1" & ":" & "$" & titleRow
                    .PrintTitleColumns = ""

                End With

                '必要な行数をプラスして(+1)　色が入っている行は一気に消す 
                Dim wEndRow As Long = dataGridView.Rows.Count + titleRow + 1
                ' Template rows below the data are removed. With 5 rows and titleRow 3 the first
                ' unneeded row is 9, and rows 9 through the used-range row count are deleted.
                Dim wEndRow2 As Long = objSheet.UsedRange.Rows.Count
                If wEndRow2 >= wEndRow Then
                    objSheet.Range(wEndRow & ":" & wEndRow2).Delete
                End If

                '必要な列数をプラスして(+1)　色が入っている行は一気に消す
                wEndRow = dataGridView.Columns.Count + wColmun + 1
                ' DeleteEndCol moves the cut-off left by the count in the first |-separated field
                ' of optData; an empty or non-numeric field gives 0 and no change. For example, 3
                ' grid columns plus № and optData "2" start the deletion at column 3 instead of 5.
                If R_DisplayOptionMode.Contains("DeleteEndCol") Then
                    Dim intDeleteCol As Integer = Val(GetTargetSplitData(0, R_DisplayOptionData, "|"))

                    If intDeleteCol > 0 Then
                        wEndRow -= intDeleteCol
                    End If

                End If
                wEndRow2 = objSheet.UsedRange.Columns.Count
                If wEndRow2 >= wEndRow Then
                    ' Whole columns from the cut-off to the last used column are deleted, which
                    ' removes leftover template columns.
                    objSheet.Range(objSheet.Cells(1, wEndRow), objSheet.Cells(1, wEndRow2)).EntireColumn.Delete
                End If

                ' The exact mode DeleteEndColStartCol also removes columns starting at B. The
                ' count is the second |-separated field of optData, so "1|3" deletes B:D.
                If R_DisplayOptionMode = "DeleteEndColStartCol" Then
                    Dim intDeleteCol As Integer = Val(GetTargetSplitData(1, R_DisplayOptionData, "|"))

                    wEndRow = 2
                    wEndRow2 = wEndRow + intDeleteCol - 1
                    objSheet.Range(objSheet.Cells(1, wEndRow), objSheet.Cells(1, wEndRow2)).EntireColumn.Delete

                End If

                objSheet.Cells(1, 1).Select()                                                   'シートの位置を戻す(A1に戻す)

                ' Hyperlinks are added only when link words were given; the scan reads the values
                ' just written to the sheet.
                If R_HyperLinkWords <> "" Then
                    '------------------------------------------------------------------
                    '  データ明細の中にTEL:xxx-xxxx-xxxというデータがいる場合にそこに電話発信できるリンクを埋め込む
                    CreateHyperLink(titleRow)
                    '------------------------------------------------------------------
                End If

            End If

            Cursor.Current = Cursors.Default                                                    'マウスポインタを元に戻す

            '-----------------------------------------------------------------------------------
            If wExcelEndflg = True Then

                ' In the multi-sheet modes sheet 1 is the cleared pattern sheet, and it is deleted
                ' before saving.
                If wWorksheetChkflg = False Then
                    objWorkBook.Sheets(1).Delete()                                      '（１番目）空のシートを消す
                End If

                '保存PATH
                Dim wXslDir As String
                Dim wXslPath2 As String
                Dim wFilter As String

                Try
                    wXslPath = wClass.Get_Defalut("XslOutPath")
                    ' The setting "#desktop", in any case, selects the user's desktop; any other
                    ' value is a folder appended to the document root path.
                    If wXslPath.ToLower = "#desktop" Then
                        wXslDir = System.Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
                    Else
                        wXslDir = wClass.Get_Defalut("資料先Path") & wXslPath
                    End If
                    wXslPath2 = System.IO.Path.GetFullPath(wXslDir & "\" & wExcelName)

                    ' Excel is made visible before saving so that, if saving fails, the user can
                    ' still save the open workbook by hand as the error message suggests.
                    ' AppActivate then brings the window titled with the template name to the
                    ' front; it throws if no such window exists, which lands in the Catch below.
                    objExcel.Visible = True

                    '   ウインドゥのタイトルに「wXslName」と書かれているものを有効にする（アクティブにする）
                    AppActivate(wXslName)

                    '   保存先を取得
                    wFilter = ""
                    If wXslPath2.ToLower.EndsWith("xlsm") Then
                        wFilter = "Excelマクロブック,*.xlsm"
                    Else
                        wFilter = "Excelファイル,*.xlsx"
                    End If
                    ' Excel's own Save As dialog opens at the proposed path. It returns the chosen
                    ' name, or False when cancelled, in which case nothing is saved and the call
                    ' still succeeds.
                    Dim wFileName = objExcel.getsaveasfilename(initialfilename:=wXslPath2, filefilter:=wFilter)

                    '保存先を指定して保存
                    If Not wFileName = Nothing Then          ' キャンセルされた時はFalse
                        objWorkBook.saveas(wFileName)
                    End If

                Catch ex As Exception
                    MessageBox.Show("Excelの保存処理でエラーが発生しました。" & vbCrLf &
                                    "（表示中のExcelを操作できる場合、ファイルメニューから「名前を付けて保存」を実行してください。）" & vbCrLf &
                                    ex.Message, "データ出力", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End Try

                '   メインシートをアクティブに
                objSheet = objWorkBook.Sheets(1)
                ' Once the pattern sheet has been deleted, sheet 1 is the first output sheet, and
                ' it is shown with A1 selected.
                objSheet.activate()                                                         '各行アクティブ 
                objSheet.Cells(1, 1).Select()                                               '左上セル

            End If

        Catch ex As Exception
            ' Any failure while driving Excel is reported here. wRet "ERR" makes the Finally block
            ' quit Excel, and the method returns "NG".
            MessageBox.Show("Excelへのデータ転送でエラーが発生しました。" & vbCrLf &
                            ex.Message, "データ出力", MessageBoxButtons.OK, MessageBoxIcon.Error)
            wRet = "ERR"

        Finally
            '例外が出たらExcelインスタンス破棄
            If wRet = "ERR" Then
                ' ブック解放
                If IsNothing(objWorkBook) = False Then
                    ' On error every COM reference is released and Excel is quit, so no hidden
                    ' Excel process stays running. The fields are reset to Nothing so a later call
                    ' does not reuse a released object.
                    Marshal.ReleaseComObject(objWorkBook)
                    objWorkBook = Nothing
                End If
                ' ブック解放
                If IsNothing(objWorkBooks) = False Then
                    Marshal.ReleaseComObject(objWorkBooks)
                    objWorkBooks = Nothing
                End If
                ' シート解放
                If IsNothing(objSheet) = False Then
                    Marshal.ReleaseComObject(objSheet)
                    objSheet = Nothing
                End If
                ' Excel終了 
                If IsNothing(objExcel) = False Then
                    objExcel.Quit
                    Marshal.ReleaseComObject(objExcel)
                    objExcel = Nothing
                End If
                ' Excel解放
                GC.Collect()

            ElseIf wExcelEndflg = True Then
                'Book終了時の後処理（シートのメモリー解放）
                ' ブック解放
                If IsNothing(objWorkBook) = False Then
                    ' After the end phase the book and sheet references are released, but Excel is
                    ' not quit, which leaves the visible workbook with the user. Start and Next
                    ' calls release nothing, so the workbook stays open for the following call.
                    Marshal.ReleaseComObject(objWorkBook)
                    objWorkBook = Nothing
                End If
                ' ブック解放
                If IsNothing(objWorkBooks) = False Then
                    Marshal.ReleaseComObject(objWorkBooks)
                    objWorkBooks = Nothing
                End If
                ' シート解放
                If IsNothing(objSheet) = False Then
                    Marshal.ReleaseComObject(objSheet)
                    objSheet = Nothing
                End If
            End If
        End Try
        '--------------------------------------------------------------------
        Cursor.Current = Cursors.Default                                                    'マウスポインタを元に戻す

        If wRet = "OK" Then
            wOutMode = "OK"
        End If
        wClass = Nothing

        Return wOutMode

    End Function

    ''' <summary>
    ''' Writes the grid as CSV in Shift_JIS and returns "OK", "NG" for an empty grid, or "ERR" after
    ''' an exception. A proc ending in "Silent" suppresses all message boxes and writes straight to
    ''' the folder; otherwise a save dialog is shown, and cancelling it still returns "OK". An
    ''' optMode containing "NoHeader" leaves out the header line.
    ''' </summary>
    Public Function CSV_Output(proc As String, dataGridView As DataGridView,
                               fileName As String,
                               Optional dirName As String = "",
                               Optional optMode As String = "") As String

        Dim result As String = "NG"


        If dataGridView.Rows.Count = 0 Then
            If proc.EndsWith("Silent") = False Then
                MessageBox.Show("出力データがありません。終了します。", "データ出力", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            Return result
        End If

        Cursor.Current = Cursors.WaitCursor

        Try

            Select Case proc
                Case "人事",
                     "人事Silent"

            End Select

            'フォルダの取得
            Dim wDirname As String = dirName.Trim
            ' Without an explicit folder, the same XslOutPath setting as the Excel export is used,
            ' including "#desktop".
            If wDirname = "" Then
                Dim wClass As ClassCommon = New ClassCommon
                Dim wPath = wClass.Get_Defalut("XslOutPath")
                If wPath.ToLower = "#desktop" Then
                    wDirname = System.Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
                Else
                    wDirname = wClass.Get_Defalut("資料先Path") & wPath
                End If
                wClass = Nothing
            End If

            'ファイル名の取得
            If fileName.Trim = "" Then
                ' The default name has the form OutputyyyyMMdd_HHmm.csv, so two exports in the
                ' same minute get the same name.
                fileName = "Output" & Now.ToString("yyyyMMdd_HHmm") & ".csv"
            End If

            Dim sb As New System.Text.StringBuilder()

            If optMode.Contains("NoHeader") = False Then

                ' ヘッダー行の追加
                Dim headers As String() = dataGridView.Columns.Cast(Of DataGridViewColumn).Select(Function(column) EscapeCsvField(column.HeaderText)).ToArray()
                ' Header texts go through the same escaping as the data cells.
                sb.AppendLine([String].Join(",", headers))
            End If


            ' データ行の追加
            For Each row As DataGridViewRow In dataGridView.Rows
                ' A Nothing or DBNull value gives an empty field.
                Dim cells As String() = row.Cells.Cast(Of DataGridViewCell).Select(Function(cell) EscapeCsvField(If(TypeOf cell.Value Is DBNull, "", CStr(cell.Value)))).ToArray()
                ' 各セル値の間にカンマを挿入するためにJoinを使用
                sb.AppendLine([String].Join(",", cells))
            Next

            If proc.EndsWith("Silent") Then
                ' The trailing backslash is added because the folder and file name are joined by
                ' plain concatenation.
                If wDirname.EndsWith("\") = False Then
                    wDirname = wDirname & "\"
                End If
                System.IO.File.WriteAllText(wDirname & fileName, sb.ToString, System.Text.Encoding.GetEncoding("Shift_JIS"))
            Else
                Dim sfd As New SaveFileDialog() With {
                    .Filter = "CSV (*.csv)|*.csv",
                    .FileName = fileName,
                    .InitialDirectory = System.IO.Path.GetFullPath(wDirname)
                }

                ' ダイアログの表示
                If sfd.ShowDialog() = DialogResult.OK Then
                    ' ファイルに保存
                    System.IO.File.WriteAllText(sfd.FileName, sb.ToString, System.Text.Encoding.GetEncoding("Shift_JIS"))
                End If
            End If

            result = "OK"

        Catch ex As Exception
            If proc.EndsWith("Silent") = False Then
                MessageBox.Show("CSVへのデータ出力でエラーが発生しました。" & vbCrLf & ex.Message, "データ出力", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            result = "ERR"
        End Try

        Cursor.Current = Cursors.Default

        Return result

    End Function

    ''' <summary>
    ''' Adds tel: links only when R_HyperLinkWords contains "TEL" in any case. A column qualifies
    ''' when its header text in titleRow occurs anywhere inside R_HyperLinkCols, since this is a
    ''' substring test. A data cell that starts with "TEL:" in any case gets a link built from the
    ''' rest of its text, so "Tel:123-4567" gives "tel:123-4567". Any exception ends the scan
    ''' silently and keeps the links already added.
    ''' </summary>
    Private Sub CreateHyperLink(titleRow As Integer)
        If R_HyperLinkWords.ToUpper.Contains("TEL") Then
            Dim wAddress As String
            Dim wUrl As String
            Dim wLinkWords As String
            Try
                For wRow As Integer = titleRow + 1 To objSheet.UsedRange.Rows.Count
                    For wCol As Integer = 1 To objSheet.UsedRange.Columns.Count
                        If objSheet.Cells(titleRow, wCol).Value IsNot Nothing Then
                            If R_HyperLinkCols.Contains(objSheet.Cells(titleRow, wCol).Value.ToString) Then
                                If objSheet.Cells(wRow, wCol).Value IsNot Nothing Then
                                    wLinkWords = objSheet.Cells(wRow, wCol).Value.ToString
                                    If wLinkWords.ToUpper.StartsWith("TEL:") Then
                                        wAddress = objSheet.Cells(wRow, wCol).Address(RowAbsolute:=False, ColumnAbsolute:=False)
                                        wUrl = "tel:" & wLinkWords.Substring(4)
                                        objSheet.Hyperlinks.Add(Anchor:=objSheet.Range(wAddress), Address:=wUrl)

                                    End If
                                End If
                            End If
                        End If
                    Next
                Next
            Catch ex As Exception

            End Try
        End If

    End Sub

    ''' <summary>
    ''' Quotes a field only when it contains a comma, a quote, CR or LF, and doubles the inner
    ''' quotes, so a"b,c becomes "a""b,c". Nothing becomes an empty field.
    ''' </summary>
    Private Function EscapeCsvField(value As String) As String
        If value Is Nothing Then Return ""
        If value.IndexOfAny({","c, """"c, ControlChars.Cr, ControlChars.Lf}) >= 0 Then
            Return """" & value.Replace("""", """""") & """"
        End If
        Return value
    End Function

    ''' <summary>
    ''' Returns False when any sheet of the book already carries targetName; a Nothing book counts
    ''' as unique. The loop bound comes from the objWorkBook field, and both callers pass that same
    ''' workbook.
    ''' </summary>
    Private Function IsUniqueSheetName(ByRef book As Object, targetName As String) As Boolean
        '　書込み済みのシート名称を調べる

        If book Is Nothing Then Return True
        For i As Integer = 1 To objWorkBook.Sheets.Count
            If book.Sheets(i).Name = targetName Then
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Tries targetName, then targetName(1), targetName(2) and so on until IsUniqueSheetName
    ''' accepts one. The suffix is always added to the original name and never stacked.
    ''' </summary>
    Private Function CreateUniqueSheetName(ByRef book As Object, targetName As String) As String
        Dim wanetNumber As Integer = 1
        Dim wName As String = targetName

        Do Until IsUniqueSheetName(book, wName)
            wName = targetName & "(" & wanetNumber & ")"
            wanetNumber = wanetNumber + 1
        Loop

        Return wName

    End Function

    ''' <summary>
    ''' Reads the split list as key/value pairs and returns the value after the first key that
    ''' equals targetKey, ignoring case, so "mode|A|cnt|3" with key "CNT" gives "3". An odd trailing
    ''' element is ignored, and a missing key gives an empty string.
    ''' </summary>
    Private Function GetTargetSplitData(targetKey As String, srcString As String, Optional delimiter As String = "|") As String
        Dim wstr As String = ""
        Dim wList As String() = srcString.Split(delimiter)
        Dim wPairNum As Integer = wList.Length \ 2
        If wPairNum > 0 Then
            For index = 0 To wPairNum - 1
                If wList(index * 2).ToLower = targetKey.ToLower Then
                    wstr = wList(index * 2 + 1)
                    Exit For
                End If
            Next
        End If

        Return wstr
    End Function

    ''' <summary>
    ''' Returns the element at targetIndex after splitting, so index 1 of "2|3" is "3". An index
    ''' past the end, or any exception such as a negative index, gives an empty string. The
    ''' DeleteEndCol options are read through this overload.
    ''' </summary>
    Private Function GetTargetSplitData(targetIndex As Integer, srcString As String, Optional delimiter As String = "|") As String
        Dim wstr As String = ""
        Try
            Dim wList As String() = srcString.Split(delimiter)
            Dim wPairNum As Integer = wList.Length
            If targetIndex < wPairNum Then
                wstr = wList(targetIndex)
            End If
        Catch ex As Exception
        End Try

        Return wstr

    End Function

End Class
