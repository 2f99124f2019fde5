' Fills an Excel worksheet from a DataGridView and finds template workbooks, working through Excel
' application and sheet objects the caller has already opened. FacilityAssets_Excel_Print writes
' the title, the header row and the cell data in one bulk array assignment. It then formats the
' numeric columns and deletes the rows and columns beyond the written block. ConvertToLetter turns
' column numbers into the letters that build those range strings, and a Progress form shows row
' progress until a Finally block closes it. template_Cheack stands apart: it returns the path of
' the first matching template that can be opened, or an empty string.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Drawing
Imports System.Windows.Forms

Partial Public Class ClassExcel


    ''' <summary>
    ''' Passed to both HorizontalAlignment and VerticalAlignment of the header row.
    ''' </summary>
    Private Const 位置中央 = -4108

    ''' <summary>
    ''' Converts a 1-based column number to Excel letters by splitting it into up to three base-26
    ''' digits, each mapped 1–26 to A–Z through Chr(n + 64). For 28, SecondChar = Int(27/26) = 1 and
    ''' TheChar = 28 − 26 = 2, giving "AB". For 52 the −1 inside the division keeps TheChar at 26,
    ''' giving "AZ" rather than "B".
    ''' </summary>
    Private Function ConvertToLetter(ColIndex As Int32) As String

        Dim s1 As String = String.Empty
        Dim TheChar As Integer
        Dim FirstChar As Integer
        Dim SecondChar As Integer

        Try

            '対象となる列番号が702の時は
            If ColIndex > 702 Then
                ' Only numbers past 702 (ZZ, that is 26 + 26×26) need a third letter. For 703,
                ' FirstChar = Int(676/676) = 1, then SecondChar = 1 and TheChar = 1, giving "AAA".
                ' Below that, FirstChar keeps its initial 0.
                FirstChar = Int((ColIndex - 26 - 1) / 676)
            End If

            '対象となる列番号が26の時は
            SecondChar = Int((ColIndex - (FirstChar * 26 * 26) - 1) / 26)

            '対象となる列番号から702ないし26の倍数を引き、1桁分に換算
            TheChar = ColIndex - (FirstChar * 26 * 26) - (SecondChar * 26)

            '702桁を表す文字列を組み立て
            If FirstChar > 0 Then
                s1 = Chr(FirstChar + 64)
            End If
            '次に26桁を表す文字列を足す
            If SecondChar > 0 Then
                s1 = s1 & Chr(SecondChar + 64)
            End If
            '最後に1桁分の文字列を足す
            If TheChar > 0 Then
                s1 = s1 & Chr(TheChar + 64)
            End If

        Catch ex As Exception
            Throw ex

        End Try

        Return s1

    End Function

    ' 工事台帳書込み
    Public Function FacilityAssets_Excel_Print(ByVal FontName As String, _
                                               ByVal FontSize As Integer, _
                                               ByVal DataGridView As DataGridView, _
                                               ByVal Midasi_Gyo As Integer, _
                                               ByVal Title_Name As String, _
                                               ByRef objExcel As Object, _
                                               ByRef objSheet As Object, _
                                               Optional ByVal SleepTime As Integer = 0, _
                                               Optional ByVal DspCount As Integer = 0 _
 ) As String

        ' Midasi_Gyo is the sheet row that receives the headers, and data starts on the row below
        ' it. The function returns "OK" on completion, while any Excel or grid exception passes to
        ' the caller after the Finally block has closed the progress form.
        Dim stRet As String
        Dim i As Integer
        Dim R_Name As String '*範囲名 "A10:D20"
        Dim Col_Str As String
        Dim Col_Str1 As String
        Dim Col_Str2 As String

        Dim Col_No As Integer
        Dim Col_Start As Integer

        Dim aryCData2(,) As String
        Dim Gyo4 As Integer
        Dim i4 As Integer

        Dim Gyo2 As Integer
        Dim i2 As Integer

        ' i is the first sheet column (A) for the header loop and is reused later as the grid row
        ' index; Col_Str is the left edge of the data range.
        i = 1
        Col_Str = "A"

        Gyo4 = 1
        Col_Start = 1

        stRet = "NG"

        With objSheet


            '"タイトル設定
            .Cells(Gyo4, 1).Value = Title_Name
            .Rows(Midasi_Gyo).HorizontalAlignment = 位置中央
            .Rows(Midasi_Gyo).VerticalAlignment = 位置中央
            .Rows(Midasi_Gyo).Wraptext = True

            .Cells.Font.Name = FontName
            .Cells.Font.Size = FontSize

            ' When Midasi_Gyo is 1, the first header later overwrites the title cell, so its size
            ' is left alone.
            If Midasi_Gyo <> Gyo4 Then
                .Cells(Gyo4, 1).Font.Size = 18
            End If

            ' "連番を書出すかをチェックし 列開始位置(Col_Start)を決定する
            For i4 = 0 To DataGridView.Columns.Count - 1
                If Trim(DataGridView.Columns(i4).HeaderText) = "連番" Then

                    Col_Start = 0

                    Exit For
                End If
            Next

            If Col_Start = 1 Then
                .Cells(Midasi_Gyo, i).Value = "№"
                Col_Str1 = .Cells(Midasi_Gyo, i).Address(RowAbsolute:=False, ColumnAbsolute:=False)
                ''Rangeコレクション
                objSheet.Range(Col_Str1).columnwidth = 6.13
            End If

            For Col_No = 0 To DataGridView.Columns.Count - 1
                Dim DGC_Col = DataGridView.Columns(Col_No)

                ' "見出し設定
                .Cells(Midasi_Gyo, Col_No + i + Col_Start).Value = DGC_Col.HeaderText

                Col_Str1 = .Cells(Midasi_Gyo, Col_No + i + Col_Start).Address(RowAbsolute:=False, ColumnAbsolute:=False)

                ''Rangeコレクション
                objSheet.Range(Col_Str1).columnwidth = DGC_Col.Width * 0.118

            Next


            'データグリッドから 配列に取り込む
            ReDim aryCData2(DataGridView.Rows.Count - 1, DataGridView.Columns.Count)

            Gyo2 = 0
            i2 = 0

            Dim CntMax As Integer
            CntMax = (DataGridView.Rows.Count * 10)

            Dim FrmProg As New Progress
            FrmProg.Proc_cnt1 = 0
            FrmProg.Proc_cnt2 = DataGridView.Rows.Count
            FrmProg.Proc_Max = DataGridView.Rows.Count '行の設定
            FrmProg.TopMost = True
            FrmProg.Show()
            Try

            '-----------------
            For i = 0 To DataGridView.Rows.Count - 1

                ' i4 is the array column: with Col_Start = 1 the counter goes to index 0 and each
                ' grid value lands one place right.
                i4 = 0
                For Col_No = 0 To DataGridView.Columns.Count - 1
                    ' 連番を書く
                    If Col_Start = 1 Then
                        If Col_No = 0 Then
                            Gyo2 = Gyo2 + 1
                            aryCData2(i, Col_No) = CStr(Gyo2)
                            i4 = i4 + 1
                        End If
                    End If

                    ' A grid cell holding Nothing becomes an empty string.
                    Dim str As String = ""
                    If DataGridView.Rows(i).Cells(Col_No).Value IsNot Nothing Then
                        str = DataGridView.Rows(i).Cells(Col_No).Value.ToString
                    End If

                    aryCData2(i, i4) = str

                    i4 = i4 + 1
                Next Col_No

                i2 = i2 + 1

                System.Threading.Thread.Sleep(SleepTime)
                FrmProg.Lbl_Progress2.text = i2
                ' Stepping the value past i2 and back makes the bar draw the new position at once.
                ' When i2 has reached Maximum, Maximum is raised by one for the moment so that i2
                ' + 1 is a legal value.
                If FrmProg.ProgressBar1.Value < i2 Then

                    If i2 < FrmProg.ProgressBar1.Maximum Then
                        FrmProg.ProgressBar1.Value = i2 + 1
                        FrmProg.ProgressBar1.Value = i2
                    Else
                        FrmProg.ProgressBar1.Maximum += 1
                        FrmProg.ProgressBar1.Value = i2 + 1
                        FrmProg.ProgressBar1.Value = i2
                        FrmProg.ProgressBar1.Maximum -= 1
                    End If
                Else
                    FrmProg.ProgressBar1.Value = i2
                End If
                FrmProg.ProgressBar1.Value = i2
                FrmProg.Lbl_Progress2.Update()
            Next i
            '-----------------

            ' 右下のアドレスを求める
            Col_Str1 = .Cells(DataGridView.Rows.Count + Midasi_Gyo, DataGridView.Columns.Count + 1).Address(RowAbsolute:=False, ColumnAbsolute:=False)

            ' For 3 data rows, 4 grid columns and headers on row 2, this gives "A3:E5", three rows
            ' by five columns. That matches the array bounds, so the whole block is written in one
            ' assignment.
            R_Name = Col_Str & CStr(Midasi_Gyo + 1) & ":" & Col_Str1

            'テンプレートのどの位置に データを書込むかを設定
            objSheet.Range(R_Name) = aryCData2

            FrmProg.Lbl_Progress1.Height = 50
            FrmProg.Lbl_Progress1.TextAlign = ContentAlignment.MiddleLeft

            FrmProg.Lbl_Progress1.Text = Title_Name & "のＥＸＣＥＬシートを加工しています。" & vbNewLine & "少々、お待ち下さい。･･･"

            FrmProg.ProgressBar1.Visible = False
            FrmProg.Lbl_Progress2.Visible = False
            FrmProg.Lbl_Progress3.Visible = False
            FrmProg.Lbl_Progress4.Visible = False

            FrmProg.Lbl_Progress1.Update()

            '金額などのカンマ編集---------------

            .Range("A" & CStr(DataGridView.Rows.Count + Midasi_Gyo + 1)).Select()

            ' A scratch cell in column A just below the data gets the "#,###" format and the value
            ' 1, then is copied. It sits on the first row that the trailing-row cleanup deletes,
            ' so it does not remain in the sheet.
            objExcel.Selection.NumberFormatLocal = "#,###"
            objExcel.ActiveCell.FormulaR1C1 = "1"
            .Range("A" & CStr(DataGridView.Rows.Count + Midasi_Gyo + 1)).Select()

            objExcel.Selection.Copy()

            For Col_No = 0 To DataGridView.Columns.Count - 1
                Dim DGC_Col = DataGridView.Columns(Col_No)
                ' Only columns whose trimmed header ends with 単価, 数量, 金額 or 計 get the copied cell
                ' pasted over their data rows. The letter comes from the same Col_No + 1 +
                ' Col_Start position used for the header.
                If Trim(DGC_Col.HeaderText).EndsWith("単価") Or
                   Trim(DGC_Col.HeaderText).EndsWith("数量") Or
                   Trim(DGC_Col.HeaderText).EndsWith("金額") Or
                   Trim(DGC_Col.HeaderText).EndsWith("計") Then

                    Col_Str2 = ConvertToLetter(Col_No + 1 + Col_Start)
                    .Range(Col_Str2 & CStr(Midasi_Gyo + 1) & ":" & Col_Str2 & CStr(DataGridView.Rows.Count + Midasi_Gyo)).Select()

                    objExcel.Selection.PasteSpecial(Paste:=12, Operation:=4, SkipBlanks:=False, Transpose:=False)

                End If
            Next

            '金額などのカンマ編集---------------

            Finally
            ' Runs whether or not an Excel call threw, so the progress window never stays open.
            FrmProg.Close()
            FrmProg.Dispose()
            End Try

            ' 印刷するする時は タイトル行を繰り返す設定を入れる
            '************************************************
            '前回の設定が残るので 印刷するしないに関わらず設定する
            With .PageSetup
                ' The repeated title rows are fixed at rows 1–2 whatever Midasi_Gyo is.
                .PrintTitleRows = "$1:$2"
                .PrintTitleColumns = ""
            End With

            '************************************************
        End With

        ''シート内の空行を削除
        '左上セルのアドレスをセット
        Dim R_First As Int64
        R_First = DataGridView.Rows.Count + Midasi_Gyo + 1 '最終行の設定
        '右下セルのアドレスをセット
        Dim R_End As Int64
        ' UsedRange.Rows.Count is taken as the last row. Everything from the row after the data,
        ' including the scratch cell, down to that row is deleted.
        R_End = objSheet.UsedRange.Rows.Count
        '行の範囲を指定し、選択
        If R_End >= R_First Then
            objSheet.Range(R_First & ":" & R_End).Delete()
        End If

        ' 今回非表示のコラムが出来るので削除

        R_First = DataGridView.Columns.Count + Col_Start + 1
        ' The first column past the written block is Columns.Count + Col_Start + 1. With Col_Start
        ' = 0 this is the empty last array column, which goes together with any template columns
        ' to its right.
        R_End = objSheet.UsedRange.Columns.Count
        If R_End >= R_First Then
            objSheet.Range(objSheet.Cells(1, R_First), objSheet.Cells(1, R_End)).EntireColumn.Delete()
        End If

        stRet = "OK"
        Return stRet

    End Function


    Public Function template_Cheack(ByVal Dir As String, ByVal XslName As String) As String

        ' Returns the path of the first file in Dir that matches the XslName search pattern and
        ' can be opened for reading; otherwise it shows a message and returns an empty string. The
        ' open with FileShare.ReadWrite is the test, since it fails when another process holds the
        ' file with a share mode that excludes this reader.
        Dim stRet As String
        Dim alignFiles() As String

        stRet = ""
        Try

            '引数で指定されたフォルダ直下にあるすべてのファイルを取得する
            'ファイル名を取得する時は、Pathクラスを使うと良い
            alignFiles = System.IO.Directory.GetFiles(Dir, XslName)

            If alignFiles.Length = 0 Then
                MsgBox(XslName & "のテンプレートがありません。" & vbNewLine & "処理を中止します。", , "処理結果")
                Return stRet
            End If

            ' The loop reuses the Dir parameter as its variable and stops after the first file, so
            ' only that match is checked.
            For Each Dir In alignFiles
                If System.IO.File.Exists(Dir) Then
                    Dim bufputFileStream As New System.IO.FileStream(Dir,
                                                                 System.IO.FileMode.Open,
                                                                 System.IO.FileAccess.Read,
                                                                 System.IO.FileShare.ReadWrite)
                    stRet = bufputFileStream.Name
                    bufputFileStream.Close()
                    Exit For
                Else
                    MessageBox.Show("このファイルは他のユーザーが使用中です。")
                    Return stRet
                End If
            Next

        Catch ex As Exception
            ' Any exception in the block, whether from GetFiles or from the open, shows this
            ' message and returns the empty string.
            MessageBox.Show("このファイルは他のユーザーが使用中です。")
            Return stRet
        End Try

        'テンプレートのチェック 2019.01.10
        Return stRet
    End Function

End Class
