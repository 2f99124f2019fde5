' Handles this search form's switching between a name list and a floor plan view, rescaling and
' reloading the floor image with its movable icons, and toggling admin mode behind a user/password
' prompt. IsInputWaiting acts as a guard: floor changes, view switches and admin toggling all stop
' while an icon move is pending. Entering admin mode may start a FileSystemWatcher on the database
' file, which reopens the contact list window on every write; leaving admin mode disposes it.
' Child windows live in MainProc fields, and opening one closes any earlier instance first. The
' file also covers occupation filter checkboxes, Excel output and loading tab names from
' name-master records.
Option Strict Off
Option Explicit On

Imports System.IO
Imports Microsoft.Win32
Imports DevClassLib

Partial Public Class PhoneKeySearch

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True only while IconMoveInfo.Mode is "IconMove", putting the reason in retMsg and
    ''' showing it in a dialog when showMsgFlg is set. It also hides PnlLinkSet whenever that panel
    ''' is visible, even when it returns False. Callers exit on True.
    ''' </summary>
    Function IsInputWaiting(Optional ByRef retMsg As String = "", Optional ByVal showMsgFlg As Boolean = False) As Boolean
        Dim returnFlg As Boolean = False
        ' Cleared first so a reused caller variable comes back empty when nothing is pending,
        ' which the message test below depends on.
        retMsg = ""
        If PnlLinkSet.Visible Then
            PnlLinkSet.Hide()    'フローティング用パネルを全てクリア 
        End If
        If IconMoveInfo.Mode = "IconMove" Then
            '建屋画面で入力中
            returnFlg = True
            retMsg = "アイコンの移動中です。該当のアイコンをマウスでドラッグし、移動を完了してください。" & vbCrLf & "（移動をやめるには、アイコンをクリックしてください。）"
        End If
        If showMsgFlg AndAlso retMsg <> "" Then
            MessageBox.Show(retMsg, "入力中の確認", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
        Return returnFlg
    End Function

#Region "フロア"

    ''' <summary>
    ''' Floor_Change clears the items, refills them and sets Text to "100%" while FLoad_sw is "On".
    ''' This guard keeps those steps from starting a rescale in the middle of a load.
    ''' </summary>
    Private Sub Cmb_DispScaling_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cmb_DispScaling.SelectedIndexChanged
        If FLoad_sw = "On" Then
            '初期化中の場合、処理を行わない
            Exit Sub
        End If

        FloorScaleChange()

    End Sub


    ''' <summary>
    ''' Scales from the stored R_SplitWidth/R_SplitHeight rather than the current size, so repeated
    ''' changes don't compound. The picture is hidden while it is resized and the icons are placed
    ''' again, then shown once at the end.
    ''' </summary>
    Private Sub FloorScaleChange()
        Cursor.Current = Cursors.WaitCursor


        PicFloor.Hide()

        ' Val reads the leading number of the text, so "150%" becomes 150 and the ratio 1.5,
        ' giving a picture 1.5 times the stored size.
        R_SplitRatio = Val(Cmb_DispScaling.Text.Replace("%", "")) / 100
        PicFloor.Width = R_SplitWidth * R_SplitRatio
        PicFloor.Height = R_SplitHeight * R_SplitRatio
        PicFloor.SizeMode = PictureBoxSizeMode.Zoom
        FloorImage_Center()

        'アイコン再配置
        FloorIcon_Disp("OFF", 0, 0)

        PicFloor.Show()
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Loads another diagram by tearing down the current icon boxes, rebuilding the scaling list
    ''' and creating a fresh set of icon boxes before drawing. A blank name or a pending icon move
    ''' leaves everything unchanged. The name "root" in any letter case maps to R_RootDiagramName.
    ''' </summary>
    Private Sub Floor_Change(ByVal floorImageName As String, Optional ByVal mode As String = "")
        If floorImageName.Trim = "" Then
            'アイコン種別となっていない
            Exit Sub
        End If
        Dim retMsg As String = ""
        If IsInputWaiting(retMsg, True) Then
            Exit Sub
        End If
        ' Held "On" for the whole load and reset only at the end, so the scaling combo handler
        ' ignores the changes made in between.
        FLoad_sw = "On"
        If floorImageName.ToLower = "root" Then
            R_ParaDiagramName = R_RootDiagramName

        Else
            R_ParaDiagramName = floorImageName
        End If

        Cursor.Current = Cursors.WaitCursor

        PicFloor.Image = Nothing
        PicFloor.Hide()

        Dim iCnt As Integer
        ' Uses the Icon_Count left by the previous floor. The range is inclusive, so Icon_Count+1
        ' slots are checked.
        For iCnt = 0 To Icon_Count
            If PictureBox_DevArrange(iCnt) IsNot Nothing Then
                PicFloor.Controls.Remove(PictureBox_DevArrange(iCnt))
                PictureBox_DevArrange(iCnt) = Nothing
            End If
        Next

        '表示倍率コンボボックス
        Cmb_DispScaling.Items.Clear()
        ' Twenty entries are produced: iCnt*10+10 gives 10% up to 200%.
        For iCnt = 0 To 19
            Cmb_DispScaling.Items.Add(Trim(iCnt * 10 + 10) + "%")
        Next
        Cmb_DispScaling.Text = "100%"


        Me.SuspendLayout()

        '建屋図名
        Dim FileName As String = R_ParaDiagramName
        Dim InputFileDirectory As String = SysIni_BasePath & SysIni_JpegInputDir

        Dim PathName() As String, maxDir, WkCount As Integer

        'パス分解
        PathName = R_ParaDiagramName.Split("\")
        maxDir = PathName.Length
        R_SplitName = PathName(maxDir - 1)

        '建屋に登録されているアイコン数（削除含む）を取得
        WkCount = IconCount_Floor(R_SplitName)
        ' Icon_Count takes the floor's icon count only when that count does not exceed Dev_Count.
        ' Otherwise it keeps its earlier value.
        If Dev_Count >= WkCount Then
            'レコード数が少ない
            Icon_Count = WkCount
        End If

        ' Creates Icon_Count+1 boxes, all hidden until FloorIcon_Disp positions them. Each gets
        ' the click and drag handlers that drive icon moving.
        For iCnt = 0 To Icon_Count
            PictureBox_DevArrange(iCnt) = New PictureBox()
            PictureBox_DevArrange(iCnt).Name = "PictureBox" & Trim(iCnt)
            PictureBox_DevArrange(iCnt).Visible = False

            AddHandler PictureBox_DevArrange(iCnt).MouseClick, AddressOf Icon_MouseClick
            AddHandler PictureBox_DevArrange(iCnt).MouseDown, AddressOf Icon_MouseDown
            AddHandler PictureBox_DevArrange(iCnt).MouseMove, AddressOf Icon_MouseMove
            AddHandler PictureBox_DevArrange(iCnt).MouseUp, AddressOf Icon_MouseUp
        Next

        ' Added between SuspendLayout and ResumeLayout, so the form lays out once rather than once
        ' per box.
        Me.Controls.AddRange(PictureBox_DevArrange)

        Me.ResumeLayout()

        Cmb_DeviceChange.Text = "全アイコン"
        R_DeviceChange = ""

        ' PicFloor is sized to fill PnlBase before FloorImage_Disp draws into it.
        PicFloor.Height = PnlBase.Height
        PicFloor.Width = PnlBase.Width

        '建屋図配置
        FloorImage_Disp(FileName, mode)
        'アイコン配置
        FloorIcon_Disp("", 0, 0)

        ' BtnRoot returns to the root diagram, so it and BtnPrint are hidden while the root itself
        ' is shown.
        If R_ParaDiagramName = R_RootDiagramName Then
            'rootならボタンを非表示
            BtnRoot.Hide()
            BtnPrint.Hide()
        Else
            BtnRoot.Show()
            BtnPrint.Show()
        End If

        FLoad_sw = "Off"

        PicFloor.Show()
        Cursor.Current = Cursors.Default

    End Sub
    Private Sub Haichi_FloorPreview(ByVal floorImageName As String)

    End Sub
    ''' <summary>
    ''' Places PicFloor at the origin of its container.
    ''' </summary>
    Private Sub FloorImage_Center()
        PicFloor.Left = 0
        PicFloor.Top = 0
    End Sub


