Imports DevClassLib
Imports ADODB
Imports System.Net

Partial Public Class DetailScreenBuilder
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns one step past the largest value of the chosen field among the entries of tabNo, so a
    ''' new control lands after every existing one on that tab. The tab is matched by number only,
    ''' and other tabs never affect the result. "Number" steps by 1, and "Line" and "TabIndex" step
    ''' by 10. An empty tab gets the starting value: 1, the tab's start line, or 10.
    ''' </summary>
    Private Function GetNewCtrlNumber(ByVal tabNo As Integer, ByVal mode As String) As Integer
        Dim num As Integer = 1

        Select Case mode
            Case "Number"
                num = 1
                For i As Integer = 0 To CtrlArrangeCnt - 1
                    If CtrlArrange(i).TabNo = tabNo Then
                        ' Numbers are the highest on this tab plus 1. Every entry of the tab
                        ' counts, including entries marked Delete.
                        If CtrlArrange(i).Number >= num Then num = CtrlArrange(i).Number + 1
                    End If
                Next
            Case "Line"
                ' ConfigStartLine is zero-based, so tab 1 reads element 0, and tabNo must be at
                ' least 1. The result is never below this start line, because entries below it
                ' never reach the comparison.
                num = ConfigStartLine(tabNo - 1)
                For i As Integer = 0 To CtrlArrangeCnt - 1
                    If CtrlArrange(i).TabNo = tabNo Then
                        If CtrlArrange(i).Line >= num Then num = CtrlArrange(i).Line + 10
                    End If
                Next
            Case "TabIndex"
                ' Tab indexes start at 10 and step by 10. An unknown mode returns 1.
                num = 10
                For i As Integer = 0 To CtrlArrangeCnt - 1
                    If CtrlArrange(i).TabNo = tabNo Then
                        ' Example: tab indexes 10, 20 and 40 on the tab give 50. Gaps such as the
                        ' missing 30 are not reused.
                        If CtrlArrange(i).TabIndex >= num Then num = CtrlArrange(i).TabIndex + 10
                    End If
                Next
        End Select

        Return num
    End Function
    ''' <summary>
    ''' Fills the combo box's choices from the entry's yobi4 text, either as a literal list or as a
    ''' reference to a run of yobi fields. Any bad definition is reported in a message box and
    ''' leaves the list empty or partly filled. The method never throws to its caller.
    ''' </summary>
    Private Sub MakeListItems(ByRef ParaList As ComboBox, config As DevClassLib.ClassConfig.TYPE_Config)
        '選択用のリストを作成
        Try
            ParaList.Items.Clear()
            Dim para As String
            ' Any text not starting with #YOBI, in any letter case, is taken as a plain
            ' comma-separated list of items.
            If Not config.M90_yobi4.ToUpper.StartsWith("#YOBI") Then
                Dim list() As String
                ' "A,B,C" gives three items. Empty parts are kept, so "A,,B" gives an empty middle
                ' item and an empty yobi4 gives one empty item. Spaces around the commas stay in
                ' the item text.
                list = config.M90_yobi4.Split(",")
                ParaList.Items.AddRange(list)
                Exit Sub
            End If
            Dim errFlg As Boolean = True
            Dim yobiStartNo As Integer = 0
            Dim yobiCnt As Integer = 0
            ' "#YOBI21,3" lists the values of yobi21, yobi22 and yobi23. The start must be at
            ' least 21, the count at least 1, and start plus count at most 50.
            para = config.M90_yobi4.Trim.Substring(5)
            Dim listyobi() As String = para.Split(",")
            ' Fewer than two parts is an error. Parts after the second are ignored, so
            ' "#YOBI21,3,x" still lists three fields.
            If listyobi.Length < 2 Then errFlg = False
            If errFlg Then
                ' IsNumeric guards CInt, so text such as "ab" sets the error flag instead of
                ' raising a conversion exception.
                If IsNumeric(listyobi(0)) Then
                    yobiStartNo = CInt(listyobi(0))
                Else
                    errFlg = False
                End If
            End If
            If errFlg Then
                If IsNumeric(listyobi(1)) Then
                    yobiCnt = CInt(listyobi(1))
                Else
                    errFlg = False
                End If
            End If
            If errFlg Then
                ' Or evaluates every test. Example: "#YOBI48,3" gives 48 + 3 = 51, which is
                ' rejected. "#YOBI48,2" gives 50, which is accepted and lists yobi48 and yobi49.
                If yobiStartNo < 21 Or yobiCnt < 1 Or yobiStartNo + yobiCnt > 50 Then errFlg = False
            End If
            ' On a bad definition the list is left empty, because it was cleared above.
            If Not errFlg Then
                MessageBox.Show("リスト定義に誤りがあります。マスタ設定を確認して下さい。" & vbCrLf &
                    config.M90_configname & "(" & config.M90_number & ") " & config.M90_yobi4,
                    "リスト作成", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            ' One item is added per field, including fields whose text is empty, so item i always
            ' comes from field yobiStartNo + i.
            For i As Integer = 0 To yobiCnt - 1
                ' The field is picked by its number. With start 21 and i = 2, the value of yobi23
                ' is used.
                Select Case yobiStartNo + i
                    Case 17
                        para = config.M90_yobi17
                    Case 18
                        para = config.M90_yobi18
                    Case 19
                        para = config.M90_yobi19
                    Case 20
                        para = config.M90_yobi20
                    Case 21
                        para = config.M90_yobi21
                    Case 22
                        para = config.M90_yobi22
                    Case 23
                        para = config.M90_yobi23
                    Case 24
                        para = config.M90_yobi24
                    Case 25
                        para = config.M90_yobi25
                    Case 26
                        para = config.M90_yobi26
                    Case 27
                        para = config.M90_yobi27
                    Case 28
                        para = config.M90_yobi28
                    Case 29
                        para = config.M90_yobi29
                    Case 30
                        para = config.M90_yobi30
                    Case 31
                        para = config.M90_yobi31
                    Case 32
                        para = config.M90_yobi32
                    Case 33
                        para = config.M90_yobi33
                    Case 34
                        para = config.M90_yobi34
                    Case 35
                        para = config.M90_yobi35
                    Case 36
                        para = config.M90_yobi36
                    Case 37
                        para = config.M90_yobi37
                    Case 38
                        para = config.M90_yobi38
                    Case 39
                        para = config.M90_yobi39
                    Case 40
                        para = config.M90_yobi40
                    Case 41
                        para = config.M90_yobi41
                    Case 42
                        para = config.M90_yobi42
                    Case 43
                        para = config.M90_yobi43
                    Case 44
                        para = config.M90_yobi44
                    Case 45
                        para = config.M90_yobi45
                    Case 46
                        para = config.M90_yobi46
                    Case 47
                        para = config.M90_yobi47
                    Case 48
                        para = config.M90_yobi48
                    Case 49
                        para = config.M90_yobi49
                    Case 50
                        para = config.M90_yobi50
                    Case Else
                        para = ""
                End Select

                ParaList.Items.Add(para)
            Next

        Catch ex As Exception
            ' Any exception ends the loop. Items added before the failure stay in the list, and
            ' the message names the entry by configname and number.
            MessageBox.Show("リスト作成中にエラーが発生しました。マスタ設定を確認して下さい。" & vbCrLf &
                    config.M90_configname & "(" & config.M90_number & ") " & vbCrLf & ex.Message, ex.Source, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Confirms with the user, then writes the whole layout through Save_DetailScreen. The form
    ''' closes only when that returns True.
    ''' </summary>
    Private Sub Pf_OK_Click(sender As Object, e As EventArgs) Handles Pf_OK.Click
        ' The handles are hidden before the dialog appears. Cancel leaves the form open with the
        ' layout unsaved.
        Call ShapeHandle_Init("Clear")

        If MessageBox.Show("変更内容を保存して終了します。", "処理確認", MessageBoxButtons.OKCancel, MessageBoxIcon.None) = DialogResult.OK Then
            ' A failed save leaves the form open, so the layout can be saved again.
            If Save_DetailScreen() Then Me.Close()
        Else
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Doubles each single quote so the value stays inside its quoted SQL literal, for example
    ''' O'Neil becomes O''Neil. Nothing becomes an empty string.
    ''' </summary>
    Private Function EscapeSql(ByVal value As String) As String
        If value Is Nothing Then Return ""
        Return value.Replace("'", "''")
    End Function
    ''' <summary>
    ''' The old rows are deleted before any insert, and each INSERT runs on its own. An exception
    ''' ends the loop, so entries after the failing one are not written, while the old rows are
    ''' already gone; False is returned then.
    ''' </summary>
    Private Function Save_DetailScreen() As Boolean
        ' Delete_DetailScreen connects and disconnects the shared cnn itself. The connect call
        ' below opens it again for the inserts.
        Call Delete_DetailScreen()
        ' The result is preset to True, and only the Catch turns it False. An empty CtrlArrange
        ' therefore still returns True after the old rows were deleted.
        Save_DetailScreen = True

        Dim class_db As New ClassDB
        Dim classConf As New ClassConfig
        Dim strSQL As String
        Dim config As New ClassConfig.TYPE_Config
        ' This holds the name of the entry most recently started in the loop, so the error message
        ' can say which control failed.
        Dim badCtrlName As String = ""

        ' The form-level cnn is connected here and used by every Execute in the loop. It is
        ' disconnected after the Try whether or not an insert failed.
        class_db.DB_Connect(cnn, HiKg, HiKan)
        Try
            For i As Integer = 0 To CtrlArrangeCnt - 1
                ' Entries marked Delete are not written, and their old rows were removed by
                ' Delete_DetailScreen, so they drop out of the table.
                If CtrlArrange(i).Status = "Delete" Then Continue For

                ' Each pass starts from a cleared config. An entry whose Config has no configname
                ' keeps these cleared values for every field not assigned below.
                classConf.ConfigClear(config)
                ' 読込んだ行から始めるので、ここで設定しない yobi24～50 と devicechange は残る
                If CtrlArrange(i).Config.M90_configname IsNot Nothing Then config = CtrlArrange(i).Config
                With CtrlArrange(i)
                    ' Set before any field is copied, so a failure while building or executing
                    ' this entry's INSERT is reported under this name.
                    badCtrlName = .CtrlName
                    ' The row key is the process name plus the tab number, for example R_ProcName
                    ' & 2 for the second tab.
                    config.M90_configname = R_ProcName & .TabNo
                    config.M90_number = .Number
                    config.M90_value = .FieldName
                    config.M90_remarks = .Remarks
                    config.M90_line = .Line
                    config.M90_yobi1 = .DelFlg
                    config.M90_yobi2 = .CtrlType
                    config.M90_yobi3 = .CtrlName
                    config.M90_yobi4 = .CtrlText
                    ' A zero position, size, length or font size is stored as an empty string, so
                    ' a control at Left 0 is saved with a blank yobi5.
                    config.M90_yobi5 = If(.CtrlLeft = 0, "", CStr(.CtrlLeft))
                    config.M90_yobi6 = If(.CtrlTop = 0, "", CStr(.CtrlTop))
                    config.M90_yobi7 = If(.CtrlWidth = 0, "", CStr(.CtrlWidth))
                    config.M90_yobi8 = If(.CtrlHeight = 0, "", CStr(.CtrlHeight))
                    config.M90_yobi9 = If(.MaxLength = 0, "", CStr(.MaxLength))
                    config.M90_yobi10 = .TextFormat
                    config.M90_yobi11 = .ForeColor
                    config.M90_yobi12 = .BackColor
                    config.M90_yobi13 = .FontName
                    config.M90_yobi14 = If(.FontSize = 0, "", CStr(.FontSize))
                    config.M90_yobi15 = .FontOther
                    ' Enabled is stored as an empty string and disabled as "FALSE".
                    config.M90_yobi16 = If(.Enabled, "", "FALSE")
                    config.M90_yobi17 = .Other1
                    config.M90_yobi18 = .Other2
                    config.M90_yobi19 = .Other3
                    config.M90_yobi20 = .Other4
                    config.M90_yobi21 = .RelationName
                    config.M90_yobi22 = .RelationData
                    config.M90_yobi23 = If(.TabIndex = 0, "", CStr(.TabIndex))
                    ' The add date, id and terminal are overwritten on every save with the current
                    ' local time in year/month/day 24-hour form. The stored add date therefore
                    ' reflects the last save.
                    config.M90_adddate = Format(Now, "yyyy/MM/dd HH:mm:ss")
                    config.M90_addid = "MANAGER"
                    ' This is the host name of the machine running the form.
                    config.M90_addterminal = Dns.GetHostName
                End With

                ' INSERTステートメントの作成
                strSQL = "INSERT INTO M90_config VALUES ("
                ' VALUES is given without a column list, so the 62 values must follow the table's
                ' column order exactly: devicechange, configname, number, value, remarks, line,
                ' yobi1 to yobi50, the three add fields and the three update fields. A change to
                ' the table's columns breaks every insert.
                With config
                    strSQL = strSQL & " '" & EscapeSql(.M90_devicechange) & "'"
                    strSQL = strSQL & ",'" & EscapeSql(.M90_configname) & "'"
                    ' Number and line are written unquoted as numbers. Every other value is a
                    ' quoted string passed through EscapeSql.
                    strSQL = strSQL & "," & .M90_number
                    strSQL = strSQL & ",'" & EscapeSql(.M90_value) & "'"
                    strSQL = strSQL & ",'" & EscapeSql(.M90_remarks) & "'"
                    strSQL = strSQL & "," & .M90_line
                    ' The yobi fields follow in groups of five, yobi1 to yobi50, each quoted and
                    ' escaped.
                    strSQL = strSQL & ",'" & EscapeSql(.M90_yobi1) & "','" & EscapeSql(.M90_yobi2) & "','" & EscapeSql(.M90_yobi3) & "','" & EscapeSql(.M90_yobi4) & "','" & EscapeSql(.M90_yobi5) & "'"
                    strSQL = strSQL & ",'" & EscapeSql(.M90_yobi6) & "','" & EscapeSql(.M90_yobi7) & "','" & EscapeSql(.M90_yobi8) & "','" & EscapeSql(.M90_yobi9) & "','" & EscapeSql(.M90_yobi10) & "'"
                    strSQL = strSQL & ",'" & EscapeSql(.M90_yobi11) & "','" & EscapeSql(.M90_yobi12) & "','" & EscapeSql(.M90_yobi13) & "','" & EscapeSql(.M90_yobi14) & "','" & EscapeSql(.M90_yobi15) & "'"
                    strSQL = strSQL & ",'" & EscapeSql(.M90_yobi16) & "','" & EscapeSql(.M90_yobi17) & "','" & EscapeSql(.M90_yobi18) & "','" & EscapeSql(.M90_yobi19) & "','" & EscapeSql(.M90_yobi20) & "'"
                    strSQL = strSQL & ",'" & EscapeSql(.M90_yobi21) & "','" & EscapeSql(.M90_yobi22) & "','" & EscapeSql(.M90_yobi23) & "','" & EscapeSql(.M90_yobi24) & "','" & EscapeSql(.M90_yobi25) & "'"
                    strSQL = strSQL & ",'" & EscapeSql(.M90_yobi26) & "','" & EscapeSql(.M90_yobi27) & "','" & EscapeSql(.M90_yobi28) & "','" & EscapeSql(.M90_yobi29) & "','" & EscapeSql(.M90_yobi30) & "'"
                    strSQL = strSQL & ",'" & EscapeSql(.M90_yobi31) & "','" & EscapeSql(.M90_yobi32) & "','" & EscapeSql(.M90_yobi33) & "','" & EscapeSql(.M90_yobi34) & "','" & EscapeSql(.M90_yobi35) & "'"
                    strSQL = strSQL & ",'" & EscapeSql(.M90_yobi36) & "','" & EscapeSql(.M90_yobi37) & "','" & EscapeSql(.M90_yobi38) & "','" & EscapeSql(.M90_yobi39) & "','" & EscapeSql(.M90_yobi40) & "'"
                    strSQL = strSQL & ",'" & EscapeSql(.M90_yobi41) & "','" & EscapeSql(.M90_yobi42) & "','" & EscapeSql(.M90_yobi43) & "','" & EscapeSql(.M90_yobi44) & "','" & EscapeSql(.M90_yobi45) & "'"
                    strSQL = strSQL & ",'" & EscapeSql(.M90_yobi46) & "','" & EscapeSql(.M90_yobi47) & "','" & EscapeSql(.M90_yobi48) & "','" & EscapeSql(.M90_yobi49) & "','" & EscapeSql(.M90_yobi50) & "'"
                    strSQL = strSQL & ",'" & EscapeSql(.M90_adddate) & "'"
                    strSQL = strSQL & ",'" & EscapeSql(.M90_addid) & "'"
                    strSQL = strSQL & ",'" & EscapeSql(.M90_addterminal) & "'"
                    ' The update fields are not set in this method. They carry whatever the loaded
                    ' Config held, or the cleared values.
                    strSQL = strSQL & ",'" & EscapeSql(.M90_updatedate) & "'"
                    strSQL = strSQL & ",'" & EscapeSql(.M90_updateid) & "'"
                    strSQL = strSQL & ",'" & EscapeSql(.M90_updateterminal) & "'"
                    strSQL = strSQL & ")"
                End With

                ' SQLの実行
                cnn.Execute(strSQL)
            Next
        Catch ex As Exception
            ' badCtrlName is the control being written when the failure happened.
            MessageBox.Show("保存に失敗しました。DBを確認してください。" & "(" & badCtrlName & ")" & vbCrLf & ex.Message, "保存", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' False makes Pf_OK_Click keep the form open.
            Save_DetailScreen = False
        End Try
        classConf = Nothing
        ' Runs after both the normal and the failing path, so the connection is released either
        ' way.
        class_db.DB_Disconnect(cnn)
        class_db = Nothing
    End Function
    ''' <summary>
    ''' Deletes the stored rows of tabs 1 to 5 (configname = R_ProcName &amp; 1 through &amp; 5) so
    ''' the inserts that follow replace the layout rather than add to it. Errors here are ignored
    ''' and saving continues.
    ''' </summary>
    Private Sub Delete_DetailScreen()
        Dim class_db As New ClassDB
        Dim strSQL As String
        Dim ConfigName As String

        class_db.DB_Connect(cnn, HiKg, HiKan)

        ' DELETEステートメントの作成
        Try
            ' The range is fixed at five tabs, whatever tab numbers CtrlArrange holds, so only
            ' confignames ending in 1 to 5 are removed.
            For i As Integer = 0 To 4
                ' The tab number is appended as text, the same way Save_DetailScreen builds
                ' configname from R_ProcName and TabNo.
                ConfigName = R_ProcName & (1 + i)
                ' The name goes through EscapeSql, as it does on insert, so a quote in R_ProcName
                ' matches the stored value.
                strSQL = "DELETE FROM M90_config WHERE configname = '" & EscapeSql(ConfigName) & "'"

                ' SQLの実行
                cnn.Execute(strSQL)
            Next
        Catch ex As Exception
            ' エラー
        End Try

        ' The connection is released here even after an error. Save_DetailScreen then connects it
        ' again.
        class_db.DB_Disconnect(cnn)
        class_db = Nothing
    End Sub
    ''' <summary>
    ''' Linear search over the live entries of CtrlArrange by control name. Callers that index
    ''' CtrlArrange with the result depend on the name being registered there.
    ''' </summary>
    Private Function GetCtrlIndex(ctrlName As String) As Integer

        ' The first matching entry wins. -1 means no entry has this name.
        Dim retCode As Integer = -1

        For i As Integer = 0 To CtrlArrangeCnt - 1
            If CtrlArrange(i).CtrlName = ctrlName Then
                retCode = i
                Exit For
            End If
        Next

        Return retCode
    End Function
    ''' <summary>
    ''' Records the pressed control as the target for the move and release handlers. A left press
    ''' starts a drag and decides whether the selected group moves with it. The target is set for
    ''' every button, so the right-button branch of Ctrl_MouseUp uses it too.
    ''' </summary>
    Private Sub Ctrl_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        'コントロールをドラッグ開始（マウスボタン押下時（ダウン）に発生
        Dim ctrl As Control = DirectCast(sender, Control)
        ' Returns -1 when the name is not in CtrlArrange.
        CtrlTargetIndex = GetCtrlIndex(ctrl.Name)
        ' The name is stored even when the index is -1.
        CtrlTargetName = ctrl.Name
        Select Case e.Button
            Case MouseButtons.Left
                ' The group flag is reset on every left press, so a group drag never carries over
                ' from the previous one.
                IsMultiDrag = False
                'マウスの左ボタンが押されている
                If Not bDrag Then
                    'ドラッグを開始する
                    bDrag = True

                    'ドラッグの基点となるマウスの位置を覚える
                    ptDragStart = e.Location

                    'フォーカスが当たっている項目に枠表示
                    Call ShapeHandle_Init("Clear")
                    '複数選択されている時の動作
                    If SelectedCtrlCnt > 0 Then
                        ' A group drag happens only when the pressed control is one of the
                        ' selected ones. Otherwise only that control moves.
                        If SelectedCtrl.Contains(CtrlTargetIndex) Then IsMultiDrag = True
                    End If
                End If
        End Select
    End Sub
    Private Sub Ctrl_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
        'コントロールをドラッグする
        Select Case e.Button
            Case MouseButtons.Left
                ' While ChkLock is checked, nothing moves. Ctrl_MouseUp then treats the press as a
                ' click.
                If ChkLock.Checked Then
                Else
                    'マウスの左ボタンが押されれている
                    If bDrag Then
                        'ドラッグ中
                        Dim diffX As Integer = e.X - ptDragStart.X
                        Dim diffY As Integer = e.Y - ptDragStart.Y

                        Dim ctrl As Control = DirectCast(sender, Control)
                        ctrl.Location = New Point(ctrl.Left + diffX, ctrl.Top + diffY)

                        '複数項目選択時の動作
                        If IsMultiDrag Then
                            ' Every other selected control gets the same offset, so the group
                            ' keeps its relative layout.
                            For i As Integer = 0 To SelectedCtrlCnt - 1
                                ' The dragged control is skipped because it was already moved
                                ' above.
                                If SelectedCtrl(i) <> CtrlTargetIndex Then
                                    ctrl = CType(CtrlArrange(SelectedCtrl(i)).Ctrl, Control)
                                    ctrl.Location = New Point(ctrl.Left + diffX, ctrl.Top + diffY)
                                End If
                            Next
                        End If
                    End If
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Ends a drag on release. It decides whether the press was a click or a move, copies moved
    ''' positions into CtrlArrange, redraws the selection frame and refreshes the property grid. A
    ''' right release selects the control if needed and opens the copy and delete menu.
    ''' </summary>
    Private Sub Ctrl_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
        'ドラッグ中のコントロールを元に戻す
        Dim ctrl As Control = DirectCast(sender, Control)
        Select Case e.Button
            Case MouseButtons.Left
                ' Clearing the flag lets the next left press in Ctrl_MouseDown start a new drag.
                bDrag = False
                'コントロール移動後の表示
                '移動なし（クリック）、コントロール内移動なし
                Dim clickFlg As Boolean = False
                ' The position is compared after Control_KeepInside against the stored CtrlLeft
                ' and CtrlTop. A drag that gets clamped back to its old spot therefore counts as a
                ' click.
                If ChkLock.Checked Then
                    clickFlg = True
                Else
                    '移動制限内に調整
                    Call Control_KeepInside(ctrl, "Detail")

                    '移動なし（クリック）、コントロール内移動なし
                    If ctrl.Left = CtrlArrange(CtrlTargetIndex).CtrlLeft AndAlso ctrl.Top = CtrlArrange(CtrlTargetIndex).CtrlTop Then
                        clickFlg = True
                    Else
                        '移動データ更新
                        CtrlArrange(CtrlTargetIndex).CtrlLeft = ctrl.Left
                        CtrlArrange(CtrlTargetIndex).CtrlTop = ctrl.Top
                        ' Save_DetailScreen writes every entry not marked Delete, so this status
                        ' does not decide whether the entry is saved.
                        CtrlArrange(CtrlTargetIndex).Status = "Move"

                        '複数項目選択時の位置更新
                        If IsMultiDrag Then
                            For i As Integer = 0 To SelectedCtrlCnt - 1
                                If SelectedCtrl(i) <> CtrlTargetIndex Then
                                    With CtrlArrange(SelectedCtrl(i))
                                        ' Only the dragged control went through
                                        ' Control_KeepInside. The other selected controls are
                                        ' stored wherever the drag left them.
                                        .CtrlLeft = CType(.Ctrl, Control).Left
                                        .CtrlTop = CType(.Ctrl, Control).Top
                                        .Status = "Move"
                                    End With
                                End If
                            Next
                        End If
                    End If
                End If

                ' A click, or any press while the layout is locked, selects the control.
                ' Ctrl+click adds it to the selection.
                If clickFlg Then
                    'クリックを選択
                    If (ModifierKeys And Keys.Control) = Keys.Control Then
                        'Control+クリックの時の動作
                        ShapeHandle_Init("MultiSelect", CtrlTargetIndex)
                    Else
                        ' Ctrl_MouseDown cleared ShapeHandleTargetName through the "Clear" mode,
                        ' so this call redraws the frame even when the same control was framed
                        ' before.
                        ShapeHandle_Init("Click", CtrlTargetIndex)
                    End If
                Else
                    '移動の場合
                    If IsMultiDrag Then
                        ' After a group move, "AreaSelectFirst" redraws the frame without the
                        ' same-control check.
                        ShapeHandle_Init("AreaSelectFirst", CtrlTargetIndex)
                    Else
                        ShapeHandle_Init("MouseUp", CtrlTargetIndex)
                    End If
                End If

                'Grid表示
                Call GridProperty_Disp(CtrlArrange(CtrlTargetIndex).CtrlName)

            ' CtrlTargetIndex here is the value Ctrl_MouseDown set for this press.
            Case MouseButtons.Right
                '選択中でなければ選択する
                If CtrlArrange(CtrlTargetIndex).CtrlName <> CmbControls.Text Then
                    ' The selection is compared with the text of CmbControls. Only a control not
                    ' already shown there is framed and loaded into the grid.
                    Call ShapeHandle_Init("Focus", CtrlTargetIndex)
                    Call GridProperty_Disp(CtrlArrange(CtrlTargetIndex).CtrlName)
                End If

                ' The menu is rebuilt on every right click. The item texts must match the cases in
                ' MenuCtrl_ItemClicked.
                MenuCtrl.Items.Clear()
                MenuCtrl.Items.Add("複製")
                MenuCtrl.Items.Add(New ToolStripSeparator())
                MenuCtrl.Items.Add("削除")
                ' Cursor.Position is in screen coordinates, which is what the ContextMenuStrip
                ' Show overload taking a Point expects.
                MenuCtrl.Show(Cursor.Position)
        End Select

    End Sub
    ''' <summary>
    ''' Dispatches by the clicked item's text, so the strings here and in Ctrl_MouseUp must stay
    ''' identical.
    ''' </summary>
    Private Sub MenuCtrl_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles MenuCtrl.ItemClicked

        ' The menu is hidden before the copy or delete runs.
        MenuCtrl.Hide()

        Select Case e.ClickedItem.Text
            Case "複製"
                'コントロールを複製
                Call Control_Duplicate()
            Case "削除"
                'コントロールを削除
                Call Control_Delete()
        End Select

    End Sub
    ''' <summary>
    ''' Places eight pieces around one control: four frame lines along its edges and four handles at
    ''' the edge midpoints. The mode decides whether they are hidden, left alone or drawn. A draw
    ''' also sets the form-level target index and name and then passes the mode on to
    ''' Control_MultiSelect.
    ''' </summary>
    Private Sub ShapeHandle_Init(ByVal mode As String, Optional shapeIndex As Integer = -1)
        '最初に１回実行
        '選択フレーム表示コントロールを選択
        Select Case mode
            Case "Clear"
                ' Clearing the target name lets the next selection draw the frame again, even on
                ' the same control.
                ShapeHandleTargetName = ""
                ' All eight pieces are shown and hidden together in this method, so the left
                ' handle stands for all of them.
                If ShapeHandleL.Visible Then
                    'オフ
                    ShapeHandleL.Hide()
                    ShapeHandleR.Hide()
                    ShapeHandleU.Hide()
                    ShapeHandleD.Hide()
                    ShapeFrameL.Hide()
                    ShapeFrameR.Hide()
                    ShapeFrameU.Hide()
                    ShapeFrameD.Hide()
                End If
            ' "Move" and "End" do nothing.
            Case "Move"
            ' With the default shapeIndex of -1, reading CtrlArrange below throws, and the empty
            ' Catch ends the call without drawing anything.
            Case "Start", "Focus", "Edit", "MouseUp", "Click", "MultiSelect", "MultiEdit", "MultiSelect_Remove", "AreaSelectFirst"
                'モード変更ありの処理（以下）
                Try
                    'キーインを取得する
                    TxtDummy.Focus()
                    ' Focus goes to TxtDummy and KeyPreview is on, so the form's key handlers see
                    ' each key before the focused box does.
                    Me.KeyPreview = True

                    'フレーム作成
                    Dim CurCtrl As Control = DirectCast(CtrlArrange(shapeIndex).Ctrl, Control)
                    ' The multi-select modes always redraw. "Edit" redraws only while handles are
                    ' shown. Other modes stop when this control is already framed, and then
                    ' CtrlTargetIndex stays unchanged.
                    Select Case mode
                        Case "MultiEdit", "MultiSelect_Remove", "AreaSelectFirst"
                        Case "Edit"
                            If Not ShapeHandleL.Visible Then Exit Sub
                        Case Else
                            If ShapeHandleTargetName = CurCtrl.Name Then Exit Sub
                    End Select
                    ' Remembered so that a later call for the same control stops at the check
                    ' above.
                    ShapeHandleTargetName = CurCtrl.Name
                    '強制位置決め
                    ShapeFrameL.Left = CurCtrl.Left
                    ' L and R are vertical lines at the control's left and right edges, and U and
                    ' D are horizontal lines at its top and bottom, each as long as its side. A
                    ' control at (100,50) sized 80x20 gets R at x 180 and D at y 70.
                    ShapeFrameL.Top = CurCtrl.Top
                    ShapeFrameL.Height = CurCtrl.Height
                    ShapeFrameR.Left = CurCtrl.Right
                    ShapeFrameR.Top = ShapeFrameL.Top
                    ShapeFrameR.Height = ShapeFrameL.Height
                    ShapeFrameU.Top = ShapeFrameL.Top
                    ShapeFrameU.Left = ShapeFrameL.Left
                    ShapeFrameU.Width = CurCtrl.Width
                    ShapeFrameD.Top = ShapeFrameL.Bottom
                    ShapeFrameD.Left = ShapeFrameU.Left
                    ShapeFrameD.Width = ShapeFrameU.Width

                    '各ハンドル位置補正
                    ShapeHandleL.Left = CurCtrl.Left - ShapeHandleL.Width / 2
                    ' Each handle is centred on an edge midpoint. The division gives a Double that
                    ' is rounded when assigned. With a 6x6 handle on the control above, L sits at
                    ' (97,57).
                    ShapeHandleL.Top = CurCtrl.Top + CurCtrl.Height / 2 - ShapeHandleL.Height / 2
                    ShapeHandleR.Left = CurCtrl.Right - ShapeHandleR.Width / 2
                    ShapeHandleR.Top = ShapeHandleL.Top
                    ShapeHandleU.Left = CurCtrl.Left + CurCtrl.Width / 2 - ShapeHandleU.Width / 2
                    ShapeHandleU.Top = CurCtrl.Top - ShapeHandleU.Height / 2
                    ShapeHandleD.Left = ShapeHandleU.Left
                    ShapeHandleD.Top = CurCtrl.Bottom - ShapeHandleD.Height / 2

                    'フレームの位置関係を最背面へ
                    BaseTabPage.Controls.Add(ShapeFrameL)
                    ' A control has one parent, so adding the pieces to BaseTabPage moves them
                    ' from any other page onto this one.
                    BaseTabPage.Controls.Add(ShapeFrameR)
                    BaseTabPage.Controls.Add(ShapeFrameU)
                    BaseTabPage.Controls.Add(ShapeFrameD)
                    BaseTabPage.Controls.Add(ShapeHandleL)
                    BaseTabPage.Controls.Add(ShapeHandleR)
                    BaseTabPage.Controls.Add(ShapeHandleU)
                    BaseTabPage.Controls.Add(ShapeHandleD)

                    'フレームの表示
                    ShapeFrameL.Show()
                    ShapeFrameR.Show()
                    ShapeFrameU.Show()
                    ShapeFrameD.Show()
                    ShapeHandleL.Show()
                    ShapeHandleR.Show()
                    ShapeHandleU.Show()
                    ShapeHandleD.Show()
                    ' BringToFront puts the frame and handles above the laid-out controls so they
                    ' stay visible.
                    ShapeFrameL.BringToFront()
                    ShapeFrameR.BringToFront()
                    ShapeFrameU.BringToFront()
                    ShapeFrameD.BringToFront()
                    ShapeHandleL.BringToFront()
                    ShapeHandleR.BringToFront()
                    ShapeHandleU.BringToFront()
                    ShapeHandleD.BringToFront()

                    'リサイズ処理
                    CtrlTargetIndex = shapeIndex
                    ' The target is updated only when the frame is actually drawn. Every early
                    ' exit above leaves it unchanged and skips Control_MultiSelect too.
                    CtrlTargetName = CurCtrl.Name
                    Call Control_MultiSelect(mode, shapeIndex)

                Catch ex As Exception
                End Try
            Case "End"
        End Select
    End Sub
    ''' <summary>
    ''' Copies the frame's geometry back into the target entry and its control, so after a resize
    ''' the frame holds the size of record. Width comes from the top line and height from the left
    ''' line. The entry is marked "Size", which like "Move" does not affect whether
    ''' Save_DetailScreen writes it.
    ''' </summary>
    Private Sub ShapeHandle_Fix()
        'フレームの位置を確定する
        With CtrlArrange(CtrlTargetIndex)
            .CtrlLeft = ShapeFrameL.Left
            .CtrlTop = ShapeFrameL.Top
            .CtrlWidth = ShapeFrameU.Width
            .CtrlHeight = ShapeFrameL.Height
            .Ctrl.Left = .CtrlLeft
            .Ctrl.Top = .CtrlTop
            .Ctrl.Width = .CtrlWidth
            .Ctrl.Height = .CtrlHeight
            Call Control_KeepInside(.Ctrl, "Detail")
            ' Only the position is read back after clamping.
            .CtrlLeft = .Ctrl.Left
            .CtrlTop = .Ctrl.Top
            .Status = "Size"
        End With
        Call GridProperty_Disp(CtrlTargetIndex, "")
    End Sub

End Class
