' Handles the floor plan on this form: placing image icons on it, aligning icons picked by a drag,
' and keeping the panned floor picture inside its panel. On a click, Icon_Plot turns the pending
' iconPath into a hidden PictureBox at the cursor and records the image in the config master. It
' then takes a new arrange code from the department "0000" counter and builds a device code.
' Update_Device2 writes the placement record and Icon_Disp shows the icon. The methods share form
' state: iconPath, Icon_Count, PictureBox_DevArrange, Data_DevArrange, RDevice, and the connection
' cnn, recordset lobjDevice and SQL buffer lstrSQL that each DB method reopens and closes.
Imports ADODB
Imports DevClassLib

Partial Public Class PhoneKeySearch
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Only a left-button release does anything. Shift does nothing. Control ends an admin
    ''' rubber-band drag and offers alignment for the icons inside it. Any other modifier state ends
    ''' a pan and clamps the floor.
    ''' </summary>
    Private Sub PicFloor_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PicFloor.MouseUp
        Select Case e.Button
            Case Windows.Forms.MouseButtons.Left
                Select Case System.Windows.Forms.Control.ModifierKeys
                    Case System.Windows.Forms.Keys.Shift

                    ' The drag must have started with bDrag set, and only admin mode reacts. bDrag
                    ' is cleared first, so a second mouse-up cannot reopen the menu.
                    Case System.Windows.Forms.Keys.Control
                        If IsAdminMode = True Then
                            If bDrag = True Then
                                bDrag = False

                                Dim wErrmsg As String = ""
                                ' If input is pending, the selection rectangle is erased and the
                                ' selection is dropped, so no menu appears.
                                If IsInputWaiting(wErrmsg, True) = True Then
                                    Draw_Rectangle("Clear", 0, 0, 0, 0)
                                    Exit Sub
                                End If

                                Dim pre_count As Integer
                                ' The rectangle runs from the mouse-down point to this release
                                ' point. The returned count is shown in every menu entry.
                                pre_count = Control_AreaSelection(ptDragStart.X, ptDragStart.Y, e.X, e.Y)

                                Cursor.Current = Cursors.Default

                                MenuPhone.Items.Clear()
                                MenuPhone.Items.Add("アイコン上揃え (" & pre_count & "個)")
                                MenuPhone.Items.Add("アイコン上下等間隔 (" & pre_count & "個)")
                                MenuPhone.Items.Add("アイコン左揃え (" & pre_count & "個)")
                                MenuPhone.Items.Add("アイコン左右等間隔 (" & pre_count & "個)")
                                MenuPhone.Items.Add(New ToolStripSeparator)
                                MenuPhone.Items.Add("キャンセル")
                                ' With zero or one icon selected, the first two entries, top align
                                ' and vertical spacing, are greyed out. Cancel and the two
                                ' left/horizontal entries stay enabled.
                                If pre_count <= 1 Then
                                    MenuPhone.Items(0).Enabled = False
                                    MenuPhone.Items(1).Enabled = False
                                End If
                                MenuPhone.Show(Cursor.Position)

                            End If
                        End If

                    ' Clearing bDrag here ends a side-scroll drag before the floor is pulled back
                    ' into range.
                    Case Else
                        bDrag = False 'サイドスクロール時ドラッグ中でなくなる
                        PicFloor_Trim()

                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Clamps PicFloor inside PnlBase, each axis on its own. A floor that fits is kept from leaving
    ''' the panel. A larger floor may not leave a gap: its near edge is held at 2 or less and its
    ''' far edge at the client edge or beyond.
    ''' </summary>
    Private Sub PicFloor_Trim()

        ' Floor narrower than or as wide as the panel: a negative Left becomes 0, and a right edge
        ' past the panel is pulled back so the edges meet.
        If PicFloor.Width <= PnlBase.Width Then
            If PicFloor.Left < 0 Then PicFloor.Left = 0
            If PicFloor.Right > PnlBase.Right Then
                PicFloor.Left = PnlBase.Right - PicFloor.Width
            End If
        Else
            ' Floor wider than the panel. With client width 800, floor width 1000 and Left -300,
            ' Right is 700, which is below 800, so Left becomes 800 - 1000 = -200 and the right
            ' edges line up.
            If PicFloor.Left > 2 Then PicFloor.Left = 2
            If PicFloor.Right < PnlBase.ClientRectangle.Right Then
                PicFloor.Left = PnlBase.ClientRectangle.Width - PicFloor.Width
            End If
        End If

        ' The same clamping as above, applied to Top and Bottom against the panel's height.
        If PicFloor.Height <= PnlBase.Height Then
            If PicFloor.Top < 0 Then PicFloor.Top = 0
            If PicFloor.Bottom > PnlBase.Bottom Then
                PicFloor.Top = PnlBase.Bottom - PicFloor.Height
            End If
        Else
            If PicFloor.Top > 2 Then PicFloor.Top = 2
            If PicFloor.Bottom < PnlBase.ClientRectangle.Bottom Then
                PicFloor.Top = PnlBase.ClientRectangle.Height - PicFloor.Height
            End If
        End If

    End Sub
    ''' <summary>
    ''' Returns 1 when no icon is pending, -1 when no free config record is left for a new image,
    ''' and 0 after an icon has been placed. The reset of the cursor and the release of locals are
    ''' skipped on the -1 path.
    ''' </summary>
    Private Function Icon_Plot() As Integer
        Dim lclsCommon As New DevClassLib.ClassCommon
        Dim lclsConfig As New DevClassLib.ClassConfig

        ' An empty or blank iconPath means no icon was chosen, so the click places nothing.
        If iconPath.Trim = "" Then
            Return 1
            ' アイコンをマウスに追従で作成する&MEMOする
        Else

            Dim wObjName As String = ""
            ' The object name is the text of the file name after its first "-" up to "(":
            ' "x-Desk(2).png" gives "Desk". Without a "-", Str(1) throws and the name stays empty.
            Dim Str() As String = iconPath.Substring(iconPath.LastIndexOfAny({"\"c, "/"c}) + 1).Split("-"c)
            Try
                wObjName = Str(1).Split("(")(0)
            Catch ex As Exception
            End Try

            ' The icon is drawn at the image size divided by 1.8: a 90x54 image gives a 50x30
            ' icon.
            Dim wimage As Bitmap = CreateImage(iconPath)
            R_IconWidth = wimage.Width / 1.8
            R_IconHigth = wimage.Height / 1.8

            ' アイコンオブジェクトをコントロール配列
            Icon_Count += 1
            Dim pic_wid As Double = SystemInformation.CaptionHeight
            ' The array is grown to cover both the new index and Dev_Count, keeping the existing
            ' boxes. The box starts hidden, and Icon_Disp later positions and shows it.
            ReDim Preserve PictureBox_DevArrange(Math.Max(Icon_Count, Dev_Count))
            ' The control name uses the index plus one, the same value later passed to
            ' Update_Device2 as Dev_Pos.
            PictureBox_DevArrange(Icon_Count) = New PictureBox With {.Name = "PictureBox" & Trim(Icon_Count + 1), .Visible = False}
            Controls.Add(PictureBox_DevArrange(Icon_Count))
            ' The cursor point on the floor at 100% plus the offsets Icon_Disp subtracts, so the
            ' icon lands under the cursor whatever the panning and the display ratio.
            Dim w_point As Point = PicFloor.PointToClient(Cursor.Position)
            w_point = New Point(w_point.X / R_SplitRatio + R_SplitLeft_ScrollBarMoving, w_point.Y / R_SplitRatio + R_SplitTop_ScrollBarMoving)
            ' Top and left centre the icon on that point: (300,200) with a 40x30 icon gives top
            ' 185, left 280.
            Dim w_top As Integer = w_point.Y - (Fix(R_IconHigth / 2))

            Dim w_left As Integer = w_point.X - Fix(R_IconWidth / 2)
            ' All four mouse events are wired to the same shared icon handlers, so a placed icon
            ' can at once be clicked and dragged like the others.
            AddHandler PictureBox_DevArrange(Icon_Count).MouseClick, AddressOf Icon_MouseClick

            AddHandler PictureBox_DevArrange(Icon_Count).MouseDown, AddressOf Icon_MouseDown
            AddHandler PictureBox_DevArrange(Icon_Count).MouseMove, AddressOf Icon_MouseMove
            AddHandler PictureBox_DevArrange(Icon_Count).MouseUp, AddressOf Icon_MouseUp
            '' 配置されていない場合の処理
            lclsConfig.KeyD_Config.M90_yobi20 = iconPath
            Dim w_Config As ClassConfig.TYPE_Config
            Dim wDevIcon As String
            ' アイコンの情報および画像が登録されていない場合はマスターに新規登録
            wDevIcon = lclsConfig.ConfigSelect(31, lclsConfig.KeyD_Config, "")
            ' When the path is not yet registered, the claimed record also gets the path in
            ' yobi20. An already registered record only has its name, size, type "3" and audit
            ' fields refreshed.
            If wDevIcon = "NG" Then
                lclsConfig.KeyD_Config.M90_yobi20 = ""
                wDevIcon = lclsConfig.ConfigSelect(31, lclsConfig.KeyD_Config, "")
                If wDevIcon = "NG" Then
                    MsgBox("アイコン格納用の設定レコードを使い切りました。", , "ドラッグ＆ドロップ")
                    Return -1
                End If
                ' アイコン情報をアップデート
                w_Config = lclsConfig.Get_Back_Config(0)
                Dim lobjConfig As New ADODB.Recordset
                ' The record is rewritten only if it can be opened for update. Either way
                ' Select_Config reloads the icon list afterwards so the new or changed image is
                ' shown in it.
                If lclsConfig.ConfigUpdate_Open(w_Config.M90_line, lobjDevice) = "OK" Then
                    w_Config.M90_remarks = wObjName
                    w_Config.M90_yobi17 = R_IconHigth  '画像や部屋配置に使用する画像の高さ
                    w_Config.M90_yobi18 = R_IconWidth '画像や部屋配置に使用する画像の幅
                    w_Config.M90_yobi19 = "3" 'アイコン
                    w_Config.M90_yobi20 = iconPath
                    w_Config.M90_updatedate = Format(Now, "yyyy/MM/dd HH:mm:ss")
                    w_Config.M90_updateid = R_UserCode
                    w_Config.M90_updateterminal = System.Net.Dns.GetHostName()
                    lclsConfig.ConfigUpdate(w_Config, lobjDevice)
                    ' アイコン情報をアップデート
                    '    配置したアイコン(round)に FileName をアサイン
                    Call Select_Config("DevIcon", "") 'アイコンをリロード

                End If

            Else

                ' The record found for this path is refreshed with the name taken from the file
                ' name and the current icon size.
                w_Config = lclsConfig.Get_Back_Config(0)
                If lclsConfig.ConfigUpdate_Open(w_Config.M90_line, lobjDevice) = "OK" Then
                    w_Config.M90_remarks = wObjName
                    w_Config.M90_yobi17 = R_IconHigth  '画像や部屋配置に使用する画像の高さ
                    w_Config.M90_yobi18 = R_IconWidth '画像や部屋配置に使用する画像の幅
                    w_Config.M90_yobi19 = "3" 'アイコン
                    w_Config.M90_updatedate = Format(Now, "yyyy/MM/dd HH:mm:ss")
                    w_Config.M90_updateid = R_UserCode
                    w_Config.M90_updateterminal = System.Net.Dns.GetHostName()
                    lclsConfig.ConfigUpdate(w_Config, lobjDevice)
                    ' アイコン情報をアップデート
                    '    配置したアイコン(round)に FileName をアサイン
                    Call Select_Config("DevIcon", "") 'アイコンをリロード

                End If

            End If

            ' 該当コードをセットして書き込む
            ' The arrange code must stay at the front of w_Data, because Update_Device2 takes its
            ' first eight characters as the key of the placement record.
            Dim w_Data As String = UpdateDevArrangeCode()
            ' The placement string is pipe-separated, in this order: arrange code, yobi12, yobi13,
            ' an empty field, yobi3, an empty field, the literal phone label, "icon", "9", height
            ' yobi17, width yobi18, yobi3, an empty field, top, left, "0100", "0109", "3", and the
            ' image path. These values come from w_Config even when the update above did not open.
            w_Data = w_Data &
                                        "|" & w_Config.M90_yobi12 &
                                        "|" & w_Config.M90_yobi13 &
                                        "||" & w_Config.M90_yobi3 _
                                        & "||電話" &
                                        "|icon|9" &
                                        "|" & w_Config.M90_yobi17 &
                                        "|" & w_Config.M90_yobi18 &
                                        "|" & w_Config.M90_yobi3 & "||" &
                                       w_top &
                                       "|" & w_left &
                                       "|0100|0109|3" &
                                         "|" & iconPath
            Dim w_DepartCode As String
            ' The department is the one whose yobi5 split name matches the current R_SplitName. It
            ' is empty if none does.
            w_DepartCode = SelectDepartCode()
            ' The next key is one above the two digits in the highest existing device code with
            ' this prefix. It is 0 when none exists and -1 when the database cannot be reached.
            Dim w_recordkey As String = Get_recordkey_Max(w_DepartCode, w_Config.M90_value)

            ' The device code is the config value with its spaces trimmed, followed by the key
            ' formatted with the "99" picture, e.g. prefix "TL" and key 8 give "TL" plus the
            ' formatted 8.
            Dim w_DeviceCode As String = Trim(w_Config.M90_value) & lclsCommon.Cobol_Format(w_recordkey, "99")

            ' Room "R99" is fixed, and the device change value defaults to "1". The scroll offsets
            ' are passed as 0 because w_left and w_top already include them, so the split
            ' positions equal the plain ones. The right and bottom edges are left/top plus the
            ' icon size.
            Call Update_Device2(w_DepartCode, "R99", w_DeviceCode, w_Config.M90_value, w_Config.M90_remarks, w_Data, w_Config.M90_yobi3, w_Config.M90_remarks, If(R_DeviceChange = "", "1", R_DeviceChange), 0, 0, R_SplitName, w_left, w_left + R_IconWidth, w_top, w_top + R_IconHigth, Icon_Count + 1)

            '最後に表示
            Dim w_iconArrangement As String = ""
            R_PicturePath = iconPath
            ' Icon_Disp places and shows the box using the same top, left and scroll offsets, so
            ' it lands where the record says.
            Call Icon_Disp(Icon_Count, w_Data, w_left, w_top, R_SplitLeft_ScrollBarMoving, R_SplitTop_ScrollBarMoving, w_DepartCode, w_DeviceCode, w_iconArrangement)
            ' 背景に対してのみ自動スクロールさせる場合
            PicFloor.Refresh()
            ' Blanking iconPath afterwards means the next floor click returns 1 instead of placing
            ' the same icon again.
            wimage.Dispose()
            'アイコンのパスをバックアップエリアにセットしてiconPathは空にする
            iconPath = ""
            ' The icon search form, if it is open, gets its default cursor back.
            If Not cPhoneIconSearch Is Nothing Then
                cPhoneIconSearch.Cursor = Me.DefaultCursor
            End If
        End If

        lclsCommon = Nothing
        lclsConfig = Nothing

        Me.Cursor = Cursors.Default

        Return 0


    End Function
    ''' <summary>
    ''' Returns the next two-digit key for device codes that start with para_DeviceCode in one
    ''' department, ignoring deleted rows. It uses the shared cnn and lobjDevice, so it must not run
    ''' while another method has them open.
    ''' </summary>
    Private Function Get_recordkey_Max(ByVal para_DepartCode As String, ByVal para_DeviceCode As String) As Long
        Dim lclsDB As New DevClassLib.ClassDB

        ' -1 stays only when the connection fails; a connected search with no matching rows
        ' returns 0.
        Get_recordkey_Max = -1
        If lclsDB.DB_Connect(cnn, HiKg, HiKan) = True Then
            Get_recordkey_Max = 0
            lstrSQL = "select *  from M01_DevArrange "
            lstrSQL = lstrSQL & " Where delflg = '0'"
            lstrSQL = lstrSQL & " And   departcode = '" & SqlEscape(para_DepartCode) & "'"
            lstrSQL = lstrSQL & " And   devicecode Like '" & SqlEscape(para_DeviceCode) & "%'"
            lstrSQL = lstrSQL & " Order by  devicecode DESC "
            Call lobjDevice.Open(lstrSQL, cnn, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockOptimistic)

            Do While lobjDevice.EOF = False
                If Get_recordkey_Max = 0 Then
                    ' Rows come highest device code first, so only the first row counts.
                    ' Characters 3-4 of "TL07" are "07", which gives 8.
                    Get_recordkey_Max = Val(Mid(Type_Null(lobjDevice.Fields("devicecode").Value), 3, 2)) + 1
                    ' Jumping to the last row makes the following MoveNext reach EOF, so the loop
                    ' ends after one step.
                    Call lobjDevice.MoveLast()   'dummyデータの読込を避ける
                End If
                lobjDevice.MoveNext()
            Loop

            Call lobjDevice.Close()

            Call lclsDB.DB_Disconnect(cnn)
        End If

    End Function
    ''' <summary>
    ''' Reserves arrange codes from the counter kept in yobi2 of department "0000": the stored value
    ''' plus paraCount is formatted with the eight-digit picture and written back. Each call uses up
    ''' a code even if the caller later fails.
    ''' </summary>
    Private Function UpdateDevArrangeCode(Optional paraCount As Integer = 1) As String

        Dim lclsCommon As New DevClassLib.ClassCommon
        Dim wArrangeCode As String
        Dim lclsDepart As New DevClassLib.ClassDepart

        lclsDepart.KeyD_Depart.M10_DepartCode = "0000"
        With lclsDepart
            ' Without department "0000" no code can be made, so a message is shown and End stops
            ' the whole application.
            If .DepartSelect(12, "", "", "") = "NG" Then
                MsgBox("部署マスタに部署コード「0000」がないので、" & vbCrLf & "端末配置コードが作れません。" & vbCrLf & "処理は止まります。")
                End
            End If
        End With
        ' A stored 41 with the default paraCount of 1 gives 42. That becomes both the new counter
        ' value and the returned code.
        wArrangeCode = lclsCommon.Cobol_Format(Val(lclsDepart.Back_Depart(0).M10_yobi2) + paraCount, "99999999")
        Update_Depart("0000", "Yobi2", wArrangeCode)
        Return wArrangeCode
    End Function
    ''' <summary>
    ''' Returns the code of the first department, in query-19 order, whose yobi5 has R_SplitName as
    ''' its fifth pipe field, or "" when none matches. A non-blank yobi5 with fewer than five fields
    ''' makes Split(...)(4) throw.
    ''' </summary>
    Private Function SelectDepartCode(Optional paraCount As Integer = 1) As String

        SelectDepartCode = ""
        Dim lclsDepart As New DevClassLib.ClassDepart

        With lclsDepart
            If .DepartSelect(19, "", "", "") <> "NG" AndAlso lclsDepart.Depart_Cnt <> -1 Then
                For w_count As Integer = 0 To lclsDepart.Depart_Cnt
                    If Trim(lclsDepart.Back_Depart(w_count).M10_yobi5) <> "" AndAlso lclsDepart.Back_Depart(w_count).M10_yobi5.Split("|"c)(4) = R_SplitName Then
                        SelectDepartCode = lclsDepart.Back_Depart(w_count).M10_DepartCode
                        Exit For
                    End If
                Next w_count
            End If
        End With
    End Function

    ''' <summary>
    ''' Loads every placement record with this arrange code into RDevice, indexes 0 through
    ''' RDevice_Cnt. Returns "OK", or "NG" with RDevice_Cnt left at -1 so callers can tell nothing
    ''' was loaded.
    ''' </summary>
    Private Function Select_DevArrange(ByVal ParaArrangeCode As String) As String
        Dim lclsDevArrange As New ClassDevArrange

        Select_DevArrange = "NG"

        lclsDevArrange.KeyD_DevArrange.M01_ArrangeCode = ParaArrangeCode
        RDevice_Cnt = -1
        If lclsDevArrange.DeviceSelect(13, lclsDevArrange.KeyD_DevArrange, "", 0, 0, 0, 0, "") <> "NG" Then
            '件数設定
            RDevice_Cnt = lclsDevArrange.GetDevice_Cnt
            ReDim RDevice(RDevice_Cnt)
            For w_count As Integer = 0 To RDevice_Cnt
                '取得したレコードを型変数にセットする
                RDevice(w_count) = lclsDevArrange.Get_Back_DevArrange(w_count)
            Next w_count
            Select_DevArrange = "OK"

        End If
    End Function
    ''' <summary>
    ''' Updates one active department row. w_sql is required, and each further column is added only
    ''' when its name is non-empty. Values are quote-escaped, but column names go into the SQL as
    ''' given, so callers must pass real column names. updatedate, updateid and updateterminal are
    ''' always set.
    ''' </summary>
    Private Sub Update_Depart(ByVal w_DepartCode As String _
                                  , ByVal w_sql As String, ByVal w_Data As String _
                               , Optional ByVal w_sql2 As String = "", Optional ByVal w_Data2 As String = "" _
                               , Optional ByVal w_sql3 As String = "", Optional ByVal w_Data3 As String = "" _
                               , Optional ByVal w_sql4 As String = "", Optional ByVal w_Data4 As String = "" _
                               , Optional ByVal w_sql5 As String = "", Optional ByVal w_Data5 As String = "" _
                               , Optional ByVal w_sql6 As String = "", Optional ByVal w_Data6 As String = "" _
                               , Optional ByVal w_sqlYobi2 As String = "", Optional ByVal w_DataYobi2 As String = "" _
                              , Optional ByVal w_sqlYobi3 As String = "", Optional ByVal w_DataYobi3 As String = "" _
                              , Optional ByVal w_sqlYobi4 As String = "", Optional ByVal w_DataYobi4 As String = "" _
                              , Optional ByVal w_sqlYobi5 As String = "", Optional ByVal w_DataYobi5 As String = "" _
                              , Optional ByVal w_sqlYobi6 As String = "", Optional ByVal w_DataYobi6 As String = "" _
                              , Optional ByVal w_sqlYobi7 As String = "", Optional ByVal w_DataYobi7 As String = "" _
                              , Optional ByVal w_sqlYobi8 As String = "", Optional ByVal w_DataYobi8 As String = "" _
                              , Optional ByVal w_KeyYobi1 As String = "" _
                              , Optional ByVal w_KeyYobi2 As String = "" _
)

        Dim lclsDB As New DevClassLib.ClassDB

        ' The connect result is not checked; a failed connection shows up only as the swallowed
        ' error from Execute.
        Call lclsDB.DB_Connect(cnn, HiKg, HiKan)
        lstrSQL = "UPDATE M10_Depart SET "
        lstrSQL = lstrSQL & w_sql & "  = '" & SqlEscape(w_Data) & "'"
        If w_sql2 <> "" Then
            lstrSQL = lstrSQL & "," & w_sql2 & "  = '" & SqlEscape(w_Data2) & "'"
        End If
        If w_sql3 <> "" Then
            lstrSQL = lstrSQL & "," & w_sql3 & "  = '" & SqlEscape(w_Data3) & "'"
        End If
        If w_sql4 <> "" Then
            lstrSQL = lstrSQL & "," & w_sql4 & "  = '" & SqlEscape(w_Data4) & "'"
        End If
        If w_sql5 <> "" Then
            lstrSQL = lstrSQL & "," & w_sql5 & "  = '" & SqlEscape(w_Data5) & "'"
        End If
        If w_sql6 <> "" Then
            lstrSQL = lstrSQL & "," & w_sql6 & "  = '" & SqlEscape(w_Data6) & "'"
        End If
        If w_sqlYobi2 <> "" Then
            lstrSQL = lstrSQL & "," & w_sqlYobi2 & "  = '" & SqlEscape(w_DataYobi2) & "'"
        End If
        If w_sqlYobi3 <> "" Then
            lstrSQL = lstrSQL & "," & w_sqlYobi3 & "  = '" & SqlEscape(w_DataYobi3) & "'"
        End If
        If w_sqlYobi4 <> "" Then
            lstrSQL = lstrSQL & "," & w_sqlYobi4 & "  = '" & SqlEscape(w_DataYobi4) & "'"
        End If
        If w_sqlYobi5 <> "" Then
            lstrSQL = lstrSQL & "," & w_sqlYobi5 & "  = '" & SqlEscape(w_DataYobi5) & "'"
        End If
        If w_sqlYobi6 <> "" Then
            lstrSQL = lstrSQL & "," & w_sqlYobi6 & "  = '" & SqlEscape(w_DataYobi6) & "'"
        End If
        If w_sqlYobi7 <> "" Then
            lstrSQL = lstrSQL & "," & w_sqlYobi7 & "  = '" & SqlEscape(w_DataYobi7) & "'"
        End If
        If w_sqlYobi8 <> "" Then
            lstrSQL = lstrSQL & "," & w_sqlYobi8 & "  = '" & SqlEscape(w_DataYobi8) & "'"
        End If
        lstrSQL = lstrSQL & ",updatedate     = '" & Format(Now, "yyyy/MM/dd HH:mm:ss") & "'"
        lstrSQL = lstrSQL & ",updateid       = '" & SqlEscape(R_UserCode) & "'"
        lstrSQL = lstrSQL & ",updateterminal = '" & System.Net.Dns.GetHostName & "'"
        ' Only rows with delflg '0' are changed, so a logically deleted department is left alone.
        lstrSQL = lstrSQL & " Where delflg   = '0'"
        lstrSQL = lstrSQL & " And   departcode = '" & SqlEscape(w_DepartCode) & "'"
        ' The optional keys further limit the update to rows last written by a given user ID or
        ' terminal.
        If w_KeyYobi1 <> "" Then
            lstrSQL = lstrSQL & " And   updateid = '" & SqlEscape(w_KeyYobi1) & "'"
        End If
        If w_KeyYobi2 <> "" Then
            lstrSQL = lstrSQL & " And   updateterminal = '" & SqlEscape(w_KeyYobi2) & "'"
        End If
        ' Any SQL error is discarded, so the caller gets no sign that the update failed.
        Try
            Call cnn.Execute(lstrSQL)
        Catch ex As Exception
        End Try
        Call lclsDB.DB_Disconnect(cnn)
    End Sub
    ''' <summary>
    ''' Doubles each single quote so a value stays inside its quoted SQL literal: it's becomes
    ''' it''s.
    ''' </summary>
    Private Function SqlEscape(ByVal value As String) As String
        Return Replace(value, "'", "''")
    End Function
    ''' <summary>
    ''' Writes one placement record into M01_DevArrange, keyed by the first eight characters of
    ''' w_iconInfo. It starts from a fully cleared shared Data_DevArrange. An existing record is
    ''' loaded and overwritten, otherwise a new one is inserted. Position arguments of -1 mean "read
    ''' the bounds from PictureBox_DevArrange(Dev_Pos)".
    ''' </summary>
    Private Sub Update_Device2(ByVal w_DepartCode As String _
                               , ByVal w_RoomCode As String _
                               , ByVal w_DeviceCode As String _
                               , ByVal w_DeviceType As String _
                               , ByVal w_DeviceName As String _
                               , ByVal w_iconInfo As String _
                               , Optional ByVal w_SubDeviceCode As String = "" _
                                , Optional ByVal w_SubDeviceName As String = "" _
                               , Optional ByVal w_deviceChange As String = "" _
                               , Optional ByVal w_SplitLeft_ScrollBarMoving As Integer = 0 _
                               , Optional ByVal w_SplitTop_ScrollBarMoving As Integer = 0 _
                               , Optional ByVal w_SplitName As String = "" _
                               , Optional ByVal w_M01_IconLeft As Integer = -1 _
                               , Optional ByVal w_M01_IconLeftWid As Integer = -1 _
                               , Optional ByVal w_M01_IconTop As Integer = -1 _
                               , Optional ByVal w_M01_IconTopHig As Integer = -1 _
                                , Optional ByVal Dev_Pos As Integer = -1 _
)

        Dim lclsDevArrange As New DevClassLib.ClassDevArrange
        Dim lclsDB As New ClassDB

        Call lclsDB.DB_Connect(cnn, HiKg, HiKan)

        ' yobi is sized to indexes 0-99, matching the two copy loops below.
        ReDim Preserve Data_DevArrange.M01_yobi(99)

        Data_DevArrange.M01_delflg = ""
        Data_DevArrange.M01_serialno = 0
        Data_DevArrange.M01_ArrangeCode = ""
        Data_DevArrange.M01_DepartCode = ""
        Data_DevArrange.M01_RoomCode = ""
        Data_DevArrange.M01_DeviceChange = ""
        Data_DevArrange.M01_DeviceCode = ""
        Data_DevArrange.M01_DeviceName = ""
        Data_DevArrange.M01_DeviceType = ""
        Data_DevArrange.M01_DeviceSubtype = ""
        Data_DevArrange.M01_IconTop = 0
        Data_DevArrange.M01_IconTopHig = 0
        Data_DevArrange.M01_IconLeft = 0
        Data_DevArrange.M01_IconLeftWid = 0
        Data_DevArrange.M01_SplitIconLeft = 0
        Data_DevArrange.M01_SplitIconTop = 0
        Data_DevArrange.M01_Assetno = ""
        Data_DevArrange.M01_MacAddress = ""
        Data_DevArrange.M01_mountingdate = ""
        Data_DevArrange.M01_remarks = ""
        Data_DevArrange.M01_other = ""

        For i = 0 To 99 Step 1
            Data_DevArrange.M01_yobi(i) = ""
        Next
        Data_DevArrange.M01_adddate = ""
        Data_DevArrange.M01_addid = ""
        Data_DevArrange.M01_addterminal = ""
        Data_DevArrange.M01_updatedate = ""
        Data_DevArrange.M01_updateid = ""
        Data_DevArrange.M01_updateterminal = ""

        Dim DevArrangeCode As String
        ' Only the first record found for the arrange code is used as the base, so existing yobi
        ' values and other fields not set below carry over.
        DevArrangeCode = Mid(w_iconInfo, 1, 8)
        If Select_DevArrange(DevArrangeCode) = "OK" Then
            Data_DevArrange = RDevice(0)
            For wLoop = 0 To 99
                Data_DevArrange.M01_yobi(wLoop) = RDevice(0).M01_yobi(wLoop)
            Next
        End If
        With Data_DevArrange
            .M01_delflg = "0"
            .M01_ArrangeCode = Mid(w_iconInfo, 1, 8)
            .M01_DepartCode = w_DepartCode
            .M01_RoomCode = w_RoomCode
            .M01_DeviceType = w_DeviceType
            .M01_DeviceSubtype = w_SubDeviceCode
            .M01_DeviceChange = w_deviceChange
            .M01_DeviceCode = w_DeviceCode
            .M01_DeviceName = w_DeviceName
            If Trim(w_SubDeviceName) <> "" Then
                .M01_DeviceName = w_SubDeviceName
            End If
            'w_iconTopに画像の上の位置（数字の１種類）が設定されています。
            ' 必要に応じて計算して下さい。
            If w_M01_IconLeft = -1 Then
                ' Without explicit coordinates, Dev_Pos must index a box that exists. The right
                ' and bottom edges are taken from its current size.
                .M01_IconLeft = PictureBox_DevArrange(Dev_Pos).Left
                .M01_IconLeftWid = PictureBox_DevArrange(Dev_Pos).Left + PictureBox_DevArrange(Dev_Pos).Width
                .M01_IconTop = PictureBox_DevArrange(Dev_Pos).Top
                .M01_IconTopHig = PictureBox_DevArrange(Dev_Pos).Top + PictureBox_DevArrange(Dev_Pos).Height
                ' The split positions add the scroll offset: Left 280 with an offset of 50 stores
                ' 330.
                .M01_SplitIconLeft = PictureBox_DevArrange(Dev_Pos).Left + w_SplitLeft_ScrollBarMoving
                .M01_SplitIconTop = PictureBox_DevArrange(Dev_Pos).Top + w_SplitTop_ScrollBarMoving
            Else
                .M01_IconLeft = w_M01_IconLeft
                .M01_IconLeftWid = w_M01_IconLeftWid
                .M01_IconTop = w_M01_IconTop
                .M01_IconTopHig = w_M01_IconTopHig
                .M01_SplitIconLeft = w_M01_IconLeft + w_SplitLeft_ScrollBarMoving
                .M01_SplitIconTop = w_M01_IconTop + w_SplitTop_ScrollBarMoving

            End If

            ' The whole pipe string is kept in M01_other, and the split name goes into yobi slot
            ' 3.
            .M01_other = w_iconInfo
            .M01_yobi(3) = w_SplitName
        End With

        ' ADODB.Recordset オブジェクトを返出する方法でやっています。
        If lclsDevArrange.DeviceUpdate_Open(DevArrangeCode, lobjDevice) <> "OK" Then

            ' If the record cannot be opened for update, a new one is inserted with add-audit
            ' fields. Otherwise it is updated with update-audit fields. The other audit set keeps
            ' the value it had before, which is blank for a new record.
            Data_DevArrange.M01_adddate = Format(Now, "yyyy/MM/dd HH:mm:ss")
            Data_DevArrange.M01_addid = R_UserCode
            Data_DevArrange.M01_addterminal = System.Net.Dns.GetHostName
            lclsDevArrange.DeviceInsert(Data_DevArrange)
        Else
            Data_DevArrange.M01_updatedate = Format(Now, "yyyy/MM/dd HH:mm:ss")
            Data_DevArrange.M01_updateid = R_UserCode
            Data_DevArrange.M01_updateterminal = System.Net.Dns.GetHostName
            lclsDevArrange.DeviceUpdate(Data_DevArrange, lobjDevice)
        End If



        Call lclsDB.DB_Disconnect(cnn)
        lclsDB = Nothing
    End Sub

    ''' <summary>
    ''' Any contact list already opened from here is closed first, so the button always shows a
    ''' fresh list for the current R_UserCode.
    ''' </summary>
    Private Sub BtnContactList_Click(sender As Object, e As EventArgs) Handles BtnContactList.Click
        If cPhoneContactList IsNot Nothing Then
            cPhoneContactList.Close()
        End If
        cPhoneContactList = New PhoneContactList(R_UserCode)
        cPhoneContactList.Show()
    End Sub
End Class
