' Fills an Excel label template with one device's fields and prints it through late-bound COM
' automation, which is why Option Strict is off. Excel_LabelPrint loads the label layout rows from
' the config array into the class-level parallel arrays. It then opens the template hidden and
' writes each enabled field into sheet 2, looking up each value with LabelPrint_Meisai. Finally it
' previews or prints, and releases every COM reference in its Finally block. The result is "OK" or
' "NG".
Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Partial Public Class ClassExcel
    ''' <summary>
    ''' COM references are held at class level as Object so the Finally block can close and release
    ''' whichever of them was actually created.
    ''' </summary>
    Dim objExcel As Object
    Dim objWorkBooks As Object
    Dim objWorkBook As Object
    Dim objIconSheet As Object
    Dim objDrawSheet As Object
    Dim objSheet As Object
    Dim objRange As Object
    Dim objShape As Object
    Dim objShapes As Object
    Dim objRows As Object

    Dim objFile As String = ""
    Dim DspFile As String = ""
    Dim Printer As String = ""
    Dim 頁行 As Integer = 36
    Dim Stline As Integer = 0
    Dim cnt As Integer = 0
    Dim Page As Integer = 0

    Const 下移動 = -4121
    ''' <summary>
    ''' Parallel arrays filled from the DevArrangeLabelPrint config rows; the print loop reads
    ''' Row_Num, Col_Pos, Row_Pos and Row_Use at the same index, so they must line up row for row.
    ''' </summary>
    Private Row_Num() As Integer
    Private Col_Pos() As Integer
    Private Row_Pos() As Integer
    Private Row_Use() As Integer
    Private Row_Val() As String
    Private Icon1_Col() As String
    Private Icon2_Col() As String
    Private Icon3_Col() As String
    Private Icon4_Col() As String
    Private Icon5_Col() As String
    Private Col_Cnt As Integer

    Private wDeviceIcon() As ClassConfig.TYPE_Config
    Private wDeviceIcon_Cnt As Short
    Private wDeviceIcon2() As ClassConfig.TYPE_Config
    Private wDeviceIcon2_Cnt As Short
    Private wDeviceInf As ClassConfig.TYPE_Config
    Private wUsageGuidePrint() As ClassConfig.TYPE_Config
    Private wUsageGuidePrint_Cnt As Short
    ''' <summary>
    ''' 端末ラべル印刷
    ''' </summary>
    Public Function Excel_LabelPrint([Printer] As String, _
                              ByVal wDevArrange As ClassDevArrange.Type_DevArrange, _
                              ByVal wDevArrangeLabelPrint_Cnt As Short, _
                              ByVal wDevArrangeLabelPrint() As ClassConfig.TYPE_Config, _
                                Optional Form As Object = Nothing) As String


        Dim Ret As String = "NG"
        Dim wClassConfig As New ClassConfig

        ' Each call gathers one named column of the config rows into its array.
        wClassConfig.Row_ConfigInt("DevArrangeLabelPrint", wDevArrangeLabelPrint_Cnt, wDevArrangeLabelPrint, _
                                    "No", Row_Num, 0)
        wClassConfig.Row_ConfigInt("DevArrangeLabelPrint", wDevArrangeLabelPrint_Cnt, wDevArrangeLabelPrint, _
                                    "Col", Col_Pos, 0)
        wClassConfig.Row_ConfigInt("DevArrangeLabelPrint", wDevArrangeLabelPrint_Cnt, wDevArrangeLabelPrint, _
                                    "Wd", Row_Pos, 0)
        wClassConfig.Row_ConfigInt("DevArrangeLabelPrint", wDevArrangeLabelPrint_Cnt, wDevArrangeLabelPrint, _
                                   "使用", Row_Use, 0)
        wClassConfig.Row_ConfigStr("DevArrangeLabelPrint", wDevArrangeLabelPrint_Cnt, wDevArrangeLabelPrint, _
                                   "値", Row_Val, 0)

        Dim ClsComn As New ClassCommon
        Dim ProcStat As String = "OK"
        ' The template path is the concatenation of two default settings, and the template must
        ' already exist there.
        Dim ReportPath As String = ClsComn.Get_Defalut("資料先Path") & ClsComn.Get_Defalut("XslPath")
        Dim PrintSheet As String = ""
        Dim ReportFileName As String = "端末ラベル" & ".xlsx"
        Dim Rerportfi As System.IO.FileInfo = New System.IO.FileInfo(String.Concat(ReportPath, "\", ReportFileName))
        Dim Reportfipath As String = System.IO.Path.Combine(Rerportfi.DirectoryName, Rerportfi.Name)

        ' A missing template returns "NG" before Excel is started, so there is nothing to release.
        If Rerportfi.Exists = False Then
            MsgBox("【" & ReportFileName & "】がありません。" & vbCrLf & "処理を中止します。", MsgBoxStyle.OkOnly, "処理結果")
            ClsComn = Nothing
            Return "NG"
        End If

        Cursor.Current = Cursors.WaitCursor

        Try
            objExcel = CreateObject("Excel.Application")
            PrintSheet = System.IO.Path.GetFullPath(Reportfipath)

            ' Alerts are suppressed so Excel shows no dialog, for example when the workbook is
            ' closed without saving.
            objExcel.Visible = False                        '******** 目視されない ********************
            objExcel.DisplayAlerts = False
            objWorkBooks = objExcel.Workbooks
            objWorkBook = objWorkBooks.Open(PrintSheet)
            ' Excel sheet indexes start at 1, so this is the second sheet of the template.
            objSheet = objWorkBook.Sheets(2)

            '表示する項目を設定する
            For i As Integer = 1 To wDevArrangeLabelPrint_Cnt + 1
                ' Only rows whose use setting is 1 are written. Excel's Cells takes (row, column),
                ' so the "Col" setting picks the row and "Wd" the column. For example, Col=3,
                ' Wd=5, No=7 writes the trimmed device code into cell E3. The loop runs to Cnt+1,
                ' so each array needs an element at that index.
                If Row_Use(i) = 1 Then      '印刷にOKは数値を入れる
                    objSheet.Cells(Col_Pos(i), Row_Pos(i)).Value = LabelPrint_Meisai(Row_Num(i), wDevArrange)
                End If
            Next i

            '印刷
            Select Case Printer
                ' An empty printer value shows Excel and opens a preview; the calling form is
                ' hidden while it is open and shown again afterwards.
                Case ""
                    objExcel.Visible = True
                    If Not IsNothing(Form) Then
                        Form.Hide()
                    End If
                    objSheet.PrintPreview()
                    If Not IsNothing(Form) Then
                        Form.Show()
                    End If
                ' Any printer value other than "" or "1" prints nothing but still returns "OK".
                Case "1"    '1はプレビュー無しで即時印刷
                    objSheet.PrintOut()
            End Select

        Catch ex As Exception
            ' An error is shown to the user and turns the result into "NG".
            MsgBox(ex.Message)
            ProcStat = "ERR"
        Finally

            If Not IsNothing(objWorkBook) Then
                ' Closing with False discards the cell writes, so the template file on disk stays
                ' unchanged for the next print.
                objWorkBook.Close(False)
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
            If Not IsNothing(objShape) Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objShape)
                objShape = Nothing
            End If
            If Not IsNothing(objShapes) Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objShapes)
                objShapes = Nothing
            End If
            If Not IsNothing(objRange) Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objRange)
                objRange = Nothing
            End If
            If Not IsNothing(objExcel) Then
                ' Quit runs before the last reference is released; GC.Collect then lets the
                ' runtime finalize leftover COM wrappers so the Excel process can exit.
                objExcel.Quit()

                System.Runtime.InteropServices.Marshal.ReleaseComObject(objExcel)
                objExcel = Nothing
            End If
            GC.Collect()
        End Try

        Cursor.Current = Cursors.Default

        ' Ret starts as "NG" and becomes "OK" only if no exception was caught.
        If ProcStat = "OK" Then
            Ret = "OK"
        End If

        ClsComn = Nothing

        Return Ret

    End Function

    ''' <summary>
    ''' Maps a field number from the layout config to one member of the device record, trimmed.
    ''' Numbers with no field, and any number outside 1 to 126, give an empty string.
    ''' </summary>
    Private Function LabelPrint_Meisai(iNum As Integer, ByVal wDevice As ClassDevArrange.Type_DevArrange) As String

        LabelPrint_Meisai = ""

        '明細
        With wDevice
            Select Case iNum
                Case 1 : LabelPrint_Meisai = ""
                Case 2 : LabelPrint_Meisai = .M01_ArrangeCode.Trim
                Case 3 : LabelPrint_Meisai = .M01_DepartCode.Trim
                Case 4 : LabelPrint_Meisai = ""
                Case 5 : LabelPrint_Meisai = .M01_RoomCode.Trim
                Case 6 : LabelPrint_Meisai = ""
                Case 7 : LabelPrint_Meisai = .M01_DeviceCode.Trim
                Case 8 : LabelPrint_Meisai = .M01_DeviceName.Trim
                Case 9
                    LabelPrint_Meisai = ""
                Case 10 : LabelPrint_Meisai = .M01_DeviceType.Trim
                Case 11 : LabelPrint_Meisai = .M01_DeviceSubtype.Trim
                ' The icon position fields are returned without Trim and converted to String
                ' implicitly.
                Case 12 : LabelPrint_Meisai = .M01_IconTop
                Case 13 : LabelPrint_Meisai = .M01_IconLeft
                Case 14 : LabelPrint_Meisai = .M01_Assetno.Trim
                Case 15 : LabelPrint_Meisai = .M01_MacAddress.Trim
                Case 16 : LabelPrint_Meisai = .M01_mountingdate.Trim
                Case 17 : LabelPrint_Meisai = .M01_remarks.Trim
                Case 18 : LabelPrint_Meisai = ""
                Case 19 : LabelPrint_Meisai = .M01_other.Trim
                ' Numbers 20 to 119 select the spare fields 0 to 99; for example, 25 returns
                ' M01_yobi(5).
                Case 20 To 119 : LabelPrint_Meisai = .M01_yobi(iNum - 20).Trim
                Case 120 : LabelPrint_Meisai = ""
                Case 121 : LabelPrint_Meisai = .M01_adddate.Trim
                Case 122 : LabelPrint_Meisai = .M01_addid.Trim
                Case 123 : LabelPrint_Meisai = .M01_addterminal.Trim
                Case 124 : LabelPrint_Meisai = .M01_updatedate.Trim
                Case 125 : LabelPrint_Meisai = .M01_updateid.Trim
                Case 126 : LabelPrint_Meisai = .M01_updateterminal.Trim
                Case Else : LabelPrint_Meisai = ""
            End Select

        End With

    End Function

End Class
