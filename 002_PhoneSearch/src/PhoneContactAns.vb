' Builds a data-entry dialog from configuration rows, shows one phone inquiry journal record in
' it, and writes the edited values back. Load runs in a fixed order: read the form-level settings,
' build up to five tabs of controls from the configuration sets, load the record for
' TargetRecordKey, then copy fields into controls by each control's Tag. A Tag of the form "yobiN"
' maps to element N of M60_Yobi, and any other Tag goes through ClassPhJournal
' GetFieldData/SetFieldData. Hashtables keyed by control names link text boxes to picture boxes,
' browsers and name labels, and link buttons to text boxes. tabIndexInfo drives Enter and
' arrow-key focus movement. Saving inserts or updates depending on whether PhoneJournalUpdate_Open
' returns "OK", then notifies the list form and closes.
Imports System.Math
Public Class PhoneContactAns
    ''' <summary>
    ''' Set to "Add" or "Update" by Save_RecordInfo and cleared to "" when a loaded record is
    ''' displayed, so a caller can read the outcome after the dialog closes.
    ''' </summary>
    Public ResultMode As String

    ''' <summary>
    ''' Comes from the constructor; Me_Load replaces an empty value with the login user name, and
    ''' Save_RecordInfo stamps it into the add or update user fields.
    ''' </summary>
    Private R_UserCode As String = ""

    Private HiKg As String
    Private HiKan As String
    Private cnn As ADODB.Connection 'SQL Server接続用
    ''' <summary>
    ''' Passed first to PhoneJournalUpdate_Open and then to PhoneJournalUpdate, so both calls in
    ''' Save_RecordInfo work on this same recordset object.
    ''' </summary>
    Private RecSetPhone As New ADODB.Recordset '問合せ情報用Recordset
    ''' <summary>
    ''' Read by GetRecordInfo during Load, so the caller has to set TargetRecordKey before the form
    ''' is shown.
    ''' </summary>
    Private _TargetRecordKey As String = ""
    ''' <summary>
    ''' Maps a text box name to the picture box whose ImageLocation follows that text box's text.
    ''' Filled from configuration rows linked with "連携:PICTUREBOX".
    ''' </summary>
    Private ht_Pic As New Hashtable
    ''' <summary>
    ''' Maps a text box name to the WebBrowser that navigates to that text box's text.
    ''' </summary>
    Private ht_Web As New Hashtable
    ''' <summary>
    ''' Maps a button name to the text box that receives the file path chosen in
    ''' Pf_FileSearch_Click.
    ''' </summary>
    Private ht_File As New Hashtable
    ''' <summary>
    ''' Maps a text box name to "labelName" or "labelName,otherTextBoxName". TextLink uses it to
    ''' fill the label with a name looked up from the code.
    ''' </summary>
    Private ht_GetName As New Hashtable

    ''' <summary>
    ''' One entry per tab-stop text box created, holding its tab index, name, zero-based page and
    ''' configured back color. Focus movement and LostFocus color restore search it by page and by
    ''' name or index.
    ''' </summary>
    Private tabIndexInfo() As TabIndexInfo_Type
    Private Structure TabIndexInfo_Type
        Dim Index As Integer
        Dim Name As String
        Dim Page As Integer
        Dim BackColor As System.Drawing.Color
    End Structure
    ''' <summary>
    ''' Number of valid entries in tabIndexInfo. The array can hold one unused slot while this is 0.
    ''' </summary>
    Private tabIndexInfo_Cnt As Integer


    ''' <summary>
    ''' Upper bound of wConfig after Get設定マスタ, or -1 when the configuration read fails. Loops run
    ''' from 0 to this value inclusive.
    ''' </summary>
    Private wConfig_Cnt As Short = 0
    ''' <summary>
    ''' Form-level settings. yobi1 is the minimum height, yobi2 the minimum width, and yobi9 the
    ''' download flag that Form_Init checks.
    ''' </summary>
    Private PhoneContactAns_Config As DevClassLib.ClassConfig.TYPE_Config

    '問合せレコードデータ
    Private PhJournalRec_Cnt As Integer = 0
    ''' <summary>
    ''' CopyRecordInfo copies M60_Yobi indices 0 through this value, which is 31 elements.
    ''' PhJournalRec_Cnt above counts the rows GetPhoneRec loaded; 0 means none, as in add mode.
    ''' </summary>
    Private Const MAX_PhJournalRec_yobi As Integer = 30


    '作業エリアサイズ
    Dim Form_Height As Integer
    ''' <summary>
    ''' Form_Height and Form_Width act as a minimum size. It is applied after a record is loaded and
    ''' again on every ResizeEnd.
    ''' </summary>
    Dim Form_Width As Integer
    ''' <summary>
    ''' Working area of the primary screen, used to place the form against its bottom-right corner.
    ''' </summary>
    Private Sagyou_heigth As Integer = Screen.PrimaryScreen.WorkingArea.Height
    Private Sagyou_width As Integer = Screen.PrimaryScreen.WorkingArea.Width

    ''' <summary>
    ''' Lower-cased edit mode. The code recognises "add", "refadd", "upd" and "del".
    ''' </summary>
    Private R_EditMode As String = ""
    Private R_DisplayOptionMode As String = ""
    Private R_DisplayOptionData As String = ""
    Private AttachmentPath As String = ""

    Public Property TargetRecordKey() As String
        Get
            Return Me._TargetRecordKey
        End Get
        Set(value As String)
            Me._TargetRecordKey = value
        End Set
    End Property

    ''' <summary>
    ''' editMode is lower-cased here so that the Select Case tests elsewhere match regardless of how
    ''' the caller cased it. For example, "UPD" becomes "upd".
    ''' </summary>
    Public Sub New(Optional editMode As String = "upd", Optional userCode As String = "", Optional optMode As String = "", Optional optData As String = "")
        Call InitializeComponent()
        Me.R_EditMode = editMode.ToLower
        Me.R_UserCode = userCode
        Me.R_DisplayOptionMode = optMode
        Me.R_DisplayOptionData = optData

    End Sub

    ''' <summary>
    ''' The order matters. Settings are read first because Form_Init and the size checks use them.
    ''' Controls are built before GetRecordInfo and DspRecordInfo fill them, so a field can only be
    ''' shown if its control already exists.
    ''' </summary>
    Private Sub Me_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim cc As New DevClassLib.ClassCommon
        Call cc.All_load(Me, Nothing, "", "100", "", "", 0, 0, 0, 0, 0, 0, "")
        ' A position still at -1,-1 after All_load puts the form in the bottom-right corner. For
        ' example, a 1040-high working area and a 664-high form give Top 376.
        If Me.Top = -1 And Me.Left = -1 Then
            Me.Top = Me.Sagyou_heigth - Me.Height
            Me.Left = Me.Sagyou_width - Me.Width
        End If

        'Userコード取得
        If Me.R_UserCode = "" Then
            Me.R_UserCode = Environment.UserName
        End If

        Call Select_Config_ContactAns()
        Call Select_Config_PhoneName()

        Call InitDetailInfo()

        Call Form_Init()

        '処理区分によるレコードとコントロール/フィールド間の連携処理
        Call GetRecordInfo()

        ' Without a loaded row the controls are emptied. In upd and del, Save and Cancel are
        ' disabled because there is nothing to write back or revert to. In add and refadd they
        ' stay as Form_Init left them.
        If Me.PhJournalRec_Cnt = 0 Then
            Call ClearRecordInfo()
            Select Case Me.R_EditMode
                Case "upd", "del"
                    Me.BtnSave.Enabled = False
                    Me.BtnCancel.Enabled = False
            End Select
        Else
            ' The minimum size is enforced here only when a record was found. Me_ResizeEnd
            ' enforces it again after user resizing.
            If Me.Height < Me.Form_Height Then
                Me.Height = Me.Form_Height
            End If
            If Me.Width < Me.Form_Width Then
                Me.Width = Me.Form_Width
            End If
            Call DspRecordInfo()
            ResultMode = ""
        End If
    End Sub

    ''' <summary>
    ''' Initial focus is set on Shown rather than Load because Focus needs the control to be
    ''' visible.
    ''' </summary>
    Private Sub PhoneContactAns_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Call Control_ForcusTop()
    End Sub
    ''' <summary>
    ''' Snaps the form back up to the configured minimum when a resize ends smaller. For example, a
    ''' width of 900 becomes 1170 under the default setting.
    ''' </summary>
    Private Sub Me_ResizeEnd(sender As Object, e As EventArgs) Handles Me.ResizeEnd
        If Me.Height < Me.Form_Height Then
            Me.Height = Me.Form_Height
        End If
        If Me.Width < Me.Form_Width Then
            Me.Width = Me.Form_Width
        End If
    End Sub

    ''' <summary>
    ''' Reads the "PhoneContactAns" settings with ConfigSelect mode 15. An "NG" result clears the
    ''' structure so that the defaults below apply.
    ''' </summary>
    Private Sub Select_Config_ContactAns(Optional w_diviceChange As String = "")
        Dim cf As New DevClassLib.ClassConfig
        cf.KeyD_Config.M90_configname = "PhoneContactAns"
        If cf.ConfigSelect(15, cf.KeyD_Config, w_diviceChange) = "NG" Then
            Call cf.ConfigClear(PhoneContactAns_Config)
        Else
            PhoneContactAns_Config = cf.Get_Back_Config(0)
        End If
        ' A non-numeric or negative height falls back to 664, and the same rule gives a width of
        ' 1170. For example, "abc" or "-20" becomes 664.
        If Not IsNumeric(PhoneContactAns_Config.M90_yobi1) OrElse Val(PhoneContactAns_Config.M90_yobi1) < 0 Then
            PhoneContactAns_Config.M90_yobi1 = "664"
        End If
        If Not IsNumeric(PhoneContactAns_Config.M90_yobi2) OrElse Val(PhoneContactAns_Config.M90_yobi2) < 0 Then
            PhoneContactAns_Config.M90_yobi2 = "1170"
        End If
        ' A blank download flag is treated as "1", which leaves Save enabled in Form_Init.
        If PhoneContactAns_Config.M90_yobi9.Trim = "" Then
            PhoneContactAns_Config.M90_yobi9 = "1"
        End If
        Me.Form_Height = CInt(Val(PhoneContactAns_Config.M90_yobi1))
        Me.Form_Width = CInt(Val(PhoneContactAns_Config.M90_yobi2))

    End Sub

    Private Sub Select_Config_PhoneName()

    End Sub


    Private Function GetPhoneNameValue(fieldName As String, item As String) As String

        Return ""
    End Function
    ''' <summary>
    ''' Only "0" disables Save. Any other value leaves the button as it is, and Me_Load may still
    ''' disable it when no record is found.
    ''' </summary>
    Private Sub Form_Init()
        Select Case PhoneContactAns_Config.M90_yobi9.Trim
            Case "1"        'データダウンロードあり
            Case "0"        'データダウンロードなし
                Me.BtnSave.Enabled = False
        End Select
    End Sub

    ''' <summary>
    ''' Only upd, del and refadd load a row. In add mode the count stays 0, so Me_Load starts from
    ''' cleared controls.
    ''' </summary>
    Private Sub GetRecordInfo()
        PhJournalRec_Cnt = 0

        Select Case Me.R_EditMode
            Case "upd", "del", "refadd"
                Call GetPhoneRec(Me.TargetRecordKey)
                If PhJournalRec_Cnt = 0 Then
                    MessageBox.Show("問合せ一覧に該当レコードがありません。" + vbCrLf + "レコードキー：" + Me.TargetRecordKey)
                    Exit Sub
                End If
                Dim wCnt As Integer = PhJournalRec_Cnt

        End Select
    End Sub

    ''' <summary>
    ''' Walks the direct children of each tab page, which is where InitDetailInfoTab places every
    ''' control it builds. Clearing a text box also runs TextLink, so linked pictures, browsers and
    ''' labels follow the empty text.
    ''' </summary>
    Private Sub ClearRecordInfo()
        Dim wName As String = ""
        Try
            For Each wpage As TabPage In Me.TabControl1.TabPages
                For Each wc As Control In wpage.Controls
                    ' wName keeps the control being processed so that the error message can name
                    ' it.
                    wName = "コントロール名:" + wc.Name
                    If TypeOf wc Is TextBox Then
                        CType(wc, TextBox).Text = ""
                        Call TextLink(CType(wc, TextBox))
                    ElseIf TypeOf wc Is CheckBox Then
                        CType(wc, CheckBox).Checked = False
                    ElseIf TypeOf wc Is ComboBox Then
                        CType(wc, ComboBox).SelectedIndex = -1
                    End If
                Next
            Next
        Catch ex As Exception
            MessageBox.Show("データクリア中にエラーが発生しました。" + vbCrLf + wName + vbCrLf + ex.Message, ex.Source, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Shows PhJournalRec(0) only. It clears all controls first, so a control whose Tag is empty
    ''' keeps a blank value. BtnCancel reuses this method to revert edits, which works because
    ''' saving never alters PhJournalRec(0).
    ''' </summary>
    Private Sub DspRecordInfo()
        Dim wName As String = ""
        Dim wFName As String
        Dim w_PhJournal As New DevClassLib.ClassPhJournal
        Call ClearRecordInfo()
        Try
            With Me.PhJournalRec(0)
                For Each wpage As TabPage In Me.TabControl1.TabPages
                    For Each wc As Control In wpage.Controls
                        wName = "コントロール名:" + wc.Name
                        If wc.Tag Is Nothing Then
                            wFName = ""
                        Else
                            wFName = wc.Tag.ToString.Trim
                        End If
                        If wFName <> "" Then
                            wName += ", フィールド名:" + wFName
                            Dim wYobiIdx As Integer = -1
                            Dim wYobi As String = ""
                            ' A Tag such as "yobi12" gives Substring(4) = "12" and index 12 into
                            ' M60_Yobi. A Tag of just "yobi" or "yobiX" has no numeric suffix, so
                            ' it is looked up through GetFieldData instead.
                            If wFName.StartsWith("yobi") And wFName.Length > 4 Then
                                Dim wIdxStr As String = wFName.Substring(4)
                                If IsNumeric(wIdxStr) Then
                                    wYobiIdx = CInt(wIdxStr)
                                End If
                            End If

                            If wYobiIdx >= 0 Then
                                wYobi = .M60_Yobi(wYobiIdx)
                            Else
                                wYobi = w_PhJournal.GetFieldData(wFName, Me.PhJournalRec(0))
                            End If
                            ' Trailing spaces are removed before the value is compared with
                            ' "1"/"TRUE" or matched against combo items.
                            wYobi = wYobi.TrimEnd
                            If TypeOf wc Is TextBox Then
                                CType(wc, TextBox).Text = wYobi
                                Call TextLink(CType(wc, TextBox))
                            ElseIf TypeOf wc Is CheckBox Then
                                ' A check box is ticked for "1" or for "true" in any casing.
                                ' Save_RecordInfo writes "TRUE"/"FALSE", so a saved value shows
                                ' again correctly.
                                CType(wc, CheckBox).Checked = If(wYobi = "1" Or wYobi.ToUpper = "TRUE", True, False)
                            ElseIf TypeOf wc Is ComboBox Then
                                With CType(wc, ComboBox)
                                    ' An editable combo shows any stored text. A DropDownList
                                    ' selects an item only on an exact match and is left with no
                                    ' selection otherwise.
                                    If .DropDownStyle = ComboBoxStyle.DropDown Then
                                        .Text = wYobi
                                    Else
                                        If .Items.Contains(wYobi) Then
                                            .SelectedIndex = .Items.IndexOf(wYobi)
                                        Else
                                            .SelectedIndex = -1
                                        End If
                                    End If
                                End With
                            End If
                        End If
                    Next
                Next
            End With
        Catch ex As Exception
            MessageBox.Show("データ表示中にエラーが発生しました。マスタ設定を確認して下さい。" + vbCrLf + wName + vbCrLf + ex.Message, ex.Source, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Runs whether or not an exception occurred.
            w_PhJournal = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Assigning a structure copies the M60_Yobi array reference, not its elements. ReDim gives
    ''' ParaB its own 31-element array before the values are copied, so editing ParaB.M60_Yobi
    ''' leaves ParaA unchanged. Cancel relies on that when it redisplays the loaded record.
    ''' </summary>
    Private Sub CopyRecordInfo(ByRef ParaA As DevClassLib.ClassPhJournal.Type_PhJournal,
                                ByRef ParaB As DevClassLib.ClassPhJournal.Type_PhJournal)
        ParaB = ParaA
        ReDim ParaB.M60_Yobi(MAX_PhJournalRec_yobi)
        For i = 0 To MAX_PhJournalRec_yobi
            ParaB.M60_Yobi(i) = ParaA.M60_Yobi(i)
        Next

    End Sub

    Private Function Check_RecordInfo() As Boolean
        Dim wName As String
        Dim wFName As String

        Select Case Me.R_EditMode
            Case "add", "refadd", "upd"
                Try
                    For Each wpage As TabPage In Me.TabControl1.TabPages
                        For Each wc As Control In wpage.Controls
                            If wc.Tag Is Nothing Then
                                wFName = ""
                            Else
                                wFName = wc.Tag.ToString.Trim
                            End If

                            If wFName <> "" And wc.Enabled = True Then
                                Select Case wFName.ToLower
                                End Select
                            End If
                        Next
                    Next
                Catch ex As Exception
                End Try
            Case Else
                Return True
        End Select
        Return True
    End Function

    Private Function GetNewRecordKey(Optional prefix As String = "P") As String
        Return ""
    End Function

    ''' <summary>
    ''' Turns a database null into a single space and returns any other value unchanged.
    ''' </summary>
    Private Function Type_Null(ByVal item) As Object
        Type_Null = If(IsDBNull(item), " ", item)
    End Function
    Private Function Delete_RecordInfo() As Boolean

    End Function
    ''' <summary>
    ''' In upd the working record starts as a copy of the loaded row, so fields without a control
    ''' keep their loaded values. Add and refadd start from whatever Data_PhJournalRec already
    ''' holds. Returns True on success. An exception shows a message and the function returns the
    ''' default False, so BtnSave_Click stays open.
    ''' </summary>
    Private Function Save_RecordInfo() As Boolean
        Dim clsPhJournal As New DevClassLib.ClassPhJournal
        Dim wName As String = ""
        Try
            Dim wFName As String
            Select Case Me.R_EditMode
                Case "add", "refadd"
                Case "upd"
                    Call CopyRecordInfo(Me.PhJournalRec(0), Me.Data_PhJournalRec)
                Case Else
                    Return False
            End Select
            With Data_PhJournalRec
                .M60_delflg = "0"       'クリアされている場合を想定し復活
                For Each wpage As TabPage In Me.TabControl1.TabPages
                    For Each wc As Control In wpage.Controls
                        wName = "コントロール名:" + wc.Name
                        If wc.Tag Is Nothing Then
                            wFName = ""
                        Else
                            wFName = wc.Tag.ToString.Trim
                        End If
                        ' Only enabled controls with a Tag are written. Read-only text boxes are
                        ' excluded as well, so display-only fields keep the values already in the
                        ' working record.
                        If wFName <> "" And wc.Enabled = True Then
                            If TypeOf wc IsNot TextBox OrElse CType(wc, TextBox).ReadOnly = False Then
                                wName += ", フィールド名:" + wFName
                                Dim wStr As String = ""
                                If TypeOf wc Is TextBox Then
                                    wStr = CType(wc, TextBox).Text
                                ElseIf TypeOf wc Is CheckBox Then
                                    wStr = If(CType(wc, CheckBox).Checked, "TRUE", "FALSE")
                                ElseIf TypeOf wc Is ComboBox Then
                                    wStr = CType(wc, ComboBox).Text
                                End If
                                Dim wYobiIdx As Integer = -1
                                If wFName.StartsWith("yobi") And wFName.Length > 4 Then
                                    Dim wIdxStr As String = wFName.Substring(4)
                                    If IsNumeric(wIdxStr) Then
                                        wYobiIdx = CInt(wIdxStr)
                                    End If
                                End If

                                ' Uses the same "yobiN" rule as DspRecordInfo, so a Tag reads from
                                ' and writes to the same place. For example, Tag "yobi3" writes
                                ' M60_Yobi(3).
                                If wYobiIdx >= 0 Then
                                    .M60_Yobi(wYobiIdx) = wStr
                                Else
                                    clsPhJournal.SetFieldData(wFName, Data_PhJournalRec, wStr)
                                End If
                            End If
                        End If
                    Next
                Next
            End With
            ' Any result other than "OK" from opening the key is taken to mean there is no row to
            ' update, and the record is inserted with add stamps. Otherwise the opened RecSetPhone
            ' is updated with update stamps.
            If clsPhJournal.PhoneJournalUpdate_Open(Data_PhJournalRec.M60_recordkey, RecSetPhone) <> "OK" Then
                ' Timestamps are formatted as "yyyy/MM/dd HH:mm:ss", for example 2024/03/05
                ' 14:07:09. The machine's host name is recorded as the terminal.
                Data_PhJournalRec.M60_AddDate = Format(Now, "yyyy/MM/dd HH:mm:ss")
                Data_PhJournalRec.M60_AddId = R_UserCode
                Data_PhJournalRec.M60_AddTerminal = System.Net.Dns.GetHostName
                wName = "【レコード追加】"
                clsPhJournal.PhoneInsert(Data_PhJournalRec)

                ResultMode = "Add"
            Else
                Data_PhJournalRec.M60_UpdateDate = Format(Now, "yyyy/MM/dd HH:mm:ss")
                Data_PhJournalRec.M60_UpdateId = R_UserCode
                Data_PhJournalRec.M60_UpdateTerminal = System.Net.Dns.GetHostName
                wName = "【レコード更新】"
                clsPhJournal.PhoneJournalUpdate(Data_PhJournalRec, RecSetPhone)
                ResultMode = "Update"

            End If

            Return True
        Catch ex As Exception
            MessageBox.Show("データ保存中にエラーが発生しました。マスタ設定を確認して下さい。" + vbCrLf + wName + vbCrLf + ex.Message, "保存", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            clsPhJournal = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Resets the link tables and the focus list before rebuilding, then builds tabs 1 to 5 from
    ''' the configuration sets "PhoneContactAns1" through "PhoneContactAns5".
    ''' </summary>
    Private Sub InitDetailInfo()
        Me.ht_Pic.Clear()
        Me.ht_Web.Clear()
        Me.ht_File.Clear()
        ht_GetName.Clear()
        ' ReDim (0) leaves one empty slot that ReDim Preserve can grow from. A count of 0 marks
        ' that no slot is valid yet.
        ReDim Me.tabIndexInfo(0)
        Me.tabIndexInfo_Cnt = 0
        For i As Integer = 1 To 5
            Call InitDetailInfoTab(i, "PhoneContactAns" + CStr(i))
        Next
        ' Tabs whose config produced no controls are removed.
        ' A copy is walked: Mono's TabPages enumerator skips the page after a removed one.
        For Each wp As TabPage In Me.TabControl1.TabPages.Cast(Of TabPage).ToArray()
            If wp.Controls.Count = 0 Then
                Me.TabControl1.TabPages.Remove(wp)
            End If
        Next

    End Sub
    ''' <summary>
    ''' Fills one tab from one configuration set. Row number 0 sets the tab caption and color, and
    ''' rows with yobi1 = "9" are skipped. Every other row creates the control named by yobi2. The
    ''' columns used are yobi3 for the name, yobi4 for text, yobi5 to yobi8 for left, top, width and
    ''' height, yobi11 and yobi12 for colors, yobi13 and yobi14 for the font, yobi16 for enabled,
    ''' yobi21 and yobi22 for links and yobi23 for the tab index. M90_value becomes the Tag, which
    ''' is the record field name.
    ''' </summary>
    Private Sub InitDetailInfoTab(ParaTabIndex As Integer, ParaConfigName As String)

        Dim wName As String = ""
        Dim wConfigDataName As String = ""
        Dim w_Label As Label
        Dim w_TextBox As TextBox
        Dim w_ChkBox As CheckBox
        Dim w_ComboBox As ComboBox
        Dim w_PictureBox As PictureBox
        Dim w_WebBrowser As WebBrowser
        Dim w_Button As Button

        Dim wStr As String = ""
        Dim wFamily As String = ""
        ' Each control type below replaces this value with yobi14, or with 11.25 when yobi14 is
        ' not numeric.
        Dim wSize As Single = 9
        Dim wAutoTabIndex As Integer = 0

        Try
            'Add:多重comfig
            wConfigDataName = ParaConfigName
            Call Get設定マスタ(wConfigDataName)

            ' Tabs 1 to 5 are filled in order, and each call adds at most one page, so the page
            ' for ParaTabIndex always exists afterwards. For example, with 2 designer pages, tab 3
            ' adds a page and uses index 2.
            If Me.TabControl1.TabCount < ParaTabIndex Then
                Me.TabControl1.TabPages.Add("")
            End If
            Dim wTabPage As TabPage = Me.TabControl1.TabPages(ParaTabIndex - 1)
            ' When the configuration read fails, the caption is blanked and the page stays empty.
            ' InitDetailInfo then removes it.
            If Me.wConfig_Cnt < 0 Then
                wTabPage.Text = ""
                Exit Sub
            End If
            ' Any exception in this loop goes to the outer Catch and stops building the remaining
            ' rows of this tab. Controls already added stay on the page.
            For wid As Integer = 0 To Me.wConfig_Cnt
                wName = wConfigDataName + ",処理項目:" + CStr(wid)
                With Me.wConfig(wid)
                    If .M90_yobi1 <> "9" Then
                        If .M90_number = 0 Then
                            wTabPage.Text = .M90_value
                            wStr = .M90_yobi12.Trim
                            If wStr <> "" Then
                                ' Colors are parsed with ColorTranslator.FromHtml, which accepts
                                ' "#RRGGBB" strings and named colors. An unparsable value raises
                                ' an exception.
                                wTabPage.BackColor = System.Drawing.ColorTranslator.FromHtml(wStr)
                            End If
                        Else
                            wName += ",Type:" + .M90_yobi2
                            Select Case .M90_yobi2.ToUpper.Trim
                                Case "LABEL"
                                    w_Label = New Label
                                    w_Label.Name = .M90_yobi3
                                    w_Label.Text = .M90_yobi4
                                    ' Position and size columns are strings that are converted to
                                    ' integers on assignment. A non-numeric value raises an
                                    ' exception, which the outer Catch reports.
                                    w_Label.Left = .M90_yobi5
                                    w_Label.Top = .M90_yobi6
                                    w_Label.Width = .M90_yobi7
                                    w_Label.Height = .M90_yobi8

                                    wStr = .M90_yobi11.Trim
                                    If wStr <> "" Then
                                        w_Label.ForeColor = System.Drawing.ColorTranslator.FromHtml(wStr)
                                    End If
                                    wStr = .M90_yobi12.Trim
                                    If wStr <> "" Then
                                        w_Label.BackColor = System.Drawing.ColorTranslator.FromHtml(wStr)
                                    End If
                                    wStr = .M90_yobi13.Trim
                                    wFamily = If(wStr <> "", wStr, "ＭＳ ゴシック")

                                    wStr = .M90_yobi14.Trim
                                    wSize = If(IsNumeric(wStr), CSng(wStr), 11.25)
                                    w_Label.Font = New Font(wFamily, wSize, FontStyle.Regular)

                                    wStr = .M90_yobi16.Trim.ToUpper
                                    ' Only "FALSE" in any casing or "0" disables the control. Any
                                    ' other value, including blank, leaves it enabled.
                                    If wStr = "FALSE" Or wStr = "0" Then
                                        w_Label.Enabled = False
                                    End If
                                    w_Label.Tag = .M90_value

                                    wTabPage.Controls.Add(w_Label)
                                Case "TEXTBOX"
                                    w_TextBox = New TextBox
                                    w_TextBox.Name = .M90_yobi3
                                    w_TextBox.Text = .M90_yobi4
                                    w_TextBox.Left = .M90_yobi5
                                    w_TextBox.Top = .M90_yobi6
                                    w_TextBox.Width = .M90_yobi7
                                    w_TextBox.Height = .M90_yobi8
                                    If IsNumeric(.M90_yobi9) Then
                                        w_TextBox.MaxLength = .M90_yobi9
                                    End If
                                    ' The flags in yobi10 are found by case-insensitive substring
                                    ' search and can be combined. For example, "Multi,ReadOnly"
                                    ' sets both.
                                    If .M90_yobi10.ToLower.Contains("multi") Then
                                        w_TextBox.Multiline = True
                                    End If
                                    If .M90_yobi10.ToLower.Contains("readonly") Then
                                        w_TextBox.ReadOnly = True
                                    End If
                                    If .M90_yobi10.ToLower.Contains("imeon") Then
                                        w_TextBox.ImeMode = ImeMode.On
                                    End If
                                    wStr = .M90_yobi11.Trim
                                    If wStr <> "" Then
                                        w_TextBox.ForeColor = System.Drawing.ColorTranslator.FromHtml(wStr)
                                    End If
                                    wStr = .M90_yobi12.Trim
                                    If wStr <> "" Then
                                        w_TextBox.BackColor = System.Drawing.ColorTranslator.FromHtml(wStr)
                                    End If
                                    wStr = .M90_yobi13.Trim
                                    wFamily = If(wStr <> "", wStr, "ＭＳ ゴシック")

                                    wStr = .M90_yobi14.Trim
                                    wSize = If(IsNumeric(wStr), CSng(wStr), 11.25)
                                    w_TextBox.Font = New Font(wFamily, wSize, FontStyle.Regular)

                                    wStr = .M90_yobi16.Trim.ToUpper
                                    If wStr = "FALSE" Or wStr = "0" Then
                                        w_TextBox.Enabled = False
                                    End If
                                    wStr = .M90_yobi23.Trim
                                    ' A numeric yobi23 is used as the tab index directly.
                                    ' Otherwise a counter local to this tab hands out 0, 1, 2 and
                                    ' so on. Text boxes, check boxes, combos and buttons share
                                    ' that counter, so an explicit index can equal an automatic
                                    ' one.
                                    If IsNumeric(wStr) Then
                                        w_TextBox.TabIndex = .M90_yobi23
                                    Else
                                        w_TextBox.TabIndex = wAutoTabIndex
                                        wAutoTabIndex += 1
                                    End If
                                    ' TabStop follows Enabled, and only tab-stop text boxes enter
                                    ' tabIndexInfo. Disabled text boxes are skipped by Enter and
                                    ' arrow navigation, while read-only ones are still reached.
                                    w_TextBox.TabStop = w_TextBox.Enabled
                                    If w_TextBox.TabStop = True Then
                                        ReDim Preserve Me.tabIndexInfo(Me.tabIndexInfo_Cnt)
                                        Me.tabIndexInfo(Me.tabIndexInfo_Cnt).Index = w_TextBox.TabIndex
                                        Me.tabIndexInfo(Me.tabIndexInfo_Cnt).Name = w_TextBox.Name
                                        Me.tabIndexInfo(Me.tabIndexInfo_Cnt).Page = ParaTabIndex - 1
                                        ' Records the color after yobi12 is applied, so
                                        ' TextBox_LostFocus can restore the configured color after
                                        ' the yellow focus highlight.
                                        Me.tabIndexInfo(Me.tabIndexInfo_Cnt).BackColor = w_TextBox.BackColor
                                        Me.tabIndexInfo_Cnt += 1
                                    End If
                                    w_TextBox.Tag = .M90_value

                                    wStr = GetPhoneNameValue(.M90_value, "InputMode")
                                    If wStr = "0" Then
                                        w_TextBox.ImeMode = ImeMode.On
                                    End If

                                    '■イベントハンドラを設定する
                                    AddHandler w_TextBox.KeyDown, New System.Windows.Forms.KeyEventHandler(AddressOf Me.TextBox_KeyDown)
                                    ' GotFocus and LostFocus provide the highlight and its
                                    ' restore; KeyDown drives TextLink, URL opening and focus
                                    ' movement.
                                    AddHandler w_TextBox.GotFocus, New System.EventHandler(AddressOf Me.TextBox_GotFocus)
                                    AddHandler w_TextBox.LostFocus, New System.EventHandler(AddressOf Me.TextBox_LostFocus)

                                    wTabPage.Controls.Add(w_TextBox)

                                    'TextBoxの連携情報
                                    wStr = .M90_yobi21.Trim.ToUpper
                                    ' The link kind comes from yobi21, upper-cased, and the target
                                    ' name from yobi22. When two text boxes share a name, only the
                                    ' first registration is kept because of the Contains checks.
                                    Select Case wStr
                                        Case "連携:PICTUREBOX"
                                            If Not ht_Pic.Contains(w_TextBox.Name) Then
                                                ht_Pic.Add(w_TextBox.Name, .M90_yobi22)
                                            End If
                                        Case "連携:WEBBROWSER"
                                            If Not ht_Web.Contains(w_TextBox.Name) Then
                                                ht_Web.Add(w_TextBox.Name, .M90_yobi22)
                                            End If
                                        Case "連携:GETNAME"
                                            If Not ht_GetName.Contains(w_TextBox.Name) Then
                                                ht_GetName.Add(w_TextBox.Name, .M90_yobi22)
                                            End If
                                    End Select
                                ' Check boxes get a tab index but no tabIndexInfo entry, so Enter
                                ' and the arrow keys do not move focus onto them.
                                Case "CHECKBOX"
                                    w_ChkBox = New CheckBox
                                    w_ChkBox.Name = .M90_yobi3
                                    w_ChkBox.Text = .M90_yobi4
                                    w_ChkBox.Left = .M90_yobi5
                                    w_ChkBox.Top = .M90_yobi6
                                    w_ChkBox.Width = .M90_yobi7
                                    w_ChkBox.Height = .M90_yobi8
                                    wStr = .M90_yobi11.Trim
                                    If wStr <> "" Then
                                        w_ChkBox.ForeColor = System.Drawing.ColorTranslator.FromHtml(wStr)
                                    End If
                                    wStr = .M90_yobi12.Trim
                                    If wStr <> "" Then
                                        w_ChkBox.BackColor = System.Drawing.ColorTranslator.FromHtml(wStr)
                                    End If

                                    wStr = .M90_yobi13.Trim
                                    wFamily = If(wStr <> "", wStr, "ＭＳ ゴシック")

                                    wStr = .M90_yobi14.Trim
                                    wSize = If(IsNumeric(wStr), CSng(wStr), 11.25)
                                    w_ChkBox.Font = New Font(wFamily, wSize, FontStyle.Regular)

                                    wStr = .M90_yobi16.Trim.ToUpper
                                    If wStr = "FALSE" Or wStr = "0" Then
                                        w_ChkBox.Enabled = False
                                    End If
                                    wStr = .M90_yobi23.Trim
                                    If IsNumeric(wStr) Then
                                        w_ChkBox.TabIndex = .M90_yobi23
                                    Else
                                        w_ChkBox.TabIndex = wAutoTabIndex
                                        wAutoTabIndex += 1
                                    End If
                                    w_ChkBox.TabStop = w_ChkBox.Enabled
                                    w_ChkBox.Tag = .M90_value
                                    wTabPage.Controls.Add(w_ChkBox)
                                Case "COMBOBOX"
                                    w_ComboBox = New ComboBox
                                    w_ComboBox.Name = .M90_yobi3
                                    ' The combo starts as a fixed list. The "editable" flag
                                    ' switches it to DropDown, which changes how DspRecordInfo
                                    ' fills it and whether the focus handlers treat it like a text
                                    ' box.
                                    w_ComboBox.DropDownStyle = ComboBoxStyle.DropDownList
                                    w_ComboBox.Left = .M90_yobi5
                                    w_ComboBox.Top = .M90_yobi6
                                    w_ComboBox.Width = .M90_yobi7
                                    w_ComboBox.Height = .M90_yobi8
                                    If .M90_yobi10.ToLower.Contains("editable") Then
                                        w_ComboBox.DropDownStyle = ComboBoxStyle.DropDown
                                    End If
                                    wStr = .M90_yobi11.Trim
                                    If wStr <> "" Then
                                        w_ComboBox.ForeColor = System.Drawing.ColorTranslator.FromHtml(wStr)
                                    End If
                                    wStr = .M90_yobi12.Trim
                                    If wStr <> "" Then
                                        w_ComboBox.BackColor = System.Drawing.ColorTranslator.FromHtml(wStr)
                                    End If
                                    wStr = .M90_yobi13.Trim
                                    wFamily = If(wStr <> "", wStr, "ＭＳ ゴシック")

                                    wStr = .M90_yobi14.Trim
                                    wSize = If(IsNumeric(wStr), CSng(wStr), 11.25)
                                    w_ComboBox.Font = New Font(wFamily, wSize, FontStyle.Regular)

                                    ' The list is filled from the whole configuration row before
                                    ' the enabled flag is applied.
                                    Call MakeListItems(w_ComboBox, Me.wConfig(wid))

                                    wStr = .M90_yobi16.Trim.ToUpper
                                    If wStr = "FALSE" Or wStr = "0" Then
                                        w_ComboBox.Enabled = False
                                    End If
                                    wStr = .M90_yobi23.Trim
                                    If IsNumeric(wStr) Then
                                        w_ComboBox.TabIndex = .M90_yobi23
                                    Else
                                        w_ComboBox.TabIndex = wAutoTabIndex
                                        wAutoTabIndex += 1
                                    End If
                                    w_ComboBox.TabStop = w_ComboBox.Enabled
                                    w_ComboBox.Tag = .M90_value

                                    wTabPage.Controls.Add(w_ComboBox)
                                Case "PICTUREBOX"
                                    w_PictureBox = New PictureBox
                                    w_PictureBox.Name = .M90_yobi3
                                    ' Zoom scales the image to fit the box and keeps its aspect
                                    ' ratio.
                                    w_PictureBox.SizeMode = PictureBoxSizeMode.Zoom
                                    w_PictureBox.BorderStyle = BorderStyle.FixedSingle
                                    wStr = .M90_yobi4.Trim
                                    If wStr <> "" Then
                                        ' yobi4 gives an initial image location. A linked text box
                                        ' later replaces it through TextLink.
                                        w_PictureBox.ImageLocation = wStr
                                    End If
                                    w_PictureBox.Left = .M90_yobi5
                                    w_PictureBox.Top = .M90_yobi6
                                    w_PictureBox.Width = .M90_yobi7
                                    w_PictureBox.Height = .M90_yobi8

                                    wStr = .M90_yobi12.Trim
                                    If wStr <> "" Then
                                        w_PictureBox.BackColor = System.Drawing.ColorTranslator.FromHtml(wStr)
                                    End If
                                    wStr = .M90_yobi16.Trim.ToUpper
                                    If wStr = "FALSE" Or wStr = "0" Then
                                        w_PictureBox.Enabled = False
                                    End If
                                    wTabPage.Controls.Add(w_PictureBox)
                                Case "WEBBROWSER"
                                    w_WebBrowser = New WebBrowser
                                    w_WebBrowser.Name = .M90_yobi3
                                    w_WebBrowser.Left = .M90_yobi5
                                    w_WebBrowser.Top = .M90_yobi6
                                    w_WebBrowser.Width = .M90_yobi7
                                    w_WebBrowser.Height = .M90_yobi8
                                    wStr = .M90_yobi16.Trim.ToUpper
                                    If wStr = "FALSE" Or wStr = "0" Then
                                        w_WebBrowser.Enabled = False
                                    End If
                                    ' Suppresses script error dialogs from pages shown in the
                                    ' browser.
                                    w_WebBrowser.ScriptErrorsSuppressed = True

                                    wTabPage.Controls.Add(w_WebBrowser)
                                Case "BUTTON"
                                    w_Button = New Button
                                    w_Button.Name = .M90_yobi3
                                    w_Button.Text = .M90_yobi4
                                    w_Button.Left = .M90_yobi5
                                    w_Button.Top = .M90_yobi6
                                    w_Button.Width = .M90_yobi7
                                    w_Button.Height = .M90_yobi8

                                    wStr = .M90_yobi11.Trim
                                    If wStr <> "" Then
                                        w_Button.ForeColor = System.Drawing.ColorTranslator.FromHtml(wStr)
                                    End If
                                    wStr = .M90_yobi12.Trim
                                    If wStr <> "" Then
                                        w_Button.BackColor = System.Drawing.ColorTranslator.FromHtml(wStr)
                                    End If

                                    wStr = .M90_yobi13.Trim
                                    wFamily = If(wStr <> "", wStr, "ＭＳ ゴシック")

                                    wStr = .M90_yobi14.Trim
                                    wSize = If(IsNumeric(wStr), CSng(wStr), 11.25)
                                    w_Button.Font = New Font(wFamily, wSize, FontStyle.Regular)

                                    wStr = .M90_yobi16.Trim.ToUpper
                                    If wStr = "FALSE" Or wStr = "0" Then
                                        w_Button.Enabled = False
                                    End If
                                    wStr = .M90_yobi23.Trim
                                    If IsNumeric(wStr) Then
                                        w_Button.TabIndex = .M90_yobi23
                                    Else
                                        w_Button.TabIndex = wAutoTabIndex
                                        wAutoTabIndex += 1
                                    End If
                                    w_Button.TabStop = w_Button.Enabled

                                    '■イベントハンドラを設定する
                                    AddHandler w_Button.Click, New System.EventHandler(AddressOf Me.Pf_FileSearch_Click)

                                    ' Each configured button gets Pf_FileSearch_Click. The text
                                    ' box it fills comes from ht_File, which is registered below
                                    ' when yobi21 is "連携:FILESEARCH".
                                    wTabPage.Controls.Add(w_Button)

                                    'ファイル選択の連携情報
                                    wStr = .M90_yobi21.Trim.ToUpper
                                    If wStr = "連携:FILESEARCH" Then
                                        If Not ht_File.Contains(w_Button.Name) Then
                                            ht_File.Add(w_Button.Name, .M90_yobi22)
                                        End If
                                    End If

                                ' A blank type creates nothing. An unknown type shows a message,
                                ' and building continues with the next row.
                                Case ""
                                Case Else
                                    MessageBox.Show("未対応のコントロールです。マスタ設定を確認して下さい。" + vbCrLf + wConfigDataName + "(" + CStr(Me.wConfig(wid).M90_number) + ") 種別:" + Me.wConfig(wid).M90_yobi2, "入力画面作成", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End Select
                        End If
                    End If
                End With
            Next
        Catch ex As Exception
            MessageBox.Show("入力画面作成中にエラーが発生しました。マスタ設定を確認して下さい。" + vbCrLf + wName + vbCrLf + ex.Message, ex.Source, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Highlights a text box, or a combo in editable DropDown style, in yellow while it has focus.
    ''' The exact-type checks mean subclasses of these controls are ignored.
    ''' </summary>
    Private Sub TextBox_GotFocus(sender As Object, e As EventArgs)
        Dim wTextBox As Control
        Dim wName As String = ""
        If sender.GetType.Equals(GetType(TextBox)) Then
            wTextBox = CType(sender, Control)
        ElseIf sender.GetType.Equals(GetType(ComboBox)) Then
            With CType(sender, ComboBox)
                If .DropDownStyle = ComboBoxStyle.DropDown Then
                    wTextBox = CType(sender, Control)
                Else

                    Exit Sub
                End If
            End With
        Else
            Exit Sub
        End If

        Try
            wName = wTextBox.Name
            wTextBox.BackColor = System.Drawing.Color.Yellow

        Catch ex As Exception
            MessageBox.Show("GotFocus処理中にエラーが発生しました。マスタ設定を確認して下さい。" + vbCrLf + wName + vbCrLf + ex.Message, ex.Source, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Restores the color recorded in tabIndexInfo, found by control name on the currently selected
    ''' page. When no entry matches, the system window color is used.
    ''' </summary>
    Private Sub TextBox_LostFocus(sender As Object, e As EventArgs)
        Dim wTextBox As Control
        Dim wName As String = ""
        If sender.GetType.Equals(GetType(TextBox)) Then
            wTextBox = CType(sender, Control)
        ElseIf sender.GetType.Equals(GetType(ComboBox)) Then
            With CType(sender, ComboBox)
                If .DropDownStyle = ComboBoxStyle.DropDown Then
                    wTextBox = CType(sender, Control)
                Else
                    Exit Sub
                End If
            End With
        Else
            Exit Sub
        End If

        Try
            Dim wColor As Color = System.Drawing.SystemColors.Window
            Dim wPage As Integer = Me.TabControl1.SelectedIndex
            Dim wControlName As String = wTextBox.Name
            wName = wControlName
            For i As Integer = 0 To Me.tabIndexInfo_Cnt - 1
                If Me.tabIndexInfo(i).Page = wPage And Me.tabIndexInfo(i).Name = wControlName Then
                    wColor = Me.tabIndexInfo(i).BackColor
                    Exit For
                End If
            Next
            wTextBox.BackColor = wColor

        Catch ex As Exception
            MessageBox.Show("LostFocus処理中にエラーが発生しました。マスタ設定を確認して下さい。" + vbCrLf + wName + vbCrLf + ex.Message, ex.Source, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Enter refreshes linked controls for text boxes and opens text beginning with "http" (which
    ''' also covers "https") through Process.Start. It then moves to the next field unless the text
    ''' box is multiline, where Enter adds a new line. Up and Down move focus only from text boxes.
    ''' </summary>
    Private Sub TextBox_KeyDown(sender As Object, e As KeyEventArgs)
        Dim wTextBox As Control
        Dim wType As String = "TextBox"
        If sender.GetType.Equals(GetType(TextBox)) Then
            wTextBox = CType(sender, Control)
        ElseIf sender.GetType.Equals(GetType(ComboBox)) Then
            wTextBox = CType(sender, Control)
            If CType(sender, ComboBox).DropDownStyle = ComboBoxStyle.DropDown Then
                wType = "ComboBox"
            Else
                wType = "DropDownList"
            End If
        Else
            Exit Sub
        End If

        Select Case e.KeyCode
            Case Keys.Enter
                If wType = "TextBox" Then
                    Call TextLink(CType(wTextBox, TextBox))
                End If
                If wTextBox.Text.ToLower.StartsWith("http") Then
                    System.Diagnostics.Process.Start(wTextBox.Text)
                End If
                If wType = "TextBox" Then
                    If CType(wTextBox, TextBox).Multiline = False Then
                        Call TextBox_ForcusNext(wTextBox.TabIndex)
                    End If
                Else
                    Call TextBox_ForcusNext(wTextBox.TabIndex)
                End If
            Case Keys.Up
                If wType = "TextBox" Then
                    Call TextBox_ForcusPrevious(wTextBox.TabIndex)
                End If
            Case Keys.Down
                If wType = "TextBox" Then
                    Call TextBox_ForcusNext(wTextBox.TabIndex)
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Picks the entry on the current page with the largest index below currentTabIndex, wrapping
    ''' to the largest on the page when none is lower. For example, with indexes 0, 2 and 5, moving
    ''' up from 2 goes to 0, and moving up from 0 goes to 5.
    ''' </summary>
    Private Sub TextBox_ForcusPrevious(currentTabIndex As Integer)
        Dim wName As String = ""
        Try
            Dim wTabName As String = ""
            Dim wTabIdx As Integer = -1
            Dim wPage As Integer = Me.TabControl1.SelectedIndex
            For i As Integer = 0 To Me.tabIndexInfo_Cnt - 1
                If Me.tabIndexInfo(i).Page = wPage And Me.tabIndexInfo(i).Index < currentTabIndex Then
                    If wTabIdx < Me.tabIndexInfo(i).Index Then
                        wTabIdx = Me.tabIndexInfo(i).Index
                        wTabName = Me.tabIndexInfo(i).Name
                    End If
                End If
            Next
            If wTabName = "" Then
                wTabIdx = -1
                For i As Integer = 0 To Me.tabIndexInfo_Cnt - 1
                    If Me.tabIndexInfo(i).Page = wPage Then
                        If wTabIdx < Me.tabIndexInfo(i).Index Then
                            wTabIdx = Me.tabIndexInfo(i).Index
                            wTabName = Me.tabIndexInfo(i).Name
                        End If
                    End If
                Next
            End If
            wName = wTabName
            ' Controls.Find searches nested controls by name, and the first match is focused. Its
            ' text is then selected so typing replaces it.
            Dim cons() As System.Windows.Forms.Control = Me.Controls.Find(wTabName, True)
            If cons.Length > 0 Then
                If TypeOf cons(0) Is TextBox Then
                    With CType(cons(0), TextBox)
                        .Focus()
                        .SelectAll()
                    End With
                ElseIf TypeOf cons(0) Is ComboBox Then
                    With CType(cons(0), ComboBox)
                        .Focus()
                        .SelectAll()
                    End With
                End If
            End If

        Catch ex As Exception
            MessageBox.Show("フォーカス移動中にエラーが発生しました。マスタ設定を確認して下さい。" + vbCrLf + wName + vbCrLf + ex.Message, ex.Source, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Mirror image of TextBox_ForcusPrevious. It takes the smallest index above the current one
    ''' and otherwise wraps to the smallest on the page. With indexes 0, 2 and 5, moving down from 2
    ''' goes to 5, and moving down from 5 goes to 0.
    ''' </summary>
    Private Sub TextBox_ForcusNext(currentTabIndex As Integer)
        Dim wName As String = ""
        Try
            Dim wTabName As String = ""
            ' Integer.MaxValue is a starting value that any real index beats.
            Dim wTabIdx As Integer = Integer.MaxValue
            Dim wPage As Integer = Me.TabControl1.SelectedIndex
            For i As Integer = 0 To Me.tabIndexInfo_Cnt - 1
                If Me.tabIndexInfo(i).Page = wPage And Me.tabIndexInfo(i).Index > currentTabIndex Then
                    If wTabIdx > Me.tabIndexInfo(i).Index Then
                        wTabIdx = Me.tabIndexInfo(i).Index
                        wTabName = Me.tabIndexInfo(i).Name
                    End If
                End If
            Next
            If wTabName = "" Then
                wTabIdx = Integer.MaxValue
                For i As Integer = 0 To Me.tabIndexInfo_Cnt - 1
                    If Me.tabIndexInfo(i).Page = wPage Then
                        If wTabIdx > Me.tabIndexInfo(i).Index Then
                            wTabIdx = Me.tabIndexInfo(i).Index
                            wTabName = Me.tabIndexInfo(i).Name
                        End If
                    End If
                Next
            End If
            wName = wTabName
            Dim cons() As System.Windows.Forms.Control = Me.Controls.Find(wTabName, True)
            If cons.Length > 0 Then
                If TypeOf cons(0) Is TextBox Then
                    With CType(cons(0), TextBox)
                        .Focus()
                        .SelectAll()
                    End With
                ElseIf TypeOf cons(0) Is ComboBox Then
                    With CType(cons(0), ComboBox)
                        .Focus()
                        .SelectAll()
                    End With
                End If

            End If

        Catch ex As Exception
            MessageBox.Show("フォーカス移動中にエラーが発生しました。マスタ設定を確認して下さい。" + vbCrLf + wName + vbCrLf + ex.Message, ex.Source, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Focuses the control with the lowest TabIndex on the selected tab among those that are
    ''' visible, enabled and tab stops, leaving out read-only text boxes. Unlike the arrow
    ''' navigation it considers every control type. Exceptions are ignored so that a focus failure
    ''' does not interrupt showing or switching tabs.
    ''' </summary>
    Private Sub Control_ForcusTop()
        Try
            Dim wSetCon As Control = Nothing
            Dim wMinIdx As Integer = Integer.MaxValue
            Dim wPage As Integer = Me.TabControl1.SelectedIndex
            For Each wCon As Control In Me.TabControl1.TabPages(wPage).Controls
                If wCon.Visible = True AndAlso wCon.Enabled = True AndAlso wCon.TabStop = True Then
                    If TypeOf wCon IsNot TextBox OrElse CType(wCon, TextBox).ReadOnly = False Then
                        If wMinIdx > wCon.TabIndex Then
                            wMinIdx = wCon.TabIndex
                            wSetCon = wCon
                        End If
                    End If
                End If
            Next
            If wSetCon IsNot Nothing Then
                wSetCon.Focus()
                If TypeOf wSetCon Is TextBox Then
                    CType(wSetCon, TextBox).SelectAll()
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Focuses the tabIndexInfo entry with the lowest index on the selected page. It returns
    ''' without action when the page has no entries.
    ''' </summary>
    Private Sub TextBox_ForcusTop()
        Dim wName As String = ""
        Try
            Dim wTabName As String = ""
            Dim wTabIdx As Integer = Integer.MaxValue
            Dim wPage As Integer = Me.TabControl1.SelectedIndex
            For i As Integer = 0 To Me.tabIndexInfo_Cnt - 1
                If Me.tabIndexInfo(i).Page = wPage AndAlso wTabIdx > Me.tabIndexInfo(i).Index Then
                    wTabIdx = Me.tabIndexInfo(i).Index
                    wTabName = Me.tabIndexInfo(i).Name
                End If
            Next
            If wTabName = "" Then
                Exit Sub
            End If
            wName = wTabName
            Dim cons() As System.Windows.Forms.Control = Me.Controls.Find(wTabName, True)
            If cons.Length > 0 Then
                With CType(cons(0), TextBox)
                    .Focus()
                    .SelectAll()
                End With
            End If
        Catch ex As Exception
            MessageBox.Show("フォーカス移動中にエラーが発生しました。マスタ設定を確認して下さい。" + vbCrLf + wName + vbCrLf + ex.Message, ex.Source, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Pushes a text box's value to its linked controls. A picture box loads the text as its image
    ''' location and a browser navigates to it. A label gets the department or room name for the
    ''' code, chosen by the text box's Tag.
    ''' </summary>
    Private Sub TextLink(ParaTextBox As TextBox)
        Dim wPicName As String = ""
        Dim wWebName As String = ""
        Dim wGetName As String = ""
        If ht_Pic.Contains(ParaTextBox.Name) Then
            wPicName = CStr(ht_Pic(ParaTextBox.Name))
        End If
        If ht_Web.Contains(ParaTextBox.Name) Then
            wWebName = CStr(ht_Web(ParaTextBox.Name))
        End If
        If ht_GetName.Contains(ParaTextBox.Name) Then
            wGetName = CStr(ht_GetName(ParaTextBox.Name))
        End If

        If wPicName <> "" Then
            Dim cons() As System.Windows.Forms.Control = Me.Controls.Find(wPicName, True)
            If cons.Length > 0 Then
                CType(cons(0), PictureBox).ImageLocation = ParaTextBox.Text
            End If
        End If
        If wWebName <> "" Then
            Dim cons() As System.Windows.Forms.Control = Me.Controls.Find(wWebName, True)
            If cons.Length > 0 Then
                With CType(cons(0), WebBrowser)
                    Dim url As String = ParaTextBox.Text
                    ' The extension check ignores case. "C:\doc\a.PDF" becomes
                    ' "C:\doc\a.PDF#toolbar=0&navpanes=0", which asks a PDF viewer to hide its
                    ' toolbar and navigation panes.
                    If url.ToUpper.EndsWith(".PDF") Then
                        url = url + "#toolbar=0&navpanes=0"
                    End If
                    .Navigate(url)
                End With
            End If
        End If

        If wGetName <> "" Then
            Dim wcode2Name As String = ""
            ' A value like "lblRoom,txtDept" splits into the label to fill and a second text box
            ' that supplies the department code for the room lookup.
            Dim wGetNameArr As String() = wGetName.Split(","c)
            wGetName = wGetNameArr(0)
            If wGetNameArr.Length > 1 Then
                wcode2Name = wGetNameArr(1)
            End If
            Dim cons() As System.Windows.Forms.Control = Me.Controls.Find(wGetName, True)
            If cons.Length > 0 Then
                With CType(cons(0), Label)
                    Dim wCode As String = ParaTextBox.Text.Trim
                    ' An empty code clears the label. Returning here is harmless because the name
                    ' lookup is the last step of the method.
                    If wCode = "" Then
                        .Text = ""
                        Exit Sub
                    End If
                    ' The Tag holds the record field name, compared case-sensitively. "Roomcode"
                    ' needs both the department code read from the second text box and this room
                    ' code.
                    Select Case ParaTextBox.Tag
                        Case "departcode"
                            .Text = Get部署名(wCode)
                        Case "Roomcode"
                            Dim cons2() As System.Windows.Forms.Control = Me.Controls.Find(wcode2Name, True)
                            If cons2.Length > 0 Then
                                .Text = Getルーム名(cons2(0).Text, wCode)
                            Else
                                MessageBox.Show("テキスト連携の定義に誤りがあります。マスタ設定を確認して下さい。" + vbCrLf + ParaTextBox.Tag + ",追加コード:" + wcode2Name, "名称取得", MessageBoxButtons.OK, MessageBoxIcon.Error)

                            End If

                        Case Else
                            MessageBox.Show("テキスト連携の定義に誤りがあります。マスタ設定を確認して下さい。" + vbCrLf + ParaTextBox.Tag + "は未対応です", "名称取得", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Select
                End With
            End If
        End If
    End Sub

#Region "連携処理"
    ''' <summary>
    ''' Opens a file dialog for a configured button and writes the chosen path into the linked text
    ''' box. TextLink then refreshes any picture or browser tied to that text box.
    ''' </summary>
    Private Sub Pf_FileSearch_Click(sender As Object, e As EventArgs)
        If sender.GetType.Equals(GetType(Button)) Then
            With CType(sender, Button)
                Dim wTextName As String = ""
                If ht_File.Contains(.Name) Then
                    wTextName = CStr(ht_File(.Name))
                End If
                Me.OpenFileDialog1.Title = "ファイルを選択してください"     ' タイトル
                ' Clears the file name so the previous choice is not preselected.
                Me.OpenFileDialog1.FileName = ""

                ' [ファイルの種類]に表示するフィルタ
                ' 次のように"|"でファイルの種類の名前とフィルタを区切る
                ' "Text5(*.txt;*.csv;*.ini)|*.txt;*.csv;*.ini|すべてのファイル(*.*)|*.*"
                ' デフォルト ディレクトリを設定
                If .Name.IndexOf("画像") >= 0 Or .Name.IndexOf("Pic") >= 0 Then
                    Me.OpenFileDialog1.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyPictures)

                    ' フィルタを設定する
                    Me.OpenFileDialog1.Filter =
                        "JPEGファイル(*.jpg;*.jpeg)|*.jpg;*.jpeg|" +
                       "すべてのファイル(*.*)|*.*"
                Else
                    Me.OpenFileDialog1.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)

                    ' フィルタを設定する
                    Me.OpenFileDialog1.Filter =
                        "PDFファイル(*.pdf)|*.pdf|" +
                        "HTMLファイル(*.html;*.htm)|*.html;*.htm|" +
                        "すべてのファイル(*.*)|*.*"

                End If
                If Me.OpenFileDialog1.ShowDialog =
                    Windows.Forms.DialogResult.OK Then
                    Me.Cursor = Cursors.WaitCursor
                    Dim cons() As System.Windows.Forms.Control = Me.Controls.Find(wTextName, True)
                    If cons.Length > 0 Then
                        CType(cons(0), TextBox).Text = Me.OpenFileDialog1.FileName

                        Call TextLink(CType(cons(0), TextBox))
                    End If

                    Me.Cursor = Cursors.Default
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' Fills a combo from yobi4. A "#YOBIstart,count" value reads that many configuration columns
    ''' starting at column start. Any other value is split on commas, one item per part.
    ''' </summary>
    Private Sub MakeListItems(ByRef ParaList As ComboBox, Para設定 As DevClassLib.ClassConfig.TYPE_Config)
        Try
            ParaList.Items.Clear()
            Dim ItemStrArr() As String
            Dim ItemStr As String
            If Para設定.M90_yobi4.ToUpper.StartsWith("#YOBI") Then
                Dim wFlg As Boolean = True
                Dim wYobiCSVIdx As Integer = 0
                Dim wYobiCnt As Integer = 0
                ' For example, "#YOBI24,3" gives "24,3", and columns yobi24, yobi25 and yobi26
                ' become the items.
                ItemStr = Para設定.M90_yobi4.Trim.Substring(5)
                ItemStrArr = ItemStr.Split(","c)
                If ItemStrArr.Length < 2 Then
                    wFlg = False
                End If
                If wFlg = True Then
                    If IsNumeric(ItemStrArr(0)) Then
                        wYobiCSVIdx = CInt(ItemStrArr(0))
                    Else
                        wFlg = False
                    End If
                End If
                If wFlg = True Then
                    If IsNumeric(ItemStrArr(1)) Then
                        wYobiCnt = CInt(ItemStrArr(1))
                    Else
                        wFlg = False
                    End If
                End If
                ' Accepted only when start is at least 21, count is at least 1 and start + count
                ' is at most 50. For example, "#YOBI45,6" gives 51 and is rejected with a message,
                ' leaving the list empty.
                If (wFlg = True) AndAlso (wYobiCSVIdx < 21 Or wYobiCnt < 1 Or (wYobiCSVIdx + wYobiCnt > 50)) Then
                    wFlg = False
                End If
                If wFlg = False Then
                    MessageBox.Show("リスト定義に誤りがあります。マスタ設定を確認して下さい。" + vbCrLf + Para設定.M90_configname + "(" + CStr(Para設定.M90_number) + ") " + Para設定.M90_yobi4, "リスト作成", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If
                For i As Integer = 0 To wYobiCnt - 1
                    Select Case wYobiCSVIdx + i
                        Case 17
                            ItemStr = Para設定.M90_yobi17
                        Case 18
                            ItemStr = Para設定.M90_yobi18
                        Case 19
                            ItemStr = Para設定.M90_yobi19
                        Case 20
                            ItemStr = Para設定.M90_yobi20
                        Case 21
                            ItemStr = Para設定.M90_yobi21
                        Case 22
                            ItemStr = Para設定.M90_yobi22
                        Case 23
                            ItemStr = Para設定.M90_yobi23
                        Case 24
                            ItemStr = Para設定.M90_yobi24
                        Case 25
                            ItemStr = Para設定.M90_yobi25
                        Case 26
                            ItemStr = Para設定.M90_yobi26
                        Case 27
                            ItemStr = Para設定.M90_yobi27
                        Case 28
                            ItemStr = Para設定.M90_yobi28
                        Case 29
                            ItemStr = Para設定.M90_yobi29
                        Case 30
                            ItemStr = Para設定.M90_yobi30
                        Case 31
                            ItemStr = Para設定.M90_yobi31
                        Case 32
                            ItemStr = Para設定.M90_yobi32
                        Case 33
                            ItemStr = Para設定.M90_yobi33
                        Case 34
                            ItemStr = Para設定.M90_yobi34
                        Case 35
                            ItemStr = Para設定.M90_yobi35
                        Case 36
                            ItemStr = Para設定.M90_yobi36
                        Case 37
                            ItemStr = Para設定.M90_yobi37
                        Case 38
                            ItemStr = Para設定.M90_yobi38
                        Case 39
                            ItemStr = Para設定.M90_yobi39
                        Case 40
                            ItemStr = Para設定.M90_yobi40
                        Case 41
                            ItemStr = Para設定.M90_yobi41
                        Case 42
                            ItemStr = Para設定.M90_yobi42
                        Case 43
                            ItemStr = Para設定.M90_yobi43
                        Case 44
                            ItemStr = Para設定.M90_yobi44
                        Case 45
                            ItemStr = Para設定.M90_yobi45
                        Case 46
                            ItemStr = Para設定.M90_yobi46
                        Case 47
                            ItemStr = Para設定.M90_yobi47
                        Case 48
                            ItemStr = Para設定.M90_yobi48
                        Case 49
                            ItemStr = Para設定.M90_yobi49
                        Case 50
                            ItemStr = Para設定.M90_yobi50
                        Case Else
                            ItemStr = ""
                    End Select
                    ' Empty columns are still added, as blank items.
                    ParaList.Items.Add(ItemStr)
                Next
            Else
                ' "A,B,C" gives three items. An empty yobi4 gives one blank item, because
                ' splitting an empty string returns one empty part.
                ItemStrArr = Para設定.M90_yobi4.Split(","c)
                ParaList.Items.AddRange(ItemStrArr)
            End If

        Catch ex As Exception
            MessageBox.Show("リスト作成中にエラーが発生しました。マスタ設定を確認して下さい。" + vbCrLf + Para設定.M90_configname + "(" + CStr(Para設定.M90_number) + ") " + vbCrLf + ex.Message, ex.Source, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region
#Region "マスタアクセス"

    ''' <summary>
    ''' Holds the rows of the configuration set most recently read. Each tab's build overwrites it.
    ''' </summary>
    Private wConfig() As DevClassLib.ClassConfig.TYPE_Config
    ''' <summary>
    ''' Reads a configuration set with ConfigSelect mode 14. wConfig_Cnt is set to -1 first, so a
    ''' failed read leaves the marker that InitDetailInfoTab treats as no configuration. On success,
    ''' GetConfig_Cnt is used as the upper bound: ReDim (n) creates n + 1 slots and the loop reads
    ''' rows 0 to n.
    ''' </summary>
    Private Sub Get設定マスタ(ByVal Para設定名 As String)
        Dim clsConfig As New DevClassLib.ClassConfig
        clsConfig.KeyD_Config.M90_configname = Para設定名
        Me.wConfig_Cnt = -1
        If clsConfig.ConfigSelect(14, clsConfig.KeyD_Config, "") <> "NG" Then
            '読込成功
            Me.wConfig_Cnt = clsConfig.GetConfig_Cnt
            ReDim Me.wConfig(Me.wConfig_Cnt)
            For Index As Integer = 0 To Me.wConfig_Cnt
                Me.wConfig(Index) = clsConfig.Get_Back_Config(CShort(Index))
            Next
        End If
        clsConfig = Nothing
    End Sub

    '*************************************************************
    '******************        問合せ            *************************
    Public Data_PhJournalRec As DevClassLib.ClassPhJournal.Type_PhJournal
    ''' <summary>
    ''' PhJournalRec holds the rows GetPhoneRec loaded; only index 0 is displayed or copied.
    ''' Data_PhJournalRec above is the public working record that Save_RecordInfo fills and writes.
    ''' </summary>
    Private PhJournalRec() As DevClassLib.ClassPhJournal.Type_PhJournal
    ''' <summary>
    ''' Loads the rows matching the key through PhJournalGetRows starting at 1. The array is sized
    ''' from GetRecordCount; a count of 0 gives ReDim (-1), which is an empty array.
    ''' </summary>
    Private Sub GetPhoneRec(ByVal recordKey As String)
        Dim clsPhJournal As New DevClassLib.ClassPhJournal
        Dim wStart As Integer = 1
        clsPhJournal.KeyD_PhJournal.M60_recordkey = recordKey
        Me.PhJournalRec_Cnt = 0
        If clsPhJournal.PhJournalGetRows(wStart) <> "NG" Then
            '読込成功
            Me.PhJournalRec_Cnt = clsPhJournal.GetRecordCount
            ReDim Me.PhJournalRec(Me.PhJournalRec_Cnt - 1)
            For Index As Integer = 0 To Me.PhJournalRec_Cnt - 1
                Me.PhJournalRec(Index) = clsPhJournal.Get_Back_PhJournal(CShort(Index))
            Next
        End If
        clsPhJournal = Nothing
    End Sub

    '*************************************************************

#End Region

#Region "コントロール関連"

    ''' <summary>
    ''' After closing, the shared MainProc.cPhoneContactAns reference is cleared.
    ''' </summary>
    Private Sub BtnClose_Click(sender As Object, e As EventArgs) Handles BtnClose.Click
        Dim cc As New DevClassLib.ClassCommon
        Call cc.All_UNload(Me, "Close", "", "", 0, 0, 0, 0, 0, 0, "")

        Me.Close()
        MainProc.cPhoneContactAns = Nothing
    End Sub

    ''' <summary>
    ''' Reverts unsaved edits by redisplaying the loaded row. That row is untouched by saving
    ''' because CopyRecordInfo gives the working record its own array.
    ''' </summary>
    Private Sub BtnCancel_Click(sender As Object, e As EventArgs) Handles BtnCancel.Click
        If MessageBox.Show("変更を破棄し、レコード読込時の状態に戻します。", "処理確認", MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) = DialogResult.OK Then
            Call DspRecordInfo()
        End If
    End Sub
    ''' <summary>
    ''' Check_RecordInfo runs before the confirmation. Delete uses a warning icon. After a
    ''' successful delete or save, the list form is notified with "UpdateAnswer" when it is open,
    ''' and the dialog closes through BtnClose so the same close steps run.
    ''' </summary>
    Private Sub BtnSave_Click(sender As Object, e As EventArgs) Handles BtnSave.Click
        If Not Me.Check_RecordInfo() Then
            Exit Sub
        End If
        Dim wMsg As String = ""
        Select Case Me.R_EditMode
            Case "add", "refadd"
                wMsg = "入力内容を登録します。"
            Case "upd"
                wMsg = "変更内容を保存します。"
            Case "del"
                wMsg = "このレコードを削除します。"
            Case Else
                Exit Sub
        End Select
        If MessageBox.Show(wMsg, "処理確認", MessageBoxButtons.OKCancel, If(Me.R_EditMode = "del", MessageBoxIcon.Warning, MessageBoxIcon.None)) = DialogResult.OK Then
            If Me.R_EditMode = "del" Then
                If Not Delete_RecordInfo() Then
                    Return
                End If
            Else
                If Not Save_RecordInfo() Then
                    Exit Sub
                End If
            End If
            If cPhoneContactList IsNot Nothing Then
                cPhoneContactList.NotifyProcess(Me.Name, "UpdateAnswer", -1, "")
            End If
            Call Me.BtnClose.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' Looks up a department name by trimmed code with DepartSelect mode 12. It returns the first
    ''' row's name without trailing spaces, or "" when the result is not "OK".
    ''' </summary>
    Private Function Get部署名(ParaCode As String) As String
        Dim w_Depart As New DevClassLib.ClassDepart
        Dim w_name As String = ""
        w_Depart.KeyD_Depart.M10_DepartCode = ParaCode.Trim
        If w_Depart.DepartSelect(12, "", "", "") = "OK" Then
            w_name = w_Depart.Get_Back_Depart(0).M10_DepartName.TrimEnd
        End If
        w_Depart = Nothing
        Return w_name
    End Function

    ''' <summary>
    ''' Looks up a room by department code and room code, both trimmed, with RoomSelect mode 11. It
    ''' returns "" when the result is not "OK".
    ''' </summary>
    Private Function Getルーム名(ParaCode部署 As String, ParaCodeルーム As String) As String
        Dim w_Room As New DevClassLib.ClassRoom
        Dim w_name As String = ""
        w_Room.KeyD_Room.M02_DepartCode = ParaCode部署.Trim
        w_Room.KeyD_Room.M02_RoomCode = ParaCodeルーム.Trim
        If w_Room.RoomSelect(11, w_Room.KeyD_Room) = "OK" Then
            w_name = w_Room.Get_Back_Room(0).M02_RoomName.TrimEnd
        End If
        w_Room = Nothing
        Return w_name

    End Function

#End Region

    ''' <summary>
    ''' Switching tabs moves focus to the first focusable control of the newly selected page.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl1.SelectedIndexChanged

        Call Control_ForcusTop()

    End Sub


End Class
