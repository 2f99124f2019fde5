''' <summary>
''' Shows one phone-book record from M01_Phone on tab pages whose controls are built at run time
''' from configuration rows, and lets the user add, copy-add, update, soft-delete or only view it.
''' Me_Load reads the window size and per-field metadata first, builds up to five tabs from the
''' "PhoneDetail1" to "PhoneDetail5" rows, then loads the record keyed by TargetPhone and copies
''' each field into the control whose Tag names it. Saving or deleting writes back through
''' DevClassLib.ClassPhone, and InsertMainJournal then stores before and after images in the main
''' journal. Text boxes share tabIndexInfo for Enter, Up and Down focus moves and for focus colors.
''' Four hashtables link text boxes and buttons to picture boxes, browsers, name labels and file
''' dialogs. TargetPhone must be set before the form loads.
''' </summary>
Public Class PhoneDetail

    ''' <summary>
    ''' Set to "Add", "Update" or "Delete" by a successful save or delete. It is set to "" when a
    ''' record loads or when a delete finds no row, and is left untouched when the load finds no
    ''' record.
    ''' </summary>
    Public ResultMode As String

    ''' <summary>
    ''' The mode is lower-cased once here, and every later Select Case compares against that
    ''' lower-case form, so "UPD" behaves like "upd". A mode outside the known list gets no save
    ''' caption, loads no record and makes BtnSave_Click return without saving.
    ''' </summary>
    Public Sub New(Optional editMode As String = "upd", Optional userCode As String = "", Optional optMode As String = "", Optional optData As String = "")

        InitializeComponent()
        R_EditMode = editMode.ToLower
        Select Case R_EditMode

            Case "readonly", "readonlyall"
                ' Only the two read-only modes give the form a different Name; every other mode
                ' keeps the designer Name.
                Me.Name = "PhoneDetailRef"
            Case Else
        End Select

        R_UserCode = userCode
        R_DisplayOptionMode = optMode
        R_DisplayOptionData = optData
    End Sub
    ''' <summary>
    ''' Per-field metadata from the "PhoneName" configuration, filled by Select_Config_PhoneName.
    ''' Only InputMode and Title are read back, through GetPhoneNameValue. Pos is always 0 and Use
    ''' is always 1 as loaded.
    ''' </summary>
    Private Structure PhoneNameInfo_Type
        Dim Number As Integer
        Dim FieldName As String
        Dim Title As String
        Dim Width As Integer
        Dim InputMode As Integer
        Dim Alignment As Integer
        Dim EditMode As Integer
        Dim Pos As Integer
        Dim Use As Integer
    End Structure
    Private R_UserCode As String = ""
    ''' <summary>
    ''' Holds the lower-cased mode from the constructor: "add", "refadd", "upd", "del", "readonly"
    ''' or "readonlyall".
    ''' </summary>
    Private R_EditMode As String = "" ''"add" "upd" "del""readonly"
    Private R_DisplayOptionMode As String = ""
    Private R_DisplayOptionData As String = ""
    ''' <summary>
    ''' Set in Me_Load before InitDetailInfo runs, because the builder disables each input control
    ''' as it creates it when this is True.
    ''' </summary>
    Private Is_ReadOnly As Boolean = False
    Private HiKg As String
    Private HiKan As String

    ''' <summary>
    ''' RecSetPhone is shared: GetNewRecordKey opens a query on it through cnn, and save and delete
    ''' then hand it to PhoneUpdate_Open and PhoneUpdate.
    ''' </summary>
    Dim cnn As ADODB.Connection
    Dim RecSetPhone As New ADODB.Recordset


    ''' <summary>
    ''' Record key to load. After an add it is replaced with the newly generated key.
    ''' </summary>
    Private _TargetPhone As String = ""
    Public Property TargetPhone As String
        Get
            Return _TargetPhone
        End Get
        Set(value As String)
            _TargetPhone = value
        End Set
    End Property

    ''' <summary>
    ''' Maps a text box name to the name of the picture box that shows its text. ht_Web maps a text
    ''' box to a WebBrowser, ht_File maps a button to the text box it fills, and ht_GetName maps a
    ''' text box to a "label,field" pair. All four are cleared in InitDetailInfo, and the first
    ''' entry for a name wins.
    ''' </summary>
    Dim ht_Pic As New Hashtable
    Dim ht_Web As New Hashtable
    Dim ht_File As New Hashtable
    Dim ht_GetName As New Hashtable



    '''カスタマイズされた表示設定のフィールド毎の設定
    Private Structure TabIndexInfo_type
        ''' <summary>
        ''' There is one entry per TextBox that its setting left enabled. Page is the zero-based
        ''' index of its tab page once empty tabs are removed. BackColor is the configured color, which
        ''' LostFocus restores after the yellow focus color.
        ''' </summary>
        Dim Index As Integer
        Dim Name As String
        Dim Page As Integer
        Dim BackColor As System.Drawing.Color
    End Structure
    ''''カスタマイズされた表示設定のフィールド毎の設定
    Private tabIndexInfo() As TabIndexInfo_type
    ''' <summary>
    ''' Number of valid entries in tabIndexInfo. The array starts as ReDim (0), so it holds one
    ''' unused slot while this count is 0.
    ''' </summary>
    Private tabIndexInfo_Cnt As Integer

    '''''カスタマイズされたテキストボックス設定
    Private wConfig_Cnt As Short = 0
    ''' <summary>
    ''' Rows of the tab configuration currently being built. wConfig_Cnt holds the last valid index,
    ''' not a count, and is -1 when nothing was found.
    ''' </summary>
    Private wConfig() As DevClassLib.ClassConfig.TYPE_Config
    ''' <summary>
    ''' yobi1 holds the form height, yobi2 the width, and yobi9 a save-enable flag;
    ''' Select_Config_Detail fills in defaults for them.
    ''' </summary>
    Private PhoneDetail_Config As DevClassLib.ClassConfig.TYPE_Config
    ''' <summary>
    ''' Raw "PhoneName" configuration rows, parallel by index to PhoneNameInfo.
    ''' </summary>
    Private PhoneName() As DevClassLib.ClassConfig.TYPE_Config


    ''''カスタマイズされたレコードキー
    Private PhoneRec() As DevClassLib.ClassPhone.Type_Phone
    ''' <summary>
    ''' Filled by GetPhoneRec. Only PhoneRec(0) is ever displayed or saved from.
    ''' </summary>
    Private PhoneRec_Cnt As Integer = 0
    ''' <summary>
    ''' Working record assembled by Save_RecordInfo or Delete_RecordInfo and then written to the
    ''' database.
    ''' </summary>
    Private Data_PhoneRec As DevClassLib.ClassPhone.Type_Phone
    Const MAX_PhoneRec_yobi As Integer = 49

    'カスタマイズされたフォームの基本サイズ
    Private Form_Height As Integer
    Private Form_Width As Integer
    ''' <summary>
    ''' Working-area size of the primary screen, read when the form is constructed and used only to
    ''' place the form at the bottom-right corner.
    ''' </summary>
    Private Sagyou_heigth As Integer = Screen.PrimaryScreen.WorkingArea.Height
    Private Sagyou_width As Integer = Screen.PrimaryScreen.WorkingArea.Width

    ''カスタマイズされた電話情報設定
    Private PhoneName_Cnt As Integer
    Private PhoneNameInfo() As PhoneNameInfo_Type



    ''' <summary>
    ''' The order of steps matters. Configuration comes first because control building reads it,
    ''' read-only state must be known before controls exist, and the record can only be shown once
    ''' the tagged controls are in place.
    ''' </summary>
    Private Sub Me_Load(sender As Object, e As EventArgs) Handles Me.Load

        '共通項目の画面設定
        Dim cCommon As New DevClassLib.ClassCommon
        ' Top and Left are tested right after this shared setup call, so the -1/-1 check below
        ' sees whatever position remains after it.
        cCommon.All_load(Me, Nothing, "", "100", "", "", 0, 0, 0, 0, 0, 0, "")

        ' Uses the form's designer size, because Form_Height and Form_Width are applied later and
        ' only when a record is found. Example: a 1040 by 1920 working area and a 664 by 1170 form
        ' give Top 376 and Left 750.
        If (Top = -1 And Left = -1) Then
            ' 初期表示位置の下方を表示する
            Top = Sagyou_heigth - Height
            Left = Sagyou_width - Width
        End If

        ''''''コード系項目再表示
        If R_UserCode = "" Then
            R_UserCode = System.Environment.UserName
        End If

        '画面サイズ再設定 及び　レコードキー再表示
        Select_Config_Detail()
        Select_Config_PhoneName()
        ' Checked with StartsWith, so both "readonly" and "readonlyall" disable save and cancel
        ' here.
        If R_EditMode.StartsWith("readonly") Then
            Is_ReadOnly = True
            BtnSave.Enabled = False
            btnCancel.Enabled = False
            LblProcMode.Show()
        End If


        'リセットより、追加の場合の考慮が必要になるため、テキストボックス類の追加はここ
        'メンテ担当者が独自に追加追加するのでここにはフィールドや用語の追加は不要
        InitDetailInfo()


        Form_Init()

        ' Leaves PhoneRec_Cnt at 0 in add mode, which routes add mode into the clearing branch
        ' below.
        GetRecordInfo()

        ' With no record, an add form keeps its designer size and starts blank. Update and delete
        ' lose their buttons, because they would have nothing to write.
        If PhoneRec_Cnt = 0 Then
            ClearRecordInfo()

            Select Case R_EditMode
                Case "upd", "del"
                    BtnSave.Enabled = False
                    btnCancel.Enabled = False

                Case Else
            End Select

        Else
            Height = Form_Height
            Width = Form_Width
            ' The record is displayed only after the size is applied; ResultMode starts empty.
            DspRecordInfo()
            ResultMode = ""
        End If

    End Sub

    Private Sub PhoneDetail_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Runs on Shown rather than Load, because focusing a control only takes effect once the
        ' form is visible.
        Control_ForcusTop()

    End Sub

    Private Sub Me_ResizeEnd(sender As Object, e As EventArgs) Handles Me.ResizeEnd

    End Sub

    ''' <summary>
    ''' If the "PhoneDetail" row is missing, its fields are cleared and every value falls back to a
    ''' default. Example: yobi1 "abc" or "-5" becomes "664", an empty yobi2 becomes "1170", and a
    ''' blank yobi9 becomes "1".
    ''' </summary>
    Private Sub Select_Config_Detail(Optional w_diviceChange As String = "")
        Dim cConfig As New DevClassLib.ClassConfig

        cConfig.KeyD_Config.M90_configname = "PhoneDetail"
        If cConfig.ConfigSelect(15, cConfig.KeyD_Config, w_diviceChange) = "NG" Then
            cConfig.ConfigClear(PhoneDetail_Config)
        Else
            PhoneDetail_Config = cConfig.Get_Back_Config(0)
        End If

        If Not IsNumeric(PhoneDetail_Config.M90_yobi1) OrElse Val(PhoneDetail_Config.M90_yobi1) < 0 Then
            PhoneDetail_Config.M90_yobi1 = "664"
        End If
        If Not IsNumeric(PhoneDetail_Config.M90_yobi2) OrElse Val(PhoneDetail_Config.M90_yobi2) < 0 Then
            PhoneDetail_Config.M90_yobi2 = "1170"
        End If
        If PhoneDetail_Config.M90_yobi9.Trim() = "" Then
            PhoneDetail_Config.M90_yobi9 = "1"
        End If
        ' Val turns the validated text into the size that Me_Load applies only when a record
        ' exists.
        Form_Height = Val(PhoneDetail_Config.M90_yobi1)
        Form_Width = Val(PhoneDetail_Config.M90_yobi2)


    End Sub

    ''' <summary>
    ''' Loads every "PhoneName" row into the two parallel arrays. Non-numeric width or mode text
    ''' becomes 0 through Val. Any exception resets the count to 0, so GetPhoneNameValue then
    ''' matches nothing.
    ''' </summary>
    Private Sub Select_Config_PhoneName()
        Dim cConfig As New DevClassLib.ClassConfig
        Try
            PhoneName_Cnt = 0
            cConfig.KeyD_Config.M90_configname = "PhoneName"
            If cConfig.ConfigSelect(14, cConfig.KeyD_Config, "") <> "NG" Then
                PhoneName_Cnt = cConfig.GetRecordCount()

                ' A count of 0 gives ReDim (-1), which makes empty arrays and lets the loop run
                ' zero times.
                ReDim PhoneName(PhoneName_Cnt - 1)
                ReDim PhoneNameInfo(PhoneName_Cnt - 1)

                For ic = 0 To PhoneName_Cnt - 1
                    PhoneName(ic) = cConfig.Get_Back_Config(ic)
                    With PhoneNameInfo(ic)
                        .Number = PhoneName(ic).M90_number
                        .FieldName = PhoneName(ic).M90_value.Trim()
                        .Title = PhoneName(ic).M90_yobi1.Trim()
                        .Width = Val(PhoneName(ic).M90_yobi2)
                        .InputMode = Val(PhoneName(ic).M90_yobi3)
                        .Alignment = Val(PhoneName(ic).M90_yobi4)
                        .EditMode = Val(PhoneName(ic).M90_yobi5)
                        .Pos = 0
                        .Use = 1
                    End With
                Next
            End If
        Catch ex As Exception
            PhoneName_Cnt = 0
        Finally
            cConfig = Nothing
        End Try

    End Sub
    ''' <summary>
    ''' Matches the field name case-insensitively after trimming, and the first match wins. It
    ''' returns "" for an unknown item or an unknown field. The Integer InputMode comes back as
    ''' text, so 0 becomes "0".
    ''' </summary>
    Private Function GetPhoneNameValue(fieldName As String, item As String) As String
        Dim retValue As String = ""

        Dim w_toLower = fieldName.ToLower().Trim()

        For li = 0 To PhoneName_Cnt - 1
            If PhoneNameInfo(li).FieldName.ToLower = w_toLower Then
                Select Case item
                    Case "InputMode"
                        retValue = PhoneNameInfo(li).InputMode
                    Case "Title"
                        retValue = PhoneNameInfo(li).Title
                End Select
                Exit For
            End If
        Next

        Return retValue
    End Function
    ''' <summary>
    ''' When yobi9 is "0" the save button is disabled, and any other value leaves it alone. The
    ''' caption then follows the mode. Because this runs before DspRecordInfo, a deleted-record
    ''' title set there replaces the read-only title set here.
    ''' </summary>
    Private Sub Form_Init()
        '挙動が全く読めないので暫定措置そのうち発生パターンを検証するか廃止
        If PhoneDetail_Config.M90_yobi9.Trim() = "1" Then
        ElseIf PhoneDetail_Config.M90_yobi9.Trim() = "0" Then
            BtnSave.Enabled = False
        Else
        End If

        Select Case R_EditMode
            Case "upd"
                BtnSave.Text = "修正保存"

            Case "add", "refadd"
                BtnSave.Text = "追加保存"

            Case "del"
                BtnSave.Text = "削除保存"
            Case "readonly", "readonlyall"
                BtnSave.Hide()
                Me.Text = "電話帳詳細情報"

            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' Every mode except "add" fetches TargetPhone. In "refadd" the fetched record is only a
    ''' template for a new one. A miss is reported with the key and leaves PhoneRec_Cnt at 0 for
    ''' Me_Load.
    ''' </summary>
    Private Sub GetRecordInfo()
        PhoneRec_Cnt = 0

        Select Case R_EditMode

            Case "upd", "del", "refadd", "readonly", "readonlyall"
                GetPhoneRec(TargetPhone)
                If PhoneRec_Cnt = 0 Then
                    MessageBox.Show("電話帳マスタに該当レコードがありません。" & vbCrLf & "レコードキー：" & TargetPhone)
                Else

                End If
            Case Else

        End Select

    End Sub

    ''' <summary>
    ''' Resets only the direct children of each tab page. Each text box goes through TextLink, so
    ''' its linked picture, browser or name label is emptied as well. wLog names the current control
    ''' for the error message.
    ''' </summary>
    Private Sub ClearRecordInfo()
        Dim wLog As String = ""
        Try

            For Each tp As TabPage In TabControl1.TabPages
                For Each c As Control In tp.Controls
                    wLog = "コントロール名:" & c.Name
                    If TypeOf c Is TextBox Then
                        DirectCast(c, TextBox).Text = ""
                        TextLink(DirectCast(c, TextBox))
                    ElseIf TypeOf c Is CheckBox Then
                        DirectCast(c, CheckBox).Checked = False
                    ElseIf TypeOf c Is ComboBox Then
                        DirectCast(c, ComboBox).SelectedIndex = -1
                    End If
                Next
            Next


        Catch ex As Exception
            MessageBox.Show("データクリア中にエラーが発生しました。" & vbCrLf _
                             & wLog & vbCrLf _
                             & ex.Message, ex.Source, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Clears every control first, so controls with no matching data end up empty, then fills
    ''' controls by their Tag field name from PhoneRec(0). It needs PhoneRec_Cnt above 0; Me_Load
    ''' calls it only in that case.
    ''' </summary>
    Private Sub DspRecordInfo()
        Dim wLog As String = ""
        Dim wFieldName As String
        Dim cPhone As New DevClassLib.ClassPhone

        Call ClearRecordInfo()

        Try
            With PhoneRec(0)

                ' Any delete flag other than "0" marks the title, including the "9" written by
                ' Delete_RecordInfo.
                If .M01_DelFlg <> "0" Then
                    Me.Text = "電話帳詳細情報 ※このレコードは削除済みです"
                End If

                For Each tp As TabPage In TabControl1.TabPages
                    For Each c As Control In tp.Controls
                        wLog = "コントロール名:" & c.Name

                        If c.Tag Is Nothing Then
                            wFieldName = ""
                        Else
                            wFieldName = c.Tag.ToString.Trim()
                        End If
                        If wFieldName <> "" Then
                            wLog &= ", フィールド名:" & wFieldName
                            Dim wIndexWk As Integer = -1
                            Dim wFieldValue As String = ""
                            ' The "yobi" test is case-sensitive, and a bare "yobi" is excluded by
                            ' the length check. Example: Tag "yobi12" reads M01_Yobi(12), while
                            ' "yobiA" or "Yobi3" go through GetFieldData.
                            If wFieldName.StartsWith("yobi") And wFieldName.Length > 4 Then
                                Dim wno As String = wFieldName.Substring(4)
                                If IsNumeric(wno) Then
                                    wIndexWk = CInt(wno)
                                End If
                            End If
                            If wIndexWk >= 0 Then
                                ''予備に配列がある場合
                                wFieldValue = .M01_Yobi(wIndexWk)
                            Else
                                wFieldValue = cPhone.GetFieldData(wFieldName, PhoneRec(0))
                            End If

                            ' Only trailing blanks are trimmed, so fixed-width padding from the
                            ' database does not show in the controls.
                            wFieldValue = wFieldValue.TrimEnd
                            If TypeOf c Is TextBox Then
                                If wFieldName.ToLower() = "recordkey" Then
                                    ' Copy-add blanks the key box so that Save_RecordInfo
                                    ' generates a new key instead of reusing the source record's
                                    ' key.
                                    If R_EditMode = "refadd" Then
                                        wFieldValue = ""
                                    End If
                                End If

                                DirectCast(c, TextBox).Text = wFieldValue
                                TextLink(DirectCast(c, TextBox))
                            ElseIf TypeOf c Is CheckBox Then
                                ' Accepts "1" or any casing of "TRUE". Save_RecordInfo writes
                                ' "TRUE" or "FALSE", so a saved value reads back the same way.
                                DirectCast(c, CheckBox).Checked = wFieldValue = "1" Or wFieldValue.ToUpper = "TRUE"
                            ElseIf TypeOf c Is ComboBox Then
                                Dim w_cb As ComboBox = DirectCast(c, ComboBox)
                                ' Needs an exact item match; a stored value not in the list leaves
                                ' the combo box with no selection.
                                If w_cb.Items.Contains(wFieldValue) Then
                                    w_cb.SelectedIndex = w_cb.Items.IndexOf(wFieldValue)
                                Else
                                    w_cb.SelectedIndex = -1
                                End If
                            End If
                        End If
                    Next
                Next

            End With
        Catch ex As Exception
            MessageBox.Show("データ表示中にエラーが発生しました。マスタ設定を確認して下さい。" & vbCrLf _
                             & wLog & vbCrLf _
                             & ex.Message, ex.Source, MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            cPhone = Nothing
        End Try
    End Sub

    Private Function Check_RecordInfo() As Boolean
        ' Only the add, copy-add and update modes are validated; delete and the read-only modes
        ' always pass.
        Select Case R_EditMode

            Case "add", "refadd", "upd"
            Case Else
                Return True
        End Select

        Try


            Dim wFieldName As String
            Dim IsDuplicateAccepted As Boolean = False
            For Each tp As TabPage In TabControl1.TabPages
                For Each c As Control In tp.Controls

                    If c.Tag Is Nothing Then
                        wFieldName = ""
                    Else
                        wFieldName = c.Tag.ToString.Trim()

                    End If
                    ' Disabled controls are skipped, and only a Tag of "serialno" in any case is
                    ' checked. That control is cast to TextBox.
                    If wFieldName <> "" And c.Enabled Then
                        Dim w_val As String = ""
                        Select Case wFieldName.ToLower()

                            Case "serialno"
                                ''未入力は不可
                                ''数値のみ？
                                ''追加の場合は重複を警告
                                ''修正の場合は他レコードとの重複を警告

                                w_val = CType(c, TextBox).Text
                                ' IsNumeric("") is False, so an empty serial number also fails.
                                ' Focus moves back to the box.
                                If Not IsNumeric(w_val) Then
                                    MessageBox.Show("「" & GetPhoneNameValue(wFieldName, "Title") & "」は数値で入力してください。", "入力データチェック", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    c.Focus()
                                    Return False
                                Else
                                    ' Val compares numerically, so 007 and 7 count as the same
                                    ' number. Answering Yes sets IsDuplicateAccepted, which
                                    ' suppresses the second duplicate prompt below.
                                    If R_EditMode = "refadd" AndAlso Val(PhoneRec(0).M01_SerialNo) = Val(w_val) Then
                                        If MessageBox.Show("「" & GetPhoneNameValue(wFieldName, "Title") & "」が参照元の値から変更されていません。このまま登録すると番号が重複しますが続行しますか？", "入力データチェック", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.No Then
                                            Return False
                                        Else
                                            IsDuplicateAccepted = True
                                        End If
                                    End If

                                    Dim w_isDuplicate As Boolean = False
                                    ' Update looks for duplicates only when the number changed, so
                                    ' a record keeping its own number never flags itself. Example:
                                    ' stored 12 and typed "012" give equal Val values, so no
                                    ' lookup runs.
                                    Select Case R_EditMode
                                        Case "add", "refadd"
                                            w_isDuplicate = Exist_SerialNo(w_val)
                                        Case "upd"
                                            If Val(PhoneRec(0).M01_SerialNo) <> Val(w_val) Then
                                                w_isDuplicate = Exist_SerialNo(w_val)
                                            End If
                                    End Select

                                    If w_isDuplicate AndAlso Not IsDuplicateAccepted Then
                                        If MessageBox.Show("「" & GetPhoneNameValue(wFieldName, "Title") & "」は既に使用されてる番号です。このまま登録すると番号が重複しますが続行しますか？", "入力データチェック", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.No Then
                                            Return False
                                        End If
                                    End If

                                End If
                            Case Else
                        End Select
                    End If
                Next
            Next
        Catch ex As Exception
            ' Any exception, such as the cast failing on a control that is not a TextBox, blocks
            ' the save.
            MessageBox.Show("入力チェック中にエラーが発生しました。マスタ設定を確認して下さい。" & vbCrLf _
                             & ex.Message, "入力データチェック", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Looks up the trimmed serial number with query key 1. Any result other than "NG" counts as
    ''' existing. An exception leaves the result False.
    ''' </summary>
    Private Function Exist_SerialNo(targetNo As String) As Boolean
        Dim wRet As Boolean = False
        Dim cu As New DevClassLib.ClassPhone
        Try
            cu.KeyD_Phone.M01_SerialNo = targetNo.Trim()
            If cu.PhoneGetRows(1) <> "NG" Then
                ''あり
                wRet = True
            End If
        Catch ex As Exception

        Finally
            cu = Nothing
        End Try

        Return wRet
    End Function
    ''' <summary>
    ''' Builds the next key after the highest existing key that starts with the prefix. Example:
    ''' maximum "P00000041" becomes "00000041" after Substring(1), then 41, then "P00000042". A
    ''' single quote in the prefix is doubled before it goes into the SQL.
    ''' </summary>
    Private Function GetNewRecordKey(Optional prefix As String = "P") As String
        Dim wCode As String = ""

        Dim cDB As New DevClassLib.ClassDB
        cDB.DB_Connect(cnn, HiKg, HiKan)
        Dim strSQL As String = "SELECT MAX(recordkey) AS MaxRecordKey FROM M01_Phone WHERE recordkey LIKE '" & prefix.Replace("'", "''") & "%'"

        RecSetPhone.Open(strSQL, cnn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)

        If Not RecSetPhone.EOF Then
            ' MAX over no rows returns DBNull, which Type_Null turns into " ". The trim below then
            ' sees an empty key and falls through to "P00000001".
            Dim maxKey = Type_Null(RecSetPhone.Fields("MaxRecordKey").Value).ToString()

            If maxKey.Trim() <> "" Then
                Dim wval As Long = Val(maxKey.Substring(1))
                wCode = prefix & (wval + 1).ToString().PadLeft(8, "0"c)

            End If
        End If

        cDB.DB_Disconnect(cnn)
        If wCode = "" Then
            wCode = prefix & "00000001"
        End If
        Return wCode
    End Function

    ''' <summary>
    ''' Replaces a database null with a single space; callers trim it, so it reads as empty.
    ''' </summary>
    Private Function Type_Null(item) As Object
        Return If(IsDBNull(item), " ", item)
    End Function
    ''' <summary>
    ''' Soft delete: the row is rewritten with delete flag "9" and a fresh update stamp rather than
    ''' removed. Only the pre-delete image goes to the journal.
    ''' </summary>
    Private Function Delete_RecordInfo() As Boolean

        Dim wRet As Boolean = False
        Dim cPhone As New DevClassLib.ClassPhone


        Try

            cPhone.PhoneCopy(PhoneRec(0), Data_PhoneRec)
            Data_PhoneRec.M01_DelFlg = "9" 'わかりやすいように9にしとく

            ' If the key no longer opens, the user is told, ResultMode is cleared and False is
            ' returned, which keeps the form open.
            If cPhone.PhoneUpdate_Open(Data_PhoneRec.M01_RecordKey, RecSetPhone) <> "OK" Then
                MessageBox.Show("レコードが存在しません。編集画面を終了してください。" & vbCrLf _
                                & "レコードキー：" & Data_PhoneRec.M01_RecordKey _
                                , "削除", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ResultMode = ""
            Else
                Data_PhoneRec.M01_UpdateDate = Format(Now, "yyyy/MM/dd HH:mm:ss")
                Data_PhoneRec.M01_UpdateId = R_UserCode
                Data_PhoneRec.M01_UpdateTerminal = Net.Dns.GetHostName
                '更新
                cPhone.PhoneUpdate(Data_PhoneRec, RecSetPhone)
                ResultMode = "Delete"
                ' wRet becomes True as soon as the update call returns, so an error raised while
                ' preparing the journal still shows a message but returns True.
                wRet = True

                'ジャーナル対応
                '----------------------------------------------------------------------
                Dim cMain As New DevClassLib.ClassMainJournal
                Dim Phoneold As New DevClassLib.ClassMainJournal.Type_PhoneMainJournal
                Dim Phonenew As New DevClassLib.ClassMainJournal.Type_PhoneMainJournal
                cMain.PhoneClear(Phoneold)
                cMain.PhoneClear(Phonenew)

                ' Phoneold is copied from the untouched PhoneRec(0), so the journal holds the
                ' values from before the delete flag was set.
                cMain.PhoneCopy(PhoneRec(0), Phoneold)
                InsertMainJournal(Phoneold, Phonenew)

            End If

        Catch ex As Exception
            MessageBox.Show("データ保存中にエラーが発生しました。マスタ設定を確認して下さい。" & vbCrLf _
                             & "レコードキー：" & Data_PhoneRec.M01_RecordKey & vbCrLf _
                             & ex.Message, "削除", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cPhone = Nothing
        End Try

        Return wRet

    End Function


    ''' <summary>
    ''' Add modes start from a cleared record with a newly generated key, while update starts from a
    ''' copy of the loaded record. Then every enabled, tagged control overwrites its field. Disabled
    ''' controls are skipped, so update keeps their stored values and add leaves them cleared.
    ''' </summary>
    Private Function Save_RecordInfo() As Boolean

        Dim wRet As Boolean = False
        Dim cPhone As New DevClassLib.ClassPhone
        Dim cMain As New DevClassLib.ClassMainJournal

        Dim wLog As String = ""
        Try
            Dim Phoneold As New DevClassLib.ClassMainJournal.Type_PhoneMainJournal
            Dim Phonenew As New DevClassLib.ClassMainJournal.Type_PhoneMainJournal
            cMain.PhoneClear(Phoneold)
            cMain.PhoneClear(Phonenew)

            ''' recordkey が重複する可能性に留意。大体において非数値なら専用画面作成の方が適切と判断

            Select Case R_EditMode
                Case "add", "refadd"
                    cPhone.PhoneClear(Data_PhoneRec)
                    Data_PhoneRec.M01_RecordKey = GetNewRecordKey()
                    Data_PhoneRec.M01_DelFlg = "0"
                    ' Remembering the generated key lets the record be found again, and lets it be
                    ' restored if an enabled key box was left blank.
                    TargetPhone = Data_PhoneRec.M01_RecordKey 'レコード再呼び出し用

                Case "upd"
                    cPhone.PhoneCopy(PhoneRec(0), Data_PhoneRec)
                    ' The journal's before image is taken from the original record before any
                    ' control values are applied.
                    cMain.PhoneCopy(PhoneRec(0), Phoneold)
                Case Else
                    Return False
            End Select

            With Data_PhoneRec
                .M01_DelFlg = "0"

            End With

            Dim wFieldName As String
            For Each tp As TabPage In TabControl1.TabPages
                For Each c As Control In tp.Controls
                    wLog = "コントロール名:" & c.Name
                    If c.Tag Is Nothing Then
                        wFieldName = ""
                    Else
                        wFieldName = c.Tag.ToString.Trim()
                    End If
                    If wFieldName <> "" And c.Enabled Then
                        wLog &= ", フィールド名:" & wFieldName
                        Dim wFieldValue As String = ""
                        If TypeOf c Is TextBox Then
                            wFieldValue = CType(c, TextBox).Text
                        ElseIf TypeOf c Is CheckBox Then
                            ' Check boxes are stored as "TRUE" or "FALSE", which DspRecordInfo
                            ' reads back.
                            wFieldValue = If(CType(c, CheckBox).Checked, "TRUE", "FALSE")
                        ElseIf TypeOf c Is ComboBox Then
                            With CType(c, ComboBox)
                                ' A combo box with no selection is stored as "".
                                wFieldValue = If(.SelectedIndex = -1, "", .Text)
                            End With
                        End If
                        Dim wIndexWk As Integer = -1
                        If wFieldName.StartsWith("yobi") And wFieldName.Length > 4 Then
                            Dim wno As String = wFieldName.Substring(4)
                            If IsNumeric(wno) Then
                                wIndexWk = CInt(wno)
                            End If
                        End If
                        If wIndexWk >= 0 Then
                            ''予備に配列がある場合
                            Data_PhoneRec.M01_Yobi(wIndexWk) = wFieldValue
                        Else
                            cPhone.SetFieldData(wFieldName, Data_PhoneRec, wFieldValue)

                        End If
                    End If
                Next
            Next

            ' In the copy-add case the key box was blanked by DspRecordInfo; if it is still empty,
            ' the loop above wrote "" over the generated key. The key is restored from
            ' TargetPhone. A key the user typed is kept.
            If (R_EditMode = "add" Or R_EditMode = "refadd") AndAlso Data_PhoneRec.M01_RecordKey.Trim() = "" Then
                Data_PhoneRec.M01_RecordKey = TargetPhone
            End If

            ' The journal's after image is captured before the add or update stamps below are set.
            cMain.PhoneCopy(Data_PhoneRec, Phonenew)

            ' Insert or update is chosen by whether a row with this key opens, not by the edit
            ' mode. Example: a copy-add with a typed key that already exists updates that row and
            ' reports "Update".
            If cPhone.PhoneUpdate_Open(Data_PhoneRec.M01_RecordKey, RecSetPhone) <> "OK" Then
                Data_PhoneRec.M01_AddDate = Format(Now, "yyyy/MM/dd HH:mm:ss")
                Data_PhoneRec.M01_AddId = R_UserCode
                Data_PhoneRec.M01_AddTerminal = Net.Dns.GetHostName

                wLog = "【レコード追加】"
                cPhone.PhoneInsert(Data_PhoneRec)
                ResultMode = "Add"
            Else
                Data_PhoneRec.M01_UpdateDate = Format(Now, "yyyy/MM/dd HH:mm:ss")
                Data_PhoneRec.M01_UpdateId = R_UserCode
                Data_PhoneRec.M01_UpdateTerminal = Net.Dns.GetHostName

                wLog = "【レコード更新】"
                cPhone.PhoneUpdate(Data_PhoneRec, RecSetPhone)
                ResultMode = "Update"
            End If

            ''ジャーナル作成
            wRet = True

            ' The journal is written only after the database write succeeds. Journal errors are
            ' swallowed inside InsertMainJournal.
            InsertMainJournal(Phoneold, Phonenew)

        Catch ex As Exception
            MessageBox.Show("データ保存中にエラーが発生しました。マスタ設定を確認して下さい。" & vbCrLf _
                             & wLog & vbCrLf _
                             & ex.Message, "保存", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cPhone = Nothing
            cMain = Nothing
        End Try

        Return wRet

    End Function

    ''' <summary>
    ''' 動作確認中のため、ユーザーコードの取得などの本問題はスルー
    ''' 自動発生OFFとしている
    ''' </summary>
    ''' <param name="recOld"></param>
    ''' <param name="recNew"></param>
    Private Sub InsertMainJournal(ByRef recOld As DevClassLib.ClassMainJournal.Type_PhoneMainJournal,
                                  ByRef recNew As DevClassLib.ClassMainJournal.Type_PhoneMainJournal)

        ' Writes journal rows by mode. Add writes only the new image as "新規登録", update writes both
        ' images, delete writes only the old image, and other modes write nothing. Both rows share
        ' one timestamp but each gets its own journal key. The ByRef structures receive these
        ' stamps. Any exception is swallowed, so a journal failure neither undoes nor reports the
        ' save.
        Dim cMainJournal As New DevClassLib.ClassMainJournal
        Try
            Dim wdatakbn1 As String = ""
            Dim wdatakbn2 As String = ""
            Select Case R_EditMode
                Case "add", "refadd"
                    wdatakbn2 = "新規登録"

                Case "upd"
                    wdatakbn1 = "修正前"
                    wdatakbn2 = "修正後"


                Case "del"
                    wdatakbn1 = "削除前"
                Case Else
                    Return
            End Select

            Dim w_Today As String = Now.ToString("yyyy/MM/dd HH:mm:ss")


            If wdatakbn1 <> "" Then
                recOld.M20_JnlRecordKey = cMainJournal.GetNewRecordKey()
                recOld.M20_DataKbn = wdatakbn1
                recOld.M20_AddDate = w_Today
                recOld.M20_AddId = R_UserCode
                recOld.M20_AddTerminal = Net.Dns.GetHostName
                cMainJournal.PhoneInsert(recOld)
            End If
            If wdatakbn2 <> "" Then
                recNew.M20_JnlRecordKey = cMainJournal.GetNewRecordKey()
                recNew.M20_DataKbn = wdatakbn2
                recNew.M20_AddDate = w_Today
                recNew.M20_AddId = R_UserCode
                recNew.M20_AddTerminal = Net.Dns.GetHostName
                cMainJournal.PhoneInsert(recNew)
            End If


        Catch ex As Exception

        End Try


    End Sub
    ''' <summary>
    ''' Resets the link tables and focus list, builds tabs 1 to 5 from their configurations, then
    ''' removes pages that received no controls.
    ''' </summary>
    Private Sub InitDetailInfo()
        ht_Pic.Clear()
        ht_Web.Clear()
        ht_File.Clear()
        ht_GetName.Clear()
        ReDim tabIndexInfo(0)
        tabIndexInfo_Cnt = 0


        For i = 1 To 5
            InitDetailInfoTab(i, "PhoneDetail" & i)
        Next

        ' Iterates over a snapshot array so pages can be removed during the loop. Later pages'
        ' entries shift down by one for each removal. Example: with pages 0 to 4 and page 1 empty,
        ' entries on pages 2, 3 and 4 become 1, 2 and 3.
        For Each tp As TabPage In TabControl1.TabPages.Cast(Of TabPage).ToArray()
            ''フィールド設定で無効にしてるタブは消す
            If tp.Controls.Count = 0 Then
                Dim wRemovedIndex As Integer = TabControl1.TabPages.IndexOf(tp)
                For ii As Integer = 0 To tabIndexInfo_Cnt - 1
                    If tabIndexInfo(ii).Page > wRemovedIndex Then tabIndexInfo(ii).Page -= 1
                Next
                Me.TabControl1.TabPages.Remove(tp)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds one tab page from configuration rows. Row number 0 sets the tab caption and color,
    ''' and a yobi1 of "9" skips a row. The other rows create controls by the type in yobi2. yobi3
    ''' is the name, yobi4 the text, yobi5 to yobi8 the position and size, yobi11 and yobi12 the
    ''' HTML colors, yobi13 and yobi14 the font, yobi16 "FALSE" or "0" disables, yobi23 the tab
    ''' index, and yobi21 with yobi22 a link.
    ''' </summary>
    Private Sub InitDetailInfoTab(ParaTabIndex As Integer, ParaConfigName As String)
        Dim wLog As String = ""
        Dim w設定マスタ As String = ""


        Dim l As Label
        Dim tb As TextBox
        Dim cb As CheckBox
        Dim cbo As ComboBox
        Dim pb As PictureBox
        Dim wb As WebBrowser
        Dim bt As Button
        Dim wName As String = ""
        Dim w_FontName As String = ""
        Dim w_FontSize As Single = 9
        Dim tabIndex_Cnt As Integer = 0
        Try

            w設定マスタ = ParaConfigName
            Get設定マスタ(w設定マスタ)

            ' Pages are built in order 1 to 5, so at most one page is missing per call. The page
            ' is added even when no configuration exists, and InitDetailInfo removes it later if
            ' it stays empty.
            If TabControl1.TabCount < ParaTabIndex Then
                TabControl1.TabPages.Add("")
            End If

            Dim wTabPage As TabPage = TabControl1.TabPages(ParaTabIndex - 1)
            ' -1 means Get設定マスタ found no rows; the page caption is blanked and no controls are
            ' created.
            If wConfig_Cnt < 0 Then
                wTabPage.Text = "" '台帳数０ならタブのタイトルを消す
                Exit Sub
            End If
            ' wConfig_Cnt is the last index, so this loop includes it.
            For i = 0 To wConfig_Cnt


                wLog = w設定マスタ & ",処理項目:" & i
                With wConfig(i)
                    If .M90_yobi1 <> "9" Then

                        If .M90_number = 0 Then
                            wTabPage.Text = .M90_value
                            wName = .M90_yobi12.Trim()
                            If wName <> "" Then
                                wTabPage.BackColor = Drawing.ColorTranslator.FromHtml(wName)
                            End If

                        Else

                            wLog &= ",Type:" & .M90_yobi2
                            ' The type is trimmed and upper-cased, so "TextBox" and " textbox "
                            ' both match.
                            Dim wTypeWk As String = .M90_yobi2.ToUpper.Trim()
                            Select Case wTypeWk
                                Case "LABEL"
                                    l = New Label
                                    l.Name = .M90_yobi3
                                    l.Text = .M90_yobi4
                                    l.Left = .M90_yobi5
                                    l.Top = .M90_yobi6
                                    l.Width = .M90_yobi7
                                    l.Height = .M90_yobi8
                                    wName = .M90_yobi11.Trim()
                                    If wName <> "" Then
                                        l.ForeColor = Drawing.ColorTranslator.FromHtml(wName)
                                    End If

                                    wName = .M90_yobi12.Trim()
                                    If wName <> "" Then
                                        l.BackColor = Drawing.ColorTranslator.FromHtml(wName)
                                    End If
                                    wName = .M90_yobi13.Trim()
                                    If wName <> "" Then
                                        w_FontName = wName
                                    Else
                                        ' Font name and size are reset for every control, so one
                                        ' row's font never carries over to the next. The size
                                        ' defaults to 11.25 when yobi14 is not numeric.
                                        w_FontName = "ＭＳ ゴシック"
                                    End If
                                    wName = .M90_yobi14.Trim()
                                    If IsNumeric(wName) Then
                                        w_FontSize = CSng(wName)
                                    Else
                                        w_FontSize = 11.25
                                    End If
                                    l.Font = New Font(w_FontName, w_FontSize, FontStyle.Regular)

                                    wName = .M90_yobi16.Trim().ToUpper()
                                    If wName = "FALSE" Or wName = "0" Then
                                        l.Enabled = False
                                    End If
                                    l.Tag = .M90_value ' いらないかも

                                    wTabPage.Controls.Add(l)

                                Case "TEXTBOX"
                                    tb = New TextBox
                                    tb.Name = .M90_yobi3
                                    tb.Text = .M90_yobi4
                                    tb.Left = .M90_yobi5
                                    tb.Top = .M90_yobi6
                                    tb.Width = .M90_yobi7
                                    tb.Height = .M90_yobi8
                                    If IsNumeric(.M90_yobi9) Then
                                        tb.MaxLength = .M90_yobi9
                                    End If
                                    If .M90_yobi10.ToLower.Contains("multi") Then
                                        tb.Multiline = True
                                    End If
                                    wName = .M90_yobi11.Trim()
                                    If wName <> "" Then
                                        tb.ForeColor = Drawing.ColorTranslator.FromHtml(wName)
                                    Else
                                        tb.ForeColor = Drawing.Color.Black
                                    End If
                                    wName = .M90_yobi12.Trim()
                                    If wName <> "" Then
                                        tb.BackColor = Drawing.ColorTranslator.FromHtml(wName)
                                    Else
                                        tb.BackColor = Drawing.Color.White
                                    End If
                                    wName = .M90_yobi13.Trim()
                                    If wName <> "" Then
                                        w_FontName = wName
                                    Else
                                        w_FontName = "ＭＳ ゴシック"
                                    End If
                                    wName = .M90_yobi14.Trim()
                                    If IsNumeric(wName) Then
                                        w_FontSize = CSng(wName)
                                    Else
                                        w_FontSize = 11.25
                                    End If
                                    tb.Font = New Font(w_FontName, w_FontSize, FontStyle.Regular)

                                    wName = .M90_yobi16.Trim().ToUpper()
                                    If wName = "FALSE" Or wName = "0" Then
                                        tb.Enabled = False
                                    End If
                                    ' A numeric yobi23 sets the tab index directly. Otherwise a
                                    ' per-tab counter starting at 0 is used, and it counts only
                                    ' controls without yobi23. Example: an explicit 0 followed by
                                    ' an unnumbered box gives two controls with index 0.
                                    wName = .M90_yobi23.Trim()
                                    If IsNumeric(wName) Then
                                        tb.TabIndex = .M90_yobi23
                                    Else
                                        tb.TabIndex = tabIndex_Cnt
                                        tabIndex_Cnt += 1
                                    End If
                                    tb.TabStop = tb.Enabled

                                    ' Only text boxes enabled by configuration join tabIndexInfo,
                                    ' recorded with their configured back color. The entry is made
                                    ' before the read-only disable below, so read-only boxes still
                                    ' get an entry.
                                    If tb.TabStop Then
                                        ReDim Preserve tabIndexInfo(tabIndexInfo_Cnt)

                                        tabIndexInfo(tabIndexInfo_Cnt).Index = tb.TabIndex
                                        tabIndexInfo(tabIndexInfo_Cnt).Name = tb.Name
                                        tabIndexInfo(tabIndexInfo_Cnt).Page = ParaTabIndex - 1
                                        tabIndexInfo(tabIndexInfo_Cnt).BackColor = tb.BackColor
                                        tabIndexInfo_Cnt += 1
                                    End If

                                    tb.Tag = .M90_value

                                    ' An InputMode of "0" in the "PhoneName" metadata turns the
                                    ' IME on. A field missing from that metadata returns "" and
                                    ' keeps the default.
                                    wName = GetPhoneNameValue(.M90_value, "InputMode")
                                    If wName = "0" Then
                                        tb.ImeMode = Windows.Forms.ImeMode.On

                                    End If

                                    If Is_ReadOnly Then tb.Enabled = False
                                    AddHandler tb.KeyDown, AddressOf TextBox_KeyDown
                                    AddHandler tb.GotFocus, AddressOf TextBox_GotFocus
                                    AddHandler tb.LostFocus, AddressOf TextBox_LostFocus

                                    wTabPage.Controls.Add(tb)

                                    ' Links whose target is in yobi22. A PictureBox or WebBrowser
                                    ' link shows the box's text, and a GetName link fills a label
                                    ' with a looked-up name. The first mapping for a text box name
                                    ' is kept.
                                    wName = .M90_yobi21.Trim().ToUpper()
                                    Select Case wName
                                        Case "連携:PICTUREBOX"
                                            If Not ht_Pic.Contains(tb.Name) Then
                                                ht_Pic.Add(tb.Name, .M90_yobi22)

                                            End If
                                        Case "連携:WEBBROWSER"
                                            If Not ht_Web.Contains(tb.Name) Then
                                                ht_Web.Add(tb.Name, .M90_yobi22)
                                            End If
                                        Case "連携:GETNAME"
                                            If Not ht_GetName.Contains(tb.Name) Then
                                                ht_GetName.Add(tb.Name, .M90_yobi22)
                                            End If
                                    End Select

                                Case "CHECKBOX"
                                    cb = New CheckBox
                                    cb.Name = .M90_yobi3
                                    cb.Text = .M90_yobi4
                                    cb.Left = .M90_yobi5
                                    cb.Top = .M90_yobi6
                                    cb.Width = .M90_yobi7
                                    cb.Height = .M90_yobi8
                                    wName = .M90_yobi11.Trim()
                                    If wName <> "" Then
                                        cb.ForeColor = Drawing.ColorTranslator.FromHtml(wName)
                                    End If
                                    wName = .M90_yobi12.Trim()
                                    If wName <> "" Then
                                        cb.BackColor = Drawing.ColorTranslator.FromHtml(wName)
                                    End If
                                    wName = .M90_yobi13.Trim()
                                    If wName <> "" Then
                                        w_FontName = wName
                                    Else
                                        w_FontName = "ＭＳ ゴシック"
                                    End If
                                    wName = .M90_yobi14.Trim()
                                    If IsNumeric(wName) Then
                                        w_FontSize = CSng(wName)
                                    Else
                                        w_FontSize = 11.25
                                    End If
                                    cb.Font = New Font(w_FontName, w_FontSize, FontStyle.Regular)

                                    wName = .M90_yobi16.Trim().ToUpper()
                                    If wName = "FALSE" Or wName = "0" Then
                                        cb.Enabled = False
                                    End If
                                    wName = .M90_yobi23.Trim()
                                    If IsNumeric(wName) Then
                                        cb.TabIndex = .M90_yobi23
                                    Else
                                        cb.TabIndex = tabIndex_Cnt
                                        tabIndex_Cnt += 1
                                    End If
                                    cb.TabStop = cb.Enabled

                                    cb.Tag = .M90_value
                                    If Is_ReadOnly Then cb.Enabled = False
                                    wTabPage.Controls.Add(cb)

                                Case "COMBOBOX"
                                    cbo = New ComboBox
                                    cbo.Name = .M90_yobi3
                                    cbo.DropDownStyle = ComboBoxStyle.DropDownList
                                    cbo.Left = .M90_yobi5
                                    cbo.Top = .M90_yobi6
                                    cbo.Width = .M90_yobi7
                                    cbo.Height = .M90_yobi8
                                    wName = .M90_yobi11.Trim()
                                    If wName <> "" Then
                                        cbo.ForeColor = Drawing.ColorTranslator.FromHtml(wName)
                                    End If
                                    wName = .M90_yobi12.Trim()
                                    If wName <> "" Then
                                        cbo.BackColor = Drawing.ColorTranslator.FromHtml(wName)
                                    End If
                                    wName = .M90_yobi13.Trim()
                                    If wName <> "" Then
                                        w_FontName = wName
                                    Else
                                        w_FontName = "ＭＳ ゴシック"
                                    End If
                                    wName = .M90_yobi14.Trim()
                                    If IsNumeric(wName) Then
                                        w_FontSize = CSng(wName)
                                    Else
                                        w_FontSize = 11.25
                                    End If
                                    cbo.Font = New Font(w_FontName, w_FontSize, FontStyle.Regular)
                                    ' The item list is filled from this row before the enabled and
                                    ' read-only settings are applied.
                                    MakeListItems(cbo, wConfig(i))

                                    wName = .M90_yobi16.Trim().ToUpper()
                                    If wName = "FALSE" Or wName = "0" Then
                                        cbo.Enabled = False
                                    End If
                                    wName = .M90_yobi23.Trim()
                                    If IsNumeric(wName) Then
                                        cbo.TabIndex = .M90_yobi23
                                    Else
                                        cbo.TabIndex = tabIndex_Cnt
                                        tabIndex_Cnt += 1
                                    End If
                                    cbo.TabStop = cbo.Enabled

                                    cbo.Tag = .M90_value

                                    If Is_ReadOnly Then cbo.Enabled = False
                                    wTabPage.Controls.Add(cbo)

                                Case "PICTUREBOX"
                                    pb = New PictureBox
                                    pb.Name = .M90_yobi3
                                    pb.SizeMode = PictureBoxSizeMode.Zoom
                                    pb.BorderStyle = BorderStyle.FixedSingle
                                    ' A non-empty yobi4 is loaded as the initial image path.
                                    ' Picture boxes have no tab index and never join the focus
                                    ' list.
                                    wName = .M90_yobi4.Trim()
                                    If wName <> "" Then
                                        pb.ImageLocation = wName
                                    End If
                                    pb.Left = .M90_yobi5
                                    pb.Top = .M90_yobi6
                                    pb.Width = .M90_yobi7
                                    pb.Height = .M90_yobi8

                                    wName = .M90_yobi12.Trim()
                                    If wName <> "" Then
                                        pb.BackColor = Drawing.ColorTranslator.FromHtml(wName)
                                    End If

                                    wName = .M90_yobi16.Trim().ToUpper()
                                    If wName = "FALSE" Or wName = "0" Then
                                        pb.Enabled = False
                                    End If
                                    wTabPage.Controls.Add(pb)

                                Case "WEBBROWSER"
                                    wb = New WebBrowser
                                    wb.Name = .M90_yobi3
                                    wb.Left = .M90_yobi5
                                    wb.Top = .M90_yobi6
                                    wb.Width = .M90_yobi7
                                    wb.Height = .M90_yobi8

                                    wName = .M90_yobi16.Trim().ToUpper()
                                    If wName = "FALSE" Or wName = "0" Then
                                        wb.Enabled = False
                                    End If
                                    ' Script errors in pages shown through a text box link do not
                                    ' raise dialogs.
                                    wb.ScriptErrorsSuppressed = True

                                    wTabPage.Controls.Add(wb)

                                Case "BUTTON"
                                    bt = New Button
                                    bt.Name = .M90_yobi3
                                    bt.Text = .M90_yobi4
                                    bt.Left = .M90_yobi5
                                    bt.Top = .M90_yobi6
                                    bt.Width = .M90_yobi7
                                    bt.Height = .M90_yobi8
                                    wName = .M90_yobi11.Trim()
                                    If wName <> "" Then
                                        bt.ForeColor = Drawing.ColorTranslator.FromHtml(wName)
                                    End If
                                    wName = .M90_yobi12.Trim()
                                    If wName <> "" Then
                                        bt.BackColor = Drawing.ColorTranslator.FromHtml(wName)
                                    End If
                                    wName = .M90_yobi13.Trim()
                                    If wName <> "" Then
                                        w_FontName = wName
                                    Else
                                        w_FontName = "ＭＳ ゴシック"
                                    End If
                                    wName = .M90_yobi14.Trim()
                                    If IsNumeric(wName) Then
                                        w_FontSize = CSng(wName)
                                    Else
                                        w_FontSize = 11.25
                                    End If
                                    bt.Font = New Font(w_FontName, w_FontSize, FontStyle.Regular)


                                    wName = .M90_yobi16.Trim().ToUpper()
                                    If wName = "FALSE" Or wName = "0" Then
                                        bt.Enabled = False
                                    End If
                                    wName = .M90_yobi23.Trim()
                                    If IsNumeric(wName) Then
                                        bt.TabIndex = .M90_yobi23
                                    Else
                                        bt.TabIndex = tabIndex_Cnt
                                        tabIndex_Cnt += 1
                                    End If
                                    bt.TabStop = bt.Enabled

                                    If Is_ReadOnly Then bt.Enabled = False
                                    ' Every button gets the file-search handler. Only buttons with
                                    ' a "連携:FILESEARCH" link write the chosen path anywhere.
                                    AddHandler bt.Click, AddressOf Pf_FileSearch_Click

                                    wTabPage.Controls.Add(bt)

                                    wName = .M90_yobi21.Trim().ToUpper()
                                    Select Case wName
                                        Case "連携:FILESEARCH"
                                            If Not ht_File.Contains(bt.Name) Then
                                                ht_File.Add(bt.Name, .M90_yobi22)
                                            End If
                                        Case Else
                                    End Select

                                ' A row with an empty type creates nothing. An unknown type is
                                ' reported, and building continues with the next row.
                                Case ""

                                Case Else
                                    MessageBox.Show("未対応のコントロールです。マスタ設定を確認して下さい。" & vbCrLf _
                                            & w設定マスタ & "(" & wConfig(i).M90_number & ") 種別:" & wConfig(i).M90_yobi2, "入力画面作成", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End Select
                        End If
                    End If
                End With
            Next

        Catch ex As Exception

            ' An exception stops this tab's remaining rows, but controls already added stay on the
            ' page.
            MessageBox.Show("入力画面作成中にエラーが発生しました。マスタ設定を確認して下さい。" & vbCrLf _
                            & wLog & vbCrLf _
                            & ex.Message, ex.Source, MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

    Private Sub TextBox_GotFocus(sender As Object, e As EventArgs)

        Dim wLog As String = ""
        ' Requires the exact TextBox type, not a subclass. In read-only mode the color is left
        ' unchanged.
        If sender.GetType().Equals(GetType(TextBox)) Then
            Dim WTextBox As TextBox = CType(sender, TextBox)
            Try
                wLog = WTextBox.Name
                If Not Is_ReadOnly Then
                    WTextBox.BackColor = Drawing.Color.Yellow
                End If
            Catch ex As Exception
                MessageBox.Show("GotFocus処理中にエラーが発生しました。マスタ設定を確認して下さい。" & vbCrLf _
                            & wLog & vbCrLf _
                            & ex.Message, ex.Source, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If

    End Sub
    Private Sub TextBox_LostFocus(sender As Object, e As EventArgs)
        Dim wLog As String = ""
        If sender.GetType().Equals(GetType(TextBox)) Then
            Dim WTextBox As TextBox = CType(sender, TextBox)
            Try
                ' Restores the configured color found by name on the selected tab page. If no
                ' entry matches, as with a box disabled by configuration, SystemColors.Window is
                ' used.
                Dim w_tBack As Drawing.Color = Drawing.SystemColors.Window
                Dim ic_page = TabControl1.SelectedIndex
                Dim WteixtBoxName As String = WTextBox.Name
                wLog = WteixtBoxName
                For i As Integer = 0 To tabIndexInfo_Cnt - 1
                    If tabIndexInfo(i).Page = ic_page And tabIndexInfo(i).Name = WteixtBoxName Then
                        w_tBack = tabIndexInfo(i).BackColor
                        Exit For
                    End If
                Next

                WTextBox.BackColor = w_tBack
            Catch ex As Exception
                MessageBox.Show("LostFocus処理中にエラーが発生しました。マスタ設定を確認して下さい。" & vbCrLf _
                            & wLog & vbCrLf _
                            & ex.Message, ex.Source, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub


    Private Sub TextBox_KeyDown(sender As Object, e As KeyEventArgs)
        If sender.GetType().Equals(GetType(TextBox)) Then
            Dim WTextBox As TextBox = CType(sender, TextBox)

            Select Case e.KeyCode
                Case Keys.Enter
                    TextLink(WTextBox)
                    ' The "http" prefix check is followed by TryCreate, so only absolute http or
                    ' https addresses are launched. Example: "httpx" fails to parse and is not
                    ' launched.
                    If WTextBox.Text.ToLower.StartsWith("http") Then
                        Dim wUri As Uri = Nothing
                        If Uri.TryCreate(WTextBox.Text, UriKind.Absolute, wUri) AndAlso (wUri.Scheme = Uri.UriSchemeHttp OrElse wUri.Scheme = Uri.UriSchemeHttps) Then
                            Process.Start(WTextBox.Text)
                        End If
                    End If
                    ' Enter refreshes the box's links first, then moves to the next text box, just
                    ' as Down does.
                    TextBox_ForcusNext(WTextBox.TabIndex)

                Case Keys.Up
                    TextBox_ForcusPrevious(WTextBox.TabIndex)
                Case Keys.Down
                    TextBox_ForcusNext(WTextBox.TabIndex)
                Case Else
            End Select
        End If
    End Sub


    ''' <summary>
    ''' Picks the registered text box on the selected page with the highest tab index below the
    ''' current one, and wraps to the highest on the page when none is lower. Example: with indexes
    ''' 0, 2 and 5 and current 0, focus wraps to 5. Check boxes and combo boxes are not in the list
    ''' and are skipped.
    ''' </summary>
    Private Sub TextBox_ForcusPrevious(currentTabIndex As Integer)
        Dim wLog As String = ""
        Try
            Dim w_WteixtBoxName As String = ""
            Dim w_tabIndex As Integer = -1
            Dim ic_page = TabControl1.SelectedIndex
            '配列に保持してる info のページが一緒で、info の TabIndexが currentTabIndexよりも小さくて その中で最大値のもの
            For i As Integer = 0 To tabIndexInfo_Cnt - 1
                If tabIndexInfo(i).Page = ic_page And tabIndexInfo(i).Index < currentTabIndex Then
                    If w_tabIndex < tabIndexInfo(i).Index Then
                        w_tabIndex = tabIndexInfo(i).Index
                        w_WteixtBoxName = tabIndexInfo(i).Name
                    End If
                End If
            Next
            If w_WteixtBoxName = "" Then
                'なければ全体の最大値の方へ (ページはタブインデックスと連動して並んでいるという想定)
                w_tabIndex = -1
                For i As Integer = 0 To tabIndexInfo_Cnt - 1
                    If tabIndexInfo(i).Page = ic_page Then
                        If w_tabIndex < tabIndexInfo(i).Index Then
                            w_tabIndex = tabIndexInfo(i).Index
                            w_WteixtBoxName = tabIndexInfo(i).Name
                        End If
                    End If
                Next
            End If
            wLog = w_WteixtBoxName
            ' Controls.Find searches the whole form by name, and the first hit is used, so a name
            ' repeated on another tab resolves to the first control found.
            Dim ctls() As Control = Controls.Find(w_WteixtBoxName, True)
            If ctls.Length > 0 Then
                Dim WTextBox As TextBox = CType(ctls(0), TextBox)
                WTextBox.Focus()
                WTextBox.SelectAll()
            End If

        Catch ex As Exception
            MessageBox.Show("フォーカス移動中にエラーが発生しました。マスタ設定を確認して下さい。" & vbCrLf _
                            & wLog & vbCrLf _
                            & ex.Message, ex.Source, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Mirrors TextBox_ForcusPrevious: it picks the lowest tab index above the current one and
    ''' wraps to the lowest on the page. Example: with indexes 0, 2 and 5 and current 5, focus wraps
    ''' to 0.
    ''' </summary>
    Private Sub TextBox_ForcusNext(currentTabIndex As Integer)
        Dim wLog As String = ""
        Try
            Dim w_WteixtBoxName As String = ""
            Dim w_tabIndex As Integer = Integer.MaxValue
            Dim ic_page = TabControl1.SelectedIndex
            '配列に保持してる info のページが一緒で、info の TabIndexが currentTabIndexよりも大きくて その中で最小値のもの
            For i As Integer = 0 To tabIndexInfo_Cnt - 1
                If tabIndexInfo(i).Page = ic_page And tabIndexInfo(i).Index > currentTabIndex Then
                    If w_tabIndex > tabIndexInfo(i).Index Then
                        w_tabIndex = tabIndexInfo(i).Index
                        w_WteixtBoxName = tabIndexInfo(i).Name
                    End If
                End If
            Next
            If w_WteixtBoxName = "" Then
                'なければ全体の最小値の方へ (ページはタブインデックスと連動して並んでいるという想定)
                w_tabIndex = Integer.MaxValue
                For i As Integer = 0 To tabIndexInfo_Cnt - 1
                    If tabIndexInfo(i).Page = ic_page Then
                        If w_tabIndex > tabIndexInfo(i).Index Then
                            w_tabIndex = tabIndexInfo(i).Index
                            w_WteixtBoxName = tabIndexInfo(i).Name
                        End If
                    End If
                Next
            End If

            wLog = w_WteixtBoxName
            Dim ctls() As Control = Controls.Find(w_WteixtBoxName, True)
            If ctls.Length > 0 Then
                Dim WTextBox As TextBox = CType(ctls(0), TextBox)
                WTextBox.Focus()
                WTextBox.SelectAll()
            End If

        Catch ex As Exception
            MessageBox.Show("フォーカス移動中にエラーが発生しました。マスタ設定を確認して下さい。" & vbCrLf _
                            & wLog & vbCrLf _
                            & ex.Message, ex.Source, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Read-only windows focus the Close button. Otherwise any visible, enabled tab-stop control
    ''' with the lowest tab index on the selected page is focused. Exceptions are swallowed,
    ''' including the one raised when no page is selected.
    ''' </summary>
    Private Sub Control_ForcusTop()

        Try
            If Is_ReadOnly Then
                BtnClose.Focus()
                Exit Sub
            End If

            Dim w_Control As Control = Nothing
            Dim w_tabIndex As Integer = Integer.MaxValue
            Dim ic_page = TabControl1.SelectedIndex
            For Each c As Control In TabControl1.TabPages(ic_page).Controls
                If c.Visible AndAlso c.Enabled AndAlso c.TabStop Then
                    If w_tabIndex > c.TabIndex Then
                        w_tabIndex = c.TabIndex
                        w_Control = c
                    End If
                End If
            Next

            If Not w_Control Is Nothing Then

                w_Control.Focus()
                If TypeOf w_Control Is TextBox Then
                    DirectCast(w_Control, TextBox).SelectAll()
                End If

            End If

        Catch ex As Exception

        End Try

    End Sub

    Private Sub TextBox_ForcusTop()
        Dim wLog As String = ""
        Try
            Dim w_WteixtBoxName As String = ""
            Dim w_tabIndex As Integer = Integer.MaxValue
            Dim ic_page = TabControl1.SelectedIndex
            For i As Integer = 0 To tabIndexInfo_Cnt - 1
                If tabIndexInfo(i).Page = ic_page Then
                    If w_tabIndex > tabIndexInfo(i).Index Then
                        w_tabIndex = tabIndexInfo(i).Index
                        w_WteixtBoxName = tabIndexInfo(i).Name
                    End If
                End If
            Next
            If w_WteixtBoxName <> "" Then
                wLog = w_WteixtBoxName
                Dim ctls() As Control = Controls.Find(w_WteixtBoxName, True)
                If ctls.Length > 0 Then
                    Dim WTextBox As TextBox = CType(ctls(0), TextBox)
                    WTextBox.Focus()
                    WTextBox.SelectAll()
                End If
            End If

        Catch ex As Exception
            MessageBox.Show("フォーカス移動中にエラーが発生しました。マスタ設定を確認して下さい。" & vbCrLf _
                            & wLog & vbCrLf _
                            & ex.Message, ex.Source, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Pushes a text box's value into every control linked to it. Empty text clears the picture,
    ''' navigates the browser to "" and blanks the name label. ClearRecordInfo, DspRecordInfo, the
    ''' Enter key and the file dialog all call this.
    ''' </summary>
    Private Sub TextLink(ParaTextBox As TextBox)

        Dim wPicBox As String = ""
        Dim wWabBrowser As String = ""
        Dim wGetName As String = ""
        If ht_Pic.Contains(ParaTextBox.Name) Then
            wPicBox = ht_Pic(ParaTextBox.Name)
        End If
        If ht_Web.Contains(ParaTextBox.Name) Then
            wWabBrowser = ht_Web(ParaTextBox.Name)
        End If
        If ht_GetName.Contains(ParaTextBox.Name) Then
            wGetName = ht_GetName(ParaTextBox.Name)
        End If
        If wPicBox <> "" Then
            Dim ctls() As Control = Controls.Find(wPicBox, True)
            If ctls.Length > 0 Then
                DirectCast(ctls(0), PictureBox).ImageLocation = ParaTextBox.Text
            End If
        End If

        If wWabBrowser <> "" Then
            Dim ctls() As Control = Controls.Find(wWabBrowser, True)
            If ctls.Length > 0 Then
                Dim w_Bs As WebBrowser = DirectCast(ctls(0), WebBrowser)
                Dim wText As String = ParaTextBox.Text
                ' PDF paths get viewer options appended. Example: "C:\a\b.PDF" becomes
                ' "C:\a\b.PDF#toolbar=0&navpanes=0".
                If wText.ToUpper.EndsWith(".PDF") Then
                    wText = wText & "#toolbar=0&navpanes=0"
                End If
                w_Bs.Navigate(wText)
            End If
        End If

        ''には「コントロール名,フィールド名」が設定されている いずれもTABPAGEの内部も探してヒットを使う。
        If wGetName <> "" Then
            Dim w_FieldName As String = ""
            Dim wStrArray() As String
            ' The link value is "label name,field control name", and the second part is optional.
            ' Example: "LblRoom,TxtDept" fills LblRoom and reads the department code from TxtDept.
            wStrArray = wGetName.Split(","c)
            wGetName = wStrArray(0)
            If wStrArray.Length > 1 Then
                w_FieldName = wStrArray(1)
            End If
            Dim ctls() As Control = Controls.Find(wGetName, True)
            If ctls.Length > 0 Then
                Dim w_label As Label = DirectCast(ctls(0), Label)

                Dim w_InputCodeValue As String = ParaTextBox.Text.Trim()
                If w_InputCodeValue = "" Then
                    '入力なし
                    w_label.Text = ""
                    Exit Sub
                Else
                    ' Chooses the lookup by the text box's Tag with an exact, case-sensitive
                    ' match. Only "departcode" and "Roomcode" are handled; any other Tag is
                    ' reported as a definition error.
                    Select Case ParaTextBox.Tag
                        Case "departcode"
                            w_label.Text = Get部署名(w_InputCodeValue)
                        Case "Roomcode"
                            ' A room name needs both the department code, read from the control
                            ' named in the second part of the link value, and the room code in
                            ' this box.
                            Dim ctlr() As Control = Controls.Find(w_FieldName, True)
                            If ctlr.Length > 0 Then
                                w_label.Text = Getルーム名(ctlr(0).Text, w_InputCodeValue)
                            Else
                                MessageBox.Show("テキスト連携の定義に誤りがあります。マスタ設定を確認して下さい。" & vbCrLf _
                                                 & ParaTextBox.Tag & ",追加コード:" & w_FieldName _
                                                , "名称取得", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            End If

                        Case Else
                            MessageBox.Show("テキスト連携の定義に誤りがあります。マスタ設定を確認して下さい。" & vbCrLf _
                                                 & ParaTextBox.Tag & "は未対応です" _
                                                , "名称取得", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Select
                End If


            End If

        End If
    End Sub


    ''' <summary>
    ''' Buttons whose name contains "画像" or "Pic" open in the Pictures folder with a JPEG filter;
    ''' others open in Documents with PDF and HTML filters. On OK the chosen path goes into the
    ''' linked text box, and TextLink refreshes its picture or browser at once.
    ''' </summary>
    Private Sub Pf_FileSearch_Click(sender As Object, e As EventArgs)

        If sender.GetType().Equals(GetType(Button)) Then
            Dim bt As Button = CType(sender, Button)
            Dim wStr As String = ""
            If ht_File.Contains(bt.Name) Then
                wStr = ht_File(bt.Name)

            End If

            ' はじめのフォルダを指定する
            ' 指定しない（空の文字列）の時は、現在のディレクトリが表示される
            OpenFileDialog1.Title = "ファイルを選択してください"
            OpenFileDialog1.FileName = ""
            If bt.Name.IndexOf("画像") >= 0 Or bt.Name.IndexOf("Pic") >= 0 Then
                OpenFileDialog1.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyPictures)
                OpenFileDialog1.Filter = "JPEGファイル(*.jpg;*.jpeg)|*.jpg;*.jpeg|すべてのファイル(*.*)|*.*"

            Else
                OpenFileDialog1.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
                OpenFileDialog1.Filter = "PDFファイル(*.pdf)|*.pdf|HTMLファイル(*.html;*.htm)|*.html;*.htm|すべてのファイル(*.*)|*.*"
            End If

            ' ダイアログを表示する
            If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
                ' OKボタンがクリックされたとき、選択されたファイル名を表示する
                Me.Cursor = Cursors.WaitCursor
                ' With no file link, an empty array avoids calling Find with an empty name, and
                ' the chosen path is discarded.
                Dim ctls() As Control = If(wStr = "", New Control() {}, Controls.Find(wStr, True))
                If ctls.Length > 0 Then
                    DirectCast(ctls(0), TextBox).Text = OpenFileDialog1.FileName
                    TextLink(DirectCast(ctls(0), TextBox))
                End If
                Me.Cursor = Cursors.Default

            End If
        End If
    End Sub

    ''' <summary>
    ''' リストボックスは設定値で定義されている情報をもとに作成
    ''' Yobiに#LISTで設定する場合。主に電話情報で使える?
    ''' ・定義は、#YOBI30,5 のように #YOBI番号,数 で定義する
    ''' ・範囲定義は、10か最大50
    ''' ・30,5なら最大50や21未満で合わない場合はダイアログでエラー表示
    ''' ・30,5なら31,32,33,34,35のデータをリストに追加
    ''' ・リストのオブジェクト側には設定タイトルを入れる。
    ''' ・電話の場合は30,10ならすべて追加してしまってよい
    ''' 
    ''' 
    ''' </summary>
    ''' <param name="ParaList"></param>
    ''' <param name="Para設定"></param>
    Private Sub MakeListItems(ByRef ParaList As ComboBox, Para設定 As DevClassLib.ClassConfig.TYPE_Config)
        ' A yobi4 starting with "#YOBI" names a run of the row's own yobi fields. Example:
        ' "#YOBI30,5" becomes "30,5", which adds yobi30 to yobi34 as items. Start must be at least
        ' 21, the count at least 1, and start plus count at most 50, so "#YOBI40,11" is rejected.
        ' Any other yobi4 is split on commas, so "A,B" gives two items and "" gives one empty
        ' item.
        Dim wStr As String = ""
        Try
            ParaList.Items.Clear()
            ' Upper-cased but not trimmed before the prefix test, so a leading space sends the
            ' value to the comma branch.
            If Para設定.M90_yobi4.ToUpper().StartsWith("#YOBI") Then
                Dim wOK As Boolean = True
                Dim wYobiStart As Integer = 0
                Dim wYobiCnt As Integer = 0
                wStr = Para設定.M90_yobi4.Trim().Substring(5)
                Dim wWk() As String = wStr.Split(","c)
                If wWk.Length < 2 Then
                    wOK = False
                End If
                If wOK Then
                    If IsNumeric(wWk(0)) Then
                        wYobiStart = wWk(0)
                    Else
                        wOK = False
                    End If
                End If
                If wOK Then
                    If IsNumeric(wWk(1)) Then
                        wYobiCnt = wWk(1)
                    Else
                        wOK = False
                    End If
                End If
                If wOK Then
                    If wYobiStart < 21 Or wYobiCnt < 1 Or wYobiStart + wYobiCnt > 50 Then
                        wOK = False
                    End If

                End If
                If Not wOK Then
                    MessageBox.Show("リスト定義に誤りがあります。マスタ設定を確認して下さい。" & vbCrLf _
                                     & Para設定.M90_configname & "(" & Para設定.M90_number & ") " & Para設定.M90_yobi4 _
                                    , "リスト作成", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    For i As Integer = 0 To wYobiCnt - 1
                        Select Case wYobiStart + i
                            Case 17 : wStr = Para設定.M90_yobi17
                            Case 18 : wStr = Para設定.M90_yobi18
                            Case 19 : wStr = Para設定.M90_yobi19
                            Case 20 : wStr = Para設定.M90_yobi20
                            Case 21 : wStr = Para設定.M90_yobi21
                            Case 22 : wStr = Para設定.M90_yobi22
                            Case 23 : wStr = Para設定.M90_yobi23
                            Case 24 : wStr = Para設定.M90_yobi24
                            Case 25 : wStr = Para設定.M90_yobi25
                            Case 26 : wStr = Para設定.M90_yobi26
                            Case 27 : wStr = Para設定.M90_yobi27
                            Case 28 : wStr = Para設定.M90_yobi28
                            Case 29 : wStr = Para設定.M90_yobi29
                            Case 30 : wStr = Para設定.M90_yobi30
                            Case 31 : wStr = Para設定.M90_yobi31
                            Case 32 : wStr = Para設定.M90_yobi32
                            Case 33 : wStr = Para設定.M90_yobi33
                            Case 34 : wStr = Para設定.M90_yobi34
                            Case 35 : wStr = Para設定.M90_yobi35
                            Case 36 : wStr = Para設定.M90_yobi36
                            Case 37 : wStr = Para設定.M90_yobi37
                            Case 38 : wStr = Para設定.M90_yobi38
                            Case 39 : wStr = Para設定.M90_yobi39
                            Case 40 : wStr = Para設定.M90_yobi40
                            Case 41 : wStr = Para設定.M90_yobi41
                            Case 42 : wStr = Para設定.M90_yobi42
                            Case 43 : wStr = Para設定.M90_yobi43
                            Case 44 : wStr = Para設定.M90_yobi44
                            Case 45 : wStr = Para設定.M90_yobi45
                            Case 46 : wStr = Para設定.M90_yobi46
                            Case 47 : wStr = Para設定.M90_yobi47
                            Case 48 : wStr = Para設定.M90_yobi48
                            Case 49 : wStr = Para設定.M90_yobi49
                            Case 50 : wStr = Para設定.M90_yobi50
                            Case Else : wStr = ""
                        End Select
                        ParaList.Items.Add(wStr)
                    Next
                End If
            Else
                Dim wWk() As String = Para設定.M90_yobi4.Split(","c)
                ParaList.Items.AddRange(wWk)
            End If
        Catch ex As Exception

            MessageBox.Show("リスト作成中にエラーが発生しました。マスタ設定を確認して下さい。" & vbCrLf _
                             & Para設定.M90_configname & "(" & Para設定.M90_number & ") " & vbCrLf _
                             & ex.Message, ex.Source, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' ''F7 で使用 Config Configのリスト Detailのことも含む
    ''' </summary>
    ''' <param name="Para設定名">"LabelList", "Configlist", "詳細,etc..."</param>
    Private Sub Get設定マスタ(Para設定名 As String)

        ' Loads all rows for one configuration name into wConfig. The count from GetConfig_Cnt is
        ' used as the last index for both ReDim and the loop. "NG" leaves wConfig_Cnt at -1. Each
        ' tab build overwrites this shared state.
        Dim cConfig As New DevClassLib.ClassConfig
        cConfig.KeyD_Config.M90_configname = Para設定名
        wConfig_Cnt = -1
        If cConfig.ConfigSelect(14, cConfig.KeyD_Config, "") <> "NG" Then
            wConfig_Cnt = cConfig.GetConfig_Cnt()
            ReDim wConfig(wConfig_Cnt)

            For ix = 0 To wConfig_Cnt
                wConfig(ix) = cConfig.Get_Back_Config(ix)
            Next
        End If
        cConfig = Nothing

    End Sub

    Private Sub GetPhoneRec(recordKey As String)

        Dim cPhone As New DevClassLib.ClassPhone

        ' Read-only-all mode queries with key 4 instead of 2; the inline comment marks it as
        ' showing everything. An "NG" result leaves the count at 0 and PhoneRec unchanged.
        Dim rket As Integer = 2
        If R_EditMode = "readonlyall" Then
            rket = 4 '全表示
        End If

        cPhone.KeyD_Phone.M01_RecordKey = recordKey

        PhoneRec_Cnt = 0
        If cPhone.PhoneGetRows(rket) <> "NG" Then
            PhoneRec_Cnt = cPhone.GetRecordCount()
            ReDim PhoneRec(PhoneRec_Cnt - 1)

            For ix = 0 To PhoneRec_Cnt - 1
                PhoneRec(ix) = cPhone.Get_Back_Phone(ix)
            Next

        End If

        cPhone = Nothing
    End Sub


    Private Sub BtnClose_Click(sender As Object, e As EventArgs) Handles BtnClose.Click
        Me.Close()
    End Sub
    Private Sub Me_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' The shared unload helper runs before the form reference is cleared.
        Local_Unload()
        ' A read-only window opened from the change history is held in cPhoneDetailRef, not cPhoneDetail.
        If cPhoneDetailRef Is Me Then cPhoneDetailRef = Nothing Else cPhoneDetail = Nothing
    End Sub


    Private Sub Local_Unload()

        Dim cCommon As New DevClassLib.ClassCommon
        cCommon.All_UNload(Me, "Close", "", "", 0, 0, 0, 0, 0, 0, "")

    End Sub

    Private Sub BtnCancel_Click(sender As Object, e As EventArgs) Handles BtnCancel.Click
        ' Reloads the controls from PhoneRec(0) as read at load time, not from the database, so
        ' the record is not fetched again.
        If MessageBox.Show("変更を破棄し、レコード読込時の状態に戻します。", "処理確認", MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.OK Then
            Call DspRecordInfo()

        End If

    End Sub

    '''レコードの更新
    Private Sub BtnSave_Click(sender As Object, e As EventArgs) Handles BtnSave.Click
        ' Validation runs before the confirmation. Any failed step exits and leaves the form open
        ' with the user's input intact.
        If Check_RecordInfo() = False Then
            Exit Sub
        End If
        Dim msg_str As String = ""
        Select Case R_EditMode
            Case "add", "refadd"
                msg_str = "入力内容を登録します。"
            Case "upd"
                msg_str = "変更内容を保存します。"

            Case "del"
                msg_str = "このレコードを削除します。"
            Case Else
                Return
        End Select
        If MessageBox.Show(msg_str, "処理確認", MessageBoxButtons.OKCancel, If(R_EditMode = "del", MessageBoxIcon.Warning, MessageBoxIcon.None)) = Windows.Forms.DialogResult.OK Then

            If R_EditMode = "del" Then
                If Not Delete_RecordInfo() Then
                    Exit Sub
                End If

            Else
                If Not Save_RecordInfo() Then
                    Exit Sub
                End If

            End If


            ' Closing through the Close button runs the same FormClosed cleanup as a manual close.
            BtnClose.PerformClick()

        End If

    End Sub

    ''' <summary>
    ''' Looks up the department by trimmed code with key 12 and returns the name without trailing
    ''' blanks, or "" when the result is not "OK".
    ''' </summary>
    Private Function Get部署名(ParaCode As String) As String
        Dim cu As New DevClassLib.ClassDepart
        Dim w名称 As String = ""
        Dim rket As Short

        cu.KeyD_Depart.M10_DepartCode = ParaCode.Trim()
        rket = 12
        If cu.DepartSelect(rket, "", "", "") = "OK" Then
            With cu.Get_Back_Depart(0)
                w名称 = .M10_DepartName.TrimEnd
            End With
        End If


        cu = Nothing
        Return w名称
    End Function

    ''' <summary>
    ''' Looks up a room by department code and room code together with key 11, and returns "" when
    ''' the result is not "OK".
    ''' </summary>
    Private Function Getルーム名(ParaCode部署 As String, ParaCodeルーム As String) As String
        Dim cr As New DevClassLib.ClassRoom
        Dim w名称 As String = ""
        Dim rket As Short

        cr.KeyD_Room.M02_DepartCode = ParaCode部署.Trim()
        cr.KeyD_Room.M02_RoomCode = ParaCodeルーム.Trim()
        rket = 11
        If cr.RoomSelect(rket, cr.KeyD_Room) = "OK" Then
            With cr.Get_Back_Room(0)
                w名称 = .M02_RoomName.TrimEnd
            End With
        End If


        cr = Nothing
        Return w名称
    End Function

    Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl1.SelectedIndexChanged
        ' Each tab change moves focus to the lowest tab-index control on the new page. This also
        ' keeps the focus and color handlers, which key on SelectedIndex, matched to that page.
        Control_ForcusTop()
    End Sub


End Class
