' Shows phone directory search results in a grid. The constructor keeps the display type, the
' space-split keywords and the option mode and data. Load runs the shared loader while the form is
' hidden, sets the scale, then runs config, command analysis, window setup, grid fitting and
' button creation in that order. It stops if no PhoneName master rows exist; otherwise it shows
' the records and loads the personal tabs. Resize handlers keep the grid stretched to the client
' area, and closing clears the shared cPhoneDisp reference.
Imports ADODB
Imports System.Math
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports DevClassLib

Partial Public Class PhoneDisp
    Inherits System.Windows.Forms.Form

    Private lobjName As New Recordset


    Private Flg_Shown As Boolean = False                                                ' Shown処理をさせるかどうか（medodeがloadされない場合の保険）
    Private R_scale As String = "100"                                                   'スケール

    Private IsAdminMode As Boolean = False
    Private SagyouHeight As Integer = Screen.PrimaryScreen.WorkingArea.Height
    Private SagyouWidth As Integer = Screen.PrimaryScreen.WorkingArea.Width
    ''' <summary>
    ''' Ten entries (indexes 0 to 9).
    ''' </summary>
    Private OrderByString(9) As String                                                  ' "列名"[(Num)DESC][,"列名"[(Num)DESC][,...]]

    Private AdminPassword As String = ""
    Private Authenticated As Boolean = False
    Private MaskStatus As String = ""                                                   '現在のマスク状況（確認用）

    Private WithPhoneType As Boolean = False                                           ' True:UsageScopeを元に電話種別に合わせたリストを作成する
    Private WithOccupation As Boolean = False                                           ' True:OccupationListリストをコメント記載から作成する
    ''' <summary>
    ''' Both lists start with one empty element rather than being empty.
    ''' </summary>
    Private PhoneTypeList() As String = {""}
    Private OccupationList() As String = {""}                                          ' レコードに設定されている職種一覧、半角スペース状態で入る。現状では""(メニュー),"O/M/N/C","OMNC以外(M_MNC)"の3種

    Private SyuruiDispName As String = ""                                              ' Menuに表示する行の種類を指定

    Public R_DispType As String = ""                                                   ' [Tel_Num] OO電話　　　　　　 OOでのTel_Numの電話を表示（OO単位の表示）
    Public R_UserCode As String = ""                                                   ' 個人情報で使用
    Private R_SearchBuilding As String = ""                                             ' 検索建物
    Private R_SearchFloor As String = ""                                               ' 検索フロア
    Private R_SearchDepart As String = ""                                              ' 検索部門(単一のDept、またはAll使用)
    Private R_SearchPhoneType As String = ""                                           ' 検索種別(内線なのか、外線のか）
    Private R_DisplayOptionMode As String = ""                                         ' 表示オプション（ANS Or etc）
    Private R_DisplayOptionData As String = ""                                         ' 表示オプションデータ（検索方法、Admin_Password）
    Private IsAndSearch As Boolean = False                                             ' 複数キーワード検索を行った場合の判定
    Private IsExactMatching As Boolean = False                                         ' True:完全一致

    Private SearchSql As String = ""                                                   ' SQL検索条件（表示のみ利用)
    Private SearchTitle As String = ""                                                 ' 表示用

    Private FilterCreate As Boolean = True
    Private FiltercolIBColor As Color = Color.Empty                                    ' 　背景色空
    Private FiltercolIFColor As Color = Color.Black
    Private FiltercolCBColor As Color = Color.ForestGreen
    Private FiltercolCFColor As Color = Color.White
    Private CheckedChangedEnabel As Boolean = True

    Private HyperLinkTargetCols As String = ""


    Sub New(dispType As String, searchText As String, Optional optMode As String = "", Optional optData As String = "", Optional userCode As String = "")

        InitializeComponent()
        R_DispType = dispType
        ' Full-width and half-width spaces become one delimiter, so each word becomes a separate
        ' keyword.
        R_SearchText = Split(ConvDelimiter(searchText, " "), " ")                       ' 全角、半角スペースを半角へ変換

        R_DisplayOptionMode = optMode
        R_DisplayOptionData = optData

        ' AND searching is on only when the option mode is "AND" in any letter case; any other
        ' value, including empty, leaves it off.
        IsAndSearch = R_DisplayOptionMode.ToUpper() = "AND"

        R_UserCode = userCode                                                           ' 個人情報で使用

    End Sub

    Private Sub Me_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

        ' Cleanup runs before the shared reference is cleared.
        Local_Unload()                                                                  ' without Form-unload method.
        ' Clearing the shared reference means code that checks cPhoneDisp no longer finds this
        ' closed form.
        cPhoneDisp = Nothing                                                            ' singleton instance clear

    End Sub

    Private Sub Me_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim Pubfunc As New ClassCommon
        Dim intScale As Integer

        Cursor.Current = Cursors.WaitCursor                                             '動作中にMARK
        ' The form stays hidden until the setup steps and the first record display are done.
        Me.Visible = False

        Dim strWork As String = ""                                                      'ここより下はLoadに必要なパラメータ（ダミー）
        Dim strWork2 As String = ""                                                     'PubFuncの中を見ること
        ' Only strWork is read afterwards, as a "|"-separated string whose first field holds the
        ' saved scale.
        Pubfunc.All_load(Me, Nothing, "", strWork, "", "", 0, 0, 0, 0, 0, 0, strWork2)

        ' With no user code passed in, the Windows login name is used.
        If R_UserCode = "" Then R_UserCode = Environment.UserName                       '個人情報で使用

        Me.Text = "電話帳検索結果一覧"

        ' Admin mode is copied from the key search form only when that form exists; otherwise it
        ' stays False.
        If cPhoneKeySearch IsNot Nothing Then IsAdminMode = cPhoneKeySearch.IsAdminMode

        Cmb_DispScaling.Items.Clear()
        ' Sixteen entries, from 0*10+50 = 50% up to 15*10+50 = 200% in steps of 10.
        For iLoop As Integer = 0 To 15
            Cmb_DispScaling.Items.Add(Trim(CStr(iLoop * 10 + 50)) & "%")                'スケール設定
        Next
        intScale = CInt(Val(GetTargetSplitData(0, strWork, "|")))                       'スケール
        ' Val gives 0 for a non-numeric or empty field, so a missing scale falls back to 100. For
        ' example, "300" becomes 100, while "120" is kept.
        If intScale < 50 OrElse intScale > 200 Then intScale = 100                      'スケールのエラー
        ' For example, 120 becomes "120%", which matches a combo entry. A value off the 10-step
        ' grid such as 125 is still shown as text.
        R_scale = intScale & "%"                                                        'スケール
        Cmb_DispScaling.Text = R_scale

        GetConfig()                                                                     'Configのロード、登録
        CommandAnalysis()                                                               'コマンドラインの解析、実行
        ' Form_Resize comes after this call so the grid is fitted to the client size the form has
        ' at that point.
        Frm_InitialConfig()                                                             'フォーム位置、大きさ
        Form_Resize()                                                                   'フォームリサイズ
        Button_Load()                                                                   'ボタンの個数に合わせロード

        Me.MinimumSize = New Size(Form_MinWidth, Form_MinHeight)                        'Min Size A4(覚えた方がいい)　タスクバーにかかる。　16.7cm X 24.2cm

        ' Close is followed by Exit Sub so no record display is attempted, and the form is never
        ' made visible.
        If PhoneName_Cnt = 0 Then
            MessageBox.Show("電話帳一覧のマスタ設定(PhoneName)がありません。マスタ内容を確認してください。", "設定エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()
            Exit Sub
        End If

        Cursor.Current = Cursors.WaitCursor                                             '動作中にMARK
        PhoneRec_Disp("Init")                                                           '該当データの表示
        PersonalList_TabNameLoad("")
        PersonalList_TabNameLoad("スペシャル")

        Me.Visible = True
        Cursor.Current = Cursors.Default

    End Sub

    Private Sub PhoneDisp_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged
        '最大化の時のみ再表示　他のボタンでも動いているため、表示に若干負担がかかっている（Resize_endだけで良い気はする）
        If Me.WindowState = FormWindowState.Maximized Then
            Form_Resize()
        End If

    End Sub
    Private Sub PhoneDisp_ResizeEnd(sender As Object, e As EventArgs) Handles Me.ResizeEnd
        Form_Resize()
    End Sub

    Private Sub Form_Resize()
        ' Left is used as the margin on both sides. For example, client width 800 and Left 8 give
        ' 784.
        GridPhone.Width = Me.ClientRectangle.Width - (GridPhone.Left * 2)               ' Grid is close to the form.
        ' Left also serves as the bottom margin. For example, client height 600, Top 40 and Left 8
        ' give 552.
        GridPhone.Height = Me.ClientRectangle.Height - GridPhone.Top - GridPhone.Left
    End Sub

    Private Sub PhoneDisp_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        ' Set only once Shown has fired, after Load has finished and the form is displayed.
        Flg_Shown = True
    End Sub


End Class
