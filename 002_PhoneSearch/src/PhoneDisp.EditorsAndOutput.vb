' Supports the phone directory form's search, editing, filtering and export. Search text is
' expanded into alternative forms: names into AND/OR token lists built from name-master P02
' entries, floors into 階 and F spellings, and 11-digit numbers into a hyphenated form. Editing
' opens a detail window or an all-field edit window, after a password check unless the form is in
' admin mode. Each window's FormClosed handler redisplays the grid and highlights the changed
' record. Occupation checkboxes and filter buttons drive PhoneRec_Filter, which hides grid rows;
' the shared CheckedChangedEnabel flag keeps the checkbox handlers from re-entering it while code
' sets the boxes. Excel output either copies only the visible rows or opens a separate export
' window.
Option Explicit On

Imports DevClassLib


Partial Public Class PhoneDisp
    Inherits System.Windows.Forms.Form

    '######################################################################################
    '### 名称正規化
    '######################################################################################

    ''' <summary>
    ''' 一括登録名を展開
    ''' </summary>
    ''' <param name="srcNames"></param>
    ''' <returns></returns>
    Private Function GetRelatedFamilyName_Cmd(ByVal srcNames() As String) As String()

        ' Turns srcNames into a search-token list. Names are joined by "##AND" or "##OR" according
        ' to IsAndSearch. A name whose P02 name-master entry has any non-blank yobiTbl value is
        ' replaced by those values, in the form "##(" v1 "##OR" v2 … "##)", and the name itself is
        ' not kept. An entry whose values are all blank keeps the name. Example
        ' with OR search, srcNames {"A","B"}, and A listing X and Y:
        ' {"##(","X","##OR","Y","##)","##OR","B"}. An empty srcNames returns an empty array.
        Dim rtn() As String = {}
        Dim rtnCount As Integer = 0

        Dim srcname As String
        Dim oneName As String
        Dim clsName As New ClassName()
        Dim i As Integer

        ' Every lookup in the loop below uses name division P02; only the name code changes from
        ' one name to the next.
        clsName.KeyD_Name.M09_namedivision = "P02"

        ' Incoming operator tokens are rewritten to single-hash forms before lookup, so they are
        ' searched as ordinary names and stay distinct from the double-hash tokens this method
        ' emits. Arrays are reference types, so the caller's own array holds these rewrites
        ' afterwards.
        For n As Integer = 0 To srcNames.Length - 1
            Select Case srcNames(n)
                Case "##("
                    srcNames(n) = "#("
                Case "##)"
                    srcNames(n) = "#)"
                Case "##AND"
                    srcNames(n) = "#AND"
                Case "##OR"
                    srcNames(n) = "#OR"
                Case Else
            End Select
        Next

        For n As Integer = 0 To srcNames.Length - 1
            ' The joining operator goes before every name except the first, so n names produce n-1
            ' operators at the top level.
            If n > 0 Then
                ReDim Preserve rtn(rtnCount)
                rtn(rtnCount) = If(IsAndSearch, "##AND", "##OR")
                rtnCount += 1
            End If

            i = 0

            srcname = srcNames(n)
            clsName.KeyD_Name.M09_namecode = srcname

            Select Case clsName.NameSelect(13)
                Case "OK"
                    ' Only the first returned record is read, and only yobiTbl slots 1 to 10. i
                    ' counts the non-blank values: the first one is preceded by "##(" and each
                    ' later one by "##OR".
                    For j As Integer = 1 To 10
                        oneName = clsName.Get_Back_Name(0).yobiTbl(j).Trim

                        If oneName <> "" Then
                            If i = 0 Then
                                ReDim Preserve rtn(rtnCount)
                                rtn(rtnCount) = "##("
                                rtnCount += 1
                                i += 1
                            Else
                                ReDim Preserve rtn(rtnCount)
                                rtn(rtnCount) = "##OR"
                                rtnCount += 1
                                i += 1
                            End If

                            ReDim Preserve rtn(rtnCount)
                            rtn(rtnCount) = oneName
                            rtnCount += 1
                        End If
                    Next

                    ReDim Preserve rtn(rtnCount)
                    ' With i = 0 the loop appended nothing, so the original name is added in place
                    ' of a closing bracket and the brackets stay balanced.
                    rtn(rtnCount) = If(i > 0, "##)", srcname)
                    rtnCount += 1
                Case Else
                    ReDim Preserve rtn(rtnCount)
                    rtn(rtnCount) = srcname
                    rtnCount += 1
            End Select

        Next
        Return rtn

    End Function
    ''' <summary>
    ''' フロア名を「階」表記と「F」表記の2通りに展開
    ''' </summary>
    ''' <param name="srcFloor"></param>
    ''' <returns></returns>
    Private Function GetRelatedFloorName(ByVal srcFloor As String) As String()
        Dim rtn() As String = {}
        Dim ret As String = srcFloor
        Dim tmp As String = ""
        Dim tmp2 As String
        Dim tgt As String

        Dim p As Integer

        p = ret.IndexOf("F")

        ' Each F or Ｆ that directly follows a numeric character becomes 階; ToUpper makes a
        ' lowercase f match too. An F at the start or after a non-numeric character is kept, so
        ' "B1F" gives "B1階" while "F棟" stays "F棟".
        For i As Integer = 0 To ret.Length - 1
            tgt = ret.Substring(i, 1)
            Select Case tgt.ToUpper
                Case "F", "Ｆ"
                    If i > 0 AndAlso IsNumeric(ret.Substring(i - 1, 1)) Then
                        tmp = tmp & "階"
                    Else
                        tmp = tmp & tgt
                    End If
                Case Else
                    tmp = tmp & tgt
            End Select
        Next

        ' The second form turns every 階 into F, including one the user typed. Both "3階" and "3F"
        ' therefore yield {"3階","3F"}, and text with neither gives two equal entries.
        tmp2 = tmp.Replace("階", "F")

        ReDim rtn(1)
        rtn(0) = tmp
        rtn(1) = tmp2
        Return rtn
    End Function
    ''' <summary>
    ''' 関連する電話番号を取得
    ''' </summary>
    ''' <param name="searchText"></param>
    ''' <returns></returns>
    Private Function GetRelatedPhoneNumber(ByVal searchText As String) As String()
        Dim rtn() As String

        Dim t As String

        t = searchText.Trim

        ' Only an 11-character numeric value gets a second, hyphenated 3-4-4 form: "09012345678"
        ' also yields "090-1234-5678". Anything else, including an already hyphenated number,
        ' returns a one-element array holding the trimmed text.
        If IsNumeric(t) AndAlso t.Length = 11 Then
            ReDim rtn(1)
            rtn(0) = t
            rtn(1) = t.Substring(0, 3) & "-" & t.Substring(3, 4) & "-" & t.Substring(7)
        Else
            ReDim rtn(0)
            rtn(0) = t
        End If

        Return rtn
    End Function

    '######################################################################################
    '### 電話帳レコード編集
    '######################################################################################

    Private Sub Phone_DetailInputStart(ByVal rowIndex As Integer, Optional ByVal mode As String = "Upd")
        ' Outside admin mode the window needs a password. InputPassword in its default mode
        ' compares the entry with AdminPassword, and a cancel or a wrong entry returns before
        ' anything opens.
        If IsAdminMode = False Then
            If Not InputPassword("詳細入力用のパスワードを入力してください。", "パスワード認証") Then
                Exit Sub
            End If
        End If

        Dim i As Integer

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        ' MainProc.cPhoneDetail holds a single detail window, so any open one is closed before it
        ' is replaced.
        If MainProc.cPhoneDetail IsNot Nothing Then MainProc.cPhoneDetail.Close()
        MainProc.cPhoneDetail = New PhoneDetail(mode, R_UserCode, "", "")

        i = 0
        Select Case mode
            Case "Add"
            Case Else
                ' The grid column at COL_HeadCnt + PhoneCols holds the row's index into PhoneRec,
                ' and the record is found from that cell rather than from rowIndex. In "Add" mode
                ' no target record is set.
                i = Val(GridPhone(COL_HeadCnt + PhoneCols, rowIndex).Value)
                MainProc.cPhoneDetail.TargetPhone = PhoneRec(i).M01_RecordKey
        End Select

        ' The close handler is attached to each new window, because a fresh PhoneDetail is created
        ' on every call.
        AddHandler MainProc.cPhoneDetail.FormClosed, AddressOf Phone_DetailInputClose
        MainProc.cPhoneDetail.Show()
        System.Windows.Forms.Cursor.Current = Cursors.Default

    End Sub
    ''' <summary>
    ''' 登録（編集）画面を閉じた時の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub Phone_DetailInputClose(sender As Object, e As FormClosedEventArgs)
        Dim p As PhoneDetail
        Dim resultMode As String
        Dim targetPhone As String

        p = sender

        resultMode = p.ResultMode
        targetPhone = p.TargetPhone

        ' Only these three result modes change the grid. PhoneRec_Disp runs before
        ' PhoneRec_Hilight, so the highlight searches the redisplayed rows for the record key.
        Select Case resultMode
            Case "Update", "Add", "Delete"
                PhoneRec_Disp("Redisp")
                PhoneRec_Hilight(targetPhone)
        End Select
    End Sub

    Private Sub Phone_RecordEditStart(ByVal rowIndex As Integer)
        If IsAdminMode = False Then
            ' This window checks the same admin password as the detail window; only the prompt
            ' text differs.
            If Not InputPassword("全項目入力用のパスワードを入力してください。", "パスワード認証") Then
                Exit Sub
            End If
        End If

        Dim targetRecNo As Integer

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        ' The PhoneRec index comes from the hidden index column, as in Phone_DetailInputStart, and
        ' the record's key is passed to the edit window.
        targetRecNo = Val(GridPhone(COL_HeadCnt + PhoneCols, rowIndex).Value)
        Dim uniqueCode As String = PhoneRec(targetRecNo).M01_RecordKey

        If MainProc.cPhoneRecEdit IsNot Nothing Then MainProc.cPhoneRecEdit.Close()
        MainProc.cPhoneRecEdit = New PhoneRecEdit(uniqueCode, R_UserCode)
        AddHandler MainProc.cPhoneRecEdit.FormClosed, AddressOf PhoneRecEditClose
        MainProc.cPhoneRecEdit.Show()
        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    Private Sub PhoneRecEditClose(sender As Object, e As FormClosedEventArgs)
        Dim r As PhoneRecEdit
        Dim resultMode As String
        Dim targetCode As String

        r = sender

        resultMode = r.ResultMode
        targetCode = r.TargetCode

        ' Unlike the detail window, only "Update" causes a redisplay and highlight here.
        Select Case resultMode
            Case "Update"
                PhoneRec_Disp("Redisp")
                PhoneRec_Hilight(targetCode)
        End Select

    End Sub


    '######################################################################################
    '### タブ名読込
    '######################################################################################

    Private Sub PersonalList_TabNameLoad(Optional ByVal mode As String = "")
        Dim clsName As New ClassName

        Dim tbInd As Integer
        Dim cd As String
        Dim nmCode As String

        Dim tn As String

        ' The empty Catch swallows any exception, so a failed lookup leaves whatever tab names
        ' were already set.
        Try
            ' Both branches follow the same pattern. They load four default names, then overwrite
            ' them from name-master P01 records whose code equals the key (tab 1) or reads "key:N"
            ' (tab N). The "スペシャル" branch keys on AdminPassword; every other mode keys on
            ' R_UserCode.
            Select Case mode
                Case "スペシャル"
                    SpecialTabName = {"共用1", "共用2", "共用3", "共用4"} '電話帳
                    SpecialTabName_Cnt = SpecialTabName.Length
                    cd = AdminPassword
                    ' With a blank key the default names stay and no lookup is made.
                    If cd.Trim = "" Then Exit Sub

                    clsName.KeyD_Name.M09_namedivision = "P01"
                    clsName.KeyD_Name.M09_namecode = cd

                    Select Case clsName.NameSelect(18)
                        Case "OK"
                            For n As Integer = 0 To clsName.GetRecordCount() - 1
                                nmCode = clsName.Get_Back_Name(n).M09_namecode
                                If nmCode = cd Then
                                    tbInd = 0
                                Else
                                    ' Example with key "U1": codes "U1" and "U1:1" both map to
                                    ' index 0, and "U1:6" maps to 5. A suffix that Val reads as 0
                                    ' gives -1, and the range check skips that record.
                                    tbInd = Val(nmCode.Replace(cd & ":", "")) - 1
                                End If

                                If tbInd >= 0 AndAlso tbInd < MAX_TabCount Then
                                    ' A tab number beyond the defaults grows the array up to that
                                    ' index, bounded by MAX_TabCount. For example, "U1:7" with
                                    ' four defaults gives length 7, and indexes 4 and 5 stay
                                    ' Nothing unless another record fills them.
                                    If tbInd >= SpecialTabName.Length Then ReDim Preserve SpecialTabName(tbInd)

                                    tn = clsName.Get_Back_Name(n).M09_shortname1.Trim
                                    ' A record with a blank short name keeps the default or
                                    ' earlier name for that tab.
                                    If tn <> "" Then
                                        SpecialTabName(tbInd) = tn
                                    End If
                                End If
                            Next
                            ' The count follows the array length after any growth. When the select
                            ' does not return "OK", the count stays at the four defaults.
                            SpecialTabName_Cnt = SpecialTabName.Length
                    End Select

                Case Else
                    PersonalTabName = {"電話帳1", "電話帳2", "電話帳3", "電話帳4"} '電話帳
                    PersonalTabName_Cnt = PersonalTabName.Length

                    clsName.KeyD_Name.M09_namedivision = "P01"
                    clsName.KeyD_Name.M09_namecode = R_UserCode

                    Select Case clsName.NameSelect(18)
                        Case "OK"
                            For n As Integer = 0 To clsName.GetRecordCount() - 1
                                nmCode = clsName.Get_Back_Name(n).M09_namecode
                                If nmCode = R_UserCode Then
                                    tbInd = 0
                                Else
                                    tbInd = Val(nmCode.Replace(R_UserCode & ":", "")) - 1
                                End If

                                If tbInd >= 0 AndAlso tbInd < MAX_TabCount Then
                                    If tbInd >= PersonalTabName.Length Then ReDim Preserve PersonalTabName(tbInd)

                                    tn = clsName.Get_Back_Name(n).M09_shortname1.Trim
                                    If tn <> "" Then
                                        PersonalTabName(tbInd) = tn
                                    End If

                                End If
                            Next
                            PersonalTabName_Cnt = PersonalTabName.Length
                    End Select

            End Select

        Catch ex As Exception

        End Try

    End Sub

    '######################################################################################
    '### フィルタボタン
    '######################################################################################

    Private Sub Button_Load()
        Dim targetButton As Button

        Dim src As Button

        ' When the key-search form exists, its button images are cloned instead of being read from
        ' disk.
        If MainProc.cPhoneKeySearch IsNot Nothing Then
            With MainProc.cPhoneKeySearch
                ' Button_SetParentImage takes both buttons ByRef but replaces neither, so the
                ' write-backs below store the same objects again.
                targetButton = BtnDoctor
                src = .BtnDoctor
                Button_SetParentImage(targetButton, src, "医師")
                .BtnDoctor = src
                BtnDoctor = targetButton

                targetButton = BtnNurse
                src = .BtnNurse
                Button_SetParentImage(targetButton, src, "看護師")
                .BtnNurse = src
                BtnNurse = targetButton

                targetButton = BtnComedical
                src = .BtnComedical
                Button_SetParentImage(targetButton, src, "コメディカル")
                .BtnComedical = src
                BtnComedical = targetButton

                targetButton = BtnOfficework
                src = .BtnOfficework
                Button_SetParentImage(targetButton, src, "事務")
                .BtnOfficework = src
                BtnOfficework = targetButton

                targetButton = BtnExcelOutput
                src = .BtnExcelOutput
                Button_SetParentImage(targetButton, src, "Excel出力")
                .BtnExcelOutput = src
                BtnExcelOutput = targetButton
            End With
        Else
            ' Otherwise images are read from files. The folder comes from M90_yobi10, given a
            ' trailing backslash, and each file name comes from its own config field. If a
            ' file-name field is empty, the path is just the folder, opening it throws, and
            ' Button_SetImage falls back to the text caption.
            Dim defPath As String = PhoneKeySearchConfig.M90_yobi10.Trim
            If defPath.EndsWith("\") = False Then defPath = defPath & "\"

            Dim targetPath As String
            src = BtnDoctor
            targetPath = defPath & PhoneKeySearchConfig.M90_yobi13
            Button_SetImage(src, targetPath, "医師")
            BtnDoctor = src

            src = BtnNurse
            targetPath = defPath & PhoneKeySearchConfig.M90_yobi14
            Button_SetImage(src, targetPath, "看護師")
            BtnNurse = src

            src = BtnComedical
            targetPath = defPath & PhoneKeySearchConfig.M90_yobi15
            Button_SetImage(src, targetPath, "コメディカル")
            BtnComedical = src

            src = BtnOfficework
            targetPath = defPath & PhoneKeySearchConfig.M90_yobi16
            Button_SetImage(src, targetPath, "事務")
            BtnOfficework = src

            src = BtnExcelOutput
            targetPath = defPath & PhoneKeySearchConfig.M90_yobi22
            Button_SetImage(src, targetPath, "Excel出力")
            BtnExcelOutput = src

        End If

    End Sub

    Private Sub Button_SetImage(ByRef targetButton As Button, ByVal imagePath As String, ByVal caption As String)
        Try
            ' A blank path shows the caption as button text with no tooltip. A loaded image clears
            ' the text and moves the caption into the tooltip. A load failure ends in the same
            ' text-only state as a blank path.
            If imagePath <> "" Then
                targetButton.BackgroundImage = CreateImage(imagePath)
                targetButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
                ToolTipBtn.SetToolTip(targetButton, caption)
                targetButton.Text = ""
            Else
                targetButton.BackgroundImage = Nothing
                ToolTipBtn.SetToolTip(targetButton, "")
                targetButton.Text = caption
            End If

        Catch ex As Exception
            targetButton.BackgroundImage = Nothing
            ToolTipBtn.SetToolTip(targetButton, "")
            targetButton.Text = caption
        End Try

    End Sub

    Public Shared Function CreateImage(ByVal filename As String) As Image
        ' The decoded image is copied into a new Bitmap so the stream and the source image can
        ' both be disposed before returning. An image made by Image.FromStream needs its stream
        ' kept open, and the copy avoids that and releases the file.
        Using fs As New System.IO.FileStream(filename, IO.FileMode.Open, IO.FileAccess.Read)
            Using srcImg As Image = Image.FromStream(fs)
                Dim img As Image = New Bitmap(srcImg)
                Return img
            End Using
        End Using
    End Function

    Private Sub Button_SetParentImage(ByRef targetButton As Button, ByRef parentButton As Button, ByVal caption As String)
        Try
            ' A source button without an image leaves the target exactly as it was, including its
            ' text and tooltip. Clone gives the target its own image object.
            If parentButton.BackgroundImage IsNot Nothing Then
                targetButton.BackgroundImage = parentButton.BackgroundImage.Clone
                targetButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
                ToolTipBtn.SetToolTip(targetButton, caption)
                targetButton.Text = ""
            End If

        Catch ex As Exception
            targetButton.BackgroundImage = Nothing
            ToolTipBtn.SetToolTip(targetButton, "")
            targetButton.Text = caption
        End Try
    End Sub

    Private Sub BtnDoctor_Click(sender As Object, e As EventArgs) Handles BtnDoctor.Click
        ' Toggling the box raises its CheckedChanged event. When CheckedChangedEnabel is True,
        ' that handler clears the all-occupations box and filters, and the explicit call here then
        ' filters again.
        ChkDoctor.Checked = Not ChkDoctor.Checked
        PhoneRec_Filter()
    End Sub

    Private Sub BtnNurse_Click(sender As Object, e As EventArgs) Handles BtnNurse.Click
        ChkNurse.Checked = Not ChkNurse.Checked
        PhoneRec_Filter()
    End Sub

    Private Sub BtnComedical_Click(sender As Object, e As EventArgs) Handles BtnComedical.Click
        ChkComedical.Checked = Not ChkComedical.Checked
        PhoneRec_Filter()
    End Sub

    Private Sub BtnOfficework_Click(sender As Object, e As EventArgs) Handles BtnOfficework.Click
        ChkOfficework.Checked = Not ChkOfficework.Checked
        PhoneRec_Filter()
    End Sub

    Private Sub ChkComedical_CheckedChanged(sender As Object, e As EventArgs) Handles ChkComedical.CheckedChanged
        ' The flag is False while code sets several boxes at once, so one batch does not start a
        ' filter for each box.
        If CheckedChangedEnabel Then
            ChkAllOccupation.Checked = False
            PhoneRec_Filter()
        End If
    End Sub

    Private Sub ChkDoctor_CheckedChanged(sender As Object, e As EventArgs) Handles ChkDoctor.CheckedChanged
        If CheckedChangedEnabel Then
            ChkAllOccupation.Checked = False
            PhoneRec_Filter()
        End If
    End Sub

    Private Sub ChkNurse_CheckedChanged(sender As Object, e As EventArgs) Handles ChkNurse.CheckedChanged
        If CheckedChangedEnabel Then
            ChkAllOccupation.Checked = False
            PhoneRec_Filter()
        End If
    End Sub

    Private Sub ChkOfficework_CheckedChanged(sender As Object, e As EventArgs) Handles ChkOfficework.CheckedChanged
        If CheckedChangedEnabel Then
            ChkAllOccupation.Checked = False
            PhoneRec_Filter()
        End If
    End Sub

    Private Sub PhoneRec_Filter()
        ' srcName is never set in this method, so the kana-name prefix test below always passes
        ' and only the occupation and tab tests decide visibility.
        Dim srcName As String = ""
        Dim srcOccupation() As String = {}
        Dim occupationCnt As Integer = 0
        Dim srcTabOccupation As String = ""


        With Me

            ' Occupation boxes count only while the button panel is visible. The listed strings
            ' are matched as substrings, so "コメデ" matches any occupation that contains it.
            If PnlButton.Visible Then
                '職種指定
                If .ChkDoctor.Checked Then
                    ReDim Preserve srcOccupation(occupationCnt)
                    srcOccupation(occupationCnt) = "医師"
                    occupationCnt = occupationCnt + 1
                End If
                If .ChkNurse.Checked Then
                    ReDim Preserve srcOccupation(occupationCnt)
                    srcOccupation(occupationCnt) = "看護師"
                    occupationCnt = occupationCnt + 1
                End If
                If .ChkComedical.Checked Then
                    ReDim Preserve srcOccupation(occupationCnt)
                    srcOccupation(occupationCnt) = "コメデ"
                    occupationCnt = occupationCnt + 1
                End If
                If .ChkOfficework.Checked Then
                    ReDim Preserve srcOccupation(occupationCnt)
                    srcOccupation(occupationCnt) = "事務"
                    occupationCnt = occupationCnt + 1
                End If

                ' With nothing ticked, the all-occupations box is ticked with the flag off, so its
                ' handler does not clear the boxes and filter again.
                If occupationCnt = 0 Then
                    CheckedChangedEnabel = False
                    .ChkAllOccupation.Checked = True
                    CheckedChangedEnabel = True
                End If
            End If

            ' In "フロア_部門" display the occupation selection is dropped and the selected tab's text
            ' filters instead. Tab 0 sets no tab filter.
            Select Case R_DispType
                Case "フロア_部門"
                    occupationCnt = 0
                    If TabMain.SelectedIndex > 0 Then srcTabOccupation = TabMain.TabPages(TabMain.SelectedIndex).Text
            End Select

            ' With no active filter, every row is made visible without running the per-row tests.
            If occupationCnt = 0 AndAlso srcName = "" AndAlso srcTabOccupation = "" Then
                For i As Integer = 0 To GridPhone.RowCount - 1
                    GridPhone.Rows(i).Visible = True
                Next
            Else
                Dim seqNo As Integer
                Dim c1, c2, c3 As Boolean
                Dim p1 As String
                For i As Integer = 0 To GridPhone.RowCount - 1
                    ' seqNo is the PhoneRec index held in the hidden column.
                    seqNo = Val(GridPhone(COL_HeadCnt + PhoneCols, i).Value)
                    c1 = False
                    c2 = False

                    If srcName = "" Then
                        c3 = True
                    Else
                        p1 = PhoneRec(seqNo).M01_KanaName
                        c3 = False
                        If p1.StartsWith(srcName) Then
                            c3 = True
                        End If
                    End If

                    If c3 Then
                        If occupationCnt = 0 Then
                            '職種検索なしの場合
                            c1 = True
                        Else
                            '職種検索
                            p1 = PhoneRec(seqNo).M01_Occupation
                            c1 = False
                            ' One selected occupation contained in the record's occupation is
                            ' enough, so the selections combine as OR. Example: with Doctor and
                            ' Nurse ticked, the occupation "看護師長" contains "看護師" and matches.
                            For j As Integer = 0 To occupationCnt - 1
                                If p1.Contains(srcOccupation(j)) Then
                                    c1 = True
                                    Exit For
                                End If
                            Next
                        End If
                    End If

                    If c1 Then
                        If srcTabOccupation = "" Then
                            c2 = True
                        Else
                            p1 = PhoneRec(seqNo).M01_Occupation.Trim
                            ' Tab matching is an exact comparison on the trimmed occupation. The
                            ' TV_Space tab collects records whose occupation is blank.
                            If p1 = "" AndAlso srcTabOccupation = TV_Space Then
                                c2 = True
                            ElseIf p1 = srcTabOccupation Then
                                c2 = True
                            End If
                        End If
                    End If

                    ' A row is visible only if all three tests pass.
                    .GridPhone.Rows(i).Visible = If(c1 = False OrElse c2 = False, False, c3)
                Next
            End If

            ' After filtering, the filter panel is hidden, the filter display is refreshed and the
            ' row colours are reapplied.
            .PnlFilter.Hide()
            Filter_DispProc()

            MeisaiGrid_SetBackColor()

            ' The first visible row is scrolled to the top. If no row is visible, the scroll
            ' position is left as it was.
            For i As Integer = 0 To GridPhone.RowCount - 1
                If GridPhone.Rows(i).Visible Then
                    GridPhone.FirstDisplayedScrollingRowIndex = i
                    Exit For
                End If
            Next

        End With

    End Sub

    Private Sub ChkAllOccupation_CheckedChanged(sender As Object, e As EventArgs) Handles ChkAllOccupation.CheckedChanged
        ' Only ticking the box reacts, and nothing happens while Flg_Shown is False. The flag is
        ' dropped while the four boxes are cleared, so their handlers do not each refilter, and
        ' then one filter runs.
        If Flg_Shown AndAlso ChkAllOccupation.Checked AndAlso CheckedChangedEnabel Then
            CheckedChangedEnabel = False
            ChkDoctor.Checked = False
            ChkNurse.Checked = False
            ChkComedical.Checked = False
            ChkOfficework.Checked = False
            CheckedChangedEnabel = True
            PhoneRec_Filter()
        End If
    End Sub

    Private Sub LblAllOccupation_Click(sender As Object, e As EventArgs) Handles LblAllOccupation.Click
        ' Clicking the label toggles the checkbox, so its CheckedChanged handler does the work.
        ChkAllOccupation.Checked = Not ChkAllOccupation.Checked
    End Sub

    Private Function InputPassword(Optional ByVal prompt As String = "パスワードを入力してください。", Optional ByVal title As String = "パスワード認証",
                                   Optional ByVal posX As Integer = -1, Optional ByVal posY As Integer = -1, Optional ByVal mode As String = "", Optional ByVal optData As String = "") As Boolean
        Dim pass As String


        ' Only when both coordinates are left at -1 does the dialog open at the mouse position.
        If posX = -1 AndAlso posY = -1 Then
            posX = Cursor.Position.X
            posY = Cursor.Position.Y
        End If

        ' "User" mode checks the entry against optData; every other mode checks it against
        ' AdminPassword.
        Select Case mode.Trim
            Case "User"
                pass = optData
            Case Else
                pass = AdminPassword
        End Select

        Dim cInputDialog As New InputDialog(prompt, title, "", posX, posY, "Pass", "")
        cInputDialog.ShowDialog()

        ' Any dialog result other than "OK" returns False with no message, and the dialog is
        ' disposed on every path. The entered text is trimmed before an exact comparison.
        If cInputDialog.Result <> "OK" Then
            cInputDialog.Dispose()
            Return False
        Else
            Dim retPass As String = cInputDialog.ResponseText.Trim
            cInputDialog.Dispose()
            If retPass <> pass Then
                System.Windows.Forms.MessageBox.Show("パスワードが違います", title, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
                Return False
            End If
        End If
        Return True
    End Function

    Private Sub BtnRedisp_Click(sender As Object, e As EventArgs) Handles BtnRedisp.Click
        ' The wait cursor is shown only while the redisplay runs.
        Cursor.Current = Cursors.WaitCursor
        PhoneRec_Disp("Redisp")
        Cursor.Current = Cursors.Default
    End Sub

    Private Function IsPhoneNumber(ByVal targetText As String) As Boolean
        ' Hyphens are removed before the numeric test, so "090-1234-5678" counts as a phone
        ' number.
        If IsNumeric(targetText.Replace("-", "")) Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Function IsPhoneNumber(ByVal targetText() As String) As Boolean
        ' Every element must pass, and an empty array returns True.
        For i As Integer = 0 To targetText.Length - 1
            If IsNumeric(targetText(i).Replace("-", "")) = False Then Return False
        Next
        Return True
    End Function

    Private Function IsKana(targetText As String) As Boolean
        ' The whole text must be all katakana or all hiragana. A mix of the two returns False
        ' unless each character is in both sets, and an empty string returns True.
        If IsKatakana(targetText) OrElse IsHiragana(targetText) Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Function IsHiragana(targetChar As Char) As Boolean
        ' Char values 12540 and 12448 also lie inside the range 12448–12543 used by IsKatakana, so
        ' those characters pass both tests.
        If targetChar >= ChrW(12353) AndAlso targetChar <= ChrW(12447) Then Return True
        If targetChar = ChrW(12540) Then Return True
        If targetChar = ChrW(12448) Then Return True
        Return False
    End Function
    Private Function IsHiragana(targetText As String) As Boolean
        For Each c As Char In targetText
            If IsHiragana(c) = False Then Return False
        Next
        Return True
    End Function

    Private Function IsKatakana(targetChar As Char) As Boolean
        ' Characters are compared by their UTF-16 code values, and falling in any one of the four
        ' ranges is enough.
        If targetChar >= ChrW(12448) AndAlso targetChar <= ChrW(12543) Then Return True
        If targetChar >= ChrW(12784) AndAlso targetChar <= ChrW(12799) Then Return True
        If targetChar >= ChrW(12441) AndAlso targetChar <= ChrW(12444) Then Return True
        If targetChar >= ChrW(65381) AndAlso targetChar <= ChrW(65439) Then Return True
        Return False
    End Function
    Private Function IsKatakana(targetText As String) As Boolean
        For Each c As Char In targetText
            If IsKatakana(c) = False Then Return False
        Next
        Return True
    End Function

    Private Sub BtnExcelOutput_Click(sender As Object, e As EventArgs) Handles BtnExcelOutput.Click
        Dim dlg_X As Integer = Cursor.Position.X
        Dim dlg_Y As Integer = Cursor.Position.Y
        Const dlg_W As Integer = 480
        Const dlg_H As Integer = 260

        ' The dialog is moved left or up so its 480 by 260 box ends inside the form's right and
        ' bottom edges. Example: with cursor X 1500 and Me.Right 1800, 1500 + 480 exceeds 1800, so
        ' X becomes 1320.
        If dlg_X + dlg_W > Me.Right Then dlg_X = Me.Right - dlg_W
        If dlg_Y + dlg_H > Me.Bottom Then dlg_Y = Me.Bottom - dlg_H

        Dim dlg As New SelectDialog("Excel出力を行います。処理方法を選択してください。", "出力モード選択",
                                        "即時出力", "詳細設定画面",
                                        "一覧イメージをそのまま出力します。",
                                        "プレビュー画面を見ながら詳細設定ができます。",
                                        dlg_X, dlg_Y, "", "")

        dlg.ShowDialog()
        Dim ret As Integer = dlg.ResultNo
        Dim res As String = dlg.Result
        dlg.Dispose()

        ' ResultNo 0 does nothing and 1 writes the visible rows straight to Excel. Any other value
        ' opens the export window with the current search title and SQL, and only one export
        ' window is kept.
        Select Case ret
            Case 0
            Case 1
                ExcelOutput("Filter")
            Case Else
                If MainProc.cPhoneExport IsNot Nothing Then MainProc.cPhoneExport.Close()
                MainProc.cPhoneExport = New PhoneExport("検索", R_UserCode, SearchTitle, SearchSql)
                MainProc.cPhoneExport.Show()
        End Select

    End Sub

    Private Sub ExcelOutput(Optional ByVal mode As String = "")
        Dim orderName As String = "電話帳"
        Dim optMode As String = "DeleteEndCol,Title(2)"
        Dim optData As String = "2"
        Dim optData2 As String = "電話帳検索結果 " & SearchTitle

        Dim hyperLinkWords As String


        ' An empty grid stops here with a message, before any Excel work starts.
        If GridPhone.RowCount = 0 Then
            MessageBox.Show("出力データがありません。", "Excel出力", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        hyperLinkWords = ""

        Dim sheetTitle As String = TabMain.TabPages(TabMain.SelectedIndex).Text

        ' In "フロア_部門" display the sheet title gets the 検索結果_ prefix.
        Select Case R_DispType
            Case "フロア_部門"
                sheetTitle = "検索結果_" & sheetTitle
        End Select

        Dim cExcel As New ClassOutput

        Dim titleRow As Integer = 2

        Dim userCode As String

        userCode = ""

        Dim sheetCopyCol As System.Windows.Forms.DataGridView

        sheetCopyCol = New DataGridView

        ' Filter mode copies only the visible rows into a detached DataGridView, so hidden rows
        ' are left out. Otherwise GridPhone itself is passed.
        If mode = "Filter" Then

            With sheetCopyCol
                .Columns.Clear()
                .Rows.Clear()
                'AllowUserToAddRowsプロパティをFalseにしておくのがキモ.
                .AllowUserToAddRows = False

                .ColumnCount = GridPhone.ColumnCount
                For i As Integer = 0 To .ColumnCount - 1
                    .Columns(i).Width = GridPhone.Columns(i).Width
                    .Columns(i).HeaderText = GridPhone.Columns(i).HeaderText
                Next

                ' RowCount is first set to the full count so there are rows to fill, then cut down
                ' to rCnt, the number of visible rows copied. Example: 10 rows with 4 visible
                ' leaves 4 rows.
                .RowCount = GridPhone.RowCount
                Dim rCnt As Integer = 0
                For i As Integer = 0 To GridPhone.RowCount - 1
                    If GridPhone.Rows(i).Visible Then
                        For j As Integer = 0 To .ColumnCount - 1
                            .Rows(rCnt).Cells(j).Value = GridPhone.Rows(i).Cells(j).Value
                        Next
                        rCnt = rCnt + 1
                    End If
                Next
                .RowCount = rCnt
            End With

        End If

        cExcel.Excel_Output(
                            "DataOutput", MeisaiGrid_FontName,
                             MeisaiGrid_FontSize, If(mode = "Filter", sheetCopyCol, GridPhone),
                                     titleRow, orderName, sheetTitle, hyperLinkWords, HyperLinkTargetCols, userCode, optMode, optData, optData2)

    End Sub

    Private Sub TabMain_MouseClick(sender As Object, e As MouseEventArgs) Handles TabMain.MouseClick
        ' The menu is cleared and refilled on every right-click, so when shown from the tab strip
        ' it holds only the 再表示 item.
        If e.Button = MouseButtons.Right Then
            MenuPhone.Items.Clear()
            MenuPhone.Items.Add("再表示")
            MenuPhone.Show(Cursor.Position)
        End If
    End Sub


End Class
