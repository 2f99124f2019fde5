' Opens a workbook in a new, visible Excel instance and renders the first page of a PDF to a PNG
' by running pdf2png.exe from the application folder, then polling for its output.
' GetProcessesByWindowTitle matches the start of each process's main window title and feeds
' GetWindowTitleCount, which Excel_View uses to ask before opening a file that an EXCEL window
' already shows. GetPdfImage and GetPdfImagePath look for the same two image names beside the PDF,
' and both poll up to the PdfWaitTime bound. Right-click handlers rebuild the MenuPhone menu,
' which the grid and the floor picture share, and private structures describe icon placement,
' floor shapes, column filters and list columns.
Imports System.IO
Imports System.Threading
Imports DevClassLib.ClsCallAPI
Imports DevClassLib.ClsGdi32

Partial Public Class PhoneKeySearch
    Inherits System.Windows.Forms.Form

    'ユーザ情報

    ''' <summary>
    ''' ファイルをExcelで起動する
    ''' </summary>
    ''' <param name="filePath">ファイルパス</param>
    ''' <param name="mode">起動モード, [Readonly]..読み取り専用で開きます</param>
    Private Sub Excel_View(ByVal filePath As String, Optional ByVal mode As String = "")

        ' An empty path returns silently, while a missing file shows a warning.
        If filePath = "" Then Exit Sub

        ' 相対パスの場合，絶対パスへの変換を試みる
        If filePath.StartsWith("..") Then
            ' Only paths beginning with ".." are resolved, against the process's current
            ' directory; other relative paths such as "data\a.xlsx" go unchanged to File.Exists
            ' and to Excel.
            filePath = Path.GetFullPath(filePath)
        End If

        If Not File.Exists(filePath) Then
            MessageBox.Show("ファイルが見つかりません。" & vbCrLf & filePath,
                            "Excel View", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        ' The title used for the check is just the file name: "C:\docs\list.xlsx" gives
        ' "list.xlsx", which is then matched as a prefix of each main window title.
        Dim winTitle As String = Path.GetFileName(filePath)

        ' 起動済確認
        Try
            ' Any error during the process scan is swallowed so the file still opens; the prompt
            ' appears only when a process named EXCEL owns a matching window.
            Dim stCount As Integer = GetWindowTitleCount(winTitle, "EXCEL")
            If stCount > 0 Then
                If MessageBox.Show(winTitle & "は他のプロセスで起動中です。追加起動しますか？",
                                 "起動確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                    Try
                        ' On No, the existing window is brought forward instead; a failure to
                        ' activate it is ignored.
                        AppActivate(winTitle)
                    Catch ex As Exception
                    End Try
                    Exit Sub
                End If
            End If
        Catch ex As Exception
        End Try

        Try
            Cursor.Current = Cursors.WaitCursor
            ' Each call creates a new Excel instance. It stays hidden with alerts off while the
            ' workbook loads, and it is shown only after the first sheet is active.
            objExcel = CreateObject("Excel.Application", "")
            With objExcel
                .Visible = False
                .DisplayAlerts = False
            End With
            objWorkBooks = objExcel.Workbooks()
            ' The comparison ignores case, so "ReadOnly" and "READONLY" both open read-only; any
            ' other value, including the empty default, opens for editing.
            If mode.ToLower() = "readonly" Then
                objWorkBook = objWorkBooks.Open(filePath, ReadOnly:=True)
            Else
                objWorkBook = objWorkBooks.Open(filePath)
            End If
            ' Sheets(1) is the first sheet by position; it is activated so the window opens on it.
            objSheet = objWorkBook.Sheets(1)
            objSheet.activate()
            objExcel.Visible = True
            AppActivate(winTitle)

        Catch ex As Exception
            MessageBox.Show("Excelを起動できませんでした。" & vbCrLf & ex.Message,
                            "Excel View", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Runs with "Keep" on both the success and the failure path.
            Excel_ReleaseObject("Keep")
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>指定したタイトルに一致するウィンドウ数を数える</summary>
    ''' <param name="windowTitle">ウィンドウタイトル（前方一致）</param>
    ''' <param name="processName">プロセス名</param>
    ''' <returns>数</returns>
    Public Function GetWindowTitleCount(ByVal windowTitle As String, Optional ByVal processName As String = "") As Integer
        ' With windowTitle "list.xlsx" and processName "excel", a process named EXCEL whose title
        ' starts with "list.xlsx" is counted, since both names are upper-cased before comparing;
        ' an empty processName counts every title match.
        Dim procList As List(Of Process) = GetProcessesByWindowTitle(windowTitle)
        Dim cnt As Integer = 0
        If procList.Count > 0 Then
            For Each proc As Process In procList
                If processName = "" Then
                    cnt += 1
                Else
                    If processName.ToUpper() = proc.ProcessName.ToUpper() Then cnt += 1
                End If
            Next
        End If
        Return cnt
    End Function

    ''' <summary>指定したタイトルに一致するウィンドウのプロセス一覧を取得する</summary>
    ''' <param name="windowTitle">ウィンドウタイトル（前方一致）</param>
    ''' <returns></returns>
    Public Function GetProcessesByWindowTitle(windowTitle As String) As List(Of Process)
        Dim processList As New List(Of Process)
        Dim processes As Process() = Process.GetProcesses()
        For Each proc As Process In processes
            ' Processes without a main window have an empty title and are skipped.
            ' StartsWith(String) compares with case and culture, so "List.xlsx" does not match
            ' "list.xlsx".
            If Not String.IsNullOrEmpty(proc.MainWindowTitle) AndAlso proc.MainWindowTitle.StartsWith(windowTitle) Then
                processList.Add(proc)
            End If
        Next
        Return processList
    End Function

    ''' <summary>対象ファイルかどうか拡張子で判断する</summary>
    ''' <param name="mode">[Excel][PDF][Web]</param>
    ''' <param name="filePath">ファイルパス</param>
    ''' <returns></returns>
    Private Function IsTargetExtension(mode As String, filePath As String) As Boolean
        Dim ret As Boolean = False
        Try
            ' A blank path returns True for any mode, even an unrecognised one; a Nothing path
            ' throws, and the catch makes the result False.
            If filePath.Trim() = "" Then Return True

            Dim fileExt As String = Path.GetExtension(filePath)
            ' "Book1.XLSM" gives ".XLSM", then "xlsm", which is in the Excel list; a path with no
            ' extension gives "" and matches no list.
            fileExt = fileExt.ToLower().Replace(".", "")

            ' An unrecognised mode leaves ret False.
            Select Case mode.ToLower()
                Case "excel"
                    If {"xlsx", "xls", "xlsm"}.Contains(fileExt) Then
                        ret = True
                    Else
                        ret = False
                    End If
                Case "pdf"
                    If {"pdf"}.Contains(fileExt) Then
                        ret = True
                    Else
                        ret = False
                    End If
                Case "web"
                    ' For Web, any text starting with "http", which includes "https", is accepted
                    ' before the extension is looked at.
                    If filePath.ToLower.StartsWith("http") Then
                        Return True
                    End If
                    If {"html", "htm", "xml", "pdf",
                        "jpeg", "jpg", "png", "gif", "bmp", "ico",
                        "txt", "log", "ini", "json", "lst", "inf"}.Contains(fileExt) Then
                        ret = True
                    Else
                        ret = False
                    End If
            End Select
        Catch ex As Exception
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' PDFファイルの１ページ目をPNG変換してイメージを返す
    ''' </summary>
    ''' <param name="pdfPath">PDFファイルパス</param>
    ''' <param name="mode">[CreateOnly（ファイルバージョンを考慮せず常に新規作成）]、省略可</param>
    ''' <returns>Imageオブジェクト</returns>
    Public Function GetPdfImage(ByVal pdfPath As String, Optional ByVal mode As String = "") As Image
        Dim retImage As Image
        Try
            ' CreateImage(path)でpdfPathはロック状態になり、pdf2png.exeから変換できなくなるため、
            ' ここではpdfPathに対するバージョンチェックは行わない
            Dim fileExt As String = Path.GetExtension(pdfPath)
            Dim fileName As String = Path.GetFileName(pdfPath)
            ' "C:\plans\floor.pdf" gives fileName "floor", so the two image names are
            ' "C:\plans\floor.png" and "C:\plans\floor_000.png"; either may be the converter's
            ' output.
            fileName = fileName.Remove(fileName.Length - fileExt.Length)
            Dim pdfDir As String = Path.GetDirectoryName(pdfPath)
            If Not pdfDir.EndsWith("\") Then pdfDir &= "\"
            Dim imag101_000Path As String = Path.ChangeExtension(pdfPath, ".png")
            Dim imag102_000Path As String = pdfDir & fileName & "_000.png"  ' ver101.5以降の新フォーマット

            Dim convertFlg As Boolean = True
            Dim pdfFileTime As DateTime
            ' Unless the mode is CreateOnly, conversion is skipped when an existing image is
            ' strictly newer than the PDF. The .png name is checked first, and the _000.png name
            ' only when .png is absent.
            If mode <> "CreateOnly" Then
                pdfFileTime = File.GetLastWriteTime(pdfPath)
                If File.Exists(imag101_000Path) Then
                    If File.GetLastWriteTime(imag101_000Path) > pdfFileTime Then convertFlg = False
                Else
                    If File.Exists(imag102_000Path) Then
                        If File.GetLastWriteTime(imag102_000Path) > pdfFileTime Then convertFlg = False
                    End If
                End If
            End If

            If convertFlg Then
                ' Built with the system separator: Mono looks for the converter's own DLLs in the
                ' folder before the last "/" of this path.
                Dim pdf2pngExeName As String = Path.Combine(Application.StartupPath, "PDF2PNG", "pdf2png.exe")
                If File.Exists(pdf2pngExeName) Then
                    Dim currentDir As String = Environment.CurrentDirectory
                    ' The launch runs with the PDF's folder as the current directory, and the
                    ' previous directory is restored afterwards.
                    Environment.CurrentDirectory = pdfDir
                    ' 起動パラメータ
                    Dim param As String = pdfPath
                    ' A path containing spaces is wrapped in quotes so the converter receives it
                    ' as one argument.
                    If param.Contains(" ") Then param = """" & param & """"
                    Dim psInfo As ProcessStartInfo = New ProcessStartInfo With {
                        .FileName = pdf2pngExeName,
                        .Arguments = param,
                        .CreateNoWindow = True,
                        .UseShellExecute = False
                    }
                    ' The Using block releases the Process handle at once without waiting for
                    ' exit; the converter keeps running, and the loop below waits for its output.
                    Using proc As Process = Process.Start(psInfo)
                    End Using
                    Environment.CurrentDirectory = currentDir
                End If
            End If

            ' CreateOnly returns Nothing right after starting the conversion, so such a call only
            ' pre-builds the image.
            If mode = "CreateOnly" Then Return Nothing
            '---------------------------------------------------------
            ' イメージが作成され、かつPDFより新しいかどうか監視し返す

            For i As Integer = 0 To Me.PdfWaitTime
                ' Each pass checks once and then sleeps 100 ms, for PdfWaitTime + 1 passes; a
                ' value of 30 gives up to 31 checks, about 3.1 seconds. An image must be strictly
                ' newer than the PDF, so one left over from an earlier run is not returned.
                If File.Exists(imag101_000Path) AndAlso File.GetLastWriteTime(imag101_000Path) > pdfFileTime Then
                    Return CreateImage(imag101_000Path)
                Else
                    If File.Exists(imag102_000Path) Then
                        If File.GetLastWriteTime(imag102_000Path) > pdfFileTime Then
                            Return CreateImage(imag102_000Path)
                        End If
                    End If
                End If
                Thread.Sleep(100)
            Next
            ' Nothing is returned when no fresh image appeared in time, and also after any
            ' exception.
            retImage = Nothing
        Catch ex As Exception
            retImage = Nothing
        End Try
        Return retImage
    End Function

    ''' <summary>
    ''' pdf2png.exeが存在するか返す
    ''' </summary>
    ''' <returns></returns>
    Private Function CheckConvertor() As Boolean
        Dim appStartPath As String = Application.StartupPath
        If Not appStartPath.EndsWith("\") Then appStartPath &= "\"
        ' This is the same location GetPdfImage launches, built here by appending a backslash
        ' instead of using Path.Combine.
        Dim pdf2pngExeName As String = appStartPath & "PDF2PNG\pdf2png.exe"
        Return File.Exists(pdf2pngExeName)
    End Function

    ''' <summary>
    ''' PDFファイルの１ページ目をPNG変換し、ファイル名を返す
    ''' </summary>
    ''' <param name="pdfPath">PDFファイルパス</param>
    ''' <param name="mode">[新規作成ならNewly]、省略可</param>
    ''' <returns></returns>
    Private Function GetPdfImagePath(ByVal pdfPath As String, Optional ByVal mode As String = "AllTime") As String
        Dim retText As String = ""
        Try
            Dim fileExt As String = Path.GetExtension(pdfPath)
            Dim fileName As String = Path.GetFileName(pdfPath)
            fileName = fileName.Remove(fileName.Length - fileExt.Length)
            Dim pdfDir As String = Path.GetDirectoryName(pdfPath)
            If Not pdfDir.EndsWith("\") Then pdfDir &= "\"
            Dim imag101_000Path As String = Path.ChangeExtension(pdfPath, ".png")
            Dim imag102_000Path As String = pdfDir & fileName & "_000.png"  ' ver101.5以降の新フォーマット
            Dim findFlg As Boolean = False
            ' This function starts no conversion; it only waits for an image. It checks the
            ' _000.png name before the .png name and accepts a write time equal to the PDF's.
            Dim checkFileTime As DateTime = File.GetLastWriteTime(pdfPath)
            For i As Integer = 0 To Me.PdfWaitTime
                If File.Exists(imag102_000Path) Then
                    ' With the default "AllTime" mode an older image is accepted too, so any
                    ' existing file ends the wait on the first pass. With another mode such as
                    ' "Newly", only an image at least as new as the PDF counts.
                    If File.GetLastWriteTime(imag102_000Path) >= checkFileTime Then
                        findFlg = True
                        retText = imag102_000Path
                    ElseIf mode = "AllTime" Then
                        '古い場合でも処理中の可能性があるため処理が終わるまで待つ
                        findFlg = True
                        retText = imag102_000Path
                    End If
                End If
                ' The .png name is examined only when the _000.png name was not accepted on this
                ' pass.
                If Not findFlg AndAlso File.Exists(imag101_000Path) Then
                    If File.GetLastWriteTime(imag101_000Path) >= checkFileTime Then
                        findFlg = True
                        retText = imag101_000Path
                    ElseIf mode = "AllTime" Then
                        '古い場合でも処理中の可能性があるため処理が終わるまで待つ
                        findFlg = True
                        retText = imag101_000Path
                    End If
                End If
                If findFlg Then Exit For
                Thread.Sleep(100)
            Next

        Catch ex As Exception
            retText = ""
        End Try
        ' Returns "" when nothing qualifies within PdfWaitTime + 1 checks, or on any error.
        Return retText
    End Function

    Private Sub GridPhone_MouseClick(sender As Object, e As MouseEventArgs) Handles GridPhone.MouseClick
        If e.Button = MouseButtons.Right Then
            Dim HitTestInfo As Windows.Forms.DataGridView.HitTestInfo
            ' HitTest maps the click point to a grid region; a Type of None means the click hit
            ' neither a cell nor a header.
            HitTestInfo = CType(sender, DataGridView).HitTest(e.X, e.Y)

            ' セル・ヘッダー以外の余白を右クリックした時にポップアップメニュー表示
            If HitTestInfo.Type = DataGridViewHitTestType.None Then
                ' The grid and the floor picture share MenuPhone, so its items are cleared and
                ' rebuilt on each right-click; the separator always sits at index 1, between the
                ' two commands.
                MenuPhone.Items.Clear()
                MenuPhone.Items.Add("レコード追加")     ' ココに文字列追加したら下の分岐に追記
                MenuPhone.Items.Add(New ToolStripSeparator())
                MenuPhone.Items.Add("一覧再表示")
                ' 右クリックしたマウスポインタの位置にポップアップメニューを表示
                MenuPhone.Show(Cursor.Position)
            End If
        End If
    End Sub

    Private Sub PicFloor_MouseClick(sender As Object, e As MouseEventArgs) Handles PicFloor.MouseClick
        If e.Button = MouseButtons.Right Then
            ' On the floor picture the menu appears only in admin mode; other right-clicks there
            ' do nothing.
            If Me.IsAdminMode Then
                MenuPhone.Items.Clear()
                MenuPhone.Items.Add("アイコン追加")     ' ココに文字列追加したら下の分岐に追記
                MenuPhone.Items.Add(New ToolStripSeparator())
                MenuPhone.Items.Add("図面差し替え")
                ' 右クリックしたマウスポインタの位置にポップアップメニューを表示
                MenuPhone.Show(Cursor.Position)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Groups the placement data for one icon: its stored database coordinates, its department
    ''' area, the drag start point and the current drag point.
    ''' </summary>
    Private Structure AdjustmentInfo_Type
        Dim Mode As String
        Dim IconIndex As Integer                   'アイコンindex
        Dim IconTag As String                      'アイコンの付随情報
        Dim ArrangeCode As String                ' 配置名
        Dim PicturePath As String                ' 図面画像パス
        Dim DepartCode As String
        Dim DepartLeft As Integer                ' 部署位置ｘ
        Dim DepartTop As Integer                 ' 部署位置ｙ
        Dim DepartWidth As Integer               ' 部署位置幅
        Dim DepartHeight As Integer              ' 部署位置高さ
        Dim RidgeCode As String
        Dim DB_IconTop As Integer                ' アイコン位置DB格納用:ｘ座標
        Dim DB_IconLeft As Integer               ' アイコン位置DB格納用:ｙ座標
        Dim DB_SplitIconTop As Integer           ' アイコン位置DB格納用:split値ｘ座標
        Dim DB_SplitIconLeft As Integer          ' アイコン位置DB格納用:split値ｙ座標
        Dim StartPositionTop As Integer          ' アイコンドラッグ時の開始座標:top
        Dim StartPositionLeft As Integer         ' アイコンドラッグ時の開始座標:left
        Dim NewPositionTop As Integer            ' アイコンドラッグ中の座標:top
        Dim NewPositionLeft As Integer           ' アイコンドラッグ中の座標:left
        Dim IsHighlight As Boolean               ' 検索ヒット時のハイライト状態

        ''' <summary>
        ''' Clear sets indexes and coordinates to -1 and sizes to 0, so -1 marks a value not yet set
        ''' where 0 would be a real coordinate; NewPositionTop and NewPositionLeft keep their
        ''' previous values.
        ''' </summary>
        Public Sub Clear()
            Me.Mode = ""
            Me.IconIndex = -1
            Me.IconTag = ""
            Me.ArrangeCode = ""
            Me.PicturePath = ""
            Me.DepartCode = ""
            Me.DepartLeft = -1
            Me.DepartTop = -1
            Me.DepartWidth = 0
            Me.DepartHeight = 0
            Me.RidgeCode = ""
            Me.DB_IconTop = -1
            Me.DB_IconLeft = -1
            Me.DB_SplitIconTop = -1
            Me.DB_SplitIconLeft = -1
            Me.StartPositionTop = -1
            Me.StartPositionLeft = -1
            Me.IsHighlight = False
        End Sub
    End Structure

    ''' <summary>
    ''' Describes one shape on the floor plan, with its PictureBox, colour and bounds.
    ''' </summary>
    Private Structure ShapeArrange_Type
        Dim RoomCode As String                  ' 配置名
        Dim Picture As PictureBox
        Dim ShapeName As String                ' 図面画像パス
        Dim ShapeColor As String                ' 図面色
        Dim IsFixedAspect As Boolean            ' 縦横比維持フラグ
        Dim Status As String                    ' 状態（画像歪み補正中時の状態を保存）
        Dim ShapeLeft As Integer           ' 位置ｘ
        Dim ShapeTop As Integer            ' 位置ｙ
        Dim ShapeWidth As Integer          ' 位置幅
        Dim ShapeHeight As Integer         ' 位置高さ

        ''' <summary>
        ''' Clear only drops the PictureBox reference and does not dispose the control;
        ''' IsFixedAspect resets to True.
        ''' </summary>
        Public Sub Clear()
            Me.RoomCode = ""
            Me.Picture = Nothing
            Me.ShapeName = ""
            Me.ShapeColor = ""
            Me.IsFixedAspect = True
            Me.Status = ""
            Me.ShapeLeft = 0
            Me.ShapeTop = 0
            Me.ShapeWidth = 0
            Me.ShapeHeight = 0
        End Sub
    End Structure
    Private Structure FilterColumn_Type
        Dim FilterInitItem() As String          ' フィルター初期項目文字列
        Dim FilterInitItemCount As Integer      ' フィルター全体文字列数
        Dim FilterInitCheck() As Boolean        ' フィルター初期文字列選択チェック
        Dim FilterItem() As String              ' フィルター項目文字列(初期項目除く)
        Dim FilterItemCount As Integer          ' フィルター全体文字列数
        Dim FilterCheck() As Boolean            ' フィルター文字列選択チェック
        Dim FilterStatus As String              ' フィルタ選択状態

        ''' <summary>
        ''' After Clear, each array holds one element at index 0 while both counts are 0, so the
        ''' arrays are never Nothing; element 0 of each string array is blank, and FilterStatus
        ''' reads "Off".
        ''' </summary>
        Public Sub Clear()
            ' フィルタ列設定初期化
            ReDim Me.FilterInitItem(0)
            Me.FilterInitItem(0) = ""
            Me.FilterInitItemCount = 0
            ReDim Me.FilterInitCheck(0)
            ReDim Me.FilterItem(0)
            Me.FilterItem(0) = ""
            Me.FilterItemCount = 0
            ReDim Me.FilterCheck(0)
            Me.FilterStatus = "Off"
        End Sub
    End Structure

    Private Structure DepartPassInfo_Type
        Dim DepartPassword As String
        Dim DepartName As String
        Dim ConfigNumnber As String
    End Structure

    ''' <summary>
    ''' Members take the values 0 to 4 in declared order, so reordering them changes any integer
    ''' value stored or compared elsewhere.
    ''' </summary>
    Public Enum OrderByIdx
        Name        ' アイウエオ順
        Kana        ' かなアイウエオ順
        Number      ' 直通番号順
        All         ' 表示選択一覧
        ListEdit    ' 個別リストメンテへの移動
    End Enum

    Private Structure PersonalList_Type
        Dim AllText As String                ' 全テキスト
        Dim RecordKey As String              ' 検索レコードキー
        Dim OptData As String                ' 任意データ
    End Structure

    ''' <summary>
    ''' Describes one list column: its sort position, source position, width, alignment and flags.
    ''' Use and ExcelFlg hold integer flags, and -1 is the value VB gives True when it is converted
    ''' to Integer.
    ''' </summary>
    Private Structure PhoneName_Type
        Dim No As Integer          ' 順番ソート用
        Dim Pos As Integer         ' 読込元順番
        Dim Use As Integer         ' 使用フラグ -1:使用する、-1以外：使用しない
        Dim Title As String        ' 名称　"" ：項目なし
        Dim Value As String
        Dim Width As Integer       ' 推奨幅(ピクセル) -1...必須
        Dim Alignment As Integer   ' 配置　-1：左寄、0:中央、1:右寄
        Dim InputFlg As Integer    ' 使用頻度
        Dim ExcelFlg As Integer    ' エクセル出力しない…-1、する..0
    End Structure

End Class
