' Moves data between Excel workbooks and the program through the class-level fields objExcel,
' objWorkBooks, objWorkBook and objSheet. Get_SheetName and excelToDt2 start a hidden Excel
' instance, fill those fields, read from the workbook, then release the fields and set them to
' Nothing in Finally. excelToDt reads a sheet through the ACE OLE DB provider instead, using the
' connection string from Pf_ExcelConnStr. Pf_Icon_InfSet and Pf_Icon_Set write into whatever sheet
' objSheet already holds, so the caller must set objSheet before calling them.
Option Explicit On
Imports System.Data.OleDb
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.IO
Imports System.Data.common
Imports System.Runtime.InteropServices

Partial Public Class ClassExcel

    '=== CLASS ========================================
    'Object宣言

    Private Sub Pf_Icon_InfSet(Icon_Row As Integer, Item_Cnt As Integer, wDeviceInf As ClassConfig.TYPE_Config)
        ' Writes five fields of wDeviceInf into row Icon_Row, at the column letters in Icon1_Col
        ' to Icon5_Col chosen by Item_Cnt. Entry 0 gets M90_yobi20, entry 1 gets M90_remarks, and
        ' entries 2 to 4 get M90_yobi3 to M90_yobi5, so the chosen array needs at least five
        ' entries.
        Dim Icon_Col() As String
        Select Case Item_Cnt
            Case 1
                Icon_Col = Icon1_Col

            Case 2
                Icon_Col = Icon2_Col

            Case 3
                Icon_Col = Icon3_Col

            Case 4
                Icon_Col = Icon4_Col

            Case 5
                Icon_Col = Icon5_Col
            ' For any other Item_Cnt the array holds unset strings; Trim turns each of them into
            ' "", so nothing is written.
            Case Else
                ReDim Icon_Col(UBound(Icon1_Col))
        End Select
        For i As Integer = 0 To UBound(Icon_Col)
            If Trim(Icon_Col(i)) <> "" Then
                objSheet.Range(Icon_Col(0) & Icon_Row).Value = RTrim(wDeviceInf.M90_yobi20)
                objSheet.Range(Icon_Col(1) & Icon_Row).Value = RTrim(wDeviceInf.M90_remarks)
                objSheet.Range(Icon_Col(2) & Icon_Row).Value = RTrim(wDeviceInf.M90_yobi3)
                objSheet.Range(Icon_Col(3) & Icon_Row).Value = RTrim(wDeviceInf.M90_yobi4)
                objSheet.Range(Icon_Col(4) & Icon_Row).Value = RTrim(wDeviceInf.M90_yobi5)

            End If
        Next
    End Sub

    ''' <summary>
    ''' Treats each non-empty cell at Icon_Row in the listed columns as a file path resolved by
    ''' Path.GetFullPath. An existing file is inserted as a picture and the path text is cleared;
    ''' for a missing file only the text is cleared.
    ''' </summary>
    Private Sub Pf_Icon_Set(Icon_Row As Integer, Icon() As String, Icon_Heigh As Short, Icon_Width As Short)
        Dim w_IconCol As String = ""
        Dim myPicture As Object
        For i As Integer = 0 To UBound(Icon)
            If Trim(Icon(i)) <> "" Then
                w_IconCol = Icon(i)
                If Trim(objSheet.Range(w_IconCol & Icon_Row).value) <> "" Then
                    myPicture = Nothing
                    objSheet.Range(w_IconCol & Icon_Row).select

                    If File.Exists(Path.GetFullPath(objSheet.Range(w_IconCol & Icon_Row).value)) Then
                        myPicture = objSheet.Pictures.Insert(Path.GetFullPath(objSheet.Range(w_IconCol & Icon_Row).value))
                        objSheet.Range(w_IconCol & Icon_Row).ClearContents()
                        With myPicture
                            ' With the aspect ratio unlocked, height and width are both set
                            ' exactly, and the picture is centred in its cell: a cell with top 100
                            ' and height 30 and an Icon_Heigh of 20 gives top 100 + (30 - 20) / 2
                            ' = 105.
                            .ShapeRange.lockaspectratio = False
                            .top = objSheet.Range(w_IconCol & Icon_Row).top + (objSheet.Range(w_IconCol & Icon_Row).height * 1 - Icon_Heigh) / 2
                            .left = objSheet.Range(w_IconCol & Icon_Row).left + (objSheet.Range(w_IconCol & Icon_Row).Width - Icon_Width) / 2
                            .height = Icon_Heigh
                            .width = Icon_Width
                        End With
                    Else
                        objSheet.Range(w_IconCol & Icon_Row).ClearContents()
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns "OK" or "NG" and fills SheetName using Excel's 1-based sheet numbers, so index 0
    ''' stays Nothing: three sheets give an array of length 4 with the names at indexes 1 to 3.
    ''' </summary>
    Public Function Get_SheetName(ExcelFile As String, SheetNo As Integer, ByRef SheetName() As String) As String
        Dim Rtn As String = "OK"

        ' Cleared first, so a failure before the ReDim leaves Nothing rather than an old list.
        SheetName = Nothing

        Try
            objExcel = CreateObject("Excel.Application")
            objExcel.Visible = False
            objWorkBooks = objExcel.Workbooks
            objWorkBook = objWorkBooks.Open(ExcelFile)

            ReDim SheetName(objWorkBook.sheets.count)

            For i = 1 To objWorkBook.sheets.count
                SheetName(i) = objWorkBook.Sheets(i).NAME
            Next

        Catch ex As Exception
            Rtn = "NG"
        Finally
            ' Closes without saving, then releases the COM objects in the reverse of their
            ' creation order before quitting Excel.
            If Not IsNothing(objWorkBook) Then
                objWorkBook.Close(False)
                Marshal.ReleaseComObject(objWorkBook)
                objWorkBook = Nothing
            End If
            If Not IsNothing(objWorkBooks) Then
                Marshal.ReleaseComObject(objWorkBooks)
                objWorkBooks = Nothing
            End If
            If Not IsNothing(objExcel) Then
                objExcel.Quit()
                Marshal.ReleaseComObject(objExcel)
                objExcel = Nothing
            End If
            GC.Collect()
        End Try
        Return Rtn
    End Function


    ''' <summary>
    ''' Titol chooses whether the first row gives the column names (HDR=YES) or is data (HDR=NO). An
    ''' empty Proc limits the read to the first Items rows; any other value reads every row. Ret is
    ''' written only on failure, as "ERR", so the caller must preset it.
    ''' </summary>
    Public Function excelToDt(Proc As String,
                              Titol As Boolean,
                              Items As Integer,
                              P_fileNm As String,
                              ByRef Ret As String,
                              Optional P_sheetNm As String = "Sheet1") As DataTable

        Dim conn As New OleDbConnection
        Dim comm As New OleDbCommand

        Dim da As New OleDbDataAdapter
        Dim dt As New DataTable

        Try
            '接続文字列
            If Proc = "" Then
                If Titol = False Then
                    conn.ConnectionString = Pf_ExcelConnStr(P_fileNm, "NO")
                Else
                    conn.ConnectionString = Pf_ExcelConnStr(P_fileNm, "YES")
                End If
                comm.Connection = conn
                ' Any "]" is removed so the name cannot close the brackets early, and "$" marks a
                ' worksheet table: "Data]x" becomes [Datax$].
                comm.CommandText = "SELECT TOP " & Items & " * FROM [" & Replace(P_sheetNm, "]", "") & "$] "
            Else
                If Titol = False Then
                    conn.ConnectionString = Pf_ExcelConnStr(P_fileNm, "NO")
                Else
                    conn.ConnectionString = Pf_ExcelConnStr(P_fileNm, "YES")
                End If
                'コマンド作成
                comm.Connection = conn
                comm.CommandText = "SELECT * FROM [" & Replace(P_sheetNm, "]", "") & "$] "
            End If
            'DataTableへOpen
            da.SelectCommand = comm
            da.Fill(dt)

        Catch ex As Exception
            Ret = "ERR"
        Finally
            'Dispose
            conn.Dispose()
            comm.Dispose()
            da.Dispose()
        End Try
        Return dt

    End Function

    ''' <summary>
    ''' Hdr is inserted verbatim into Extended Properties, so callers pass "YES" or "NO". A file
    ''' name of Nothing becomes "".
    ''' </summary>
    Private Function Pf_ExcelConnStr(P_fileNm As String, Hdr As String) As String
        Dim csb As New OleDbConnectionStringBuilder
        csb.Provider = "Microsoft.ACE.OLEDB.15.0"
        csb.DataSource = If(P_fileNm, "")
        csb("Extended Properties") = "Excel 12.0;HDR=" & Hdr & ";"
        Return csb.ConnectionString
    End Function

    ''' <summary>
    ''' Reads from A1 to the furthest column found in rows 1 to 10 and the furthest row found in
    ''' those columns. Each sheet row becomes one table row of objects, including any header row.
    ''' Ret is "OK", or "ERR" after an error, which is also shown in a message box.
    ''' </summary>
    Public Function excelToDt2(Proc As String,
                              Titol As Boolean,
                              Items As Integer,
                              P_fileNm As String,
                              ByRef Ret As String,
                              Optional P_sheetNm As String = "Sheet1") As DataTable

        Dim maxColumns As Long
        Dim maxRows As Long
        Dim wColumns As Long
        Dim wRows As Long
        Dim startColumn As Long

        Dim firstCol As String
        Dim lastCol As String
        Dim usedRows As Integer

        Dim value As Object(,)
        Dim jarray As Object()()

        Dim dt As New DataTable

        Ret = "OK"

        Try
            objExcel = CreateObject("Excel.Application")
            objExcel.Visible = False
            objExcel.DisplayAlerts = False
            objWorkBooks = objExcel.Workbooks
            objWorkBook = objWorkBooks.Open(P_fileNm)
            objSheet = objWorkBook.Sheets(P_sheetNm)

            '最終列の取得、Count
            maxColumns = 1
            Try
                ' Only rows 1 to 10 are probed, so columns used only below row 10 are missed. An
                ' error keeps the largest column found so far, which is at least 1.
                For i As Integer = 1 To 10
                    With objSheet.cells(i, objSheet.Columns.Count)
                        wColumns = .end(-4159).column
                        If wColumns > maxColumns Then
                            maxColumns = wColumns
                        End If
                    End With

                Next
            Catch ex As Exception

            End Try

            'hidden False
            objSheet.cells.Entirerow.Hidden = False

            ' Rows are unhidden and any filter is cleared before the row search, so every row is
            ' visible to it.
            If objSheet.AutoFilterMode = True Then
                If objSheet.AutoFilter.FilterMode = True Then
                    objSheet.ShowAllData()
                End If
            End If

            '最終行の取得
            wRows = 1
            maxRows = 1

            ' Each column's lowest filled row is found from the sheet bottom, and the largest one
            ' wins: columns ending at rows 12, 40 and 7 give 40.
            For rNum As Long = 1 To maxColumns
                With objSheet.cells(objSheet.rows.count, rNum)
                    wRows = .end(-4162).row
                    If wRows > maxRows Then
                        maxRows = wRows
                    End If
                End With
            Next

            firstCol = ConToLet(startColumn + 1)

            ' ConToLet gets the same maxColumns + 1 argument as the last table column name below,
            ' so the range and the table end at the same label.
            lastCol = ConToLet(maxColumns + 1)
            usedRows = CInt(maxRows)

            '全体の取得
            If "A1" = lastCol & maxRows Then

            Else
                ' When lastCol and maxRows spell "A1", nothing is read and an empty table with no
                ' columns is returned.
                value = objSheet.Range("A1:" & lastCol & maxRows).value
                jarray = ToJaggedArray(value)

                ' There is one name per sheet column, so each row array's length matches the
                ' column count that Rows.Add expects.
                For ii As Integer = 2 To (maxColumns + 1)
                    dt.Columns.Add(ConToLet(ii))
                Next

                For rrNum As Integer = 0 To (maxRows - 1)
                    dt.NewRow()
                    dt.Rows.Add(jarray(rrNum))
                Next
            End If

        Catch ex As Exception
            MsgBox(ex.Message, , "excelToDt2")
            Ret = "ERR"
        Finally
            'コマンドの解放
            If Not IsNothing(objWorkBook) Then
                Marshal.ReleaseComObject(objWorkBook)
                objWorkBook = Nothing
            End If
            If Not IsNothing(objWorkBooks) Then
                Marshal.ReleaseComObject(objWorkBooks)
                objWorkBooks = Nothing
            End If
            ' objSheet ends as Nothing, so the Pf_Icon methods need it set again after this call.
            If Not IsNothing(objSheet) Then
                Marshal.ReleaseComObject(objSheet)
                objSheet = Nothing
            End If
            If Not IsNothing(objExcel) Then
                objExcel.Quit()
                Marshal.ReleaseComObject(objExcel)
                objExcel = Nothing
            End If
            GC.Collect()
        End Try

        Return dt
    End Function

    ''' <summary>
    ''' Range.Value gives arrays whose bounds start at 1, and GetLength gives counts, hence the +1
    ''' offsets: for a 3 by 2 input, jaggedArray(2)(1) = twoDimArray(3, 2).
    ''' </summary>
    Private Function ToJaggedArray(Of T)(ByVal twoDimArray As T(,)) As T()()
        Dim unum As Integer = twoDimArray.GetLength(0)
        Dim vnum As Integer = twoDimArray.GetLength(1)

        Dim jaggedArray(unum - 1)() As T

        For i As Integer = 0 To unum - 1
            ReDim jaggedArray(i)(vnum - 1)

            For j As Integer = 0 To vnum - 1
                jaggedArray(i)(j) = twoDimArray(i + 1, j + 1)
            Next

        Next
        Return jaggedArray
    End Function


End Class
