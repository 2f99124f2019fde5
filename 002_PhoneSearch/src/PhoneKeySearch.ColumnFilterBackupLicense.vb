' Provides the phone-search form's per-column value filter, a database backup, a usage-period
' check, and mouse handling on the floor picture. Filtering runs in three steps.
' Filter_TreeViewItems collects the distinct visible values of one column into TreeViewItems and
' FilterColumn. The filter panel's buttons copy the tree's check marks back into FilterColumn and
' call PhoneRec_Filter. Filter_DispProc hides grid rows whose value is not checked. FilterColumn
' must be sized by Filter_Init before any of these index it, BackupMDB returns 2 when skipped,
' CheckLicense returns 2 when startup should stop, and the mouse handlers share bDrag and
' ptDragStart between press and move.
Imports System.Environment
Imports System.Security.Cryptography
Imports System.IO
Imports System.Reflection

Partial Public Class PhoneKeySearch
    Inherits System.Windows.Forms.Form

#Region "フィルタ処理"
    Private Sub Filter_DispProc()
        Dim x As Integer, y As Integer
        Dim lngFilterOnCnt As Integer
        Dim aryFilterCond() As String

        ' FilterColumn is Nothing until Filter_Init has run, so filtering before that does
        ' nothing.
        If FilterColumn Is Nothing Then Exit Sub

        'フィルタがすべて解除なら省略
        lngFilterOnCnt = 0
        For x = 0 To GridPhone.ColumnCount - 1
            If FilterColumn(x).FilterStatus = "On" Then
                lngFilterOnCnt += 1
            End If
        Next
        ' With no column switched On, nothing is hidden; this routine only ever hides rows and
        ' never makes one visible again.
        If lngFilterOnCnt = 0 Then Exit Sub

        '各列のフィルタを検索
        For x = 0 To GridPhone.Columns.Count - 1
            'フィルタがセットされている列
            If FilterColumn(x).FilterStatus = "On" Then
                'FilterColumn()チェック項目を集める
                ReDim aryFilterCond(-1)
                y = 0
                ' Starts at 1 because entry 0 is the select-all item, not a value; a TV_Space
                ' entry stands for blank cells and is matched as an empty string.
                For z As Integer = 1 To FilterColumn(x).FilterItemCount - 1
                    If FilterColumn(x).FilterCheck(z) Then
                        ReDim Preserve aryFilterCond(y)
                        If FilterColumn(x).FilterItem(z) = TV_Space Then
                            aryFilterCond(y) = ""
                        Else
                            aryFilterCond(y) = FilterColumn(x).FilterItem(z)
                        End If
                        y += 1
                    End If
                Next

                'チェック項目以外を非表示
                For z As Integer = 0 To GridPhone.RowCount - 1
                    ' Only rows still visible are tested, so filters on several columns combine as
                    ' AND: a row must pass every On column. If nothing is checked, aryFilterCond
                    ' stays empty and every visible row is hidden.
                    If GridPhone.Rows(z).Visible Then
                        If Not aryFilterCond.Contains(CStr(GridPhone(x, z).Value)) Then
                            GridPhone.Rows(z).Visible = False
                        End If
                    End If
                Next
            End If
        Next

        'フィルタ列アイコン
        For x = 0 To GridPhone.Columns.Count - 1
            'フィルタがセットされている列
            If FilterColumn(x).FilterStatus = "On" Then
                y = 0
                For z As Integer = 1 To FilterColumn(x).FilterItemCount - 1
                    If FilterColumn(x).FilterCheck(z) Then
                        y = y + 1
                    End If
                Next
                ' FilterInitItemCount counts the select-all entry, so subtracting 1 gives the
                ' number of real values. For example, an initial list of All, A, B, blank gives 4
                ' - 1 = 3, and three checks mean the column passes everything.
                If y = FilterColumn(x).FilterInitItemCount - 1 Then
                    'All On
                    GridPhone.Columns(x).HeaderCell.Style.BackColor = FiltercolIBColor
                    ' The all-checked case paints both header colours with FiltercolIBColor, the
                    ' same colours BtnFilterLift sets when a filter is removed.
                    GridPhone.Columns(x).HeaderCell.Style.ForeColor = FiltercolIBColor
                Else
                    'Any Off
                    GridPhone.Columns(x).HeaderCell.Style.BackColor = FiltercolCBColor
                    GridPhone.Columns(x).HeaderCell.Style.ForeColor = FiltercolCFColor
                End If
            End If
        Next
    End Sub

    Private Sub Filter_Init()
        Dim x As Integer

        ' The array gets Columns.Count + 1 entries; only the first Columns.Count are cleared here.
        ReDim FilterColumn(0 To GridPhone.Columns.Count)    '全フィルタ条件
        For x = 0 To GridPhone.Columns.Count - 1
            FilterColumn(x).Clear()                     '列フィルタ構造体クリア
        Next
        For x = 0 To PhoneName_Cnt - 1
            ' The name match ignores case. If several names match, the last one wins, and if none
            ' match, ColOccupation keeps its earlier value.
            If PhoneName(x).Value.ToLower = "occupation" Then ColOccupation = x
        Next
    End Sub

    Private Sub Filter_TreeViewItems(ByVal targetcol As Integer)
        Dim x As Integer

        ' Without a selected tab no list is built, and TreeViewItems and FilterColumn stay as they
        ' were.
        If TabName.SelectedIndex = -1 Then Exit Sub

        Dim blankfind As Boolean
        Dim arrAllSub() As String = Nothing
        Dim arrsub As Integer = 0

        ' Creates one empty slot so the inner loop below runs once per row. The first distinct
        ' value fills this slot rather than adding a new one.
        ReDim Preserve arrAllSub(arrsub)
        For x = 0 To GridPhone.RowCount - 1
            '可視行について
            If GridPhone(targetcol, x).Visible Then
                ' After a value is added, Contains is true for it, so each distinct value is
                ' stored only once even though this loop may run several times.
                For z As Integer = 0 To arrAllSub.Length - 1
                    '該当行の当該項目の値が既出でない場合
                    If Not arrAllSub.Contains(Convert.ToString(GridPhone(targetcol, x).Value)) Then
                        ' Values that are empty or only spaces are not listed; they are
                        ' represented by a single TV_Space entry at the end.
                        If Convert.ToString(GridPhone(targetcol, x).Value).Trim = "" Then
                            '空白データは、後で、フィルタ手順の最後に追加する
                            blankfind = True
                        Else
                            '誰もいない文字データであれば、追加して、ソート
                            ReDim Preserve arrAllSub(arrsub)
                            arrAllSub(arrsub) = Convert.ToString(GridPhone(targetcol, x).Value)
                            arrsub += 1
                        End If
                    End If
                Next
            End If
        Next
        ' Sorting before the list is copied means the values appear in order between the
        ' select-all entry and the blank entry.
        Array.Sort(arrAllSub)

        '一度解放
        TreeViewItems = Nothing

        ' TreeViewCnt counts the select-all entry plus the distinct values. For example, visible
        ' cells B, A, blank, A give arrAllSub = {A, B} and arrsub = 2, so TreeViewCnt = 3 and the
        ' list is All, A, B. The blank cell then puts TV_Space at index 3 and raises the count to
        ' 4.
        TreeViewCnt = arrsub + 1     '総数+1
        ReDim TreeViewItems(0 To TreeViewCnt)
        TreeViewItems(0) = TV_AllSelect

        For x = 0 To arrsub - 1
            TreeViewItems(x + 1) = arrAllSub(x)
        Next
        If blankfind Then
            ReDim Preserve TreeViewItems(0 To TreeViewCnt)
            TreeViewItems(TreeViewCnt) = TV_Space
            TreeViewCnt += 1
        End If

        ReDim FilterColumn(targetcol).FilterItem(0 To TreeViewCnt)            '対象行を展開する
        ReDim FilterColumn(targetcol).FilterCheck(0 To TreeViewCnt)
        ' The Init arrays are a snapshot taken only while the column is unfiltered. Once the
        ' column is On, they keep the full list from before filtering, which Filter_DispProc
        ' compares against for its header colour.
        If FilterColumn(targetcol).FilterStatus = "Off" Then
            ReDim FilterColumn(targetcol).FilterInitItem(0 To TreeViewCnt)    '対象行(初期状態)を展開する
            ReDim FilterColumn(targetcol).FilterInitCheck(0 To TreeViewCnt)
            FilterColumn(targetcol).FilterInitItemCount = TreeViewCnt
        End If
        For x = 0 To TreeViewCnt - 1
            FilterColumn(targetcol).FilterItem(x) = TreeViewItems(x)
            ' Every rebuilt item starts checked. BtnFilterDisp_Click later overwrites these flags
            ' from the tree.
            FilterColumn(targetcol).FilterCheck(x) = True
            If FilterColumn(targetcol).FilterStatus = "Off" Then
                FilterColumn(targetcol).FilterInitItem(x) = TreeViewItems(x)
                FilterColumn(targetcol).FilterInitCheck(x) = True
            End If
        Next
        FilterColumn(targetcol).FilterItemCount = TreeViewCnt
    End Sub

    Private Sub BtnFilterDisp_Click(sender As Object, e As EventArgs) Handles BtnFilterDisp.Click
        Dim x As Integer, y As Integer
        Dim onCnt As Integer  '選択項目の件数

        PnlFilter.Hide()

        '検索中ボタンならば、その列の検索を始める
        If FilterColumn(FilterCol).FilterStatus = "Off" Then
            'フィルタの状態をOnに
            FilterColumn(FilterCol).FilterStatus = "On"
        End If

        onCnt = 0
        '全選択を解除する
        For x = 0 To FilterColumn(FilterCol).FilterItemCount - 1
            ' All flags are cleared first, so an item that has no node with the same text in the
            ' tree ends up unchecked.
            FilterColumn(FilterCol).FilterCheck(x) = False
        Next
        '選択結果を設定
        For x = 0 To FilterTreeView.Nodes.Count - 1
            For y = 0 To FilterColumn(FilterCol).FilterItemCount - 1
                '該当行を発見
                If FilterTreeView.Nodes(x).Text = FilterColumn(FilterCol).FilterItem(y) Then
                    ' The first item whose text equals the node text takes the node's check state,
                    ' and the Exit For below stops at that first match.
                    FilterColumn(FilterCol).FilterCheck(y) = FilterTreeView.Nodes(x).Checked
                    '選択なしでチェックしない
                    If Not FilterColumn(FilterCol).FilterCheck(y) Then
                        Exit For
                    Else
                        onCnt += 1
                    End If
                    Exit For
                End If
            Next
        Next
        PhoneRec_Filter()
    End Sub

    Private Sub BtnFilterLift_Click(sender As Object, e As EventArgs) Handles BtnFilterLift.Click
        PnlFilter.Hide()
        'グリッドのフィルターをクリア
        FilterColumn(FilterCol).FilterStatus = "Off"
        PhoneRec_Filter()
        GridPhone.Columns(FilterCol).HeaderCell.Style.BackColor = FiltercolIBColor
        GridPhone.Columns(FilterCol).HeaderCell.Style.ForeColor = FiltercolIBColor
    End Sub

    Private Sub BtnFilterClose_Click(sender As Object, e As EventArgs) Handles BtnFilterClose.Click
        PnlFilter.Hide()
    End Sub

    Private Sub FilterTreeView_NodeMouseClick(sender As Object, e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles FilterTreeView.NodeMouseClick
        Dim y As Integer
        Dim onCnt As Integer

        ' Does nothing while FilterCreate is set.
        If Not FilterCreate Then
            'すべてをチェック
            onCnt = 0
            ' Node 0 is the select-all node. Clicking it copies its state to every node, and when
            ' it is unchecked onCnt stays 0, which disables the Apply button below.
            If e.Node.Index = 0 Then
                For x As Integer = 0 To FilterTreeView.Nodes.Count - 1
                    FilterTreeView.Nodes(x).Checked = e.Node.Checked
                Next
            Else
                If FilterTreeView.Nodes(0).Checked Then
                    If Not e.Node.Checked Then
                        FilterTreeView.Nodes(0).Checked = False
                        ' Unchecking one value while all were checked leaves every other value
                        ' checked. For example, with nodes All, A, B and blank, unchecking A gives
                        ' 4 - 2 = 2.
                        onCnt = FilterTreeView.Nodes.Count - 2    '自身を除く全数
                    End If
                Else
                    'すべてが選択されていない場合
                    'すべてがチェックされていればすべてをチェック
                    For y = 1 To FilterTreeView.Nodes.Count - 1
                        If FilterTreeView.Nodes(y).Checked Then
                            onCnt += 1
                        End If
                    Next
                    If e.Node.Checked Then
                        '最後の一つでチェックが付いた
                        If onCnt = FilterTreeView.Nodes.Count - 1 Then
                            'すべてをチェック状態にする
                            FilterTreeView.Nodes(0).Checked = True
                        End If
                    End If
                End If
            End If

            If FilterTreeView.Nodes(0).Checked Then
                'すべてをチェック
                BtnFilterDisp.Enabled = True
            Else
                ' The Apply button is enabled only if select-all or at least one value is checked,
                ' so an empty selection cannot be applied.
                If onCnt = 0 Then
                    BtnFilterDisp.Enabled = False
                Else
                    BtnFilterDisp.Enabled = True
                End If
            End If
        End If
    End Sub

    Private Sub FilterTreeView_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles FilterTreeView.MouseDown
        Dim test As System.Windows.Forms.TreeViewHitTestInfo = Me.FilterTreeView.HitTest(e.Location)
        ' A click on a node's text toggles its checkbox as well, so the label works like the box.
        If test.Location = System.Windows.Forms.TreeViewHitTestLocations.Label Then
            test.Node.Checked = Not test.Node.Checked
        End If
    End Sub

    Private Sub BtnHelp_Click(sender As Object, e As EventArgs) Handles BtnHelp.Click
        ' Any open help window is closed and disposed before a new one opens, so at most one is
        ' open at a time through this field.
        If cDevHelp IsNot Nothing Then
            cDevHelp.Close()
            cDevHelp.Dispose()
        End If
        cDevHelp = New DevHelp("P08")
        cDevHelp.Show()
    End Sub

    Public Function IsFiltering() As Boolean
        'フィルタリング中の有無を返す
        For x As Integer = 0 To GridPhone.RowCount - 1
            If GridPhone.Rows(x).Visible = False Then
                Return True
            End If
        Next
        Return False
    End Function

    Public Function GetFilteredItems(Optional ByVal mode As String = "") As String()
        'フィルタ適用中の内線番号を配列で返す。

        Dim aryResult() As String = {""}
        Try
            Dim lngCnt As Integer = 0
            Dim realphonerecno As Integer
            For recno As Integer = 0 To GridPhone.RowCount - 1
                If GridPhone.Rows(recno).Visible = True Then
                    ' The hidden column after the head and phone columns holds the index into
                    ' PhoneRec. Val turns a non-numeric cell into 0.
                    realphonerecno = Val(GridPhone(COL_HeadCnt + PhoneCols + COL_RecIdx, recno).Value)
                    ReDim Preserve aryResult(lngCnt)
                    aryResult(lngCnt) = PhoneRec(realphonerecno).M01_RecordKey  '内線番号を返す
                    lngCnt += 1
                End If
            Next
        Catch ex As Exception
        End Try
        Return aryResult
    End Function

    Private Function BackupMDB() As Integer
        '起動後、最初に行う
        Dim rc As Integer = 0

        ' Return codes: 2 means no backup was attempted (not admin mode, messages turned off, or
        ' the user answered No), 1 means the copy failed, and 0 means it succeeded.
        If Not Flg_UseAdminMode Then
            Return 2
        End If
        If Flg_NoBackupMessage Then
            Return 2
        End If
        Dim savepath As String
        If MdbBackupDir = "" Then
            'デフォルトのバックアップパス
            savepath = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\電話MdbBackup"
        Else
            'DB設定のバックアップパス
            savepath = System.IO.Path.GetFullPath(MdbBackupDir).TrimEnd("\"c)
        End If
        If System.Windows.Forms.MessageBox.Show("データベース(MDBファイル)をバックアップ" &
                                                "しますか？" & vbCrLf &
                                                "バックアップ先：" & savepath, "MDBバックアップ",
                                                MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
            Return 2
        End If

        'コピー実行
        Dim cf As New DevClassLib.ClassCommon
        Dim dirPath = cf.GetDefault("MdbPath")
        Dim srcFileName = cf.GetDefault("MdbName")
        Dim srcBody = GetSplitData(0, srcFileName, ".")  '名前部分
        Try
            Dim source As String
            ' The name is appended to MdbPath with no separator, so the stored path must already
            ' end with one.
            source = System.IO.Path.GetFullPath(dirPath & srcFileName)
            System.IO.Directory.CreateDirectory(savepath)
            Dim destination As String
            ' The file name is the name part plus a yyyyMMddHHmm stamp. With overwrite set to
            ' True, two backups in the same minute replace each other.
            destination = savepath & "\" & srcBody & Now.ToString("yyyyMMddHHmm") & ".mdb"
            Call System.IO.File.Copy(source, destination, True)
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show("データベースのバックアップができませんでした。必要な場合は手動でバックアップしてください。" & vbCrLf &
                                                 ex.Message, "MDBバックアップ",
                                                 MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            rc = 1
        End Try

        '6か月より古いバックアップを削除
        Try
            ' Pruning runs even when the copy failed. Every file in the folder that starts with
            ' the database name part and ends in .mdb is checked.
            Dim arrFiles As String() = Directory.GetFiles(savepath, srcBody & "*.mdb")
            Dim limitdate As DateTime = Now.AddDays(-180)
            For Each f In arrFiles
                Dim mdate = File.GetLastWriteTime(f)
                If mdate < limitdate Then
                    ' A file is deleted only when its last write time is more than 180 days old. A
                    ' failure here only shows a message and does not change rc.
                    File.Delete(f)
                End If
            Next
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show("古いバックアップDBの削除に失敗しました。次回のバックアップ時に再試行されます。" & vbCrLf &
                                                 ex.Message, "MDBバックアップ",
                                                 MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

        Return rc
    End Function

    ''' <summary>
    ''' Return values: 2 tells the caller to stop. -1 is returned both after a full pass and after
    ''' any exception, which is reported only by a warning.
    ''' </summary>
    Private Function CheckLicense() As Integer
        Dim cf As New DevClassLib.ClassCommon
        Dim cDB As New DevClassLib.ClassDB
        Dim txt = "ライセンス確認"
        Try
            cf.Get_Key_Read("..\..\..\..\PH-Key.ini")

            ' コンパイル日を求める
            Dim asm As [Assembly] = [Assembly].GetExecutingAssembly()
            Dim modifiedTime = File.GetLastWriteTime(asm.Location)
            Dim CompileDate As String = modifiedTime.ToString("yyyy/MM/dd")

            'ライセンスキーより取得
            Call Select_Config("DepartInfo", "")
            Dim keyYM = DepartInfoConfig.M90_yobi4

            Dim tdate As DateTime = Now
            Dim limitdate = tdate
            ' The usage limit stored in the config field yobi4 must parse as a date; otherwise
            ' startup is stopped.
            If IsDate(keyYM) Then
                limitdate = CDate(keyYM)
            Else
                System.Windows.Forms.MessageBox.Show("使用期限のマスタ設定値が異常です。", txt,
                                                    MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return 2
            End If

            ' yobi5 holds the time of the last recorded start, which is written at the end of this
            ' function. An hour is subtracted as slack for the clock check further down. A value
            ' that is not a date throws and ends in the catch.
            Dim dbInitDate As Date = CDate(DepartInfoConfig.M90_yobi5) '標準データセット時
            dbInitDate = dbInitDate.AddHours(-1)
            Dim today = tdate.ToString("yyyy/MM/dd")  '本日

            'ここから始動時の確認
            '鍵ファイルより取得
            Dim keyDate = CDate(Format(tdate, "yyyy/MM/dd HH:mm:ss"))
            Dim KeyYMD = "" : Dim KeyNotes = ""
            Dim Limit = ""
            Dim KeyCode0 = Mid(cf.Get_Key("ConnecPassword4"), 3, 1)
            Dim KeyCode1 = Mid(cf.Get_Key("ConnecPassword8"), 4, 1)
            ' The key is read only when both marker characters match. Otherwise KeyNotes stays
            ' empty, KeyYMD stays empty, and the key-file update below never runs.
            If KeyCode0 = "P" And KeyCode1 = "H" Then
                KeyNotes = Mid(cf.Get_Key("ConnecPassword2"), 4, 1).Trim
            End If
            If KeyNotes <> "" Then
                ' Substring(4, 6) takes characters 4 to 9 of the stored limit string and throws if
                ' that string is shorter than 10 characters.
                KeyYMD = (Asc(KeyNotes) + 1956).ToString.PadLeft("0") & keyYM.Substring(4, 6)
                Limit = cf.Get_Key("施設名")
            End If

            ' Runs once: the same statement writes today's date into yobi6, so the condition is
            ' false on every later start.
            If DepartInfoConfig.M90_yobi1 = "架空の施設" And DepartInfoConfig.M90_yobi6.Trim = "" Then
                '使用初日のみ、一度だけ実行する
                'yobi4(更新日)を本月の次月の月末として、2か月分の猶予を与える
                modifiedTime = DateSerial(tdate.Year, tdate.Month + 2, 1)
                ' DateSerial rolls months past 12 into the next year, and the first day minus one
                ' is the last day of the month after the current one. For example, any day in
                ' month 11 gives DateSerial(year, 13, 1), which is January 1 of the next year,
                ' minus 1 day, giving December 31.
                modifiedTime = modifiedTime.AddDays(-1)
                Dim NewYMD = modifiedTime.ToString("yyyy/MM/dd")
                Call cDB.DB_Connect(cnn, HiKg, HiKan)
                lstrSQL = "UPDATE M90_Config SET yobi4 = '" & NewYMD & "'"
                lstrSQL &= ", yobi6 = '" & today & "'"
                lstrSQL &= " WHERE Configname = 'DepartInfo' AND Number = 0"
                cnn.Execute(lstrSQL)
                Call cDB.DB_Disconnect(cnn)
                keyYM = NewYMD : limitdate = CDate(keyYM)
                '一度だけのメッセージ
                System.Windows.Forms.MessageBox.Show("今回初めての使用ですので、使用期限を(" & NewYMD & ")にしました。", txt,
                                                        MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

            '鍵ファイルアップデート
            If KeyYMD > keyYM Then
                Dim FacilityMatch As Boolean = False
                Call cDB.DB_Connect(cnn, HiKg, HiKan)
                lstrSQL = "UPDATE M90_Config SET "
                ' Single quotes in key-file values are doubled before they go into the SQL text.
                lstrSQL &= "  yobi4      = '" & Replace(KeyYMD, "'", "''") & "'"
                If DepartInfoConfig.M90_yobi1 = "架空の施設" Then
                    FacilityMatch = True
                    lstrSQL &= ", yobi1  = '" & Replace(Limit, "'", "''") & "'"
                End If
                lstrSQL &= " WHERE Configname = 'DepartInfo'"
                lstrSQL &= " AND   Number     = 0"
                cnn.Execute(lstrSQL)
                Call cDB.DB_Disconnect(cnn)
                keyYM = KeyYMD : limitdate = CDate(keyYM)
                '更新されたことを通知
                Dim msg As String = "ライセンス情報が更新されました。使用期限は " & KeyYMD & " です。"
                If FacilityMatch Then
                    ' The in-memory facility name is updated too, so the expiry checks below
                    ' compare against the new name.
                    DepartInfoConfig.M90_yobi1 = Limit
                    msg &= vbCrLf & "（施設名：" & Limit & "）"
                End If
                System.Windows.Forms.MessageBox.Show(msg, txt,
                                                    MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

            '有効期限判定
            If limitdate < tdate.AddMonths(1) AndAlso
                limitdate >= tdate Then
                '警告を表示
                System.Windows.Forms.MessageBox.Show("本アプリの使用期限は " & limitdate.ToString("yyyy/MM/dd") & " です。" &
                                                     "使用期限を延長するための新しい「鍵」をご用意ください。", txt,
                                                     MessageBoxButtons.OK, MessageBoxIcon.Warning)
            ElseIf limitdate < tdate Then
                ' Past the limit, startup is always stopped; the message depends on whether the
                ' record still has the placeholder facility name or no key name was read, on
                ' whether the names match, or on a name mismatch.
                If DepartInfoConfig.M90_yobi1 = "架空の施設" OrElse Limit = "" Then
                    System.Windows.Forms.MessageBox.Show("このデータベース(試用版)は、使用期限（" & keyYM & "）が過ぎています。" & vbCrLf &
                                                        "今後、使用期限を延ばすための正式版の「鍵」を購入して下さい。" & vbCrLf &
                                                        "正式版の「鍵」は、ホームページより購入依頼して下さい。" & vbCrLf &
                                                        "なお、MDBの最新版は、" & vbCrLf &
                                                        "<https://www.phone-layout.example/> にあります。", txt,
                                                        MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return 2    '終了する（RefreshScreenFilter)
                Else
                    If DepartInfoConfig.M90_yobi1 = Limit Then
                        System.Windows.Forms.MessageBox.Show("このデータベースは、使用期限(" & keyYM & ")が過ぎています。" & vbCrLf &
                                                             "今後、データベースの使用期限を延ばすための「鍵」を購入して下さい。" & vbCrLf &
                                                             "「鍵」は、ホームページより購入依頼して下さい。", txt,
                                                            MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return 2    '終了する（RefreshScreenFilter)
                    Else
                        System.Windows.Forms.MessageBox.Show("使用期限を延ばすための「鍵」の情報に違いがあります。" & vbCrLf &
                                                         "PH-dbPhoneの施設名：'" & DepartInfoConfig.M90_yobi1 & "'と" & vbCrLf &
                                                         "「鍵」の施設名：'" & Limit & "'が異なります。" & vbCrLf &
                                                            "メモ帳などを使い、「PH-Key.INI」の施設名を変更して下さい。", txt,
                                                            MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Return 2
                    End If
                End If
            End If

            ' If the current time is more than an hour earlier than the last recorded start, the
            ' clock is taken to have been set back and startup stops. The start time is not saved
            ' in that case.
            If dbInitDate > keyDate Then
                System.Windows.Forms.MessageBox.Show("処理日時が過去になっています。正式な日時を設定して下さい。", txt,
                                                MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return 2
            End If

            '起動日時を記録
            Call cDB.DB_Connect(cnn, HiKg, HiKan)
            lstrSQL = "UPDATE M90_Config SET "
            ' The start time is saved only after every check has passed. The next start uses it in
            ' the clock check above.
            lstrSQL &= " yobi5      = '" & keyDate & "'"
            lstrSQL &= " Where Configname = 'DepartInfo'"
            lstrSQL &= " And   Number     = 0"

            cnn.Execute(lstrSQL)
            Call cDB.DB_Disconnect(cnn)

            Return -1

        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show("使用期限の確認処理が正常に終了しませんでした。開発元に連絡してください。" & vbCrLf & ex.Message, txt,
                                     MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
        Return -1
    End Function
#End Region

#Region "アイコン追加始動時"
    Private Sub PicFloor_DoubleClick(sender As Object, e As EventArgs) Handles PicFloor.DoubleClick
        Call PicFloor_AddIcon()
    End Sub

    Private Sub PicFloor_AddIcon(Optional ByVal mode As String = "")
        ' The "Admin" mode argument lets callers bypass the admin-mode check.
        If Me.IsAdminMode = False AndAlso mode <> "Admin" Then
            System.Windows.Forms.MessageBox.Show("この機能は管理者のみ使用できます。", "アイコン追加",
                             MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        '開いていたら、アイコン登録を閉じる
        If cPhoneIconSearch IsNot Nothing Then cPhoneIconSearch.Close()

        'アイコン追加
        cPhoneIconSearch = New PhoneIconSearch
        cPhoneIconSearch.Show()
    End Sub
#End Region

#Region "DnD処理"
    '操作の起点
    ''' <summary>
    ''' Ctrl with the left button starts a rectangle in admin mode. The plain left button starts
    ''' panning only when the picture is larger than the panel. Shift does nothing.
    ''' </summary>
    Private Sub PicFloor_MouseDown(sender As Object, e As MouseEventArgs) Handles PicFloor.MouseDown
        Select Case e.Button
            Case Windows.Forms.MouseButtons.Left
                ' ModifierKeys is compared as a whole, so Control matches only when Ctrl alone is
                ' held. Other combinations, such as Ctrl+Shift, fall into Case Else.
                Select Case Control.ModifierKeys
                    Case Keys.Shift
                    Case Keys.Control
                        '管理モードでドラッグアンドドロップによる移動ONか
                        If Me.IsAdminMode AndAlso Not bDrag Then
                            'Ctrl押下ならDrag処理初期化
                            bDrag = True '対象移動中
                            ptDragStart = e.Location   '起点保存
                            Cursor.Current = Cursors.Cross  'カーソル十字
                            Call Draw_Rectangle("Init", 0, 0, 0, 0)
                        End If
                    Case Else '押下なし
                        '枠消し
                        Call Draw_Rectangle("Clear", 0, 0, 0, 0)
                        If Not bDrag Then
                            'ドラッグ中でない
                            If PicFloor.Width > PnlBase.Width OrElse PicFloor.Height > PnlBase.Height Then
                                '移動操作開始せず。位置を覚えるだけ
                                bDrag = True
                                ptDragStart = e.Location
                            End If
                        End If
                End Select
        End Select
    End Sub

    '描画
    Private Sub PicFloor_MouseMove(sender As Object, e As MouseEventArgs) Handles PicFloor.MouseMove
        Select Case e.Button
            Case Windows.Forms.MouseButtons.Left '＋何かのキー押下
                Select Case Control.ModifierKeys
                    Case Keys.Shift
                    Case Keys.Control
                        '管理モードでない場合　除外
                        If Me.IsAdminMode = False OrElse bDrag = False Then Exit Sub
                        '矩形を移動
                        Call Draw_Rectangle("", ptDragStart.X, ptDragStart.Y, e.X, e.Y)
                        Exit Sub
                    Case Else
                        'ドラッグ移動
                        If bDrag Then
                            '移動させる
                            PicFloor.Location = New Point(PicFloor.Left + (e.X - ptDragStart.X), PicFloor.Top + (e.Y - ptDragStart.Y))
                            PicFloor.Refresh()
                        End If
                End Select
        End Select

        Select Case Control.ModifierKeys
            Case Keys.Shift
            Case Keys.Control
            ' Runs on any mouse move with no modifier keys, with or without a button pressed. It
            ' places an icon only while the icon window is open and iconPath is not blank. The
            ' Ctrl rectangle branch above exits early and never reaches it.
            Case Else
                'アイコン追加中なら
                If Not cPhoneIconSearch Is Nothing AndAlso
                Not cPhoneIconSearch.IsDisposed AndAlso
                Not iconPath Is Nothing AndAlso iconPath.Trim <> "" Then
                    Cursor.Current = Cursors.WaitCursor
                    Dim X = Icon_Plot()  'アイコン配置
                    Cursor.Current = Cursors.Default
                    If X <> -1 Then
                    End If
                End If
        End Select
    End Sub
#End Region

End Class
