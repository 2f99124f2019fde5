' Runs the start-up sequence of the phone-directory search form. Me_Load reads a default ini file,
' shows a splash form, restores saved screen settings into Ini_Other, resolves the user code and
' tests the database connection. It then builds the form from the stored configuration and applies
' the ini settings. Me_Shown closes the splash and opens the first view. Ini_Other is a
' "|"-separated settings string that GetSplitData reads by key, and Load_IniSetting must run
' before the Ini_FloorOnly checks in both event handlers because it sets that flag.
Imports System.Data.SqlClient
Imports DevClassLib
Imports System.IO
Imports System.Windows
Imports ADODB

Partial Public Class PhoneKeySearch
	Inherits System.Windows.Forms.Form

	'☆☆☆☆☆☆☆☆☆☆☆☆☆☆☆☆☆☆☆☆☆☆☆☆☆
	'院内電話帳
	'Application.StartupPath 実行ファイルのあるディレクトリ
	'☆☆☆☆☆☆☆☆☆☆☆☆☆☆☆☆☆☆☆☆☆☆☆☆☆

#Region " Ver.2.0 機能追加 "
	'・グリッドの表示順項目の追加　
	'・ボタン表示　・・・　医師、その他の追加

	'・Ini設定項目追加　・・・　フォルダPath
#End Region

#Region " Ver.1.0 "
	'・サーバーの検索 （名前、電話番号）
	'・自動Backup
	'　三世代保存　Backup_P、Backup_P_1、Backup_P_2　＜＜＜　Backup_P_Gen　＞＞＞
	'　起動時にBackupファイルは全て処理する。
	'　電話帳は更新ある毎にBackup_Pに保存する。
	'　それ以外は１日１度、当日１番目の起動時にBackupする
	'　以降起動ではBackupはされない

	'・履歴ファイル
	'　三世代保存　Journal_P、Journal_P_1、Journal_P_2　＜＜＜　Journal_P_Gen　＞＞＞
	'　電話帳更新（インポートも）処理に更新日時、更新パソコン名、更新者、更新前内容を記録

	'Impするとキーが重複したら、更新しちゃう！！！
	'レコード種別　"IMP"に索引キー明細を、オリジナルフィールド値を
	'「リクエストID」にキー項目値を保存する。　　キー項目は、区切り文字長。