#End Region

#Region "フロボタン"

    ''' <summary>
    ''' A left click toggles admin mode. A right click is handled by the MouseDown handler below.
    ''' </summary>
    Private Sub BtnSysMenu_Click(sender As Object, e As EventArgs) Handles BtnSysMenu.Click
        ChangeAdminMode()
    End Sub

    Private Sub BtnSysMenu_MouseDown(sender As Object, e As MouseEventArgs) Handles BtnSysMenu.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then

            ' MenuPhone is cleared and refilled on each right-click, so the same menu object
            ' serves both BtnSysMenu and BtnFloor with different items.
            MenuPhone.Items.Clear()
            MenuPhone.Items.Add("管理者パスワード変更")
            MenuPhone.Show(Cursor.Position)

        End If
    End Sub

    ''' <summary>
    ''' Runs on the form's thread because the watcher's SynchronizingObject is this form. Only a
    ''' Changed event acts: it closes the current contact list window and opens a new
    ''' PhoneContactList for R_UserCode, so it shows the written data. Created and Deleted events
    ''' only log.
    ''' </summary>
    Private Sub watcher_Changed(source As Object, e As FileSystemEventArgs)

        Select Case e.ChangeType
            Case WatcherChangeTypes.Changed
                Console.WriteLine("ファイル 「" & e.FullPath & "」が変更されました。")
                ' A message box may be up (the licence check writes the database): Mono leaves a disabled form open on Close.
                If MainProc.cPhoneContactList IsNot Nothing Then MainProc.cPhoneContactList.Enabled = True
                MainProc.cPhoneContactList?.Close()
                MainProc.cPhoneContactList = New PhoneContactList(R_UserCode)
                MainProc.cPhoneContactList.Show()
            Case WatcherChangeTypes.Created
                Console.WriteLine("ファイル 「" & e.FullPath & "」が作成されました。")
            Case WatcherChangeTypes.Deleted
                Console.WriteLine("ファイル 「" & e.FullPath & "」が削除されました。")

        End Select

    End Sub
    ''' <summary>
    ''' Renames are only logged. No window is reopened.
    ''' </summary>
    Private Sub watcher_Renamed(source As Object, e As RenamedEventArgs)
        Console.WriteLine("ファイル 「" & e.FullPath & "」の名前が変更されました。")
    End Sub

    ''' <summary>
    ''' Keeps a single contact window. If none exists, one is created. Otherwise it is restored from
    ''' minimized, and TopMost is set True and then False to bring it to the front without pinning
    ''' it there. Any exception from touching the existing window is ignored.
    ''' </summary>
    Private Sub BtnContact_Click(sender As Object, e As EventArgs) Handles BtnContact.Click
        If MainProc.cPhoneContact Is Nothing Then
            '子画面の初期処理
            MainProc.cPhoneContact = New PhoneContact
            MainProc.cPhoneContact.Show()
        Else
            Try
                If MainProc.cPhoneContact.WindowState = FormWindowState.Minimized Then
                    MainProc.cPhoneContact.WindowState = FormWindowState.Normal
                End If
                MainProc.cPhoneContact.TopMost = True
                MainProc.cPhoneContact.TopMost = False
            Catch ex As Exception
            End Try
        End If

    End Sub

    Private Sub BtnFloor_Click(sender As Object, e As EventArgs) Handles BtnFloor.Click
        Dim retMsg As String = ""
        If IsInputWaiting(retMsg, True) Then
            Exit Sub
        End If
        ' PnlBase visibility tells which view is current, so each click flips to the other view.
        If PnlBase.Visible Then
            'リスト画面表示
            PanelSw_Body("List")
        Else
            'フロア画面表示
            PanelSw_Body("Floor")
        End If
    End Sub

    Private Sub BtnFloor_MouseDown(sender As Object, e As MouseEventArgs) Handles BtnFloor.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then

            MenuPhone.Items.Clear()
            MenuPhone.Items.Add("ボタン非表示")
            MenuPhone.Show(Cursor.Position)

        End If
    End Sub
    ''' <summary>
    ''' Toggles admin mode. Leaving hides the admin panels, restores the normal buttons, closes the
    ''' icon search window and stops the database watcher. Entering needs an "OK" reply from
    ''' InputUserPass. In both directions the grid is then rebuilt, the open child windows are told
    ''' the new mode, and the licence is checked once per form instance.
    ''' </summary>
    Private Sub ChangeAdminMode()
        Dim menuName As String
        Dim retMsg As String = ""
        If IsInputWaiting(retMsg, True) Then
            Exit Sub
        End If

        PnlFilter.Hide()    '表示中のフィルターパネルがあれば閉じる
        If IsAdminMode Then
            IsAdminMode = False
            PnlSysMenu.Hide()
            PnlLinkSet.Hide()
            BtnContactList.Hide()
            BtnContact.Show()
            ' PnlButton comes back only in the list view, matching PanelSw_Body, which hides it in
            ' the floor view for normal users.
            If Not PnlBase.Visible Then
                PnlButton.Show()
            End If

            menuName = "管理者メニュー"

            MainProc.cPhoneIconSearch?.Close()

            Me.BackColor = Color.WhiteSmoke

            ' The watcher is set to Nothing after disposal so the next entry into admin mode
            ' creates a new one.
            If R_DbWatchEnabeld Then
                watcher.EnableRaisingEvents = False
                watcher.Dispose()
                watcher = Nothing

                Console.WriteLine("監視を終了しました。")
            End If
        Else
            '管理者パスワードの入力
            Dim retUser As String = InputUserPass("利用者情報を入力してください。", "利用者認証", Me.Right - 460 - 10, Me.Top + PnlNameList.Top + 35, "", "")
            ' "NG" means the prompt was cancelled, and the mode stays unchanged.
            If retUser = "NG" Then
                '一覧操作をキャンセルし、終了
                Exit Sub
            End If

            If retUser <> "OK" Then
                '管理者パスワードの入力以外の入力があった場合、終了
                Dim arrRet() As String = retUser.Split("|")
                Dim retKbn As String = arrRet(0)
                ' A department manager's reply is "Depart|password|name|configNo" and needs at least
                ' four parts. It opens the list editor and stays in normal mode.
                If retKbn = "Depart" AndAlso arrRet.Length >= 4 Then
                    '部署管理者の場合、利用者の修正処理へ
                    Dim departPass As String = arrRet(1)
                    Dim departName As String = arrRet(2)
                    Dim configNo As String = arrRet(3)

                    MainProc.cPhoneRecListEdit?.Close()
                    MainProc.cPhoneRecListEdit = New PhoneRecListEdit("Depart", R_UserCode, departPass, departName, configNo, "", "")
                    MainProc.cPhoneRecListEdit.Show()
                End If
                Exit Sub
            End If

            IsAdminMode = True
            ' Flg_UseAdminMode only records that admin mode was entered. The leaving branch above
            ' does not clear it.
            Flg_UseAdminMode = True

            PnlButton.Hide()
            BtnContact.Hide()
            BtnContactList.Show()
            PnlSysMenu.Show()

            menuName = "一般メニューに戻す"

            ' The contact list is opened only if no instance exists, so an open one keeps its
            ' state.
            If MainProc.cPhoneContactList Is Nothing Then
                '子画面の初期処理
                MainProc.cPhoneContactList = New PhoneContactList(R_UserCode)
                MainProc.cPhoneContactList.Show()
            End If

            Me.BackColor = Color.FromName(R_meBackColor)

            If R_DbWatchEnabeld Then
                If watcher IsNot Nothing Then Exit Sub

                watcher = New System.IO.FileSystemWatcher()
                Dim classCmn As New ClassCommon()
                Dim mdbPath As String = classCmn.GetDefault("MdbPath")
                Dim mdbFileName As String = classCmn.GetDefault("MdbName")

                ' Backslashes from the stored path are swapped for the platform separator, so the
                ' path also resolves where "/" is the separator.
                watcher.Path = mdbPath.Replace("\", IO.Path.DirectorySeparatorChar)
                ' Only writes count: a read of the database (as the reopened contact list does) raises no Changed.
                watcher.NotifyFilter =
                        (System.IO.NotifyFilters.LastWrite Or
                         System.IO.NotifyFilters.FileName Or System.IO.NotifyFilters.DirectoryName)
                ' The filter limits events to the one database file named by the "MdbName"
                ' default.
                watcher.Filter = mdbFileName
                '変更があったらwatcher_Changedが実行されるようにする
                watcher.SynchronizingObject = Me
                AddHandler watcher.Changed, AddressOf watcher_Changed
                AddHandler watcher.Created, AddressOf watcher_Changed
                AddHandler watcher.Deleted, AddressOf watcher_Changed
                AddHandler watcher.Renamed, AddressOf watcher_Renamed

                '監視を開始する
                watcher.EnableRaisingEvents = True

                Console.WriteLine("監視を開始しました。")
            End If
        End If
        ' The tooltip names the action the next click will perform, not the current mode.
        ToolTipBtn.SetToolTip(BtnSysMenu, menuName)

        ' Runs after either switch, so the configured names, grid layout and filters are rebuilt
        ' for the new mode before the records are shown again.
        Select_Config_PhoneName()
        MeisaiGrid_Init()
        Filter_Init()

        PhoneRec_Redisp()
        ' Each open child window gets the new mode as 1 for admin and 0 for normal. The ?. skips
        ' windows that are not open.
        MainProc.cPhonePersonal?.NotifyProcess(Me.Name, "AdminMode", If(IsAdminMode, 1, 0), "")
        MainProc.cPhoneSpecial?.NotifyProcess(Me.Name, "AdminMode", If(IsAdminMode, 1, 0), "")
        MainProc.cPhoneDisp?.NotifyProcess(Me.Name, "AdminMode", If(IsAdminMode, 1, 0), "")
        MainProc.cPhoneExport?.NotifyProcess(Me.Name, "AdminMode", If(IsAdminMode, 1, 0), "")
        MainProc.cPhoneChangeDisp?.NotifyProcess(Me.Name, "AdminMode", If(IsAdminMode, 1, 0), "")

        ' The check runs once. A result of 2 closes this form, and IsCheckedLicense is set either
        ' way, so later toggles skip it.
        If Not IsCheckedLicense Then
            Dim chkRet As Integer = CheckLicense()
            If chkRet = 2 Then
                Me.Close()
            End If
            IsCheckedLicense = True
        End If

    End Sub
#End Region

#Region "画面切り替え"
    ''' <summary>
    ''' Accepts "List", "Floor", "FloorOnly" and "FloorLoad" and ignores anything else. The floor
    ''' views load the floor the first time by calling back with "FloorLoad", which sets
    ''' Flg_FloorShown and returns early. The three display modes end by labelling BtnFloor with the
    ''' view it would switch to.
    ''' </summary>
    Private Sub PanelSw_Body(ByVal mode As String)
        Dim toolMsg As String = ""
        Dim btnImageDir As String = PhoneKeySearchConfig.M90_yobi10.Trim
        ' Makes sure the directory ends in "\", e.g. "img" becomes "img\", so adding the image
        ' file name below forms a valid path.
        If Not btnImageDir.EndsWith("\") Then
            btnImageDir = btnImageDir & "\"
        End If
        PnlFilter.Hide()    '表示中のフィルターパネルがあれば閉じる

        Select Case mode
            Case "List"
                ' Ini_FloorOnly is 1 only in the floor-only layout and 0 in the other two.
                Ini_FloorOnly = 0
                Me.BtnChangeDisp.Show()
                If IsAdminMode Then
                    PnlSysMenu.Show()
                Else
                    PnlButton.Show()
                End If
                PnlButton2.Show()
                BtnExcelOutput.Show()
                PnlBase.Hide()
                PnlLinkSet.Hide()
                PnlNameList.Show()

                BtnPersonal.Show()

                LblUser.Show()
                If SysIni_BtnSpecial = "1" Then
                    BtnSpecial.Show()
                End If

                toolMsg = "建屋"
                Button_SetImage(BtnFloor, btnImageDir & PhoneKeySearchConfig.M90_yobi17, "建屋")
            Case "Floor"
                If Not Flg_FloorShown Then
                    PanelSw_Body("FloorLoad")
                End If
                Ini_FloorOnly = 0
                Me.BtnChangeDisp.Show()
                If IsAdminMode Then
                    PnlSysMenu.Show()
                Else
                    ' For normal users the floor view hides PnlButton. Admins keep PnlSysMenu
                    ' instead.
                    PnlButton.Hide()
                End If
                PnlButton2.Show()
                BtnExcelOutput.Show()
                PnlNameList.Hide()
                PnlBase.Show()
                BtnPersonal.Show()

                LblUser.Show()
                If SysIni_BtnSpecial = "1" Then
                    BtnSpecial.Show()
                End If

                toolMsg = "50音"
                Button_SetImage(BtnFloor, btnImageDir & PhoneKeySearchConfig.M90_yobi21, "50音")
            ' Strips the view down to the floor alone: navigation, Excel, personal and special
            ' buttons and the user label are all hidden, and the background is forced to
            ' WhiteSmoke.
            Case "FloorOnly"
                If Not Flg_FloorShown Then
                    PanelSw_Body("FloorLoad")
                End If
                Ini_FloorOnly = 1
                Me.BtnChangeDisp.Hide()
                PnlButton.Hide()
                PnlSysMenu.Hide()
                PnlButton2.Hide()
                BtnExcelOutput.Hide()
                PnlNameList.Hide()
                PnlBase.Show()

                BtnPersonal.Hide()

                LblUser.Hide()
                BtnSpecial.Hide()

                toolMsg = "50音"
                Button_SetImage(BtnFloor, btnImageDir & PhoneKeySearchConfig.M90_yobi21, "50音")
                Me.BackColor = Color.WhiteSmoke
            Case "FloorLoad"
                PicFloor.Show()
                ' Loads the floor from FloorImageFile. Flg_FloorShown keeps this from repeating on
                ' later switches.
                Floor_Load("", "", FloorImageFile, "")

                Flg_FloorShown = True
                Exit Sub
            Case Else
                Exit Sub
        End Select

        ' An empty button text means the button shows only an image, so the label goes into the
        ' tooltip instead.
        If BtnFloor.Text = "" Then
            ToolTipBtn.SetToolTip(BtnFloor, toolMsg)
        Else
            BtnFloor.Text = toolMsg
        End If
    End Sub
#End Region


    ''' <summary>
    ''' Each occupation box unchecks "all" and filters again, but only while CheckedChangedEnabel is
    ''' set. ChkAllOccupation clears it before unchecking these boxes, so they don't each start a
    ''' filter.
    ''' </summary>
    Private Sub ChkComedical_CheckedChanged(sender As Object, e As EventArgs) Handles ChkComedical.CheckedChanged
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
    ''' <summary>
    ''' These two filter again on every change, with no CheckedChangedEnabel guard.
    ''' </summary>
    Private Sub ChkExtension_CheckedChanged(sender As Object, e As EventArgs)
        PhoneRec_Filter()
    End Sub
    Private Sub ChkOutsideLine_CheckedChanged(sender As Object, e As EventArgs)
        PhoneRec_Filter()
    End Sub

#Region "詳細入力用画面"
    ''' <summary>
    ''' Normal users must pass a password prompt first. Any previous detail window is closed and a
    ''' new one opened in the given mode. For any mode but "Add", the record key comes from the
    ''' row's record index. Closing the window calls Phone_DetailInputClose.
    ''' </summary>
    Private Sub Phone_DetailInputStart(ByVal rowIndex As Integer, Optional ByVal mode As String = "Upd")

        If IsAdminMode = False Then
            If Not InputPassword("詳細入力用のパスワードを入力してください。", "パスワード認証", -1, -1, "", "") Then
                Exit Sub
            End If
        End If

        Cursor.Current = Cursors.WaitCursor
        MainProc.cPhoneDetail?.Close()
        MainProc.cPhoneDetail = New PhoneDetail(mode, R_UserCode, "", "")

        Dim recordIdx As Integer = 0
        Select Case mode
            Case "Add"
            Case Else
                ' The hidden column at COL_HeadCnt + PhoneCols + COL_RecIdx holds the index into
                ' PhoneRec, e.g. a cell value "12" selects PhoneRec(12).
                recordIdx = Val(GridPhone.Item(COL_HeadCnt + PhoneCols + COL_RecIdx, rowIndex).Value)
                MainProc.cPhoneDetail.TargetPhone = PhoneRec(recordIdx).M01_RecordKey
        End Select


        AddHandler MainProc.cPhoneDetail.FormClosed, AddressOf Phone_DetailInputClose
        MainProc.cPhoneDetail.Show()
        Cursor.Current = Cursors.Default
    End Sub
