' Switches a phone list by kana tabs and keeps two custom name lists for the user. Choosing a top
' tab stores its text in PhoneTabName, reloads through PhoneRec_Disp and rebuilds the sub tabs
' with that row's single kana. Choosing a sub tab stores its kana in TabNameSub.Tag and calls
' PhoneRec_Filter. Flg_Shown keeps these handlers idle until the form is shown, and Flg_NameSubOk
' silences the sub-tab handler while code changes the tabs. The special and personal lists are
' read from up to 50 slots of a "P01" name record, and their windows open from buttons.
Partial Public Class PhoneKeySearch
    Inherits System.Windows.Forms.Form

    Private Sub GridPhone_Sorted(sender As Object, e As EventArgs) Handles GridPhone.Sorted
        ' Calls MeisaiGrid_SetBackColor again after each user sort, because sorting moves rows to
        ' new positions.
        MeisaiGrid_SetBackColor()
    End Sub

    Private Sub GridPhone_RowPostPaint(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowPostPaintEventArgs) Handles GridPhone.RowPostPaint
        ' 行ヘッダーに行番号を表示
        Dim sf As TextFormatFlags = TextFormatFlags.Right Or TextFormatFlags.VerticalCenter
        ' Subtracting 4 from the header width keeps the right-aligned number clear of the header's
        ' right edge.
        Dim r As Rectangle = New Rectangle(e.RowBounds.Location.X, e.RowBounds.Location.Y, GridPhone.RowHeadersWidth - 4, e.RowBounds.Height)
        ' RowIndex starts at zero, so the first row shows 1; the font and colour fall back to the
        ' grid's own when the inherited row style leaves them unset.
        TextRenderer.DrawText(e.Graphics, (e.RowIndex + 1).ToString(), If(e.InheritedRowStyle.Font, CType(sender, DataGridView).Font), r, If(e.InheritedRowStyle.ForeColor.IsEmpty, CType(sender, DataGridView).ForeColor, e.InheritedRowStyle.ForeColor), sf)
    End Sub

    Private Sub TabName_Click(sender As Object, e As EventArgs) Handles TabName.Click
        If TabName.SelectedIndex <> -1 Then
            Dim tName As String = TabName.TabPages(TabName.SelectedIndex).Text
            ' "その他" and "全表示" have no sub tabs, so a click on them never clears a sub-kana choice.
            If tName <> "その他" AndAlso tName <> "全表示" Then
                ' Refilters only if a sub kana was chosen, so a click with no narrowing does no
                ' work.
                If TabNameSub.Tag <> "" Then
                    TabNameSub.Tag = ""
                    ' The flag is lowered so that setting the index to -1 does not run
                    ' TabNameSub_SelectedIndexChanged, which would read TabPages(-1).
                    Flg_NameSubOk = False : TabNameSub.SelectedIndex = -1 : Flg_NameSubOk = True
                    PhoneRec_Filter()
                End If
            End If
        End If
    End Sub
    Private Sub TabName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabName.SelectedIndexChanged
        ' Index changes made before the form is shown do not load any data.
        If Flg_Shown Then
            TabName_DispTab(TabName.SelectedIndex)
        End If
    End Sub

    ''' <summary>
    ''' 指定されたインデックスのタブを表示します。
    ''' </summary>
    ''' <param name="tabIndex">TabControlのインデックス</param>
    Private Sub TabName_DispTab(tabIndex As Integer)
        If tabIndex <> -1 Then
            'カーソルを砂時計にする
            Cursor.Current = Cursors.WaitCursor
            ' The tab text is stored before PhoneRec_Disp is called, and the wait cursor covers
            ' only the reload.
            PhoneTabName = TabName.TabPages(tabIndex).Text
            PhoneRec_Disp()
            'カーソルを元に戻す
            Cursor.Current = Cursors.Default

            ' Picks the sub tabs from the top tab text, e.g. "カ行" ends with 行 and starts with カ,
            ' giving カ, キ, ク, ケ, コ; the ヤ and ワ rows give three. Text that matches none of these
            ' cases leaves the sub tabs unchanged.
            Select Case PhoneTabName
                Case "その他", "全表示"
                    ' A single page with empty text makes SetTabPageName hide the sub-tab strip.
                    SetTabPageName({""})
                Case Else
                    Select Case PhoneTabName.EndsWith("行")
                        Case True
                            Select Case PhoneTabName.Substring(0, 1)
                                Case "ア"
                                    SetTabPageName({"ア", "イ", "ウ", "エ", "オ"})
                                Case "カ"
                                    SetTabPageName({"カ", "キ", "ク", "ケ", "コ"})
                                Case "サ"
                                    SetTabPageName({"サ", "シ", "ス", "セ", "ソ"})
                                Case "タ"
                                    SetTabPageName({"タ", "チ", "ツ", "テ", "ト"})
                                Case "ナ"
                                    SetTabPageName({"ナ", "ニ", "ヌ", "ネ", "ノ"})
                                Case "ハ"
                                    SetTabPageName({"ハ", "ヒ", "フ", "ヘ", "ホ"})
                                Case "マ"
                                    SetTabPageName({"マ", "ミ", "ム", "メ", "モ"})
                                Case "ヤ"
                                    SetTabPageName({"ヤ", "ユ", "ヨ"})
                                Case "ラ"
                                    SetTabPageName({"ラ", "リ", "ル", "レ", "ロ"})
                                Case "ワ"
                                    SetTabPageName({"ワ", "ヲ", "ン"})
                            End Select
                    End Select
            End Select
        End If
    End Sub
    ' タブページに名前を設定する
    Private Sub SetTabPageName(ByVal items As String())
        ' Clearing, adding and renaming pages can raise SelectedIndexChanged, which must not
        ' filter until the flag is set again.
        Flg_NameSubOk = False
        Dim itemsCnt As Integer = items.Length
        '件数が異なる場合はクリアして再作成
        If itemsCnt <> TabNameSub.TabPages.Count Then
            TabNameSub.TabPages.Clear()
            For i As Integer = 0 To itemsCnt - 1
                TabNameSub.TabPages.Add("")
            Next
        End If
        'アイテムの数だけTabPageを作成して名前を設定する
        For i As Integer = 0 To itemsCnt - 1
            TabNameSub.TabPages(i).Text = items(i)
        Next
        ' The strip is hidden only when the first item's text is empty.
        If TabNameSub.TabPages(0).Text = "" Then
            TabNameSub.Hide()
        Else
            TabNameSub.Show()
        End If
        ' A newly built group starts with no sub kana selected and no narrowing.
        TabNameSub.Tag = ""
        TabNameSub.SelectedIndex = -1
        Flg_NameSubOk = True
    End Sub
    Private Sub TabNameSub_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabNameSub.SelectedIndexChanged
        If Flg_Shown Then
            If Flg_NameSubOk Then
                ' For example, choosing the キ page stores "キ" in Tag before the filter runs.
                TabNameSub.Tag = TabNameSub.TabPages(TabNameSub.SelectedIndex).Text
                PhoneRec_Filter()
            End If
        End If
    End Sub

    ' スペシャル／パーソナル管理のための変数

    '' <summary>
    ''　区分P01から設定されているパーソナル一覧を取得する
    ''</summary>
    ''   <param name="tabIdx">マスター上のUSER:1〜</param>
    Private Sub PersonalList_Load(tabIdx As Integer, Optional mode As String = "")
        ' A negative tab index loads nothing and leaves both lists and both flags unchanged.
        If tabIdx < 0 Then Exit Sub

        Dim cClass As New DevClassLib.ClassName
        Dim tName As DevClassLib.ClassName.TYPE_Name
        Dim PLTyp As PersonalList_Type

        Try
            ' The failure flag for the chosen mode is cleared first and is set again only in
            ' Catch.
            If mode = "スペシャル" Then SpecialList_LoadFailed = False Else PersonalList_LoadFailed = False
            Dim strKey As String = If(mode = "スペシャル", AdminPassword, R_UserCode)
            cClass.KeyD_Name.M09_namedivision = "P01"
            ' The name code is the key alone for tab 0, otherwise key, a colon and tabIdx+1, e.g.
            ' tabIdx 2 gives "key:3". The key is AdminPassword in "スペシャル" mode and R_UserCode
            ' otherwise.
            cClass.KeyD_Name.M09_namecode = If(tabIdx = 0, strKey, strKey & ":" & (1 + tabIdx))

            Select Case mode
                Case "スペシャル"
                    SpecialList_Cnt = 0

                    ' The count resets to 0 so that a failed lookup leaves the list empty.
                    ReDim SpecialList(0)

                    If cClass.NameSelect(GetUserInfo_PPKS) = "OK" Then
                        tName = cClass.Get_Back_Name(0)

                        ' Each of slots 1 to 50 holds "RecordKey|OptData", e.g. " A12 | x " gives
                        ' "A12" and "x", and "A12" gives an empty OptData. Slots with a blank key
                        ' are skipped, and a key/OptData pair already present is dropped.
                        For i As Integer = 1 To 50
                            PLTyp.AllText = tName.yobiTbl(i).Trim()

                            Dim x() As String = Split(PLTyp.AllText, "|")

                            PLTyp.RecordKey = x(0).Trim
                            PLTyp.OptData = If(x.Length >= 2, x(1).Trim, "")

                            If PLTyp.RecordKey <> "" Then
                                Dim Flg_Exist As Boolean = False

                                For isp As Integer = 0 To SpecialList_Cnt - 1
                                    If SpecialList(isp).RecordKey = PLTyp.RecordKey AndAlso SpecialList(isp).OptData = PLTyp.OptData Then
                                        Flg_Exist = True
                                        Exit For
                                    End If
                                Next

                                If Flg_Exist = False Then
                                    ' The array grows by one for each accepted entry, so once
                                    ' entries exist its length equals SpecialList_Cnt.
                                    ReDim Preserve SpecialList(SpecialList_Cnt)
                                    SpecialList(SpecialList_Cnt) = PLTyp

                                    SpecialList_Cnt += 1
                                End If
                            End If
                        Next i
                    End If

                Case Else
                    PersonalList_Cnt = 0

                    ReDim PersonalList(0)

                    ' Same parsing, blank-key skipping and pair check as the special branch, but
                    ' it fills PersonalList.
                    If cClass.NameSelect(GetUserInfo_PPKS) = "OK" Then
                        tName = cClass.Get_Back_Name(0)

                        For i As Integer = 1 To 50
                            PLTyp.AllText = tName.yobiTbl(i).Trim()

                            Dim x() As String = Split(PLTyp.AllText, "|")

                            PLTyp.RecordKey = x(0).Trim
                            PLTyp.OptData = If(x.Length >= 2, x(1).Trim, "")

                            If PLTyp.RecordKey <> "" Then
                                Dim Flg_Exist As Boolean = False

                                For ip As Integer = 0 To PersonalList_Cnt - 1
                                    If PersonalList(ip).RecordKey = PLTyp.RecordKey AndAlso PersonalList(ip).OptData = PLTyp.OptData Then
                                        Flg_Exist = True
                                        Exit For
                                    End If
                                Next

                                If Flg_Exist = False Then
                                    ReDim Preserve PersonalList(PersonalList_Cnt)
                                    PersonalList(PersonalList_Cnt) = PLTyp

                                    PersonalList_Cnt += 1
                                End If
                            End If
                        Next i
                    End If

            End Select

        Catch exx As Exception
            ' Marks only the mode that was being loaded as failed, then shows the error text.
            If mode = "スペシャル" Then SpecialList_LoadFailed = True Else PersonalList_LoadFailed = True
            MessageBox.Show(exx.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub PersonalList_Show(Optional mode As String = "", Optional personalID As String = "")
        '-- パーソナル設定
        Select Case mode
            Case "Special"
                ' Closes any open window of the same kind first, so each kind has at most one
                ' window per form.
                cPhoneSpecial?.Close()
                cPhoneSpecial = New PhonePersonal("スペシャル", R_UserCode, -1, -1, "", "")
                cPhoneSpecial.Show()

            Case Else
                cPhonePersonal?.Close()
                ' An empty personalID opens the current user's own personal list.
                cPhonePersonal = New PhonePersonal("パーソナル", If(personalID = "", R_UserCode, personalID), -1, -1, "", "")
                cPhonePersonal.Show()
        End Select
    End Sub
    Private Sub BtnPersonal_Click(sender As Object, e As EventArgs) Handles BtnPersonal.Click
        PersonalList_Show()
    End Sub
    Private Sub BtnSpecial_Click(sender As Object, e As EventArgs) Handles BtnSpecial.Click
        PersonalList_Show("Special")
    End Sub

    Private Sub BtnDoctor_Click(sender As Object, e As EventArgs) Handles BtnDoctor.Click
        ' Each job button flips its matching checkbox and refilters at once; the same pattern is
        ' used for nurse, comedical and office work.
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
End Class
