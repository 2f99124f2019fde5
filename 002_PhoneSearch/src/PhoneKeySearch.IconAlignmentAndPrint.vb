' Builds the floor-plan search form's pick lists, icon alignment, change-display popup,
' link-prefix labels and floor printing. CreateItemList fills a ComboBox or ListBox from distinct
' M01_Phone column values or from image and Excel files on disk. Icon alignment runs in order:
' Draw_Rectangle shows the drag box, Control_AreaSelection records the icons inside it in the
' shared IconAlignInfo array, and Icont_Alignment computes new positions, moves the PictureBoxes
' and writes the offsets back through Update_Device. Printing saves PicFloor to a PNG with
' SaveFloor, then hands that file to FloorPrint.
Imports System.Linq '2017/02/09

Imports System.Drawing.Imaging
Imports System.Diagnostics '2015/06/15

Partial Public Class PhoneKeySearch '電話キーマスター検索
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Fills targetCtrl with choices for fieldName, which is matched without regard to case. A mode
    ''' containing "*" puts a leading "*" entry in the list for the database columns. Names other
    ''' than the five handled here return without touching the control.
    ''' </summary>
    Private Sub CreateItemList(ByRef targetCtrl As Control, fieldName As String, Optional mode As String = "")

        Dim values() As String = {}
        Dim intCount As Integer = 0

        ' Only these four literal names reach the SQL text below, so the column name concatenated
        ' into the query is always one of them.
        Select Case fieldName.ToLower
            Case "building", "floor", "depart", "syurui"

                Dim strSQL As String

                strSQL = "SELECT DISTINCT " & fieldName & " FROM M01_Phone WHERE delflg = '0' ORDER BY " & fieldName

                Dim lclsDB As New DevClassLib.ClassDB

                Try
                    ' The "*" is seeded before the query. Blank and "*" values from the table are
                    ' skipped below, so "*" appears at most once, and only when the caller asked
                    ' for it.
                    If mode.Contains("*") = True Then

                        ReDim values(0)
                        values(0) = "*"

                        intCount = 1

                    End If

                    lclsDB.DB_Connect(cnn, HiKg, HiKan)

                    ' The recordset is opened forward-only. The loop reads each row once in the
                    ' ORDER BY sequence, growing the array one slot at a time.
                    lobjDevice.Open(strSQL, cnn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)

                    '項目を設定
                    Do While Not lobjDevice.EOF

                        Dim work As String = Type_Null(lobjDevice.Fields(fieldName).Value)

                        ' Rows whose value is empty, whitespace or "*" are dropped. For example,
                        ' with mode "*" and rows "", "A" and "B", the list becomes "*", "A", "B".
                        If work.Trim = "" OrElse work = "*" Then
                        Else
                            ReDim Preserve values(intCount)
                            values(intCount) = work
                            intCount += 1
                        End If

                        lobjDevice.MoveNext()

                    Loop

                    lclsDB.DB_Disconnect(cnn)
                    lclsDB = Nothing

                    If TypeOf (targetCtrl) Is System.Windows.Forms.ComboBox Then
                        Dim targetSel As ComboBox = CType(targetCtrl, ComboBox)

                        targetSel.Items.Clear()
                        ' For syurui the combo always starts with "*" and the display names from
                        ' SyuruiDispName split on "|". Table values are appended only if not
                        ' already present, so a database value equal to a display name, or the
                        ' seeded "*", is not listed twice.
                        If fieldName.ToLower = "syurui" Then

                            targetSel.Items.Add("*")
                            targetSel.Items.AddRange(Split(SyuruiDispName, "|"))
                            For ii As Integer = 0 To values.Length - 1
                                If targetSel.Items.Contains(values(ii)) = False Then targetSel.Items.Add(values(ii))
                            Next

                        Else
                            targetSel.Items.AddRange(values)
                        End If
                        targetSel = Nothing
                    ElseIf TypeOf (targetCtrl) Is System.Windows.Forms.ListBox Then
                        Dim targetList As ListBox = CType(targetCtrl, ListBox)
                        targetList.Items.Clear()
                        targetList.Items.AddRange(values)
                    End If


                Catch ex As Exception
                    ' On any error during the query or the fill, the connection is closed and the
                    ' control keeps whatever state it reached.
                    lclsDB.DB_Disconnect(cnn)
                End Try

            Case "pic"

                '添付できる画像の拡張子
                If TypeOf targetCtrl Is ComboBox Then

                    '基本パスの取得
                    Dim strBasePath As String = SysIni_BasePath & SysIni_JpegInputDir

                    Try
                        Dim extList() As String = {".png", ".jpg"}

                        ' The extension match uses exact string equality, so only lower-case
                        ' ".png" and ".jpg" files are listed; "A.JPG" would be skipped. Each entry
                        ' is rebuilt as base path, "\" and file name.
                        For Each strImgPath As String In System.IO.Directory.GetFiles(strBasePath).Where(Function(fileName) extList.Contains(System.IO.Path.GetExtension(fileName))).ToArray

                            Dim strAddPath As String

                            strAddPath = strBasePath & "\" & IO.Path.GetFileName(strImgPath)

                            ReDim Preserve values(intCount)
                            values(intCount) = strAddPath

                            intCount += 1

                        Next

                    Catch ex As Exception

                    End Try

                    '表示
                    Dim targetCmb As ComboBox = CType(targetCtrl, ComboBox)

                    ' This runs even when the directory read failed. The combo is then cleared and
                    ' filled with whatever paths were gathered before the error, possibly none.
                    targetCmb.Items.Clear()
                    targetCmb.Items.AddRange(values)

                    Exit Sub

                End If

            ' Same as "pic", but it lists ".xlsx", ".xls" and ".xlsm" files from the Excel user
            ' folder.
            Case "excel"

                '添付できるExcelの拡張子
                If TypeOf targetCtrl Is ComboBox Then

                    '基本パスの取得
                    Dim strBasePath As String = SysIni_BasePath & SysIni_ExceUserDir

                    Try
                        Dim extList() As String = {".xlsx", ".xls", ".xlsm"}

                        Dim strAddPath As String

                        For Each strImgPath As String In System.IO.Directory.GetFiles(strBasePath).Where(Function(fileName) extList.Contains(System.IO.Path.GetExtension(fileName))).ToArray

                            strAddPath = strBasePath & "\" & IO.Path.GetFileName(strImgPath)

                            ReDim Preserve values(intCount)
                            values(intCount) = strAddPath

                            intCount += 1

                        Next

                    Catch ex As Exception

                    End Try

                    '表示
                    Dim targetCmb As ComboBox = CType(targetCtrl, ComboBox)

                    targetCmb.Items.Clear()
                    targetCmb.Items.AddRange(values)

                    Exit Sub

                End If

            Case Else
                Return

        End Select

    End Sub

#Region "フロア図面レイアウト変更処理"

    ''' <summary>
    ''' Draws the drag-selection frame with four thin labels on PnlBase. "Init" must run once before
    ''' "Draw" so the labels are parented and sized. "Clear" only hides them, and "Draw" or an empty
    ''' mode repositions them.
    ''' </summary>
    Private Sub Draw_Rectangle(ByVal mode As String, Optional ByVal start_x As Integer = 0, Optional ByVal start_y As Integer = 0, Optional ByVal end_x As Integer = 0, Optional ByVal end_y As Integer = 0)
        Select Case mode
            Case "Init"
                'PnlBaseにコントロール追加

                PnlBase.Controls.Add(LblRectU)
                PnlBase.Controls.Add(LblRectD)
                PnlBase.Controls.Add(LblRectL)
                PnlBase.Controls.Add(LblRectR)

                ' The top and bottom bars are 2 px high and the side bars 2 px wide; only their
                ' lengths change on each draw.
                LblRectU.Width = 10
                LblRectU.Height = 2
                LblRectD.Width = 10
                LblRectD.Height = 2
                LblRectL.Width = 2
                LblRectL.Height = 10
                LblRectR.Width = 2
                LblRectR.Height = 10

                LblRectU.Show()
                LblRectD.Show()
                LblRectL.Show()
                LblRectR.Show()
                LblRectU.BringToFront()
                LblRectD.BringToFront()
                LblRectL.BringToFront()
                LblRectR.BringToFront()

            Case "Clear"
                '非表示にする
                LblRectU.Hide()
                LblRectD.Hide()
                LblRectL.Hide()
                LblRectR.Hide()
            Case "Draw", ""
                '図面上に選択範囲を描く
                Dim work As Integer
                ' The corners are swapped so the box can be dragged in any direction. For example,
                ' start (50,80) and end (20,30) become (20,30)-(50,80): the top bar sits at left
                ' 20, top 30, width 30; the bottom bar at top 80; the left bar is 50 high; the
                ' right bar starts at left 50.
                If start_x > end_x Then
                    work = end_x
                    end_x = start_x
                    start_x = work
                End If
                If start_y > end_y Then
                    work = end_y
                    end_y = start_y
                    start_y = work
                End If
                LblRectU.Left = start_x
                LblRectU.Top = start_y
                LblRectU.Width = end_x - start_x

                LblRectD.Left = LblRectU.Left
                LblRectD.Top = end_y
                LblRectD.Width = LblRectU.Width

                LblRectL.Left = LblRectU.Left
                LblRectL.Top = LblRectU.Top
                LblRectL.Height = end_y - start_y

                ' The right bar uses the top bar's Right, which is Left + Width, so it lines up
                ' with the far corner after the swap.
                LblRectR.Left = LblRectU.Right
                LblRectR.Top = LblRectL.Top
                LblRectR.Height = LblRectL.Height
        End Select
    End Sub

    ''' <summary>
    ''' Rebuilds IconAlignInfo from scratch with the icons whose top-left corner lies inside the
    ''' rectangle, bounds included, and returns how many were found. Icont_Alignment relies on this
    ''' array, so it must be called first.
    ''' </summary>
    Private Function Control_AreaSelection(ByVal start_x As Integer, ByVal start_y As Integer, ByVal end_x As Integer, ByVal end_y As Integer) As Integer
        Dim work As Integer

        Dim VecCount As Integer = 0
        IconAlignInfo = New AdjustmentInfo_Type() {}

        If start_x > end_x Then
            work = end_x
            end_x = start_x
            start_x = work
        End If
        If start_y > end_y Then
            work = end_y
            end_y = start_y
            start_y = work
        End If
        For Index As Integer = 0 To PictureBox_DevArrange.Length - 1
            ' The icon array is scanned only up to its first empty slot; icons stored after a
            ' Nothing entry are never selected.
            If PictureBox_DevArrange(Index) Is Nothing Then Exit For
            With PictureBox_DevArrange(Index)
                If .Left >= start_x AndAlso .Left <= end_x AndAlso
                    .Top >= start_y AndAlso .Top <= end_y Then

                    ReDim Preserve IconAlignInfo(VecCount)
                    IconAlignInfo(VecCount).IconIndex = Index
                    ' The DB_ fields briefly hold screen coordinates here. Icont_Alignment
                    ' overwrites them with the stored values before using them.
                    IconAlignInfo(VecCount).DB_IconLeft = .Left
                    IconAlignInfo(VecCount).DB_IconTop = .Top

                    VecCount += 1
                End If
            End With
        Next
        Return VecCount
    End Function

    ''' <summary>
    ''' Aligns the icons selected by Control_AreaSelection. "Up" gives all of them one top, "Left"
    ''' one left, and "UpDown" and "LeftRight" stack them with 30 px gaps. Each moved icon's stored
    ''' and split positions are then updated. Other modes do nothing.
    ''' </summary>
    Private Sub Icont_Alignment(ByVal mode As String)
        Select Case mode
            Case "Up", "Left", "UpDown", "LeftRight"
                ' An empty selection exits before any database or screen work.
                If IconAlignInfo.Length = 0 Then Exit Sub

                Dim ClsDevArrange As New DevClassLib.ClassDevArrange
                Try
                    Dim tmpPictureBox As PictureBox
                    ' 9999 acts as "above any coordinate" for the minimum search.
                    Dim BaseMinPosition As Integer = 9999
                    Dim BaseIconIndex As Integer = 0
                    Dim TopPosition() As Integer = Nothing

                    'ピクチャーボックスオブジェクト準備
                    For Index As Integer = 0 To IconAlignInfo.Length - 1 'ピクチャーボックス数分回す
                        With IconAlignInfo(Index)
                            tmpPictureBox = PictureBox_DevArrange(.IconIndex)

                            ' The icon's Tag text supplies the arrange code through GetSplitData
                            ' with index 0 and "|" as separator. A missing Tag gives an empty
                            ' string.
                            .IconTag = If(tmpPictureBox.Tag IsNot Nothing, tmpPictureBox.Tag.ToString, "")

                            .ArrangeCode = GetSplitData(0, .IconTag, "|")

                            .StartPositionLeft = tmpPictureBox.Left
                            .StartPositionTop = tmpPictureBox.Top

                            ClsDevArrange.KeyD_DevArrange.M01_ArrangeCode = .ArrangeCode

                            ' Each icon's current database row is read before anything moves. If
                            ' any lookup is not "OK", the method stops with no icon moved and
                            ' nothing written.
                            If ClsDevArrange.DeviceSelect(DevClassLib.Enum_Get_Order.GetTargetRowCount, ClsDevArrange.KeyD_DevArrange, "", 0, 0, 0, 0, "") <> "OK" Then
                                MessageBox.Show("整列できませんでした。フロア図面を再表示してからもう一度実行してください (arrangeCode:" & .ArrangeCode & ")", "アイコン整列", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                Exit Sub
                            Else
                                .DB_IconTop = Convert.ToInt32(ClsDevArrange.Back_DevArrange(0).M01_IconTop)
                                .DB_IconLeft = Convert.ToInt32(ClsDevArrange.Back_DevArrange(0).M01_IconLeft)
                                'DB上のSplit位置も別途取得
                                .DB_SplitIconTop = Convert.ToInt32(ClsDevArrange.Back_DevArrange(0).M01_SplitIconTop)
                                .DB_SplitIconLeft = Convert.ToInt32(ClsDevArrange.Back_DevArrange(0).M01_SplitIconLeft)
                            End If
                        End With
                    Next

                    '基準となるアイコンの確認
                    Select Case mode
                        Case "Up"
                            For Index As Integer = 0 To IconAlignInfo.Length - 1
                                ' The base is the leftmost icon. With the strict "<", the first
                                ' icon found wins a tie. Every icon takes the base's top and keeps
                                ' its own left.
                                If IconAlignInfo(Index).StartPositionLeft < BaseMinPosition Then
                                    BaseMinPosition = IconAlignInfo(Index).StartPositionLeft
                                    BaseIconIndex = IconAlignInfo(Index).IconIndex

                                End If
                            Next

                            '2023/08/05========================================================================== ADD START
                            tmpPictureBox = PictureBox_DevArrange(BaseIconIndex)

                            For Index As Integer = 0 To IconAlignInfo.Length - 1
                                IconAlignInfo(Index).NewPositionTop = tmpPictureBox.Top
                                IconAlignInfo(Index).NewPositionLeft = IconAlignInfo(Index).StartPositionLeft
                            Next
                            '2023/08/05========================================================================== ADD END

                        Case "UpDown"
                            ' The array is named TopPosition but is reused in "LeftRight" for left
                            ' values. Here it holds the start tops, sorted so icons can be stacked
                            ' from top to bottom.
                            ReDim TopPosition(IconAlignInfo.Length - 1)

                            For Index As Integer = 0 To IconAlignInfo.Length - 1
                                If IconAlignInfo(Index).StartPositionTop < BaseMinPosition Then
                                    BaseMinPosition = IconAlignInfo(Index).StartPositionTop
                                    BaseIconIndex = IconAlignInfo(Index).IconIndex
                                End If

                                TopPosition(Index) = IconAlignInfo(Index).StartPositionTop
                            Next

                            Array.Sort(TopPosition)

                            'ピクチャーボックス移動
                            Dim idx As Integer
                            Dim tmpNewPositionTop As Integer

                            '最上位置取得
                            tmpNewPositionTop = PictureBox_DevArrange(BaseIconIndex).Top
                            Dim isPlaced(IconAlignInfo.Length - 1) As Boolean

                            For Index2 As Integer = 0 To IconAlignInfo.Length - 1
                                For Index As Integer = 0 To IconAlignInfo.Length - 1

                                    ' Each sorted top is matched back to an icon not yet placed,
                                    ' and the next slot starts 30 px below that icon's bottom. For
                                    ' example, a base top of 100 with heights 40 and 50 gives tops
                                    ' 100, 170 and 250.
                                    If Not isPlaced(Index) AndAlso TopPosition(Index2) = IconAlignInfo(Index).StartPositionTop Then
                                        isPlaced(Index) = True
                                        IconAlignInfo(Index).NewPositionTop = tmpNewPositionTop
                                        IconAlignInfo(Index).NewPositionLeft = IconAlignInfo(Index).StartPositionLeft

                                        idx = IconAlignInfo(Index).IconIndex
                                        tmpNewPositionTop += PictureBox_DevArrange(idx).Height + 30 '間隔

                                        Exit For

                                    End If

                                Next
                            Next

                        Case "Left"
                            For Index As Integer = 0 To IconAlignInfo.Length - 1
                                ' The base is the topmost icon. Every icon takes its left and
                                ' keeps its own top, the mirror of "Up".
                                If IconAlignInfo(Index).StartPositionTop < BaseMinPosition Then
                                    BaseMinPosition = IconAlignInfo(Index).StartPositionTop
                                    BaseIconIndex = IconAlignInfo(Index).IconIndex

                                End If
                            Next

                            '2023/08/05========================================================================== ADD START
                            tmpPictureBox = PictureBox_DevArrange(BaseIconIndex)

                            For Index As Integer = 0 To IconAlignInfo.Length - 1
                                IconAlignInfo(Index).NewPositionLeft = tmpPictureBox.Left
                                IconAlignInfo(Index).NewPositionTop = IconAlignInfo(Index).StartPositionTop
                            Next
                            '2023/08/05========================================================================== ADD END

                        Case "LeftRight"
                            ' As "UpDown" across: the icons line up in left order from the
                            ' leftmost one, each 30 px right of the previous one's right edge.
                            ReDim TopPosition(IconAlignInfo.Length - 1)
                            For Index As Integer = 0 To IconAlignInfo.Length - 1
                                TopPosition(Index) = IconAlignInfo(Index).StartPositionLeft
                            Next
                            Array.Sort(TopPosition)

                            ' The row starts at the smallest left. For example, lefts 200 and 50
                            ' with widths 40 and 60 give new lefts 50 for the icon at 50 and
                            ' 50+40+30=120 for the other.
                            Dim tmpNewPositionLeft As Integer = TopPosition(0)
                            Dim isPlaced(IconAlignInfo.Length - 1) As Boolean
                            For Index2 As Integer = 0 To IconAlignInfo.Length - 1
                                For Index As Integer = 0 To IconAlignInfo.Length - 1
                                    If Not isPlaced(Index) AndAlso TopPosition(Index2) = IconAlignInfo(Index).StartPositionLeft Then
                                        isPlaced(Index) = True
                                        IconAlignInfo(Index).NewPositionLeft = tmpNewPositionLeft
                                        IconAlignInfo(Index).NewPositionTop = IconAlignInfo(Index).StartPositionTop
                                        tmpNewPositionLeft += PictureBox_DevArrange(IconAlignInfo(Index).IconIndex).Width + 30 '間隔
                                        Exit For
                                    End If
                                Next
                            Next

                    End Select

                    'アイコンの重なりチェック(仮)
                    Dim aIconWidth As Integer
                    Dim aIconHeight As Integer

                    Dim IsOverLap As Boolean = False

                    'ピクチャーボックスがぶつかってないかチェック
                    For Index As Integer = 0 To IconAlignInfo.Length - 2
                        aIconWidth = PictureBox_DevArrange(IconAlignInfo(Index).IconIndex).Width
                        aIconHeight = PictureBox_DevArrange(IconAlignInfo(Index).IconIndex).Height

                        Dim rect As New Rectangle(IconAlignInfo(Index).NewPositionLeft, IconAlignInfo(Index).NewPositionTop, aIconWidth, aIconHeight)

                        For Index2 As Integer = Index + 1 To IconAlignInfo.Length - 1
                            aIconWidth = PictureBox_DevArrange(IconAlignInfo(Index2).IconIndex).Width
                            aIconHeight = PictureBox_DevArrange(IconAlignInfo(Index2).IconIndex).Height

                            Dim rect2 As New Rectangle(IconAlignInfo(Index2).NewPositionLeft, IconAlignInfo(Index2).NewPositionTop, aIconWidth, aIconHeight)

                            If rect.IntersectsWith(rect2) Then
                                IsOverLap = True
                                Exit For
                            End If
                        Next

                        If IsOverLap Then Exit For

                    Next

                    If IsOverLap Then
                        ' The user may cancel here, and nothing has been moved yet. The caption
                        ' reads the "Up" text only for mode "Up" and the other text for every
                        ' other mode.
                        If MessageBox.Show("整列後に重なるアイコンがあります。続行しますか？" & vbNewLine & "※実行後に取消できませんのでご注意ください。", "アイコン" & If(mode = "Up", "上揃え", "左揃え"), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                            Exit Sub
                        End If
                    End If

                    '計算終わったからアイコンを実際に移動
                    For Index As Integer = 0 To IconAlignInfo.Length - 1
                        With IconAlignInfo(Index)
                            tmpPictureBox = PictureBox_DevArrange(.IconIndex)

                            tmpPictureBox.Top = .NewPositionTop
                            tmpPictureBox.Left = .NewPositionLeft
                        End With
                    Next

                    'DB更新
                    Dim intUpdPartsTop As Integer
                    Dim intUpdPartsLeft As Integer

                    Dim updateData() As String

                    For Index As Integer = 0 To IconAlignInfo.Length - 1
                        With IconAlignInfo(Index)
                            ' The pixel offset is divided by R_SplitRatio and converted to Integer
                            ' on assignment, with halves rounded to even. For example, with a
                            ' ratio of 2, a move of 31 px gives 15.5, which becomes 16.
                            intUpdPartsTop = (.NewPositionTop - .StartPositionTop) / R_SplitRatio
                            intUpdPartsLeft = (.NewPositionLeft - .StartPositionLeft) / R_SplitRatio

                            ' An icon whose rounded offset is zero in both directions is not
                            ' written. A move smaller than half a stored unit therefore changes
                            ' only the screen.
                            If intUpdPartsTop = 0 AndAlso intUpdPartsLeft = 0 Then
                                '位置変更なし
                            Else
                                '位置変更あり
                                updateData = {"IconLeft", CStr(.DB_IconLeft + intUpdPartsLeft), "IconTop", CStr(.DB_IconTop + intUpdPartsTop), "SplitIconLeft", CStr(.DB_SplitIconLeft + intUpdPartsLeft), "SplitIconTop", CStr(.DB_SplitIconTop + intUpdPartsTop)}

                                Update_Device(.ArrangeCode, updateData)

                            End If

                        End With
                    Next

                Catch ex As Exception
                    ' Any exception during lookup, movement or update is reported with its
                    ' message. Icons already moved or updated stay as they are.
                    MessageBox.Show("整列できませんでした。選択範囲を変更して再度試してください。" & vbNewLine & "(" & ex.Message & ")", "アイコン整列", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Finally
                    ClsDevArrange = Nothing
                End Try
        End Select

    End Sub

#End Region

    Private Sub BtnChangeDisp_Click(sender As Object, e As EventArgs) Handles BtnChangeDisp.Click
        ShowChangeDisp()
    End Sub
    ''' <summary>
    ''' Only one change-display window is open at a time; an earlier one is closed first.
    ''' </summary>
    Private Sub ShowChangeDisp()

        If cPhoneChangeDisp IsNot Nothing Then cPhoneChangeDisp.Close()

        cPhoneChangeDisp = New PhoneChangeDisp("", Ini_ChangeDispDate, "", "", R_UserCode)
        cPhoneChangeDisp.Show()
        Try
            ' TopMost is set and then cleared to bring the new window to the front without keeping
            ' it above other windows.
            cPhoneChangeDisp.TopMost = True
            cPhoneChangeDisp.TopMost = False
        Catch ex As Exception

        End Try
        ' Today's date is stored after opening, so the next window shows changes since this
        ' viewing.
        Ini_ChangeDispDate = Now.ToString("yyyy/MM/dd")

    End Sub

    ''' <summary>
    ''' Opens the change-display window only when the journal has rows for the child-key change
    ''' search from the start date onward. If no valid date is stored, the start is today minus
    ''' M90_yobi43 days; a setting of 7 gives seven days back, and a non-numeric setting gives today
    ''' through Val.
    ''' </summary>
    Private Sub ShowChangeDispAuto()

        Dim clsChgDisp As New DevClassLib.ClassMainJournal

        Dim x As String = Ini_ChangeDispDate
        If Not IsDate(x) Then
            x = Now.AddDays(Val(PhoneKeySearchConfig.M90_yobi43) * -1).ToString("yyyy/MM/dd")
        End If
        clsChgDisp.KeyD_Phone.M20_AddDate = CDate(x).ToString("yyyy/MM/dd")
        If clsChgDisp.PhoneGetRowsCount(enmSearch.search_ChildKey_ChgDisp) > 0 Then
            ShowChangeDisp()
        End If

    End Sub

    Private Sub ChkImageConv_CheckedChanged(sender As Object, e As EventArgs) Handles ChkImageConv.CheckedChanged
        ' Flg_Shown keeps checkbox changes made during form setup from overwriting LblLinkPrefix.
        If Flg_Shown = False Then Exit Sub

        If Me.ChkImageConv.Checked Then
            Me.LblLinkPrefix.Text = "#XlsFloor"
        Else
            Me.LblLinkPrefix.Text = "#XlsView"
        End If

    End Sub

    Private Sub ChkExactMatching2_CheckedChanged(sender As Object, e As EventArgs) Handles ChkExactMatching2.CheckedChanged
        If Flg_Shown = False Then Exit Sub

        If Me.ChkExactMatching2.Checked Then
            Me.LblLinkPrefix.Text = "#Exact"
        Else
            Me.LblLinkPrefix.Text = ""
        End If
    End Sub

    Private Sub ChkExactMatching_CheckedChanged(sender As Object, e As EventArgs) Handles ChkExactMatching.CheckedChanged
        If Flg_Shown = False Then Exit Sub

        ' The prefix base follows the link division chosen in CmbLinkDiv, with "#Floor" for any
        ' other text. A checked box appends "!", as in "#F_Depart!".
        If Me.CmbLinkDiv.Text = LNKDIV_フロア部門検索 Then
            If Me.ChkExactMatching.Checked Then
                Me.LblLinkPrefix.Text = "#F_Depart!"
            Else
                Me.LblLinkPrefix.Text = "#F_Depart"
            End If
        ElseIf Me.CmbLinkDiv.Text = LNKDIV_フロア部門電話種別検索 Then
            If Me.ChkExactMatching.Checked Then
                Me.LblLinkPrefix.Text = "#F_Phone!"
            Else
                Me.LblLinkPrefix.Text = "#F_Phone"
            End If
        ElseIf Me.CmbLinkDiv.Text = LNKDIV_フロア職種検索 Then
            If Me.ChkExactMatching.Checked Then
                Me.LblLinkPrefix.Text = "#F_Occ!"
            Else
                Me.LblLinkPrefix.Text = "#F_Occ"
            End If
        Else
            If Me.ChkExactMatching.Checked Then
                Me.LblLinkPrefix.Text = "#Floor!"
            Else
                Me.LblLinkPrefix.Text = "#Floor"
            End If
        End If
    End Sub

    Private Sub BtnPrint_Click(sender As Object, e As EventArgs) Handles BtnPrint.Click
        Dim TNO As Integer = 1
        Dim TargetImagePath As String = ""

        ' SaveFloor has already shown its own error message, so a failed save ends quietly here.
        If SaveFloor(TargetImagePath) = False Then Exit Sub

        ' Pending UI messages are processed before printing starts.
        Application.DoEvents()

        ' With TNO at 1, the saved image goes to FloorPrint in "Disp" mode. Another value would
        ' open the file with its associated program through Process.Start.
        If TNO = 1 Then
            FloorPrint(TargetImagePath, "Disp")
        Else
            Process.Start(TargetImagePath)
        End If

    End Sub

    ''' <summary>
    ''' Renders PicFloor as displayed, including its visible child icons, to a fixed PNG
    ''' name under the output path. Each call overwrites that file. On failure it shows the path and
    ''' error and returns False, with retImagePath left as "".
    ''' </summary>
    Private Function SaveFloor(ByRef retImagePath As String) As Boolean

        Dim rtnVal As Boolean = False

        retImagePath = ""

        ' The output folder comes from the "JpegOutPath" default and is joined to SysIni_BasePath.
        ' The file name is fixed, so each save replaces the previous image.
        Dim wJpegOutPath As String = (New DevClassLib.ClassCommon).GetDefault("JpegOutPath")
        Dim wTempImageFile As String = (SysIni_BasePath & wJpegOutPath) & "\" & "FloorImageTmp.png"

        Try
            Dim imgWidth As Integer = Me.PicFloor.Width
            Dim imgHeight As Integer = Me.PicFloor.Height

            ' The bitmap matches PicFloor's current client size, so any part scrolled out of view
            ' is not captured.
            Dim wBitmap As New Bitmap(imgWidth, imgHeight)

            Me.PicFloor.DrawToBitmap(wBitmap, New Rectangle(0, 0, imgWidth, imgHeight))
            ' Mono paints only PicFloor itself, so its visible icons are drawn in at their bounds.
            For Each wIcon As Control In Me.PicFloor.Controls
                If wIcon.Visible Then wIcon.DrawToBitmap(wBitmap, wIcon.Bounds)
            Next

            ' GDI+ on Mono writes the name as given, so the "\" of the settings become separators here.
            wBitmap.Save(wTempImageFile.Replace("\", IO.Path.DirectorySeparatorChar), Imaging.ImageFormat.Png)
            wBitmap.Dispose()

            ' retImagePath keeps the "\" form of the path and is set only after Save succeeds, so
            ' callers see "" whenever the method returns False.
            retImagePath = wTempImageFile

            rtnVal = True
        Catch ex As Exception
            MessageBox.Show("フロア図面を一時ファイルに保存できません。" & vbNewLine & wTempImageFile & vbNewLine & ex.Message, "フロア図面印刷", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return rtnVal

    End Function

End Class
