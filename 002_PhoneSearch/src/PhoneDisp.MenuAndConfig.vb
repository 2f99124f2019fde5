' Drives the phone list form's grid: context-menu actions, how mouse clicks select rows, row
' numbers in the row header, numeric sorting, loading settings with defaults, and reloading
' records into occupation tabs. A menu click works out one row index from the current selection,
' then passes it with a mode string to the detail, edit and personal-list methods. GetConfig fills
' PhoneDispConfig, the PhoneName column table and PhoneCols, which the grid methods read later.
' MouseDown and MouseUp share state through the grid's Tag and RowsAtPress, so MouseUp relies on
' MouseDown having run for the same click. Option Strict Off lets the mouse handlers call members
' on sender without a cast.
Option Strict Off
Option Explicit On

Imports System.Drawing.Drawing2D

Partial Public Class PhoneDisp
    Inherits System.Windows.Forms.Form

#Region "メニュークリック時"
    '**********************************************************************************
    '処理概要：メニュークリック時
    '**********************************************************************************
    Private Sub MenuPhone_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles MenuPhone.ItemClicked
        ' An unset menu Tag is replaced with an empty string, so the Tag is never Nothing after
        ' the first click.
        If MenuPhone.Tag Is Nothing Then
            MenuPhone.Tag = ""
        End If
        ' Stays -1 when no row can be found and is passed on unchanged to the called methods.
        Dim selRowIndex As Integer = -1

        Dim CLickItem_TEXT As String

        ' With no current row, the row of the first selected cell is used instead; if no cell is
        ' selected, SelectedCells(0) throws, the error is swallowed, and the index stays -1.
        If GridPhone.CurrentRow Is Nothing Then
            Try
                selRowIndex = GridPhone.SelectedCells(0).RowIndex
            Catch ex As Exception

            End Try
        ElseIf GridPhone.SelectedRows.Count > 0 Then
            ' The current row wins over any other selected row, and if there is a current row but
            ' no whole row selected, the index stays -1.
            selRowIndex = GridPhone.CurrentRow.Cells(0).RowIndex
        End If
        CLickItem_TEXT = e.ClickedItem.Text 'クリックされたアイテムを取得

        ' The menu is hidden first, so it is not left open behind the message boxes or the input
        ' dialogs that follow.
        MenuPhone.Hide()

        ' Items are chosen by their visible text, so the menu item captions must match these
        ' literals exactly.
        Select Case CLickItem_TEXT
            Case "詳細入力"
                ' The question shows the row one-based: a selRowIndex of 4 is shown as row 5.
                ' Answering No cancels the whole action.
                If GridPhone.SelectedRows.Count > 1 Then
                    If MessageBox.Show("複数のレコードが選択されています。" & 1 + selRowIndex & "行目を編集しますか？" _
                                       , CLickItem_TEXT, MessageBoxButtons.YesNo, MessageBoxIcon.Question) _
                                       = DialogResult.No Then Exit Sub
                End If
                ' The mode strings "Upd", "Add", "RefAdd" and "Del" tell Phone_DetailInputStart
                ' which action to run on the row.
                Phone_DetailInputStart(selRowIndex, "Upd")
            Case "全項目入力"
                If GridPhone.SelectedRows.Count > 1 Then
                    If MessageBox.Show("複数のレコードが選択されています。" & 1 + selRowIndex & "行目を編集しますか？" _
                                       , CLickItem_TEXT, MessageBoxButtons.YesNo, MessageBoxIcon.Question) _
                                       = DialogResult.No Then Exit Sub
                End If

                Phone_RecordEditStart(selRowIndex)

            Case "レコード追加"
                ' Adding needs no chosen row, so no multi-selection question is asked.
                Phone_DetailInputStart(selRowIndex, "Add")

            Case "レコード参照追加"
                If GridPhone.SelectedRows.Count > 1 Then
                    If MessageBox.Show("複数のレコードが選択されています。" & 1 + selRowIndex & "行目を参照しますか？" _
                                       , CLickItem_TEXT, MessageBoxButtons.YesNo, MessageBoxIcon.Question) _
                                       = DialogResult.No Then Exit Sub
                End If
                Phone_DetailInputStart(selRowIndex, "RefAdd")

            Case "レコード削除"
                ' Unlike editing, deletion does not offer to carry on with one row; a multi-row
                ' selection is refused.
                If GridPhone.SelectedRows.Count > 1 Then
                    MessageBox.Show("複数のレコードが選択されています。単独で選択してください。" _
                                       , CLickItem_TEXT, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                Phone_DetailInputStart(selRowIndex, "Del")

            Case "再表示"
                ' The wait cursor is shown only for this reload; 一覧再表示 reloads without it.
                Cursor.Current = Cursors.WaitCursor
                PhoneRec_Disp("Redisp")
                Cursor.Current = Cursors.Default
            Case "一覧再表示"
                ' Clearing the sort glyph takes the arrow off the header, since the reload no
                ' longer shows the old sort order.
                If GridPhone.SortedColumn IsNot Nothing Then
                    GridPhone.SortedColumn.HeaderCell.SortGlyphDirection = SortOrder.None
                End If
                PhoneRec_Disp("Redisp")
            Case Else
                ' Any other item is treated as a personal or special list entry whose caption
                ' carries the list's number.
                If CLickItem_TEXT.StartsWith("パーソナルに追加") OrElse CLickItem_TEXT.StartsWith("スペシャルに追加") Then
                    'ここにパーソナル処理
                    Dim add_personalid As Integer = 0
                    Try
                        ' Skips the first nine characters, takes the text before the first ":",
                        ' and subtracts one after Val. For example, a remainder of "3:xyz" gives
                        ' 2. A non-numeric part gives -1, and a caption too short for Substring
                        ' leaves 0.
                        add_personalid = Val(GetTargetSplitData(0, CLickItem_TEXT.Substring(9), ":")) - 1
                    Catch ex As Exception

                    End Try
                    Dim add_spclcode As String = ""
                    ' Special lists get the code "スペシャル"; personal lists keep an empty code.
                    If CLickItem_TEXT.StartsWith("スペシャルに追加") Then
                        add_spclcode = "スペシャル"
                    Else
                        ' If the personal list on screen belongs to someone other than R_UserCode:
                        ' Yes switches it to the current user and lets the UI update with
                        ' DoEvents, No adds to the list shown, and Cancel stops.
                        If cPhonePersonal IsNot Nothing AndAlso cPhonePersonal.PersonalID <> R_UserCode Then
                            Select Case MessageBox.Show("現在の利用者(" & R_UserCode & ")とは異なるパーソナル一覧を表示中です。" & vbCrLf _
                                                & "パーソナル一覧を現在の利用者に切り替えますか？", CLickItem_TEXT, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                                Case DialogResult.Yes
                                    PersonalList_Show("", "")
                                    Application.DoEvents()
                                Case DialogResult.No
                                Case DialogResult.Cancel
                                    Exit Sub

                            End Select

                        End If

                    End If

                    ' The target list is loaded before any row is added to it.
                    PersonalList_Load(add_personalid, add_spclcode)
                    ' Only rows that are both selected and visible are added, so rows hidden by a
                    ' filter are skipped even when selected.
                    For r As Integer = 0 To GridPhone.RowCount - 1
                        If GridPhone.Rows(r).Selected AndAlso GridPhone.Rows(r).Visible Then
                            ' Result 0 reloads the list so the next add sees the new entry. Result
                            ' 1 stops adding the remaining rows. Results 2 and 3 skip to the next
                            ' row.
                            Select Case PersonalList_Add(r, add_personalid, add_spclcode)
                                Case 0
                                    PersonalList_Load(add_personalid, add_spclcode)
                                Case 1
                                    Exit For
                                Case 2
                                    'ユーザコード不明
                                Case 3
                                    'パーソナル不明
                            End Select
                        End If
                    Next

                End If

        End Select

    End Sub
#End Region

#Region "列ヘッダー選択時"
    '**********************************************************************************
    '処理概要：MeisaiGridView列ヘッダー選択時
    '            
    '**********************************************************************************
    Private Sub MeisaiGridView_ColumnHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles GridPhone.ColumnHeaderMouseClick
        '先頭セルを選択
        GridPhone.CurrentCell = Nothing
    End Sub
#End Region

#Region "小分け情報最初の要素を取得"
    ''' <summary>
    ''' Reads the text as key/value pairs: even items are keys and each following item is its value.
    ''' Keys match case-insensitively, and the first match wins. For example, "a|1|B|2" with key "b"
    ''' gives "2". A trailing unpaired item is ignored, and "" is returned when nothing matches.
    ''' </summary>
    Private Function GetTargetSplitData(targetKey As String, srcString As String, Optional delimiter As String = "|") As String
        Dim retValue As String = ""
        Dim splitData() As String = srcString.Split(delimiter)
        Dim RecCount As Integer = splitData.Length \ 2
        If RecCount > 0 Then
            For i As Integer = 0 To RecCount - 1
                If splitData(i * 2).ToLower = targetKey.ToLower Then
                    retValue = splitData(i * 2 + 1)
                    Exit For
                End If

            Next
        End If

        Return retValue
    End Function

    ''' <summary>
    ''' Returns the item at a zero-based position, or "" when the index is past the end. A negative
    ''' index or a Nothing source raises an error that is caught, which also returns "".
    ''' </summary>
    Private Function GetTargetSplitData(targetIndex As Integer, srcString As String, Optional delimiter As String = "|") As String
        Dim retValue As String = ""
        Try

            Dim splitData() As String = srcString.Split(delimiter)
            Dim RecCount As Integer = splitData.Length
            If targetIndex < RecCount Then
                retValue = splitData(targetIndex)
            End If
        Catch ex As Exception

        End Try

        Return retValue
    End Function
#End Region

#Region "MeisaiGridView_MouseDown(マウスボタン押下)時"
    ''' <summary>
    ''' Snapshot of the selected rows, taken when a press lands on a row that is already selected;
    ''' the right-button MouseUp selects them again.
    ''' </summary>
    Private RowsAtPress() As DataGridViewRow                                            ' 選択行を押下した時の選択行（右クリックはMouseUpで選択し直す）
    '**********************************************************************************
    '処理概要：MeisaiGridView_MouseDown(マウスボタン押下)時
    '            
    '**********************************************************************************
    Private Sub MeisaiGridView_MouseDown(sender As Object, e As MouseEventArgs) Handles GridPhone.MouseDown
        ' sender is the grid; the call is late-bound, which Option Strict Off allows.
        Dim hitInfo As Object = sender.HitTest(e.X, e.Y)
        ' Cleared on every press, so MouseUp acts only when this press hit a row that was already
        ' selected.
        sender.Tag = Nothing

        ' Only hits on a row header or a cell count; presses on column headers or empty space
        ' leave Tag as Nothing.
        If hitInfo.Type = DataGridViewHitTestType.RowHeader OrElse _
            hitInfo.Type = DataGridViewHitTestType.Cell Then

            If sender.Rows(hitInfo.RowIndex).Selected Then
                sender.Tag = hitInfo.RowIndex
                RowsAtPress = GridPhone.SelectedRows.Cast(Of DataGridViewRow).ToArray()
            End If

        End If

    End Sub
#End Region

#Region "MeisaiGridView_MouseUp(マウスボタン押下)時"
    '**********************************************************************************
    '処理概要：MeisaiGridView_MouseUp(マウスボタン押下)時
    '            メニュー表示の場合のみ、選択行を解除する（既存の処理の場合選択されるため）
    '**********************************************************************************
    Private Sub MeisaiGridView_MouseUp(sender As Object, e As MouseEventArgs) Handles GridPhone.MouseUp
        ' Tag holds an Integer row index only when MouseDown stored one for this click.
        If TypeOf (sender.Tag) Is Integer Then
            ' A right click keeps the selection so the context menu acts on it (under Mono the press
            ' selected only its row, so the rows selected at the press are selected again). Any other
            ' click on an already selected row deselects it, so clicking a selected row toggles it off.
            If e.Button = MouseButtons.Right Then
                Array.ForEach(RowsAtPress, Sub(r) r.Selected = True)
            Else
                sender.Rows(CInt(sender.Tag)).Selected = False
                GridPhone.CurrentCell = Nothing
            End If
        End If

    End Sub
#End Region

#Region "MeisaiGridView行描画時"
    '**********************************************************************************
    '処理概要：MeisaiGridView行描画時
    '**********************************************************************************
    Private Sub MeisaiGridView_RowPostPaint(sender As Object, e As DataGridViewRowPostPaintEventArgs) Handles GridPhone.RowPostPaint
        '行番号を描画する範囲を決定する
        Dim PaintFlg As TextFormatFlags

        '右詰め｜縦中央に文字列を描画
        PaintFlg = TextFormatFlags.Right Or TextFormatFlags.VerticalCenter
        ' The box spans the row header minus 4 pixels, so the right-aligned number keeps a small
        ' gap from the header's right edge. The font and color fall back to the grid's own when
        ' the row style leaves them unset.
        Dim headerBounds As New Rectangle(e.RowBounds.Location.X, e.RowBounds.Location.Y, GridPhone.RowHeadersWidth - 4, e.RowBounds.Height)


        '行番号を描画する
        TextRenderer.DrawText(e.Graphics, (e.RowIndex + 1).ToString(),
        If(e.InheritedRowStyle.Font, CType(sender, DataGridView).Font), headerBounds, If(e.InheritedRowStyle.ForeColor.IsEmpty, CType(sender, DataGridView).ForeColor, e.InheritedRowStyle.ForeColor),
        PaintFlg)
    End Sub
#End Region

#Region "MeisaiGridViewソート直前"
    '**********************************************************************************
    '処理概要：MeisaiGridView_SortCompare
    '**********************************************************************************
    Private Sub MeisaiGridView_SortCompare(sender As Object, e As DataGridViewSortCompareEventArgs) Handles GridPhone.SortCompare

        ' Only right-aligned columns are compared as numbers; all other columns keep the grid's
        ' default text comparison. Val turns text such as "12" and "9" into 12 and 9, so 9 sorts
        ' first. Blank or non-numeric text counts as 0.
        If GridPhone.Columns(e.Column.Index).DefaultCellStyle.Alignment =
DataGridViewContentAlignment.MiddleRight Then

            '整数に変換して比較する
            e.SortResult = Val(Convert.ToString(e.CellValue1)).CompareTo(Val(Convert.ToString(e.CellValue2)))
            ' Handled tells the grid to use this result instead of its own comparison.
            e.Handled = True

        End If
    End Sub
#End Region

#Region "MeisaiGrid_Sort"
    Private Sub GridPhone_Sorted(sender As Object, e As EventArgs) Handles GridPhone.Sorted
        ' Row order changes after a sort, so the background colors are applied again.
        MeisaiGrid_SetBackColor()

    End Sub
#End Region

#Region "コンフィグデータ取得"
    ''' <summary>
    ''' Select_Config_PhoneDisp must run first, because it fills PhoneDispConfig and its defaults
    ''' before the fields below are read.
    ''' </summary>
    Private Sub GetConfig()
        PhoneTabName = "検索結果"
        Select_Config_PhoneDisp()
        ' Row height, font, and minimum form size come from yobi2 to yobi6. When values are
        ' missing, the defaults are 21, MS Gothic, 9.75, 280 and 600.
        MeisaiGrid_RowHeight = Val(PhoneDispConfig.M90_yobi2)
        MeisaiGrid_FontName = PhoneDispConfig.M90_yobi3
        MeisaiGrid_FontSize = Val(PhoneDispConfig.M90_yobi4)
        Form_MinHeight = Val(PhoneDispConfig.M90_yobi5)
        Form_MinWidth = Val(PhoneDispConfig.M90_yobi6)

        ' The key-search settings and the ten sort strings are copied only when cPhoneKeySearch
        ' exists; otherwise every sort string is blanked.
        If cPhoneKeySearch IsNot Nothing Then
            Select_Config_Phone()
            For i As Integer = 0 To 9
                OrderByString(i) = cPhoneKeySearch.OrderByString(i)
            Next
        Else
            For i As Integer = 0 To 9
                OrderByString(i) = ""
            Next
        End If
    End Sub

    ''' <summary>
    ''' Loads the "PhoneDisp" record with select mode 15, filling in defaults for missing values,
    ''' then loads the "PhoneName" column records with mode 14 into the PhoneName table.
    ''' </summary>
    Private Sub Select_Config_PhoneDisp(Optional w_diviceChange As String = "")
        Dim ConfigCls As DevClassLib.ClassConfig = New DevClassLib.ClassConfig()
        Dim pn As Integer
        ConfigCls.KeyD_Config.M90_configname = "PhoneDisp"

        ' "NG" means no record was found; the config is cleared, and the defaults below fill it
        ' in.
        If ConfigCls.ConfigSelect(15, ConfigCls.KeyD_Config, w_diviceChange) = "NG" Then
            ConfigCls.ConfigClear(PhoneDispConfig)
        Else
            '取得データを戻り値にセット
            PhoneDispConfig = ConfigCls.Get_Back_Config(0)
        End If

        With PhoneDispConfig
            If .M90_yobi1.Trim = "" Then .M90_yobi1 = "0"
            ' Non-numeric or negative values are replaced with the default; zero is kept.
            If Not IsNumeric(.M90_yobi2) OrElse Val(.M90_yobi2) < 0 Then
                .M90_yobi2 = "21"
            End If
            If .M90_yobi3.Trim = "" Then .M90_yobi3 = "MS Gothic"
            If Not IsNumeric(.M90_yobi4) OrElse Val(.M90_yobi4) < 0 Then
                .M90_yobi4 = "9.75"
            End If
            If Not IsNumeric(.M90_yobi5) OrElse Val(.M90_yobi5) < 0 Then
                .M90_yobi5 = "280"
            End If
            If Not IsNumeric(.M90_yobi6) OrElse Val(.M90_yobi6) < 0 Then
                .M90_yobi6 = "600"
            End If
            If .M90_yobi7.Trim = "" Then .M90_yobi7 = "電話|FAX|FAX回線|携帯|PHS|現PHS|IP|固定IP電話|IP電話|固定アナログ|固定|アナログ|スマホ|社給スマホ|社給携帯|社給|直通電話|直通|日病モバイル|peltevex|モバイル"
            ' The "|"-separated text is split into one entry per phone type; the occupation list
            ' at yobi10 is split the same way.
            PhoneTypeList = .M90_yobi7.Trim().Split("|")
            If .M90_yobi8.Trim = "" Then .M90_yobi8 = "#F0FFFF"
            ' FromHtml reads the "#RRGGBB" text as a color.
            Color_Back1 = System.Drawing.ColorTranslator.FromHtml(.M90_yobi8.Trim)
            If .M90_yobi9.Trim = "" Then .M90_yobi9 = "#C0FFFF"
            Color_Back2 = System.Drawing.ColorTranslator.FromHtml(.M90_yobi9.Trim)
            If .M90_yobi10.Trim = "" Then .M90_yobi10 = "医師|看護師|コメデ|コメディカル|事務|薬剤師|健診|SE"
            OccupationList = .M90_yobi10.Trim().Split("|")
        End With

        ' pn stays 0 when the PhoneName lookup returns "NG".
        pn = 0
        ConfigCls.KeyD_Config.M90_configname = "PhoneName"
        If ConfigCls.ConfigSelect(14, ConfigCls.KeyD_Config, "") <> "NG" Then
            pn = ConfigCls.GetRecordCount()

            ' When pn is 0, ReDim to -1 gives an empty array, and neither loop runs.
            ReDim PhoneNameConfig(pn - 1)

            For ii As Integer = 0 To pn - 1
                '取得データを戻り値にセット
                PhoneNameConfig(ii) = ConfigCls.Get_Back_Config(ii)
            Next


        End If

        PhoneName_Cnt = pn

        ReDim PhoneName(PhoneName_Cnt - 1)
        For ii As Integer = 0 To PhoneName_Cnt - 1
            ' Convert.ToInt32 is strict, while the Val calls below give 0 for bad text. Position
            ' 999 marks a column as unused (Use 0). Every column gets ExcelFlg 1 and InputFlg 0.
            PhoneName(ii).No = Convert.ToInt32(PhoneNameConfig(ii).M90_number)
            PhoneName(ii).Value = PhoneNameConfig(ii).M90_value.Trim
            PhoneName(ii).Title = PhoneNameConfig(ii).M90_yobi1.Trim
            PhoneName(ii).Width = Val(PhoneNameConfig(ii).M90_yobi2)
            PhoneName(ii).Pos = Val(PhoneNameConfig(ii).M90_yobi10)
            PhoneName(ii).Use = If(PhoneName(ii).Pos = 999, 0, 1)
            PhoneName(ii).Alignment = Val(PhoneNameConfig(ii).M90_yobi4)
            PhoneName(ii).ExcelFlg = 1
            PhoneName(ii).InputFlg = 0
        Next
        ' Must run after the PhoneName table is filled, since it reads the positions.
        PhoneCols = GetUseCols()
        ConfigCls = Nothing

    End Sub

    '----------------------------------------------------
    'キー情報
    '----------------------------------------------------
    Private Sub Select_Config_Phone()

        ' Comes from cPhoneKeySearch, which GetConfig has checked is not Nothing.
        PhoneKeySearchConfig = cPhoneKeySearch.PhoneKeySearchConfig

        With PhoneKeySearchConfig
            If .M90_yobi8.Trim = "" Then .M90_yobi8 = ""
            AdminPassword = .M90_yobi8.Trim
            ' An empty admin password sets Authenticated at once; otherwise Authenticated is left
            ' as it is here.
            If AdminPassword = "" Then
                Authenticated = True
            End If
            ' The default icon folder is relative, and the image file names default one by one
            ' when blank.
            If .M90_yobi10.Trim = "" Then .M90_yobi10 = "..\..\..\..\DevArrangeJpeg\" & "アイコン(電話ちゃん)" & "\"
            If .M90_yobi13.Trim = "" Then .M90_yobi13 = "医者(電話ちゃん).png"
            If .M90_yobi14.Trim = "" Then .M90_yobi14 = "看護師(電話ちゃん).png"
            If .M90_yobi15.Trim = "" Then .M90_yobi15 = "コメデカル(電話ちゃん).png"
            If .M90_yobi16.Trim = "" Then .M90_yobi16 = "事務(電話ちゃん).png"
            If .M90_yobi22.Trim = "" Then .M90_yobi22 = "Excel出力(電話ちゃん).png"
            ' These defaults stay as "|"-separated text in SyuruiDispName and MaskStatus; they are
            ' not split here.
            If .M90_yobi40.Trim = "" Then .M90_yobi40 = "PHS|社給携帯|IP|アナログ|日病モバイル"
            SyuruiDispName = .M90_yobi40.Trim
            If .M90_yobi41.Trim = "" Then .M90_yobi41 = "使用中|公開"
            MaskStatus = .M90_yobi41.Trim
        End With

    End Sub

    ''' <summary>
    ''' Returns the highest position among used columns, capped at 654. For example, positions 3, 7
    ''' and 999 (unused) give 7. With no used columns it returns 0.
    ''' </summary>
    Private Function GetUseCols() As Integer
        Dim cols As Integer = 0
        For i As Integer = 0 To PhoneName_Cnt - 1
            If PhoneName(i).Use = 1 AndAlso PhoneName(i).Pos > cols Then
                cols = PhoneName(i).Pos
            End If
        Next
        If cols > 654 Then
            cols = 654
        End If
        Return cols
    End Function

#End Region

#Region "電話レコード一覧"
    ''' <summary>
    ''' Order matters: records are read, the grid is set up only in "Init" mode, the tabs are
    ''' rebuilt from the records, and the grid is filled. The row count is taken before
    ''' PhoneRec_Filter runs.
    ''' </summary>
    Private Sub PhoneRec_Disp(Optional mode As String = "")
        PhoneRec_Read()
        If mode = "Init" Then
            MeisaiGrid_Init()
        End If
        Init_TabName()
        MeisaiGrid_Disp_Multi()
        LblCount.Tag = GridPhone.RowCount
        ' Tag keeps the raw count, and Text shows it with a suffix; for example, 42 becomes "42件".
        LblCount.Text = LblCount.Tag.ToString + "件"
        PhoneRec_Filter()

    End Sub
    Private Sub Init_TabName()
        Try
            ' Only the "フロア_部門" display type builds occupation tabs; other types leave the tabs as
            ' they are.
            Select Case R_DispType
                Case "フロア_部門"
                    PnlButton.Hide()
                    TabMain.TabPages(0).Text = "全職種"
                    ' A reload builds the occupation tabs again, so those of the last load are removed first.
                    TabMain.SelectedIndex = 0
                    While TabMain.TabPages.Count > 1
                        TabMain.TabPages.RemoveAt(1)
                    End While
                    ' One name per record. With no records, 0 To -1 gives an empty array. Distinct
                    ' and Sort then give one tab per occupation in sorted order.
                    Dim tabnames(0 To PhoneRec_Cnt - 1) As String
                    For i As Integer = 0 To PhoneRec_Cnt - 1
                        tabnames(i) = PhoneRec(i).M01_Occupation.Trim
                    Next
                    tabnames = tabnames.Distinct.ToArray
                    Array.Sort(tabnames)
                    For i As Integer = 0 To tabnames.Length - 1
                        TabMain.TabPages.Add(tabnames(i))
                    Next

                    ' A blank occupation name gives a tab with no title. It is removed and
                    ' replaced by a tab titled TV_Space at the end of the list.
                    Dim blankTabIndex As Integer = -1
                    For i As Integer = 1 To TabMain.TabPages.Count - 1
                        If TabMain.TabPages(i).Text = "" Then
                            blankTabIndex = i
                            Exit For
                        End If
                    Next
                    If blankTabIndex <> -1 Then
                        TabMain.TabPages.RemoveAt(blankTabIndex)
                        TabMain.TabPages.Add(TV_Space)
                    End If

            End Select


        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Clears the selection, then selects the first grid row whose record has the given key,
    ''' scrolling to it if it is visible but off-screen. Only the first match is selected, and
    ''' errors are swallowed.
    ''' </summary>
    Private Sub PhoneRec_Hilight(targetCode As String)
        Try
            GridPhone.ClearSelection()
            Dim pn As Integer
            For i As Integer = 0 To GridPhone.RowCount - 1
                ' The record-index column sits after the head columns and the PhoneCols data
                ' columns. Val of its value indexes PhoneRec, and a blank cell gives 0.
                pn = Val(GridPhone.Item(COL_HeadCnt + PhoneCols + COL_RecIdx, i).Value)
                If PhoneRec(pn).M01_RecordKey = targetCode Then
                    GridPhone.Rows(i).Selected = True
                    If GridPhone.Rows(i).Visible AndAlso Not GridPhone.Rows(i).Displayed Then
                        ' Only visible rows can be scrolled to, which is why the check above comes
                        ' first.
                        GridPhone.FirstDisplayedScrollingRowIndex = i
                    End If
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub
#End Region

End Class
