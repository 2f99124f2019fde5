' Runs phone-directory searches into PhoneRec and keeps two 50-entry lists (a personal list keyed
' by R_UserCode and a special list keyed by AdminPassword) that are stored in name-table rows of
' division "P01". PhoneRec_Read turns R_DispType and the search fields into keys for ClassPhone
' and copies the matching rows into PhoneRec. PersonalList_Load fills a list from the stored row
' for one tab, PersonalList_Add appends the record behind a grid row, and PersonalList_DbWrite
' writes the whole list back to the same row. Once an entry is added, the PhonePersonal or
' PhoneSpecial window is notified; NotifyProcess handles the commands those windows send back. A
' list's LoadFailed flag and its count tie these steps together: a tab's list has to be loaded
' before anything is added to it.
Imports System.Windows.Forms.DataGridView
Imports DevClassLib

Partial Public Class PhoneDisp
    Inherits System.Windows.Forms.Form

    'DB操作
    'Form_Shown判断
    '画面設定関連
    '制御値
    '検索用変数
    Private SpecialList_LoadFailed As Boolean
    ''' <summary>
    ''' A failed PersonalList_Load sets one of these flags (the special flag in "スペシャル" mode, this
    ''' one otherwise). PersonalList_Add then throws for that list until a later load succeeds.
    ''' </summary>
    Private PersonalList_LoadFailed As Boolean

    '電話帳検索
    Public Sub PhoneRec_Read()
        ' A fresh ClassPhone is used for each read, so keys from an earlier search never carry
        ' over. Only the keys that the chosen case sets are applied.
        Dim objCls As New DevClassLib.ClassPhone

        ' Default conjunction and matching mode. The floor cases below override both, and the Else
        ' case overrides the matching mode.
        objCls.KeyAndOr = If(IsAndSearch, "AND", "OR") '条件を満たす全てORANDか
        objCls.KeyIsExactMatching = False '「部分検索時、完全一致」か「部分一致」か
        objCls.KeyMaskStatus = MaskStatus '非表示定義時の項目名を取得するか
        ' The case that matches R_DispType fixes the pattern number given to PhoneGetRows and
        ' picks which key fields are filled. The number and the keys must stay paired exactly as
        ' written here.
        Dim lintPattern As Integer
        Select Case R_DispType
            Case "医師" 'WebView用CSVの
                lintPattern = 14
                objCls.KeyOrderBy = OrderByString(0)
                objCls.KeyD_Phone.M01_Occupation = "医師"
            Case "看護師" 'WebView用CSVの
                lintPattern = 14
                objCls.KeyOrderBy = OrderByString(0)
                objCls.KeyD_Phone.M01_Occupation = "看護師"
            Case "コメディカル" 'WebView用CSVの
                lintPattern = 14
                objCls.KeyOrderBy = OrderByString(0)
                ' For this type the occupation key is the shorter text "コメデ", not the label. Exact
                ' matching is left off above.
                objCls.KeyD_Phone.M01_Occupation = "コメデ"
            Case "事務" 'WebView用CSVの
                lintPattern = 14
                objCls.KeyOrderBy = OrderByString(0)
                objCls.KeyD_Phone.M01_Occupation = "事務"
            Case "薬剤師" 'WebView用CSVの
                lintPattern = 14
                objCls.KeyOrderBy = OrderByString(0)
                objCls.KeyD_Phone.M01_Occupation = "薬剤師"
            Case "職種" 'WebView用
                lintPattern = 14
                objCls.KeyOrderBy = OrderByString(0)
                ' Generic occupation search: only the first search word is used.
                objCls.KeyD_Phone.M01_Occupation = R_SearchText(0)
            Case "電話種別"
                lintPattern = 242
                objCls.KeyOrderBy = OrderByString(0)
                objCls.KeyTbl_Phone = R_SearchText
            Case "フロア"
                ' Every floor-based search forces "OR" whatever IsAndSearch says, and takes its
                ' matching mode from IsExactMatching.
                objCls.KeyAndOr = "OR"
                objCls.KeyIsExactMatching = IsExactMatching '「部分検索時、完全一致」か「部分一致」か
                lintPattern = 211
                objCls.KeyOrderBy = OrderByString(0)
                objCls.KeyD_Phone.M01_Building = R_SearchBuilding
                objCls.KeyD_Phone.M01_Floor = R_SearchFloor
                objCls.KeyTbl_Phone = R_SearchFloorTbl
                objCls.KeyTbl2_Phone = R_SearchText
            Case "フロア_部門" 'WebView用
                objCls.KeyAndOr = "OR"
                objCls.KeyIsExactMatching = IsExactMatching '「部分検索時、完全一致」か「部分一致」か
                lintPattern = 25
                objCls.KeyOrderBy = OrderByString(0)
                objCls.KeyD_Phone.M01_Building = R_SearchBuilding
                objCls.KeyD_Phone.M01_Floor = R_SearchFloor
                objCls.KeyD_Phone.M01_Depart = R_SearchDepart
                objCls.KeyTbl_Phone = R_SearchFloorTbl
                objCls.KeyTbl2_Phone = R_SearchText
            Case "フロア_部門_電話種別" 'WebView用
                objCls.KeyAndOr = "OR"
                objCls.KeyIsExactMatching = IsExactMatching '「部分検索時、完全一致」か「部分一致」か
                lintPattern = 26
                objCls.KeyOrderBy = OrderByString(0)
                objCls.KeyD_Phone.M01_Floor = R_SearchFloor
                objCls.KeyD_Phone.M01_Depart = R_SearchDepart
                objCls.KeyD_Phone.M01_Syurui = R_SearchPhoneType
                objCls.KeyTbl_Phone = R_SearchFloorTbl
                objCls.KeyTbl2_Phone = R_SearchText
            Case "フロア_職種" 'WebView用
                objCls.KeyAndOr = "OR"
                objCls.KeyIsExactMatching = IsExactMatching '「部分検索時、完全一致」か「部分一致」か
                lintPattern = 27
                objCls.KeyOrderBy = OrderByString(0)
                objCls.KeyD_Phone.M01_Floor = R_SearchFloor
                objCls.KeyD_Phone.M01_Depart = R_SearchDepart
                objCls.KeyD_Phone.M01_Syurui = R_SearchPhoneType
                objCls.KeyTbl_Phone = R_SearchFloorTbl
                objCls.KeyTbl2_Phone = R_SearchText
            Case "番号"
                lintPattern = 23
                ' Both number searches sort by OrderByString(2). Every other searched case uses
                ' OrderByString(0).
                objCls.KeyOrderBy = OrderByString(2)
                objCls.KeyTbl_Phone = R_SearchText
            Case "内線番号"
                lintPattern = 231
                objCls.KeyOrderBy = OrderByString(2)
                objCls.KeyTbl_Phone = R_SearchText
            Case "全表示"
                ' Show-all sets no order and no filter keys besides the three defaults above.
                lintPattern = 102
            Case Else
                objCls.KeyIsExactMatching = IsExactMatching '「部分検索時、完全一致」か「部分一致」か
                ' Free-word search. An AND search passes the words through KeyCmd_Phone, while an
                ' OR search passes them through KeyTbl_Phone.
                If IsAndSearch Then
                    lintPattern = 171 'Bot、電話帳の複数キーワード時の読込み処理(WHERE条件に若干の相違あり)
                    objCls.KeyCmd_Phone = R_SearchText
                Else
                    lintPattern = 17 'Bot、電話帳の単語検索の読込み処理
                    objCls.KeyTbl_Phone = R_SearchText
                End If
                objCls.KeyOrderBy = OrderByString(0)
                objCls.KeyWithPhoneType = WithPhoneType
                objCls.KeyWithOccupation = WithOccupation
        End Select

        ' The result is cleared before the read. If the read does not return "OK", PhoneRec stays
        ' Nothing with a count of 0.
        PhoneRec = Nothing
        PhoneRec_Cnt = 0
        If objCls.PhoneGetRows(lintPattern) = "OK" Then
            PhoneRec_Cnt = objCls.GetRecordCount
            ' When a read returns "OK" with zero rows, this gives ReDim PhoneRec(-1), a valid
            ' empty array, so the loop does not run.
            ReDim PhoneRec(PhoneRec_Cnt - 1)
            For lintCnt As Integer = 0 To PhoneRec_Cnt - 1
                PhoneRec(lintCnt) = objCls.Get_Back_Phone(lintCnt)
            Next
        End If

        ' The multi-record array is cleared after every search. Grid rows built from this read
        ' therefore carry no valid multi index into it.
        PhoneRecMulti = Nothing
        PhoneRecMulti_Cnt = 0

        ' The SQL that ClassPhone built is kept in SearchSql after the object is released.
        SearchSql = objCls.BuiltSql 'テスト

        objCls = Nothing
    End Sub

    '表示倍率
    Private Sub Cmb_DispScaling_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cmb_DispScaling.SelectedIndexChanged
        ' Flg_Shown blocks rescaling while the combo is being filled before the form is shown.
        ' After that, each change stores the new scale text in R_scale and redraws the grid under
        ' a wait cursor.
        If Flg_Shown Then
            R_scale = Cmb_DispScaling.Text
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            MeisaiGrid_ScaleChange()
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Loads one tab's list from the name table. The special list is keyed by AdminPassword and
    ''' the personal list by R_UserCode. Any exception is shown and marks the list as not loaded,
    ''' leaving the list with whatever was read before it; PersonalList_Add then refuses to add.
    ''' </summary>
    Private Sub PersonalList_Load(tabIdx As Integer, Optional ByVal mode As String = "")

        '管理者向けスペシャル用
        '初期表示
        '常に小さい方からの追加
        If tabIdx < 0 Then Exit Sub

        ' The same ClassName reader serves both modes. Only the key code and the target array
        ' differ.
        Dim objCls As New DevClassLib.ClassName
        Dim rstName As DevClassLib.ClassName.TYPE_Name
        Dim strCode As String
        Dim lobjPersonalList As PersonalList_Type
        Dim lblnExists As Boolean
        Dim strWork() As String

        Try

            ' The flag is reset before reading, so one successful reload lets PersonalList_Add
            ' work on this list again.
            If mode = "スペシャル" Then SpecialList_LoadFailed = False Else PersonalList_LoadFailed = False
            '次回起動命令ロード
            strCode = If(mode = "スペシャル", AdminPassword, R_UserCode) '管理者/親
            objCls.KeyD_Name.M09_namedivision = "P01"
            ' Tab 0 uses the bare code, and later tabs add ":" and the tab number plus one. For
            ' example, code "1234" with tabIdx 1 gives "1234:2". PersonalList_DbWrite builds the
            ' same key, so a write and a later load reach the same row.
            objCls.KeyD_Name.M09_namecode = If(tabIdx = 0, strCode, strCode & ":" & (1 + tabIdx))

            Select Case mode
                '管理者
                Case "スペシャル"
                    SpecialList_Cnt = 0
                    ' The array is reset to one empty slot while the count is 0. From here on the
                    ' count, not the array length, tells how many entries are valid.
                    ReDim SpecialList(SpecialList_Cnt)
                    If objCls.NameSelect(13) = "OK" Then
                        rstName = objCls.Get_Back_Name(0)
                        ' Slots 1 to 50 of yobiTbl hold the entries, matching the 50-entry limit
                        ' in PersonalList_Add.
                        For lintCnt As Integer = 1 To 50
                            'スプリットフィールドからキー項目を切り出し
                            lobjPersonalList.AllText = rstName.yobiTbl(lintCnt).Trim
                            strWork = Split(lobjPersonalList.AllText, "|")
                            lobjPersonalList.RecordKey = strWork(0).Trim '個別番号
                            ' Each slot holds "key|type". With no "|" the type becomes "", which
                            ' stands for the whole record rather than one phone type.
                            lobjPersonalList.OptData = If(strWork.Length >= 2, strWork(1).Trim, "") '種別番号
                            'レコードキーが空白の時は次へ
                            If lobjPersonalList.RecordKey = "" Then Continue For
                            '2025/02/14 パーソナルリストの作成時のレコード追加方法を、「起動の時にDBから追加」から「追加操作の時にDBへ追加と同時に追加」にして、
                            '同じレコードが複数登録される不具合を回避したかったが、複数の人が一つのデータを「追加データにして」という依頼を受け、
                            '上記の方法に修正することとした。
                            lblnExists = False 'レコードの被りをチェック
                            ' An entry is dropped only when both its key and its type equal an
                            ' earlier entry. The same key with another type is kept, and order of
                            ' first appearance is preserved.
                            For lintCnt2 As Integer = 0 To SpecialList_Cnt - 1
                                If SpecialList(lintCnt2).RecordKey = lobjPersonalList.RecordKey AndAlso SpecialList(lintCnt2).OptData = lobjPersonalList.OptData Then
                                    lblnExists = True
                                    Exit For
                                End If
                            Next

                            If lblnExists = False Then
                                ' The array grows one slot at a time, so after n additions it has
                                ' exactly n elements.
                                ReDim Preserve SpecialList(SpecialList_Cnt)
                                SpecialList(SpecialList_Cnt) = lobjPersonalList
                                SpecialList_Cnt += 1
                            End If
                        Next
                    End If
                '親
                Case Else
                    PersonalList_Cnt = 0
                    ReDim PersonalList(PersonalList_Cnt)
                    If objCls.NameSelect(13) = "OK" Then
                        rstName = objCls.Get_Back_Name(0)
                        For lintCnt As Integer = 1 To 50
                            'スプリットフィールドからキー項目を切り出し
                            lobjPersonalList.AllText = rstName.yobiTbl(lintCnt).Trim
                            strWork = Split(lobjPersonalList.AllText, "|")
                            lobjPersonalList.RecordKey = strWork(0).Trim '個別番号
                            lobjPersonalList.OptData = If(strWork.Length >= 2, strWork(1).Trim, "") '種別番号
                            'レコードキーが空白の時は次へ
                            If lobjPersonalList.RecordKey = "" Then Continue For
                            '2025/02/14 パーソナルリストの作成時のレコード追加方法を、「起動の時にDBから追加」から「追加操作の時にDBへ追加と同時に追加」にして、
                            '同じレコードが複数登録される不具合を回避したかったが、複数の人が一つのデータを「追加データにして」という依頼を受け、
                            '上記の方法に修正することとした。
                            lblnExists = False 'レコードの被りをチェック
                            For lintCnt2 As Integer = 0 To PersonalList_Cnt - 1
                                If PersonalList(lintCnt2).RecordKey = lobjPersonalList.RecordKey AndAlso PersonalList(lintCnt2).OptData = lobjPersonalList.OptData Then
                                    lblnExists = True
                                    Exit For
                                End If
                            Next

                            If lblnExists = False Then
                                ReDim Preserve PersonalList(PersonalList_Cnt)
                                PersonalList(PersonalList_Cnt) = lobjPersonalList
                                PersonalList_Cnt += 1
                            End If
                        Next
                    End If
            End Select


        Catch ex As Exception
            If mode = "スペシャル" Then SpecialList_LoadFailed = True Else PersonalList_LoadFailed = True
            MessageBox.Show("リストを読み込めませんでした。" & ex.Message, "リスト読込", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Returns the 1-based position of the trimmed type name in the "|" list SyuruiDispName, or 0
    ''' when it is absent. For example, with "A|B|C" and " B " the result is 2.
    ''' </summary>
    Private Function GetSyuruiNo(syurui As String) As Integer
        '種類名称と番号リストの|区切りデータから番号を取得
        Dim strAry() As String = Split(SyuruiDispName, "|")
        For lintCnt As Integer = 0 To strAry.Length - 1
            If strAry(lintCnt).Trim = syurui.Trim Then
                Return 1 + lintCnt
            End If
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Return codes are 0 for added, 1 for the list being full, 2 for a duplicate and 3 for an
    ''' error. The order is: append in memory, write the whole list through PersonalList_DbWrite,
    ''' then notify the open list window.
    ''' </summary>
    Private Function PersonalList_Add(rowIdx As Integer, tabIdx As Integer, Optional ByVal mode As String = "") As Integer
        'パーソナルリスト追加 リターン 0:追加完了 1:上限超過 2:重複 3:エラー
        'パーソナルリストはメモリに保存後DBを更新し、親Webへ情報伝達する(DB経由)
        'スペシャルリストはメモリに保存後DBを更新し、管理者Webその場で情報伝達する(以下つかみだけグローバルに動作する)
        'DBを経由し親Webにも伝達してもよいが情報伝達先がPhoneDispに一元化されているため処理が複雑になる

        MenuPhone.Hide()
        Dim lobjPersonalList As PersonalList_Type
        Dim strCaption As String = "項目追加"

        Try
            ' Hidden columns after COL_HeadCnt + PhoneCols hold the row's index into PhoneRec and,
            ' when present, its index into PhoneRecMulti.
            Dim lintPhoneRecNo As Integer = Val(GridPhone.Item(COL_HeadCnt + PhoneCols + COL_RecIdx, rowIdx).Value)
            Dim lintPhoneRecMultiNo As Integer
            If GridPhone.Item(COL_HeadCnt + PhoneCols + COL_MultiRecIdx, rowIdx).Value Is Nothing Then
                ' An empty multi-index cell means the row is a whole record. The type number and
                ' type name then both stay "".
                lintPhoneRecMultiNo = -1
            Else
                lintPhoneRecMultiNo = Val(GridPhone.Item(COL_HeadCnt + PhoneCols + COL_MultiRecIdx, rowIdx).Value)
            End If

            Dim strKey As String = PhoneRec(lintPhoneRecNo).M01_RecordKey '個人レコードキー
            ' The stored type is the position from GetSyuruiNo, not the type name. A name missing
            ' from SyuruiDispName is stored as "0".
            Dim strSyurui As String = If(lintPhoneRecMultiNo < 0, "", CStr(GetSyuruiNo(PhoneRecMulti(lintPhoneRecMultiNo).M01_Syurui))) '種別番号
            Dim strSyuruiname As String = If(lintPhoneRecMultiNo < 0, "", PhoneRecMulti(lintPhoneRecMultiNo).M01_Syurui.Trim) '種別名称
            Dim blnExists As Boolean = False '項目が重複するか

            If mode = "スペシャル" Then

                ' Adding is refused after a failed load. The thrown message reaches the Catch
                ' below, which returns 3.
                If SpecialList_LoadFailed Then Throw New Exception("リストが読み込まれていないため追加できません。")
                ' The cap of 50 matches the yobiTbl slots 1 to 50 that PersonalList_Load reads
                ' back.
                If SpecialList_Cnt >= 50 Then
                    MessageBox.Show("追加できるのは最大50件です。スペシャルリストから不要な項目を削除してください。", strCaption, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return 1
                Else
                    '重複チェック
                    For lintCnt As Integer = 0 To SpecialList_Cnt - 1
                        If SpecialList(lintCnt).RecordKey = strKey Then
                            ' An entry counts as a duplicate when the keys match and either the
                            ' types match or one side is "". For example, with "K1|2" in the list,
                            ' adding K1 with no type is a duplicate, but adding K1 with type 3 is
                            ' not.
                            If SpecialList(lintCnt).OptData = strSyurui OrElse
                                SpecialList(lintCnt).OptData = "" OrElse
                                strSyurui = "" Then
                                blnExists = True
                                Exit For
                            End If
                        End If
                    Next
                    If blnExists Then
                        If Not cPhoneSpecial Is Nothing Then
                            ' On a duplicate, the open special window is asked to highlight the
                            ' existing entry before the message box shows.
                            cPhoneSpecial.NotifyProcess(Me.Name, "Hilight", tabIdx, strKey & "|" & strSyurui)
                        End If
                        MessageBox.Show("「" & PhoneRec(lintPhoneRecNo).M01_PhoneBook & "」" & If(strSyuruiname <> "", "の" & strSyuruiname, "") & "は既に追加されています。", strCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return 2
                    End If
                End If

                lobjPersonalList.RecordKey = strKey '個別レコードキー
                lobjPersonalList.OptData = strSyurui '電話種別番号
                lobjPersonalList.AllText = lobjPersonalList.RecordKey & "|" & lobjPersonalList.OptData

                ReDim Preserve SpecialList(SpecialList_Cnt)
                SpecialList(SpecialList_Cnt) = lobjPersonalList
                SpecialList_Cnt += 1
                'スペシャルは追加後DB更新と同時に、いきなりグローバルなNotifyProcessを発動する
                PersonalList_DbWrite(tabIdx, mode)
                ' The special window is notified whenever it exists. The personal branch below
                ' notifies only when the window shows the current user.
                cPhoneSpecial?.NotifyProcess(Me.Name, "UpdatePersonal", tabIdx, strKey & "|" & strSyurui)

            Else

                ' Same checks as the special branch, applied to PersonalList and its own
                ' LoadFailed flag.
                If PersonalList_LoadFailed Then Throw New Exception("リストが読み込まれていないため追加できません。")
                If PersonalList_Cnt >= 50 Then
                    MessageBox.Show("追加できるのは最大50件です。パーソナルリストから不要な項目を削除してください。", strCaption, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return 1
                Else
                    '重複チェック
                    For lintCnt As Integer = 0 To PersonalList_Cnt - 1
                        If PersonalList(lintCnt).RecordKey = strKey Then
                            If PersonalList(lintCnt).OptData = strSyurui OrElse
                                PersonalList(lintCnt).OptData = "" OrElse
                                strSyurui = "" Then
                                blnExists = True
                                Exit For
                            End If
                        End If
                    Next
                    If blnExists Then
                        ' The personal window may be showing another user's list. Highlights and
                        ' updates are sent only when its PersonalID equals R_UserCode.
                        If Not cPhonePersonal Is Nothing AndAlso cPhonePersonal.PersonalID = R_UserCode Then
                            cPhonePersonal.NotifyProcess(Me.Name, "Hilight", tabIdx, strKey & "|" & strSyurui)
                        End If
                        MessageBox.Show("「" & PhoneRec(lintPhoneRecNo).M01_PhoneBook & "」" & If(strSyuruiname <> "", "の" & strSyuruiname, "") & "は既に追加されています。", strCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return 2
                    End If
                End If

                lobjPersonalList.RecordKey = strKey '個別レコードキー
                lobjPersonalList.OptData = strSyurui '電話種別番号
                lobjPersonalList.AllText = lobjPersonalList.RecordKey & "|" & lobjPersonalList.OptData

                ReDim Preserve PersonalList(PersonalList_Cnt)
                PersonalList(PersonalList_Cnt) = lobjPersonalList
                PersonalList_Cnt += 1
                ' No mode is passed, so the write targets the personal row keyed by R_UserCode. An
                ' exception from the write is caught below and gives 3.
                PersonalList_DbWrite(tabIdx)
                '先にもNotifyProcessするがHiddenPhoneDispへの読込み前に実行する
                If Not cPhonePersonal Is Nothing AndAlso cPhonePersonal.PersonalID = R_UserCode Then
                    cPhonePersonal.NotifyProcess(Me.Name, "UpdatePersonal", tabIdx, strKey & "|" & strSyurui)
                End If

            End If


        Catch ex As Exception
            ' The message uses a 1-based row number, so grid row 0 is reported as row 1.
            MessageBox.Show((1 + rowIdx) & " 行目の項目は追加できませんでした。" & ex.Message, strCaption, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return 3
        End Try

        Return 0

    End Function

    Private Function ConvDelimiter(srcStr As String, Optional ByVal delimiter As String = " ") As String
        '半角、全角スペースカンマスラッシュを一つの区切り文字へ変換
        ConvDelimiter = srcStr
        ConvDelimiter = ConvDelimiter.Replace("、", delimiter)
        ConvDelimiter = ConvDelimiter.Replace("､", delimiter)
        ConvDelimiter = ConvDelimiter.Replace("，", delimiter)
        ConvDelimiter = ConvDelimiter.Replace(",", delimiter)
        ConvDelimiter = ConvDelimiter.Replace("｜", delimiter)
        ConvDelimiter = ConvDelimiter.Replace("|", delimiter)
        ConvDelimiter = ConvDelimiter.Replace("　", delimiter)
        ' Replacing can leave doubled delimiters, such as "、," becoming two spaces. The loop
        ' repeats until no pair is left.
        While ConvDelimiter.Contains(delimiter & delimiter)
            ConvDelimiter = ConvDelimiter.Replace(delimiter & delimiter, delimiter)
        End While
        ConvDelimiter = ConvDelimiter.TrimStart(delimiter).TrimEnd(delimiter)
    End Function

    ''' <summary>
    ''' Handles commands from the list windows. Command names not listed in the Select are ignored.
    ''' </summary>
    Public Sub NotifyProcess(senderName As String, sendCommand As String, Optional sendValue As Integer = -1, Optional sendOption As String = "")
        '__複数の画面で共有人数の多い画面を先頭にする場合もある 親>スペシャル
        'コマンドグループ
        'AdminMode ... AdminMode変更、及パスワード確認(新)
        'UpdatePersonalTab ... タブ(パーソナル、スペシャル)名称の変更とDB書込み
        'Hilight ... 項目ハイライト
        'ChangeUser ... コード成り済ましユーザーの変更

        '送信先Form
        'PhoneSpecial
        'PhonePersonal

        Select Case sendCommand
            Case "UpdatePersonalTab"
                ' A value of -1 means the tab names are reloaded from the DB rather than set from
                ' sendOption. The "スペシャル" mode is used only when the sender is PhoneSpecial.
                If sendValue = -1 Then 'スペシャルリンクの上で右クリックしタブの名称を変更した
                    PersonalList_TabNameLoad(If(senderName = "PhoneSpecial", "スペシャル", ""))
                ElseIf senderName = "PhoneSpecial" Then '親から管理者はメッセージで運用していないが親は送信している
                    SpecialTabName(sendValue) = sendOption
                ElseIf Not cPhonePersonal Is Nothing AndAlso cPhonePersonal.PersonalID = R_UserCode Then '管理者がパーソナル表示している時に親からの変更を受信
                    PersonalTabName(sendValue) = sendOption
                End If
            ' Highlight needs no action on this form.
            Case "Hilight"
                'パーソナルリストに追加で生成するHiddenPhoneDispへのコマンド。本家ではその表示中に追加したタブをクリック
                'スペシャルリストに追加で生成するHiddenPhoneDispへのコマンドは存在しない、常にIsSpecial=Trueである
            Case "AdminMode"
                ' Only a value of 1 turns admin mode on. Any other value turns it off, and the
                ' display is rebuilt either way.
                IsAdminMode = (sendValue = 1)
                PhoneRec_Disp("Redisp") 'ペインまたはグリッドのメニュー画面を作成し直す
            Case "ChangeUser"
                R_UserCode = sendOption
                ' The new user code changes the key for later personal loads and writes, so the
                ' personal tab names are reloaded at once.
                PersonalList_TabNameLoad("") '管理者がスペシャル表示中でも親のパーソナルリストタブのロードに限り動作する
            Case "ChangeAdminPass"
                ' The new password becomes the key of the special list rows for later loads and
                ' writes.
                AdminPassword = sendOption
        End Select
    End Sub

    ''' <summary>
    ''' Writes one tab's whole list, with its tab name, into a single name-table row. The row uses
    ''' the same "P01" division and code key as PersonalList_Load. A negative tabIdx writes nothing.
    ''' </summary>
    Private Sub PersonalList_DbWrite(tabIdx As Integer, Optional ByVal mode As String = "")
        'パーソナルリスト、スペシャルリストの表・追加時、タブ表示関連の情報をDBへ書き込む
        'オープン中のパーソナルタブをONMEMORYで動作するため追加・削除は寛容(ピン状態に限り都度起動するWebSub_Recordからパーソナルリストモニター)
        'パーソナルタブ 複数人で共有している状態を排除(できない(1対多)) 親の何を移動しても管理者画面のタブは動かない(逆は動く)
        'スペシャルタブ 個人のものではなく造形上の組織内の集約、移動は常に正解

        If tabIdx >= 0 Then

            Dim objCls As New DevClassLib.ClassName
            Dim rstName As DevClassLib.ClassName.TYPE_Name
            Dim strCode As String = ""

            Try
                rstName = Nothing
                ' The record is built from a cleared structure, so only the slots 1 to count
                ' filled below carry entries.
                objCls.NameClear(rstName)
                If mode = "スペシャル" Then
                    strCode = AdminPassword '管理者
                    rstName.M09_shortname1 = SpecialTabName(tabIdx)
                    For lintCnt As Integer = 0 To SpecialList_Cnt - 1
                        ' Entry i goes to slot i+1, because slot 0 is not used by the load loop.
                        rstName.yobiTbl(1 + lintCnt) = SpecialList(lintCnt).AllText 'キュー番号、OPデータ
                    Next
                Else
                    strCode = R_UserCode '親
                    rstName.M09_shortname1 = PersonalTabName(tabIdx)
                    For lintCnt As Integer = 0 To PersonalList_Cnt - 1
                        rstName.yobiTbl(1 + lintCnt) = PersonalList(lintCnt).AllText 'キュー番号、OPデータ
                    Next
                End If
                rstName.M09_namedivision = "P01"
                rstName.M09_namecode = If(tabIdx = 0, strCode, strCode & ":" & (1 + tabIdx))
                rstName.M09_line = 60000 '追加レコードは常に最後に追加する

                '***Open型***
                If objCls.NameUpdate_Open(rstName.M09_namecode, lobjName, rstName.M09_namedivision) = "OK" Then
                    rstName.M09_updatedate = Format(Now, "yyyy/MM/dd HH:mm:ss")
                    rstName.M09_updateid = R_UserCode
                    rstName.M09_updateterminal = System.Net.Dns.GetHostName()
                    objCls.NameUpdate_T(rstName, lobjName)
                Else
                    rstName.M09_adddate = Format(Now, "yyyy/MM/dd HH:mm:ss")
                    rstName.M09_addid = R_UserCode
                    rstName.M09_addterminal = System.Net.Dns.GetHostName()
                    objCls.NameInsert_T(rstName)
                End If

            Catch ex As Exception
                ' Exceptions go back to the caller. In PersonalList_Add they end in its Catch,
                ' which returns 3.
                Throw
            End Try

        End If

    End Sub

    ''' <summary>
    ''' For each source name, collects the non-blank spellings held in slots 1 to 10 of its "P02"
    ''' row, without repeats. An empty input gives an empty array.
    ''' </summary>
    Private Function GetRelatedFamilyName(srcNames() As String) As String()
        '検索元のNmCodeからグループ番号下4桁に対しリモートダイヤルリストのフォルダ名を取得 2024/09/28 追加
        Dim returnarry(-1) As String
        Dim rlintCount As Integer = 0
        Dim strSrcTapName As String '検索したグループ番号下4桁
        Dim strFamilyName As String '取得したフォルダ名
        Dim rclsName As New ClassName

        rclsName.KeyD_Name.M09_namedivision = "P02" 'ファミリー呼出
        For i As Integer = 0 To srcNames.Length - 1
            strSrcTapName = srcNames(i)
            rclsName.KeyD_Name.M09_namecode = strSrcTapName
            Dim wCountBefore As Integer = rlintCount
            If rclsName.NameSelect(13) = "OK" Then
                For j As Integer = 1 To 10
                    strFamilyName = rclsName.Get_Back_Name(0).yobiTbl(j).Trim
                    If strFamilyName <> "" AndAlso Not returnarry.Contains(strFamilyName) Then
                        ' Order of first appearance across all source names is kept. Repeats are
                        ' checked against the whole result so far, not only the current name.
                        ReDim Preserve returnarry(rlintCount) : returnarry(rlintCount) = strFamilyName : rlintCount += 1
                    End If
                Next
            End If
            ' A name whose P02 entry adds no spelling is kept, as in GetRelatedFamilyName_Cmd.
            If rlintCount = wCountBefore Then
                ' This also applies when every spelling from the row was already present. For
                ' example, with {"A","C"} where both rows hold only "X", the result is {"X","C"}.
                If Not returnarry.Contains(strSrcTapName) Then
                    ReDim Preserve returnarry(rlintCount) : returnarry(rlintCount) = strSrcTapName : rlintCount += 1
                End If
            End If
        Next

        Return returnarry

    End Function


End Class
