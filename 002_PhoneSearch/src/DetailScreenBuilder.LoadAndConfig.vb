' Loads the detail screen builder form and saves its settings on close. On load, a shared
' ClassCommon routine restores the common settings and returns the extra INI string. A config
' record supplies the form size and the line ranges for five tabs, and the arrange records for
' those tabs are gathered. The controls, the control selector and the property grid are then
' built. The order matters: Ini_Other must be set before Form_Init reads it, and ConfigStartLine
' must be filled before LblLine and the later builders use it. On close, the lock checkbox state
' is written back and the MainProc reference is cleared.
Imports System.Data.OleDb
Imports DevClassLib

Partial Public Class DetailScreenBuilder
    Inherits System.Windows.Forms.Form

    'ARRANGEデータ 工程デバイスで内容が違うので取り出してDevClassConfig.CtrlArrange_Configに共用で入れておく
    Private CtrlArrange_Config() As ClassConfig.TYPE_Config
    'INIその他の内容
    'フォーム高さ
    'フォーム幅
    'タブページ開始行
    'タブページ終了行
    'タブページpage
    'ArrangeData数
    '親の画面名
    Private DevArrangeDetail_Config As ClassConfig.TYPE_Config


    Private Sub DetailScreenBuilder_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Keeps the form's designer size so it can be put back after All_load, which may resize
        ' the form.
        Dim w_Width As Integer
        Dim w_Height As Integer
        w_Width = Me.Width
        w_Height = Me.Height
        Dim All_Load As New ClassCommon
        Dim w_Ini_Other As String
        w_Ini_Other = ""
        ' w_Ini_Other is read back after this call, so it carries the extra INI string that
        ' Form_Init later parses.
        Call All_Load.All_load(Me, TextBox1, "", "100", "", "", 0, 0, 0, 0, 0, 0, w_Ini_Other)
        Ini_Other = w_Ini_Other
        'ここは共通でかかないと画面サイズが変わるので必ず一番最後にしてください。
        Me.Width = w_Width
        Me.Height = w_Height
        'コンフィグ名の設定
        LblConfigName.Text = R_ProcName
        'ARRANGE取得
        If Select_Config_Detail("") = False Then
            ' Without a detail record the screen is still built, because Select_Config_Detail
            ' fills in default sizes and lines. Only saving and OK are turned off.
            LblConfigName.Text = R_ProcName & "(未定義)"
            btnSave.Enabled = False
            Pf_OK.Enabled = False
        End If
        'すべてのタブのARRANGE取得
        Select_Config_DetailAll()
        '画面初期設定
        Form_Init()
        '　コントロールロード　
        Control_Load()
        'タブ１ページの設定される
        BaseTabPage = TabControl1.TabPages(0)
        ' With the ConfigDetail default start line, this shows "Tab1 Line : 50010～".
        LblLine.Text = "Tab1 Line : " & ConfigStartLine(0) & "～"
        '          操作ボタン　コントロール毎に内容設定  ボタン位置が変わる
        Control_MultiSelect("Init", -1)
        'ValueMember -1で 取り合えず作って置き後で再設定
        GridProperty_Disp(0, "Init")
        'プロパテイー初期設定
        GridProperty_Disp("(Tab1)")
    End Sub

    Private Sub DetailScreenBuilder_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Settings are written before the MainProc reference to this form is cleared.
        Call Local_Unload()
        MainProc.cDetailScreenBuilder = Nothing
    End Sub

    Sub Local_Unload()
        Dim All_UNload As New ClassCommon
        Dim W_Ini_Other As String
        ' Stored as key|value, for example "ChkLock|1" when checked. Form_Init reads the same key
        ' with the same "|" separator.
        W_Ini_Other = "ChkLock" & "|" & If(ChkLock.Checked = True, "1", "0")
        Call All_UNload.All_UNload(Me, "Close", "", "", 0, 0, 0, 0, 0, 0, W_Ini_Other)
    End Sub

    Private Sub Pf_Close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call Me.Close()
    End Sub

    ''' <summary>
    ''' Returns False when ConfigSelect kind 15 reports "NG". In that case the record is cleared,
    ''' and the checks below give every field a default.
    ''' </summary>
    Private Function Select_Config_Detail(Optional ByVal w_diviceChange As String = "") As Boolean
        Select_Config_Detail = True
        Dim Config_Pexec_Select As New ClassConfig
        Config_Pexec_Select.KeyD_Config.M90_configname = R_ProcName
        'データ読込
        If Config_Pexec_Select.ConfigSelect(15, Config_Pexec_Select.KeyD_Config, w_diviceChange) = "NG" Then
            Call Config_Pexec_Select.ConfigClear(DevArrangeDetail_Config)
            Select_Config_Detail = False
        Else
            DevArrangeDetail_Config = Config_Pexec_Select.Get_Back_Config()
        End If
        Config_Pexec_Select = Nothing
        ' 内容チェック
        If IsNumeric(DevArrangeDetail_Config.M90_yobi1) = False OrElse Val(DevArrangeDetail_Config.M90_yobi1) < 0 Then DevArrangeDetail_Config.M90_yobi1 = "664"
        If IsNumeric(DevArrangeDetail_Config.M90_yobi2) = False OrElse Val(DevArrangeDetail_Config.M90_yobi2) < 0 Then DevArrangeDetail_Config.M90_yobi2 = "1170"
        ' The defaults for yobi3 to yobi7 depend on R_ProcName and ascend. PhoneDetail gets 65010,
        ' 66010, 67010, 68010 and 69010, one start line for each of the five tabs.
        If IsNumeric(DevArrangeDetail_Config.M90_yobi3) = False OrElse Val(DevArrangeDetail_Config.M90_yobi3) < 0 Then
            Select Case R_ProcName
                Case "ConfigDetail"
                    DevArrangeDetail_Config.M90_yobi3 = "50010"
                Case "PhoneDetail"
                    DevArrangeDetail_Config.M90_yobi3 = "65010"
                Case Else
                    DevArrangeDetail_Config.M90_yobi3 = "30010"
            End Select
        End If
        If IsNumeric(DevArrangeDetail_Config.M90_yobi4) = False OrElse Val(DevArrangeDetail_Config.M90_yobi4) < 0 Then
            Select Case R_ProcName
                Case "ConfigDetail"
                    DevArrangeDetail_Config.M90_yobi4 = "50510"
                Case "PhoneDetail"
                    DevArrangeDetail_Config.M90_yobi4 = "66010"
                Case Else
                    DevArrangeDetail_Config.M90_yobi4 = "31010"
            End Select
        End If
        If IsNumeric(DevArrangeDetail_Config.M90_yobi5) = False OrElse Val(DevArrangeDetail_Config.M90_yobi5) < 0 Then
            Select Case R_ProcName
                Case "ConfigDetail"
                    DevArrangeDetail_Config.M90_yobi5 = "50520"
                Case "PhoneDetail"
                    DevArrangeDetail_Config.M90_yobi5 = "67010"
                Case Else
                    DevArrangeDetail_Config.M90_yobi5 = "32010"
            End Select
        End If
        If IsNumeric(DevArrangeDetail_Config.M90_yobi6) = False OrElse Val(DevArrangeDetail_Config.M90_yobi6) < 0 Then
            Select Case R_ProcName
                Case "ConfigDetail"
                    DevArrangeDetail_Config.M90_yobi6 = "50530"
                Case "PhoneDetail"
                    DevArrangeDetail_Config.M90_yobi6 = "68010"
                Case Else
                    DevArrangeDetail_Config.M90_yobi6 = "33010"
            End Select
        End If
        If IsNumeric(DevArrangeDetail_Config.M90_yobi7) = False OrElse Val(DevArrangeDetail_Config.M90_yobi7) < 0 Then
            Select Case R_ProcName
                Case "ConfigDetail"
                    DevArrangeDetail_Config.M90_yobi7 = "50540"
                Case "PhoneDetail"
                    DevArrangeDetail_Config.M90_yobi7 = "69010"
                Case Else
                    DevArrangeDetail_Config.M90_yobi7 = "34010"
            End Select
        End If
        ' yobi8 is a single end line shared by all tabs. It is the last line of the final range:
        ' 50549, 69999 or 34999.
        If IsNumeric(DevArrangeDetail_Config.M90_yobi8) = False OrElse Val(DevArrangeDetail_Config.M90_yobi8) < 0 Then
            Select Case R_ProcName
                Case "ConfigDetail"
                    DevArrangeDetail_Config.M90_yobi8 = "50549"
                Case "PhoneDetail"
                    DevArrangeDetail_Config.M90_yobi8 = "69999"
                Case Else
                    DevArrangeDetail_Config.M90_yobi8 = "34999"
            End Select
        End If
        Form_Height = Val(DevArrangeDetail_Config.M90_yobi1)
        Form_Width = Val(DevArrangeDetail_Config.M90_yobi2)
        ' yobi3 to yobi7 map in order onto ConfigStartLine(0) to ConfigStartLine(4).
        ConfigStartLine(0) = DevArrangeDetail_Config.M90_yobi3
        ConfigStartLine(1) = DevArrangeDetail_Config.M90_yobi4
        ConfigStartLine(2) = DevArrangeDetail_Config.M90_yobi5
        ConfigStartLine(3) = DevArrangeDetail_Config.M90_yobi6
        ConfigStartLine(4) = DevArrangeDetail_Config.M90_yobi7
        ConfigEndLine = DevArrangeDetail_Config.M90_yobi8
    End Function

    ''' <summary>
    ''' Collects the kind 14 records for configs named R_ProcName followed by 1 to 5 into one flat
    ''' array. Names that return "NG" are skipped, and the counter is reset so every load starts
    ''' empty.
    ''' </summary>
    Private Sub Select_Config_DetailAll()
        Dim Config_Pexec_Select As New ClassConfig
        CtrlArrange_ConfigCnt = 0
        For i = 1 To 5
            Config_Pexec_Select.KeyD_Config.M90_configname = R_ProcName & i
            'データ読込
            If Config_Pexec_Select.ConfigSelect(14, Config_Pexec_Select.KeyD_Config) <> "NG" Then
                ' The loop runs from 0 through GetConfig_Cnt inclusive. For example, a
                ' GetConfig_Cnt of 2 appends the records at indices 0, 1 and 2.
                For ix = 0 To Config_Pexec_Select.GetConfig_Cnt
                    ' The array grows by one element at a time and keeps the records of earlier
                    ' tabs. Afterwards, CtrlArrange_ConfigCnt equals the total number appended.
                    ReDim Preserve CtrlArrange_Config(CtrlArrange_ConfigCnt)
                    CtrlArrange_Config(CtrlArrange_ConfigCnt) = Config_Pexec_Select.Get_Back_Config(ix)
                    CtrlArrange_ConfigCnt += 1
                Next
            End If
        Next
        Config_Pexec_Select = Nothing
    End Sub

    Private Sub Form_Init()
        ' Only the value "1" checks the box. Any other value leaves it in its designer state.
        If GetTargetSplitData("ChkLock", Ini_Other, "|") = "1" Then
            ChkLock.Checked = True
        End If
    End Sub

    Private Sub Control_Load()
        'ハッシュテーブル 再ロード
        ht_Pic.Clear()
        ht_Web.Clear()
        ht_File.Clear()
        ht_GetName.Clear()
        ReDim tabIndexInfo(0)
        tabIndexInfo_Cnt = 0
        CtrlArrangeCnt = 0
        Dim i As Integer
        For i = 1 To 5
            Control_LoadTab(i)
        Next
        CmbControls_Init("Init")
    End Sub


End Class
