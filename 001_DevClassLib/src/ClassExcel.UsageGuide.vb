' Builds an icon legend sheet in Excel from two configuration sets: DevIcon records supply the
' icons, and UsageGuidePrint record 0 supplies row height, font, pipe-separated column lists and
' the number of icons per row (Col_Cnt). Excel_UsageGuidePrint opens the template workbook hidden
' and places icons for each selected device group through Pf_Icon_InfSet and Pf_Icon_Set. It
' starts pages with UsageGuidePrint_NewPage, which must first be called with Page 0 so that a
' template copy exists as sheet 2. Placement state lives in class fields (Stline, Page, cnt and
' the COM objects), so the methods rely on being called one at a time. ConToLet turns a column
' number into letters, and Icon_Add lays out a given icon list from a starting row.
Imports System.Windows.Forms
Imports System.Runtime.InteropServices        'COMオブジェクトの開放で必要
Partial Public Class ClassExcel
    '改頁
    Const 垂直改頁 As Integer = -4135
    ''' <summary>
    ''' Returns the letters of the column one to the left of ColNo and gives at most two letters:
    ''' ColNo 2 becomes 1, giving high part 0 and low part 1, so "A"; ColNo 28 becomes 27, giving
    ''' high Int(26/26)=1 and low 27-26=1, so "AA".
    ''' </summary>
    Public Function ConToLet(ColNo As Integer) As String
        Dim 戻り値 As String = ""
        Dim Col_A, Col_B As Integer
        ColNo = ColNo - 1
        ' Int floors the quotient, so subtracting one before dividing keeps a value of 26 in the
        ' one-letter range: Int(25/26)=0 leaves Col_B 26, which is "Z".
        Col_A = Int((ColNo - 1) / 26)
        Col_B = ColNo - (Col_A * 26)
        ' A zero part is skipped, so one-letter results get no leading character; Chr(n+64) maps 1
        ' to 26 onto A to Z.
        If Col_A > 0 Then 戻り値 = Chr(Col_A + 64)
        If Col_B > 0 Then 戻り値 = 戻り値 & Chr(Col_B + 64)
        Return 戻り値
    End Function

    ''' <summary>
    ''' Lays out TargetIcon entries 0 through TargetIcon_cnt, where TargetIcon_cnt is the last index
    ''' rather than a count, left to right with Col_Cnt per row from row PrintPos. It reloads the
    ''' layout settings itself but opens no workbook.
    ''' </summary>
    Private Sub Icon_Add(TargetIcon() As ClassConfig.TYPE_Config, TargetIcon_cnt As Integer, PrintPos As Integer)
        Dim objCon As New ClassConfig
        'アイコン表示選択データ取得
        Dim colwidth, F_Size, 新頁行 As Integer
        Dim RowHeight As Integer
        Dim F_Name, C_Name, COL7, Col8, Col9, Col10Rec, Col11, WK As String
        Dim C_Size As Decimal
        Dim WK2() As String = Nothing

        ' Cleared before the settings read, so an early return leaves these lists as Nothing.
        Icon1_Col = Nothing
        Icon2_Col = Nothing
        Icon3_Col = Nothing
        Icon4_Col = Nothing
        Icon5_Col = Nothing
        wUsageGuidePrint_Cnt = -1
        objCon.KeyD_Config.M90_configname = "UsageGuidePrint"
        If objCon.ConfigSelect(14, objCon.KeyD_Config, "") = "NG" Then
            MsgBox("設定データ(UsageGuidePrint)がありません。処理を終了します。", MsgBoxStyle.OkOnly, "設定データエラー")
            objCon = Nothing
            Return
        Else
            ' GetConfig_Cnt is used as the last index, so the buffer holds GetConfig_Cnt+1
            ' records.
            wUsageGuidePrint_Cnt = objCon.GetConfig_Cnt()
            ReDim wUsageGuidePrint(wUsageGuidePrint_Cnt)
            For intI As Integer = 0 To wUsageGuidePrint_Cnt
                wUsageGuidePrint(intI) = objCon.Get_Back_Config(intI)
            Next intI
        End If
        If wUsageGuidePrint_Cnt >= 0 Then
            ' Only record 0 is read. Val yields 0 for empty or non-numeric text; yobi5 to yobi9
            ' and yobi12 are split on |, yobi10 and yobi11 go to Pf_Icon_Set, and yobi13 sets
            ' Col_Cnt.
            F_Size = Val(wUsageGuidePrint(0).M90_yobi1)
            RowHeight = Val(wUsageGuidePrint(0).M90_yobi2)
            C_Name = Trim(wUsageGuidePrint(0).M90_yobi3)
            C_Size = Val(wUsageGuidePrint(0).M90_yobi4)

            COL7 = wUsageGuidePrint(0).M90_yobi5
            Col8 = wUsageGuidePrint(0).M90_yobi6
            Col9 = wUsageGuidePrint(0).M90_yobi7
            Col10Rec = wUsageGuidePrint(0).M90_yobi8
            Col11 = wUsageGuidePrint(0).M90_yobi9
            colwidth = Val(wUsageGuidePrint(0).M90_yobi10)
            新頁行 = Val(wUsageGuidePrint(0).M90_yobi11)
            WK = wUsageGuidePrint(0).M90_yobi12
            Col_Cnt = Val(wUsageGuidePrint(0).M90_yobi13)
            ' An empty setting still splits into a one-element array holding "".
            Icon1_Col = COL7.Split("|")
            Icon2_Col = Col8.Split("|")
            Icon3_Col = Col9.Split("|")
            Icon4_Col = Col10Rec.Split("|")
            Icon5_Col = Col11.Split("|")
            WK2 = WK.Split("|")
        Else
            MsgBox("設定データ(UsageGuidePrint)がありません。処理を終了します。", MsgBoxStyle.OkOnly, "設定データエラー")
            objCon = Nothing
            Return
        End If
        objCon = Nothing
        Dim Mono_Buff(UBound(Icon1_Col)) As String
        Dim ColCnt, 印刷位置, WKCNT As Integer
        'ヘッダの場所を判定、未設定なしの実機のデータを取得する
        ColCnt = 1
        印刷位置 = PrintPos
        ' ColCnt is the column slot 1..Col_Cnt and returns to 1 after the last slot while the row
        ' advances. With Col_Cnt 3 the fifth icon lands in slot 2 of row PrintPos+1; with Col_Cnt
        ' 0 every icon gets its own row.
        For I As Integer = 0 To TargetIcon_cnt
            wDeviceInf = TargetIcon(I)
            Pf_Icon_InfSet(印刷位置, ColCnt, wDeviceInf)
            Pf_Icon_Set(印刷位置, WK2, colwidth, 新頁行)

            ColCnt = ColCnt + 1
            If ColCnt > Col_Cnt Then
                ColCnt = 1
                印刷位置 = 印刷位置 + 1
            End If
        Next
    End Sub


    ''' <summary>
    ''' Returns "OK" only when rc1 ends as "OK"; the early exits (missing settings, a cancelled
    ''' confirmation, a missing template) return "NG", and an exception sets rc1 to "ERR". Printer
    ''' "" previews and "1" prints. DeviceChange "0" selects every group, otherwise only the group
    ''' equal to Val(DeviceChange).
    ''' </summary>
    Public Function Excel_UsageGuidePrint(Printer As String, DeviceChange As String) As String
        Dim rc As String = "NG"
        Dim objCon As New ClassConfig
        Dim ii As Integer
        Dim F_Name As String = ""
        Dim colwidth As Integer

        Icon1_Col = Nothing
        Icon2_Col = Nothing
        Icon3_Col = Nothing
        Icon4_Col = Nothing
        Icon5_Col = Nothing
        Dim F_Size As Integer
        Dim RowHeight, 新頁行 As Integer
        Dim C_Name, COL7, Col8, Col9, Col10Rec, Col11 As String
        Dim C_Size As Decimal
        Dim IconGroup() As String = Nothing
        Dim WK2() As String = Nothing
        Dim WK As String
        Dim cnt1 As Int16
        Dim IconCnt, IconCnt2, Icon3Cnt As Integer '201811

        IconCnt = 0 '201811
        IconCnt2 = 0 '201811
        Icon3Cnt = 0
        wDeviceIcon_Cnt = -1
        wDeviceIcon2_Cnt = -1
        objCon.KeyD_Config.M90_configname = "DevIcon"
        ' Query 16 loads the DevIcon rows, which are then sorted by yobi1 into two buffers. Each
        ' buffer is sized for all rows but filled from index 0, so it ends up compacted; rows with
        ' any other yobi1 value are dropped.
        If objCon.ConfigSelect(16, objCon.KeyD_Config, "") = "NG" Then
            MsgBox("設定データ(DevIcon)がありません。処理を終了します。", MsgBoxStyle.OkOnly, "設定データエラー")
            objCon = Nothing
            Return rc
        Else
            wDeviceIcon_Cnt = objCon.GetConfig_Cnt
            wDeviceIcon2_Cnt = objCon.GetConfig_Cnt
            ReDim wDeviceIcon(wDeviceIcon_Cnt)
            ReDim wDeviceIcon2(wDeviceIcon2_Cnt)
            ReDim IconGroup(wDeviceIcon_Cnt)
            For I As Integer = 0 To wDeviceIcon_Cnt
                '201811
                Select Case objCon.Get_Back_Config(I).M90_yobi1

                    Case "1" 'アイコン内容
                        wDeviceIcon(IconCnt) = objCon.Get_Back_Config(I)
                        IconCnt = IconCnt + 1

                    ' Type 2 rows are placed like type 1 rows, and their yobi3 also becomes a
                    ' group key that later collects the type 3 rows whose M90_value matches after
                    ' RTrim.
                    Case "2" '内容以外
                        wDeviceIcon(IconCnt) = objCon.Get_Back_Config(I)
                        IconGroup(Icon3Cnt) = wDeviceIcon(IconCnt).M90_yobi3
                        IconCnt = IconCnt + 1
                        Icon3Cnt = Icon3Cnt + 1

                    Case "3"
                        wDeviceIcon2(IconCnt2) = objCon.Get_Back_Config(I)
                        IconCnt2 = IconCnt2 + 1
                End Select

            Next
            ' The counters become last indexes, -1 when no row of that kind exists, so the later
            ' For loops then run zero times.
            wDeviceIcon_Cnt = IconCnt - 1
            wDeviceIcon2_Cnt = IconCnt2 - 1
            cnt1 = Icon3Cnt - 1
        End If

        wUsageGuidePrint_Cnt = -1
        objCon.KeyD_Config.M90_configname = "UsageGuidePrint"
        If objCon.ConfigSelect(14, objCon.KeyD_Config, "") = "NG" Then
            MsgBox("設定データ(UsageGuidePrint)がありません。処理を終了します。", MsgBoxStyle.OkOnly, "設定データエラー")
            objCon = Nothing
            Return rc
        Else
            wUsageGuidePrint_Cnt = objCon.GetConfig_Cnt()
            ReDim wUsageGuidePrint(wUsageGuidePrint_Cnt)
            For intI As Integer = 0 To wUsageGuidePrint_Cnt
                wUsageGuidePrint(intI) = objCon.Get_Back_Config(intI)
            Next intI
        End If
        ' Same decoding of record 0 as in Icon_Add; here yobi2 to yobi4 also format the whole
        ' sheet.
        If wUsageGuidePrint_Cnt >= 0 Then
            F_Size = Val(wUsageGuidePrint(0).M90_yobi1)
            RowHeight = Val(wUsageGuidePrint(0).M90_yobi2)
            C_Name = Trim(wUsageGuidePrint(0).M90_yobi3)
            C_Size = Val(wUsageGuidePrint(0).M90_yobi4)

            COL7 = wUsageGuidePrint(0).M90_yobi5
            Col8 = wUsageGuidePrint(0).M90_yobi6
            Col9 = wUsageGuidePrint(0).M90_yobi7
            Col10Rec = wUsageGuidePrint(0).M90_yobi8
            Col11 = wUsageGuidePrint(0).M90_yobi9
            colwidth = Val(wUsageGuidePrint(0).M90_yobi10)
            新頁行 = Val(wUsageGuidePrint(0).M90_yobi11)
            WK = wUsageGuidePrint(0).M90_yobi12
            Col_Cnt = Val(wUsageGuidePrint(0).M90_yobi13)
            Icon1_Col = COL7.Split("|")
            Icon2_Col = Col8.Split("|")
            Icon3_Col = Col9.Split("|")
            Icon4_Col = Col10Rec.Split("|")
            Icon5_Col = Col11.Split("|")
            WK2 = WK.Split("|")
        Else
            MsgBox("設定データ(UsageGuidePrint)がありません。処理を終了します。", MsgBoxStyle.OkOnly, "設定データエラー")
            objCon = Nothing
            Return rc
        End If

        objCon = Nothing

        Dim common As New ClassCommon
        Dim 書式ファイル As String = "アイコン凡例.xlsx"
        ' Any answer but OK returns before Excel is started.
        If MessageBox.Show("この処理「凡例Output」を行うと、" & vbCrLf &
            "Excelを起動して【" & 書式ファイル & "】にデータを出力します。" & vbCrLf & vbCrLf & "" _
            , "処理確認", MessageBoxButtons.OKCancel _
            , MessageBoxIcon.Exclamation) <> System.Windows.Forms.DialogResult.OK Then
            common = Nothing
            Return rc
        End If
        Dim rc1 As String = "OK"
        Dim retValue As String = ""
        ' The template path is the two defaults joined directly, then a backslash and the file
        ' name.
        Dim srcFilePath As String = common.Get_Defalut("資料先Path") _
            & common.Get_Defalut("XslPath")
        Dim objFile As New IO.FileInfo(srcFilePath & "\" & 書式ファイル)
        Dim fname As String = System.IO.Path.Combine(objFile.DirectoryName, objFile.Name)
        If objFile.Exists = False Then
            MsgBox("【" & 書式ファイル & "】がありません。" & vbCrLf & "処理を中止します。", , "処理結果")
            common = Nothing
            Return rc
        End If
        Cursor.Current = Cursors.WaitCursor
        Dim Mono_Buff(UBound(Icon1_Col)) As String
        Dim sho As Integer
        Try
            ' Excel runs hidden with alerts off. The first sheet is cleared of values but keeps
            ' its formatting, and the row height and font set below become part of the template
            ' copy made by the first UsageGuidePrint_NewPage call.
            objExcel = CreateObject("Excel.Application")
            retValue = System.IO.Path.GetFullPath(fname)
            objExcel.Visible = False
            objExcel.DisplayAlerts = False
            objWorkBooks = objExcel.Workbooks
            objWorkBook = objWorkBooks.Open(retValue)
            objSheet = objWorkBook.Sheets(1)
            objSheet.activate()
            objWorkBook.Sheets(1).cells.ClearContents()
            objSheet.Rows.RowHeight = RowHeight
            objSheet.Cells.Font.Name = C_Name
            objSheet.Cells.Font.Size = C_Size
            Dim ColCnt, 印刷位置, WKCNT As Integer
            Dim a, B As Integer

            ' cnt is the row offset inside the current band, Stline is the first row of the
            ' current page, and Page is the page count; Page 0 tells UsageGuidePrint_NewPage that
            ' no template copy exists yet.
            cnt = 0
            Stline = 1
            Page = 0
            For ii = 1 To 5
                'A4出力 

                If Trim(DeviceChange) = "0" Then
                    rc1 = "OK"
                ElseIf Val(DeviceChange) = ii Then
                    rc1 = "OK"
                Else
                    rc1 = "NG"
                End If
                If rc1 = "OK" Then
                    sho = 0
                    Select Case ii

                        Case 1, 2, 3, 4
                            ' First pass: the type 1 and 2 icons of this group fill rows left to
                            ' right, Col_Cnt per row. The first match starts a fresh page, so each
                            ' group that has such icons begins on its own page.
                            For I As Integer = 0 To wDeviceIcon_Cnt
                                If Val(wDeviceIcon(I).M90_devicechange) = ii Then
                                    If sho = 0 Then
                                        Call UsageGuidePrint_NewPage(Page)
                                        cnt = 0
                                        a = Stline
                                        B = 1
                                        sho = 1
                                    End If
                                    wDeviceInf = wDeviceIcon(I)
                                    Pf_Icon_InfSet(a + cnt, B, wDeviceInf)
                                    Pf_Icon_Set(a + cnt, WK2, colwidth, 新頁行)

                                    B = B + 1
                                    If B > Col_Cnt Then
                                        B = 1
                                        cnt = cnt + 1
                                        ' Because Stline is 1+(Page-1)*頁行, the current page ends
                                        ' at row Page*頁行. For example, with 頁行 50, page 2 spans
                                        ' rows 51 to 100, so row 101 forces another page.
                                        If a + cnt > (Page * 頁行) Then
                                            Call UsageGuidePrint_NewPage(Page)
                                            cnt = 0
                                            a = Stline
                                        End If
                                    End If

                                End If
                            Next

                            ' B = 1 means the last row was full and cnt already moved past it, so
                            ' one more row leaves a single blank line. Otherwise two rows step
                            ' over the partial row and then one blank line.
                            If B = 1 Then
                                cnt = cnt + 1
                            Else
                                cnt = cnt + 2
                            End If
                            If a + cnt > (Page * 頁行) Then
                                Call UsageGuidePrint_NewPage(Page)
                                cnt = 0
                                a = Stline
                            End If
                            B = 1
                            Dim MaxSet As Integer = 0
                            ' Second pass: each group key collected from type 2 rows takes one
                            ' column slot and lists its matching type 3 entries downward from row
                            ' a+cnt. Here ColCnt holds a row number, not a column.
                            For I As Integer = 0 To cnt1
                                ColCnt = a + cnt
                                For II2 As Integer = 0 To wDeviceIcon2_Cnt
                                    If Val(wDeviceIcon2(II2).M90_devicechange) = ii AndAlso
                                       RTrim(IconGroup(I)) = RTrim(wDeviceIcon2(II2).M90_value) Then
                                        wDeviceInf = wDeviceIcon2(II2)
                                        Pf_Icon_InfSet(ColCnt, B, wDeviceInf)
                                        Pf_Icon_Set(ColCnt, WK2, colwidth, 新頁行)

                                        ColCnt = ColCnt + 1
                                        ' On a page overflow the current slot restarts at the top
                                        ' of the new page, and the band depth collected so far is
                                        ' dropped.
                                        If ColCnt > (Page * 頁行) Then
                                            Call UsageGuidePrint_NewPage(Page)
                                            ColCnt = Stline
                                            a = Stline
                                            cnt = 0
                                            B = 1
                                            MaxSet = 0
                                        End If
                                    End If
                                Next
                                ' Only keys that wrote at least one entry consume a slot, so empty
                                ' groups leave no gap.
                                If ColCnt > (a + cnt) Then

                                    ' MaxSet keeps the deepest next-free row in the band. For
                                    ' example, with a 1, cnt 0 and two slots ending at rows 5 and
                                    ' 8, MaxSet is 9 and the next band starts at row 10.
                                    If MaxSet < ColCnt Then
                                        MaxSet = ColCnt
                                    End If

                                    B = B + 1
                                    If B > Col_Cnt Then
                                        B = 1
                                        ' The next band starts one blank row below the lowest row written.
                                        cnt = MaxSet + 1 - a
                                        MaxSet = 0
                                        If a + cnt > (Page * 頁行) Then
                                            Call UsageGuidePrint_NewPage(Page)
                                            cnt = 0
                                            a = Stline
                                        End If
                                    End If
                                End If
                            Next

                    End Select
                End If
            Next

            ' Page stays 0 only when no icon was placed in any selected group.
            If Page > 0 Then
                With objSheet
                    Select Case Printer
                        ' Preview makes Excel visible; any other Printer value except "1" leaves
                        ' the sheet unprinted before the cleanup below.
                        Case ""   '印刷プレビュー 
                            objExcel.Visible = True
                            .PrintPreview()
                        Case "1"   '印刷 
                            .PrintOut()
                    End Select
                End With
            Else
                MsgBox("印刷するデータがありません。", , "凡例Output")
            End If

        Catch ex As Exception
            ' The message is shown and the result becomes "ERR"; the Finally block still runs.
            MsgBox(ex.Message)
            rc1 = "ERR"
        Finally
            If (IsNothing(objWorkBook) = False) Then
                ' The workbook is closed without saving, so the template on disk keeps its
                ' contents. Each COM reference is then released and set to Nothing, and Excel is
                ' released last, after Quit.
                objWorkBook.Close(False)                     ' ブックを閉じる
                Marshal.ReleaseComObject(objWorkBook)           '各COMオブジェクトを開放し
                objWorkBook = Nothing
                '  書くCOMオブジェクトにNothingを入れる 
            End If
            If (IsNothing(objWorkBooks) = False) Then
                Marshal.ReleaseComObject(objWorkBooks)
                objWorkBooks = Nothing
            End If
            If (IsNothing(objSheet) = False) Then
                Marshal.ReleaseComObject(objSheet)
                objSheet = Nothing
            End If
            If (IsNothing(objShape) = False) Then
                Marshal.ReleaseComObject(objShape)
                objShape = Nothing
            End If
            If (IsNothing(objShapes) = False) Then
                Marshal.ReleaseComObject(objShapes)
                objShapes = Nothing
            End If
            If (IsNothing(objRange) = False) Then
                Marshal.ReleaseComObject(objRange)
                objRange = Nothing
            End If
            If (IsNothing(objRows) = False) Then
                Marshal.ReleaseComObject(objRows)
                objRows = Nothing
            End If
            If (IsNothing(objExcel) = False) Then
                objExcel.Quit()
                Marshal.ReleaseComObject(objExcel)
                objExcel = Nothing
            End If
            ' Forces a collection now so released wrappers are finalised immediately rather than
            ' at some later collection.
            GC.Collect()
        End Try
        Cursor.Current = Cursors.Default
        If rc1 = "OK" Then
            rc = "OK"
        End If
        common = Nothing
        Return rc
    End Function
    ''' <summary>
    ''' With ParaIdx 0 it copies sheet 1 in front of itself, so the copy becomes the output sheet
    ''' and the formatted original becomes sheet 2, and Stline stays 1. Otherwise it moves Stline
    ''' down one page, sets a break there and pastes rows 1 to 頁行 of sheet 2 at Stline so the new
    ''' page gets the template layout. Page becomes 1 on the first call and grows by one after that.
    ''' </summary>
    Public Sub UsageGuidePrint_NewPage(ParaIdx As Integer)
        If ParaIdx = 0 Then
            objSheet = objWorkBook.Sheets(1)
            ' Copy with before inserts the new sheet at position 1, so Sheets(1) is read again to
            ' point at the copy.
            objSheet.copy(before:=objSheet)
            objSheet = objWorkBook.Sheets(1)
            Page = 1
            Return
        End If
        ' With 頁行 50, the second page moves Stline from 1 to 51.
        Stline = Stline + 頁行
        objRange = objSheet.Range("A" & Stline)
        objRange.PageBreak = 垂直改頁
        objSheet = objWorkBook.Sheets(2)
        objRows = objSheet.Rows("1" & ":" & 頁行)
        objRows.Copy()
        objSheet = objWorkBook.Sheets(1)
        objRange = objSheet.Range("A" & Stline)
        objSheet.Paste(objRange)
        ' Clearing PrintArea lets the printed range follow every pasted page.
        objSheet.PageSetup.PrintArea = ""
        Page = Page + 1
    End Sub

End Class
