Partial Public Class PhoneKeySearch
    Inherits System.Windows.Forms.Form


    ' Under Mono the right button selects only the pressed row before CellMouseClick (Windows keeps the
    ' selection); the rows selected at a right press on a selected row are selected again there.
    Private GridPhone_RightRows() As DataGridViewRow = {}
    ''' <summary>
    ''' Runs before CellMouseClick for every mouse press. The snapshot is kept only for a right
    ''' press on a row that is already selected. A left press, a press on an unselected row, or a
    ''' press on a header (RowIndex -1) resets it to an empty array, so CellMouseClick restores
    ''' nothing extra.
    ''' </summary>
    Private Sub GridPhone_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles GridPhone.CellMouseDown
        ' ToArray copies the selection at press time, so later changes to SelectedRows do not
        ' alter it. Example: rows 2, 3 and 5 are selected and the right press lands on 3, so the
        ' array holds 2, 3 and 5. A right press on an unselected row 7 gives an empty array, and
        ' only row 7 ends up selected.
        GridPhone_RightRows = If(e.Button = MouseButtons.Right AndAlso e.RowIndex >= 0 AndAlso GridPhone.Rows(e.RowIndex).Selected, GridPhone.SelectedRows.Cast(Of DataGridViewRow).ToArray(), {})
    End Sub

    ' Mono raises CellMouseClick for data cells only; a click on a column header comes as ColumnHeaderMouseClick.
    Private Sub GridPhone_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles GridPhone.CellMouseClick, GridPhone.ColumnHeaderMouseClick

        Dim lobjGrid As DataGridView
        Dim ptn As Rectangle

        lobjGrid = CType(sender, DataGridView)

        ' Only the right button does anything here; left clicks on cells or headers fall through
        ' without effect.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            If e.RowIndex >= 0 Then
                ' The pressed row is selected first, then the rows saved in CellMouseDown are
                ' selected again. A right click on part of a multi-row selection keeps the whole
                ' selection for the menu actions that loop over selected rows.
                lobjGrid.Rows(e.RowIndex).Selected = True
                Array.ForEach(GridPhone_RightRows, Sub(r) r.Selected = True)

                ' The menu is rebuilt on every right click because its items depend on IsAdminMode
                ' and on the current tab names. MenuPhone_ItemClicked dispatches on item text, so
                ' these strings must match its Case labels and StartsWith checks.
                MenuPhone.Items.Clear()

                If IsAdminMode Then
                    ' Adds one item per special tab, numbered from 1. With two tabs named A and B
                    ' it adds "スペシャルに追加 1:A" and "スペシャルに追加 2:B". MenuPhone_ItemClicked parses that
                    ' number back into a zero-based tab index.
                    For i As Integer = 0 To (SpecialTabName_Cnt - 1)
                        ' In VB, + binds tighter than &, so 1 + i is added as a number before
                        ' concatenation. With i = 0 the text gets "1", not "01".
                        MenuPhone.Items.Add("スペシャルに追加 " & 1 + i & ":" & SpecialTabName(i))
                    Next
                    MenuPhone.Items.Add(New ToolStripSeparator())
                    MenuPhone.Items.Add("詳細入力")
                    MenuPhone.Items.Add("レコード追加")
                    MenuPhone.Items.Add("レコード参照追加")
                    MenuPhone.Items.Add("レコード削除")
                Else
                    ' Non-admin users get one item per personal tab instead, with the same
                    ' numbering and the same parsing on click.
                    For i As Integer = 0 To (PersonalTabName_Cnt - 1)
                        MenuPhone.Items.Add("パーソナルに追加 " & 1 + i & ":" & PersonalTabName(i))
                    Next
                End If

                MenuPhone.Items.Add(New ToolStripSeparator())

                ' The all-fields editor is offered only in admin mode; the refresh item is always
                ' last.
                If IsAdminMode Then
                    MenuPhone.Items.Add("全項目入力")
                End If
                MenuPhone.Items.Add("一覧再表示")

                ' Cursor.Position is in screen coordinates, which is what
                ' ContextMenuStrip.Show(Point) expects.
                MenuPhone.Show(System.Windows.Forms.Cursor.Position)

            ElseIf e.ColumnIndex <> -1 Then

                ' This branch is reached for a right click on a column header (RowIndex below 0).
                ' Nothing is filtered while no tab is selected.
                If TabName.SelectedIndex = -1 Then Exit Sub

                ' PhoneName(...).Pos is one more than the grid column index, so Pos - 1 is
                ' compared with e.ColumnIndex. The occupation column can be filtered here only
                ' while the "all occupations" box is checked.
                If e.ColumnIndex = PhoneName(ColOccupation).Pos - 1 AndAlso Not ChkAllOccupation.Checked Then
                    MessageBox.Show("ここから職種列の絞り込みを行う場合は、事前に上部の「全職種」をチェックしてください。",
                                    "絞込処理", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    Exit Sub
                End If

                ' With RowIndex -1 this gets the header cell's rectangle in grid client
                ' coordinates. Filter_Create receives its lower-left corner; a header at X=120,
                ' Y=0, height 24 passes 120 and 24.
                ptn = GridPhone.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, False)

                Filter_Create(e.ColumnIndex, ptn.Location.X, ptn.Location.Y + ptn.Size.Height)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only mode "Admin" does work. It asks for the current password, then the new one, then a
    ''' confirmation, writes the result to M90_Config and pushes it to the open child forms. It
    ''' returns False on any cancel, wrong password or mismatch. Any other mode returns True without
    ''' showing a dialog.
    ''' </summary>
    Private Function ChangePassword(Optional mode As String = "") As Boolean

        Const STR_Caption As String = "管理者パスワード変更"

        Dim Setsumei As String
        Dim WK_AdminPassword As String
        Dim InputDiag As InputDialog
        Dim pointX As Integer = Windows.Forms.Cursor.Position.X
        Dim pointY As Integer = Windows.Forms.Cursor.Position.Y
        Dim classDB As DevClassLib.ClassDB

        'ダイアログの起動位置を調整
        If pointX + 460 > Me.Right Then
            ' Keeps a 460-pixel-wide dialog from starting past the form's right edge. With cursor
            ' X 1000 and Me.Right 1200, 1460 exceeds 1200, so X becomes 740. The bottom check does
            ' the same for a height of 180.
            pointX = Me.Right - 460
        End If
        If pointY + 180 > Me.Bottom Then
            pointY = Me.Bottom - 180
        End If
        Select Case mode
            Case "Admin"
                Setsumei = "現在のパスワードを入力してください。"
                InputDiag = New InputDialog(Setsumei, STR_Caption, "", pointX, pointY, "Pass", "")
                InputDiag.ShowDialog()
                If InputDiag.Result <> "OK" Then
                    InputDiag.Dispose()
                    Return False
                Else
                    ' Input is trimmed, so leading and trailing spaces never take part in the
                    ' comparison or in the stored password.
                    WK_AdminPassword = InputDiag.ResponseText.Trim
                    InputDiag.Dispose()
                    ' The check is against the in-memory AdminPassword, not a fresh read from the
                    ' database.
                    If WK_AdminPassword <> AdminPassword Then
                        MessageBox.Show("パスワードが違います", STR_Caption, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Return False
                    End If

                    Setsumei = "新しいパスワードを入力してください。"
                    InputDiag = New InputDialog(Setsumei, STR_Caption, "", pointX, pointY, "Pass", "")
                    InputDiag.ShowDialog()
                    If InputDiag.Result <> "OK" Then
                        InputDiag.Dispose()
                        Return False
                    End If
                    Dim newPassword As String = InputDiag.ResponseText.Trim
                    InputDiag.Dispose()

                    Setsumei = "確認のため、もう一度新しいパスワードを入力してください。"
                    InputDiag = New InputDialog(Setsumei, STR_Caption, "", pointX, pointY, "Pass", "")
                    InputDiag.ShowDialog()
                    If InputDiag.Result <> "OK" Then
                        InputDiag.Dispose()
                        Return False
                    Else
                        ' The trimmed confirmation must equal the trimmed new password exactly. On
                        ' a mismatch the whole sequence ends and the user starts again from the
                        ' current password.
                        If InputDiag.ResponseText.Trim = newPassword Then
                            'OK
                        Else
                            MessageBox.Show("パスワードが一致しません。もう一度最初からやり直してください。", STR_Caption, MessageBoxButtons.OK, MessageBoxIcon.Error)
                            InputDiag.Dispose()
                            Return False
                        End If
                        InputDiag.Dispose()
                    End If

                    '書き込み
                    classDB = New DevClassLib.ClassDB
                    classDB.DB_Connect(cnn, HiKg, HiKan)
                    ' Single quotes in the new password are doubled so it fits inside the SQL
                    ' string literal. lstrSQL and cnn are form-level fields shared with other
                    ' code.
                    lstrSQL = "UPDATE M90_Config SET yobi8 = '" & newPassword.Replace("'", "''") & "' WHERE Configname = 'PhoneKeySearch' AND value = '設定'"
                    cnn.Execute(lstrSQL)
                    classDB.DB_Disconnect(cnn)

                    ' The in-memory password changes only after Execute returns, so an exception
                    ' from the update leaves the old value in use.
                    AdminPassword = newPassword
                    ' Each child form that exists is told the new password; forms that were never
                    ' created are skipped.
                    If cPhonePersonal IsNot Nothing Then cPhonePersonal.NotifyProcess(Me.Name, "ChangeAdminPass", 0, AdminPassword)
                    If cPhoneDisp IsNot Nothing Then cPhoneDisp.NotifyProcess(Me.Name, "ChangeAdminPass", -1, AdminPassword)
                    If cPhoneExport IsNot Nothing Then cPhoneExport.NotifyProcess(Me.Name, "ChangeAdminPass", 0, AdminPassword)
                    If cPhoneImport IsNot Nothing Then cPhoneImport.NotifyProcess(Me.Name, "ChangeAdminPass", 0, AdminPassword)

                    MessageBox.Show("パスワードを変更しました。", STR_Caption, MessageBoxButtons.OK, MessageBoxIcon.Information)

                End If

            Case Else

        End Select

        ' Reached after a successful change and also for any mode other than "Admin".
        Return True
    End Function


    ''' <summary>
    ''' One handler serves every MenuPhone item and dispatches on the item's text. The item's Tag
    ''' supplies linkword and the menu's Tag supplies searchword for the icon and floor actions.
    ''' </summary>
    Private Sub MenuPhone_ItemClicked(sender As Object, e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles MenuPhone.ItemClicked

        Dim rowIdx As Integer = -1
        Dim ex As Exception

        ' rowIdx comes from the first selected cell's row when there is no current row. Otherwise
        ' it is the current row's index, but only if at least one whole row is selected. It stays
        ' -1 in every other case, including when an exception is swallowed.
        Try
            If GridPhone.CurrentRow Is Nothing Then
                If GridPhone.SelectedCells.Count > 0 Then
                    rowIdx = GridPhone.SelectedCells(0).RowIndex
                End If
            Else
                If GridPhone.SelectedRows.Count > 0 Then
                    rowIdx = GridPhone.CurrentRow.Cells(0).RowIndex
                End If
            End If

        Catch ex
            'エラー処理なし（選択行が無い状態なのでそのまま処理続行）

        End Try

        Dim menutext As String = e.ClickedItem.Text
        Dim linkword As String = ""
        If e.ClickedItem.Tag IsNot Nothing Then linkword = e.ClickedItem.Tag.ToString
        Dim searchword As String = ""
        If MenuPhone.Tag IsNot Nothing Then searchword = MenuPhone.Tag.ToString

        ' The menu is hidden before any action so the dialogs opened below do not appear over a
        ' visible menu.
        MenuPhone.Hide()

        Select Case menutext
            Case "詳細入力"
                If GridPhone.SelectedRows.Count > 1 Then
                    ' The prompt shows a 1-based row number; rowIdx 4 is shown as row 5. Answering
                    ' No cancels, and Yes edits only that row.
                    If MessageBox.Show("複数のレコードが選択されています。" & 1 + rowIdx & "行目を編集しますか？",
                                       menutext, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                        Exit Sub
                    End If
                End If
                ' The mode strings "Upd", "Add", "RefAdd" and "Del" select what
                ' Phone_DetailInputStart does with rowIdx.
                Phone_DetailInputStart(rowIdx, "Upd")

            Case "全項目入力"
                If GridPhone.SelectedRows.Count > 1 Then
                    If MessageBox.Show("複数のレコードが選択されています。" & 1 + rowIdx & "行目を編集しますか？",
                                       menutext, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                        Exit Sub
                    End If
                End If
                Phone_RecordEditStart(rowIdx)

            Case "レコード追加"
                ' Adding ignores how many rows are selected and never asks.
                Phone_DetailInputStart(rowIdx, "Add")

            Case "レコード参照追加"
                If GridPhone.SelectedRows.Count > 1 Then
                    If MessageBox.Show("複数のレコードが選択されています。" & 1 + rowIdx & "行目を参照しますか？",
                                       menutext, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                        Exit Sub
                    End If
                End If
                Phone_DetailInputStart(rowIdx, "RefAdd")

            Case "レコード削除"
                ' Deletion refuses a multi-row selection instead of asking which row to use.
                If GridPhone.SelectedRows.Count > 1 Then
                    MessageBox.Show("複数のレコードが選択されています。単独で選択してください。",
                                    menutext, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                Phone_DetailInputStart(rowIdx, "Del")

            Case "列名の変更"
                If e.ClickedItem.Tag Is Nothing Then Exit Sub
                ' The item's Tag carries the column number; Val turns it into a number, and an
                ' item without a Tag does nothing.
                ChangeColName(Val(e.ClickedItem.Tag) - 0)

            Case "検索設定"
                Icon_LinkEdit(searchword)

            Case "アイコン移動"
                Icon_MoveStart(searchword)

            Case "削除"
                Icon_Delete(searchword)

            Case "管理者パスワード変更"
                ChangePassword("Admin")

            Case "ボタン非表示"
                If MessageBox.Show("上部の各種ツールボタンを非表示にし、建屋のみのモードに切り替えます。" & vbCrLf &
                                   "（アプリ終了後も設定が維持されますのでご注意ください。）",
                                   "モード切替", MessageBoxButtons.OKCancel, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1) = DialogResult.Cancel Then
                    Exit Sub
                End If
                PanelSw_Body("FloorOnly")

            Case "キャンセル"
                Draw_Rectangle("Clear", 0, 0, 0, 0)

            Case "一覧再表示"
                ' The sort arrow is cleared before redisplay so the header does not show a sort
                ' the refreshed list no longer has.
                If GridPhone.SortedColumn IsNot Nothing Then GridPhone.SortedColumn.HeaderCell.SortGlyphDirection = Windows.Forms.SortOrder.None
                PhoneRec_Redisp()


            Case "アイコン追加"
                PicFloor_AddIcon("")


            Case "図面差し替え"
                Icon_LinkEditBase("")


            Case Else

                If menutext.StartsWith("パーソナルに追加") OrElse menutext.StartsWith("スペシャルに追加") Then
                    Dim addIdx As Integer = 0
                    Try
                        ' Both prefixes are eight characters plus a space, so Substring(9) starts
                        ' at the tab number. "パーソナルに追加 2:Work" gives "2:Work", then "2", and
                        ' addIdx becomes 1.
                        addIdx = Val(GetSplitData(0, menutext.Substring(9), ":")) - 1
                    Catch ex
                    End Try
                    Dim mode As String = ""
                    If menutext.StartsWith("スペシャルに追加") Then
                        mode = "スペシャル"
                    Else
                        ' This applies only to personal tabs while the personal form shows another
                        ' user's ID. Cancel aborts. Yes switches that form to the current user,
                        ' and DoEvents lets the switch be processed first. No proceeds without
                        ' switching.
                        If cPhonePersonal IsNot Nothing AndAlso cPhonePersonal.PersonalID <> R_UserCode Then
                            Dim ret As DialogResult = MessageBox.Show("現在の利用者(" & R_UserCode & ")とは異なるパーソナル一覧を表示中です。" & vbCrLf &
                                                                      "パーソナル一覧を現在の利用者に切り替えますか？",
                                                                      menutext, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                            If ret = DialogResult.Cancel Then
                                Exit Sub
                            ElseIf ret = DialogResult.Yes Then
                                PersonalList_Show("", "")
                                Application.DoEvents()
                            End If
                        End If
                    End If

                    ' Loads the target tab's list before adding, so the duplicate and size checks
                    ' in PersonalList_Add see stored data.
                    PersonalList_Load(addIdx, mode)
                    ' Adds each selected, visible row in grid order. Return 0 means added, so the
                    ' list is reloaded for the next row's checks. Return 1 means the list is full,
                    ' so the loop stops. Returns 2 (duplicate) and 3 (error) skip to the next row.
                    For cnt As Integer = 0 To GridPhone.RowCount - 1
                        If GridPhone.Rows(cnt).Selected AndAlso GridPhone.Rows(cnt).Visible Then
                            Select Case PersonalList_Add(cnt, addIdx, mode)
                                Case 0
                                    '追加されたので一覧を再度作成
                                    PersonalList_Load(addIdx, mode)
                                Case 1
                                    Exit Sub
                                Case 2, 3
                            End Select
                        End If
                    Next
                    Exit Sub

                ElseIf menutext.StartsWith("検索実行") OrElse menutext = LNKDIV_パーソナル OrElse menutext = LNKDIV_Excel表示 Then
                    ' Search items put their Tag text into the search box and click the search
                    ' button, so the normal search path runs.
                    TxtSearch.Focus()
                    TxtSearch.Text = linkword
                    BtnSearch.PerformClick()

                ElseIf menutext.StartsWith("フロア切替(Excel)") Then
                    ' For Excel floors, the link is first turned into an image path by
                    ' GetPdfImagePath before switching.
                    Floor_Change(GetPdfImagePath(linkword, "AllTime"), "Excel")

                ElseIf menutext.StartsWith(LNKDIV_フロア切替) Then
                    Floor_Change(linkword, "")

                ElseIf menutext.StartsWith("Excel画像更新") Then
                    If MessageBox.Show("最新のExcelファイルを元に画像を作成します。",
                                       "Excel画像更新", MessageBoxButtons.OKCancel, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1) = DialogResult.Cancel Then
                        Exit Sub
                    End If
                    ' CreateExcelImage returning a non-empty string is treated as success; an
                    ' empty result shows no message.
                    If CreateExcelImage(linkword, "Update") <> "" Then
                        MessageBox.Show("更新処理が完了しました。",
                                        "Excel画像更新", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If

                ElseIf menutext.StartsWith("アイコン上揃え") Then
                    ' The selection rectangle is cleared before the icons are aligned; the three
                    ' alignment items below do the same.
                    Draw_Rectangle("Clear", 0, 0, 0, 0)
                    Icont_Alignment("Up")

                ElseIf menutext.StartsWith("アイコン上下等間隔") Then
                    Draw_Rectangle("Clear", 0, 0, 0, 0)
                    Icont_Alignment("UpDown")

                ElseIf menutext.StartsWith("アイコン左揃え") Then
                    Draw_Rectangle("Clear", 0, 0, 0, 0)
                    Icont_Alignment("Left")

                ElseIf menutext.StartsWith("アイコン左右等間隔") Then
                    Draw_Rectangle("Clear", 0, 0, 0, 0)
                    Icont_Alignment("LeftRight")

                Else

                End If

        End Select

    End Sub


    ''' <summary>
    ''' Returns the 1-based position of syurui in the pipe-separated SyuruiDispName, comparing
    ''' trimmed text, or 0 when absent. With "A|B |C" and "B" it returns 2.
    ''' </summary>
    Private Function GetSyuruiNo(syurui As String) As Integer

        Dim arr() As String = Split(SyuruiDispName, "|")
        Dim idx As Integer

        For idx = 0 To arr.Length - 1
            If arr(idx).Trim = syurui.Trim Then
                Return 1 + idx
            End If
        Next
        Return 0
    End Function


    ''' <summary>
    ''' Adds one grid row to a special or personal tab list and writes the whole list back. It
    ''' returns 0 when added, 1 when the list is full, 2 when already present, and 3 on any
    ''' exception. MenuPhone_ItemClicked relies on these codes.
    ''' </summary>
    Private Function PersonalList_Add(rowIdx As Integer, tabIdx As Integer, Optional mode As String = "") As Integer
        Const STR_Caption As String = "パーソナルに追加"
        Dim ex As Exception

        MenuPhone.Hide()

        Try
            ' Hidden columns after the header and phone columns hold the row's index into
            ' PhoneRec. An optional index into PhoneRecMulti follows; an empty cell becomes -1,
            ' meaning the row has no type.
            Dim rowCode As Integer = Val(GridPhone.Item(COL_HeadCnt + PhoneCols + COL_RecIdx, rowIdx).Value)
            Dim rowSyuruiCode As Integer = If(GridPhone.Item(COL_HeadCnt + PhoneCols + COL_MultiRecIdx, rowIdx).Value Is Nothing, -1, Val(GridPhone.Item(COL_HeadCnt + PhoneCols + COL_MultiRecIdx, rowIdx).Value))

            Dim RecordKey As String = PhoneRec(rowCode).M01_RecordKey
            ' OptData is the type number as text, such as "2", or empty when the row has no type;
            ' the entry key is "RecordKey|OptData".
            Dim OptData As String = If(rowSyuruiCode < 0, "", CStr(GetSyuruiNo(PhoneRecMulti(rowSyuruiCode).M01_Syurui)))
            Dim OptDataName As String = If(rowSyuruiCode < 0, "", PhoneRecMulti(rowSyuruiCode).M01_Syurui.Trim)
            Dim IsRegist As Boolean = False
            Dim cnt As Integer

            If mode = "スペシャル" Then
                ' This Throw lands in the Catch below, which shows the message and returns 3.
                If SpecialList_LoadFailed Then Throw New Exception("リストが読み込まれていないため追加できません。")
                ' Each list holds at most 50 entries; the limit is checked before the duplicate
                ' scan.
                If SpecialList_Cnt >= 50 Then
                    MessageBox.Show("追加できるのは最大50件です。スペシャルリストから不要な項目を削除してください。",
                                    STR_Caption, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return 1
                Else
                    For cnt = 0 To SpecialList_Cnt - 1
                        If SpecialList(cnt).RecordKey = RecordKey Then
                            ' Same RecordKey counts as a duplicate when the types match or either
                            ' side has no type. An existing "K|" blocks adding "K|2", and an
                            ' existing "K|2" blocks adding "K|".
                            If SpecialList(cnt).OptData = OptData OrElse SpecialList(cnt).OptData = "" OrElse OptData = "" Then
                                IsRegist = True
                                Exit For
                            End If
                        End If
                    Next
                    If IsRegist = True Then
                        ' The special form highlights the existing entry so the user can see where
                        ' it already is.
                        If cPhoneSpecial IsNot Nothing Then cPhoneSpecial.NotifyProcess(Me.Name, "Hilight", tabIdx, RecordKey & "|" & OptData)
                        MessageBox.Show("「" & PhoneRec(rowCode).M01_PhoneBook & "」" &
                                                    If(OptDataName <> "", "の" & OptDataName, "") & "は既に追加されています。",
                                                    STR_Caption, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return 2
                    End If
                End If

                Dim data As PersonalList_Type
                data.RecordKey = RecordKey
                data.OptData = OptData
                data.AllText = data.RecordKey & "|" & data.OptData

                ' ReDim Preserve grows the array to SpecialList_Cnt + 1 elements, so the new entry
                ' goes in the last slot.
                ReDim Preserve SpecialList(SpecialList_Cnt)
                SpecialList(SpecialList_Cnt) = data
                SpecialList_Cnt += 1

                ' The entry is already in memory when the write runs. An exception from
                ' PersonalList_DbWrite is rethrown and ends in this method's Catch, returning 3.
                PersonalList_DbWrite(tabIdx, mode)
                If cPhoneSpecial IsNot Nothing Then cPhoneSpecial.NotifyProcess(Me.Name, "UpdatePersonal", tabIdx, RecordKey & "|" & OptData)

            Else
                If PersonalList_LoadFailed Then Throw New Exception("リストが読み込まれていないため追加できません。")
                If PersonalList_Cnt >= 50 Then
                    MessageBox.Show("追加できるのは最大50件です。パーソナルリストから不要な項目を削除してください。",
                                    STR_Caption, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return 1
                Else
                    For cnt = 0 To PersonalList_Cnt - 1
                        If PersonalList(cnt).RecordKey = RecordKey Then
                            If PersonalList(cnt).OptData = OptData OrElse PersonalList(cnt).OptData = "" OrElse OptData = "" Then
                                IsRegist = True
                                Exit For
                            End If
                        End If
                    Next
                    If IsRegist = True Then
                        ' The personal form is highlighted or updated only while it shows the
                        ' current user's list.
                        If cPhonePersonal IsNot Nothing AndAlso cPhonePersonal.PersonalID = R_UserCode Then
                            cPhonePersonal.NotifyProcess(Me.Name, "Hilight", tabIdx, RecordKey & "|" & OptData)
                        End If
                        MessageBox.Show("「" & PhoneRec(rowCode).M01_PhoneBook & "」" &
                                                If(OptDataName <> "", "の" & OptDataName, "") & "は既に追加されています。",
                                                STR_Caption, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return 2
                    End If
                End If

                Dim data As PersonalList_Type
                data.RecordKey = RecordKey
                data.OptData = OptData
                data.AllText = data.RecordKey & "|" & data.OptData

                ReDim Preserve PersonalList(PersonalList_Cnt)
                PersonalList(PersonalList_Cnt) = data
                PersonalList_Cnt += 1

                PersonalList_DbWrite(tabIdx)
                If cPhonePersonal IsNot Nothing AndAlso cPhonePersonal.PersonalID = R_UserCode Then
                    cPhonePersonal.NotifyProcess(Me.Name, "UpdatePersonal", tabIdx, RecordKey & "|" & OptData)
                End If
            End If

        Catch ex
            MessageBox.Show(1 + rowIdx & " 行目の項目は追加できませんでした。" & ex.Message,
                            STR_Caption, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return 3
        End Try

        Return 0
    End Function


    ''' <summary>
    ''' Stores a tab's entire list as one general-table record of division "P01". The key is
    ''' R_UserCode for personal tabs or AdminPassword for special tabs, with ":n" added after the
    ''' first tab. User "U1" and tabIdx 2 give "U1:3"; tabIdx 0 gives "U1".
    ''' </summary>
    Private Sub PersonalList_DbWrite(tabIdx As Integer, Optional mode As String = "")
        Dim classDB As DevClassLib.ClassDB
        Dim classMgr As DevClassLib.ClassName '汎用テーブルクラス
        Dim rec As DevClassLib.ClassName.TYPE_Name
        Dim cnt As Integer

        ' A negative tab index writes nothing.
        If tabIdx < 0 Then
            Exit Sub
        End If

        classDB = New DevClassLib.ClassDB
        classMgr = New DevClassLib.ClassName
        Try
            Dim recPassward As String = ""
            classMgr.NameClear(rec)
            If mode = "スペシャル" Then
                recPassward = AdminPassword
                rec.M09_shortname1 = SpecialTabName(tabIdx)
                For cnt = 0 To SpecialList_Cnt - 1
                    ' Entries fill yobiTbl starting at index 1, one "RecordKey|OptData" string
                    ' each.
                    rec.yobiTbl(1 + cnt) = SpecialList(cnt).AllText
                Next
            Else
                recPassward = R_UserCode
                rec.M09_shortname1 = PersonalTabName(tabIdx)
                For cnt = 0 To PersonalList_Cnt - 1
                    rec.yobiTbl(1 + cnt) = PersonalList(cnt).AllText
                Next
            End If
            rec.M09_namedivision = "P01"
            rec.M09_namecode = If(tabIdx = 0, recPassward, recPassward & ":" & 1 + tabIdx)
            rec.M09_line = New Decimal(60000)

            ' If NameUpdate_Open finds the key, the record is updated with update stamps;
            ' otherwise a new record is inserted with add stamps. Either way it records the time,
            ' R_UserCode and the host name.
            If classMgr.NameUpdate_Open(rec.M09_namecode, lobjName, rec.M09_namedivision) = "OK" Then
                rec.M09_updatedate = Format(Now, "yyyy/MM/dd HH:mm:ss")
                rec.M09_updateid = R_UserCode
                rec.M09_updateterminal = System.Net.Dns.GetHostName
                classMgr.NameUpdate_T(rec, lobjName)
            Else
                rec.M09_adddate = Format(Now, "yyyy/MM/dd HH:mm:ss")
                rec.M09_addid = R_UserCode
                rec.M09_addterminal = System.Net.Dns.GetHostName
                classMgr.NameInsert_T(rec)
            End If

        Catch ex As Exception
            ' Rethrown so the caller reports the failure; PersonalList_Add turns it into return
            ' code 3.
            Throw
        End Try

    End Sub

    ' PhonePersonal's 削除: drops the entries ("RecordKey|OptData") from the tab's list and writes it.
    Friend Sub PersonalList_Remove(tabIdx As Integer, mode As String, entries() As String)
        ' Reloads the tab from storage first, so removal works on the stored list rather than on
        ' whatever was last loaded. If the load failed nothing is removed or written.
        PersonalList_Load(tabIdx, mode)
        If If(mode = "スペシャル", SpecialList_LoadFailed, PersonalList_LoadFailed) Then Exit Sub
        If mode = "スペシャル" Then
            ' Take limits the filter to the counted entries. Every entry whose "RecordKey|OptData"
            ' appears in entries is dropped, and keys not in the list are ignored.
            SpecialList = SpecialList.Take(SpecialList_Cnt).Where(Function(p) Not entries.Contains(p.RecordKey & "|" & p.OptData)).ToArray()
            SpecialList_Cnt = SpecialList.Length
        Else
            PersonalList = PersonalList.Take(PersonalList_Cnt).Where(Function(p) Not entries.Contains(p.RecordKey & "|" & p.OptData)).ToArray()
            PersonalList_Cnt = PersonalList.Length
        End If
        ' The whole filtered list is written back, replacing the tab's stored record.
        PersonalList_DbWrite(tabIdx, mode)
    End Sub

End Class