#End Region

#Region "施設電話帳問い合わせ票入力用画面"
    ''' <summary>
    ''' Same guard and index lookup as the detail window, but opens PhoneRecEdit for the row's
    ''' record key. Closing it calls PhoneRecEditClose.
    ''' </summary>
    Private Sub Phone_RecordEditStart(rowIndex As Integer)
        If IsAdminMode = False Then
            If Not InputPassword("全項目入力用のパスワードを入力してください。", "パスワード認証", -1, -1, "", "") Then
                Exit Sub
            End If
        End If

        Cursor.Current = Cursors.WaitCursor

        Dim strRecordKey As String = ""
        Dim recordIdx As Integer = 0
        recordIdx = Val(GridPhone.Item(COL_HeadCnt + PhoneCols + COL_RecIdx, rowIndex).Value)
        strRecordKey = PhoneRec(recordIdx).M01_RecordKey

        MainProc.cPhoneRecEdit?.Close()
        MainProc.cPhoneRecEdit = New PhoneRecEdit(strRecordKey, R_UserCode)

        AddHandler MainProc.cPhoneRecEdit.FormClosed, AddressOf PhoneRecEditClose
        MainProc.cPhoneRecEdit.Show()

        Cursor.Current = Cursors.Default
    End Sub
#End Region

    Private Sub Phone_DetailInputClose(sender As Object, e As FormClosedEventArgs)
        ' The cast holds because this handler is attached only to PhoneDetail windows.
        Dim frm As PhoneDetail = sender
        Dim resultMode As String = frm.ResultMode
        Dim targetPhone As String = frm.TargetPhone
        ' Only the "Update", "Add" and "Delete" results refresh the grid and highlight the
        ' returned record. Any other result leaves the grid as it is.
        Select Case resultMode
            Case "Update", "Add", "Delete"
                PhoneRec_Redisp()
                PhoneRec_Hilight(targetPhone)
        End Select
    End Sub

    Private Sub BtnRoot_Click(sender As Object, e As EventArgs) Handles BtnRoot.Click
        Floor_Change("root")
    End Sub
    ''' <summary>
    ''' Fills the tab name arrays from "P01" name-master records, starting from four default names.
    ''' "スペシャル" uses AdminPassword as the key, and every other mode uses R_UserCode. A code equal to
    ''' the key sets tab 0, and "key:n" sets tab n-1, e.g. "U1:3" sets index 2. Blank short names
    ''' keep the default. Exceptions are swallowed, leaving whatever was filled so far.
    ''' </summary>
    Private Sub PersonalList_TabNameLoad(Optional ByVal mode As String = "")
        Dim className As New DevClassLib.ClassName()

        Try
            Dim tabName As String
            Select Case mode
                Case "スペシャル"
                    SpecialTabName = {"共用1", "共用2", "共用3", "共用4"}
                    SpecialTabName_Cnt = SpecialTabName.Length

                    Dim strKey As String = AdminPassword
                    ' With an empty key, the four defaults and a count of 4 remain.
                    If strKey.Trim = "" Then
                        Exit Sub
                    End If

                    className.KeyD_Name.M09_namedivision = "P01"
                    className.KeyD_Name.M09_namecode = strKey
                    If className.NameSelect(DevClassLib.ClassName.ComboType.IndexNo_C14) = "OK" Then
                        For iCnt As Integer = 0 To className.GetRecordCount - 1 Step 1
                            Dim strGetData As String = className.Get_Back_Name(iCnt).M09_namecode

                            Dim listNo As Integer
                            If strGetData = strKey Then
                                listNo = 0
                            Else
                                ' A code not starting with the key is left unchanged by Replace,
                                ' and Val reads any leading digits. A result outside 0 to
                                ' MAX_TabCount-1 is skipped by the check below.
                                listNo = Val(strGetData.Replace(strKey & ":", "")) - 1
                            End If

                            If listNo >= 0 AndAlso listNo < MAX_TabCount Then
                                If listNo >= SpecialTabName.Length Then
                                    ' Grows the array to listNo+1 entries while keeping its
                                    ' contents. Slots in between stay Nothing unless other records
                                    ' fill them, e.g. listNo 6 on a four-name array leaves indices
                                    ' 4 and 5 empty.
                                    ReDim Preserve SpecialTabName(listNo)
                                End If

                                tabName = className.Get_Back_Name(iCnt).M09_shortname1.Trim

                                If tabName <> "" Then
                                    SpecialTabName(listNo) = tabName
                                End If
                            End If
                        Next
                        ' The count follows the array length, including any grown slots.
                        SpecialTabName_Cnt = SpecialTabName.Length
                    End If

                Case Else
                    PersonalTabName = {"電話帳1", "電話帳2", "電話帳3", "電話帳4"}
                    PersonalTabName_Cnt = PersonalTabName.Length
                    className.KeyD_Name.M09_namedivision = "P01"
                    className.KeyD_Name.M09_namecode = R_UserCode
                    If className.NameSelect(DevClassLib.ClassName.ComboType.IndexNo_C14) = "OK" Then
                        For iCnt As Integer = 0 To className.GetRecordCount - 1 Step 1
                            Dim strGetData As String = className.Get_Back_Name(iCnt).M09_namecode

                            Dim listNo As Integer
                            If strGetData = R_UserCode Then
                                listNo = 0
                            Else
                                listNo = Val(strGetData.Replace(R_UserCode & ":", "")) - 1
                            End If

                            If listNo >= 0 AndAlso listNo < MAX_TabCount Then
                                If listNo >= PersonalTabName.Length Then
                                    ReDim Preserve PersonalTabName(listNo)
                                End If

                                tabName = className.Get_Back_Name(iCnt).M09_shortname1.Trim

                                If tabName <> "" Then
                                    PersonalTabName(listNo) = tabName
                                End If
                            End If
                        Next
                        PersonalTabName_Cnt = PersonalTabName.Length
                    End If

            End Select
        Catch ex As Exception
        End Try
    End Sub
