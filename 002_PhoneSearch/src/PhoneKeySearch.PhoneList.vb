Option Explicit On

Partial Public Class PhoneKeySearch
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Loads the phone records for the current tab into PhoneRec and PhoneRec_Cnt, then shows the
    ''' count in LblRecCnt. The read mode, sort order and kana-name pattern for ClassPhone all come
    ''' from PhoneTabName. PhoneRecMulti is also emptied, so MeisaiGrid_Disp or
    ''' MeisaiGrid_Disp_Multi must run afterwards to refill the grid from the new records.
    ''' </summary>
    Public Sub PhoneRec_Read()
        Dim cPhone As New DevClassLib.ClassPhone
        Dim Phone_ReadMode As Integer = 10
        Dim kanaPattern As String = ""
        ' In admin mode the mask key is left blank; otherwise MaskStatus is passed into the read.
        cPhone.KeyMaskStatus = If(IsAdminMode, "", MaskStatus)
        ' The tab caption picks the query. "全表示" reads with mode 103 and the full sort order.
        ' "その他" uses mode 151 with kana order and a character class spanning the whole katakana
        ' range. Captions ending in "行" use mode 15 with one kana row. Any other caption keeps
        ' mode 10 with no sort key or name pattern set.
        Select Case PhoneTabName
            Case "全表示"
                Phone_ReadMode = 103
                cPhone.KeyOrderBy = OrderByString(OrderByIdx.All)
            Case "その他"
                Phone_ReadMode = 151
                cPhone.KeyOrderBy = OrderByString(OrderByIdx.Kana)
                cPhone.KeyD_Phone.M01_KanaName = "[ア-ンァ-ォッャ-ョヲヰヱ]"
            Case Else
                ' The first character of a row caption picks a bracket pattern; for example "カ行"
                ' gives kanaTop "カ" and the pattern "[カ-コ]". The ア, タ and ヤ rows also take in
                ' their small kana. A caption whose first character is not listed leaves
                ' kanaPattern empty but still reads with mode 15.
                If PhoneTabName.EndsWith("行") Then
                    Dim kanaTop As String = PhoneTabName.Substring(0, 1)
                    Select Case kanaTop
                        Case "ア"
                            kanaPattern = "[ア-オァ-ォ]"
                        Case "カ"
                            kanaPattern = "[カ-コ]"
                        Case "サ"
                            kanaPattern = "[サ-ソ]"
                        Case "タ"
                            kanaPattern = "[タ-トッ]"
                        Case "ナ"
                            kanaPattern = "[ナ-ノ]"
                        Case "ハ"
                            kanaPattern = "[ハ-ホ]"
                        Case "マ"
                            kanaPattern = "[マ-モ]"
                        Case "ヤ"
                            kanaPattern = "[ヤ-ヨャ-ョ]"
                        Case "ラ"
                            kanaPattern = "[ラ-ロ]"
                        Case "ワ"
                            kanaPattern = "[ワヲンヰヱ]"
                    End Select
                    Phone_ReadMode = 15
                    cPhone.KeyOrderBy = OrderByString(OrderByIdx.Kana)
                    cPhone.KeyD_Phone.M01_KanaName = kanaPattern
                Else
                    Phone_ReadMode = 10
                End If
        End Select
        ' The previous result is cleared first, so a read that does not return "OK" leaves an
        ' empty array and a count of 0 behind.
        PhoneRec = Nothing
        PhoneRec_Cnt = 0
        If cPhone.PhoneGetRows(Phone_ReadMode) = "OK" Then
            PhoneRec_Cnt = cPhone.GetRecordCount
            ' With a count of 0 this ReDim makes a zero-length array and the copy loop does not
            ' run.
            ReDim PhoneRec(PhoneRec_Cnt - 1)
            For i As Integer = 0 To PhoneRec_Cnt - 1
                PhoneRec(i) = cPhone.Get_Back_Phone(i)
            Next i
        End If
        LblRecCnt.Text = PhoneRec_Cnt & " 件"

        ' The multi-row copies were built from the old PhoneRec, so they are dropped here;
        ' MeisaiGrid_Disp_Multi rebuilds them from the new records.
        PhoneRecMulti = Nothing
        PhoneRecMulti_Cnt = 0
        cPhone = Nothing
    End Sub

    ''' <summary>
    ''' Rebuilds GridPhone's columns from the PhoneName definitions: COL_HeadCnt leading columns,
    ''' then PhoneCols data columns, then two hidden index columns at offsets COL_RecIdx and
    ''' COL_MultiRecIdx past the data block. The grid is hidden while it is rebuilt and made visible
    ''' again near the end.
    ''' </summary>
    Private Sub MeisaiGrid_Init()

        GridPhone.Visible = False
        GridPhone.AllowUserToDeleteRows = False
        GridPhone.Columns.Clear()
        GridPhone.Rows.Clear()

        GridPhone.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        GridPhone.RowHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.True

        GridPhone.EnableHeadersVisualStyles = False
        GridPhone.RowsDefaultCellStyle.BackColor = Color_Back1
        GridPhone.AlternatingRowsDefaultCellStyle.BackColor = Color_Back2
        GridPhone.RowsDefaultCellStyle.ForeColor = Color.Blue

        ' The two extra columns beyond the data block hold the hidden record indexes.
        GridPhone.ColumnCount = COL_HeadCnt + PhoneCols + 2

        ' Pos is 1-based within the data block, so with COL_HeadCnt = 1 an entry with Pos 3 lands
        ' in grid column 3. Only entries with Use = 1 are laid out. Alignment code 16, 32 or 64
        ' maps to left, centre or right, and any other code keeps the column default.
        For i As Integer = 0 To PhoneName_Cnt - 1
            If PhoneName(i).Use = 1 Then
                GridPhone.Columns(COL_HeadCnt + PhoneName(i).Pos - 1).Width = PhoneName(i).Width
                GridPhone.Columns(COL_HeadCnt + PhoneName(i).Pos - 1).HeaderText = PhoneName(i).Title
                Select Case PhoneName(i).Alignment
                    Case 16
                        GridPhone.Columns(COL_HeadCnt + PhoneName(i).Pos - 1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                    Case 32
                        GridPhone.Columns(COL_HeadCnt + PhoneName(i).Pos - 1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    Case 64
                        GridPhone.Columns(COL_HeadCnt + PhoneName(i).Pos - 1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                End Select
            End If
        Next i

        GridPhone.Font = New Font(MeisaiGrid_FontName, Convert.ToSingle(MeisaiGrid_FontSize))

        GridPhone.AllowUserToDeleteRows = False
        GridPhone.AllowUserToAddRows = False
        GridPhone.AllowUserToResizeRows = False

        GridPhone.MultiSelect = True
        GridPhone.SelectionMode = DataGridViewSelectionMode.FullRowSelect

        GridPhone.RowCount = 0

        ' This column stores each row's index into PhoneRec, so a grid row can be traced back to
        ' its record whatever order the rows are shown in.
        GridPhone.Columns(COL_HeadCnt + PhoneCols + COL_RecIdx).Visible = False
        GridPhone.Columns(COL_HeadCnt + PhoneCols + COL_RecIdx).ReadOnly = True

        ' This column stores the row's index into PhoneRecMulti, or -1 when the grid shows one row
        ' per record.
        GridPhone.Columns(COL_HeadCnt + PhoneCols + COL_MultiRecIdx).Visible = False
        GridPhone.Columns(COL_HeadCnt + PhoneCols + COL_MultiRecIdx).ReadOnly = True

        GridPhone.Visible = True

        If PhoneCols = 0 Then GridPhone.RowHeadersVisible = False

        ' Leaves no cell selected, so no row starts out highlighted.
        GridPhone.CurrentCell = Nothing

    End Sub

    ''' <summary>
    ''' Fills GridPhone with one row per PhoneRec entry, using the column layout set by
    ''' MeisaiGrid_Init. It then applies PhoneRec_Filter and scrolls to the first row left visible.
    ''' </summary>
    Private Sub MeisaiGrid_Disp()

        GridPhone.CurrentCell = Nothing
        ' Setting RowCount to 0 first discards the old rows before the grid is sized for the new
        ' records.
        GridPhone.RowCount = 0
        GridPhone.RowCount = PhoneRec_Cnt

        Dim cPhone As New DevClassLib.ClassPhone

        Dim GPcnt As Integer = 0

        If PhoneCols > 0 Then
            For PhRcnt As Integer = 0 To PhoneRec_Cnt - 1

                GridPhone.Rows(GPcnt).Height = MeisaiGrid_RowHeight

                For i As Integer = 0 To PhoneName_Cnt - 1
                    If PhoneName(i).Use = 1 Then

                        ' Field names are compared in lower case. The listed phone-number fields
                        ' pass through TelNumberFormat so 11-digit numbers show hyphens; all other
                        ' fields are written exactly as GetFieldData returns them.
                        Select Case PhoneName(i).Value.ToLower
                            Case "smartphone",
                                 "outsidephone",
                                 "phsoutphone",
                                 "companyoutphone",
                                 "ipoutphone",
                                 "analogoutphone",
                                 "mobileoutphone",
                                 "extnumber",
                                 "phsinphone",
                                 "companyinphone",
                                 "ipinphone",
                                 "analoginphone",
                                 "mobileinphone"
                                GridPhone.Item(COL_HeadCnt + PhoneName(i).Pos - 1, GPcnt).Value = TelNumberFormat(cPhone.GetFieldData(PhoneName(i).Value, PhoneRec(PhRcnt)))
                            Case Else
                                GridPhone.Item(COL_HeadCnt + PhoneName(i).Pos - 1, GPcnt).Value = cPhone.GetFieldData(PhoneName(i).Value, PhoneRec(PhRcnt))
                        End Select
                    End If

                Next i
                ' Every record gets a row here, so GPcnt always equals PhRcnt and the hidden index
                ' is the record's position in PhoneRec. A -1 in the multi column marks single-row
                ' display.
                GridPhone.Item(COL_HeadCnt + PhoneCols + COL_RecIdx, GPcnt).Value = PhRcnt
                GridPhone.Item(COL_HeadCnt + PhoneCols + COL_MultiRecIdx, GPcnt).Value = -1     'マルチフラグ
                GPcnt += 1
            Next PhRcnt
        End If

        ' When PhoneCols is 0 the fill loop is skipped, GPcnt stays 0 and the grid ends up with no
        ' rows.
        GridPhone.RowCount = GPcnt

        TabNameSub.Tag = ""
        PhoneRec_Filter()

        ' The loop finds the first row whose Visible is still True after PhoneRec_Filter and
        ' scrolls it to the top, because only a visible row can be made the first displayed one.
        If GridPhone.RowCount > 0 Then
            For i As Integer = 0 To GridPhone.RowCount - 1
                If GridPhone.Rows(i).Visible = True Then
                    GridPhone.FirstDisplayedScrollingRowIndex = i
                    Exit For
                End If
            Next
        End If

        GridPhone.CurrentCell = Nothing
    End Sub

    ''' <summary>
    ''' Builds PhoneRecMulti by splitting each PhoneRec entry into one row per phone type (phs,
    ''' company, ip, analog, mobile) that has an inside or outside number, then fills the grid from
    ''' those rows. Each row keeps OriginalIndex pointing back into PhoneRec. MultiFlg is "1" on
    ''' every row of a record that produced more than one row.
    ''' </summary>
    Private Sub MeisaiGrid_Disp_Multi()

        ' listIn(k) and listOut(k) are the inside and outside number fields of the same type, and
        ' k also indexes titles.
        Dim listIn() As String = {"phsInPhone", "companyInPhone", "ipInPhone", "analogInPhone", "mobileInPhone"}
        Dim listOut() As String = {"phsOutPhone", "companyOutPhone", "ipOutPhone", "analogOutPhone", "mobileOutPhone"}

        ' SyuruiDispName supplies one caption per type, separated by "|". Any other count is
        ' resized to exactly five entries so titles(idx) stays in range. For example, "A|B"
        ' becomes five entries with the last three Nothing, and captions past the fifth are
        ' dropped.
        Dim titles() As String = Split(SyuruiDispName, "|")
        If titles.Length <> 5 Then
            ReDim Preserve titles(4)
        End If


        Dim cPhone As New DevClassLib.ClassPhone
        GridPhone.CurrentCell = Nothing
        GridPhone.RowCount = 0

        PhoneRecMulti = Nothing
        PhoneRecMulti_Cnt = 0
        For i As Integer = 0 To PhoneRec_Cnt - 1

            ' The first copy of each record always goes at the current end, at chkPointMulti, and
            ' starts with MultiFlg "0".
            ReDim Preserve PhoneRecMulti(PhoneRecMulti_Cnt)
            cPhone.PhoneCopy(PhoneRec(i), PhoneRecMulti(PhoneRecMulti_Cnt))
            Dim chkPointMulti As Integer = PhoneRecMulti_Cnt
            Dim multiChk As Integer = 0
            Dim internumber, outnumber As String

            PhoneRecMulti(chkPointMulti).MultiFlg = "0"
            PhoneRecMulti(chkPointMulti).OriginalIndex = i

            ' multiChk counts the types found so far. The first type with a number overwrites the
            ' base copy; each later one appends a fresh copy and marks both it and the base "1".
            ' For example, a record with only a phs inside number and a mobile outside number
            ' yields two rows: titles(0) with ExtNumber set and SmartPhone empty, and titles(4)
            ' with ExtNumber empty and SmartPhone set.
            For idx As Integer = 0 To listIn.Length - 1
                internumber = cPhone.GetFieldData(listIn(idx), PhoneRecMulti(chkPointMulti))
                outnumber = cPhone.GetFieldData(listOut(idx), PhoneRecMulti(chkPointMulti))
                ' A record with none of the five numbers stays a single row with MultiFlg "0",
                ' keeping the Syurui, ExtNumber and SmartPhone values copied from PhoneRec.
                If internumber <> "" Or outnumber <> "" Then
                    If multiChk <> 0 Then
                        PhoneRecMulti_Cnt += 1
                        ReDim Preserve PhoneRecMulti(PhoneRecMulti_Cnt)
                        cPhone.PhoneCopy(PhoneRec(i), PhoneRecMulti(PhoneRecMulti_Cnt))
                        PhoneRecMulti(PhoneRecMulti_Cnt).MultiFlg = "1"
                        PhoneRecMulti(PhoneRecMulti_Cnt).OriginalIndex = i
                        PhoneRecMulti(chkPointMulti).MultiFlg = "1"
                    End If
                    ' M01_ExtNumber and M01_SmartPhone are reused to carry this type's inside and
                    ' outside numbers, already formatted, so grid columns reading those fields
                    ' show the per-type numbers.
                    PhoneRecMulti(PhoneRecMulti_Cnt).M01_Syurui = titles(idx)
                    PhoneRecMulti(PhoneRecMulti_Cnt).M01_ExtNumber = TelNumberFormat(internumber)
                    PhoneRecMulti(PhoneRecMulti_Cnt).M01_SmartPhone = TelNumberFormat(outnumber)
                    multiChk += 1
                End If
            Next idx
            ' Moves past the last row written for this record, so the next record starts at a new
            ' slot.
            PhoneRecMulti_Cnt += 1
        Next i

        GridPhone.RowCount = PhoneRecMulti_Cnt

        Dim GPcnt As Integer = 0

        If PhoneCols > 0 Then

            For PhRcnt As Integer = 0 To PhoneRecMulti_Cnt - 1
                GridPhone.Rows(GPcnt).Height = MeisaiGrid_RowHeight

                For i As Integer = 0 To PhoneName_Cnt - 1
                    If PhoneName(i).Use = 1 Then
                        ' Values are written without TelNumberFormat here; the ExtNumber and
                        ' SmartPhone fields were already formatted during the split.
                        GridPhone.Item(COL_HeadCnt + PhoneName(i).Pos - 1, GPcnt).Value = cPhone.GetFieldData(PhoneName(i).Value, PhoneRecMulti(PhRcnt))
                    End If
                Next i
                ' The hidden columns carry both the index into PhoneRec and the index into
                ' PhoneRecMulti, so a row can be traced to its source record and to its per-type
                ' copy.
                GridPhone.Item(COL_HeadCnt + PhoneCols + COL_RecIdx, GPcnt).Value = PhoneRecMulti(PhRcnt).OriginalIndex
                GridPhone.Item(COL_HeadCnt + PhoneCols + COL_MultiRecIdx, GPcnt).Value = PhRcnt
                GPcnt += 1
            Next PhRcnt
        End If
        cPhone = Nothing

        ' As in MeisaiGrid_Disp, a PhoneCols of 0 leaves the grid with no rows.
        GridPhone.RowCount = GPcnt

        TabNameSub.Tag = ""
        PhoneRec_Filter()

        ' The same first-visible-row scroll as in MeisaiGrid_Disp.
        If GridPhone.RowCount > 0 Then
            For i As Integer = 0 To GridPhone.RowCount - 1
                If GridPhone.Rows(i).Visible = True Then
                    GridPhone.FirstDisplayedScrollingRowIndex = i
                    Exit For
                End If
            Next
        End If

        GridPhone.CurrentCell = Nothing
    End Sub


    ''' <summary>
    ''' Trims the number and, in "-" mode, rewrites an 11-character numeric string with no hyphen as
    ''' 3-4-4 digits, so "09012345678" becomes "090-1234-5678". Any other input or mode comes back
    ''' trimmed but otherwise unchanged. An exception inside the Try also returns the trimmed input.
    ''' </summary>
    Private Function TelNumberFormat(ByVal tel As String, Optional mode As String = "-") As String
        tel = tel.Trim
        Dim Ret_Str As String = tel
        Dim ex As Exception

        Try
            '表記整形開始
            Select Case mode
                Case "-"
                    If tel.Length = 11 AndAlso IsNumeric(tel) AndAlso InStr(tel, "-") = 0 Then
                        Ret_Str = tel.Substring(0, 3) & "-" & tel.Substring(3, 4) & "-" & tel.Substring(7, 4)
                    End If
            End Select
        Catch ex
        End Try


        Return Ret_Str
    End Function

    ''' <summary>
    ''' Repaints alternating row colours counting only visible rows, so hidden rows do not break the
    ''' stripe pattern. For example, if rows 0, 2 and 3 are visible and row 1 is hidden, they get
    ''' Color_Back1, Color_Back2 and Color_Back1.
    ''' </summary>
    Private Sub MeisaiGrid_SetBackColor()
        Dim setColor As Color

        Dim cntChk As Integer = 0
        For rowCnt As Integer = 0 To GridPhone.RowCount - 1
            If GridPhone.Rows(rowCnt).Visible Then

                setColor = If(cntChk Mod 2 = 0, Color_Back1, Color_Back2)

                ' Only the first cell is checked. If it already has the wanted colour the row is
                ' left as it is, which avoids restyling every cell on each call.
                If GridPhone.Rows(rowCnt).Cells(0).Style.BackColor <> setColor Then
                    For Each item As DataGridViewCell In GridPhone.Rows(rowCnt).Cells
                        item.Style.BackColor = setColor
                    Next
                End If
                cntChk += 1
            End If
        Next rowCnt

    End Sub

    ''' <summary>
    ''' Local_Unload runs first, while child-form references and control states can still be read
    ''' for the saved settings. Any open child forms are then closed; the ?. skips those that were
    ''' never opened.
    ''' </summary>
    Private Sub Me_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

        Local_Unload()

        cPhonePersonal?.Close()
        cPhoneDisp?.Close()
        cPhoneIconSearch?.Close()

        cPhoneContactList?.Close()
    End Sub

    ''' <summary>
    ''' Collects the form's view state as a "|"-separated key/value string and hands it, with the
    ''' form, to All_UNload, then calls BackupMDB. For example, tab 2 selected, personal form open,
    ''' floor panel hidden and only ChkDoctor checked starts
    ''' "KanaIndex|2|DispPersonal|1|DispFloor|0|ChkDoctor|1|ChkNurse|0|...".
    ''' </summary>
    Public Sub Local_Unload()
        Dim cCommon As New DevClassLib.ClassCommon
        Dim ExcuteData As String
        ExcuteData = "KanaIndex|" & TabName.SelectedIndex
        ' DispPersonal records only whether cPhonePersonal currently refers to a form.
        ExcuteData &= "|DispPersonal|" & If(cPhonePersonal Is Nothing, "0", "1")
        ExcuteData &= "|DispFloor|" & If(PnlBase.Visible, "1", "0")
        ExcuteData &= "|ChkDoctor|" & If(ChkDoctor.Checked, "1", "0")
        ExcuteData &= "|ChkNurse|" & If(ChkNurse.Checked, "1", "0")

        ExcuteData &= "|ChkComedical|" & If(ChkComedical.Checked, "1", "0")
        ExcuteData &= "|ChkOfficework|" & If(ChkOfficework.Checked, "1", "0")


        ExcuteData &= "|FloorOnly|" & Ini_FloorOnly
        ExcuteData &= "|ChangeDispDate|" & Ini_ChangeDispDate
        ExcuteData &= "|ChangeDispShow|" & If(Ini_ChangeDispAuto, "1", "0")
        ' A left edge between -100 and 0 (exclusive) is snapped to 0 before All_UNload receives
        ' the form; positions further off-screen are kept as they are.
        If Me.Left < 0 AndAlso Me.Left > -100 Then
            Me.Left = 0
        End If

        cCommon.All_UNload(Me, "Close", "", "", 0, 0, 0, 0, 0, 0, ExcuteData)

        BackupMDB()
    End Sub

    ''' <summary>
    ''' Gray text counts as an empty search. The text is first offered to SearchCommand. Only when
    ''' it is not a command does a new PhoneDisp open with the text and the AND/OR choice, replacing
    ''' any open one.
    ''' </summary>
    Private Sub BtnSearch_Click(sender As Object, e As EventArgs) Handles BtnSearch.Click
        Dim strSearch As String
        If TxtSearch.ForeColor = Color.Gray Then
            strSearch = ""
        Else
            TxtSearch.Text = TxtSearch.Text.Trim
            strSearch = TxtSearch.Text
        End If

        If SearchCommand(strSearch) = True Then
            'コマンド実行
        Else
            'まず閉じる
            cPhoneDisp?.Close()
            Dim strSearchOpt As String = If(ChkSearchAnd.Checked, "AND", "OR")
            cPhoneDisp = New PhoneDisp("", strSearch, strSearchOpt, "", R_UserCode)
            cPhoneDisp.Show()

            '前回検索文字列の更新
            Bak_SearchText = strSearch
            ' Both saved values are updated only for real searches; command text leaves them
            ' unchanged.
            Bak_SearchOpt = strSearchOpt

            ' Setting TopMost to True then False brings the new window to the front without
            ' keeping it above other windows. Any exception is ignored.
            Try
                cPhoneDisp.TopMost = True
                cPhoneDisp.TopMost = False
            Catch ex As Exception
            End Try

        End If

    End Sub


    ''' <summary>
    ''' Returns True when the text was handled as a command, so BtnSearch_Click skips the normal
    ''' search; False lets the text run as a search. Apart from the exact "ボタン復活"/"##b" and
    ''' "#special" matches, commands are recognised by a case-insensitive prefix, checked in the
    ''' order written.
    ''' </summary>
    Private Function SearchCommand(ByVal command As String) As Boolean
        Dim rtn As Boolean
        Dim tmp As String

        Select Case command.Trim
            Case "ボタン復活", "##b"

                'リストフォームテーブル描画
                PanelSw_Body("Floor")
                PnlButton2.Show()         'テンキー・ボタンテーブル描画
                TxtSearch.Text = ""
                rtn = True
            Case Else
                ' "#floor" and "#exact" are recognised but return False, so their full text is
                ' passed to PhoneDisp as a search string.
                If command.ToLower.StartsWith("#floor") Then
                    rtn = False
                Else
                    If command.ToLower.StartsWith("#exact") Then
                        rtn = False
                    Else
                        If command.ToLower.StartsWith("#xlsview") Then 'Excel表示
                            Dim strtmp As String
                            strtmp = command.Substring("#xlsview".Length).Trim
                            Excel_View(strtmp, "ReadOnly")
                            rtn = True
                        Else
                            ' The Japanese keyword is matched on the original text without
                            ' lowering.
                            If command.ToLower.StartsWith("#personal") OrElse command.StartsWith("パーソナル") Then 'パーソナル一覧（患者毎）
                                tmp = GetSplitData(1, command, " ")
                                PersonalList_Show("Personal", tmp)
                                rtn = True
                            Else
                                If command.ToLower = "#special" Then 'パーソナル一覧（PRG管理）
                                    PersonalList_Show("Special", "")
                                    rtn = True
                                Else
                                    If command.ToLower.StartsWith("#fchange") Then 'フロア表示切替
                                        ' The floor change happens only while the floor panel is
                                        ' showing, but the command is consumed either way.
                                        If PnlBase.Visible Then
                                            Floor_Change(GetSplitData(1, command, " "), "")
                                        End If
                                        rtn = True
                                    Else
                                        If command.ToLower.StartsWith("#builder") Then
                                            Dim BuilderName As String
                                            BuilderName = GetSplitData(1, command, " ")
                                            ' An empty argument or "1" opens the PhoneDetail
                                            ' builder, "2" PhoneContact and "3" PhoneContactAns.
                                            ' Any other argument is passed on unchanged as the
                                            ' builder name.
                                            If BuilderName = "" Then
                                                BuilderName = "PhoneDetail"
                                            Else
                                                If BuilderName = "1" Then
                                                    BuilderName = "PhoneDetail"
                                                Else
                                                    If BuilderName = "2" Then
                                                        BuilderName = "PhoneContact"
                                                    Else
                                                        If BuilderName = "3" Then
                                                            BuilderName = "PhoneContactAns"
                                                        End If
                                                    End If
                                                End If
                                            End If
                                            cDetailScreenBuilder?.Close()
                                            cDetailScreenBuilder = New DetailScreenBuilder(BuilderName, "", "")
                                            cDetailScreenBuilder.Show()
                                            rtn = True
                                        Else
                                            ' This only sets IsAdminMode. It takes effect at the
                                            ' next PhoneRec_Read, which then skips MaskStatus, and
                                            ' in the "#migration" check.
                                            If command.ToLower.StartsWith("#adminmode") Then
                                                IsAdminMode = True
                                                TxtSearch.Text = ""
                                                rtn = True
                                            Else
                                                If command.ToLower.StartsWith("#adminoff") Then '管理者モード解除
                                                    IsAdminMode = False
                                                    TxtSearch.Text = ""
                                                    rtn = True
                                                Else
                                                    If command.ToLower.StartsWith("#phoneimport") Then
                                                        ' An existing import form is closed and disposed
                                                        ' before a new one is created.
                                                        If cPhoneImport IsNot Nothing Then
                                                            cPhoneImport.Close()
                                                            cPhoneImport.Dispose()
                                                        End If
                                                        cPhoneImport = New PhoneImport("", R_UserCode)
                                                        cPhoneImport.Show()
                                                        rtn = True
                                                    Else
                                                        If command.ToLower.StartsWith("#phoneiconsearch") Then '電話帳アイコン検索表示
                                                            PicFloor_AddIcon("Admin")
                                                            rtn = True
                                                        Else
                                                            If command.ToLower.StartsWith("#contactlist") Then
                                                                cPhoneContactList?.Close()
                                                                cPhoneContactList = New PhoneContactList(R_UserCode)
                                                                cPhoneContactList.Show()
                                                                rtn = True
                                                            Else
                                                                If command.ToLower.StartsWith("#contactanswer") Then
                                                                    tmp = GetSplitData(1, command, " ")
                                                                    cPhoneContactAns?.Close()
                                                                    ' Val turns the argument into the record key; a
                                                                    ' missing or non-numeric argument gives 0.
                                                                    cPhoneContactAns = New PhoneContactAns("Upd", R_UserCode, "", "") With {.TargetRecordKey = Val(tmp)}
                                                                    cPhoneContactAns.Show()
                                                                    rtn = True
                                                                Else
                                                                    If command.ToLower.StartsWith("#redisp") Then
                                                                        If GridPhone.SortedColumn IsNot Nothing Then
                                                                            GridPhone.SortedColumn.HeaderCell.SortGlyphDirection = SortOrder.None
                                                                        End If

                                                                        PhoneRec_Redisp()
                                                                        rtn = True
                                                                    Else
                                                                        If command.ToLower.StartsWith("#migration") Then
                                                                            Dim strMode As String = GetSplitData(1, command, " ")
                                                                            ' Migration opens when admin mode is on or the
                                                                            ' argument is "1"; otherwise a message is shown.
                                                                            ' True is returned in both cases, so no search runs.
                                                                            If IsAdminMode Or strMode.ToLower = "1" Then
                                                                                cPhoneMigration?.Close()
                                                                                cPhoneMigration = New PhoneMigration("MergeJCode", R_UserCode, "", "")
                                                                                cPhoneMigration.Show()
                                                                            Else
                                                                                MessageBox.Show("データ移行は管理者モードでのみ実行できます。", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                                            End If
                                                                            rtn = True
                                                                        Else
                                                                            If command.ToLower.StartsWith("#newrecord") Then '新規
                                                                                Phone_DetailInputStart(0, "Add")
                                                                                rtn = True
                                                                            Else
                                                                                If command.ToLower.StartsWith("#changedisp") Then '表示順変更
                                                                                    ShowChangeDisp()
                                                                                    rtn = True
                                                                                Else
                                                                                    ' Unrecognised text returns False and is searched as
                                                                                    ' normal.
                                                                                    rtn = False
                                                                                End If
                                                                            End If
                                                                        End If
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
        End Select
        Return rtn
    End Function

    Private Sub TxtSearch_GotFocus(sender As Object, e As EventArgs) Handles TxtSearch.GotFocus
        ' Only once Flg_Shown is set does focus clear the gray text and switch to black. All text
        ' is then selected so typing replaces it.
        If Flg_Shown Then
            If TxtSearch.ForeColor = Color.Gray Then
                TxtSearch.Text = ""
                TxtSearch.ForeColor = Color.Black
            End If
            TxtSearch.SelectionStart = 0
            TxtSearch.SelectionLength = TxtSearch.Text.Length

        End If
    End Sub

    Private Sub TxtSearch_MouseUp(sender As Object, e As MouseEventArgs) Handles TxtSearch.MouseUp
        ' A click that leaves the caret at the end with nothing selected selects the whole text
        ' instead, so a single click readies the box for a new entry.
        If TxtSearch.SelectionLength = 0 AndAlso TxtSearch.SelectionStart = TxtSearch.Text.Length Then
            TxtSearch.SelectionStart = 0
            TxtSearch.SelectionLength = TxtSearch.Text.Length
        End If
    End Sub

    Private Sub TxtSearch_KeyDown(sender As Object, e As KeyEventArgs) Handles TxtSearch.KeyDown

        Select Case e.KeyCode
            Case Keys.Enter
                ' Suppressing the key keeps Enter from being typed into the box. The search runs
                ' through BtnSearch so both paths share its logic, and any CR/LF still present is
                ' removed afterward.
                e.SuppressKeyPress = True
                e.Handled = True
                BtnSearch.PerformClick()
                TxtSearch.Text = TxtSearch.Text.Replace(vbCrLf, "")
        End Select
    End Sub

End Class
