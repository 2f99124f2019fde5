' Builds an inquiry entry form from configuration records, checks the input, shows a preview
' panel, then saves the inquiry to the M60_PhJournal table and sends it as an Outlook mail. On
' load, Select_Config_Contact reads the form-level settings, InitDetailScreen creates the tab
' pages and their controls from the records PhoneContact1 to PhoneContact5, and Form_Init then
' adjusts the created controls it knows by name. While the screens are built, the link tables
' (ht_Pic, ht_Web, ht_File, ht_GetName), the label and attribute tables and tabIndexInfo are
' filled; the key, focus and link handlers read them later. The OK button runs MailPreview, which
' copies the input into the strValue fields, Data_PhJournal and the preview labels. MailSend
' relies on those values, so the send button only makes sense after a preview.
Imports DevClassLib
Imports System.IO

Public Class PhoneContact

    Public ResultMode As String          ' 重複した問い合わせ者などの場合、その検索コードを持たせる
    ''' <summary>
    ''' Filled from Environment.UserName on load and written to M60_AddId when the preview record is
    ''' built.
    ''' </summary>
    Private R_UserCode As String = ""
    ''' <summary>
    ''' Each ht_ table is keyed by control name and refilled on every InitDetailScreen call; the
    ''' Contains checks before Add mean the first record for a name wins and later duplicates are
    ''' ignored.
    ''' </summary>
    Private ht_Pic As New Hashtable    ' テキスト連携の編集キー(リストボックスに入っているコード) , 連携する画像コントロール名
    Private ht_Web As New Hashtable    ' テキスト連携の編集キー(リストボックスに入っているコード) , 連携するWebブラウザコントロール名
    Private ht_File As New Hashtable    ' ファイル検索ボタン連携キー(ファイルを得るコード) , 連携するTEXTコントロール名
    Private ht_GetName As New Hashtable ' 名称取得連携キー(取得ターゲットCode) , 取得ラベル

    ''' <summary>
    ''' ht_Remarks gets an entry for every non-header record, and MailPreview uses it for the
    ''' required-field message. ht_Attribute gets entries only from TextBox and ComboBox records
    ''' with a non-empty yobi20.
    ''' </summary>
    Private ht_Remarks As New Hashtable     ' キー(コントロール名) , 備考
    Private ht_Attribute As New Hashtable   ' キー(コントロール名) , 属性

    ''' <summary>
    ''' One entry per enabled TextBox or ComboBox, added in build order; tabIndexInfo_Cnt is the
    ''' real count, and every loop uses it instead of the array length, because the array keeps one
    ''' unused slot after a reset.
    ''' </summary>
    Private tabIndexInfo() As TabIndexInfo_type     ' フォーカス制御情報 Index,Page,TabIndex
    Private tabIndexInfo_Cnt As Integer
    ''' <summary>
    ''' Highest valid index of wConfig, or -1 when nothing was read; Get設定マスタ overwrites both fields
    ''' for each tab in turn.
    ''' </summary>
    Private wConfig_Cnt As Short = 0            ' 設定マスタ件数
    Private wConfig() As DevClassLib.ClassConfig.TYPE_Config       ' 設定マスタ
    ''' <summary>
    ''' Form-level settings: yobi1/yobi2 give the form height/width, yobi9 enables the OK button,
    ''' yobi11 is the mail recipient, yobi12 is the content length limit and yobi13 is the
    ''' attachment subfolder.
    ''' </summary>
    Private PhoneContact_Config As DevClassLib.ClassConfig.TYPE_Config
    ''' <summary>
    ''' Built by MailPreview and read by MailSend; InsertContact also changes it through its ByRef
    ''' parameter.
    ''' </summary>
    Private Data_PhJournal As DevClassLib.ClassPhJournal.Type_PhJournal
    Dim Form_Height As Integer
    Dim Form_Width As Integer
    ''' <summary>
    ''' The primary screen's working area is used only to place the form at the bottom-right when
    ''' Top and Left are both -1.
    ''' </summary>
    Dim Sagyou_heigth As Integer = Screen.PrimaryScreen.WorkingArea.Height     ' マルチディスプレイ考慮
    Dim Sagyou_width As Integer = Screen.PrimaryScreen.WorkingArea.Width

    ''' <summary>
    ''' Shown in LblAddress by the preview, and MailSend takes the recipient from that label rather
    ''' than from this field.
    ''' </summary>
    Dim MailAddress_To As String = ""
    ''' <summary>
    ''' Always ends with a backslash after load, so MailSend can append a file name directly.
    ''' </summary>
    Dim AttachmentPath As String = ""

    '格納用変数
    Dim strValue106 As String = ""
    ''' <summary>
    ''' The strValue fields are assigned only when a control with the matching name exists, so a
    ''' value left over from an earlier preview stays in place if its control is missing.
    ''' </summary>
    Dim strValue119 As String = ""
    Dim strValue104 As String = ""
    Dim strValue102 As String = ""
    Dim strValueDiv As String = ""      ' 問い合わせ区分
    Dim strValue103 As String = ""
    Dim strValueFile As String = ""    '添付ファイル格納用

    ''' <summary>
    ''' The recordset is shared by GetMaxRecordkey and CreateDepartList; cnn is opened and closed
    ''' through ClassDB around each database operation, with HiKg and HiKan passed along on every
    ''' connect.
    ''' </summary>
    Private lstrSQL As String
    Private lobjDevice As New ADODB.Recordset
    Private cnn As ADODB.Connection
    Private HiKg As String
    Private HiKan As String
    Private Yobi_su As Integer = 30

    Private Sub Me_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' フォーム初期処理
        Dim f_width As Integer = Me.Width
        Dim f_Height As Integer = Me.Height
        Dim F_Cls As New ClassCommon
        F_Cls.All_load(Me)

        'マルチディスプレイ考慮
        If Me.Top = -1 And Me.Left = -1 Then
            Me.Top = Sagyou_heigth - Me.Height
            Me.Left = Sagyou_width - Me.Width
        End If

        Me.Width = f_width      ' ALL_loadにより幅が再設定されるためここに設定 
        Me.Height = f_Height    ' ALL_loadにより高さが再設定されるためここに設定   

        R_UserCode = Environment.UserName
        ' The configuration must be read here, before the attachment path and Form_Init, because
        ' both use PhoneContact_Config.
        Select_Config_Contact()
        AttachmentPath = F_Cls.Get_Defalut("資料先Path") & PhoneContact_Config.M90_yobi13   ' 保存先格納用フォルダパス
        ' Only paths that start with ".." are resolved, and they resolve against the process's
        ' current directory; other relative paths are left unchanged.
        If AttachmentPath.StartsWith("..") Then
            AttachmentPath = Path.GetFullPath(AttachmentPath)
        End If
        If Not AttachmentPath.EndsWith("\") Then
            AttachmentPath &= "\"
        End If

        ' CreateDirectory does nothing if the folder already exists; any other failure, such as a
        ' bad path, is swallowed, and the later copy in MailSend then fails inside its own silent
        ' Try.
        Try
            Directory.CreateDirectory(AttachmentPath)
        Catch ex As Exception
            '存在する場合は何もしない
        End Try

        ' 画面項目設定初期処理
        InitDetailScreen()
        Form_Init()
        ResultMode = ""

    End Sub

    Private Sub PhoneContact_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' 最上位コントロールへフォーカスを設定
        Control_ForcusTop()
    End Sub

    '共通設定マスタ取得
    Private Sub Select_Config_Contact(Optional w_diviceChange As String = "")

        ' Reads the PhoneContact record with ConfigSelect mode 15; on "NG" the structure is
        ' cleared and the checks below fill in every default the form needs.
        Dim Conf_Cls As New ClassConfig
        ' レコードキー作成
        Conf_Cls.KeyD_Config.M90_configname = "PhoneContact"   ' 入力内容設定名

        If Conf_Cls.ConfigSelect(15, Conf_Cls.KeyD_Config, w_diviceChange) = "NG" Then
            Conf_Cls.ConfigClear(PhoneContact_Config)
        Else
            PhoneContact_Config = Conf_Cls.Get_Back_Config(0)
        End If

        ' パラメータ設定
        If Not IsNumeric(PhoneContact_Config.M90_yobi1) OrElse Val(PhoneContact_Config.M90_yobi1) < 0 Then
            PhoneContact_Config.M90_yobi1 = "664"
        End If
        If Not IsNumeric(PhoneContact_Config.M90_yobi2) OrElse Val(PhoneContact_Config.M90_yobi2) < 0 Then
            PhoneContact_Config.M90_yobi2 = "1170"
        End If
        ' A blank yobi9 becomes "1", which Form_Init treats as leaving the OK button enabled.
        If PhoneContact_Config.M90_yobi9.Trim = "" Then
            PhoneContact_Config.M90_yobi9 = "1"
        End If
        If PhoneContact_Config.M90_yobi11.Trim = "" Then
            PhoneContact_Config.M90_yobi11 = "helpdesk@contact.example"
        End If
        MailAddress_To = PhoneContact_Config.M90_yobi11.Trim

        ' yobi12:文字数制限
        If Not IsNumeric(PhoneContact_Config.M90_yobi2) OrElse Val(PhoneContact_Config.M90_yobi12) < 240 Then
            PhoneContact_Config.M90_yobi12 = "500"
        End If
        If PhoneContact_Config.M90_yobi13.Trim = "" Then
            PhoneContact_Config.M90_yobi13 = "DevArrangeAttachment"
        End If

        ' Val returns a Double that is implicitly narrowed to Integer; the defaults above ensure
        ' both values are numeric by this point.
        Form_Height = Val(PhoneContact_Config.M90_yobi1)
        Form_Width = Val(PhoneContact_Config.M90_yobi2)

    End Sub

    Private Sub Form_Init()

        ' 必要なコントロールのプロパティを設定する
        Select Case PhoneContact_Config.M90_yobi9.Trim
            Case "1"
                ' 登録ボタン有効：初期値
            Case "0"
                Pf_OK.Enabled = False                ' 登録ボタン使用不可
        End Select

        Dim ctlProp_Ctrl As Control
        ' Only direct children of each tab page are visited, which matches how InitDetailScreenTab
        ' adds its controls.
        For Each ctlProp_Tab As TabPage In TabControl1.TabPages
            For Each ctlProp_Ctrl In ctlProp_Tab.Controls
                Select Case Trim(ctlProp_Ctrl.Name)
                    Case "CmbDepart"
                        ctlProp_Ctrl.ImeMode = ImeMode.On
                        ' Set editable so a department not in the list can be typed; the list
                        ' itself comes from M01_Phone through CreateDepartList.
                        DirectCast(ctlProp_Ctrl, ComboBox).DropDownStyle = ComboBoxStyle.DropDown
                        CreateDepartList(ctlProp_Ctrl)  ' 問い合わせ部署プルダウン
                    Case "Txt106"
                        ctlProp_Ctrl.ImeMode = ImeMode.On       ' 問い合わせ者：日本語入力
                    Case "Txt119"
                        ctlProp_Ctrl.ImeMode = ImeMode.On       ' 担当者:日本語入力
                    Case "Txt104"
                        ctlProp_Ctrl.ImeMode = ImeMode.Off      ' 内線番号:半角
                    Case "CmbAddress"
                        Dim Cmb As ComboBox = DirectCast(ctlProp_Ctrl, ComboBox)
                        Cmb.ImeMode = ImeMode.Off      ' メールアドレス:半角
                        Cmb.DropDownStyle = ComboBoxStyle.DropDown  ' ドロップダウンリスト使用不可
                        ' GetOutlookMailAddress returns an empty array when Outlook or its
                        ' accounts cannot be reached; in that case the combo keeps its configured
                        ' content.
                        Dim Addresses As String() = GetOutlookMailAddress()
                        If Addresses.Length > 0 Then
                            Cmb.Items.Clear()
                            Cmb.Items.AddRange(Addresses)
                            Cmb.Text = Addresses(0)
                        End If
                    Case "Txt102"
                        Dim Txt102 As TextBox = DirectCast(ctlProp_Ctrl, TextBox)
                        Txt102.ImeMode = ImeMode.Off      ' メールアドレス:半角
                        'メールアドレスセット
                        Dim Addresses As String() = GetOutlookMailAddress()
                        If Addresses.Length > 0 Then
                            Txt102.Text = Addresses(0)
                        End If
                    Case "CmbContactDiv"
                        ctlProp_Ctrl.ImeMode = ImeMode.Off      ' 問い合わせ区分:半角
                    Case "Txt103"
                        ctlProp_Ctrl.ImeMode = ImeMode.On       ' 問い合わせ内容:日本語入力
                    Case "TxtFilePath"
                        ' 添付ファイルTextBoxのプロパティを設定
                        Dim Txt As TextBox = DirectCast(ctlProp_Ctrl, TextBox)
                        Txt.ImeMode = ImeMode.Off
                        ' The drag-and-drop handlers are attached here by name, because the
                        ' configuration builder does not wire drag events.
                        Txt.AllowDrop = True
                        AddHandler Txt.DragEnter, AddressOf TxtFilePath_DragEnter
                        AddHandler Txt.DragDrop, AddressOf TxtFilePath_DragDrop
                    Case "BtnFile"

                    Case Else

                End Select
            Next
        Next

    End Sub
    ''' <summary>
    ''' Resets every TextBox, CheckBox and ComboBox on all tabs; TextLink runs for each emptied
    ''' TextBox so linked pictures, browsers and name labels follow the empty value.
    ''' </summary>
    Private Sub ClearRecordInfo()

        ' 画面項目クリア
        Dim CtrlName As String = ""
        Try
            For Each ctlProp_Tab As TabPage In TabControl1.TabPages
                For Each ctlProp_Ctrl As Control In ctlProp_Tab.Controls
                    ' Keeps the name of the last control reached so the error message can show
                    ' where clearing stopped.
                    CtrlName = "コントロール名:" & ctlProp_Ctrl.Name
                    If TypeOf (ctlProp_Ctrl) Is TextBox Then
                        DirectCast(ctlProp_Ctrl, TextBox).Text = ""
                        TextLink(ctlProp_Ctrl)
                    ElseIf TypeOf (ctlProp_Ctrl) Is CheckBox Then
                        DirectCast(ctlProp_Ctrl, CheckBox).Checked = False
                    ElseIf TypeOf (ctlProp_Ctrl) Is ComboBox Then
                        DirectCast(ctlProp_Ctrl, ComboBox).SelectedIndex = -1
                    Else

                    End If
                Next
            Next
        Catch ex As Exception
            MessageBox.Show("データクリア中にエラーが発生しました。" & vbCrLf & CtrlName & vbCrLf & ex.Message, ex.Source, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub InitDetailScreen()
        'データ設定
        ht_Pic.Clear()  '画像連携クリア
        ht_Web.Clear()  'Webブラウザ連携クリア
        ht_File.Clear() 'ファイル検索クリア
        ht_GetName.Clear() '名称取得クリア
        ht_Remarks.Clear() '備考クリア
        ht_Attribute.Clear() '属性クリア

        ' Leaves one empty element while the count is zero; the first enabled TextBox or ComboBox
        ' overwrites it.
        ReDim tabIndexInfo(0)
        tabIndexInfo_Cnt = 0


        Dim tabIndex As Integer
        ' Example: tabIndex 3 reads config "PhoneContact3" and fills TabPages(2).
        For tabIndex = 1 To 5
            InitDetailScreenTab(tabIndex, "PhoneContact" & tabIndex)
        Next

        ' A copy is walked: Mono's TabPages enumerator skips the page after a removed one.
        For Each tp As TabPage In TabControl1.TabPages.Cast(Of TabPage).ToArray()
            ' A page with no controls means its configuration was missing or produced nothing, so
            ' it is removed after every page has been built.
            If tp.Controls.Count = 0 Then
                TabControl1.TabPages.Remove(tp)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds one tab from configuration records.
    ''' </summary>
    Private Sub InitDetailScreenTab(ParaTabIndex As Integer, ParaConfigName As String)

        Dim wtext As String = ""
        Dim wConfigName As String = ""
        Dim WLebel As System.Windows.Forms.Label
        Dim WTextBox As System.Windows.Forms.TextBox
        Dim WCheckBox As System.Windows.Forms.CheckBox
        Dim WComboBox As System.Windows.Forms.ComboBox
        Dim WPictureBox As System.Windows.Forms.PictureBox
        Dim WWebBrowser As WebBrowser
        Dim WButton As Button
        Dim wvalue As String = ""
        Dim wfont As String = ""
        Dim wSize As Single = 9
        Dim wTabIndex As Integer = 0

        ' Record fields map as follows: yobi2 is the type, yobi3 the name, yobi4 the text, yobi5-8
        ' the bounds, yobi11/12 the HTML colors, yobi13/14 the font, yobi16 the enable flag,
        ' yobi20 the attribute, yobi21/22 the link and yobi23 the tab index. Any exception, such
        ' as a non-numeric coordinate, aborts the rest of this tab and shows wtext to identify the
        ' record.
        Try
            wConfigName = ParaConfigName
            Get設定マスタ(wConfigName)
            ' Adds at most one page per call, so calls must come in ascending order. Example: a
            ' designer with one tab and a call for 2 gives TabCount 1 < 2, a page is added, and
            ' index 1 exists.
            If TabControl1.TabCount < ParaTabIndex Then
                TabControl1.TabPages.Add("")
            End If

            Dim wTabPage As TabPage = TabControl1.TabPages(ParaTabIndex - 1)
            ' With no records the page gets an empty caption and no controls, so InitDetailScreen
            ' removes it afterwards.
            If wConfig_Cnt < 0 Then
                wTabPage.Text = ""
                Exit Sub
            End If


            '項目を変更するにはconfigsyuの初期値を書き換える
            Dim ConfigLoopCnt As Integer
            For ConfigLoopCnt = 0 To wConfig_Cnt
                wtext = wConfigName & ",処理項目:" & ConfigLoopCnt
                With wConfig(ConfigLoopCnt)
                    If .M90_yobi1 = "9" Then ' コントロール画面用の設定ではない
                        Continue For
                    End If

                    ' Record number 0 is the tab header: its value becomes the caption and its
                    ' yobi12 the page color.
                    If .M90_number = 0 Then
                        wTabPage.Text = .M90_value

                        wvalue = .M90_yobi12.Trim             ' 配置タブBackColor
                        If wvalue <> "" Then
                            wTabPage.BackColor = ColorTranslator.FromHtml(wvalue)
                        End If

                    Else
                        wtext = wtext & ",Type:" & .M90_yobi2

                        ' Registered before the type check, so even unsupported or untyped records
                        ' get a display name here.
                        If Not ht_Remarks.Contains(.M90_yobi3) Then
                            ht_Remarks.Add(.M90_yobi3, .M90_remarks)
                        End If

                        Select Case .M90_yobi2.ToUpper.Trim  ' Type
                            Case "LABEL"
                                WLebel = New System.Windows.Forms.Label

                                WLebel.Name = .M90_yobi3
                                WLebel.Text = .M90_yobi4
                                ' The strings are converted to Integer implicitly; a non-numeric
                                ' value throws and ends this tab's build at the outer Catch.
                                WLebel.Left = .M90_yobi5   ' 座標 left 
                                WLebel.Top = .M90_yobi6   ' 座標 Top
                                WLebel.Width = .M90_yobi7   ' 座標 Width
                                WLebel.Height = .M90_yobi8   ' 座標 Height

                                wvalue = .M90_yobi11.Trim             ' ForeColor
                                If wvalue <> "" Then
                                    WLebel.ForeColor = ColorTranslator.FromHtml(wvalue)
                                End If
                                wvalue = .M90_yobi12.Trim             ' BackColor
                                If wvalue <> "" Then
                                    WLebel.BackColor = ColorTranslator.FromHtml(wvalue)
                                End If
                                wvalue = .M90_yobi13.Trim           ' Font名 
                                If wvalue <> "" Then
                                    wfont = wvalue
                                Else
                                    ' When no font name is set, "ＭＳ ゴシック" is used, and a
                                    ' non-numeric size becomes 11.25. Each branch sets both values
                                    ' again, so nothing carries over from the previous record.
                                    wfont = "ＭＳ ゴシック"
                                End If
                                wvalue = .M90_yobi14.Trim             ' Fontサイズ 
                                If IsNumeric(wvalue) Then
                                    wSize = CType(wvalue, Single)
                                Else
                                    wSize = 11.25
                                End If
                                WLebel.Font = New Font(wfont, wSize, FontStyle.Regular)
                                wvalue = .M90_yobi16.Trim.ToUpper    ' Enable
                                ' Only "FALSE" or "0" disables the control; blank or any other
                                ' text leaves it enabled.
                                If wvalue = "FALSE" Or wvalue = "0" Then
                                    WLebel.Enabled = False
                                End If

                                WLebel.Tag = .M90_value     ' Value

                                wTabPage.Controls.Add(WLebel)                 ' Labelを貼り付け

                            Case "TEXTBOX"
                                WTextBox = New System.Windows.Forms.TextBox

                                WTextBox.Name = .M90_yobi3
                                WTextBox.Text = .M90_yobi4
                                WTextBox.Left = .M90_yobi5   ' 座標 left 
                                WTextBox.Top = .M90_yobi6   ' 座標 Top
                                WTextBox.Width = .M90_yobi7   ' 座標 Width
                                WTextBox.Height = .M90_yobi8   ' 座標 Height
                                ' MaxLength is applied only when yobi9 is numeric, so the TextBox
                                ' default limit stays otherwise.
                                If IsNumeric(.M90_yobi9) Then
                                    WTextBox.MaxLength = .M90_yobi9
                                End If
                                If .M90_yobi10.ToLower.Contains("multi") Then
                                    WTextBox.Multiline = True
                                End If
                                wvalue = .M90_yobi11.Trim             ' ForeColor
                                If wvalue <> "" Then
                                    WTextBox.ForeColor = ColorTranslator.FromHtml(wvalue)
                                End If
                                wvalue = .M90_yobi12.Trim             ' BackColor
                                If wvalue <> "" Then
                                    WTextBox.BackColor = ColorTranslator.FromHtml(wvalue)
                                End If
                                wvalue = .M90_yobi13.Trim           ' Font名 
                                If wvalue <> "" Then
                                    wfont = wvalue
                                Else
                                    wfont = "ＭＳ ゴシック"
                                End If
                                wvalue = .M90_yobi14.Trim             ' Fontサイズ 
                                If IsNumeric(wvalue) Then
                                    wSize = CType(wvalue, Single)
                                Else
                                    wSize = 11.25
                                End If
                                WTextBox.Font = New Font(wfont, wSize, FontStyle.Regular)
                                wvalue = .M90_yobi16.Trim.ToUpper    ' Enable
                                If wvalue = "FALSE" Or wvalue = "0" Then
                                    WTextBox.Enabled = False
                                End If
                                ' A numeric yobi23 sets TabIndex directly; otherwise a per-tab
                                ' counter starting at 0 is used. Example: three records without
                                ' yobi23 get 0, 1 and 2, which can coincide with explicit values.
                                wvalue = .M90_yobi23.Trim
                                If IsNumeric(wvalue) Then
                                    WTextBox.TabIndex = CType(.M90_yobi23, Integer)
                                Else
                                    WTextBox.TabIndex = wTabIndex
                                    wTabIndex += 1
                                End If
                                ' Only enabled boxes stop on Tab and enter tabIndexInfo, so
                                ' disabled ones are skipped by Enter/Up/Down navigation. BackColor
                                ' is recorded after yobi12 is applied, so LostFocus can restore
                                ' the configured color.
                                WTextBox.TabStop = WTextBox.Enabled
                                If WTextBox.TabStop Then
                                    ReDim Preserve tabIndexInfo(tabIndexInfo_Cnt)
                                    tabIndexInfo(tabIndexInfo_Cnt).Index = WTextBox.TabIndex
                                    tabIndexInfo(tabIndexInfo_Cnt).Name = WTextBox.Name
                                    tabIndexInfo(tabIndexInfo_Cnt).Page = ParaTabIndex - 1
                                    tabIndexInfo(tabIndexInfo_Cnt).BackColor = WTextBox.BackColor
                                    tabIndexInfo_Cnt += 1
                                End If

                                WTextBox.Tag = .M90_value     ' Value

                                ' The same handlers serve ComboBoxes; they tell the two types
                                ' apart from the sender.
                                AddHandler WTextBox.KeyDown, AddressOf TextBox_KeyDown
                                AddHandler WTextBox.GotFocus, AddressOf TextBox_GotFocus
                                AddHandler WTextBox.LostFocus, AddressOf TextBox_LostFocus

                                wTabPage.Controls.Add(WTextBox)                 ' WTextBoxを貼り付け

                                ' MailPreview treats a control as required when this attribute
                                ' contains "必須".
                                wvalue = .M90_yobi20.Trim             ' 属性
                                If wvalue <> "" Then
                                    If Not ht_Attribute.Contains(WTextBox.Name) Then
                                        ht_Attribute.Add(WTextBox.Name, wvalue)
                                    End If
                                End If

                                ' ToUpper leaves the Japanese prefix unchanged and only normalizes
                                ' the type name. yobi22 holds the target control name, and for
                                ' GETNAME it may be "label,extra", which TextLink splits.
                                wvalue = .M90_yobi21.Trim.ToUpper
                                Select Case wvalue
                                    Case "連携:PICTUREBOX"
                                        If Not ht_Pic.Contains(WTextBox.Name) Then  ' 連携先コントロール登録
                                            ht_Pic.Add(WTextBox.Name, .M90_yobi22)
                                        End If

                                    Case "連携:WEBBROWSER"
                                        If Not ht_Web.Contains(WTextBox.Name) Then  ' 連携先コントロール登録
                                            ht_Web.Add(WTextBox.Name, .M90_yobi22)
                                        End If

                                    Case "連携:GETNAME"
                                        If Not ht_GetName.Contains(WTextBox.Name) Then  ' 名称取得
                                            ht_GetName.Add(WTextBox.Name, .M90_yobi22)
                                        End If

                                End Select

                            ' CheckBoxes get no key or focus handlers and no tabIndexInfo entry,
                            ' so Enter/Up/Down navigation passes over them.
                            Case "CHECKBOX"
                                WCheckBox = New System.Windows.Forms.CheckBox

                                WCheckBox.Name = .M90_yobi3
                                WCheckBox.Text = .M90_yobi4
                                WCheckBox.Left = .M90_yobi5   ' 座標 left 
                                WCheckBox.Top = .M90_yobi6   ' 座標 Top
                                WCheckBox.Width = .M90_yobi7   ' 座標 Width
                                WCheckBox.Height = .M90_yobi8   ' 座標 Height

                                wvalue = .M90_yobi11.Trim             ' ForeColor
                                If wvalue <> "" Then
                                    WCheckBox.ForeColor = ColorTranslator.FromHtml(wvalue)
                                End If
                                wvalue = .M90_yobi12.Trim             ' BackColor
                                If wvalue <> "" Then
                                    WCheckBox.BackColor = ColorTranslator.FromHtml(wvalue)
                                End If
                                wvalue = .M90_yobi13.Trim           ' Font名 
                                If wvalue <> "" Then
                                    wfont = wvalue
                                Else
                                    wfont = "ＭＳ ゴシック"
                                End If
                                wvalue = .M90_yobi14.Trim             ' Fontサイズ 
                                If IsNumeric(wvalue) Then
                                    wSize = CType(wvalue, Single)
                                Else
                                    wSize = 11.25
                                End If
                                WCheckBox.Font = New Font(wfont, wSize, FontStyle.Regular)
                                wvalue = .M90_yobi16.Trim.ToUpper    ' Enable
                                If wvalue = "FALSE" Or wvalue = "0" Then
                                    WCheckBox.Enabled = False
                                End If
                                wvalue = .M90_yobi23.Trim
                                If IsNumeric(wvalue) Then
                                    WCheckBox.TabIndex = CType(.M90_yobi23, Integer)
                                Else
                                    WCheckBox.TabIndex = wTabIndex
                                    wTabIndex += 1
                                End If
                                WCheckBox.TabStop = WCheckBox.Enabled

                                WCheckBox.Tag = .M90_value     ' Value

                                wTabPage.Controls.Add(WCheckBox)                 ' WCheckBoxを貼り付け

                            Case "COMBOBOX"
                                WComboBox = New System.Windows.Forms.ComboBox

                                WComboBox.Name = .M90_yobi3
                                ' DropDownList means the focus highlight and Up/Down handling skip
                                ' this combo unless Form_Init later switches it to DropDown.
                                WComboBox.DropDownStyle = ComboBoxStyle.DropDownList
                                WComboBox.Left = .M90_yobi5   ' 座標 left 
                                WComboBox.Top = .M90_yobi6   ' 座標 Top
                                WComboBox.Width = .M90_yobi7   ' 座標 Width
                                WComboBox.Height = .M90_yobi8   ' 座標 Height

                                wvalue = .M90_yobi11.Trim             ' ForeColor
                                If wvalue <> "" Then
                                    WComboBox.ForeColor = ColorTranslator.FromHtml(wvalue)
                                End If
                                wvalue = .M90_yobi12.Trim             ' BackColor
                                If wvalue <> "" Then
                                    WComboBox.BackColor = ColorTranslator.FromHtml(wvalue)
                                End If
                                wvalue = .M90_yobi13.Trim           ' Font名 
                                If wvalue <> "" Then
                                    wfont = wvalue
                                Else
                                    wfont = "ＭＳ ゴシック"
                                End If
                                wvalue = .M90_yobi14.Trim             ' Fontサイズ 
                                If IsNumeric(wvalue) Then
                                    wSize = CType(wvalue, Single)
                                Else
                                    wSize = 11.25
                                End If
                                WComboBox.Font = New Font(wfont, wSize, FontStyle.Regular)
                                ' The list is built from yobi4 before the enable and tab settings;
                                ' a list error only shows a message and leaves the list empty.
                                MakeListItems(WComboBox, wConfig(ConfigLoopCnt))


                                wvalue = .M90_yobi16.Trim.ToUpper   ' Enable
                                If wvalue = "FALSE" Or wvalue = "0" Then
                                    WComboBox.Enabled = False
                                End If
                                wvalue = .M90_yobi23.Trim
                                If IsNumeric(wvalue) Then
                                    WComboBox.TabIndex = CType(.M90_yobi23, Integer)
                                Else
                                    WComboBox.TabIndex = wTabIndex
                                    wTabIndex += 1
                                End If
                                WComboBox.TabStop = WComboBox.Enabled
                                If WComboBox.TabStop Then
                                    ReDim Preserve tabIndexInfo(tabIndexInfo_Cnt)
                                    tabIndexInfo(tabIndexInfo_Cnt).Index = WComboBox.TabIndex
                                    tabIndexInfo(tabIndexInfo_Cnt).Name = WComboBox.Name
                                    tabIndexInfo(tabIndexInfo_Cnt).Page = ParaTabIndex - 1
                                    tabIndexInfo(tabIndexInfo_Cnt).BackColor = WComboBox.BackColor
                                    tabIndexInfo_Cnt += 1
                                End If

                                WComboBox.Tag = .M90_value     ' Value

                                AddHandler WComboBox.KeyDown, AddressOf TextBox_KeyDown
                                AddHandler WComboBox.GotFocus, AddressOf TextBox_GotFocus
                                AddHandler WComboBox.LostFocus, AddressOf TextBox_LostFocus

                                wTabPage.Controls.Add(WComboBox)                 ' WComboBoxを貼り付け

                                wvalue = .M90_yobi20.Trim             ' 属性
                                If wvalue <> "" Then
                                    If Not ht_Attribute.Contains(WComboBox.Name) Then
                                        ht_Attribute.Add(WComboBox.Name, wvalue)
                                    End If
                                End If
                            Case "PICTUREBOX"
                                WPictureBox = New System.Windows.Forms.PictureBox
                                WPictureBox.Name = .M90_yobi3
                                WPictureBox.SizeMode = PictureBoxSizeMode.Zoom
                                WPictureBox.BorderStyle = BorderStyle.FixedSingle
                                wvalue = .M90_yobi4.Trim    '初期値
                                If wvalue <> "" Then
                                    ' ImageLocation takes a file path or URL and loads it into the
                                    ' zoomed picture.
                                    WPictureBox.ImageLocation = wvalue
                                End If
                                WPictureBox.Left = .M90_yobi5   ' 座標 left 
                                WPictureBox.Top = .M90_yobi6   ' 座標 Top
                                WPictureBox.Width = .M90_yobi7   ' 座標 Width
                                WPictureBox.Height = .M90_yobi8   ' 座標 Height
                                wvalue = .M90_yobi12.Trim             ' BackColor
                                If wvalue <> "" Then
                                    WPictureBox.BackColor = ColorTranslator.FromHtml(wvalue)
                                End If
                                wvalue = .M90_yobi16.Trim.ToUpper    ' Enable
                                If wvalue = "FALSE" Or wvalue = "0" Then
                                    WPictureBox.Enabled = False
                                End If


                                wTabPage.Controls.Add(WPictureBox)

                            Case "WEBBROWSER"
                                WWebBrowser = New System.Windows.Forms.WebBrowser
                                WWebBrowser.Name = .M90_yobi3
                                WWebBrowser.Left = .M90_yobi5   ' 座標 left 
                                WWebBrowser.Top = .M90_yobi6   ' 座標 Top
                                WWebBrowser.Width = .M90_yobi7   ' 座標 Width
                                WWebBrowser.Height = .M90_yobi8   ' 座標 Height
                                wvalue = .M90_yobi16.Trim.ToUpper    ' Enable
                                If wvalue = "FALSE" Or wvalue = "0" Then
                                    WWebBrowser.Enabled = False
                                End If
                                ' Script errors are suppressed so pages shown through a TextBox
                                ' link do not open script error dialogs.
                                WWebBrowser.ScriptErrorsSuppressed = True          'JavaScriptエラーを非表示
                                wTabPage.Controls.Add(WWebBrowser)

                            Case "BUTTON"
                                WButton = New System.Windows.Forms.Button

                                WButton.Name = .M90_yobi3
                                WButton.Text = .M90_yobi4
                                WButton.Left = .M90_yobi5   ' 座標 left 
                                WButton.Top = .M90_yobi6   ' 座標 Top
                                WButton.Width = .M90_yobi7   ' 座標 Width
                                WButton.Height = .M90_yobi8   ' 座標 Height

                                wvalue = .M90_yobi11.Trim             ' ForeColor
                                If wvalue <> "" Then
                                    WButton.ForeColor = ColorTranslator.FromHtml(wvalue)
                                End If
                                wvalue = .M90_yobi12.Trim             ' BackColor
                                If wvalue <> "" Then
                                    WButton.BackColor = ColorTranslator.FromHtml(wvalue)
                                End If
                                wvalue = .M90_yobi13.Trim           ' Font名 
                                If wvalue <> "" Then
                                    wfont = wvalue
                                Else
                                    wfont = "ＭＳ ゴシック"
                                End If
                                wvalue = .M90_yobi14.Trim             ' Fontサイズ 
                                If IsNumeric(wvalue) Then
                                    wSize = CType(wvalue, Single)
                                Else
                                    wSize = 11.25
                                End If
                                WButton.Font = New Font(wfont, wSize, FontStyle.Regular)

                                wvalue = .M90_yobi16.Trim.ToUpper    ' Enable
                                If wvalue = "FALSE" Or wvalue = "0" Then
                                    WButton.Enabled = False
                                End If
                                wvalue = .M90_yobi23.Trim
                                If IsNumeric(wvalue) Then
                                    WButton.TabIndex = CType(.M90_yobi23, Integer)
                                Else
                                    WButton.TabIndex = wTabIndex
                                    wTabIndex += 1
                                End If
                                WButton.TabStop = WButton.Enabled
                                ' Every configured button gets the file-search handler; the
                                ' TextBox it fills comes from the ht_File entry registered below.
                                AddHandler WButton.Click, AddressOf Pf_FileSearch_Click
                                wTabPage.Controls.Add(WButton)

                                wvalue = .M90_yobi21.Trim.ToUpper     ' 連携コントロール
                                If wvalue = "連携:FILESEARCH" Then
                                    If Not ht_File.Contains(WButton.Name) Then
                                        ht_File.Add(WButton.Name, .M90_yobi22)
                                    End If
                                End If

                            ' A record with no type is skipped without a message.
                            Case ""
                                ' 種別未設定の項目は対象外

                            Case Else
                                ' An unknown type shows a notice and the loop continues with the
                                ' next record.
                                System.Windows.Forms.MessageBox.Show("未対応のコントロールです。マスタ設定を確認して下さい。" & vbCrLf & wConfigName & "(" & wConfig(ConfigLoopCnt).M90_number & ") 種別:" & wConfig(ConfigLoopCnt).M90_yobi2, "入力画面作成", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)

                        End Select
                    End If

                End With
            Next

        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show("入力画面作成中にエラーが発生しました。マスタ設定を確認して下さい。" & vbCrLf & wtext & vbCrLf & ex.Message, ex.Source, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub TextBox_GotFocus(sender As Object, e As EventArgs)
        ' テキスト・ボックス用黄色表示処理
        Dim CtrlName As String = ""
        Dim targetTextBox As Control

        ' The exact-type checks mean subclasses of TextBox or ComboBox are ignored; a DropDownList
        ' combo also returns without highlighting.
        If sender.GetType().Equals(GetType(System.Windows.Forms.TextBox)) Then
            targetTextBox = DirectCast(sender, Control)
        ElseIf sender.GetType().Equals(GetType(System.Windows.Forms.ComboBox)) Then
            If DirectCast(sender, ComboBox).DropDownStyle = ComboBoxStyle.DropDown Then
                targetTextBox = DirectCast(sender, Control)
            Else
                Return
            End If
        Else
            Return
        End If


        Try
            CtrlName = targetTextBox.Name
            targetTextBox.BackColor = Color.Yellow
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show("GotFocus処理中にエラーが発生しました。マスタ設定を確認して下さい。" & vbCrLf & CtrlName & vbCrLf & ex.Message, ex.Source, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub TextBox_LostFocus(sender As Object, e As EventArgs)
        ' テキスト・ボックス用元の背景色に戻す
        Dim CtrlName As String = ""
        Dim targetTextBox As Control

        If sender.GetType().Equals(GetType(System.Windows.Forms.TextBox)) Then
            targetTextBox = DirectCast(sender, Control)
        ElseIf sender.GetType().Equals(GetType(System.Windows.Forms.ComboBox)) Then
            If DirectCast(sender, ComboBox).DropDownStyle = ComboBoxStyle.DropDown Then
                targetTextBox = DirectCast(sender, Control)
            Else
                Return
            End If
        Else
            Return
        End If

        Try

            ' Falls back to the system window color when no matching entry is found, for example
            ' for a disabled control or a Form_Init control with no record.
            Dim wColor As System.Drawing.Color = SystemColors.Window
            Dim tabPage As Integer = TabControl1.SelectedIndex
            Dim targetName As String = targetTextBox.Name
            CtrlName = targetName
            ' Only entries recorded for the currently selected page are searched, matched by name.
            For i As Integer = 0 To tabIndexInfo_Cnt - 1
                If tabIndexInfo(i).Page = tabPage And tabIndexInfo(i).Name = targetName Then
                    wColor = tabIndexInfo(i).BackColor
                    Exit For
                End If
            Next

            targetTextBox.BackColor = wColor

        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show("LostFocus処理中にエラーが発生しました。マスタ設定を確認して下さい。" & vbCrLf & CtrlName & vbCrLf & ex.Message, ex.Source, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub TextBox_KeyDown(sender As Object, e As KeyEventArgs)
        Dim targetTextBox As Control
        Dim controlType As String = "TextBox"

        If sender.GetType().Equals(GetType(System.Windows.Forms.TextBox)) Then
            targetTextBox = DirectCast(sender, Control)
        ElseIf sender.GetType().Equals(GetType(System.Windows.Forms.ComboBox)) Then
            targetTextBox = DirectCast(sender, Control)
            If DirectCast(sender, ComboBox).DropDownStyle = ComboBoxStyle.DropDown Then
                controlType = "ComboBox"
            Else
                controlType = "DropDownList"
            End If
        Else
            Return
        End If

        ' キー入力処理
        Select Case e.KeyCode
            ' Enter first runs TextLink for a TextBox, then opens any text starting with "http"
            ' (case-insensitive) through Process.Start, then moves focus.
            Case Keys.Enter
                If controlType = "TextBox" Then
                    TextLink(DirectCast(targetTextBox, TextBox))
                End If

                If (targetTextBox.Text.ToLower.StartsWith("http")) Then
                    ' webのリンクを開く
                    Process.Start(targetTextBox.Text)
                End If

                If controlType = "TextBox" Then
                    ' A multiline TextBox keeps focus so Enter can insert a new line.
                    If DirectCast(targetTextBox, TextBox).Multiline Then Exit Sub
                    TextBox_ForcusNext(targetTextBox.TabIndex)
                Else
                    TextBox_ForcusNext(targetTextBox.TabIndex)
                End If

            ' Up and Down move focus only from TextBoxes; combos keep the arrow keys for choosing
            ' an item.
            Case Keys.Up
                If controlType = "TextBox" Then
                    TextBox_ForcusPrevious(targetTextBox.TabIndex)
                End If

            Case Keys.Down
                If controlType = "TextBox" Then
                    TextBox_ForcusNext(targetTextBox.TabIndex)
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Chooses the largest recorded TabIndex below the current one on this page, or wraps to the
    ''' largest on the page. Example: indexes 0, 2, 5 and current 0 give no smaller one, so focus
    ''' wraps to 5.
    ''' </summary>
    Private Sub TextBox_ForcusPrevious(currentTabIndex As Integer)
        ' 1つ前のコントロールへフォーカスを設定
        Dim CtrlName As String = ""
        Try
            Dim targetName As String = ""
            Dim maxTabIndex As Integer = -1
            Dim tabPage As Integer = TabControl1.SelectedIndex
            ' 現在より小さいタブインデックスのコントロールを探す
            For i As Integer = 0 To tabIndexInfo_Cnt - 1
                If tabIndexInfo(i).Page = tabPage And tabIndexInfo(i).Index < currentTabIndex Then
                    If maxTabIndex < tabIndexInfo(i).Index Then
                        maxTabIndex = tabIndexInfo(i).Index
                        targetName = tabIndexInfo(i).Name
                    End If
                End If
            Next
            If targetName = "" Then
                ' 現在より大きいタブインデックスのコントロールを探す
                maxTabIndex = -1
                For i As Integer = 0 To tabIndexInfo_Cnt - 1
                    If tabIndexInfo(i).Page = tabPage Then
                        If maxTabIndex < tabIndexInfo(i).Index Then
                            maxTabIndex = tabIndexInfo(i).Index
                            targetName = tabIndexInfo(i).Name
                        End If
                    End If
                Next
            End If
            CtrlName = targetName
            ' Controls.Find searches the whole form recursively, and the first control with that
            ' name is used.
            Dim ControlList() As Control = Controls.Find(targetName, True)
            If ControlList.Length > 0 Then
                If TypeOf (ControlList(0)) Is TextBox Then
                    Dim TextBoxWork As TextBox = DirectCast(ControlList(0), TextBox)
                    TextBoxWork.Focus()
                    TextBoxWork.SelectAll()
                ElseIf TypeOf (ControlList(0)) Is ComboBox Then
                    Dim ComboBoxWork As ComboBox = DirectCast(ControlList(0), ComboBox)
                    ComboBoxWork.Focus()
                    ComboBoxWork.SelectAll()
                Else

                End If
            End If

        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show("フォーカス移動中にエラーが発生しました。マスタ設定を確認して下さい。" & vbCrLf & CtrlName & vbCrLf & ex.Message, ex.Source, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
    ''' <summary>
    ''' Chooses the smallest recorded TabIndex above the current one, or wraps to the smallest.
    ''' Example: indexes 0, 2, 5 and current 2 give 5; current 5 wraps to 0.
    ''' </summary>
    Private Sub TextBox_ForcusNext(currentTabIndex As Integer)
        ' 1つ後ろのコントロールへフォーカスを設定
        Dim CtrlName As String = ""
        Try
            Dim targetName As String = ""
            ' Integer.MaxValue acts as the "not found yet" start value for the minimum search.
            Const MaxTabIndex As Integer = Integer.MaxValue
            Dim minTabIndex As Integer = MaxTabIndex
            Dim tabPage As Integer = TabControl1.SelectedIndex
            ' 現在より大きいタブインデックスのコントロールを探す
            For i As Integer = 0 To tabIndexInfo_Cnt - 1
                If tabIndexInfo(i).Page = tabPage And tabIndexInfo(i).Index > currentTabIndex Then
                    If minTabIndex > tabIndexInfo(i).Index Then
                        minTabIndex = tabIndexInfo(i).Index
                        targetName = tabIndexInfo(i).Name
                    End If
                End If
            Next
            If targetName = "" Then
                ' 現在より小さいタブインデックスのコントロールを探す
                minTabIndex = MaxTabIndex
                For i As Integer = 0 To tabIndexInfo_Cnt - 1
                    If tabIndexInfo(i).Page = tabPage Then
                        If minTabIndex > tabIndexInfo(i).Index Then
                            minTabIndex = tabIndexInfo(i).Index
                            targetName = tabIndexInfo(i).Name
                        End If
                    End If
                Next
            End If
            CtrlName = targetName
            Dim ControlList() As Control = Controls.Find(targetName, True)
            If ControlList.Length > 0 Then
                If TypeOf (ControlList(0)) Is TextBox Then
                    Dim TextBoxWork As TextBox = DirectCast(ControlList(0), TextBox)
                    TextBoxWork.Focus()
                    TextBoxWork.SelectAll()
                ElseIf TypeOf (ControlList(0)) Is ComboBox Then
                    Dim ComboBoxWork As ComboBox = DirectCast(ControlList(0), ComboBox)
                    ComboBoxWork.Focus()
                    ComboBoxWork.SelectAll()
                Else

                End If
            End If

        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show("フォーカス移動中にエラーが発生しました。マスタ設定を確認して下さい。" & vbCrLf & CtrlName & vbCrLf & ex.Message, ex.Source, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
    ''' <summary>
    ''' Scans the real controls of the selected page rather than tabIndexInfo, so CheckBoxes and
    ''' buttons can also get first focus. Errors, for example when no page is selected, are
    ''' swallowed.
    ''' </summary>
    Private Sub Control_ForcusTop()
        ' 最上位コントロールへフォーカスを設定
        Try
            Dim targetControl As Control = Nothing
            Dim minTabIndex As Integer = Integer.MaxValue
            Dim tabPage As Integer = TabControl1.SelectedIndex
            For Each ctl As Control In TabControl1.TabPages(tabPage).Controls
                ' The control must be visible, enabled and a tab stop; among those, the lowest
                ' TabIndex wins.
                If ctl.Visible AndAlso ctl.Enabled AndAlso ctl.TabStop AndAlso minTabIndex > ctl.TabIndex Then
                    minTabIndex = ctl.TabIndex
                    targetControl = ctl
                End If
            Next
            If targetControl IsNot Nothing Then
                targetControl.Focus()
                If TypeOf (targetControl) Is TextBox Then
                    DirectCast(targetControl, TextBox).SelectAll()
                Else

                End If
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Uses tabIndexInfo for the selected page and focuses the entry with the lowest index,
    ''' selecting its text.
    ''' </summary>
    Private Sub TextBox_ForcusTop()
        ' 最上位コントロールへフォーカスを設定
        Dim CtrlName As String = ""
        Try
            Dim targetName As String = ""
            Dim minTabIndex As Integer = Integer.MaxValue
            Dim tabPage As Integer = TabControl1.SelectedIndex
            For i As Integer = 0 To tabIndexInfo_Cnt - 1
                If tabIndexInfo(i).Page = tabPage Then
                    If minTabIndex > tabIndexInfo(i).Index Then
                        minTabIndex = tabIndexInfo(i).Index
                        targetName = tabIndexInfo(i).Name
                    End If
                End If
            Next
            If targetName <> "" Then
                CtrlName = targetName
                Dim ControlList() As Control = Controls.Find(targetName, True)
                If ControlList.Length > 0 Then
                    Dim TextBoxWork As TextBox = DirectCast(ControlList(0), TextBox)
                    TextBoxWork.Focus()
                    TextBoxWork.SelectAll()
                End If
            End If
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show("フォーカス移動中にエラーが発生しました。マスタ設定を確認して下さい。" & vbCrLf & CtrlName & vbCrLf & ex.Message, ex.Source, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Looks up the text box name in three registries and updates each linked control: a picture
    ''' shows the text as an image location, a browser navigates to it, and a label shows a name
    ''' looked up from the code typed.
    ''' </summary>
    Private Sub TextLink(ParaTextBox As System.Windows.Forms.TextBox)

        ' テキスト連携
        Dim targetName As String = ""   '連携先コントロール名
        Dim addCode As String = ""  ' グループコードに対するコントロールコード…名称取得連携①
        Dim wtext As String = ""    'Webブラウザ連携先コントロール名

        '連携先検索
        If ht_Pic.Contains(ParaTextBox.Name) Then
            targetName = ht_Pic.Item(ParaTextBox.Name)
        End If

        If ht_Web.Contains(ParaTextBox.Name) Then
            wtext = ht_Web.Item(ParaTextBox.Name)
        End If

        If ht_GetName.Contains(ParaTextBox.Name) Then
            addCode = ht_GetName.Item(ParaTextBox.Name)
        End If


        If targetName <> "" Then
            Dim controlList() As Control = Me.Controls.Find(targetName, True)
            If controlList.Length > 0 Then
                Dim PicBox As PictureBox = DirectCast(controlList(0), PictureBox)
                PicBox.ImageLocation = ParaTextBox.Text
            End If
        End If

        If wtext <> "" Then
            Dim controlList() As Control = Me.Controls.Find(wtext, True)
            If controlList.Length > 0 Then
                Dim webBrowse As WebBrowser = DirectCast(controlList(0), WebBrowser)
                wtext = ParaTextBox.Text
                ' Example: "C:\doc\a.pdf" becomes "C:\doc\a.pdf#toolbar=0&navpanes=0", which adds
                ' viewer options to the address.
                If wtext.ToUpper.EndsWith(".PDF") Then
                    wtext = wtext & "#toolbar=0&navpanes=0"     'アドレス(#以降はオプション)
                End If
                webBrowse.Navigate(wtext)
            End If
        End If

        '名称取得連携
        Dim ConfigData2() As String
        If addCode <> "" Then
            Dim addText As String = ""
            ' Example: the registered value "LblRoom,TxtDept" gives label LblRoom and takes the
            ' department code from TxtDept; a value with no comma leaves addText empty.
            ConfigData2 = addCode.Split(",")
            addCode = ConfigData2(0)
            If ConfigData2.Length > 1 Then
                addText = ConfigData2(1)
            End If

            Dim controlList() As Control = Me.Controls.Find(addCode, True)
            If controlList.Length > 0 Then
                Dim TargetLabel As Label = DirectCast(controlList(0), Label)
                Dim wcode As String = ParaTextBox.Text.Trim
                ' An empty code clears the label without a database lookup.
                If wcode = "" Then
                    TargetLabel.Text = ""
                Else
                    ' Tag holds the record's M90_value, which chooses the lookup: "departcode"
                    ' finds a department name, and "Roomcode" finds a room name using the extra
                    ' control's text as the department code.
                    Select Case ParaTextBox.Tag
                        Case "departcode"
                            TargetLabel.Text = Get部署名(wcode)
                        Case "Roomcode"
                            Dim controlList2() As Control = Me.Controls.Find(addText, True)
                            If controlList2.Length > 0 Then
                                TargetLabel.Text = Getルーム名(controlList2(0).Text, wcode)
                            Else
                                MessageBox.Show("テキスト連携の定義に誤りがあります。マスタ設定を確認して下さい。" & vbCrLf & ParaTextBox.Tag & ",追加コード:" & addText, "名称取得", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            End If
                        Case Else
                            MessageBox.Show("テキスト連携の定義に誤りがあります。マスタ設定を確認して下さい。" & vbCrLf & ParaTextBox.Tag & "は未対応です", "名称取得", MessageBoxButtons.OK, MessageBoxIcon.Error)

                    End Select
                End If
            End If


        End If

    End Sub

    Private Sub Pf_FileSearch_Click(sender As Object, e As EventArgs)
        Dim TargetText As String
        ' Shared by every configured button; the dialog settings depend on the button's name, and
        ' the chosen path goes to the TextBox registered for it in ht_File.
        If sender.GetType().Equals(GetType(System.Windows.Forms.Button)) Then
            ' オープンするファイルの種類を設定する
            Dim Work As Button = DirectCast(sender, Button)
            TargetText = ""
            If ht_File.Contains(Work.Name) Then  ' 連携先コントロール登録
                TargetText = ht_File.Item(Work.Name)
            End If
            OpenFileDialog1.Title = "ファイルを選択してください"
            OpenFileDialog1.FileName = ""
            ' A name containing "画像" or "Pic" opens in My Pictures with a JPEG filter; any other
            ' button opens in My Documents with all files.
            If Work.Name.Contains("画像") Or Work.Name.Contains("Pic") Then
                OpenFileDialog1.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyPictures)
                OpenFileDialog1.Filter = "JPEGファイル(*.jpg;*.jpeg)|*.jpg;*.jpeg|すべてのファイル(*.*)|*.*"
            Else
                OpenFileDialog1.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
                OpenFileDialog1.Filter = "すべてのファイル(*.*)|*.*"
            End If

            If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Me.Cursor = Cursors.WaitCursor
                Dim controlList() As Control = Me.Controls.Find(TargetText, True)
                If controlList.Length > 0 Then
                    DirectCast(controlList(0), TextBox).Text = OpenFileDialog1.FileName
                    ' TextLink runs right away so a linked picture or browser shows the chosen
                    ' file without pressing Enter.
                    TextLink(DirectCast(controlList(0), TextBox))
                End If
                Me.Cursor = Cursors.Default
            End If
        End If

    End Sub

    ''' <summary>
    ''' yobi4 is either a plain comma list or "#YOBIstart,count", which pulls items from yobi fields
    ''' start to start+count-1. Example: "A,B,C" gives three items; "#YOBI21,3" gives yobi21, yobi22
    ''' and yobi23.
    ''' </summary>
    Private Sub MakeListItems(ByRef ParaList As ComboBox, Para設定 As ClassConfig.TYPE_Config)
        Try
            ParaList.Items.Clear()
            Dim items As String
            Dim Splitlist() As String
            ' ToUpper lets "#yobi" match too; Substring(5) then removes the five-character prefix.
            If Para設定.M90_yobi4.ToUpper.StartsWith("#YOBI") Then
                Dim Check_ok As Boolean = True
                Dim WStart As Integer = 0
                Dim Scnt As Integer = 0
                items = Para設定.M90_yobi4.Trim.Substring(5)
                Splitlist = items.Split(",")
                ' Example: "#YOBI21" with no count splits into one element and is rejected.
                If Splitlist.Length < 2 Then
                    Check_ok = False
                End If

                If Check_ok Then
                    If IsNumeric(Splitlist(0)) Then
                        WStart = Splitlist(0)
                    Else
                        Check_ok = False
                    End If
                End If
                If Check_ok Then
                    If IsNumeric(Splitlist(1)) Then
                        Scnt = Splitlist(1)
                    Else
                        Check_ok = False
                    End If
                End If
                If Check_ok Then
                    ' The start must be at least 21, the count at least 1, and start+count at most
                    ' 50. "#YOBI45,5" passes (50), while "#YOBI48,3" (51) is rejected.
                    If WStart < 21 Or Scnt < 1 Or (WStart + Scnt) > 50 Then
                        Check_ok = False
                    End If
                End If
                ' Items were already cleared above, so a rejected definition leaves the combo
                ' empty.
                If Not Check_ok Then
                    MessageBox.Show("リスト定義に誤りがあります。マスタ設定を確認して下さい。" &
                                vbCrLf & Para設定.M90_configname & "(" & Para設定.M90_number & ") " & Para設定.M90_yobi4, "リスト作成",
                                MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If

                For i As Integer = 0 To Scnt - 1
                    Select Case WStart + i
                        Case 17
                            items = Para設定.M90_yobi17
                        Case 18
                            items = Para設定.M90_yobi18
                        Case 19
                            items = Para設定.M90_yobi19
                        Case 20
                            items = Para設定.M90_yobi20
                        Case 21
                            items = Para設定.M90_yobi21
                        Case 22
                            items = Para設定.M90_yobi22
                        Case 23
                            items = Para設定.M90_yobi23
                        Case 24
                            items = Para設定.M90_yobi24
                        Case 25
                            items = Para設定.M90_yobi25
                        Case 26
                            items = Para設定.M90_yobi26
                        Case 27
                            items = Para設定.M90_yobi27
                        Case 28
                            items = Para設定.M90_yobi28
                        Case 29
                            items = Para設定.M90_yobi29
                        Case 30
                            items = Para設定.M90_yobi30
                        Case 31
                            items = Para設定.M90_yobi31
                        Case 32
                            items = Para設定.M90_yobi32
                        Case 33
                            items = Para設定.M90_yobi33
                        Case 34
                            items = Para設定.M90_yobi34
                        Case 35
                            items = Para設定.M90_yobi35
                        Case 36
                            items = Para設定.M90_yobi36
                        Case 37
                            items = Para設定.M90_yobi37
                        Case 38
                            items = Para設定.M90_yobi38
                        Case 39
                            items = Para設定.M90_yobi39
                        Case 40
                            items = Para設定.M90_yobi40
                        Case 41
                            items = Para設定.M90_yobi41
                        Case 42
                            items = Para設定.M90_yobi42
                        Case 43
                            items = Para設定.M90_yobi43
                        Case 44
                            items = Para設定.M90_yobi44
                        Case 45
                            items = Para設定.M90_yobi45
                        Case 46
                            items = Para設定.M90_yobi46
                        Case 47
                            items = Para設定.M90_yobi47
                        Case 48
                            items = Para設定.M90_yobi48
                        Case 49
                            items = Para設定.M90_yobi49
                        Case 50
                            items = Para設定.M90_yobi50
                        Case Else
                            items = ""
                    End Select
                    ParaList.Items.Add(items)
                Next
            Else
                ' Split keeps empty parts, so "A,,B" adds an empty item between A and B.
                Splitlist = Para設定.M90_yobi4.Split(",")
                ParaList.Items.AddRange(Splitlist)
            End If

        Catch ex As Exception
            MessageBox.Show("リスト作成中にエラーが発生しました。マスタ設定を確認して下さい。" &
                             vbCrLf & Para設定.M90_configname & "(" & Para設定.M90_number & ") " & vbCrLf & ex.Message, ex.Source, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Reads every record for the name with ConfigSelect mode 14 into wConfig. GetConfig_Cnt is
    ''' used as the highest index, and the fields stay at -1 on "NG".
    ''' </summary>
    Private Sub Get設定マスタ(Para設定名 As String)
        Dim ClsConfig As New ClassConfig

        ClsConfig.KeyD_Config.M90_configname = Para設定名
        wConfig_Cnt = -1
        If ClsConfig.ConfigSelect(14, ClsConfig.KeyD_Config) <> "NG" Then
            wConfig_Cnt = ClsConfig.GetConfig_Cnt()
            ReDim wConfig(wConfig_Cnt)
            Dim i As Integer
            For i = 0 To wConfig_Cnt
                wConfig(i) = ClsConfig.Get_Back_Config(i)

            Next
        End If
        ClsConfig = Nothing
    End Sub


    Private Sub Pf_Close_Click(sender As Object, e As EventArgs) Handles Pf_Close.Click
        Me.Close()
    End Sub


    Private Sub PhoneContact_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

        ' 終了処理
        Local_Unload()

        ' Runs after Local_Unload so the unload step still sees this form's state.
        cPhoneContact = Nothing

    End Sub

    Private Sub Local_Unload()

        Dim F_Cls As New ClassCommon

        ' A form a little off the left edge (Left between -99 and -1) is snapped to 0 before
        ' All_UNload; for example -40 becomes 0, while -150 is kept.
        If Me.Left < 0 AndAlso Me.Left > -100 Then
            Me.Left = 0
        End If

        F_Cls.All_UNload(Me, "Close")

    End Sub

    Private Sub Pf_OK_Click(sender As Object, e As EventArgs) Handles Pf_OK.Click
        '------------------------------------
        '登録ボタン
        '------------------------------------
        MailPreview()
        Exit Sub
    End Sub

    Private Sub Pf_send_Click(sender As Object, e As EventArgs) Handles Pf_send.Click
        '------------------------------------
        ' 送信ボタン
        '------------------------------------
        MailSend()

    End Sub

    ''' <summary>
    ''' Walks every control on every tab: required-field check, then copying by name into the
    ''' strValue fields. After that it checks the content length and the attachment, builds
    ''' Data_PhJournal and switches to the preview panel.
    ''' </summary>
    Private Sub MailPreview()
        Dim ex_flg As Boolean = False
        Dim wkName As String
        For Each ctlProp_Tab As TabPage In TabControl1.TabPages
            For Each ctlProp_Ctrl As Control In ctlProp_Tab.Controls
                ' The first required TextBox or ComboBox found with blank text stops the preview;
                ' the message uses the record's remarks, or the control name if there are none.
                If ht_Attribute.Contains(ctlProp_Ctrl.Name) AndAlso ht_Attribute.Item(ctlProp_Ctrl.Name).ToString.Contains("必須") Then
                    If TypeOf (ctlProp_Ctrl) Is TextBox OrElse TypeOf (ctlProp_Ctrl) Is ComboBox Then
                        If ctlProp_Ctrl.Text.Trim = "" Then
                            ex_flg = True
                        End If
                    End If
                End If
                If ex_flg Then
                    '必須入力項目の場合
                    If ht_Remarks.Contains(ctlProp_Ctrl.Name) Then
                        wkName = ht_Remarks.Item(ctlProp_Ctrl.Name)
                    Else
                        wkName = ctlProp_Ctrl.Name
                    End If
                    MessageBox.Show(wkName & "は必須入力項目です。",
                                    "入力チェック", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If

                Dim CtrlName As String = ""
                CtrlName = Trim(ctlProp_Ctrl.Name)
                Select Case CtrlName

                    ' CmbDepart and Txt106 both write strValue106, as CmbAddress and Txt102 both
                    ' write strValue102; whichever is visited later wins.
                    Case "CmbDepart"
                        strValue106 = DirectCast(ctlProp_Ctrl, ComboBox).Text

                    Case "Txt106"
                        strValue106 = DirectCast(ctlProp_Ctrl, TextBox).Text

                    Case "Txt119"
                        strValue119 = DirectCast(ctlProp_Ctrl, TextBox).Text

                    Case "Txt104"
                        strValue104 = DirectCast(ctlProp_Ctrl, TextBox).Text

                    Case "CmbAddress"
                        strValue102 = DirectCast(ctlProp_Ctrl, ComboBox).Text.Trim

                    Case "Txt102"
                        strValue102 = DirectCast(ctlProp_Ctrl, TextBox).Text.Trim

                    Case "CmbContactDiv"
                        strValueDiv = DirectCast(ctlProp_Ctrl, ComboBox).Text
                    Case "Txt103"
                        strValue103 = DirectCast(ctlProp_Ctrl, TextBox).Text
                    Case "TxtFilePath"
                        strValueFile = DirectCast(ctlProp_Ctrl, TextBox).Text.Trim

                    Case Else
                        Exit Select
                End Select
            Next
        Next

        ' 後処理・文字数チェック
        Dim DataMax As Integer = Val(PhoneContact_Config.M90_yobi12)
        Dim DataCnt As Integer = strValue103.Length
        If DataCnt > DataMax Then
            MessageBox.Show("問合せ内容の文字数は" & DataMax & "文字以下です。文字数を減らして下さい。" & vbCrLf &
                        "（現在 " & DataCnt & " 文字）", "入力チェック", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        ' 後処理・添付ファイルの存在チェック
        If strValueFile <> "" AndAlso Not File.Exists(strValueFile) Then
            MessageBox.Show("添付ファイルが見つかりません。ドラッグ＆ドロップまたは選択ボタンから入力してください。", "入力チェック", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        Dim PhoneJournal As New ClassPhJournal

        ' Cleared first so nothing from an earlier preview stays in the record.
        PhoneJournal.PhoneJournalClear(Data_PhJournal)
        With Data_PhJournal
            .M60_iraidepart = strValue106
            ' Example: person "X" and extension "123" become "X(123)".
            .M60_iraimanager = strValue119 & "(" & strValue104 & ")"
            .M60_mailaddress = strValue102
            .M60_question = strValue103
            .M60_Yobi(1) = strValueDiv      ' 問い合わせ区分
            .M60_Yobi(2) = strValueFile ' 添付ファイル
            .M60_AddDate = Format(Now(), "yyyy/MM/dd HH:mm:ss")
            .M60_AddId = R_UserCode
            .M60_AddTerminal = System.Net.Dns.GetHostName  ' 登録端末情報


            ' Hides the input screen and shows the preview panel; Pf_Cancel and a finished send
            ' both undo this.
            Pf_OK.Visible = False
            Pf_Close.Visible = False
            TabControl1.Visible = False
            Pnl_Contact.Visible = True
            LblTitle.Text = "電話問い合わせ（" & strValueDiv & "）"
            LblAddress.Text = MailAddress_To
            LblFile.Text = strValueFile

            '内容を編集して1つラベルに格納する
            LblContent.Text = "【問合せ者】"
            LblContent.Text &= strValue106 & "：" & strValue119 & "(" & strValue104 & ")" & vbCrLf & vbCrLf

            LblContent.Text &= "【アドレス】" & strValue102 & vbCrLf & vbCrLf

            LblContent.Text &= "【問合せ内容】" & vbCrLf

            LblContent.Text &= strValue103

        End With

    End Sub

    ''' <summary>
    ''' Order: get the current maximum key, copy the attachment to the shared folder, insert the
    ''' record with key+1, send through Outlook, then mark the record sent. The key is read before
    ''' the copy, but it is checked only afterwards.
    ''' </summary>
    Private Sub MailSend()

        Dim recKey As Long = GetMaxRecordkey()
        Dim newRecKey As Long
        Dim isSaved As Boolean = False
        Dim strAttachment As String = ""
        Try
            Dim sourceFile As String = Data_PhJournal.M60_Yobi(2)  ' 添付ファイル
            If sourceFile <> "" AndAlso File.Exists(sourceFile) Then
                Dim FileName As String = Path.GetFileName(sourceFile)
                Dim FileNameBody As String = Path.GetFileNameWithoutExtension(sourceFile)
                Dim FileNameExt As String = Path.GetExtension(sourceFile)
                Dim destinationPath As String = AttachmentPath & FileName

                ' When the name is taken, a timestamp is added, for example "report.xlsx" becomes
                ' "report_yyyyMMddHHmmss.xlsx"; Copy then overwrites only in the rare same-second
                ' case.
                If File.Exists(destinationPath) Then
                    destinationPath = AttachmentPath & FileNameBody & Now.ToString("_yyyyMMddHHmmss") & FileNameExt
                End If
                ' Copy errors are swallowed and strAttachment stays empty, so the saved record
                ' then has no stored file name.
                File.Copy(sourceFile, destinationPath, True)
                strAttachment = Path.GetFileName(destinationPath)
            End If
        Catch ex As Exception
        End Try

        ' まずはDB上に保存
        Try
            ' -1 from GetMaxRecordkey means the database could not be read, so nothing is inserted
            ' or mailed and the preview stays open.
            If recKey = -1 Then
                MessageBox.Show("ネットワーク混雑により現在接続できません。入力画面に戻ります。" & vbCrLf &
                                "しばらく待ってから【送信確認】してください。", "DB接続", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            ' Only the stored file name is saved, not the folder.
            Data_PhJournal.M60_Yobi(11) = strAttachment     ' 別名保存ファイル
            ' Example: a maximum of 120 gives 121; an empty table gives NULL, then " ", then Val
            ' 0, so the key is 1.
            newRecKey = recKey + 1
            ' isSaved is True only when the insert succeeded. The catch block below uses it to tell
            ' the user whether the inquiry was at least saved.
            isSaved = InsertContact(Data_PhJournal, newRecKey)
        Catch ex As Exception
        End Try

        ' Outlookメール送信処理

        Try
            ' Outlook is driven through late binding; CreateItem(0) creates a mail item.
            Dim outlookApp, MailItem As Object
            'Outlook オブジェクトを取得します
            outlookApp = CreateObject("Outlook.Application")
            'Mailオブジェクトを取得します
            MailItem = outlookApp.CreateItem(0) ' Create a mail item

            'アドレス＆件名＆メール本文を設定します
            MailItem.To = LblAddress.Text
            MailItem.Subject = LblTitle.Text
            MailItem.Body = LblContent.Text

            ' 送信元アカウントを自動選択
            Dim ReplyMailAccount As Object = GetOutlookAccount(outlookApp, Data_PhJournal.M60_mailaddress)
            If ReplyMailAccount IsNot Nothing Then
                MailItem.SendUsingAccount = ReplyMailAccount
            End If

            ' 添付ファイル利用時
            If Data_PhJournal.M60_Yobi(2) <> "" AndAlso File.Exists(Data_PhJournal.M60_Yobi(2)) Then
                ' The original source file is attached, not the renamed copy.
                MailItem.Attachments.Add(Data_PhJournal.M60_Yobi(2), 1, 1)
            End If

            Try
                ' 既存のOutlook表示を最前面へ
                outlookApp.activate()
            Catch exi As Exception
            End Try

            MailItem.Send() 'メールを送信（手動送信させるには、MailItem.Display として編集ウィンドウを表示）

            MailItem = Nothing
            outlookApp = Nothing
            ' Changes the "未送信" mark set by InsertContact; a failed update only warns, and the
            ' mail has already gone.
            If Not UpdateContact(newRecKey, "SendFlg", "送信") Then ' 送信フラグ更新
                MessageBox.Show("送信フラグを更新できません。", "送信処理", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
            MessageBox.Show("正常に送信されました。終了します。", "送信処理", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Pnl_Contact.Visible = False
            Pf_OK.Visible = True
            Pf_Close.Visible = True
            TabControl1.Visible = True
            ' Closing through the button runs the normal FormClosed cleanup.
            Pf_Close.PerformClick()
        Catch ex As Exception
            ' A mail failure still counts as done when the insert worked; otherwise the form stays
            ' open on the preview.
            If isSaved Then
                MessageBox.Show("送信内容は正常に保存されました。終了します。" & vbCrLf &
                                "（この端末からはメール送信ができませんが、自動で管理者に通知されます。）", "送信処理", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Pnl_Contact.Visible = False
                Pf_OK.Visible = True
                Pf_Close.Visible = True
                TabControl1.Visible = True
                Pf_Close.PerformClick()
            Else
                MessageBox.Show("Outlookでの送信および内容の保存ができませんでした。" &
                                "お手数ですが、他の端末で試すか管理者に直接お伝えください。" & vbCrLf &
                                "（" & ex.Message & "）", "送信処理", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Sets delflg "0", the record key and the unsent mark "未送信" on the caller's record, which is
    ''' passed ByRef and so changes Data_PhJournal. Any exception from PhoneInsert gives False.
    ''' </summary>
    Private Function InsertContact(ByRef targetRec As ClassPhJournal.Type_PhJournal, recordKey As Long) As Boolean
        InsertContact = True

        'M60_PhJournalにインサート
        Dim cPhJournal As New ClassPhJournal
        Try
            targetRec.M60_delflg = "0"
            targetRec.M60_recordkey = recordKey
            targetRec.M60_Yobi(10) = "未送信"
            cPhJournal.PhoneInsert(targetRec)

        Catch Ex As Exception
            InsertContact = False
        Finally
            cPhJournal = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Only mode "SendFlg" is supported; it writes strData to yobi10 of the live record with that
    ''' key, and any other mode returns False without connecting.
    ''' </summary>
    Private Function UpdateContact(ByVal recordKey As Long, ByVal mode As String, ByVal strData As String) As Boolean
        Dim result As Boolean = True

        Dim dbmodule As New ClassDB

        Try

            Dim strUpd As String = "UPDATE M60_PhJournal SET "

            Select Case mode
                Case "SendFlg"      '送信フラグ
                    strUpd &= "yobi10 = ?"

                    strUpd &= " WHERE recordkey = " & recordKey
                    strUpd &= "   AND delflg = '0'"
                Case Else
                    Return False
            End Select

            dbmodule.DB_Connect(cnn, HiKg, HiKan)
            Dim cmd As New ADODB.Command
            cmd.ActiveConnection = cnn
            cmd.CommandText = strUpd
            ' The size uses Math.Max because a zero-length parameter would be passed for an empty
            ' string; for example "" gets size 1 and "送信" gets size 2.
            cmd.Parameters.Append(cmd.CreateParameter("yobi10", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, Math.Max(Len(strData), 1), strData))
            cmd.Execute()
            dbmodule.DB_Disconnect(cnn)

        Catch ex As Exception
            result = False
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Returns to the input screen; Data_PhJournal and the strValue fields keep the preview values
    ''' until the next preview.
    ''' </summary>
    Private Sub Pf_Cancel_Click(sender As Object, e As EventArgs) Handles Pf_Cancel.Click
        Pnl_Contact.Visible = False
        Pf_OK.Visible = True
        Pf_Close.Visible = True
        TabControl1.Visible = True
    End Sub
    ''' <summary>
    ''' Returns the largest non-zero recordkey, or -1 when connecting or querying fails; MailSend
    ''' treats -1 as an error.
    ''' </summary>
    Private Function GetMaxRecordkey() As Long
        Dim recordKey As Long = -1
        Try
            Dim cDB As New ClassDB

            If cDB.DB_Connect(cnn, HiKg, HiKan) = False Then
                Return -1
            End If
            lstrSQL = "SELECT MAX(recordkey) AS MaxRecordKey FROM M60_PhJournal WHERE recordkey <> 0"
            lobjDevice.Open(lstrSQL, cnn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic, -1)
            If lobjDevice.EOF = False Then
                ' A NULL maximum from an empty table becomes " " through Type_Null, and Val(" ")
                ' is 0.
                recordKey = Val(Type_Null(lobjDevice.Fields("MaxRecordKey").Value))
            End If
            lobjDevice.Close()
            cDB.DB_Disconnect(cnn)
            cDB = Nothing
        Catch ex As Exception
            recordKey = -1
        End Try
        Return recordKey
    End Function

    ''' <summary>
    ''' Turns DBNull into a single space and returns any other value unchanged; callers either apply
    ''' Val (giving 0) or store the space as text.
    ''' </summary>
    Private Function Type_Null(ByVal item) As Object
        '---------------------
        '   ~NULL変更関数
        '---------------------
        Dim Get_data

        If IsDBNull(item) = True Then
            Get_data = " " '--- NULL -> 空白へ
        Else
            Get_data = item
        End If

        Type_Null = Get_data
    End Function

    Private Function Get部署名(ParaCode As String) As String
        Get部署名 = ""
        Dim DepartCls As New ClassDepart
        DepartCls.KeyD_Depart.M10_DepartCode = ParaCode.Trim
        ' ----　対象コードのレコードを検索
        If DepartCls.DepartSelect(12) = "OK" Then
            Get部署名 = DepartCls.Get_Back_Depart(0).M10_DepartName.TrimEnd
        End If
    End Function

    Private Function Getルーム名(ParaCode部署 As String, ParaCodeルーム As String) As String
        Getルーム名 = ""
        Dim RoomCls As New ClassRoom
        RoomCls.KeyD_Room.M02_DepartCode = ParaCode部署.Trim
        RoomCls.KeyD_Room.M02_RoomCode = ParaCodeルーム.Trim
        ' ----　対象コードのレコードを検索
        If RoomCls.RoomSelect(11, RoomCls.KeyD_Room) = "OK" Then
            Getルーム名 = RoomCls.Get_Back_Room(0).M02_RoomName.TrimEnd
        End If
    End Function

    Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl1.SelectedIndexChanged
        ' 最上位コントロールへフォーカスを設定
        Control_ForcusTop()
    End Sub

    Private Sub TxtFilePath_DragEnter(sender As Object, e As DragEventArgs)
        ' ドラッグされたデータがファイルである場合は、コピー操作を可能にする。
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' Only the first dropped item is used; a dropped folder is ignored and errors are swallowed,
    ''' so the text stays as it was.
    ''' </summary>
    Private Sub TxtFilePath_DragDrop(sender As Object, e As DragEventArgs)
        ' ドロップされたファイル（複数選択はしないものとし、1つ目だけを対象とする）
        Try
            Dim Txt As TextBox = DirectCast(sender, TextBox)
            Dim files() As String = e.Data.GetData(DataFormats.FileDrop, False)
            If Not Directory.Exists(files(0)) Then
                Txt.Text = files(0)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Fills the combo with the distinct department names of live M01_Phone rows, in sorted order;
    ''' a NULL name becomes a " " entry. On error, the combo keeps its previous items.
    ''' </summary>
    Private Sub CreateDepartList(ByRef targetCtrl As Control)
        ' 問い合わせ部署リストを作成する
        Dim cDB As New ClassDB
        Try
            lstrSQL = "SELECT DISTINCT depart FROM M01_Phone WHERE delflg = '0' ORDER BY depart"
            Dim w_Departs() As String = {}
            Dim w_Cnt As Integer = 0
            cDB.DB_Connect(cnn, HiKg, HiKan)
            lobjDevice.Open(lstrSQL, cnn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic, -1)

            Do While lobjDevice.EOF = False
                ' The array grows by one per row; with no rows it stays empty and the combo ends
                ' up empty.
                ReDim Preserve w_Departs(w_Cnt)
                w_Departs(w_Cnt) = Type_Null(lobjDevice.Fields("depart").Value)
                lobjDevice.MoveNext()
                w_Cnt += 1
            Loop
            cDB.DB_Disconnect(cnn)
            cDB = Nothing
            Dim cmb As ComboBox = DirectCast(targetCtrl, ComboBox)
            cmb.Items.Clear()
            cmb.Items.AddRange(w_Departs)
        Catch ex As Exception
            cDB.DB_Disconnect(cnn)
        End Try
    End Sub

    ''' <summary>
    ''' Collects the SMTP address of each Outlook account in order; if Outlook cannot be created or
    ''' read, the array built so far is returned, which may be empty.
    ''' </summary>
    Private Function GetOutlookMailAddress() As String()
        GetOutlookMailAddress = {}
        Dim Ix As Integer = 0
        Try
            ' Outlook オブジェクトを取得します
            Dim outlookApp As Object = CreateObject("Outlook.Application")

            ' 各アカウントのメールアドレスを取得
            Dim accounts As Object = outlookApp.Session.Accounts
            For Each account As Object In accounts
                ReDim Preserve GetOutlookMailAddress(Ix)
                GetOutlookMailAddress.SetValue(CStr(account.SmtpAddress), Ix)
                Ix += 1
            Next

        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Compares each account's address with = as given, without trimming or case folding; no match
    ''' or any error returns Nothing.
    ''' </summary>
    Private Function GetOutlookAccount(app As Object, smtpAddress As String) As Object
        Try
            ' 各アカウントのメールアドレスを取得
            Dim accounts As Object = app.Session.Accounts
            For Each account As Object In accounts
                If account.SmtpAddress = smtpAddress Then
                    Return account
                End If
            Next

        Catch ex As Exception
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Index is the TabIndex, Name the control name, Page the zero-based tab position when the
    ''' control was built, and BackColor the configured color that LostFocus restores.
    ''' </summary>
    Private Structure TabIndexInfo_type
        Dim Index As Integer
        Dim Name As String
        Dim Page As Integer
        Dim BackColor As System.Drawing.Color
    End Structure

End Class