#End Region

	''' <summary>
	''' These captions fill CmbLinkDiv in Frm_InitialConfig, and their order there sets each item's
	''' index.
	''' </summary>
	Private Const LNKDIV_フロア内検索 As String = "フロア内検索"
	Private Const LNKDIV_フロア部門検索 As String = "フロア内検索(部門)"
	Private Const LNKDIV_フロア部門電話種別検索 As String = "フロア内検索(電話種別)"
	Private Const LNKDIV_フロア職種検索 As String = "フロア内検索(職種)"
	Private Const LNKDIV_電話種別検索 As String = "電話種別検索"
	Private Const LNKDIV_パーソナル As String = "パーソナル表示"
	Private Const LNKDIV_フロア切替 As String = "フロア切替"
	Private Const LNKDIV_Excel表示 As String = "Excel表示"
	Private Const LNKDIV_その他 As String = "その他の検索"

	Private Sub Me_Load(sender As Object, e As EventArgs) Handles MyBase.Load
		Init_Version()
		MainProc.cPhoneKeySearch = Me

		' Both forms of the command line are kept, and GetCommandLineOption scans
		' R_CommandLineArgs.
		R_CommandLine = Environment.CommandLine
		R_CommandLineArgs = System.Environment.GetCommandLineArgs

		Dim ClsCmn As New ClassCommon

		'デフォルト設定は、現在の起動場所から　4階層上のフォルダ（Dev）にあり
		'「DEFAULT_P.ini」を優先して読み込む
		Dim Ini As String = "..\..\..\..\DEFAULT_P.ini"
		' Any result other than "OK" falls back, after the user agrees, to DEFAULT.ini. The
		' relative path resolves against the current working directory.
		If ClsCmn.Get_Defalut_Read(Ini) <> "OK" Then
			If (MessageBox.Show("設定ファイル「" & Ini & "」がありません。DEFAULT.iniを使用して続行しますか？", "設定読込", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes) Then
				Ini = "..\..\..\..\DEFAULT.ini"
				If ClsCmn.Get_Defalut_Read(Ini) <> "OK" Then
					MessageBox.Show("設定ファイル「" & Ini & "」がありません。フォルダ構成を確認してください。", "設定読込", MessageBoxButtons.OK, MessageBoxIcon.Error)
					' Application.Exit only queues the shutdown, so Exit Sub is needed to stop the
					' rest of Load from running.
					Application.Exit()
					Exit Sub
				End If
			Else
				Application.Exit()
				Exit Sub
			End If
		End If

		' The splash covers the slow loading below and is closed in Me_Shown. Setting TopMost to
		' True and then False brings it to the front without pinning it there.
		StartFrm = New PhoneStart()
		StartFrm.Show()
		StartFrm.Refresh()
		StartFrm.TopMost = True
		StartFrm.TopMost = False

		' The size is saved here and restored after All_load so that restoring the layout does not
		' change it. GetConfig later sets the final size from the configuration.
		Dim Wid As Integer = Me.Width
		Dim Hei As Integer = Me.Height

		Dim scrData As String
		Dim Ini2 As String = ""
		scrData = ""
		' All_load returns the saved settings through scrData, and they become Ini_Other.
		ClsCmn.All_load(Me, Nothing, "", Ini2, "", "", 0, 0, 0, 0, 0, 0, scrData)
		Ini_Other = scrData

		SysIni_Title = ClsCmn.GetDefault("Title")
		If SysIni_Title.Trim = "" Then
			SysIni_Title = "電話帳（便利な'電話ちゃん）"
		End If

		SysIni_BtnSpecial = ClsCmn.GetDefault("BtnSpecial")

		Me.Width = Wid
		Me.Height = Hei

		' A position of -1,-1 counts as unset and moves the form to the screen origin.
		If Me.Top = -1 AndAlso Me.Left = -1 Then
			Me.Top = 0
			Me.Left = 0
		End If

		' For "app.exe /u A1" the arguments are app.exe, /u and A1, so this returns "A1". With no
		' /u option it returns "", and the Windows user name is used instead.
		R_UserCode = Me.GetCommandLineOption("/u", 1)
		If R_UserCode = "" Then
			R_UserCode = Environment.UserName
		End If

		Me.Text = SysIni_Title & " - " & R_UserCode
		LblUser.Text = R_UserCode
		ToolTip1.SetToolTip(LblUser, "パーソナルID：" & LblUser.Text & " (クリックで変更)")

		' Startup stops here when the connection test fails.
		If Not CheckDB_Connect() Then
			Flg_NoBackupMessage = True
			Application.Exit()
			Me.Close()
			Exit Sub
		End If

		' Order matters: Frm_InitialConfig resets panels and tabs first, and Button_Load reads
		' values from PhoneKeySearchConfig after GetConfig has run.
		Frm_InitialConfig()
		GetConfig()
		Combo_Load()
		Button_Load()

		If PhoneName_Cnt = 0 Then
			MessageBox.Show("電話帳一覧のマスタ設定(PhoneName)がありません。マスタ内容を確認してください。", "設定エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
		End If

		MeisaiGrid_Init()
		Filter_Init()

		' This sets Ini_FloorOnly and Ini_DispPersonal, which the check below and Me_Shown rely
		' on.
		Load_IniSetting()

		CheckDB()

		' Outside floor-only mode, a DispFloor value of "1" opens the floor panel, and any other
		' value shows the main button panel.
		If Ini_FloorOnly = 0 Then
			Me.PnlButton2.Show()
			If GetSplitData("DispFloor", Ini_Other, "|") = "1" Then
				PanelSw_Body("Floor")
			Else
				Me.PnlButton.Show()
			End If
		End If

		PersonalList_TabNameLoad("")
		PersonalList_TabNameLoad("スペシャル")

		PicFloor.AllowDrop = True
		Me.BackColor = Color.WhiteSmoke
	End Sub

	''' <summary>
	''' Shown fires after Load has finished, so the splash stays visible through the whole load.
	''' </summary>
	Private Sub Me_Shown(sender As Object, e As EventArgs) Handles Me.Shown
		StartFrm.Close()
		StartFrm = Nothing

		Cursor.Current = Cursors.WaitCursor

		'フォーカス設定
		BtnSearch.Focus()
		Me.Refresh()

		Flg_Shown = True
		Flg_NameSubOk = True

		' Floor-only mode takes precedence, so the personal list is not opened when both flags are
		' 1.
		If Ini_FloorOnly = 1 Then
			PanelSw_Body("FloorOnly")
		Else
			If Ini_DispPersonal = 1 Then
				PersonalList_Show("", "")
			End If
		End If
		If Me.Ini_ChangeDispAuto = True Then
			ShowChangeDispAuto()
		End If

		Cursor.Current = Cursors.Default
	End Sub
	Private Sub Init_Version()
		Lbl_ver.Text = "2024/12/11 V03-L12"
	End Sub

	''' <summary>
	''' The connection is opened and closed at once only to prove that it works. The shared cnn,
	''' HiKg and HiKan fields are passed to it.
	''' </summary>
	Private Function CheckDB_Connect() As Boolean
		'DBの設定Open
		Dim ClsDB As New ClassDB
		If Not ClsDB.DB_Connect(cnn, HiKg, HiKan) Then
			Return False
		End If
		ClsDB.DB_Disconnect(cnn)
		Return True
	End Function

	''' <summary>
	''' A missing column only produces a warning, and startup continues.
	''' </summary>
	Private Sub CheckDB()
		Dim ClsPhone As New ClassPhone
		If Not ClsPhone.ExistField("jcode") Then
			MessageBox.Show("電話帳テーブルに「JCode」フィールドが存在しません。データベースを最新化してください。", "電話帳初期化処理", MessageBoxButtons.OK, MessageBoxIcon.Warning)
		End If

		Dim ClsEdit As New ClassMainJournal()
		If Not ClsEdit.ExistField("jnlrecordkey") Then
			MessageBox.Show("電話帳履歴テーブルに「JnlRecordKey」フィールドが存在しません。データベースを最新化してください。", "電話帳初期化処理", MessageBoxButtons.OK, MessageBoxIcon.Warning)
		End If
	End Sub

	''' <summary>
	''' The match ignores case and adds a leading "/" when it is missing. With dataCnt of 0 or less
	''' the option text itself is returned as a presence test. Otherwise the next argument is
	''' returned, and an option in the last position gives "" unless it appears again earlier.
	''' </summary>
	Private Function GetCommandLineOption(ByVal optChar As String, Optional ByVal dataCnt As Integer = 1) As String
		Dim retStr As String = ""
		Dim optC As String = optChar.ToLower.Trim
		If optC.StartsWith("/") = False Then
			optC = "/" & optC
		End If
		' Index 0 is the executable, so an option with a value needs at least three entries.
		If R_CommandLineArgs.Length >= 3 Then	'0固定、2以降オプション指定部分
			For i As Integer = 1 To R_CommandLineArgs.Length - 1 'ファイル名以降を調べる
				If R_CommandLineArgs(i).ToLower.Trim = optC Then
					If dataCnt <= 0 Then
						retStr = R_CommandLineArgs(i).Trim
						Exit For
					Else
						If R_CommandLineArgs.Length > i + 1 Then	'オプションのあと（次）にデータがあるか
							retStr = R_CommandLineArgs(i + 1).Trim
							Exit For
						End If
					End If
				End If
			Next
		End If
		Return retStr
	End Function

	Public Sub Load_IniSetting()
		'TabNamePageを設定する
		Dim CurrentTabPage As String = GetSplitData("KanaIndex", Ini_Other, "|")
		' KanaIndex "3" on a form with 5 tabs selects tab 3. A value of 0 or one out of range
		' leaves the index at -1, as set in Frm_InitialConfig.
		If CurrentTabPage <> "" AndAlso IsNumeric(CurrentTabPage) Then
			Dim Pos As Integer = Val(CurrentTabPage)
			If Pos > 0 And Pos < TabName.TabCount Then
				TabName.SelectedIndex = Pos
				TabName_DispTab(Pos)
			End If
		End If

		'**************************************************
		'起動時の処理　任意の編集

		Dim tempstr As String
		' These flags are only ever raised to 1 here and are never cleared.
		tempstr = GetSplitData("FloorOnly", Ini_Other, "|")
		If tempstr = "1" Then
			Ini_FloorOnly = 1
		End If
		Me.Refresh()

		tempstr = GetSplitData("DispPersonal", Ini_Other, "|")
		If tempstr = "1" Then
			Ini_DispPersonal = 1
		End If

		If Ini_FloorOnly = 0 Then
			Me.PnlNameList.Show()
		End If
		Ini_ChangeDispDate = GetSplitData("ChangeDispDate", Ini_Other, "|")
		' ChangeDispShow becomes True only for the exact string "1".
		Ini_ChangeDispAuto = GetSplitData("ChangeDispShow", Ini_Other, "|") = "1"
	End Sub

	Private Sub Frm_InitialConfig()
		Me.BtnSpecial.Visible = (SysIni_BtnSpecial = "1")
		Me.PnlBase.Hide()
		Me.PnlButton.Hide()
		Me.PnlButton2.Hide()
		Me.PnlNameList.Hide()

		' The caption of the first tab is captured before the selection is cleared.
		PhoneTabName = TabName.TabPages(0).Text
		Me.TabNameSub.Tag = ""
		' An index of -1 leaves no tab selected until Load_IniSetting selects the saved one.
		Me.TabNameSub.SelectedIndex = -1
		Me.TabName.SelectedIndex = -1
		Me.TabNameSub.Hide()

		Me.ChkSearchAnd.Checked = True

		PnlSysMenu.Hide()
		PnlSysMenu.Top = 18
		PnlSysMenu.Left = Me.PnlButton.Left

		Me.BtnOrderGet.Hide()
		Me.BtnOrderGet.Top = BtnOrder.Top
		Me.BtnOrderGet.Left = BtnOrder.Left

		Me.BtnContactList.Hide()
		Me.BtnContactList.Text = "問合せ" & vbCrLf & "一覧"
		Me.BtnContactList.Top = BtnContact.Top
		Me.BtnContactList.Left = BtnContact.Left

		'パネルサイズ変更不能
		Me.PnlLinkSet.Hide()
		Me.PnlLinkSet.Top = Me.BtnRoot.Bottom + 10
		' The panel is kept 10 pixels inside the right edge of PnlBase.
		Me.PnlLinkSet.Left = Me.PnlBase.Width - Me.PnlLinkSet.Width - 10
		Me.PnlLinkSet.Height = 208

		Me.PnlLinkSet3.Top = Me.PnlLinkSet1.Top

		CmbLinkDiv.Items.Clear()
		CmbLinkDiv.Items.AddRange({LNKDIV_フロア内検索, LNKDIV_フロア部門検索, LNKDIV_フロア部門電話種別検索, LNKDIV_フロア職種検索, LNKDIV_電話種別検索, LNKDIV_パーソナル, LNKDIV_フロア切替, LNKDIV_Excel表示, LNKDIV_その他})
		CmbLinkDiv.SelectedIndex = -1

		Dim cc As New ClassCommon

		Dim rtn As String = cc.GetDefault("資料先Path")
		' An empty ini value falls back to the built-in relative folder names.
		Me.SysIni_BasePath = If(rtn = "", "..\..\..\..\", rtn)

		rtn = cc.GetDefault("JpegPath")
		Me.SysIni_JpegInputDir = If(rtn = "", "DevArrangeJpegInput", rtn)

		rtn = cc.GetDefault("XslInPath")
		Me.SysIni_ExceUserDir = If(rtn = "", "DevArrangeExcelInput", rtn)
	End Sub

	Private Sub Combo_Load()

		Call CreateItemList(Me.CmbLinkBuilding, "building", "*")
		Call CreateItemList(Me.CmbLinkFloor, "floor", "*")

		Call CreateItemList(Me.CmbLinkDepart, "depart", "*")
		Call CreateItemList(Me.CmbLinkPhone, "syurui", "*")

	End Sub


	Private Sub Button_Load()
		' A trailing backslash is ensured so that "img" plus a file name becomes "img\name".
		Dim path As String = PhoneKeySearchConfig.M90_yobi10.Trim
		If path.EndsWith("\") = False Then
			path = path & "\"
		End If
		Button_SetImage(Me.BtnSearch, path & PhoneKeySearchConfig.M90_yobi11, "検索")
		Button_SetImage(Me.BtnPersonal, path & PhoneKeySearchConfig.M90_yobi12, "パーソナル")
		Button_SetImage(Me.BtnDoctor, path & PhoneKeySearchConfig.M90_yobi13, "医師")
		Button_SetImage(Me.BtnNurse, path & PhoneKeySearchConfig.M90_yobi14, "看護師")
		Button_SetImage(Me.BtnComedical, path & PhoneKeySearchConfig.M90_yobi15, "コメディカル")
		Button_SetImage(Me.BtnOfficework, path & PhoneKeySearchConfig.M90_yobi16, "事務")
		Button_SetImage(Me.BtnFloor, path & PhoneKeySearchConfig.M90_yobi17, "建屋")
		Button_SetImage(Me.BtnContact, path & PhoneKeySearchConfig.M90_yobi19, "お問い合わせ")
		Button_SetImage(Me.BtnSysMenu, path & PhoneKeySearchConfig.M90_yobi20, "管理者メニュー")
		Button_SetImage(Me.BtnExcelOutput, path & PhoneKeySearchConfig.M90_yobi22, "Excel出力")
		Button_SetImage(Me.BtnImport, path & PhoneKeySearchConfig.M90_yobi23, "Excel取込")
		Button_SetImage(Me.BtnRecListEdit, path & PhoneKeySearchConfig.M90_yobi24, "一覧入力")
		Button_SetImage(Me.BtnNameEdit, path & PhoneKeySearchConfig.M90_yobi25, "列名変更")
		Button_SetImage(Me.BtnContactList, path & PhoneKeySearchConfig.M90_yobi27, "問合せ一覧")
		Button_SetImage(Me.BtnSpecial, path & PhoneKeySearchConfig.M90_yobi28, "スペシャル")
		Button_SetImage(Me.BtnChangeDisp, path & PhoneKeySearchConfig.M90_yobi29, "変更情報表示")
	End Sub

	''' <summary>
	''' An empty path, or a failure to load the image, leaves a plain text caption with no tooltip.
	''' </summary>
	Private Sub Button_SetImage(ByRef targetButton As Button, imagePath As String, caption As String)

		Try
			If imagePath <> "" Then
				targetButton.BackgroundImage = CreateImage(imagePath)
				targetButton.BackgroundImageLayout = ImageLayout.Zoom
				Me.ToolTipBtn.SetToolTip(targetButton, caption)
				targetButton.Text = ""
			Else
				targetButton.BackgroundImage = Nothing
				Me.ToolTipBtn.SetToolTip(targetButton, "")
				targetButton.Text = caption
			End If
		Catch ex As Exception
			targetButton.BackgroundImage = Nothing
			Me.ToolTipBtn.SetToolTip(targetButton, "")
			targetButton.Text = caption
		End Try
	End Sub

	''' <summary>
	''' The file is copied into memory so that it can be closed while the image keeps its own
	''' stream. Image.FromStream needs its stream to stay open for the life of the image, so ms is
	''' not disposed.
	''' </summary>
	Public Shared Function CreateImage(filename As String) As Image
		'Image生成
		Dim fs As New System.IO.FileStream(filename, System.IO.FileMode.Open, System.IO.FileAccess.Read)
		Dim ms As New System.IO.MemoryStream()
		fs.CopyTo(ms)
		ms.Position = 0
		Dim img As Image = Image.FromStream(ms)
		fs.Close()
		Return img
	End Function

	Private Sub GetConfig()
		Me.Select_Config_Phone()
		Me.Select_Config_Sort()
		Me.Select_Config_PhoneName()

		' Val turns a non-numeric or empty configuration value into 0.
		Me.MeisaiGrid_RowHeight = Val(PhoneKeySearchConfig.M90_yobi2)
		Me.MeisaiGrid_FontName = PhoneKeySearchConfig.M90_yobi3
		Me.MeisaiGrid_FontSize = Val(PhoneKeySearchConfig.M90_yobi4)
		Me.Height = Val(PhoneKeySearchConfig.M90_yobi5)
		Me.Width = Val(PhoneKeySearchConfig.M90_yobi6)
	End Sub

End Class
