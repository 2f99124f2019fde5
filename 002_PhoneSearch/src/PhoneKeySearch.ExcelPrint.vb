' Places an image onto the first sheet of a landscape A4 Excel template through late-bound COM
' automation, then prints that sheet or shows Excel to the user. A second routine exports an Excel
' file to PDF. FloorPrint and Excel_ConvertPDF each start their own Excel instance and store it in
' the class-level fields objExcel, objWorkBooks, objWorkBook and objSheet, and FloorPrint also
' uses objShape. Both end in a Finally that calls Excel_ReleaseObject, which releases those shared
' fields and sets them to Nothing. A second call started before the first one's Finally runs would
' overwrite them. Paths starting with ".." are expanded to full paths before any file checks.
Imports DevClassLib
Imports System.IO
Imports System.Data.OleDb
Imports System.Net.Mail


Partial Public Class PhoneKeySearch
    Inherits Form


    ''' <summary>
    ''' フロア図をエクセルシートを印刷
    ''' </summary>
    Private Function FloorPrint(ByVal imagePath As String _
                            , Optional ByVal mode As String = "Disp") As Boolean

        ' Assigning to the function name sets the result; it stays False until every Excel step
        ' succeeds, and the Finally reads it to choose between Keep and Close.
        FloorPrint = False

        ' Only paths starting with ".." are resolved against the current directory; other relative
        ' paths are used as given.
        If imagePath.StartsWith("..") Then
            imagePath = Path.GetFullPath(imagePath)
        End If

        If File.Exists(imagePath) = False Then
            MessageBox.Show("画像ファイル(" & imagePath & ")が見つかりません。もう一度実行してください。", "フロア図面印刷", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

        '※L'は縮小したらめちゃめちゃ読みづらいのでA4横印刷前提、値の位置などは気持ち的にA3横の4分割場所でやっている

        Dim objCmm As New ClassCommon
        'Xlsディレクトリ
        Dim XslPath As String = objCmm.GetDefault("XslPath")
        'Xls出力ディレクトリ
        Dim XslOutPath As String = objCmm.GetDefault("XslOutPath")

        Dim fullOutPath As String = SysIni_BasePath & XslOutPath

        Dim XslFileName As String = "無地A4横.xlsx"
        Dim Template As String = ""

        Try
            ' The configured folders are joined to SysIni_BasePath by plain concatenation, so the
            ' settings must carry their own separators; the file name has no wildcard, so the
            ' array holds either the template or nothing.
            Dim files As String() = Directory.GetFiles(SysIni_BasePath & XslPath, XslFileName)
            If files.Length = 0 Then
                MessageBox.Show(XslFileName & "がありません。" & vbCrLf & "処理を中止します。", "フロア図面印刷", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If

            ' The stream only proves the template can be opened and is closed at once, keeping
            ' just its full name; any exception in this block, including a missing folder, shows
            ' the in-use message.
            Dim fs As New FileStream(files(0), FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            Template = fs.Name
            fs.Close()
        Catch ex As Exception
            MessageBox.Show("テンプレートファイル(" & XslFileName & ")は他のユーザーが使用中です。", "フロア図面印刷", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try

        Try

            Cursor.Current = Cursors.WaitCursor

            ' DisplayAlerts is turned off so Excel raises no prompts the hidden instance could
            ' wait on.
            objExcel = CreateObject("Excel.Application")
            objExcel.Visible = False
            objExcel.DisplayAlerts = False

            objWorkBooks = objExcel.Workbooks
            ' テンプレートを開く （読み込み専用で開く）
            objWorkBook = objWorkBooks.Open(Template, ReadOnly:=True)

            Dim sheetNo As Integer = 1
            objSheet = objWorkBook.Sheets(sheetNo)

            Dim printArea As String = objSheet.PageSetup.PrintArea
            Dim printAreaRows As Integer = objSheet.Range(printArea).Rows.Count

            'シート名
            Try
                ' A rename failure is ignored, so the image is still placed on the sheet under the
                ' template's name.
                objSheet.Name = "フロア図面"
            Catch ex As Exception

            End Try

            ' The temporary workbook copy is written to the image's folder, so that folder must be
            ' writable.
            Dim imageFolder As String = Path.GetDirectoryName(imagePath)
            If imageFolder.StartsWith("..") Then
                imageFolder = Path.GetFullPath(imageFolder)
            End If

            Dim sheetTopLeft As String = "A1"
            '右端はA3位置まで
            '印刷範囲まで
            Dim sheetBottomRight As String = "N26"

            ' The picture is added at zero size; ScaleHeight and ScaleWidth with 1 relative to the
            ' original then restore its native size, which gives real values for the aspect ratio.
            objShape = objSheet.Shapes.AddPicture(imagePath, True, True, 0, 0, 0, 0)

            '項目名クリア
            objSheet.Range(sheetTopLeft).ClearContents()

            'オートシェイプを指定
            With objShape

                .ScaleHeight(1, True)
                .ScaleWidth(1, True)


                Dim margin As Integer = 0
                Dim rangeWidth As Single = objSheet.Range(sheetTopLeft & ":" & sheetBottomRight).Width
                Dim rangeHeight As Single = objSheet.Range(sheetTopLeft & ":" & sheetBottomRight).Height
                ' Height over width. For example, an 800x400 image gives 0.5.
                Dim picAspect As Single = .Height / .Width

                Dim picImgWidth As Single
                Dim picImgHeight As Single

                ' Fits the picture inside A1:N26 and keeps its aspect. For example, a 700x500
                ' range with aspect 0.5 first gives height 500 and width 1000; that is too wide,
                ' so the result is width 700 and height 350.
                If rangeWidth > rangeHeight Then
                    'アスペクト比でサイズを測る
                    picImgHeight = rangeHeight
                    picImgWidth = rangeHeight / picAspect

                    If picImgWidth > rangeWidth Then
                        picImgWidth = rangeWidth
                        picImgHeight = rangeWidth * picAspect
                    End If

                Else
                    'アスペクト比でサイズを測る
                    picImgWidth = rangeWidth
                    ' A tall or square range starts from the full width. For example, a 400x600
                    ' range with aspect 2 gives height 800; that exceeds 600, so the result is
                    ' height 600 and width 300.
                    picImgHeight = rangeWidth * picAspect

                    If picImgHeight > rangeHeight Then
                        picImgHeight = rangeHeight
                        picImgWidth = rangeHeight / picAspect
                    End If
                End If


                ' The picture is anchored at A1's corner; a nonzero margin would shift it by that
                ' amount and shrink each side by twice the margin.
                .Left = objSheet.Range(sheetTopLeft).Left + margin
                .Top = objSheet.Range(sheetTopLeft).Top + margin

                .Height = picImgHeight - (margin * 2)
                .Width = picImgWidth - (margin * 2)

            End With

            Dim floorBookFileName As String = "FloorImageTmp.xlsx"
            Dim floorBookSavePath As String = imageFolder & "\" & floorBookFileName

            ' SaveCopyAs writes the placed sheet under a fixed name and leaves the read-only
            ' workbook open for printing or display.
            objWorkBook.SaveCopyAs(floorBookSavePath)

            ' The mode test is case-sensitive; any mode other than "Print" or "Disp" only saves
            ' the copy and returns True.
            If mode = "Print" Then
                'オーバーライド印刷
                Dim SelectPrinterName As String = ""
                Dim objPr As Boolean = False

                'Shiftキーが押されていればプリント設定
                Dim dlg As New PrintDialog()
                ' Holding Shift during the call shows a printer chooser; cancelling it returns
                ' True without printing, and the Finally still closes Excel.
                If Control.ModifierKeys = Keys.Shift Then
                    If dlg.ShowDialog() = DialogResult.OK Then
                        SelectPrinterName = dlg.PrinterSettings.PrinterName
                    Else
                        objPr = True
                        Return True
                    End If
                End If

                Try
                    ' An empty name prints to Excel's current printer.
                    If SelectPrinterName = "" Then
                        objSheet.PrintOut()
                    Else
                        objSheet.PrintOut(ActivePrinter:=SelectPrinterName)
                    End If
                Catch ex As Exception
                    ' A print error returns False without a message.
                    If objPr Then
                        Return True
                    Else
                        Return False
                    End If
                End Try


            ElseIf mode = "Disp" Then

                ' Sheet 1 is activated so the window shown to the user opens on the floor sheet.
                objSheet = objWorkBook.Sheets(1)
                objSheet.activate()

                objExcel.Visible = True
            End If

            FloorPrint = True

        Catch ex As Exception

            ' After an unexpected error the result stays False, so the Finally closes Excel even
            ' in Disp mode.
            MessageBox.Show("Excelテンプレートへの出力で想定外のエラーが発生しました" & vbCrLf & ex.Message, "フロア図面印刷", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            ' The workbook is closed and Excel quit, except when Disp mode has shown Excel; then only
            ' the references are dropped, so the Excel window shown to the user stays open.
            Excel_ReleaseObject(If((mode = "Disp" AndAlso FloorPrint), "Keep", "Close"))
            Cursor.Current = Cursors.Default
        End Try

    End Function

    '---------------------------------------------------------------------------------------------------
    ' Excel Work
    '---------------------------------------------------------------------------------------------------
    Private Function Excel_ConvertPDF(ByVal filePath As String _
                            , Optional ByVal mode As String = "") As String
        ' Returns the PDF path, or an empty string when the input is empty, the file is missing or
        ' the export fails.
        Excel_ConvertPDF = ""
        If filePath = "" Then
            Exit Function
        End If

        If filePath.StartsWith("..") Then
            filePath = Path.GetFullPath(filePath)
        End If

        If File.Exists(filePath) = False Then
            MessageBox.Show("ファイルが見つかりません。" & vbCrLf & filePath,
                             "Excel 画像変換", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return ""
        End If

        Try

            Cursor.Current = Cursors.WaitCursor

            Dim fileExtension As String
            Dim fileName As String
            Dim folderName As String

            objExcel = CreateObject("Excel.Application")
            objExcel.Visible = False
            objExcel.DisplayAlerts = False


            objWorkBooks = objExcel.Workbooks
            objWorkBook = objWorkBooks.Open(filePath)

            fileExtension = Path.GetExtension(filePath)
            fileName = Path.GetFileName(filePath)
            fileName.Remove(fileName.Length - fileExtension.Length)

            folderName = Path.GetDirectoryName(filePath)
            If Not folderName.EndsWith("\") Then
                folderName = folderName & "\"
            End If

            ' The PDF is written beside the source under the same base name; for example,
            ' C:\work\plan.xlsx gives C:\work\plan.pdf.
            Dim exportFileNameAndPath As String = Path.ChangeExtension(filePath, ".pdf")

            ' "topsheet" in any letter case exports only the first sheet; every other mode exports
            ' the whole workbook, and Type 0 selects PDF.
            If mode.ToLower = "topsheet" Then
                objSheet = objWorkBook.Sheets(1)
                objSheet.ExportAsFixedFormat(Type:=0, Filename:=exportFileNameAndPath)
            Else
                objWorkBook.ExportAsFixedFormat(Type:=0, Filename:=exportFileNameAndPath)
            End If

            Excel_ConvertPDF = exportFileNameAndPath

        Catch ex As Exception
            MessageBox.Show("Excelファイルを変換できませんでした。" & vbCrLf & ex.Message,
                             "Excel PDF変換", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' The default Close mode closes the workbook without saving and quits this Excel
            ' instance.
            Excel_ReleaseObject()
            Cursor.Current = Cursors.Default
        End Try

    End Function

    ''' <summary>
    ''' Releases each shared COM field that is set and sets it to Nothing, so the next call starts
    ''' from empty fields. "Keep" skips Close and Quit so a visible Excel stays open; every other
    ''' value closes without saving and quits.
    ''' </summary>
    Private Sub Excel_ReleaseObject(Optional mode As String = "Close")

        Try
            If Not IsNothing(objWorkBook) Then
                If (mode = "Keep") = False Then
                    objWorkBook.Close(False)
                End If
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
                If (mode = "Keep") = False Then
                    objExcel.Quit()
                End If

                System.Runtime.InteropServices.Marshal.ReleaseComObject(objExcel)
                objExcel = Nothing
            End If

            ' Collecting after the releases lets the remaining COM wrappers be finalised so the
            ' Excel process can end; errors here are swallowed so cleanup does not replace the
            ' caller's result.
            GC.Collect()

        Catch ex As Exception
        End Try
    End Sub


End Class
