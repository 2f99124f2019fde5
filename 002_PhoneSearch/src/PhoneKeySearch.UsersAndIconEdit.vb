Option Strict Off
Option Explicit On

Imports System.Text.RegularExpressions
Imports DevClassLib
Imports System

Partial Public Class PhoneKeySearch
	Inherits System.Windows.Forms.Form
    '=========================================================================================================
    '　処理概要　：　見出し編集クローズ時処理
    '　　引き数　：　なし
    '　　戻り値　：　なし
    '=========================================================================================================
    Private Sub PhoneNameEditClose( _
                                    ByVal sender As Object, _
                                    ByVal e As System.Windows.Forms.FormClosedEventArgs _
                                    )
        ' PhoneNameEditClose is attached to the name-edit form's FormClosed event in
        ' BtnNameEdit_Click, so sender is that PhoneNameEdit instance. Only a ResultMode of
        ' "Update" reloads anything. Any other result leaves the screen and the child windows as
        ' they were.
        Dim PhoneNameEdit As PhoneNameEdit = CType(sender, PhoneNameEdit)
        If PhoneNameEdit.ResultMode = "Update" Then

            ' The step count starts at 1 for the main-form refresh and adds one for each child
            ' window that is open and must be rebuilt. With both the personal window and the floor
            ' display open, Proc_Max becomes 3.
            Dim Total_cnt As Integer = 1
            Dim Flg_Personal As Boolean = False
            ' The flags record which child windows were open before the reload, so that only those
            ' windows are reopened afterwards.
            If cPhonePersonal Is Nothing = False Then
                Flg_Personal = True
                Total_cnt = Total_cnt + 1
            End If
            Dim Flg_Search As Boolean = False
            If cPhoneDisp Is Nothing = False Then
                Flg_Search = True
                Total_cnt = Total_cnt + 1
            End If
            ' The progress form runs from Proc_cnt1 = 0 up to Proc_Max = Total_cnt. TopMost keeps
            ' it above the windows that are closed and reopened below. The title text is set after
            ' Show.
            Dim DisplayForm As New Progress
            With DisplayForm
                .Proc_cnt1 = 0
                .Proc_cnt2 = Total_cnt
                .Proc_Max = .Proc_cnt2
                .TopMost = True
                .Show()
                .TitleText = "設定内容を画面に反映中"
            End With

            '設定内容を読み込む
            Try
                ' Settings are read first, then the detail grid is rebuilt, then records are
                ' redisplayed when a tab is selected (SelectedIndex is not -1). An exception in
                ' any of these shows a message asking the user to restart the application, and the
                ' child windows below are still rebuilt.
                Call GetConfig()
                Call MeisaiGrid_Init()
                '台帳データを再表示（タブがある場合のみ）
                If TabName.SelectedIndex <> -1 Then
                    Call PhoneRec_Disp()
                End If
            Catch exp As Exception
                MessageBox.Show("設定変更後の再表示が正しく行われませんでした。アプリケーションを一旦終了してから再度起動してください。", "見出し編集", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
            ' The personal window is closed and recreated rather than refreshed, so that it picks
            ' up the new settings for the current R_UserCode. The progress value moves to 1 for
            ' this step.
            If Flg_Personal = True Then
                DisplayForm.ProgressValue = 1
                ' The window is checked again before Close because the flag was captured before
                ' the reload.
                If cPhonePersonal Is Nothing = False Then
                    cPhonePersonal.Close()
                End If
                cPhonePersonal = New PhonePersonal("パーソナル", R_UserCode, -1, -1, "", "")
                cPhonePersonal.Show()
            End If
            ' The floor display is rebuilt as progress step 2. It receives Bak_SearchText and
            ' Bak_SearchOpt so that the previous search is applied again in the new window.
            If Flg_Search = True Then
                DisplayForm.ProgressValue = 2
                If cPhoneDisp Is Nothing = False Then
                    cPhoneDisp.Close()
                End If
                cPhoneDisp = New PhoneDisp("", Bak_SearchText, Bak_SearchOpt, "", R_UserCode)
                cPhoneDisp.Show()
            End If
            ' The progress form is created only inside the Update branch, so it is closed and
            ' disposed there.
            DisplayForm.Close()
            DisplayForm.Dispose()
        End If

    End Sub

    '=========================================================================================================
    '　処理概要　：　台帳編集クローズ時処理
    '　　引き数　：　なし
    '　　戻り値　：　なし
    '=========================================================================================================
    Private Sub PhoneRecEditClose( _
                                    ByVal sender As Object, _
                                    ByVal e As System.Windows.Forms.FormClosedEventArgs _
                                    )
        ' The result and the target record code are read from the closing edit form before the
        ' list is redrawn.
        Dim PhoneRecEdit As PhoneRecEdit = CType(sender, PhoneRecEdit)
        Dim ResultMode As String = PhoneRecEdit.ResultMode
        Dim TargetCode As String = PhoneRecEdit.TargetCode
        If ResultMode = "Update" Then
            '台帳リスト再表示
            Call PhoneRec_Disp()
            ' The sub-tab selection is reset to -1 only when one is selected. Flg_NameSubOk is
            ' held False for the duration of the reset and set back to True straight after.
            If TabNameSub.SelectedIndex <> -1 Then
                Flg_NameSubOk = False
                TabNameSub.SelectedIndex = -1
                Flg_NameSubOk = True
            End If
            ' The edited record is highlighted by TargetCode. This must follow PhoneRec_Disp so
            ' that the highlight applies to the refreshed list.
            Call PhoneRec_Hilight(TargetCode)
        End If

    End Sub
    '=========================================================================================================
    '　処理概要　：　データ更新処理
    '　　引き数　：　なし
    '　　戻り値　：　なし
    '=========================================================================================================
    Private Sub DataUpdate(ByVal P_Number As Integer, ByVal P_Sql As String)

        ' DataUpdate connects, builds one UPDATE on the M90_Config row where configName is
        ' 'PhoneName' and number is P_Number, executes it and disconnects.
        Dim ClassDB As New ClassDB


        'データベース接続
        ClassDB.DB_Connect(cnn, HiKg, HiKan)

        'SQL文設定
        lstrSQL = "UPDATE M90_Config SET "
        ' P_Sql is inserted unchanged and this line appends the closing quote. The caller must
        ' therefore pass a fragment such as "col = 'Tel" with the value's opening quote but no
        ' closing one, and must double any single quote inside the value. That example yields
        ' "UPDATE M90_Config SET col = 'Tel'".
        lstrSQL = lstrSQL & P_Sql & "'"
        ' The audit columns record the local time as yyyy/MM/dd HH:mm:ss, the current user with
        ' single quotes doubled, and this machine's DNS host name.
        lstrSQL = lstrSQL & ",updatedate           = '" & Format(Now, "yyyy/MM/dd HH:mm:ss") & "'"
        lstrSQL = lstrSQL & ",updateid             = '" & Replace(R_UserCode, "'", "''") & "'"
        lstrSQL = lstrSQL & ",updateterminal       = '" & System.Net.Dns.GetHostName() & "'"

        lstrSQL = lstrSQL & " Where  configName    = 'PhoneName'"
        ' P_Number is appended as a bare integer, so no quoting is needed in the WHERE clause.
        lstrSQL = lstrSQL & " And    number        = " & P_Number

        cnn.Execute(lstrSQL)

        'データベース切断
        ClassDB.DB_Disconnect(cnn)

    End Sub
    '=========================================================================================================
    '　処理概要　：　利用者情報クリック時処理
    '　　引き数　：　なし
    '　　戻り値　：　なし
    '=========================================================================================================
    Private Sub LblUser_MouseClick( _
                                        ByVal sender As Object, _
                                        ByVal e As System.Windows.Forms.MouseEventArgs _
                                       ) Handles LblUser.MouseClick

        ' Only a left click switches the user. The cursor position is captured once, so every
        ' retry of the dialog opens at the same place.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Dim PosX As Integer = Cursor.Position.X
            Dim PosY As Integer = Cursor.Position.Y

            Dim InputDialog As InputDialog
            Dim NewID As String = ""
            ' The loop repeats until a valid ID is entered. Cancel or an all-blank entry disposes
            ' the dialog and leaves without changing the user.
            Do
                InputDialog = New InputDialog("パーソナルIDを入力してください。", "利用者の切替", "", PosX, PosY, "", "")
                InputDialog.ShowDialog()
                If InputDialog.Result = "OK" AndAlso InputDialog.ResponseText.Trim <> "" Then
                    NewID = InputDialog.ResponseText.Trim
                    InputDialog.Dispose()
                    ' The ID is validated after the dialog is disposed. A non-"OK" return is the
                    ' reason text, which is shown before the dialog is offered again.
                    Dim ReturnCode = CheckAvailableCharacter(NewID, "PersonalID")
                    If ReturnCode = "OK" Then
                        Exit Do
                    Else
                        MessageBox.Show(ReturnCode, "利用者の切替", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                Else
                    InputDialog.Dispose()
                    Exit Sub
                End If
            Loop

            '利用者を切り替える
            Call ChangeUser(NewID)

        End If

    End Sub
    '=========================================================================================================
    '　処理概要　：　文字検査
    '　　引き数　：　なし
    '　　戻り値　：　なし
    '=========================================================================================================
    Private Function CheckAvailableCharacter(ByVal targetText As String, Optional ByVal mode As String = "") As String

        'Return="OK"の場合は、使用可 例   =”NGの理由”の場合、使用不可

        Select Case mode
            ' In PersonalID mode the three checks run in order and the first failure returns its
            ' message. Any other mode performs no checks and falls through to "OK".
            Case "PersonalID"
                ' The ID must consist of one or more printable ASCII characters from 0x20 to 0x7E.
                ' Full-width characters, kana or an empty string fail here.
                Dim r As New Regex("^[\x20-\x7E]+$")
                If Not r.IsMatch(targetText) Then
                    Return "全角文字、カナ、特殊記号は使用できません。"
                End If

                ' The ID is also rejected if it would be invalid as a Windows file name. That
                ' covers control characters, any of < > : " / \ | ? *, a reserved device name such
                ' as CON or COM1 (optionally followed by a dot), and a trailing dot or space. With
                ' IgnoreCase, "com1.txt" and "user." are both rejected.
                Dim Invalid_FileName As String = "[\x00-\x1f<>:""/\\|?*]|^(CON|PRN|AUX|NUL|COM[0-9]|LPT[0-9]|CLOCK\$)(\.|$)|[\. ]$"
                Dim r2 As New Regex(Invalid_FileName, RegexOptions.IgnoreCase)
                If r2.IsMatch(targetText) Then
                    Return "" & targetText & "は使用できません。"
                End If

                ' An ID equal to AdminPassword, compared ignoring case, is refused with the same
                ' message as the reserved names.
                If targetText.ToLower = AdminPassword.ToLower Then
                    Return "" & targetText & "は使用できません。"
                End If

            Case Else

        End Select

        ' Success is signalled by the literal "OK". Callers compare the result to that string
        ' rather than to a flag.
        Return "OK"
    End Function

    '=========================================================================================================
    '　処理概要　：　利用者を切り替える
    '　　引き数　：　newID  新しい利用者ID
    '　　戻り値　：　なし
    '=========================================================================================================
    Private Sub ChangeUser(ByVal newID As String)

        'パーソナルIDの再取得
        R_UserCode = newID

        'タイトルバー表示
        Me.Text = SysIni_Title & " - " & R_UserCode


        ' The label shows the new ID, and its tooltip repeats the ID with a hint that a click
        ' changes it.
        LblUser.Text = R_UserCode
        ToolTip1.SetToolTip(LblUser, "パーソナルID：" & LblUser.Text & " (クリックで変更)")

        'タブ一覧を再読込
        Call PersonalList_TabNameLoad("")

        'パーソナル画面が起動している場合、内容を更新
        If cPhonePersonal Is Nothing = False Then
            ' An open personal window is replaced with a new one for the new user. A closed one is
            ' left closed.
            cPhonePersonal.Close()
            cPhonePersonal = New PhonePersonal("パーソナル", R_UserCode, -1, -1, "", "")
            cPhonePersonal.Show()
        End If

        '送信機能画面が起動している場合、利用者IDを再設定
        If cPhoneExport Is Nothing = False Then
            ' The export window gets the new user code. When its R_Proc is the personal mode and a
            ' preview is open, the preview is closed and the preview button is clicked again to
            ' regenerate it for the new user.
            cPhoneExport.R_UserCode = R_UserCode
            If cPhoneExport.R_Proc = "パーソナル" Then
                '起動ボタン押下処理
                If cPhoneExpPreview Is Nothing = False Then
                    cPhoneExpPreview.Close()
                    cPhoneExport.BtnPreview.PerformClick()
                End If
            End If
        End If

        'フロア図面画面に利用者の情報を引き渡す
        If cPhoneDisp Is Nothing = False Then
            ' The floor display is told about the change through NotifyProcess with this form's
            ' name, the "ChangeUser" action, -1 and the new code.
            cPhoneDisp.NotifyProcess(Me.Name, "ChangeUser", -1, R_UserCode)
        End If

    End Sub

    '=========================================================================================================
    '　処理概要　：　パスワード入力
    '　　引き数　：　
    '　　戻り値　：　結果
    '=========================================================================================================
    Private Function InputPassword(Optional ByVal prompt As String = "パスワードを入力してください。", _
                                   Optional ByVal title As String = "パスワード認証", _
                                   Optional ByVal posX As Integer = -1, _
                                   Optional ByVal posY As Integer = -1, _
                                   Optional ByVal mode As String = "", _
                                   Optional ByVal optData As String = "") As Boolean


        ' The cursor position is used only when both coordinates are left at -1. One explicit
        ' coordinate keeps both as passed.
        If posX = -1 AndAlso posY = -1 Then
            posX = Cursor.Position.X
            posY = Cursor.Position.Y
        End If

        Dim CheckPassword As String
        ' Mode "User" checks against optData. Every other mode, including the default empty
        ' string, checks against AdminPassword.
        Select Case mode.Trim
            Case "User"
                CheckPassword = optData
            Case Else
                CheckPassword = AdminPassword
        End Select


        Dim InputDialog As New InputDialog(prompt, title, "", posX, posY, "Pass", "")
        InputDialog.ShowDialog()

        ' Cancelling returns False without any message.
        If InputDialog.Result <> "OK" Then
            InputDialog.Dispose()
            Return False
        End If

        ' The trimmed input is compared case-sensitively. A mismatch shows an error once and
        ' returns False; there is no retry here, unlike InputUserPass.
        Dim InputedPassword As String = InputDialog.ResponseText.Trim
        InputDialog.Dispose()

        If InputedPassword <> CheckPassword Then
            MessageBox.Show("パスワードが違います", title, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

        Return True


    End Function

    '=========================================================================================================
    '　処理概要　：　パスワード/利用者入力
    '　　引き数　：　
    '　　戻り値　：　結果（Depart|****:所属が届け出ている閲覧パスの登録番号）
    '=========================================================================================================
    Private Function InputUserPass(Optional ByVal prompt As String = "利用者情報を入力してください。", _
                                   Optional ByVal title As String = "利用者認証", _
                                   Optional ByVal posX As Integer = -1, _
                                   Optional ByVal posY As Integer = -1, _
                                   Optional ByVal mode As String = "", _
                                   Optional ByVal optData As String = "") As String

        'OK         認証OK
        'Depart|    閲覧アクセス（条件を満たしている場合）
        'NG         認証NG

        If posX = -1 AndAlso posY = -1 Then
            ' The cursor position is used as the dialog position only when both coordinates are
            ' -1.
            posX = Cursor.Position.X
            posY = Cursor.Position.Y
        End If

        ' The dialog is prefilled with the current user. On each retry it is prefilled with the ID
        ' typed last time, because CheckUser is overwritten from ResponseUser.
        Dim CheckUser As String = R_UserCode
        Dim CheckPassword As String = AdminPassword
        ' AuthenticatedUserID is cleared up front and set only on a personal-password match. An
        ' admin-password or department login leaves it empty.
        AuthenticatedUserID = ""

        Do
            ' The dialog opens in "User" mode with CheckUser as the initial ID. The loop ends only
            ' on cancel or on a successful check.
            Dim InputDialog As New InputDialog(prompt, title, "", posX, posY, "User", CheckUser)
            InputDialog.ShowDialog()
            If InputDialog.Result <> "OK" Then
                InputDialog.Dispose()
                Return "NG"
            End If

            Dim InputedPassword As String = InputDialog.ResponseText.Trim
            CheckUser = InputDialog.ResponseUser.Trim
            InputDialog.Dispose()
            ' The admin password is accepted whatever user ID was typed, and it is tested before
            ' any department or personal check.
            If InputedPassword = CheckPassword Then
                Return "OK"
            End If

            '部門パスワードチェック
            Dim RetDepart = DepartAuthorization(CheckUser, InputedPassword)
            If RetDepart.StartsWith("Depart|") Then
                Return RetDepart
            End If

            '個人パスワード
            Dim Ret = UserAuthorization(CheckUser, InputedPassword)
            ' A code of 0 logs the user in. The codes 1, 2 and -1 all give the same message and
            ' loop again, so only cancel makes this function return "NG".
            If Ret = 0 Then
                AuthenticatedUserID = CheckUser
                Return "OK"
            Else
                MessageBox.Show("IDまたはパスワードが違います", title, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Loop

    End Function

    '=========================================================================================================
    '　処理概要　：　部門閲覧モード認証
    '　　引き数　：　inputUser      入力された利用者ID
    '　　　　　　；　inputPass      入力されたパスワード
    '　　戻り値　：　"OK"         認証OK（部署に対する閲覧アクセス）
    '　　　　　　：　Depart|      認証OK
    '　　　　　　：　"NG"  　　　　認証NG
    '=========================================================================================================
    Private Function DepartAuthorization(ByVal inputUser As String, ByVal inputPass As String) As String

        'OK         認証OK（部署に対する閲覧アクセス）
        'Depart|    閲覧アクセス（条件を満たしている場合）
        'NG         認証NG
        Dim RetSts As String = "NG"
        ' The scan covers entries 0 to DepartPassInfo_Cnt - 1. It stops at the first entry whose
        ' DepartPassword equals inputPass exactly, so with duplicate passwords the earliest entry
        ' wins.
        Try
            '閲覧パス設定を走査
            For i = 0 To DepartPassInfo_Cnt - 1
                With DepartPassInfo(i)
                    If inputPass = .DepartPassword Then
                        ' The success value joins password, department name and ConfigNumnber with
                        ' pipes. For example, password p1, department Sales and number 3 give
                        ' "Depart|p1|Sales|3".
                        RetSts = "Depart|" & .DepartPassword & "|" & .DepartName & "|" & .ConfigNumnber
                        Exit For
                    End If
                End With
            Next i

        Catch exp As Exception
            ' Any exception during the scan yields "ERR". InputUserPass treats that like no match.
            RetSts = "ERR"
        End Try

        Return RetSts

    End Function

    '=========================================================================================================
    '　処理概要　：　利用者設定によるアクセス制御
    '　　引き数　：　inputUser      入力された利用者ID
    '　　　　　　；　inputPass      入力されたパスワード
    '　　戻り値　：　　0         認証OK
    '　　　　　　；　　1         IDの登録なし、または無効のユーザ
    '　　　　　　；　　2         パスワードが異なる
    '　　　　　　；　　-1        エラー
    '=========================================================================================================
    Private Function UserAuthorization(ByVal inputUser As String, ByVal inputPass As String) As Integer

        ' The return value starts at 0, but every path below returns explicitly.
        UserAuthorization = 0

        Dim ClassName As New ClassName
        Dim ClassCommon As New ClassCommon
        Try
            '更新対象データの取得  ****************************************************************************
            ClassName.KeyD_Name.M09_namecode = inputUser
            ClassName.KeyD_Name.M09_namedivision = "K01"

            If ClassName.NameSelect(GetUserInfo_PPKS) = "NG" Then
                Return 1
            End If

            '入力されたパスワードの検査
            Dim dbPassword As String = ClassName.Back_Name(0).M09_linkdivision1
            ' A match is accepted either when the encrypted form of the input equals the stored
            ' value or when the input as typed equals it. Both kinds of stored value therefore
            ' authenticate.
            If ClassCommon.EncryptString(inputPass, "YOUR_ENCRYPTION_KEY") = dbPassword Then
                Return 0
            End If
            If inputPass = dbPassword Then
                Return 0
            End If

            ' The user exists but neither comparison matched, so 2 is returned.
            Return 2


        Catch exp As Exception

            ' Any exception, including one from reading Back_Name(0), gives -1.
            Return -1
        End Try

    End Function

    '=========================================================================================================
    '　処理概要　：　所属マスタボタン押下処理
    '　　引き数　：　なし
    '　　戻り値　：　なし
    '=========================================================================================================
    Private Sub BtnRecListEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnRecListEdit.Click

        ' Any earlier instance is closed before a new one opens, so the field refers to one
        ' window. The window opens in "Admin" mode for the current user.
        cPhoneRecListEdit?.Close()

        cPhoneRecListEdit = New PhoneRecListEdit("Admin", R_UserCode, "", "管理者", "0", "", "")
        cPhoneRecListEdit.Show()

    End Sub
    '=========================================================================================================
    '　処理概要　：　見出し編集ボタン押下処理
    '　　引き数　：　なし
    '　　戻り値　：　なし
    '=========================================================================================================
    Private Sub BtnNameEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnNameEdit.Click

        ' After closing any previous editor, the new one gets PhoneNameEditClose on FormClosed.
        ' That handler is what pushes saved changes back onto this screen.
        cPhoneNameEdit?.Close()

        cPhoneNameEdit = New PhoneNameEdit(R_UserCode)
        AddHandler cPhoneNameEdit.FormClosed, AddressOf PhoneNameEditClose
        cPhoneNameEdit.Show()

    End Sub


    '=========================================================================================================
    '　処理概要　：　台帳データ取込画面起動
    '　　引き数　：　なし
    '　　戻り値　：　なし
    '=========================================================================================================
    Private Sub BtnImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnImport.Click

        ' The previous import window is both closed and disposed before it is replaced.
        If Not cPhoneImport Is Nothing Then
            cPhoneImport.Close()
            cPhoneImport.Dispose()
        End If

        cPhoneImport = New PhoneImport("", R_UserCode)
        cPhoneImport.Show()

    End Sub

#Region "リンク先編集用"

    '=========================================================================================================
    '　処理概要　：　リンク先編集モードボタン押下時処理
    '　　引き数　：　なし
    '　　戻り値　：　なし
    '=========================================================================================================
    Private Sub Icon_LinkEdit(ByVal iconInfo As String)
        ' Nothing is done while IsInputWaiting reports that an input is pending.
        If IsInputWaiting("", True) = True Then
            Exit Sub
        End If

        ' iconInfo is pipe-separated. Field 4 is used here as the icon code and field 11 as the
        ' parent icon type for the GetIconData lookups.
        Dim IconCode = GetSplitData(4, iconInfo, "|")

        Dim ParentIconType = GetSplitData(11, iconInfo, "|")

        'リンク先設定用
        Dim LinkInfo = GetIconData(IconCode, ParentIconType, "Yobi25", "Sub").Trim
        Dim IconName = GetIconData(IconCode, ParentIconType, "Remarks", "Sub").Trim

        'パネル内項目クリア
        PnlLinkSet.Tag = iconInfo
        PnlLinkSet1.Tag = LinkInfo
        PnlLinkSet2.Tag = IconName

        ' Every input is cleared, and the division selector and Clear button are re-enabled, so
        ' that values from a previous icon or base-floor edit never carry over.
        LblLinkTitle.Text = "検索設定 【" & IconName & "】"
        CmbLinkBuilding.Text = ""
        CmbLinkFloor.Text = ""
        CmbLinkDepart.Text = ""
        CmbLinkPhone.Text = ""
        TxtLinkName.Text = ""
        TxtLinkS1.Text = ""
        TxtLinkS2.Text = ""
        TxtLinkS3.Text = ""
        TxtLinkS4.Text = ""
        TxtLinkS5.Text = ""
        CmbLinkDiv.Show()
        LblLinkDivTitle.Show()
        BtnLinkClear.Enabled = True

        ' Non-empty link text is parsed by prefix, and the division selector is locked to the
        ' detected type. Empty link text defaults to floor search with the selector unlocked.
        If LinkInfo <> "" Then
            Dim wk() As String
            ' The form is "#Floor building floor w1 ... w5", split on single spaces, with wk(0)
            ' being the prefix itself. For example, "#Floor A 3F x y" fills building A, floor 3F,
            ' S1 x and S2 y. Double spaces produce empty fields that shift later values.
            If LinkInfo.ToLower.StartsWith("#floor") = True Then
                CmbLinkDiv.Text = LNKDIV_フロア内検索
                CmbLinkDiv.Enabled = False
                wk = LinkInfo.Split(" ")
                If wk.Length >= 2 Then
                    CmbLinkBuilding.Text = wk(1)
                End If
                If wk.Length >= 3 Then
                    CmbLinkFloor.Text = wk(2)
                End If

                ' Words after the fifth search word are appended to S5 with a space. For "#Floor A
                ' 3F a b c d e f", S5 becomes "e f".
                For i = 3 To wk.Length - 1
                    Select Case i
                        Case 3
                            TxtLinkS1.Text = wk(i)
                        Case 4
                            TxtLinkS2.Text = wk(i)
                        Case 5
                            TxtLinkS3.Text = wk(i)
                        Case 6
                            TxtLinkS4.Text = wk(i)
                        Case 7
                            TxtLinkS5.Text = wk(i)
                        Case Else
                            TxtLinkS5.Text += " " & wk(i)
                    End Select
                Next
                ' "#floor!" also starts with "#floor", so it reaches this branch and is told apart
                ' here. The "!" form turns on exact matching, and the label keeps the prefix in
                ' display case.
                If LinkInfo.ToLower.StartsWith("#floor!") = True Then
                    ChkExactMatching.Checked = True
                    LblLinkPrefix.Text = "#Floor!"
                Else
                    ChkExactMatching.Checked = False
                    LblLinkPrefix.Text = "#Floor"
                End If

            ElseIf LinkInfo.ToLower.StartsWith("#f_depart") = True Then
                CmbLinkDiv.Text = LNKDIV_フロア部門検索
                CmbLinkDiv.Enabled = False
                wk = LinkInfo.Split(" ")
                If wk.Length >= 2 Then
                    CmbLinkBuilding.Text = wk(1)
                End If
                If wk.Length >= 3 Then
                    CmbLinkFloor.Text = wk(2)
                End If
                If wk.Length >= 4 Then
                    CmbLinkDepart.Text = wk(3)
                End If
                For i = 4 To wk.Length - 1
                    Select Case i
                        Case 4
                            TxtLinkS1.Text = wk(i)
                        Case 5
                            TxtLinkS2.Text = wk(i)
                        Case 6
                            TxtLinkS3.Text = wk(i)
                        Case 7
                            TxtLinkS4.Text = wk(i)
                        Case 8
                            TxtLinkS5.Text = wk(i)
                        Case Else
                            TxtLinkS5.Text += " " & wk(i)
                    End Select
                Next
                If LinkInfo.ToLower.StartsWith("#f_depart!") = True Then
                    ChkExactMatching.Checked = True
                    LblLinkPrefix.Text = "#F_Depart!"
                Else
                    ChkExactMatching.Checked = False
                    LblLinkPrefix.Text = "#F_Depart"
                End If

            ElseIf LinkInfo.ToLower.StartsWith("#f_phone") = True Then
                CmbLinkDiv.Text = LNKDIV_フロア部門電話種別検索
                CmbLinkDiv.Enabled = False
                wk = LinkInfo.Split(" ")
                If wk.Length >= 2 Then
                    CmbLinkFloor.Text = wk(1)
                End If
                If wk.Length >= 3 Then
                    CmbLinkDepart.Text = wk(2)
                End If
                If wk.Length >= 4 Then
                    CmbLinkPhone.Text = wk(3)
                End If
                For i = 4 To wk.Length - 1
                    Select Case i
                        Case 4
                            TxtLinkS1.Text = wk(i)
                        Case 5
                            TxtLinkS2.Text = wk(i)
                        Case 6
                            TxtLinkS3.Text = wk(i)
                        Case 7
                            TxtLinkS4.Text = wk(i)
                        Case 8
                            TxtLinkS5.Text = wk(i)
                        Case Else
                            TxtLinkS5.Text += " " & wk(i)
                    End Select
                Next
                If LinkInfo.ToLower.StartsWith("#f_phone!") = True Then
                    ChkExactMatching.Checked = True
                    LblLinkPrefix.Text = "#F_Phone!"
                Else
                    ChkExactMatching.Checked = False
                    LblLinkPrefix.Text = "#F_Phone"
                End If

            ElseIf LinkInfo.ToLower.StartsWith("#f_occ") = True Then
                CmbLinkDiv.Text = LNKDIV_フロア職種検索
                CmbLinkDiv.Enabled = False
                wk = LinkInfo.Split(" ")
                If wk.Length >= 2 Then
                    CmbLinkFloor.Text = wk(1)
                End If
                If wk.Length >= 3 Then
                    CmbLinkDepart.Text = wk(2)
                End If
                If wk.Length >= 4 Then
                    CmbLinkPhone.Text = wk(3)
                End If
                For i = 4 To wk.Length - 1
                    Select Case i
                        Case 4
                            TxtLinkS1.Text = wk(i)
                        Case 5
                            TxtLinkS2.Text = wk(i)
                        Case 6
                            TxtLinkS3.Text = wk(i)
                        Case 7
                            TxtLinkS4.Text = wk(i)
                        Case 8
                            TxtLinkS5.Text = wk(i)
                        Case Else
                            TxtLinkS5.Text += " " & wk(i)
                    End Select
                Next
                If LinkInfo.ToLower.StartsWith("#f_occ!") = True Then
                    ChkExactMatching.Checked = True
                    LblLinkPrefix.Text = "#F_Occ!"
                Else
                    ChkExactMatching.Checked = False
                    LblLinkPrefix.Text = "#F_Occ"
                End If

            ElseIf LinkInfo.ToLower.StartsWith("#phonetype") = True Then
                ' The rest of the text after the prefix, trimmed, becomes the name. For example,
                ' "#PhoneType FAX" gives "FAX". The prefix length is the same in any letter case,
                ' so mixed-case prefixes cut correctly.
                CmbLinkDiv.Text = LNKDIV_電話種別検索
                CmbLinkDiv.Enabled = False
                TxtLinkName.Text = LinkInfo.Substring(("#phonetype").Length).Trim()

            ElseIf LinkInfo.ToLower.StartsWith("#personal") = True Then
                CmbLinkDiv.Text = LNKDIV_パーソナル
                CmbLinkDiv.Enabled = False
                TxtLinkName.Text = LinkInfo.Substring(("#personal").Length).Trim()
            ElseIf LinkInfo.StartsWith("パーソナル") = True Then
                '念のためカナ表記でも判定
                CmbLinkDiv.Text = LNKDIV_パーソナル
                CmbLinkDiv.Enabled = False
                TxtLinkName.Text = LinkInfo.Substring(("パーソナル").Length).Trim()

            ElseIf LinkInfo.ToLower.StartsWith("#xlsview") = True Then
                CmbLinkDiv.Text = LNKDIV_Excel表示
                CmbLinkDiv.Enabled = False
                CmbLinkPic.Text = LinkInfo.Substring(("#xlsview").Length).Trim()
                ChkImageConv.Checked = False

            ElseIf LinkInfo.ToLower.StartsWith("#xlsfloor") = True Then
                CmbLinkDiv.Text = LNKDIV_Excel表示
                CmbLinkDiv.Enabled = False
                CmbLinkPic.Text = LinkInfo.Substring(("#xlsfloor").Length).Trim()
                ChkImageConv.Checked = True

            ElseIf LinkInfo.Contains("..") = True OrElse LinkInfo.ToLower.Contains(".jpg") = True Then
                CmbLinkDiv.Text = LNKDIV_フロア切替
                CmbLinkDiv.Enabled = False
                CmbLinkPic.Text = LinkInfo

            Else
                CmbLinkDiv.Text = LNKDIV_その他
                CmbLinkDiv.Enabled = False
                LblLinkCaption.Text = "検索ワードを直接指定します（例：医事 事務）"

                Dim wk2 As String = LinkInfo.ToLower
                If wk2.StartsWith("#exact") = True Then
                    LblLinkPrefix.Text = "#Exact"
                    TxtLinkName.Text = LinkInfo.Substring(("#exact").Length).Trim
                    ChkExactMatching2.Checked = True
                Else
                    LblLinkPrefix.Text = ""
                    TxtLinkName.Text = LinkInfo
                    ChkExactMatching2.Checked = False
                End If

            End If
        Else
            CmbLinkDiv.Text = LNKDIV_フロア内検索
            CmbLinkDiv.Enabled = True
        End If

        ' The panel is shown only after every field has been set, so it never appears partly
        ' filled.
        PnlLinkSet.Show()

    End Sub
    '=========================================================================================================
    '　処理概要　：　リンク先編集モードボタン押下時処理
    '　　引き数　：　なし
    '　　戻り値　：　なし
    '=========================================================================================================
    Private Sub Icon_LinkEditBase(Optional ByVal mode As String = "")

        ' Nothing is done while an input is pending. Non-admin users are stopped unless the caller
        ' passes mode "Admin".
        If IsInputWaiting("", True) = True Then
            Exit Sub
        End If

        If IsAdminMode = False AndAlso mode <> "Admin" Then
            MessageBox.Show("この機能は管理者のみ使用できます。", "図面差し替え", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If


        'Tag ベースフロアの場合、0|1|2|3|--|5|6|7|8|9|10|--
        'Tag1 pic名称
        'Tag2 説明

        'リンク先設定用
        Dim LinkInfo = "0|1|2|3|--|5|6|7|8|9|10|--"
        ' The current base-floor picture name is read from the configuration value M90_yobi7.
        Dim LinkPic = PhoneKeySearchConfig.M90_yobi7.Trim()

        '表示用
        Dim LinkText = LNKDIV_BaseFloor

        'パネル内項目クリア
        PnlLinkSet.Tag = LinkInfo
        PnlLinkSet1.Tag = LinkPic
        PnlLinkSet2.Tag = LinkText

        ' The panel is reset as in Icon_LinkEdit, but the division selector and its label are
        ' hidden and Clear is disabled, because the base floor has only a picture to choose.
        LblLinkTitle.Text = LNKDIV_BaseFloor
        CmbLinkBuilding.Text = ""
        CmbLinkFloor.Text = ""
        CmbLinkDepart.Text = ""
        CmbLinkPhone.Text = ""
        TxtLinkName.Text = ""
        TxtLinkS1.Text = ""
        TxtLinkS2.Text = ""
        TxtLinkS3.Text = ""
        TxtLinkS4.Text = ""
        TxtLinkS5.Text = ""
        CmbLinkDiv.Hide()
        LblLinkDivTitle.Hide()
        BtnLinkClear.Enabled = False

        ' CmbLinkPic is filled with picture entries before the sub-panels are hidden, and
        ' PnlLinkSet3 is moved to position (36, 80) so the picture selector takes the free space.
        Call CreateItemList(CmbLinkPic, "pic", "")
        PnlLinkSet1.Hide()
        PnlLinkSet2.Hide()
        TxtLinkName.Hide()
        CmbLinkPic.Show()
        PnlLinkSet3.Top = 80
        PnlLinkSet3.Left = 36
        PnlLinkSet3.Show()
        LblLinkPrefix.Hide()
        ' The caption shows an example path built from SysIni_BasePath followed by
        ' SysIni_JpegInputDir.
        Dim JpegDir As String = SysIni_BasePath & SysIni_JpegInputDir
        LblLinkCaption.Text = "ベース図面（例：" & JpegDir & "\レイアウト●●.jpg）"

        ChkExactMatching2.Hide()
        ChkImageConv.Hide()

        CmbLinkDiv.Enabled = False

        'Pic設定
        CmbLinkPic.Text = LinkPic

        PnlLinkSet.Show()

    End Sub

#End Region

#Region "アイコン移動"


    '=========================================================================================================
    '　処理概要　：　アイコン移動スタート
    '　　引き数　：　なし
    '　　戻り値　：　なし
    '=========================================================================================================
    Private Sub Icon_MoveStart(ByVal iconInfo As String)
        ' Nothing is done while an input is pending.
        If IsInputWaiting("", True) = True Then
            Exit Sub
        End If

        ' Here field 0 of the tag is the arrange code used to look up the device record. A lookup
        ' that does not return "OK" ends the move silently.
        Dim IconCode = GetSplitData(0, iconInfo, "|")

        '検索対象の更新  **********************************************************************************
        Dim DevArrange As New ClassDevArrange

        Try
            '更新対象データの取得  ****************************************************************************
            DevArrange.KeyD_DevArrange.M01_ArrangeCode = IconCode

            If DevArrange.DeviceSelect(13, DevArrange.KeyD_DevArrange, "", 0, 0, 0, 0, "") <> "OK" Then
                Exit Sub
            End If

            ' IconMoveInfo is cleared and then filled with everything the move needs: the tag, the
            ' code, the picture-box index, the on-screen start position, the picture path from
            ' field 18, the department, and the stored normal and split positions.
            With IconMoveInfo
                .Clear()
                .Mode = "IconMove"
                .IconTag = iconInfo
                .ArrangeCode = IconCode
                .IconIndex = GetIconIndex(IconCode)
                Dim PictureBox As PictureBox = PictureBox_DevArrange(.IconIndex)

                ' The start position is taken from the picture box on screen, while the DB_ values
                ' come from the database record, so the two sets can differ.
                .StartPositionTop = PictureBox.Top
                .StartPositionLeft = PictureBox.Left
                .PicturePath = GetSplitData(18, .IconTag, "|").Trim
                .DepartCode = DevArrange.Back_DevArrange(0).M01_DepartCode.Trim
                .DB_IconTop = Convert.ToInt32(DevArrange.Back_DevArrange(0).M01_IconTop)
                .DB_IconLeft = Convert.ToInt32(DevArrange.Back_DevArrange(0).M01_IconLeft)
                .DB_SplitIconTop = Convert.ToInt32(DevArrange.Back_DevArrange(0).M01_SplitIconTop)
                .DB_SplitIconLeft = Convert.ToInt32(DevArrange.Back_DevArrange(0).M01_SplitIconLeft)
                .IsHighlight = False

                ' The highlight border is 2 pixels larger on every side. A 32x32 icon at (100, 50)
                ' gets a 36x36 border at (98, 48).
                PicHilightBorder.Width = PictureBox.Width + 4
                PicHilightBorder.Height = PictureBox.Height + 4
                PicHilightBorder.Left = PictureBox.Left - 2
                PicHilightBorder.Top = PictureBox.Top - 2

                PicHilightBorder.Show()
                ' The border is brought to the front first and the icon after it, so the icon
                ' stays drawn on top of its border.
                PicHilightBorder.BringToFront()
                PictureBox.BringToFront()

                ' With KeyPreview on, the form receives key events before its controls during the
                ' move.
                Me.KeyPreview = True

                PicFloor.Focus()
            End With

        Catch exp As Exception
            '画面表示処理中エラー
            MessageBox.Show("アイコン " & IconCode & " は移動できません。マスタ内容を確認してください。" & "(" & exp.Message & ")", System.Reflection.MethodBase.GetCurrentMethod().Name, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            DevArrange = Nothing
        End Try

    End Sub
#End Region
#Region "アイコン削除"


    '=========================================================================================================
    '　処理概要　：　アイコン削除
    '　　引き数　：　なし
    '　　戻り値　：　なし
    '=========================================================================================================
    Private Sub Icon_Delete(ByVal iconInfo As String)
        If IsInputWaiting("", True) = True Then
            Exit Sub
        End If

        ' Field 0 is the icon's own code and field 4 the icon type used for the name and link
        ' lookups.
        Dim IconCode = GetSplitData(0, iconInfo, "|")
        Dim IconType = GetSplitData(4, iconInfo, "|")

        Dim ParentIconType = GetSplitData(11, iconInfo, "|")

        'リンク先設定用
        Dim LinkInfo = GetIconData(IconType, ParentIconType, "Yobi25", "Sub").Trim
        Dim IconName = GetIconData(IconType, ParentIconType, "Remarks", "Sub").Trim
        ' Field 18 is reduced to the text after its last backslash. For example, "C:\pics\a.jpg"
        ' becomes "a.jpg", and a path with no backslash is kept whole.
        Dim PicPath = GetSplitData(18, iconInfo, "|")
        Dim wk() As String = PicPath.Split("\")
        PicPath = wk(wk.Length - 1)
        ' The confirmation lists name, code, link and image. Answering No leaves the icon
        ' untouched.
        If MessageBox.Show("このアイコンをフロア図面から削除します。よろしいですか？" & vbCrLf & vbCrLf & _
                           "アイコン名：" & IconName & vbCrLf & _
                           "識別コード：" & IconCode & vbCrLf & _
                           "リンク情報：" & LinkInfo & vbCrLf & _
                           "画像名：" & PicPath, "削除確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
            Exit Sub
        End If

        ' The device row is not removed; its delflg column is set to "9" through Update_Device.
        Dim UpdColumn() As String = {"delflg", "9"}
        Update_Device(IconCode, UpdColumn)

        ' The floor is redrawn with the current diagram name, so the deleted icon disappears from
        ' the view.
        Call Floor_Change(R_ParaDiagramName, "")

    End Sub

#End Region

End Class
