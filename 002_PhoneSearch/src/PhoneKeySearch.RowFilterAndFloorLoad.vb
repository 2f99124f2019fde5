' Shows and filters the phone list, and loads a floor diagram with movable device icons.
' PhoneRec_Filter hides or shows each GridPhone row by kana row group and by the occupation
' checkboxes, then updates the scroll position and the record count label. Floor_Load works out
' the diagram file from an arrange code or a diagram path, creates one PictureBox per icon and
' wires its mouse handlers, then draws the floor and its icons. The mouse and key handlers share
' IconMoveInfo, bDrag and ptDragStart, so a drag or arrow-key nudge only happens while
' IconMoveInfo.Mode is non-empty, and Icon_MoveFixed commits the result.
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports DevClassLib
Imports DevClassLib.ClassDevArrange
Imports DevClassLib.ClassOperationList
Imports DevClassLib.ClassPhone
Imports DevClassLib.ClassPhoto

Partial Public Class PhoneKeySearch
    Inherits System.Windows.Forms.Form

    '電話看捜部分----------------------------------------------------------------------
    '電話リストの職選別による表示フィルター
    Private Sub PhoneRec_Filter()
        ' The Tag holds the kana row heading selected in the name tab; an empty Tag means no kana
        ' filtering.
        Dim sGenGrp As String = TabNameSub.Tag
        '選択された職種のリスト作成
        Dim selectList As String() = {}
        ' selectList grows by one slot per checked box, so selectCnt is both its length and the
        ' next free index; zero checked boxes means no occupation filter.
        Dim selectCnt As Integer = 0
        If ChkDoctor.Checked = True Then
            ReDim Preserve selectList(selectCnt)
            selectList(selectCnt) = "医師"
            selectCnt += 1
        End If
        If ChkNurse.Checked = True Then
            ReDim Preserve selectList(selectCnt)
            selectList(selectCnt) = "看護師"
            selectCnt += 1
        End If
        If ChkComedical.Checked = True Then
            ReDim Preserve selectList(selectCnt)
            selectList(selectCnt) = "コメデ"
            selectCnt += 1
        End If
        If ChkOfficework.Checked = True Then
            ReDim Preserve selectList(selectCnt)
            selectList(selectCnt) = "事務"
            selectCnt += 1
        End If
        'すべてするとループさせないためにフラグを寝かせ
        If selectCnt = 0 Then
            CheckedChangedEnabel = False
            ChkAllOccupation.Checked = True
            CheckedChangedEnabel = True
        End If
        ' With no occupation selected and no kana group, every row is shown without looking at the
        ' records.
        If selectCnt = 0 AndAlso sGenGrp = "" Then
            For indexF As Integer = 0 To GridPhone.RowCount - 1
                GridPhone.Rows(indexF).Visible = True
            Next
        Else
            For indexF As Integer = 0 To GridPhone.RowCount - 1
                ' The hidden column holds the row's index into PhoneRec; a non-numeric value gives
                ' 0 through Val.
                Dim phoneRef As Integer = Val(GridPhone(COL_HeadCnt + PhoneCols + COL_RecIdx, indexF).Value)
                Dim validOccup As Boolean = False
                If sGenGrp = "" Then
                    validOccup = True
                Else
                    Dim sKanaName As String = PhoneRec(phoneRef).M01_KanaName
                    validOccup = False
                    ' A name that starts with the heading itself matches at once; otherwise only
                    ' its first character is tested against the group's character set.
                    If sKanaName.StartsWith(sGenGrp) = True Then
                        validOccup = True
                    Else
                        Dim sFisrtText As String = If(sKanaName.Length >= 1, sKanaName.Substring(0, 1), "")
                        Dim sKanaMoji As String = ""
                        ' Each set lists the hiragana, voiced or semi-voiced, small and half-width
                        ' forms of the row heading. Example: heading "カ" and name "がくと" give first
                        ' character "が", which is in "かがガｶ", so the row passes. A heading not
                        ' listed leaves the set empty, so only the StartsWith test can match.
                        Select Case sGenGrp
                            Case "ア"
                                sKanaMoji = "あぁァｱ"
                            Case "イ"
                                sKanaMoji = "いぃィｲ"
                            Case "ウ"
                                sKanaMoji = "うぅゥｳ"
                            Case "エ"
                                sKanaMoji = "えぇェｴ"
                            Case "オ"
                                sKanaMoji = "おぉォｵ"
                            Case "カ"
                                sKanaMoji = "かがガｶ"
                            Case "キ"
                                sKanaMoji = "きぎギｷ"
                            Case "ク"
                                sKanaMoji = "くぐグｸ"
                            Case "ケ"
                                sKanaMoji = "けげゲｹ"
                            Case "コ"
                                sKanaMoji = "こごゴｺ"
                            Case "サ"
                                sKanaMoji = "さざザｻ"
                            Case "シ"
                                sKanaMoji = "しじジｼ"
                            Case "ス"
                                sKanaMoji = "すずズｽ"
                            Case "セ"
                                sKanaMoji = "せぜゼｾ"
                            Case "ソ"
                                sKanaMoji = "そぞゾｿ"
                            Case "タ"
                                sKanaMoji = "ただダﾀ"
                            Case "チ"
                                sKanaMoji = "ちぢヂﾁ"
                            Case "ツ"
                                sKanaMoji = "つづっヅッﾂｯ"
                            Case "テ"
                                sKanaMoji = "てでデﾃ"
                            Case "ト"
                                sKanaMoji = "とどドﾄ"
                            Case "ナ"
                                sKanaMoji = "なﾅ"
                            Case "ニ"
                                sKanaMoji = "にﾆ"
                            Case "ヌ"
                                sKanaMoji = "ぬﾇ"
                            Case "ネ"
                                sKanaMoji = "ねﾈ"
                            Case "ノ"
                                sKanaMoji = "のﾉ"
                            Case "ハ"
                                sKanaMoji = "はばぱバパﾊ"
                            Case "ヒ"
                                sKanaMoji = "ひびぴビピﾋ"
                            Case "フ"
                                sKanaMoji = "ふぶぷブプﾌ"
                            Case "ヘ"
                                sKanaMoji = "へべぺベペﾍ"
                            Case "ホ"
                                sKanaMoji = "ほぼぽボポﾎ"
                            Case "マ"
                                sKanaMoji = "まﾏ"
                            Case "ミ"
                                sKanaMoji = "みﾐ"
                            Case "ム"
                                sKanaMoji = "むﾑ"
                            Case "メ"
                                sKanaMoji = "めﾒ"
                            Case "モ"
                                sKanaMoji = "もﾓ"
                            Case "ヤ"
                                sKanaMoji = "やゃャﾔｬ"
                            Case "ユ"
                                sKanaMoji = "ゆゅュﾕｭ"
                            Case "ヨ"
                                sKanaMoji = "よょョﾖｮ"
                            Case "ラ"
                                sKanaMoji = "らﾗ"
                            Case "リ"
                                sKanaMoji = "りﾘ"
                            Case "ル"
                                sKanaMoji = "るﾙ"
                            Case "レ"
                                sKanaMoji = "れﾚ"
                            Case "ロ"
                                sKanaMoji = "ろﾛ"
                            Case "ワ"
                                sKanaMoji = "わﾜ"
                            Case "ヲ"
                                sKanaMoji = "をｦ"
                            Case "ン"
                                sKanaMoji = "んﾝ"
                        End Select
                        If sFisrtText <> "" AndAlso sKanaMoji.Contains(sFisrtText) = True Then
                            validOccup = True
                        End If
                    End If
                End If
                ' The occupation test runs only for rows that passed the kana test, so both
                ' filters must agree for a row to stay visible.
                If validOccup = True Then
                    If selectCnt = 0 Then
                        validOccup = True
                    Else
                        Dim sOccup As String = PhoneRec(phoneRef).M01_Occupation
                        validOccup = False
                        For indexD As Integer = 0 To selectCnt - 1
                            ' Matching is by substring, so an occupation field containing any
                            ' selected label passes, and one label in the field is enough.
                            If sOccup.Contains(selectList(indexD)) = True Then
                                validOccup = True
                                Exit For
                            End If
                        Next
                    End If
                End If
                If validOccup = True Then
                    GridPhone.Rows(indexF).Visible = True
                Else
                    GridPhone.Rows(indexF).Visible = False
                End If
            Next
        End If
        ' The filter panel is closed before the grid is redrawn so later display steps see the
        ' final row visibility.
        PnlFilter.Hide()
        Filter_DispProc()
        MeisaiGrid_SetBackColor()
        '選択行をスクロールで明示
        For index As Integer = 0 To GridPhone.RowCount - 1
            If GridPhone.Rows(index).Visible = True Then
                ' Scrolls so the first visible row is at the top; if no row is visible, the scroll
                ' position is left unchanged.
                GridPhone.FirstDisplayedScrollingRowIndex = index
                Exit For
            End If
        Next
        '現在の表示件数をセット
        Dim intCnt As Integer = 0
        For index As Integer = 0 To GridPhone.RowCount - 1
            If GridPhone.Rows(index).Visible = True Then
                intCnt += 1
            End If
        Next
        ' Example: 12 visible rows out of 40 give "12 件 (40 件中)"; when all rows are visible only
        ' the count is shown.
        If intCnt = GridPhone.RowCount Then
            LblRecCnt.Text = intCnt & " 件"
        Else
            LblRecCnt.Text = intCnt & " 件 (" & GridPhone.RowCount & " 件中)"
        End If
    End Sub

    'スプリットした下部文字列取得
    Private Function GetSplitData(ByVal targetKey As String, ByVal srcString As String, Optional delimiter As String = "|") As String
        ' Reads the source as key and value pairs. Example: "a|1|B|2" with key "b" splits into
        ' four parts, checks parts 0 and 2, matches "B" case-insensitively and returns "2". A
        ' trailing unpaired part is ignored, and no match returns an empty string.
        Dim returnValue As String = ""
        Dim array As String() = srcString.Split(delimiter)
        Dim intWk As Integer
        intWk = array.Length \ 2
        If intWk > 0 Then
            For index As Integer = 0 To intWk - 1
                If array(index * 2).ToLower = targetKey.ToLower Then
                    returnValue = array(index * 2 + 1)
                    Exit For
                End If
            Next
        End If
        Return returnValue
    End Function
    Private Function GetSplitData(ByVal targetIndex As Integer, ByVal srcString As String, Optional delimiter As String = "|") As String
        ' Returns the part at the given position. Example: "x|y|z" with index 1 gives "y", and
        ' index 3 gives an empty string. Any exception, such as a negative index, is swallowed and
        ' also gives an empty string.
        Dim returnValue As String = ""
        Try
            Dim array As String() = srcString.Split(delimiter)
            Dim intWk As Integer = array.Length
            If targetIndex < intWk Then
                returnValue = array(targetIndex)
            End If
        Catch ex As Exception

        End Try
        Return returnValue
    End Function

    'フロア表示
    Private Sub Floor_Load(Optional ByVal arrangeCode As String = "", Optional ByVal devChange As String = "", Optional ByVal diagramName As String = "",
                           Optional ByVal procName As String = "")
        '実行条件のセット
        R_ParaDevChange = devChange
        ' These R_ fields keep the call parameters for later handlers; the root diagram name
        ' starts equal to the requested diagram.
        R_ParaArrangeCode = arrangeCode
        R_ParaDiagramName = diagramName
        R_RootDiagramName = R_ParaDiagramName
        R_Proc = procName
        ' A procName such as "A|B" is split into R_Proc "A" and R_ProcSub "B"; with no separator
        ' R_Proc stays whole and R_ProcSub keeps its earlier value.
        Dim array As String() = R_Proc.Split("|")
        If array.Length >= 2 Then
            R_Proc = array(0)
            R_ProcSub = array(1)
        End If
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        'マスター読込み
        Select_Config("DevIcon", "")
        ' Both icon configuration sets are loaded before any icon is drawn.
        Select_Config("DevIcon2", "")
        '表示比率
        Cmb_DispScaling.Items.Clear()
        ' Builds twenty scale choices from 10% to 200% in steps of 10 (index 0 gives 10, index 19
        ' gives 200).
        For index As Integer = 0 To 19
            Cmb_DispScaling.Items.Add(Trim((index * 10 + 10)) & "%")
        Next
        Cmb_DispScaling.Text = "100%"
        ' Layout stays suspended while the icon controls are created; both branches below call
        ' ResumeLayout to match it.
        Me.SuspendLayout()
        'ソース、送信先の絶対パス名のセット
        Dim sFilePath As String
        Dim sImportPath As String = SysIni_BasePath & SysIni_JpegInputDir
        Dim sJpegInputPath As String = sImportPath
        If R_ParaArrangeCode <> "" Then
            '配置コードからの図面ファイル名
            R_SplitName = ""
            Dim dev As New ClassDevArrange
            dev.KeyD_DevArrange.M01_ArrangeCode = R_ParaArrangeCode
            ' Looks up the arrange code with selector 13; on "OK" the first returned record's
            ' fourth spare field holds the diagram file name inside the JPEG input folder.
            Dim result As String = dev.DeviceSelect(13, dev.KeyD_DevArrange, "", 0, 0, 0, 0, "")
            If result = "OK" Then
                R_SplitName = dev.Back_DevArrange(0).M01_yobi(3)
            Else
                R_SplitName = ""
            End If
            If R_SplitName <> "" Then
                sFilePath = sJpegInputPath & "\" & R_SplitName
            Else
                sFilePath = ""
                MsgBox("指定されたアイコンの図面が見つかりませんでした。")
            End If
            dev = Nothing
        Else
            '概略図の絶対パスファイル名を図面ファイル名に変換
            sFilePath = R_ParaDiagramName
            ' Only the last part after "\" is kept as the diagram name used for icon lookups.
            ' Example: "dir\floor1.jpg" gives "floor1.jpg".
            Dim pathParts As String() = R_ParaDiagramName.Split("\")
            Dim lng As Integer = pathParts.Length
            R_SplitName = pathParts(lng - 1)
        End If
        Dim iconCount As Integer
        If Trim(sFilePath) <> "" Then
            iconCount = IconCount_Floor(R_SplitName)
            ' Icon_Count is updated only when the floor's icon count fits within Dev_Count;
            ' otherwise it keeps its earlier value.
            If Dev_Count >= iconCount Then
                Icon_Count = iconCount
            End If
            ' The loop is inclusive, so Icon_Count + 1 boxes are created, indexes 0 through
            ' Icon_Count. Each box starts hidden until the icon display places it.
            For index As Integer = 0 To Icon_Count
                PictureBox_DevArrange(index) = New PictureBox With {
                        .Name = "PictureBox" & Trim(index),
                        .Visible = False
                    }
                ' Every icon box shares the same four handlers, which find the moving icon through
                ' IconMoveInfo.IconIndex and not through the sender.
                AddHandler PictureBox_DevArrange(index).MouseClick, AddressOf Icon_MouseClick
                AddHandler PictureBox_DevArrange(index).MouseDown, AddressOf Icon_MouseDown
                AddHandler PictureBox_DevArrange(index).MouseMove, AddressOf Icon_MouseMove
                AddHandler PictureBox_DevArrange(index).MouseUp, AddressOf Icon_MouseUp
            Next
            Me.Controls.AddRange(PictureBox_DevArrange)
            Me.ResumeLayout()
            Cmb_DeviceChange.Items.Clear()
            Cmb_DeviceChange.Items.AddRange(New String() {"ｱｲｺﾝ切替1", "ｱｲｺﾝ切替2", "ｱｲｺﾝ切替3",
                      "ｱｲｺﾝ切替4", "全アイコン"})
            Cmb_DeviceChange.Text = "ｱｲｺﾝ切替1"
            Me.KeyPreview = True
            ' KeyPreview is on only while the floor loads and is turned off again once the icons
            ' are drawn.
            Floor_Btnconfig("Load")
            'フロア図の表示
            FloorImage_Disp(sFilePath, "")
            If Trim(R_ParaDevChange) <> "" Then
                ' The parameter is one-based. Example: "2" selects index 1, "ｱｲｺﾝ切替2".
                Cmb_DeviceChange.SelectedIndex = CInt(R_ParaDevChange) - 1
            End If
            'アイコン切り替え
            R_DeviceChange = Mid(Cmb_DeviceChange.SelectedItem, 7, 1)
            If Val(R_DeviceChange) < 1 Or Val(R_DeviceChange) > 4 Then
                R_DeviceChange = ""
            End If
            FloorIcon_Disp("", 0, 0)
            ' FLoad_sw is set to "Off" only after the first icon display; while it is "On",
            ' selection changes in the device combo are ignored.
            FLoad_sw = "Off"
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            Me.KeyPreview = False
        Else
            Me.ResumeLayout()
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End If
    End Sub

    'フロア図表示
    Private Sub Cmb_DeviceChange_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cmb_DeviceChange.SelectedIndexChanged
        Dim buffer As String = ""
        ' Skips redrawing while the floor is loading or while input is waiting to be processed.
        If FLoad_sw = "On" Then Exit Sub
        If IsInputWaiting(buffer, True) = True Then Exit Sub
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        'アイコン切り替え
        R_DeviceChange = Mid(Cmb_DeviceChange.Text, 7, 1)
        If Val(R_DeviceChange) < 1 Or Val(R_DeviceChange) > 4 Then
            R_DeviceChange = ""
        End If
        ' Unlike the first display in Floor_Load, this redraw passes "Off" as its first argument.
        FloorIcon_Disp("Off", 0, 0)
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub
    'マウス操作
    '概略図アイコンの移動準備
    Private Sub Icon_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        Select Case e.Button
            Case Windows.Forms.MouseButtons.Left
                ' A drag starts only while a move mode is set, and a second MouseDown during a
                ' drag keeps the first start point.
                If IconMoveInfo.Mode <> "" Then
                    If bDrag = False Then
                        bDrag = True
                        '移動開始点
                        ptDragStart = e.Location
                    End If
                End If
        End Select
    End Sub
    'マウスによる移動中
    Private Sub Icon_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
        Select Case e.Button
            Case Windows.Forms.MouseButtons.Left
                If IconMoveInfo.Mode <> "" Then
                    If bDrag = True Then
                        If PictureBox_DevArrange(IconMoveInfo.IconIndex) IsNot Nothing Then
                            ' e is relative to the box that is itself moving, so adding e.X -
                            ' ptDragStart.X shifts the box by the pointer's movement and keeps the
                            ' grab point under the cursor. Example: grabbed at (5,5), pointer now
                            ' at (8,5) inside the box, so the box moves 3 pixels right.
                            With PictureBox_DevArrange(IconMoveInfo.IconIndex)
                                '現在のアイコンの位置を変更
                                .Location = New Point(.Left + e.X - ptDragStart.X, .Top + e.Y - ptDragStart.Y)
                                '選択枠
                                PicHilightBorder.Left = .Left - 2
                                ' The highlight border stays 2 pixels above and to the left of the
                                ' icon so it frames it while it moves.
                                PicHilightBorder.Top = .Top - 2
                            End With
                        End If
                    End If
                End If
        End Select
    End Sub
    'アイコンの移動確定
    Private Sub Icon_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
        Select Case e.Button
            Case Windows.Forms.MouseButtons.Left
                If IconMoveInfo.Mode <> "" Then
                    If bDrag = True Then
                        ' The drag flag is cleared before the move is committed, so later mouse
                        ' moves no longer shift the icon.
                        bDrag = False
                        Icon_MoveFixed()
                    End If
                End If
        End Select
    End Sub

    ' KEYUP
    Private Sub Me_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp
        ' Keys act only in "IconMove" mode; any other mode, including empty, ignores key releases.
        Select Case IconMoveInfo.Mode
            Case "IconMove"
                Select Case e.KeyCode
                    Case Keys.Tab, Keys.Enter, Keys.Escape
                        ' Tab, Enter and Escape all commit the move in the same way, just as
                        ' releasing the mouse does.
                        Icon_MoveFixed()
                    Case Keys.Up, Keys.Down, Keys.Left, Keys.Right
                        Icon_AdjustmentMove(e)
                End Select
        End Select
    End Sub
    '微調整移動
    Private Sub Icon_AdjustmentMove(ByVal e As KeyEventArgs)
        ' Each arrow key moves the icon and its highlight border together by one pixel; any error,
        ' such as an index without a box, is ignored.
        Try
            Dim PictureBox_Work As PictureBox
            PictureBox_Work = PictureBox_DevArrange(IconMoveInfo.IconIndex)
            Select Case e.KeyCode
                Case Keys.Up
                    ' A move is refused when it would go past the top or left edge, or when the
                    ' icon's bottom or right edge already touches the PnlBase size. Example: with
                    ' Top at 0, Up does nothing.
                    If PictureBox_Work.Top > 0 Then
                        PictureBox_Work.Top -= 1
                        PicHilightBorder.Top -= 1
                    End If
                Case Keys.Down
                    If PictureBox_Work.Bottom < PnlBase.Height Then
                        PictureBox_Work.Top += 1
                        PicHilightBorder.Top += 1
                    End If
                Case Keys.Left
                    If PictureBox_Work.Left > 0 Then
                        PictureBox_Work.Left -= 1
                        PicHilightBorder.Left -= 1
                    End If
                Case Keys.Right
                    If PictureBox_Work.Right < PnlBase.Width Then
                        PictureBox_Work.Left += 1
                        PicHilightBorder.Left += 1
                    End If
            End Select
        Catch ex As Exception

        End Try
    End Sub
End Class
