' Fills the phone grid from the loaded phone records, and handles grid scaling, unload, the
' right-click menu and header filters. MeisaiGrid_Disp writes PhoneRec into the cells with one row
' per record, while MeisaiGrid_Disp_Multi first rebuilds PhoneRecMulti with one entry per record
' and phone type that has a number, then writes that array. Both store the source record index in
' columns placed after the PhoneCols data columns, so later handlers can map a row back to its
' record. Data column positions come from PhoneName(...).Pos offset by COL_HeadCnt, and row
' heights, column widths and font size are all scaled by R_scale read as a percentage.
' GetPhoneTypeIdx and TelNumberFormat are helpers shared by the two fill routines.
Option Explicit On

Imports System.Runtime.InteropServices
Imports DevClassLib.ClassCommon
Imports DevClassLib.ClassPhone

Partial Public Class PhoneDisp
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shows one grid row per PhoneRec entry, with numbers in phone fields formatted and other
    ''' fields shown as stored.
    ''' </summary>
    Private Sub MeisaiGrid_Disp()
        '一覧の表示
        Dim ColPos As Integer
        Dim R_idx As Integer

        ' Dropping to zero rows first discards every existing row, so no cell values from the
        ' previous list survive the refill.
        GridPhone.RowCount = 0
        GridPhone.RowCount = PhoneRec_Cnt

        R_idx = 0
        If PhoneCols > 0 Then
            Dim Cls_Phone As New DevClassLib.ClassPhone
            For phoneR_idx As Integer = 0 To PhoneRec_Cnt - 1
                ' R_scale is a percentage string: with a base height of 20 and R_scale "150", the
                ' row becomes 20 * 1.5 = 30.
                GridPhone.Rows(R_idx).Height = MeisaiGrid_RowHeight * (Val(R_scale) / 100)
                For phone_idx As Integer = 0 To PhoneName_Cnt - 1
                    If PhoneName(phone_idx).Use = 1 Then
                        ' Field names are compared in lower case, so the casing stored in
                        ' PhoneName does not matter; the listed names are the phone-number fields
                        ' that go through TelNumberFormat.
                        Select Case PhoneName(phone_idx).Value.ToLower
                            Case "smartphone", "outsidephone", "phsoutphone", "companyoutphone", "ipoutphone", "analogoutphone", "mobileoutphone", "extnumber", "phsinphone", "companyinphone", "ipinphone", "analoginphone", "mobileinphone"
                                GridPhone.Item(COL_HeadCnt + PhoneName(phone_idx).Pos - 1, R_idx).Value = TelNumberFormat(Cls_Phone.GetFieldData(PhoneName(phone_idx).Value, PhoneRec(phoneR_idx)))
                            Case Else
                                GridPhone.Item(COL_HeadCnt + PhoneName(phone_idx).Pos - 1, R_idx).Value = Cls_Phone.GetFieldData(PhoneName(phone_idx).Value, PhoneRec(phoneR_idx))
                        End Select

                    End If
                Next
                ' The record column holds the index into PhoneRec, and -1 in the multi column
                ' marks a row that does not come from PhoneRecMulti.
                GridPhone.Item(COL_HeadCnt + PhoneCols + COL_RecIdx, R_idx).Value = phoneR_idx
                GridPhone.Item(COL_HeadCnt + PhoneCols + COL_MultiRecIdx, R_idx).Value = -1
                R_idx = R_idx + 1
            Next
        End If
        ' When PhoneCols is 0 no row is filled, R_idx stays 0 and the grid ends up empty.
        GridPhone.RowCount = R_idx
        If GridPhone.RowCount > 0 Then
            ' Scrolls so the first visible row is at the top, then leaves no cell selected.
            For idx As Integer = 0 To GridPhone.RowCount - 1
                If GridPhone.Rows(idx).Visible = True Then
                    GridPhone.FirstDisplayedScrollingRowIndex = idx
                    Exit For
                End If
            Next
        End If
        GridPhone.CurrentCell = Nothing
    End Sub
    ''' <summary>
    ''' Splits each record into one row per matching phone type, putting that type's in-number and
    ''' out-number into the ExtNumber and SmartPhone fields, then shows the result in the grid.
    ''' </summary>
    Private Sub MeisaiGrid_Disp_Multi()
        '「会社」「社給」「IP」「アナログ」「日病」は入電と発電で情報を分ける
        Dim COL_PHONE_INPHONE() As String = {"phsInPhone", "companyInPhone", "ipInPhone", "analogInPhone", "mobileInPhone"}
        Dim COL_PHONE_OUTPHONE() As String = {"phsOutPhone", "companyOutPhone", "ipOutPhone", "analogOutPhone", "mobileOutPhone"}
        Dim arySyurui() As String = Split(SyuruiDispName, "|")
        ' Forces exactly five display names: extra entries are dropped and missing ones become
        ' empty, so "A|B|C" gives A, B, C, "", "".
        If arySyurui.Length <> 5 Then ReDim Preserve arySyurui(4)
        For i As Integer = 0 To 4
            If arySyurui(i) Is Nothing Then arySyurui(i) = ""
        Next
        Dim Cls_Phone As New DevClassLib.ClassPhone

        GridPhone.CurrentCell = Nothing
        GridPhone.RowCount = 0

        ' PhoneRecMulti is rebuilt from scratch on every call.
        PhoneRecMulti = Nothing
        PhoneRecMulti_Cnt = 0

        For phoneR_idx As Integer = 0 To PhoneRec_Cnt - 1

            ' Every source record first gets one copy, so a record with no matching number still
            ' appears as a single row with MultiFlg "0".
            ReDim Preserve PhoneRecMulti(PhoneRecMulti_Cnt)
            Cls_Phone.PhoneCopy(PhoneRec(phoneR_idx), PhoneRecMulti(PhoneRecMulti_Cnt))
            Dim CopyRec_Idx As Integer = PhoneRecMulti_Cnt
            Dim setRecFlag As Integer = 0
            PhoneRecMulti(CopyRec_Idx).MultiFlg = "0"
            PhoneRecMulti(CopyRec_Idx).OriginalIndex = CStr(phoneR_idx)

            If R_DispType = "電話種別" Then

                '種別検索条件数
                Dim idxType As Integer
                ' Each search term is resolved to a phone type on its own, and each term whose
                ' type has a number contributes one row for this record.
                For idx = 0 To R_SearchText.Length - 1
                    '指定した種別名に該当する場合の行
                    idxType = -1
                    ' Matching is a case-insensitive substring test and the first display name
                    ' that contains the term wins; an empty term matches index 0 because every
                    ' string contains "".
                    For idx2 = 0 To arySyurui.Length - 1
                        '指定の種別名に含まれるか
                        If arySyurui(idx2).ToLower.Contains(R_SearchText(idx).ToLower) Then
                            idxType = idx2
                            Exit For
                        End If
                    Next
                    '種別が合致しなかった場合は検索条件の直値(extNumber等)を利用したかどうか
                    If idxType = -1 Then
                        ' Falls back to fixed keywords such as "phs" or "analog" when no display
                        ' name contains the term.
                        idxType = GetPhoneTypeIdx(R_SearchText(idx))
                    End If

                    If idxType <> -1 Then
                        Dim setPhoneInphone As String = Cls_Phone.GetFieldData(COL_PHONE_INPHONE(idxType), PhoneRecMulti(CopyRec_Idx))
                        Dim setPhoneOutphone As String = Cls_Phone.GetFieldData(COL_PHONE_OUTPHONE(idxType), PhoneRecMulti(CopyRec_Idx))
                        If setPhoneInphone <> "" Or setPhoneOutphone <> "" Then
                            ' On the first match PhoneRecMulti_Cnt still equals CopyRec_Idx, so
                            ' the initial copy is filled; each later match appends a fresh copy
                            ' and marks both the new and the initial copy with MultiFlg "1".
                            If setRecFlag <> 0 Then
                                '初回以降探し出した場合、新しいレコードを追加にレコードを作成
                                PhoneRecMulti_Cnt += 1
                                ReDim Preserve PhoneRecMulti(PhoneRecMulti_Cnt)
                                Cls_Phone.PhoneCopy(PhoneRec(phoneR_idx), PhoneRecMulti(PhoneRecMulti_Cnt))
                                PhoneRecMulti(PhoneRecMulti_Cnt).MultiFlg = "1"
                                PhoneRecMulti(PhoneRecMulti_Cnt).OriginalIndex = CStr(phoneR_idx)
                                PhoneRecMulti(CopyRec_Idx).MultiFlg = "1"
                            End If

                            '電話種別、内線、携帯に入力があるパターン
                            PhoneRecMulti(PhoneRecMulti_Cnt).M01_Syurui = arySyurui(idxType)
                            ' Numbers are formatted here, which is why the grid fill below writes
                            ' these fields without formatting them again.
                            PhoneRecMulti(PhoneRecMulti_Cnt).M01_ExtNumber = TelNumberFormat(setPhoneInphone)
                            PhoneRecMulti(PhoneRecMulti_Cnt).M01_SmartPhone = TelNumberFormat(setPhoneOutphone)
                            setRecFlag += 1
                        End If
                    End If
                Next
                ' Steps past the last entry written for this record so the next record starts in a
                ' new slot.
                PhoneRecMulti_Cnt += 1

            ElseIf R_DispType = "フロア_部門_電話種別" OrElse R_DispType = "フロア_職種" Then

                ' Uses the single type in R_SearchPhoneType, resolved the same way as each search
                ' term above.
                Dim idxType As Integer = -1
                For idx As Integer = 0 To arySyurui.Length - 1
                    '指定の種別名に含まれるか
                    If arySyurui(idx).ToLower.Contains(R_SearchPhoneType.ToLower) Then
                        idxType = idx
                        Exit For
                    End If
                Next
                '種別が合致しなかった場合は検索条件の直値(extNumber等)を利用したかどうか
                If idxType = -1 Then
                    idxType = GetPhoneTypeIdx(R_SearchPhoneType)
                End If

                If idxType <> -1 Then
                    Dim setPhoneInphone As String = Cls_Phone.GetFieldData(COL_PHONE_INPHONE(idxType), PhoneRecMulti(CopyRec_Idx))
                    Dim setPhoneOutphone As String = Cls_Phone.GetFieldData(COL_PHONE_OUTPHONE(idxType), PhoneRecMulti(CopyRec_Idx))
                    If setPhoneInphone <> "" Or setPhoneOutphone <> "" Then
                        If setRecFlag <> 0 Then
                            '初回以降探し出した場合、新しいレコードを追加にレコードを作成
                            PhoneRecMulti_Cnt += 1
                            ReDim Preserve PhoneRecMulti(PhoneRecMulti_Cnt)
                            Cls_Phone.PhoneCopy(PhoneRec(phoneR_idx), PhoneRecMulti(PhoneRecMulti_Cnt))
                            PhoneRecMulti(PhoneRecMulti_Cnt).MultiFlg = "1"
                            PhoneRecMulti(PhoneRecMulti_Cnt).OriginalIndex = CStr(phoneR_idx)
                            PhoneRecMulti(CopyRec_Idx).MultiFlg = "1"
                        End If

                        '電話種別、内線、携帯に入力があるパターン
                        PhoneRecMulti(PhoneRecMulti_Cnt).M01_Syurui = arySyurui(idxType)
                        PhoneRecMulti(PhoneRecMulti_Cnt).M01_ExtNumber = TelNumberFormat(setPhoneInphone)
                        PhoneRecMulti(PhoneRecMulti_Cnt).M01_SmartPhone = TelNumberFormat(setPhoneOutphone)
                        setRecFlag += 1
                    End If
                End If
                PhoneRecMulti_Cnt += 1
            Else

                ' With no type filter every type is checked in array order, so a record with PHS
                ' and IP numbers becomes two rows, the PHS row first.
                For idx As Integer = 0 To COL_PHONE_INPHONE.Length - 1

                    Dim setPhoneInphone As String = Cls_Phone.GetFieldData(COL_PHONE_INPHONE(idx), PhoneRecMulti(CopyRec_Idx))
                    Dim setPhoneOutphone As String = Cls_Phone.GetFieldData(COL_PHONE_OUTPHONE(idx), PhoneRecMulti(CopyRec_Idx))

                    If setPhoneInphone <> "" Or setPhoneOutphone <> "" Then
                        If setRecFlag <> 0 Then
                            '初回以降探し出した場合、新しいレコードを追加にレコードを作成
                            PhoneRecMulti_Cnt += 1
                            ReDim Preserve PhoneRecMulti(PhoneRecMulti_Cnt)
                            Cls_Phone.PhoneCopy(PhoneRec(phoneR_idx), PhoneRecMulti(PhoneRecMulti_Cnt))
                            PhoneRecMulti(PhoneRecMulti_Cnt).MultiFlg = "1"
                            PhoneRecMulti(PhoneRecMulti_Cnt).OriginalIndex = CStr(phoneR_idx)
                            PhoneRecMulti(CopyRec_Idx).MultiFlg = "1"
                        End If

                        '電話種別、内線、携帯に入力があるパターン
                        PhoneRecMulti(PhoneRecMulti_Cnt).M01_Syurui = arySyurui(idx)
                        PhoneRecMulti(PhoneRecMulti_Cnt).M01_ExtNumber = TelNumberFormat(setPhoneInphone)
                        PhoneRecMulti(PhoneRecMulti_Cnt).M01_SmartPhone = TelNumberFormat(setPhoneOutphone)
                        setRecFlag += 1
                    End If
                Next
                PhoneRecMulti_Cnt += 1
            End If

        Next

        ' Sized to the expanded entry count rather than to PhoneRec_Cnt.
        GridPhone.RowCount = PhoneRecMulti_Cnt


        Dim R_idx As Integer = 0
        If PhoneCols > 0 Then
            For phoneR_idx As Integer = 0 To PhoneRecMulti_Cnt - 1
                GridPhone.Rows(R_idx).Height = MeisaiGrid_RowHeight * (Val(R_scale) / 100)
                For phone_idx As Integer = 0 To PhoneName_Cnt - 1
                    If PhoneName(phone_idx).Use = 1 Then
                        GridPhone.Item(COL_HeadCnt + PhoneName(phone_idx).Pos - 1, R_idx).Value = Cls_Phone.GetFieldData(PhoneName(phone_idx).Value, PhoneRecMulti(phoneR_idx))
                    End If
                Next
                ' OriginalIndex points back into PhoneRec, while the multi column holds the
                ' position in PhoneRecMulti.
                GridPhone.Item(COL_HeadCnt + PhoneCols + COL_RecIdx, R_idx).Value = PhoneRecMulti(phoneR_idx).OriginalIndex
                GridPhone.Item(COL_HeadCnt + PhoneCols + COL_MultiRecIdx, R_idx).Value = phoneR_idx
                R_idx = R_idx + 1
            Next
            Cls_Phone = Nothing
        End If

        GridPhone.RowCount = R_idx

        If GridPhone.RowCount > 0 Then
            For idx As Integer = 0 To GridPhone.RowCount - 1
                If GridPhone.Rows(idx).Visible = True Then
                    GridPhone.FirstDisplayedScrollingRowIndex = idx
                    Exit For
                End If
            Next
        End If
        GridPhone.CurrentCell = Nothing
    End Sub
    ''' <summary>
    ''' Maps fixed English or Japanese type keywords to the 0-4 type index, returning -1 for
    ''' anything else.
    ''' </summary>
    Private Function GetPhoneTypeIdx(ByVal target As String) As Integer
        GetPhoneTypeIdx = -1
        ' Lowercasing lets "PHS" or "Phs" match "phs"; the Japanese keywords are unaffected by it.
        Select Case target.ToLower
            Case "phs"
                GetPhoneTypeIdx = 0
            Case "社給"
                GetPhoneTypeIdx = 1
            Case "company"
                GetPhoneTypeIdx = 1
            Case "社給携帯"
                GetPhoneTypeIdx = 1
            Case "ip"
                GetPhoneTypeIdx = 2
            Case "アナログ"
                GetPhoneTypeIdx = 3
            Case "analog"
                GetPhoneTypeIdx = 3
            Case "日病"
                GetPhoneTypeIdx = 4
            Case "日病モバイル"
                GetPhoneTypeIdx = 4
            Case "mobile"
                GetPhoneTypeIdx = 4
            Case "スマホ"
                GetPhoneTypeIdx = 4
            Case "病院スマホ"
                GetPhoneTypeIdx = 4
        End Select
    End Function

    ''' <summary>
    ''' Trims the number and, in "-" mode, splits an 11-digit number without hyphens as 3-4-4:
    ''' "09012345678" becomes "090-1234-5678".
    ''' </summary>
    Private Function TelNumberFormat(ByVal tel As String, Optional ByVal mode As String = "-") As String

        tel = tel.Trim
        TelNumberFormat = tel

        Try
            Select Case mode
                Case "-"
                    ' Any other length, a value that is not numeric, or one that already has a
                    ' hyphen comes back only trimmed, as does every value in any other mode.
                    If tel.Length = 11 AndAlso IsNumeric(tel) AndAlso InStr(tel, "-") = 0 Then
                        TelNumberFormat = tel.Substring(0, 3) & "-" & tel.Substring(3, 4) & "-" & tel.Substring(7, 4)
                    End If
            End Select

        Catch ex As Exception

        End Try


    End Function
    ''' <summary>
    ''' Applies the current R_scale to column widths, font size and row heights; any exception is
    ''' swallowed.
    ''' </summary>
    Private Sub MeisaiGrid_ScaleChange()
        Try
            For nowtab As Integer = 0 To TabMain.TabCount - 1
                ' The grid is hidden while its columns, font and rows are resized and shown again
                ' afterwards.
                GridPhone.Visible = False
                For idx As Integer = 0 To PhoneName_Cnt - 1
                    If PhoneName(idx).Use = 1 Then
                        ' Each width comes from the configured PhoneName width, not the current
                        ' one, so repeated calls do not compound: width 100 at R_scale "120" gives
                        ' 120.
                        GridPhone.Columns(COL_HeadCnt + PhoneName(idx).Pos - 1).Width = PhoneName(idx).Width * (Val(R_scale) / 100)
                    End If
                Next
                ' The font size scales with the same percentage as the widths.
                GridPhone.Font = New Font(MeisaiGrid_FontName, MeisaiGrid_FontSize * (Val(R_scale) / 100))
                If PhoneCols > 0 Then
                    For idx As Integer = 0 To GridPhone.RowCount - 1
                        GridPhone.Rows(idx).Height = MeisaiGrid_RowHeight * (Val(R_scale) / 100)
                    Next
                End If
                GridPhone.Visible = True
            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Hands the form to All_UNload together with the current scale and window title.
    ''' </summary>
    Public Sub Local_Unload()
        Dim sql As String = ""
        Dim Cls_Common As New DevClassLib.ClassCommon

        '左に隠れた時に呼ばれた場合に左端菜定位置する
        If Me.Left < 0 AndAlso Me.Left > -100 Then Me.Left = 0

        ' The second argument joins scale and title with "|", for example "120|" followed by the
        ' form's text.
        Cls_Common.All_UNload(Me, R_scale & "|" & Me.Text, "", "", 0, 0, 0, 0, 0, 0, sql)

    End Sub

    ' Mono raises CellMouseClick for data cells only; a click on a column header comes as ColumnHeaderMouseClick.
    Private Sub GridPhone_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles GridPhone.CellMouseClick, GridPhone.ColumnHeaderMouseClick
        Dim dgv1 As DataGridView = CType(sender, DataGridView)
        ' Only right clicks are handled; left clicks on cells or headers do nothing here.
        If e.Button = MouseButtons.Right Then
            ' A row index of -1 means the click came from the column header, which opens a filter
            ' instead of the menu.
            If e.RowIndex >= 0 Then
                dgv1.Rows(e.RowIndex).Selected = True

                ' The menu's Tag carries the grid's name along with the menu.
                MenuPhone.Tag = dgv1.Name
                ' The menu is rebuilt on each right click, so its items follow the current tab
                ' names and admin mode.
                MenuPhone.Items.Clear()
                If IsAdminMode Then
                    For tab_idx As Integer = 0 To SpecialTabName_Cnt - 1
                        ' Tabs are numbered from 1 in the labels, for example "スペシャルに追加 1:"
                        ' followed by the first special tab's name.
                        MenuPhone.Items.Add("スペシャルに追加 " & CStr(1 + tab_idx) & ":" & SpecialTabName(tab_idx))
                    Next
                    MenuPhone.Items.Add(New ToolStripSeparator())
                    MenuPhone.Items.Add("詳細入力")
                    MenuPhone.Items.Add("全項目入力")
                    MenuPhone.Items.Add("レコード追加")
                    MenuPhone.Items.Add("レコード参照追加")
                    MenuPhone.Items.Add("レコード削除")
                Else
                    ' Non-admin users can only add to personal tabs; record editing items are
                    ' offered only in admin mode.
                    For tab_idx As Integer = 0 To PersonalTabName_Cnt - 1
                        MenuPhone.Items.Add("パーソナルに追加 " & CStr(1 + tab_idx) & ":" & PersonalTabName(tab_idx))
                    Next
                End If
                MenuPhone.Items.Add(New ToolStripSeparator())
                MenuPhone.Items.Add("一覧再表示")
                MenuPhone.Show(Cursor.Position)
            Else
                ' Column index -1 is the top-left header cell, which has no filter.
                If e.ColumnIndex <> -1 Then
                    '職種列の場合は、他の職種フィルタ結果が反映されていた場合、一度職種の絞り込みを0で行ってからの処理にしてもらう
                    If e.ColumnIndex = PhoneName(ColOccupation).Pos - 1 Then
                        ' Filtering the occupation column needs the full occupation list: in
                        ' "フロア_部門" mode the first tab must be selected, in other modes
                        ' ChkAllOccupation must be checked.
                        Select Case R_DispType
                            Case "フロア_部門"
                                If TabMain.SelectedIndex > 0 Then
                                    MessageBox.Show("ここから職種列の絞り込みを行う場合は、事前に上部の「全職種」を選択してください。", "絞込処理", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    Exit Sub
                                End If
                            Case Else
                                If ChkAllOccupation.Checked = False Then
                                    MessageBox.Show("ここから職種列の絞り込みを行う場合は、事前に上部の「全職種」をチェックしてください。", "絞込処理", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    Exit Sub
                                End If
                        End Select
                    End If
                    ' With row index -1 this is the header cell's rectangle, so the filter is
                    ' placed at the header's bottom-left corner.
                    Dim rect As Rectangle = GridPhone.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, False)
                    Filter_Create(e.ColumnIndex, rect.Location.X, rect.Location.Y + rect.Size.Height)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Calls Form_Resize when the grid is wider than TabPage1, so the scrollbar is drawn again.
    ''' </summary>
    Private Sub GridPhone_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridPhone.Click
        'スクロールバー表示のため再描画
        If GridPhone.Width > TabPage1.Width Then Form_Resize()

    End Sub


End Class
