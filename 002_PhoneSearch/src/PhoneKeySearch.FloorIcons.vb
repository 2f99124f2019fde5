' Shows a floor-plan image in PicFloor and lays device icons over it, one reused PictureBox slot
' per arrangement record, then turns each icon's configured link or location into a click action,
' a right-click menu and a tooltip. FloorImage_Disp loads the image and sets R_SplitName and
' R_SplitRatio. FloorIcon_Disp uses R_SplitName to fetch that floor's records and calls Icon_Disp
' for each one. Icon_Disp parses the icon's tag into shared R_ fields through Use_IconInfo and
' sizes the icon through Icon_GetSize. GetIconData looks up links in Icon_config2 and then
' Icon_config, so Select_Config must fill both first. A move started from Icon_MouseClick is
' written to M01_DevArrange by Icon_MoveFixed through Update_Device.
Imports System.Net
Imports DevClassLib

Partial Public Class PhoneKeySearch
    Inherits System.Windows.Forms.Form

    ''' <summary>アイコン移動を実行する</summary>
    Private Sub Icon_MoveFixed()

        Try
            ' IconMoveInfo must already hold the icon index, the start Left/Top and the stored
            ' database coordinates from when the move began; the Finally block clears it on every
            ' exit path.
            With IconMoveInfo

                PicHilightBorder.Hide() ' 移動する時にオレンジ色の枠が見えることがあるため

                Dim picIcon As PictureBox = PictureBox_DevArrange(.IconIndex)

                '念のため、タスクバーや図面の枠内だけを動かせるように制限する
                If picIcon.Left < 0 Then
                    ' Each edge is clamped after the drag. For example, with PicFloor 1000 wide
                    ' and an icon 40 wide whose Right is 1010, Left becomes 960.
                    picIcon.Left = 0
                End If
                If picIcon.Right > PicFloor.Width Then
                    picIcon.Left = PicFloor.Width - picIcon.Width
                End If

                If picIcon.Top < 0 Then
                    picIcon.Top = 0
                End If
                If picIcon.Bottom > PicFloor.Height Then
                    picIcon.Top = PicFloor.Height - picIcon.Height
                End If

                ' Using the difference rather than the absolute Left/Top keeps the offsets that
                ' Icon_Disp subtracts (6 and R_SplitTop_ScrollBarMoving) out of the stored value.
                ' The pixel delta is divided by the display ratio, so a move at 150% stores the
                ' distance on the floor at 100%.
                Dim moveDistY As Integer = (picIcon.Top - .StartPositionTop) / R_SplitRatio
                ' Assigning the Double quotient to Integer rounds half to even. At ratio 2, a
                ' 3-pixel drag (1.5) stores 2 and a 5-pixel drag (2.5) also stores 2.
                Dim moveDistX As Integer = (picIcon.Left - .StartPositionLeft) / R_SplitRatio

                ' A move that rounds to zero on both axes writes nothing, but the Finally block
                ' still runs and resets the move state.
                If moveDistY = 0 AndAlso moveDistX = 0 Then Exit Sub

                '移動量を反映してデバイス配置情報を更新する
                Dim arFieldName() As String = New String() _
                    {"IconLeft", .DB_IconLeft + moveDistX _
                    , "IconTop", .DB_IconTop + moveDistY _
                    , "SplitIconLeft", .DB_SplitIconLeft + moveDistX _
                    , "SplitIconTop", .DB_SplitIconTop + moveDistY _
                    }
                ' The array alternates field names and values, which is the pairing Update_Device
                ' expects. The normal and split coordinates shift by the same distance.
                ' Update_Device shows its own error message and returns False, and that result is
                ' not checked here.
                Update_Device(.ArrangeCode, arFieldName)

            End With

        Catch ex As Exception
            MessageBox.Show("アイコン移動を完了できませんでした。画面を再表示してからやり直してください。(" & ex.Message & ")" _
                , Reflection.MethodBase.GetCurrentMethod().Name, MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            ' The Finally block runs for a saved move, an unmoved icon and an error alike.
            Me.KeyPreview = False ' ESC押された時のイベントを復活
            IconMoveInfo.Clear()

        End Try

    End Sub

    Private Sub Icon_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs)
        Dim w_Flg1 As Boolean

        ' While bDrag is set, clicks are ignored, so finishing a drag does not also fire a click
        ' action.
        If bDrag Then
            Return
        End If

        Dim w_senderPicBox As PictureBox = CType(sender, PictureBox)
        ' Slots without a tag have had no icon assigned by Icon_Disp.
        If w_senderPicBox.Tag Is Nothing Then
            Return
        End If

        ' The tag is the pipe-separated string that Icon_Disp stores, the same one Use_IconInfo
        ' parses. Fields 4 and 11 are the keys GetIconData searches with.
        Dim tagValueSplit_IconType As String = GetSplitData(4, w_senderPicBox.Tag.ToString(), "|")
        Dim tagValueSplit_ParentIconId As String = GetSplitData(11, w_senderPicBox.Tag.ToString(), "|")

        ' Both values are looked up before the button test because the left-click and right-click
        ' branches both need them.
        Dim iconLink As String = GetIconData(tagValueSplit_IconType, tagValueSplit_ParentIconId, "Yobi25", "Sub").Trim() ' リンク情報を取得
        Dim iconLocation As String = GetIconData(tagValueSplit_IconType, tagValueSplit_ParentIconId, "Remarks", "Sub").Trim() ' 項目名を取得

        Select Case e.Button
            Case MouseButtons.Left

                ' Only Ctrl alone or Alt alone cancels the click. A combination such as Ctrl+Shift
                ' does not match either case, so processing continues.
                Select Case Control.ModifierKeys
                    Case Keys.Control
                        Return
                    Case Keys.Alt
                        Return
                End Select

                ' In admin mode, a left click always starts a move and never follows the link.
                If IsAdminMode Then
                    Icon_MoveStart(w_senderPicBox.Tag.ToString())

                    Return 'アイコン移動時は処理を終える

                End If

                w_Flg1 = False

                ' データがなければ項目名で検索する（リンク情報と項目名が両方指定がある場合はリンク情報を優先する）
                If iconLink <> "" Then
                    ' Prefix tests use the lower-cased link. A "#xlsview" link is searched as its
                    ' full text.
                    If iconLink.ToLower.StartsWith("#xlsview") Then
                        w_Flg1 = True
                    ElseIf iconLink.ToLower.StartsWith("#xlsfloor") Then
                        ' The "#xlsfloor" prefix is removed and the rest is trimmed, so "#xlsfloor
                        ' B1" passes "B1" to GetPdfImagePath.
                        Dim w_path As String = GetPdfImagePath(iconLink.Substring("#xlsfloor".Length).Trim, "AllTime")
                        Floor_Change(w_path, "Excel")

                    ElseIf iconLink.Contains("..") OrElse iconLink.ToLower.Contains(".jpg") Then
                        Floor_Change(iconLink, "")
                    Else
                        ' Any other link, including one starting with "#", becomes search text.
                        w_Flg1 = True
                    End If

                ElseIf iconLocation <> "" Then
                    iconLink = iconLocation
                    w_Flg1 = True
                End If

                ' The search is run by filling TxtSearch and clicking BtnSearch, so it goes
                ' through the same handler as a typed search.
                If w_Flg1 = True Then
                    TxtSearch.Focus()

                    TxtSearch.Text = iconLink
                    BtnSearch.PerformClick()

                End If

            ' The menu is rebuilt on every right click. Each action item's Tag carries the link or
            ' location that the menu handler acts on.
            Case MouseButtons.Right

                '右クリック時は、メニューを表示する
                MenuPhone.Items.Clear()

                If iconLink <> "" Then

                    ' "#personal" is matched case-insensitively, while the Japanese prefix is
                    ' matched exactly.
                    If iconLink.ToLower.StartsWith("#personal") OrElse iconLink.StartsWith("パーソナル") Then
                        MenuPhone.Items.Add(LNKDIV_パーソナル)
                        MenuPhone.Items(MenuPhone.Items.Count - 1).Tag = iconLink

                    ElseIf iconLink.ToLower.StartsWith("#xlsview") Then
                        MenuPhone.Items.Add(LNKDIV_Excel表示)
                        MenuPhone.Items(MenuPhone.Items.Count - 1).Tag = iconLink

                    ElseIf iconLink.ToLower.StartsWith("#xlsfloor") Then
                        MenuPhone.Items.Add("フロア切替(Excel)")
                        ' Both Excel items carry the link with its "#xlsfloor" prefix removed. The
                        ' update item is disabled outside admin mode.
                        MenuPhone.Items(MenuPhone.Items.Count - 1).Tag = iconLink.Substring("#xlsfloor".Length).Trim
                        ' 管理者権限時に使う
                        MenuPhone.Items.Add("Excel画像更新")
                        If Not IsAdminMode Then
                            MenuPhone.Items(MenuPhone.Items.Count - 1).Enabled = False
                        End If
                        MenuPhone.Items(MenuPhone.Items.Count - 1).Tag = iconLink.Substring("#xlsfloor".Length).Trim

                    ElseIf iconLink.StartsWith("#") Then
                        ' Other "#" links show the location in the caption, but the item's Tag
                        ' carries the link itself.
                        MenuPhone.Items.Add("検索実行 (" & iconLocation & ")")
                        MenuPhone.Items(MenuPhone.Items.Count - 1).Tag = iconLink

                    ElseIf iconLink.Contains("..") OrElse iconLink.ToLower.Contains(".jpg") Then
                        ' A floor image link adds two items. The second one is always added
                        ' disabled.
                        MenuPhone.Items.Add(LNKDIV_フロア切替)
                        MenuPhone.Items(MenuPhone.Items.Count - 1).Tag = iconLink
                        MenuPhone.Items.Add("フロア表示 (はいち君)")
                        MenuPhone.Items(MenuPhone.Items.Count - 1).Tag = iconLink
                        MenuPhone.Items(MenuPhone.Items.Count - 1).Enabled = False

                    Else
                        MenuPhone.Items.Add("検索実行 (" & iconLocation & ")")
                        MenuPhone.Items(MenuPhone.Items.Count - 1).Tag = iconLink

                    End If

                Else
                    ' With no link, both the caption and the Tag use the location, which may
                    ' itself be empty.
                    MenuPhone.Items.Add("検索実行 (" & iconLocation & ")")
                    MenuPhone.Items(MenuPhone.Items.Count - 1).Tag = iconLocation
                End If

                MenuPhone.Items.Add(New ToolStripSeparator)
                ' Admin-only items are always added and only disabled for other users, so the menu
                ' layout is the same for everyone.
                MenuPhone.Items.Add("アイコン移動")

                If Not IsAdminMode Then
                    MenuPhone.Items(MenuPhone.Items.Count - 1).Enabled = False
                End If

                MenuPhone.Items.Add("削除")
                If Not IsAdminMode Then
                    MenuPhone.Items(MenuPhone.Items.Count - 1).Enabled = False
                End If

                MenuPhone.Items.Add(New ToolStripSeparator)
                MenuPhone.Items.Add("検索設定")
                If Not IsAdminMode Then
                    MenuPhone.Items(MenuPhone.Items.Count - 1).Enabled = False
                End If

                ' The menu's own Tag keeps the whole icon tag, so the handler can tell which icon
                ' was clicked.
                MenuPhone.Tag = w_senderPicBox.Tag

                MenuPhone.Show(System.Windows.Forms.Cursor.Position)

        End Select

    End Sub

    ''' <param name="key">検索キー</param>
    ''' <param name="parentKey">親アイコン用のキー</param>
    ''' <param name="fieldName">（親アイコン指定時は、固定で Remarks か Yobi25 のいずれか）</param>
    Private Function GetIconData(
        ByVal key As String, ByVal parentKey As String, ByVal fieldName As String,
        Optional ByVal keyMode As String = "Sub") As String

        Dim ret As String = ""
        Dim iconConfigIndex As Integer = -1

        Dim wFlg As Boolean = True

        ' keyMode only acts as a guard: "SUB" or "YOBI3" in any case continues, and any other
        ' value returns "".
        Select Case keyMode.ToUpper
            Case "SUB", "YOBI3"
            Case Else
                Return ""
        End Select

        'デバイス設定から、アイコンの詳細情報を取得する
        For ix = 0 To Icon_config2.Length - 1
            ' The first Icon_config2 entry whose M90_yobi3 equals key wins.
            If Icon_config2(ix).M90_yobi3 = key Then
                iconConfigIndex = ix
                Exit For
            End If
        Next

        ' If key is not found, the lookup falls back to Icon_config with parentKey. wFlg records
        ' which array iconConfigIndex refers to.
        If iconConfigIndex = -1 Then
            For ix = 0 To Icon_config.Length - 1
                If Icon_config(ix).M90_yobi3 = parentKey Then
                    iconConfigIndex = ix
                    wFlg = False
                    Exit For
                End If
            Next
        End If

        If iconConfigIndex = -1 Then
            Return ""
        End If

        ' Any fieldName other than REMARKS or YOBI25 returns "". For example, if key is missing
        ' and parentKey matches Icon_config(3), REMARKS returns Icon_config(3).M90_remarks.
        Select Case fieldName.ToUpper
            Case "REMARKS"
                ret = If(wFlg, Icon_config2(iconConfigIndex).M90_remarks, Icon_config(iconConfigIndex).M90_remarks)
            Case "YOBI25"
                ret = If(wFlg, Icon_config2(iconConfigIndex).M90_yobi25, Icon_config(iconConfigIndex).M90_yobi25)

        End Select

        Return ret

    End Function

    ''' <summary>
    ''' フロア図の位置調整
    ''' </summary>
    Private Sub FloorImage_Trim()

        'トリミング範囲を超えない様にする
        If PicFloor.Width <= PnlBase.Width Then
            ' When the image fits the panel's width, it is kept fully inside the panel.
            If PicFloor.Left < 0 Then
                PicFloor.Left = 0
            End If
            If PicFloor.Right > PnlBase.Right Then
                PicFloor.Left = PnlBase.Right - PicFloor.Width
            End If

        Else
            ' When the image is wider than the panel, its left edge stays at or left of 2 and its
            ' right edge stays at or right of the panel's middle. With client width 800 and image
            ' width 2000, Left can go no lower than 800-2000-400 = -1600.
            If PicFloor.Left > 2 Then
                PicFloor.Left = 2
            End If
            If PicFloor.Right < (PnlBase.ClientRectangle.Right - PnlBase.ClientRectangle.Width \ 2) Then
                PicFloor.Left = PnlBase.ClientRectangle.Width - PicFloor.Width - PnlBase.ClientRectangle.Width \ 2
            End If
        End If


        ' Vertical clamping follows the same two rules, using heights.
        If PicFloor.Height <= PnlBase.Height Then
            If PicFloor.Top < 0 Then
                PicFloor.Top = 0
            End If

            If PicFloor.Bottom > PnlBase.Bottom Then
                PicFloor.Top = PnlBase.Bottom - PicFloor.Height
            End If

        Else
            If PicFloor.Top > 2 Then
                PicFloor.Top = 2
            End If
            If PicFloor.Bottom < (PnlBase.ClientRectangle.Bottom - PnlBase.ClientRectangle.Height \ 2) Then
                PicFloor.Top = PnlBase.ClientRectangle.Height - PicFloor.Height - PnlBase.ClientRectangle.Height \ 2
            End If
        End If

    End Sub

    ''' <summary>
    ''' フロア図の表示を設定する
    ''' </summary>
    Private Sub Floor_Btnconfig(ByVal w_process As String)

        ' "Load" restores the saved R_FloorLeft/R_FloorTop and sizes PicFloor to the panel.
        ' "Resize" and any other value only refresh the form.
        Select Case w_process
            Case "Load"
                PicFloor.Top = R_FloorTop
                PicFloor.Left = R_FloorLeft
                PicFloor.Height = PnlBase.Height
                PicFloor.Width = PnlBase.Width
                PicFloor.BringToFront()
                PicFloor.Visible = True

            Case "Resize"
        End Select


        Me.Refresh()

    End Sub

    ''' <summary>
    ''' フロア図を表示する
    ''' </summary>
    Private Sub FloorImage_Disp(ByVal w_Path As String, Optional ByVal mode As String = "")

        ' Any exception ends the method silently, leaving whatever changes were made up to that
        ' point.
        Try
            Dim w_Image As Image
            w_Image = CreateImage(w_Path)

            ' R_SplitWidth and R_SplitHeight start as the image's pixel size. In Excel mode they
            ' may be enlarged below.
            R_SplitWidth = w_Image.Width
            R_SplitHeight = w_Image.Height

            ' The old image is kept until the new one is assigned, and only then disposed.
            Dim w_OldImage As Image = PicFloor.Image
            ' A narrow Excel image is scaled up to PicFloor's width with its aspect ratio kept.
            ' For example, with PicFloor 1200 wide, an 800x600 image gives ratio 1.5 and a size of
            ' 1200x900.
            If mode.ToLower = "excel" AndAlso R_SplitWidth < PicFloor.Width Then
                Dim w_ratio As Single = PicFloor.Width / R_SplitWidth
                R_SplitWidth = PicFloor.Width
                R_SplitHeight *= w_ratio

                PicFloor.Width = R_SplitWidth
                PicFloor.Height = R_SplitHeight

                PicFloor.SizeMode = PictureBoxSizeMode.Zoom
                PicFloor.Image = CType(w_Image.Clone, Image)
            Else
                PicFloor.SizeMode = PictureBoxSizeMode.Normal
                ' A Bitmap copy: Mono's PictureBox paints nothing unscaled for a clone of a 24 bpp JPEG.
                PicFloor.Image = New Bitmap(w_Image)

                PicFloor.Width = R_SplitWidth
                PicFloor.Height = R_SplitHeight

            End If
            If w_OldImage IsNot Nothing Then
                w_OldImage.Dispose()
            End If

            R_SplitRatio = PicFloor.Width / R_SplitWidth

            R_SplitRatio = 1.0

            ' A ratio of 1.0 shows as "100%", and 1.5 would show as "150.0%". A missing entry is
            ' added to the combo so that setting Text can display it.
            Dim chkSplitRatio As String = If(R_SplitRatio = 1.0F, "100%", (100.0F * R_SplitRatio).ToString("0.0") & "%")
            If Not Cmb_DispScaling.Items.Contains(chkSplitRatio) Then
                Cmb_DispScaling.Items.Add(chkSplitRatio)
            End If

            Cmb_DispScaling.Text = chkSplitRatio

            ' Centering runs after the final size is set.
            FloorImage_Center()

            ' R_SplitName is the text after the last backslash, so "C:\maps\3F.jpg" gives
            ' "3F.jpg". FloorIcon_Disp uses this name to select the floor's records.
            Dim w_jpg_Path() As String = w_Path.Split("\")

            R_SplitName = w_jpg_Path(w_jpg_Path.Length - 1)

            ' PicFloor holds a copy, so the loaded image can be disposed here.
            w_Image.Dispose()

            ' PicFloor is re-added to PnlBase and sent behind the panel's other controls.
            Me.PnlBase.Controls.Add(PicFloor)
            PicFloor.SendToBack()

        Catch ex As System.Exception

        End Try

    End Sub

    Private Sub FloorIcon_Hide()

        ' Slots 0 through Icon_Count inclusive are hidden, so PictureBox_DevArrange needs at least
        ' Icon_Count+1 created entries.
        PicHilightBorder.Hide()

        Dim maxIX As Integer

        maxIX = Icon_Count

        For ix = 0 To maxIX
            PictureBox_DevArrange(ix).Visible = False
        Next

    End Sub

    ''' <summary>
    ''' デバイス情報からアイコンを表示する
    ''' </summary>
    ''' <param name="para_syori">"" なら表示、"Off"ならアイコン位置を変えない</param>
    ''' <param name="para_XPosZen">アイコンのX</param>
    ''' <param name="para_YPosZen">アイコンのY</param>
    Private Sub FloorIcon_Disp(Optional ByVal para_syori As String = "", Optional ByVal para_XPosZen As Integer = 0, Optional ByVal para_YPosZen As Integer = 0)

        Dim cDev As New ClassDevArrange
        ' Layout is suspended while many icons change. It is resumed at the end on both the OK and
        ' not-OK paths.
        Me.SuspendLayout()
        ' Every slot is hidden first, so only slots that Icon_Disp refills for this floor become
        ' visible again.
        FloorIcon_Hide()
        PicFloor.Controls.Add(PicHilightBorder)

        ' 検索パターンに該当するデバイス配置情報を取得する
        MyBase.Text = "データを取得中 し ばらくお待ちください"
        ' Icons are drawn only when DeviceSelect returns "OK".
        If cDev.DeviceSelect(272, cDev.KeyD_DevArrange, R_DeviceChange, 0, 0, 0, 0, R_SplitName) = "OK" Then

            MyBase.Text = "データ取得完了"

            ' 配列番号
            Dim iDeviceIndex As Integer
            ' The bound is inclusive, and record index iDeviceIndex is also the icon slot index.
            For iDeviceIndex = 0 To cDev.Device_Cnt ' 画面上の最後のデバイス配置情報を取得する()

                ' Records beyond slot Dev_Count are not drawn. The message gives Dev_Count+1 as
                ' the limit.
                If iDeviceIndex > Dev_Count Then
                    MsgBox("この部署(図面全体)の端末アイコンが、" & Dev_Count + 1 & "を超えました。")
                    Exit For
                End If

                ' The Icon_Disp call draws the icon from .M01_other. R_SplitLeft_ScrollBarMoving
                ' and R_SplitTop_ScrollBarMoving are passed as the amounts Icon_Disp subtracts.
                With cDev.Back_DevArrange(iDeviceIndex)

                    ' PictureBox のタグに代入する値
                    Dim strPicboxTag As String = .M01_Assetno & "|" _
                        & .M01_yobi(15) & "|" _
                        & .M01_yobi(17) & "|" _
                        & .M01_yobi(9) & "|" _
                        & .M01_DeviceCode

                    '添付1
                    Icon_Disp(iDeviceIndex, .M01_other _
                              , CInt(.M01_SplitIconLeft + para_XPosZen), CInt(.M01_SplitIconTop + para_YPosZen) _
                              , R_SplitLeft_ScrollBarMoving _
                              , R_SplitTop_ScrollBarMoving _
                              , .M01_DepartCode, .M01_DeviceCode _
                              , strPicboxTag)

                    ' 今回呼び出した配置コードのアイコンを、画面の中心にする様に座標の補正をかける
                    ' アイコン位置 - 画面幅の半分    => 画面的には左に 「アイコンから見て画面の左上の座標」 だけズレる.
                    ' アイコン位置 - 画面高さの半分  => 画面的には上に 「アイコンから見て画面の左上の座標」 だけズレる.
                    If .M01_ArrangeCode = R_ParaArrangeCode Then

                        'ズレAから見て画面の左上の座標 => 画面幅の半分 - アイコン位置
                        Dim w_PosionX As Double = CDbl(.M01_SplitIconLeft) - (PnlBase.Width / 2)
                        ' For an icon at (900,700) in an 800x600 panel, w_PosionX is 500 and
                        ' w_PosionY is 400. PicFloor then moves to (-498,-398), so the icon sits
                        ' near the panel's centre.
                        Dim w_PosionY As Double = CDbl(.M01_SplitIconTop) - (PnlBase.Height / 2)

                        ' With "Off", the current view position is kept.
                        If para_syori <> "Off" Then


                            ' ズレCから見て画面の左上の座標 => ズレAを加算する ことで 目的のアイコンを中心にする様にする
                            ' となるので、上記の値を足すのではなく減算している。 
                            PicFloor.Left = 2 - w_PosionX
                            PicFloor.Top = 2 - w_PosionY
                            ' The centred position is clamped first and then saved, so the "Load"
                            ' case in Floor_Btnconfig restores it.
                            FloorImage_Trim()
                            R_FloorLeft = PicFloor.Left
                            R_FloorTop = PicFloor.Top

                        End If

                    End If

                End With
            Next

        End If

        ' A collection is forced after the icon images have been replaced.
        GC.Collect()

        Me.ResumeLayout()
        cDev = Nothing
    End Sub

    ''' <summary>デバイス配置情報を更新する。</summary>
    ''' <param name="arrangeCode">配置コード</param>
    ''' <param name="itemList">更新する項目</param>
    ''' <returns>更新に成功すれば true。</returns>
    Private Function Update_Device(ByVal arrangeCode As String, ByVal itemList() As String) As Boolean

        ' 返す、更新成功かどうかの情報
        Dim ret_isSuccess As Boolean

        ' With fewer than two elements, the function returns False without connecting to the
        ' database.
        If itemList.Length < 2 Then
            ret_isSuccess = False
            Exit Function
        End If

        ' 変更する項目の数
        Dim itemCnt As Integer = itemList.Length \ 2 '（項目名と値がセットのため 2 で割る）

        '更新時に接続エラーがでるのを明示
        Dim w_objDB As New ClassDB
        ' itemCnt uses integer division, so with an odd-length array the last unpaired name is
        ' ignored. For example, 5 elements give 2 pairs.
        Try
            '--- データーベース接続
            w_objDB.DB_Connect(cnn, HiKg, HiKan)

            lstrSQL = "UPDATE M01_DevArrange SET "

            ' Each pair becomes name = 'value', with single quotes in the value doubled.
            ' ("IconLeft","120","IconTop","85") gives "IconLeft = '120', IconTop = '85'". Field
            ' names are inserted as given.
            For ix As Integer = 0 To itemCnt - 1
                If ix > 0 Then
                    lstrSQL &= ", "
                End If
                lstrSQL &= itemList(ix * 2) & " = '" & Replace(itemList(ix * 2 + 1), "'", "''") & "'"
            Next

            ' Every update also records the current time, R_UserCode and the machine's host name.
            lstrSQL &= ",updatedate     = '" & Format(Now, "yyyy/MM/dd HH:mm:ss") & "'"
            lstrSQL &= ",updateid       = '" & R_UserCode & "'"
            lstrSQL &= ",updateterminal = '" & Dns.GetHostName() & "'"
            ' Only rows with delflg '0' and the given arrange code are changed.
            lstrSQL &= " Where delflg   = '0'"
            lstrSQL &= " And arrangecode = '" & Replace(arrangeCode, "'", "''") & "'"
            '--- SQL実行 ------------------------------------------------------------------------
            cnn.Execute(lstrSQL)
            '---------------------------------------------------------------------------
            w_objDB.DB_Disconnect(cnn) '--- データーベース切断

            ret_isSuccess = True

        Catch ex As Exception
            ret_isSuccess = False
            ' After an error, the connection is closed only if it is still open.
            If cnn IsNot Nothing AndAlso cnn.State <> ADODB.ObjectStateEnum.adStateClosed Then
                w_objDB.DB_Disconnect(cnn)
            End If
            MessageBox.Show(arrangeCode & "のデバイス情報を更新できませんでした。" & ex.Message _
                , Reflection.MethodBase.GetCurrentMethod().Name, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return ret_isSuccess

    End Function

    ''' <summary>アイコンを作成する</summary>
    Private Sub Icon_Disp(ByVal ix As Integer, ByVal para_other As String _
                          , ByVal para_M01_IconLeft As Integer, ByVal para_M01_IconTop As Integer _
                          , ByVal para_SplitLeftRevision As Integer _
                          , ByVal para_SplitTopRevision As Integer _
                          , ByVal para_M01_DepartCode As String, ByVal para_M01_DeviceCode As String _
                          , ByVal para_DevInfoList As String) '添付1

        ' The revision is subtracted first and the result is then scaled. For example, a left of
        ' 300 with revision 20 at ratio 1.5 gives 420.
        Dim q_SplitLeft As Integer = para_M01_IconLeft - para_SplitLeftRevision
        Dim q_SplitTop As Integer = para_M01_IconTop - para_SplitTopRevision

        q_SplitLeft = q_SplitLeft * R_SplitRatio
        q_SplitTop = q_SplitTop * R_SplitRatio

        'アイコンのサイズ初期設定 
        Dim w_IconHeight As Integer
        Dim w_IconWidth As Integer

        ' Use_IconInfo parses para_other into the R_ fields. R_DeviceSubType, R_IconHigth,
        ' R_IconWidth and R_PicturePath read below all depend on it.
        Use_IconInfo(para_other)

        ' The size comes from the "After" columns of the Icon_config2 entry for the subtype. If
        ' there is no entry, the size from the tag itself is used.
        If Icon_GetSize("After", R_DeviceSubType, w_IconHeight, w_IconWidth) = False Then
            w_IconHeight = R_IconHigth
            w_IconWidth = R_IconWidth

        End If

        ' The slot's previous image is detached before it is disposed, so the PictureBox never
        ' paints a disposed image.
        Dim w_OldIconImage As Image = PictureBox_DevArrange(ix).Image
        PictureBox_DevArrange(ix).Image = Nothing
        If w_OldIconImage IsNot Nothing Then
            w_OldIconImage.Dispose()
        End If
        ' With a blank picture path, the slot keeps no image and its visibility is left unchanged.
        If Trim(R_PicturePath) <> "" Then
            Try
                PictureBox_DevArrange(ix).Image = CreateImage(R_PicturePath)

                PictureBox_DevArrange(ix).Width = w_IconWidth
                PictureBox_DevArrange(ix).Height = w_IconHeight
                PictureBox_DevArrange(ix).SizeMode = PictureBoxSizeMode.Zoom

            Catch ex As System.Exception

                ' If the image fails to load, the slot gets no position, tag or tooltip.
                Exit Sub
            End Try
            PictureBox_DevArrange(ix).BackColor = Color.White
            PictureBox_DevArrange(ix).BorderStyle = BorderStyle.None
            PictureBox_DevArrange(ix).Location = New Point(q_SplitLeft, q_SplitTop)
            PictureBox_DevArrange(ix).Visible = True
            PictureBox_DevArrange(ix).IsAccessible = True

            ' Icons are children of PicFloor, so their Location is relative to the floor image and
            ' they move with it.
            PicFloor.Controls.Add(PictureBox_DevArrange(ix))

            PictureBox_DevArrange(ix).BringToFront()
            ' Icon_MouseClick, Icon_ToolTipDisp and GetIconIndex all read this tag.
            PictureBox_DevArrange(ix).Tag = para_other

            Icon_ToolTipDisp(ix, para_other)

        End If

    End Sub

    ''' <summary>端末アイコンについたツールチップに表示する文字列を設定する</summary>
    Private Sub Icon_ToolTipDisp(ByVal iconIndex As Integer, ByVal iconTagInfo As String)
        ' The same two lookups as Icon_MouseClick are used, so a tooltip describes the same action
        ' that a click takes.
        Dim tagValueSplit_IconType As String = GetSplitData(4, iconTagInfo, "|")
        Dim tagValueSplit_ParentIconId As String = GetSplitData(11, iconTagInfo, "|")

        Dim strLink As String = GetIconData(tagValueSplit_IconType, tagValueSplit_ParentIconId, "Yobi25", "Sub").Trim()
        Dim strLocation As String = GetIconData(tagValueSplit_IconType, tagValueSplit_ParentIconId, "Remarks", "Sub").Trim()

        ' The categories are tested in the same order as the right-click menu, so each link gets
        ' the same label there.
        If strLink = "" Then
            strLink = "検索 " & strLocation
        ElseIf strLink.ToLower.StartsWith("#personal") OrElse strLink.StartsWith("パーソナル") Then
            ' A personal link shows its second space-separated word.
            strLink = "パーソナル表示 " & GetSplitData(1, strLink, " ")
        ElseIf strLink.ToLower.StartsWith("#xlsview") Then
            ' Only the text after the last backslash is shown. A link with no backslash is shown
            ' whole.
            Dim w_FileName() As String = strLink.Split("\")
            strLink = "Excel表示 " & w_FileName(w_FileName.Length - 1)

        ElseIf strLink.ToLower.StartsWith("#xlsfloor") Then
            Dim w_FileName() As String = strLink.Split("\")
            strLink = "フロア切替(Excel) " & w_FileName(w_FileName.Length - 1)
        ElseIf strLink.StartsWith("#") Then
            strLink = "検索 " & strLink
        ElseIf strLink.Contains("..") OrElse strLink.ToLower.Contains(".jpg") Then
            Dim w_FileName() As String = strLink.Split("\")
            strLink = "フロア切替 " & w_FileName(w_FileName.Length - 1)

        Else
            strLink = "検索 " & strLink
        End If

        Dim strInfomation As String = "Location：" & strLocation
        strInfomation &= vbNewLine & "Link：" & strLink
        strInfomation &= vbNewLine & "IconType：" & tagValueSplit_IconType
        ' The parent line appears only when the icon's key differs from the fallback key.
        If tagValueSplit_IconType <> tagValueSplit_ParentIconId Then
            strInfomation &= vbNewLine & "Parent：" & tagValueSplit_ParentIconId
        End If

        ToolTip1.SetToolTip(PictureBox_DevArrange(iconIndex), strInfomation)

    End Sub

    Private Function Icon_GetSize(ByVal mode As String, ByVal iconType As String, ByRef retHeight As Integer, ByRef retWidth As Integer) As Boolean

        ' The bound is inclusive, which matches the ReDim to Icon_config_Cnt2 in Select_Config.
        ' The first matching entry wins.
        For ix = 0 To Icon_config_Cnt2
            If Icon_config2(ix).M90_yobi3 = iconType Then

                Select Case mode
                    Case "After"
                        ' Val turns a blank or non-numeric value into 0, so such an entry gives a
                        ' zero size but still returns True.
                        retHeight = Val(Icon_config2(ix).M90_yobi17)
                        retWidth = Val(Icon_config2(ix).M90_yobi18)
                    Case Else
                        retHeight = Val(Icon_config2(ix).M90_yobi7)
                        retWidth = Val(Icon_config2(ix).M90_yobi8)
                End Select

                Return True

            End If
        Next

        ' On False, retHeight and retWidth are left as the caller passed them.
        Return False

    End Function

    ''' <summary>図面名を指定し、その図面にある端末の数を取得する。</summary>
    ''' <param name="para_SpiltName">検索する図面名</param>
    ''' <returns>該当する図面のデータ数。</returns>
    Private Function IconCount_Floor(ByVal para_SpiltName As String) As Integer

        ' Only non-deleted rows whose Yobi3 equals the floor name are counted. Because of the
        ' grouping there is at most one row, and with none the count stays 0.
        Dim w_objDB As New ClassDB

        ' 件数
        Dim retCnt As Integer = 0

        w_objDB.DB_Connect(cnn, HiKg, HiKan)

        lstrSQL = "select "
        lstrSQL &= "  Yobi3 "
        lstrSQL &= ", Count(Yobi3) AS 件数 "
        lstrSQL &= " from M01_DevArrange "
        lstrSQL &= " Where delflg = '0'"
        lstrSQL &= " AND   Yobi3 = '" & Replace(para_SpiltName, "'", "''") & "'"
        lstrSQL &= " Group by  Yobi3 "
        '--- SQL実行 ------------------------------------------------------------------------
        lobjDevice.Open(lstrSQL, cnn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)

        Do Until lobjDevice.EOF

            ' With a single grouped row, the last value read is the count.
            retCnt = lobjDevice.Fields("件数").Value

            lobjDevice.MoveNext()
        Loop
        '---------------------------------------------------------------------------
        w_objDB.DB_Disconnect(cnn)

        Return retCnt

    End Function

    ''' <summary>
    ''' アイコン情報を設定
    ''' </summary>
    ''' <param name="w_IconInfo">アイコン情報</param>
    Public Sub Use_IconInfo(ByVal w_IconInfo As String)

        ' A blank string leaves all R_ fields as they were.
        If Trim(w_IconInfo) <> "" Then

            Dim w_Info() As String = w_IconInfo.Split(CChar("|"))

            ' Resizing to 19 elements means a short tag yields Nothing for its missing fields
            ' instead of an index error. Extra fields are dropped.
            ReDim Preserve w_Info(18)

            Try

                R_ArrangeCode = w_Info(0)
                ' Both type fields are cleared here, so the checks below always fill them from
                ' fields 4 and 11.
                R_DeviceType = ""
                R_DeviceSubType = ""
                R_IconBackColor = w_Info(1)
                R_IconForeColor = w_Info(2)


                If R_DeviceSubType = "" Then
                    R_DeviceSubType = w_Info(4)
                End If
                R_DeviceSubTypeName = w_Info(5)
                R_DMoji = w_Info(6)
                R_DMoji2 = w_Info(7)
                R_MojiFont = w_Info(8)
                ' These two tag fields are the fallback icon size that Icon_Disp uses when
                ' Icon_GetSize finds no entry.
                R_IconHigth = w_Info(9)
                R_IconWidth = w_Info(10)

                If R_DeviceType = "" Then
                    R_DeviceType = w_Info(11)
                End If
                R_DeviceTypeName = w_Info(12)

                R_IconTop = w_Info(13)
                R_IconLeft = w_Info(14)
                R_IconStartCode = w_Info(15)
                R_IconEndCode = w_Info(16)
                R_PictureFlg = w_Info(17)
                R_PicturePath = w_Info(18)

            Catch ex As System.Exception
            End Try
        End If

    End Sub

    ''' <summary>
    ''' 設定を選択する。
    ''' </summary>
    ''' <param name="configName">取得する設定名称。"DevIcon" "DevIcon2" "DepartInfo"</param>
    ''' <param name="w_diviceChange">ユーザー用のデバイスに差し替えるか示す文字列。"Yes"なら差し替える。"NO"なら差し替えない。</param>
    Private Sub Select_Config(ByVal configName As String, Optional ByVal w_diviceChange As String = "")

        ' Only the three configuration names handled below change any form state.
        Dim q_Config As New ClassConfig
        q_Config.KeyD_Config.M90_configname = configName

        '添付1
        If q_Config.ConfigSelect(15, q_Config.KeyD_Config, w_diviceChange) = "NG" Then
            ' On "NG", the existing arrays and counts are left unchanged.
            Return
        End If

        Select Case configName
            Case "DevIcon"
                Icon_config_Cnt = q_Config.GetConfig_Cnt()
                ' The array gets Icon_config_Cnt+1 entries, so the count is treated as the highest
                ' index in every loop that uses it.
                ReDim Icon_config(Icon_config_Cnt)

                For ix As Integer = 0 To Icon_config_Cnt
                    Icon_config(ix) = q_Config.Get_Back_Config(ix)
                Next

            Case "DevIcon2"
                Icon_config_Cnt2 = q_Config.GetConfig_Cnt()
                ReDim Icon_config2(Icon_config_Cnt2)

                For ix As Integer = 0 To Icon_config_Cnt2
                    Icon_config2(ix) = q_Config.Get_Back_Config(ix)
                Next

            Case "DepartInfo"
                ' Only the first DepartInfo record is kept.
                DepartInfoConfig = q_Config.Get_Back_Config(0)

        End Select

    End Sub

    Private Function Type_Null(ByVal item) As Object
        ' DBNull becomes a single space.
        If IsDBNull(item) Then
            Return " "
        Else
            Return item
        End If
    End Function

    Private Function Type_Null_Su(ByVal item) As Object
        ' DBNull becomes 0. Any other value is returned as it was passed in.
        If IsDBNull(item) Then
            Return 0
        Else
            Return item
        End If
    End Function

    ''' <summary>指定した配置コードに該当するアイコンの配列番号を取得する。</summary>
    ''' <param name="arrangeCode">配置コード</param>
    ''' <returns>該当する配置コードのアイコンの配列番号。なければ -1 。</returns>
    Public Function GetIconIndex(ByVal arrangeCode As String) As Integer
        ' Empty slots and slots without a tag are skipped.
        Dim retIconIndex As Integer = -1

        For itemIcons As Integer = 0 To Icon_Count
            If PictureBox_DevArrange(itemIcons) Is Nothing Then
                Continue For
            End If

            If PictureBox_DevArrange(itemIcons).Tag Is Nothing Then
                Continue For
            End If

            ' The first field of the tag must equal the arrange code, and the first index wins.
            ' For example, "A1" does not match a tag beginning "A10|".
            If GetSplitData(0, PictureBox_DevArrange(itemIcons).Tag.ToString, "|") = arrangeCode Then
                retIconIndex = itemIcons
                Exit For
            End If
        Next

        ' The result is -1 when no slot's first tag field matches.
        Return retIconIndex

    End Function

    ''' <summary>
    ''' Visibility and accessibility are kept in step, and a shown icon is brought in front of the
    ''' floor image and the other icons.
    ''' </summary>
    Private Sub Icon_SetVisible(ByVal iconIndex As Integer, ByVal isShow As Boolean)
        PictureBox_DevArrange(iconIndex).Visible = isShow
        If isShow Then
            PictureBox_DevArrange(iconIndex).IsAccessible = True
        Else
            PictureBox_DevArrange(iconIndex).IsAccessible = False
        End If
        If isShow Then
            PictureBox_DevArrange(iconIndex).BringToFront()
        End If
    End Sub

End Class
