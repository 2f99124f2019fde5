' Parses a search command typed into the phone-directory screen, prepares the window title for
' that search and rebuilds the result grid. CommandAnalysis reads the first token of R_SearchText
' to choose R_DispType, fills the building, floor, department and phone-type fields, and rewrites
' R_SearchText to hold only the remaining search terms. Frm_InitialConfig then builds SearchTitle
' from those same fields, so it must run after CommandAnalysis. MeisaiGrid_Init rebuilds
' GridPhone's columns from the PhoneName layout table and is independent of the parsed command.
Imports system.Data.OleDb
Imports System.Drawing.Printing
Imports DevClassLib

Partial Public Class PhoneDisp
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Requires R_SearchText to hold at least one element, because element 0 is read before any
    ''' length check. IsExactMatching, WithPhoneType and WithOccupation are only ever set to True
    ''' here, so resetting them is up to the caller.
    ''' </summary>
    Private Sub CommandAnalysis()

        ' The match ignores case, so "#FLOOR" and "#floor" pick the same branch. A trailing "!" on
        ' a floor-style command turns on exact matching.
        Select Case R_SearchText(0).ToLower

            ' Argument layout is "#floor building floor names...", and "*" stands for an empty
            ' value. For example, "#floor! B1 3F abc" gives exact matching, building B1, floor 3F,
            ' a floor table built from 3F, and R_SearchText = GetRelatedFamilyName({"abc"}).
            Case "#floor", "#floor!"
                R_DispType = "フロア"

                If R_SearchText(0).EndsWith("!") = True Then
                    IsExactMatching = True
                End If

                ' These fields are cleared first so that values left over from an earlier command
                ' cannot leak into this one when arguments are omitted.
                R_SearchBuilding = ""
                R_SearchFloor = ""
                ReDim R_SearchFloorTbl(-1)

                If R_SearchText.Length >= 2 Then
                    R_SearchBuilding = R_SearchText(1)
                    If R_SearchBuilding = "*" Then
                        R_SearchBuilding = ""
                    End If
                End If
                If R_SearchText.Length >= 3 Then
                    R_SearchFloor = R_SearchText(2)
                    If R_SearchFloor = "*" Then
                        R_SearchFloor = ""
                    End If
                End If

                ' The floor lookup table is built only when a concrete floor was given; otherwise
                ' it stays as an empty array.
                If R_SearchFloor <> "" Then
                    'フロア名の検索テーブル作成
                    R_SearchFloorTbl = GetRelatedFloorName(R_SearchFloor)
                End If

                ' Everything from index 3 onward is moved down to the front of the array and blank
                ' entries are dropped. dst_indx never passes inx, so no value is overwritten
                ' before it has been read. With {"#floor","A","*","","x"}, index 3 is blank and
                ' the result is {"x"}; if every entry is blank, dst_indx stays 0 and the ReDim
                ' leaves an empty array.
                If R_SearchText.Length >= 4 Then
                    Dim dst_indx As Integer = 0
                    For inx As Integer = 3 To R_SearchText.Length - 1
                        If R_SearchText(inx).Trim <> "" Then
                            R_SearchText(dst_indx) = R_SearchText(inx)
                            dst_indx = dst_indx + 1
                        End If
                    Next
                    ReDim Preserve R_SearchText(dst_indx - 1)

                    R_SearchText = GetRelatedFamilyName(R_SearchText)

                Else
                    ' When no name terms follow, R_SearchText becomes an empty array, which
                    ' Frm_InitialConfig checks through Length > 0.
                    ReDim R_SearchText(-1)
                End If


            ' Works like "#floor" with one more positional argument: "#f_depart building floor
            ' department names...". Name terms start at index 4, and "*" still means empty.
            Case "#f_depart", "#f_depart!"
                R_DispType = "フロア_部門"

                If R_SearchText(0).EndsWith("!") = True Then
                    IsExactMatching = True
                End If

                R_SearchBuilding = ""
                R_SearchFloor = ""
                ReDim R_SearchFloorTbl(-1)
                R_SearchDepart = ""

                If R_SearchText.Length >= 2 Then
                    R_SearchBuilding = R_SearchText(1)
                    If R_SearchBuilding = "*" Then
                        R_SearchBuilding = ""
                    End If
                End If
                If R_SearchText.Length >= 3 Then
                    R_SearchFloor = R_SearchText(2)
                    If R_SearchFloor = "*" Then
                        R_SearchFloor = ""
                    End If
                End If

                If R_SearchFloor <> "" Then
                    'フロア名の検索テーブル作成
                    R_SearchFloorTbl = GetRelatedFloorName(R_SearchFloor)
                End If

                If R_SearchText.Length >= 4 Then
                    R_SearchDepart = R_SearchText(3)
                    If R_SearchDepart = "*" Then
                        R_SearchDepart = ""
                    End If
                End If

                If R_SearchText.Length >= 5 Then
                    Dim dst_indx As Integer = 0
                    For inx As Integer = 4 To R_SearchText.Length - 1
                        If R_SearchText(inx).Trim <> "" Then
                            R_SearchText(dst_indx) = R_SearchText(inx)
                            dst_indx = dst_indx + 1
                        End If
                    Next
                    ReDim Preserve R_SearchText(dst_indx - 1)

                    R_SearchText = GetRelatedFamilyName(R_SearchText)
                Else
                    ReDim R_SearchText(-1)
                End If

            ' This layout has no building argument: "#f_phone floor department phonetype
            ' names...". R_SearchBuilding is still cleared, so it stays empty for this display
            ' type.
            Case "#f_phone", "#f_phone!", "#f_phonetype", "#f_phonetype!" '20190118 追加

                R_DispType = "フロア_部門_電話種別"

                If R_SearchText(0).EndsWith("!") = True Then
                    IsExactMatching = True
                End If

                R_SearchBuilding = ""
                R_SearchFloor = ""
                ReDim R_SearchFloorTbl(-1)

                R_SearchDepart = ""
                R_SearchPhoneType = ""

                If R_SearchText.Length >= 2 Then
                    R_SearchFloor = R_SearchText(1)
                    '20190118 追加
                    If R_SearchFloor = "*" Then
                        R_SearchFloor = ""
                    End If
                End If

                If R_SearchFloor <> "" Then
                    'フロア名の検索テーブル作成
                    R_SearchFloorTbl = GetRelatedFloorName(R_SearchFloor)
                End If
                If R_SearchText.Length >= 3 Then
                    R_SearchDepart = R_SearchText(2)
                    If R_SearchDepart = "*" Then
                        R_SearchDepart = ""
                    End If
                End If
                If R_SearchText.Length >= 4 Then
                    R_SearchPhoneType = R_SearchText(3)
                    If R_SearchPhoneType = "*" Then
                        R_SearchPhoneType = ""
                    End If
                End If

                If R_SearchText.Length >= 5 Then
                    Dim dst_indx As Integer = 0
                    For inx As Integer = 4 To R_SearchText.Length - 1
                        If R_SearchText(inx).Trim <> "" Then
                            R_SearchText(dst_indx) = R_SearchText(inx)
                            dst_indx = dst_indx + 1
                        End If
                    Next
                    ReDim Preserve R_SearchText(dst_indx - 1)

                    R_SearchText = GetRelatedFamilyName(R_SearchText)
                Else
                    ReDim R_SearchText(-1)
                End If

                '20190118 追加
            Case "#f_occupation", "#f_occupation!", "#f_occ", "#f_occ!"
                R_DispType = "フロア_職種"

                If R_SearchText(0).EndsWith("!") = True Then
                    IsExactMatching = True
                End If

                R_SearchBuilding = ""
                R_SearchFloor = ""
                ReDim R_SearchFloorTbl(-1)

                R_SearchDepart = ""
                R_SearchPhoneType = ""

                If R_SearchText.Length >= 2 Then
                    R_SearchFloor = R_SearchText(1)
                    '20190118 追加
                    If R_SearchFloor = "*" Then
                        R_SearchFloor = ""
                    End If
                End If

                If R_SearchFloor <> "" Then
                    'フロア名の検索テーブル作成
                    R_SearchFloorTbl = GetRelatedFloorName(R_SearchFloor)
                End If
                If R_SearchText.Length >= 3 Then
                    R_SearchDepart = R_SearchText(2)
                    If R_SearchDepart = "*" Then
                        R_SearchDepart = ""
                    End If
                End If
                If R_SearchText.Length >= 4 Then
                    R_SearchPhoneType = R_SearchText(3)
                    If R_SearchPhoneType = "*" Then
                        R_SearchPhoneType = ""
                    End If
                End If

                If R_SearchText.Length >= 5 Then
                    Dim dst_indx As Integer = 0
                    For inx As Integer = 4 To R_SearchText.Length - 1
                        If R_SearchText(inx).Trim <> "" Then
                            R_SearchText(dst_indx) = R_SearchText(inx)
                            dst_indx = dst_indx + 1
                        End If
                    Next
                    ReDim Preserve R_SearchText(dst_indx - 1)

                    R_SearchText = GetRelatedFamilyName(R_SearchText)
                Else
                    ReDim R_SearchText(-1)
                End If


            ' These keywords set only the display type and leave R_SearchText untouched, so the
            ' keyword itself remains in element 0.
            Case "#doctor"
                R_DispType = "医師"
            Case "#nurse"
                R_DispType = "看護師"
            Case "#comedical"
                R_DispType = "コメディカル"
            Case "#officework"
                R_DispType = "事務"
            Case "#pharmacist"
                R_DispType = "薬剤師"
            ' Only the first argument is kept, copied into element 0, and the array is not shrunk.
            ' "#occupation" with no argument leaves element 0 blank.
            Case "#occupation"
                R_DispType = "職種"
                If R_SearchText.Length >= 2 Then
                    R_SearchText(0) = R_SearchText(1)
                Else
                    R_SearchText(0) = ""
                End If
            ' Every argument is shifted left by one and the array is cut by one, which drops the
            ' keyword. For example, {"#phonetype","PHS","x"} becomes {"PHS","x"}.
            Case "#phonetype"
                R_DispType = "電話種別"
                If R_SearchText.Length >= 2 Then
                    For inx As Integer = 1 To R_SearchText.Length - 1
                        R_SearchText(inx - 1) = R_SearchText(inx)
                    Next
                    ReDim Preserve R_SearchText(R_SearchText.Length - 1 - 1)
                Else
                    R_SearchText(0) = ""
                End If
            ' When the argument passes IsPhoneNumber, it is expanded into whatever
            ' GetRelatedPhoneNumber returns. Otherwise the array is cut to one element holding the
            ' raw text, so anything after the first argument is dropped.
            Case "#number"
                R_DispType = "番号"
                If R_SearchText.Length >= 2 Then
                    Dim SearchNum As String = R_SearchText(1)
                    If IsPhoneNumber(SearchNum) = True Then
                        R_SearchText = GetRelatedPhoneNumber(SearchNum)
                    Else
                        ReDim R_SearchText(0)
                        R_SearchText(0) = SearchNum
                    End If
                Else
                    R_SearchText(0) = ""
                End If
            ' Reached when the first token is empty and means show everything. R_SearchText is
            ' left unchanged.
            Case ""
                R_DispType = "全表示"
            ' This branch handles free text that is not a command. A leading "#exact" is stripped
            ' and turns on exact matching; then the terms are tried as an extension number and,
            ' failing that, as name terms.
            Case Else

                '2016/04/20 exact指定の場合
                If R_SearchText(0).ToLower = "#exact" Then
                    IsExactMatching = True      '完全一致
                    If R_SearchText.Length >= 2 Then
                        For inx As Integer = 1 To R_SearchText.Length - 1
                            R_SearchText(inx - 1) = R_SearchText(inx)
                        Next
                        ' The array shrinks by one after the shift. "#exact" on its own instead
                        ' leaves a single blank element, which Frm_InitialConfig later shows as a
                        ' search of everything.
                        ReDim Preserve R_SearchText(R_SearchText.Length - 1 - 1)
                    Else
                        'exact単独
                        R_SearchText(0) = ""
                    End If
                End If

                ' IsPhoneNumber is given the whole term array here, unlike the "#number" branch,
                ' which passes a single string.
                If IsPhoneNumber(R_SearchText) = True Then         '内線番号
                    R_DispType = "内線番号"

                Else
                    ' Phone-type and occupation detection only set flags and do not change the
                    ' terms; both flags can be set for the same input.
                    If IsPhoneType(R_SearchText) = True Then         '電話種別名
                        WithPhoneType = True
                    End If

                    If IsOccupation(R_SearchText) = True Then       '職種名
                        WithOccupation = True
                    End If

                    ' The "_Cmd" variant is used when IsAndSearch is set. Its output may contain
                    ' the "##(", "##)", "##AND" and "##OR" tokens that Frm_InitialConfig renders.
                    If IsAndSearch = True Then
                        R_SearchText = GetRelatedFamilyName_Cmd(R_SearchText)

                    Else
                        R_SearchText = GetRelatedFamilyName(R_SearchText)

                    End If
                End If

        End Select
    End Sub

    ''' <summary>
    ''' Builds the window caption from the fields CommandAnalysis filled, then resets the tab title
    ''' and the count label.
    ''' </summary>
    Private Sub Frm_InitialConfig()

        Select Case R_DispType
            Case "フロア"

                ' Produces text such as "( B1 & 3F & (abc) )". A field that "*" cleared shows as
                ' empty between the ampersands.
                SearchTitle = "( " & R_SearchBuilding & " & " & R_SearchFloor
                If R_SearchText.Length > 0 Then
                    SearchTitle = SearchTitle & " & (" & String.Join(" ", R_SearchText) & ")"
                End If
                SearchTitle = SearchTitle & " )"

            Case "フロア_部門"

                SearchTitle = "( " & R_SearchBuilding & " & " & R_SearchFloor & " & " & R_SearchDepart
                If R_SearchText.Length > 0 Then
                    SearchTitle = SearchTitle & " & (" & String.Join(" ", R_SearchText) & ")"
                End If
                SearchTitle = SearchTitle & " )　【部門検索】"

            Case "フロア_部門_電話種別"
                ' These display types have no building argument, so the title starts with the
                ' floor.
                SearchTitle = "( " & R_SearchFloor & " & " & R_SearchDepart & " & " & R_SearchPhoneType
                If R_SearchText.Length > 0 Then
                    SearchTitle = SearchTitle & " & (" & String.Join(" ", R_SearchText) & ")"
                End If
                SearchTitle = SearchTitle & " )"

                '20190118追加
            Case "フロア_職種"
                ' For this type, R_SearchDepart and R_SearchPhoneType hold the third and fourth
                ' command arguments, and any name terms are shown under an occupation label.
                SearchTitle = "( " & R_SearchFloor & " & " & R_SearchDepart & " & " & R_SearchPhoneType
                If R_SearchText.Length > 0 Then
                    SearchTitle = SearchTitle & " & 職種(" & String.Join(" ", R_SearchText) & ")"
                End If
                SearchTitle = SearchTitle & " )"


            Case "医師", "看護師", "コメディカル", "事務", "薬剤師" '-------------------------------#職種指定
                SearchTitle = R_DispType

            Case "職種", "電話種別" '-------------------------------#職種 , #電話種別
                ' Element 0 holds the argument kept by the "#occupation" branch or the first
                ' shifted term from "#phonetype".
                SearchTitle = R_DispType & " (" & R_SearchText(0) & ")"

            ' Nothing is assigned in this case, so SearchTitle keeps whatever value it already
            ' had.
            Case "パーソナル" '-------------------------------#名前

            Case "番号", "内線番号"  '-------------------------#番号 ,電話番号指定

                SearchTitle = R_DispType & " (" & R_SearchText(0) & ")"

            Case Else '--------------------------------------上記以外

                ' A blank first term means no filter, which covers an empty command and "#exact"
                ' on its own.
                If R_SearchText(0).Trim = "" Then
                    SearchTitle = "( 全件検索 )"
                Else
                    If IsAndSearch Then

                        ' The new text is appended to the existing SearchTitle rather than
                        ' replacing it. Structural tokens become readable symbols, so
                        ' {"##(","a","##OR","b","##)","##AND","c"} renders as "(a b) & c".
                        SearchTitle = SearchTitle & "　( "
                        For inxOr As Integer = 0 To R_SearchText.Length - 1
                            Select Case R_SearchText(inxOr)
                                Case "##("
                                    SearchTitle = SearchTitle & "("
                                Case "##)"
                                    SearchTitle = SearchTitle & ")"
                                Case "##AND"
                                    SearchTitle = SearchTitle & " & "
                                Case "##OR"
                                    SearchTitle = SearchTitle & " "
                                Case Else
                                    SearchTitle = SearchTitle & R_SearchText(inxOr)
                            End Select
                        Next
                        SearchTitle = SearchTitle & " )"

                    Else
                        ' IsAndSearch is False in this branch, so the terms are joined with single
                        ' spaces.
                        SearchTitle = "( " & String.Join(If(IsAndSearch, " & ", " "), R_SearchText) & " )"
                    End If
                End If
        End Select

        Me.Text = "電話帳検索一覧　" & SearchTitle
        Me.TabMain.TabPages(0).Text = PhoneTabName
        LblCount.Text = ""

    End Sub

    ''' <summary>
    ''' The grid is hidden while its columns are rebuilt and shown again only after Filter_Init, so
    ''' the user never sees a half-configured layout.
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

        ' The column count is the header columns, plus one per phone column, plus two hidden
        ' trailing columns used for record indexes.
        GridPhone.ColumnCount = COL_HeadCnt + PhoneCols + 2
        ' Only entries with Use = 1 are configured. Pos is 1-based, so Pos 1 maps to column
        ' COL_HeadCnt. Width is scaled by R_scale as a percentage: a width of 120 with R_scale
        ' "150" gives 180.
        For inx As Integer = 0 To PhoneName_Cnt - 1
            If PhoneName(inx).Use = 1 Then
                GridPhone.Columns(COL_HeadCnt + PhoneName(inx).Pos - 1).Width = CInt(PhoneName(inx).Width * (Val(R_scale) / 100))
                GridPhone.Columns(COL_HeadCnt + PhoneName(inx).Pos - 1).HeaderText = PhoneName(inx).Title
                ' Only these three alignments are applied. Any other value leaves the column's
                ' default alignment.
                Select Case PhoneName(inx).Alignment
                    Case enl.MIDDLE_LEFT
                        GridPhone.Columns(COL_HeadCnt + PhoneName(inx).Pos - 1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                    Case enl.MIDDLE_CENTER
                        GridPhone.Columns(COL_HeadCnt + PhoneName(inx).Pos - 1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    Case enl.MIDDLE_RIGHT
                        GridPhone.Columns(COL_HeadCnt + PhoneName(inx).Pos - 1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                End Select
            End If
        Next
        ' The font size is scaled by the same R_scale percentage as the column widths, so text and
        ' columns grow together.
        GridPhone.Font = New Font(MeisaiGrid_FontName, MeisaiGrid_FontSize * (Val(R_scale) / 100))
        GridPhone.AllowUserToDeleteRows = False
        GridPhone.AllowUserToAddRows = False
        GridPhone.AllowUserToResizeRows = False
        GridPhone.MultiSelect = True
        GridPhone.SelectionMode = DataGridViewSelectionMode.FullRowSelect

        ''index
        GridPhone.Columns(COL_HeadCnt + PhoneCols + COL_RecIdx).Visible = False
        ' These offsets are counted from just past the last phone column, inside the two extra
        ' columns reserved above. The columns stay hidden and read-only so the record keys cannot
        ' be seen or edited.
        GridPhone.Columns(COL_HeadCnt + PhoneCols + COL_RecIdx).ReadOnly = True
        ''phone_id
        GridPhone.Columns(COL_HeadCnt + PhoneCols + COL_MultiRecIdx).Visible = False
        GridPhone.Columns(COL_HeadCnt + PhoneCols + COL_MultiRecIdx).ReadOnly = True

        Filter_Init()
        GridPhone.Visible = True

        ' With no phone columns configured, the row headers are hidden as well.
        If PhoneCols = 0 Then
            GridPhone.RowHeadersVisible = False
        End If
    End Sub

End Class
