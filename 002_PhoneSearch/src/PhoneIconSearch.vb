' Lets the user pick an icon image from a folder and use it as the mouse cursor. Get_File reads
' the .png and .jpg files of the folder named in TextDir, loads each into Iconfiles and groups
' them by the part of the file name before the first hyphen, one tab per group. Grid_Disp then
' shows the selected group's icons in GridView1. Clicking a row turns a reduced copy of that icon
' into the form's cursor and stores its full path in MainProc.iconPath, which CursorDefault clears
' again. FLoad_sw must be "On" while tabs are rebuilt so the tab change event does not redraw the
' grid midway.
Imports DevClassLib

Public Class PhoneIconSearch

    ''' <summary>
    ''' Stays "On" from construction until the end of Me_Load and around each reload;
    ''' TabControl1_SelectedIndexChanged only redraws the grid while it is "Off".
    ''' </summary>
    Dim FLoad_sw As String = "On"    'フォームロード中スイッチ On/Off
    '作業エリアサイズ
    Dim Sagyou_Height As Integer = Screen.PrimaryScreen.WorkingArea.Height
    Dim Sagyou_Width As Integer = Screen.PrimaryScreen.WorkingArea.Width
    '最小ウインドウサイズ
    Dim Form_MinHeight As Integer = 280     '最小の高さを維持
    Dim Form_MinWidth As Integer = 300      '最小の横幅を維持
    '==============================================================
    'コピー元の位置
    'クリップボード追加エリア
    Dim copyRowIndex As Integer
    Dim copyColIndex As Integer
    Dim pasteText As String
    Dim TargetRows() As Integer
    '--------------------------------------------------------------
    Dim startRowIndex As Integer
    Dim startColIndex As Integer
    Dim insertRowIndex As Integer
    Dim insertColIndex As Integer
    ''' <summary>
    ''' One entry per tab, in the same order as TabControl1's pages, listing the positions in
    ''' Iconfiles of that group's icons; Nothing when the folder has no matching files.
    ''' </summary>
    Dim IconTab() As IconTab_Type
    ''' <summary>
    ''' Number of filled entries in Iconfiles; the array itself is given one more slot than the
    ''' number of files found.
    ''' </summary>
    Dim Iconfiles_Cnt As Integer                              'アイコン総数
    Dim Iconfiles() As Iconfiles_Type
    ''' <summary>
    ''' Set by a left click on a grid row: the chosen file name and the cursor size derived from the
    ''' row's height and width columns.
    ''' </summary>
    Dim icondata As String = ""
    Dim iconHeght As Integer = 0
    Dim iconWidth As Integer = 0
    ''' <summary>
    ''' Bitmap drawn for the current custom cursor, replaced on each left click.
    ''' </summary>
    Dim iconbmp As Bitmap
    Dim iconimg As Image
    '==============================================================
    'アイコンファイル
    Private Structure Iconfiles_Type
        Public Icon As Bitmap
        Public IconFile As String
        Public IconHeight As Integer
        Public IconWidth As Integer
        Public IconGroup As String
    End Structure
    'アイコンファイル一覧タブ
    Private Structure IconTab_Type
        ''' <summary>
        ''' Indices into Iconfiles; only the first IconCnt entries are filled.
        ''' </summary>
        Public IconIndex() As Integer
        Public IconCnt As Integer
    End Structure
    '==============================================================
    '   明細フォーム　ロード処理
    '==============================================================
    Private Sub Me_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Visible = False
        ControlBox = True           ' コントロールボックスを表示
        MaximizeBox = False         ' 最大化ボタンを非表示
        MinimizeBox = True          ' 最小化ボタンを表示
        Me.Text = "アイコン選択"

        Dim strForm_SelectID As String = ""

        Dim CLS_Common As New ClassCommon
        '---------------------------------------------------------------------------------------------------------------------------------
        'フォーム初期設定
        CLS_Common.All_load(Me, Nothing, "", "", "", "", 0, 0, 0, 0, 0, 0, strForm_SelectID)
        '   初期設定
        If Me.Top = -1 And Me.Left = -1 Then    'フォームの位置が決まっていないときの初期値（通常）
            Me.Top = 2
            Me.Left = Sagyou_Width - Me.Width - 2
        End If

        '初期表示
        Frm_InitialConfig()
        Call Get_File()
        Call Grid_Disp(TabControl1.SelectedIndex, "Init")
        FLoad_sw = "Off"
        Me.Visible = True

    End Sub

    '------------------------------------------------------------------------------
    '   フォーム Unloadｲﾍﾞﾝﾄ処理
    '------------------------------------------------------------------------------
    Private Sub Me_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Resetting the cursor first also empties MainProc.iconPath, so no icon stays selected
        ' once the form is gone.
        Call CursorDefault()
        Call Local_Unload()
        '■共通処理
        '   自身がモードレスのため(モーダルのときは書き替え)
        MainProc.cPhoneIconSearch = Nothing     '100
    End Sub

    ''' <summary>
    ''' Passes the form and its title to the shared All_UNload routine; called here from FormClosed.
    ''' </summary>
    Public Sub Local_Unload()
        Dim strForm_SelectID As String = "" '             フォーム毎に書き替え
        Dim CLS_Common As New ClassCommon
        CLS_Common.All_UNload(Me, Me.Text, "", "", 0, 0, 0, 0, 0, 0, strForm_SelectID)
    End Sub

    '----------------------------------------------------------
    Private Sub PhoneIconSearch_ResizeEnd(sender As Object, e As EventArgs) Handles Me.ResizeEnd
        'フォームサイズの最小値を指定
        If Me.Height < Form_MinHeight Then
            ' The minimum is enforced only after the user finishes dragging, so the form can be
            ' smaller while resizing; the layout is then recomputed for the final size.
            Me.Height = Form_MinHeight
        End If
        If Me.Width < Form_MinWidth Then
            Me.Width = Form_MinWidth
        End If
        '初期表示
        Frm_InitialConfig()
    End Sub
    '------------------------------------------------------------------------------
    '   フォームの
    '------------------------------------------------------------------------------
    Private Sub Frm_InitialConfig()
        '------------------------------------------------------------------
        '   入力エリア
        '------------------------------------------------------------------
        Panel_Input.Top = 1
        Panel_Input.Left = 0
        Dim CLS_Common As New ClassCommon
        ' ResizeEnd also calls this method; the configured folder is set only while none is shown,
        ' so the text stays the folder the grid was loaded from.
        If TextDir.Text = "" Then TextDir.Text = CLS_Common.Get_Defalut("資料先Path") + CLS_Common.Get_Defalut("IconPath")
        TextDir.ReadOnly = True
        LblMsg.Text = ""
        '------------------------------------------------------------------
        '   明細一覧エリア
        '------------------------------------------------------------------
        Panel_List.Top = Panel_Input.Top + Panel_Input.Height + 8
        Panel_List.Left = 0
        ' Sizes follow the form: at the 280 by 300 minimum the list panel is 190 high and 295
        ' wide, and the grid is 30 narrower than the panel.
        Panel_List.Height = Me.Height - 90                      '初期起動時 421
        Panel_List.Width = Me.Width - 5                         '初期起動時 634

        TabControl1.Top = 0
        TabControl1.Left = 10

        ' The grid sits directly under the tab strip, and the strip is then widened to the grid's
        ' width so the tabs line up with it.
        GridView1.Top = TabControl1.Top + TabControl1.Height
        GridView1.Height = Panel_List.Height - GridView1.Top - 10       '初期起動時 336
        GridView1.Left = 10                                             '10
        GridView1.Width = Panel_List.Width - 30                         '初期起動時 604
        TabControl1.Width = GridView1.Width


    End Sub
    Private Sub Pf_Serch_Click(sender As Object, e As EventArgs)


        Call CursorDefault()
        ' The dialog starts at the current TextDir text, or at C:\Windows under the desktop root
        ' when the box is empty.
        Dim folderDialog = New Windows.Forms.FolderBrowserDialog
        'ボタンを押したらたときに説明文を設定する。
        folderDialog.Description = "フォルダを指定してください。"

        'デフォルトの場所を指定
        folderDialog.ShowNewFolderButton = True
        If TextDir.Text <> "" Then
            folderDialog.RootFolder = System.Environment.SpecialFolder.MyComputer
            folderDialog.SelectedPath = TextDir.Text
        Else
            folderDialog.RootFolder = System.Environment.SpecialFolder.Desktop
            folderDialog.SelectedPath = "C:\Windows"
        End If


        If folderDialog.ShowDialog(Me) = DialogResult.OK Then
            'テキストボックスに選択フォルダを表示
            TextDir.Text = folderDialog.SelectedPath
            ' FLoad_sw is raised around the reload so selecting tab 0 inside Get_File does not
            ' redraw before the new tabs are complete; "Re" keeps the existing columns.
            FLoad_sw = "On"
            Call Get_File()
            Call Grid_Disp(TabControl1.SelectedIndex, "Re")
            FLoad_sw = "Off"
        End If

    End Sub

    Private Sub TxtDir_KeyDown(sender As Object, e As KeyEventArgs) Handles TextDir.KeyDown
        Select Case e.KeyCode
            ' Enter reloads the folder in the same way as the folder dialog, with the tab event
            ' suppressed during Get_File.
            Case Keys.Enter
                FLoad_sw = "On"
                Call Get_File()
                Call Grid_Disp(TabControl1.SelectedIndex, "Re")
                FLoad_sw = "Off"
                Exit Sub
        End Select
    End Sub

    ''' <summary>
    ''' 指定したフォルダからpng, jpgファイルを取得
    ''' </summary>
    Private Sub Get_File()


        '拡張子指定 (小文字で指定)
        Dim extension As String() = {".png", ".jpg"}
        Dim di As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(TextDir.Text)

        '拡張子が指定した拡張子のいずれかで終わっているファイルを取得
        Dim files As String()
        Try
            ' The extension test is case-insensitive, so "Logo.PNG" is included; a missing folder
            ' raises DirectoryNotFoundException, an IOException, and yields an empty list.
            files = System.IO.Directory.GetFiles(TextDir.Text).Where(Function(file) extension.Contains(System.IO.Path.GetExtension(file).ToLower())).ToArray()
        Catch ex As System.IO.IOException
            files = New String() {}
        End Try

        ' Cleared first so that, when nothing is found, IconTab stays Nothing and Grid_Disp
        ' empties the tabs and the grid.
        IconTab = Nothing
        ' Sorting the paths keeps each tab's rows in file-name order, because icons are added to
        ' their groups in this order.
        Array.Sort(files)
        ReDim Iconfiles(files.Length)
        Iconfiles_Cnt = 0
        For Each fileName In files
            Dim iconFileName = System.IO.Path.GetFileName(fileName)
            Dim pos As Integer
            ' Text before the first hyphen becomes the group: "nav-home.png" goes to tab "nav",
            ' and a name without a hyphen goes to "HK".
            pos = iconFileName.IndexOf("-")
            Dim filename_wk As String
            Iconfiles(Iconfiles_Cnt).IconFile = iconFileName
            filename_wk = TextDir.Text + "/" + Iconfiles(Iconfiles_Cnt).IconFile
            If Trim(filename_wk) <> "" Then
                ' Each image is loaded fully into memory now; the grid cells and the size columns
                ' show these copies.
                Iconfiles(Iconfiles_Cnt).Icon = CreateImage(filename_wk)
            End If
            Iconfiles(Iconfiles_Cnt).IconHeight = Iconfiles(Iconfiles_Cnt).Icon.Height
            Iconfiles(Iconfiles_Cnt).IconWidth = Iconfiles(Iconfiles_Cnt).Icon.Width
            If pos >= 0 Then
                Iconfiles(Iconfiles_Cnt).IconGroup = Iconfiles(Iconfiles_Cnt).IconFile.Substring(0, pos)
            Else
                Iconfiles(Iconfiles_Cnt).IconGroup = "HK"
            End If
            Iconfiles_Cnt += 1
        Next
        'タブ切り替え
        If Iconfiles_Cnt <> 0 Then
            Dim AllIconGroupName(Iconfiles_Cnt - 1) As String
            For ii = 0 To Iconfiles_Cnt - 1
                AllIconGroupName(ii) = Iconfiles(ii).IconGroup
            Next
            Dim IconGroupNames As String()
            ' Distinct then sort gives one tab per group in alphabetical order; index jj of
            ' IconGroupNames, IconTab and the tab pages all refer to the same group.
            IconGroupNames = AllIconGroupName.Distinct().ToArray
            Array.Sort(IconGroupNames)

            ReDim IconTab(IconGroupNames.Length)
            For jj = 0 To IconGroupNames.Length - 1
                ' Each group's index array is sized for the case where every icon falls into that
                ' group.
                ReDim IconTab(jj).IconIndex(Iconfiles_Cnt)
                IconTab(jj).IconCnt = 0
            Next
            For ii = 0 To Iconfiles_Cnt - 1
                For jj = 0 To IconGroupNames.Length - 1
                    ' Group names are distinct, so Exit For at the first match puts each icon in
                    ' exactly one group.
                    If Iconfiles(ii).IconGroup = IconGroupNames(jj) Then
                        IconTab(jj).IconIndex(IconTab(jj).IconCnt) = ii
                        IconTab(jj).IconCnt += 1
                        Exit For
                    End If
                Next
            Next

            ' Pages are rebuilt from scratch; these changes and selecting page 0 can raise
            ' SelectedIndexChanged, which callers hold back through FLoad_sw.
            TabControl1.TabPages.Clear()
            For ii = 0 To IconGroupNames.Length - 1
                TabControl1.TabPages.Add("")
            Next

            For ii = 0 To IconGroupNames.Length - 1
                TabControl1.TabPages(ii).Text = IconGroupNames(ii)
            Next
            TabControl1.SelectedIndex = 0
        End If


    End Sub

    ''' <summary>
    ''' Copies the decoded image into a new Bitmap while the stream is open, so the returned image
    ''' no longer depends on the stream and the file is closed when the method returns.
    ''' </summary>
    Public Shared Function CreateImage(ByVal filename As String) As Image
        Using fs As New System.IO.FileStream(filename, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Using srcImage As Image = Image.FromStream(fs)
                Return New Bitmap(srcImage)
            End Using
        End Using
    End Function

    ''' <summary>
    ''' アイコン一覧の表示
    ''' </summary>
    ''' <param name="tabIdx">一覧タブインデックス</param>
    ''' <param name="mode">新規検索 = Init (フィルタ無効)</param>
    ''' <remarks></remarks>
    Private Sub Grid_Disp(ByVal tabIdx As Integer, Optional ByVal mode As String = "")

        Dim ii As Integer
        Dim jj As Integer
        Dim itemIDX As Integer
        ' "Init" builds the four columns; any other mode keeps them and only refills the rows.
        If mode = "Init" Then
            'イメージカラム対応
            Dim ImageColumn_cell As New DataGridViewImageColumn
            'NULL値は null で表す      
            ImageColumn_cell.DefaultCellStyle.NullValue = Nothing
            ImageColumn_cell.Name = "Image"

            ' セルの内容に合わせてサイズ調整する
            ImageColumn_cell.ValuesAreIcons = False
            ImageColumn_cell.ImageLayout = DataGridViewImageCellLayout.Zoom

            'データグリッド表示以前の設定
            GridView1.AllowUserToDeleteRows = False     '行削除の許可
            GridView1.AllowUserToAddRows = False        '行追加の許可
            GridView1.AllowUserToResizeRows = False     '行サイズ変更の禁止
            GridView1.AllowUserToResizeColumns = False  '列サイズ変更の禁止
            GridView1.Font = New Font("Meiryo UI", 9.75)            'グリッドのフォント指定

            'データグリッドヘッダ
            GridView1.Columns.Clear()                   '既存定義のクリア
            GridView1.Rows.Clear()                      '行クリア
            GridView1.EnableHeadersVisualStyles = False 'ヘッダの背景色有効
            GridView1.MultiSelect = False               '複数行選択の禁止
            ' ColumnCount creates four text columns; the first is then replaced by the image
            ' column so icons are drawn scaled to fit the 150-wide, 30-high cells.
            GridView1.ColumnCount = 4                   '列数
            GridView1.RowHeadersVisible = False         '行ヘッダ非表示
            GridView1.RowTemplate.Height = 30           'データライン幅
            'ヘッダセンタリング
            GridView1.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

            GridView1.Columns.RemoveAt(0)
            GridView1.Columns.Insert(0, ImageColumn_cell)

            For ii = 0 To GridView1.ColumnCount - 1     '列指定
                Select Case ii
                    Case 0
                        GridView1.Columns(ii).HeaderText = "アイコン"
                        GridView1.Columns(ii).Width = 150
                        GridView1.Columns(ii).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                        GridView1.Columns(ii).ReadOnly = True

                    Case 1
                        GridView1.Columns(ii).HeaderText = "ファイル名"
                        GridView1.Columns(ii).Width = 300
                        GridView1.Columns(ii).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                        GridView1.Columns(ii).ReadOnly = True

                    Case 2
                        GridView1.Columns(ii).HeaderText = "アイコン      高さ"
                        GridView1.Columns(ii).Width = 75
                        GridView1.Columns(ii).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                        GridView1.Columns(ii).ReadOnly = True
                    Case 3
                        GridView1.Columns(ii).HeaderText = "アイコン      横幅"
                        GridView1.Columns(ii).Width = 75
                        GridView1.Columns(ii).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                        GridView1.Columns(ii).ReadOnly = True
                End Select
            Next
        End If
        ' With no matching files the tabs and rows are cleared and tabIdx is not used.
        If IconTab Is Nothing Then
            TabControl1.TabPages.Clear()
            GridView1.RowCount = 0
            Exit Sub
        End If

        ' The grid gets one row per icon of the selected group; a group holding Iconfiles entries
        ' 0, 4 and 7 fills rows 0 to 2 from those entries.
        GridView1.RowCount = IconTab(tabIdx).IconCnt
        ii = 0
        For jj = 0 To IconTab(tabIdx).IconCnt - 1
            itemIDX = IconTab(tabIdx).IconIndex(jj)
            GridView1.Item(0, ii).Value = Iconfiles(itemIDX).Icon
            GridView1.Item(1, ii).Value = Iconfiles(itemIDX).IconFile
            GridView1.Item(2, ii).Value = Iconfiles(itemIDX).IconHeight
            GridView1.Item(3, ii).Value = Iconfiles(itemIDX).IconWidth
            ii += 1
        Next
        'データ選択状態を解除する
        GridView1.CurrentCell = Nothing

    End Sub

    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        ' Only user tab changes redraw the grid, and switching tabs also drops any icon cursor.
        If FLoad_sw = "Off" Then
            Call CursorDefault()
            Call Grid_Disp(TabControl1.SelectedIndex, "Re")
        End If
    End Sub

    '------------------------------------------------------------------------------
    'データグリッドの列ヘッダをクリックした場合
    '------------------------------------------------------------------------------
    Private Sub GridView1_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles GridView1.ColumnHeaderMouseClick
        'データ選択状態を解除する
        GridView1.CurrentCell = Nothing
    End Sub

    ''' <summary>
    ''' 数値ソート対応
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub GridView1_SortCompare(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewSortCompareEventArgs) Handles GridView1.SortCompare
        ' Height and width columns compare as numbers, so 20 sorts before 100; columns 0 and 1
        ' keep the grid's default comparison. The sign of the difference decides the order.
        If e.Column.Index >= 2 Then
            e.SortResult = CInt(e.CellValue1) - CInt(e.CellValue2)
            e.Handled = True
        End If
    End Sub
    '------------------------------------------------------------------------------
    '   マウス左クリックにて、クリックしたアイコンをカーソルにする
    '   マウス右クリックにて、カーソルを元に戻す
    '------------------------------------------------------------------------------
    Private Sub GridView1_CellMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles GridView1.CellMouseDown
        Select Case e.Button
            Case System.Windows.Forms.MouseButtons.Left
                If e.RowIndex < 0 Then
                    Exit Sub
                End If

                icondata = CType(GridView1.Item(1, e.RowIndex).Value, String)
                ' The cursor is about 1/1.8 of the icon's size, truncated: a 64 by 64 icon gives
                ' Fix(35.56) = 35, a 35 by 35 cursor.
                iconHeght = CInt(Fix(Val(GridView1.Item(2, e.RowIndex).Value) / 1.8))
                iconWidth = CInt(Fix(Val(GridView1.Item(3, e.RowIndex).Value) / 1.8))
                ' The full path is published to MainProc.iconPath; CellMouseMove drops the custom
                ' cursor whenever that value is blank.
                MainProc.iconPath = TextDir.Text + "\" + icondata

                iconbmp = New Bitmap(iconWidth, iconHeght)
                Dim g As Graphics = Graphics.FromImage(iconbmp)
                ' The file is read again rather than taken from the grid cell, then drawn with
                ' bicubic interpolation into the smaller bitmap.
                iconimg = CreateImage(TextDir.Text + "\" + icondata)
                g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                g.DrawImage(iconimg, New Rectangle(0, 0, iconWidth, iconHeght), New Rectangle(0, 0, iconimg.Width, iconimg.Height), GraphicsUnit.Pixel)
                g.Dispose()
                iconimg.Dispose()
                ' GetHicon turns the scaled bitmap into the form's cursor, and the message tells
                ' the user that a right click restores the default.
                Me.Cursor = New Cursor(iconbmp.GetHicon)
                LblMsg.Text = "※プロットを中断してカーソルを元に戻すには右クリックしてください。"
            Case System.Windows.Forms.MouseButtons.Right
                ' A right click anywhere on the grid cancels the icon cursor, even outside a row.
                Call CursorDefault()
                Exit Sub
        End Select
    End Sub
    '------------------------------------------------------------------------------
    '   マウス移動イベント
    '------------------------------------------------------------------------------
    Private Sub GridView1_CellMouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles GridView1.CellMouseMove
        ' Keeps the cursor in step with MainProc.iconPath: once it is blank, moving over the grid
        ' removes any custom cursor and the hint text.
        If Trim(MainProc.iconPath) = "" Then
            Me.Cursor = Cursors.Default
            Cursor.Current = Cursors.Default
            LblMsg.Text = ""
        End If
    End Sub

    Private Sub PhoneIconSearch_MouseClick(sender As Object, e As MouseEventArgs) Handles Me.MouseClick
        ' A click on the form outside the grid also cancels the icon cursor.
        Call CursorDefault()
    End Sub

    Private Sub CursorDefault()
        ' Clearing iconPath first is what CellMouseMove checks to know that no icon is selected.
        MainProc.iconPath = ""
        Me.Cursor = Cursors.Default
        Cursor.Current = Cursors.Default
        LblMsg.Text = ""
    End Sub
End Class