#Region "Excel出力"
    Private Sub BtnExcelOutput_Click(sender As Object, e As EventArgs) Handles BtnExcelOutput.Click

        ' The dialog opens at the cursor, pulled back so a 480 by 260 area stays within the form's
        ' right and bottom edges.
        Dim frmX As Integer = Cursor.Position.X
        Dim frmY As Integer = Cursor.Position.Y
        If frmX + 480 > Me.Right Then
            frmX = Me.Right - 480
        End If
        If frmY + 260 > Me.Bottom Then
            frmY = Me.Bottom - 260
        End If

        Dim formExcel As New SelectDialog("Excel出力を行います。処理方法を選択してください。", "出力モード選択", "即時出力", "詳細設定画面", "一覧イメージをそのまま出力します。", "プレビュー画面を見ながら詳細設定ができます。", frmX, frmY, "", "")
        formExcel.ShowDialog()
        Dim ret As Integer = formExcel.ResultNo
        Dim retKbn As String = formExcel.Result
        formExcel.Dispose()

        ' ResultNo 0 does nothing, 1 writes the filtered grid at once, and any other value opens
        ' PhoneExport with the current tab index and name.
        Select Case ret
            Case 0
            Case 1
                'そのまま出力
                ExcelOutput("Filter")
            Case Else
                '設定画面へ

                '再表示の前に、現在の入力内容を一旦メモり
                MainProc.cPhoneExport?.Close()
                Dim initFromIdx As String = TabName.SelectedIndex
                Dim initTabName As String = PhoneTabName
                MainProc.cPhoneExport = New PhoneExport("50音", R_UserCode, initFromIdx, initTabName)
                MainProc.cPhoneExport.Show()

        End Select
    End Sub
    ''' <summary>
    ''' Writes the grid to Excel on a sheet named after the selected tab. An empty grid only shows a
    ''' message. In "Filter" mode the visible rows are first copied into a temporary grid with the
    ''' same column count, widths and headers, so rows hidden by filtering are not written.
    ''' </summary>
    Private Sub ExcelOutput(Optional ByVal mode As String = "")
        Dim OutputMode As String = "電話帳"
        Dim OutputEndCol As String = "DeleteEndCol"
        Dim OutputStartRow As String = "2"

        If GridPhone.RowCount = 0 Then
            MessageBox.Show("出力データがありません。", "Excel出力", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        Dim strDir As String = ""
        Dim tabSheet As String = TabName.TabPages(TabName.SelectedIndex).Text
        Dim clsOutput As New ClassOutput

        'タイトル行（行位置）
        Dim stitle_Row As Integer = 2
        Dim sTitleText As String = ""     'タイトル文字

        Dim dgWk As New DataGridView()
        If mode = "Filter" Then
            '非表示行を削除してデータグリッドに格納
            With dgWk
                .Columns.Clear()
                .Rows.Clear()
                ' Without a new-row placeholder, RowCount counts only data rows.
                .AllowUserToAddRows = False   ' 行追加を不可に
                .ColumnCount = GridPhone.ColumnCount
                For j As Integer = 0 To .ColumnCount - 1
                    .Columns(j).Width = GridPhone.Columns(j).Width
                    .Columns(j).HeaderText = GridPhone.Columns(j).HeaderText
                Next
                ' The copy is first sized to every source row, then trimmed to the rows actually
                ' copied, e.g. 10 rows with 3 hidden leave 7.
                .RowCount = GridPhone.RowCount
                Dim outRowCnt As Integer = 0
                For i As Integer = 0 To GridPhone.RowCount - 1
                    If GridPhone.Rows(i).Visible Then
                        For j As Integer = 0 To .ColumnCount - 1
                            .Rows(outRowCnt).Cells(j).Value = GridPhone.Rows(i).Cells(j).Value
                        Next
                        outRowCnt += 1
                    End If
                Next
                .RowCount = outRowCnt
            End With
        End If
        '電話一覧　エクセル出力
        clsOutput.Excel_Output("DataOutput", MeisaiGrid_FontName, Convert.ToInt32(MeisaiGrid_FontSize), If(mode = "Filter", dgWk, GridPhone), stitle_Row, OutputMode, tabSheet, strDir, HyperLinkTargetCols,
                               sTitleText, OutputEndCol, OutputStartRow, "")
    End Sub

#End Region

    Private Sub ChkAllOccupation_CheckedChanged(sender As Object, e As EventArgs) Handles ChkAllOccupation.CheckedChanged
        ' Acts only after the form is shown, only when the box becomes checked, and only when not
        ' already suppressed. Unchecking "all" does nothing.
        If Flg_Shown AndAlso ChkAllOccupation.Checked AndAlso CheckedChangedEnabel Then
            ' Suppression stops each cleared box's handler from unchecking "all" and filtering
            ' again, so the filter runs once.
            CheckedChangedEnabel = False
            ChkDoctor.Checked = False
            ChkNurse.Checked = False
            ChkComedical.Checked = False
            ChkOfficework.Checked = False
            CheckedChangedEnabel = True
            PhoneRec_Filter()
        End If
    End Sub

    ''' <summary>
    ''' Pos is 1-based and colIdx 0-based, so column 2 matches Pos 3. A column with no entry exits
    ''' before any password prompt. Any previous name editor is closed and disposed before a new one
    ''' opens. Exceptions are swallowed.
    ''' </summary>
    Private Sub ChangeColName(colIdx As Integer)
        Try
            Dim findIdx As Integer = -1
            For i As Integer = 0 To PhoneName_Cnt - 1
                If PhoneName(i).Pos = colIdx + 1 Then
                    '該当項目を探す
                    findIdx = i
                    Exit For
                End If
            Next
            If findIdx = -1 Then
                '見つからない場合、終了
                Exit Sub
            End If

            'パスワード入力
            If IsAdminMode = False Then
                If Not InputPassword("項目名変更用のパスワードを入力してください。", "パスワード認証", -1, -1, "", "") Then
                    Exit Sub
                End If
            End If

            If MainProc.cPhoneNameEdit IsNot Nothing Then
                MainProc.cPhoneNameEdit.Close()
                MainProc.cPhoneNameEdit.Dispose()
            End If
            MainProc.cPhoneNameEdit = New PhoneNameEdit(R_UserCode)

            AddHandler MainProc.cPhoneNameEdit.FormClosed, AddressOf PhoneNameEditClose
            MainProc.cPhoneNameEdit.Show()
        Catch ex As Exception
        End Try
    End Sub

End Class
