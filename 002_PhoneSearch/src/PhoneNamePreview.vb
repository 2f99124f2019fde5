''' <summary>
''' Preview form that lays out phone directory column headings in an empty DataGridView for one of
''' nineteen display types (0 to 18), so heading order, widths and font can be checked at a chosen
''' zoom. On load it reads the heading list from MainProc.cPhoneNameEdit, the key search settings
''' from MainProc.cPhoneKeySearch and three more settings records through DevClassLib.ClassConfig.
''' Switch_DispType then picks the title, font and per-heading column positions, and MeisaiGrid_Disp
''' rebuilds the grid columns from them. PhoneName and the parallel MeisaiCol_* arrays share one
''' index per heading, so Select_Config_PhoneName with no argument must size them before any type
''' switch. Other forms drive it through NotifyProcess, and closing the form clears
''' MainProc.cPhoneNamePreview.
''' </summary>
Public Class PhoneNamePreview
    ''' <summary>
    ''' Stays "On" until Me_Load finishes; while it is "On" the zoom combo does not rebuild the
    ''' grid, so nothing is drawn before the settings are read.
    ''' </summary>
    Private FLoad_sw As String = "On"
    ''' <summary>
    ''' Zoom percent as text; Val reads only its leading number, so both "100" and "120%" give the
    ''' factor used in MeisaiGrid_Disp.
    ''' </summary>
    Private r_scale As String = "100"
    ''' <summary>
    ''' Working area of the primary screen, used in Me_Load as the maximum form size (width minus
    ''' 2).
    ''' </summary>
    Private SagyouHeight As Integer = Screen.PrimaryScreen.WorkingArea.Height
    Private SagyouWidth As Integer = Screen.PrimaryScreen.WorkingArea.Width

    ''' <summary>
    ''' Parallel arrays indexed like PhoneName: 1-based grid column, 1 if shown, heading text, value
    ''' and unscaled width of each heading.
    ''' </summary>
    Private MeisaiCol_Pos() As Integer
    Private MeisaiCol_Use() As Integer
    Private MeisaiCol_Title() As String
    Private MeisaiCol_Value() As String
    Private MeisaiCol_Width() As Integer
    ''' <summary>
    ''' Number of grid columns to create, copied from PhoneCols by Switch_DispType.
    ''' </summary>
    Private MeisaiGrid_Col As Integer
    Private MeisaiGrid_FontName As String
    Private MeisaiGrid_FontSize As Decimal

    ''' <summary>
    ''' Minimum form size, taken from the editor's PreviewForm_Height and PreviewForm_Width in
    ''' Select_Config.
    ''' </summary>
    Dim Form_MinHeight As Integer
    Dim Form_MinWidth As Integer

    ''' <summary>
    ''' One heading from the editor's settings: Pos1 to Pos4 hold its column for display types 0 to
    ''' 3, Pos holds the column for the current type, and Use is 1 unless Pos is the 999 marker.
    ''' </summary>
    Private Structure PhoneName_Type
        Dim No As Integer
        Dim Pos As Integer
        Dim Pos1 As Integer
        Dim Pos2 As Integer
        Dim Pos3 As Integer
        Dim Pos4 As Integer
        Dim Use As Integer
        Dim Title As String
        Dim Value As String
        Dim Width As Integer
        Dim Alignment As Integer
        Dim InputFlg As Integer
        Dim ExcelFlg As Integer
    End Structure
    Private PhoneName() As PhoneName_Type
    Private PhoneName_Cnt As Integer
    ''' <summary>
    ''' Highest used column position for the current type, capped at 654; 0 means no heading is
    ''' shown.
    ''' </summary>
    Private PhoneCols As Integer
    Private PhoneKeySearchConfig As DevClassLib.ClassConfig.TYPE_Config
    Private PhonePersonalConfig As DevClassLib.ClassConfig.TYPE_Config
    Private PhoneDispConfig As DevClassLib.ClassConfig.TYPE_Config
    Private PhoneRecListEditConfig As DevClassLib.ClassConfig.TYPE_Config

    Private R_Proc As String
    ''' <summary>
    ''' Display type chosen by the caller; NotifyProcess only accepts 0 to 18.
    ''' </summary>
    Private R_DispType As Integer

    Public Sub New(ByVal proc As String, ByVal dispType As Integer)
        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        '引き継ぎデータセット
        R_Proc = proc
        R_DispType = dispType

    End Sub

    Private Sub Me_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Call Local_Unload()
    End Sub

    ''' <summary>
    ''' Pulls a form left slightly off the left edge (between -100 and 0) back to 0 before the
    ''' generic unload stores its state with the current zoom, then drops the main process reference
    ''' to this form.
    ''' </summary>
    Sub Local_Unload()

        Dim sc As New DevClassLib.ClassCommon

        '座標の補正
        If Me.Left < 0 And Me.Left > -100 Then
            Me.Left = 0
        End If

        '汎用アンロード処理
        Call sc.All_UNload(Me, r_scale, "", "", 0, 0, 0, 0, 0, 0, "")

        MainProc.cPhoneNamePreview = Nothing

    End Sub
    Private Sub Me_Load(sender As Object, e As EventArgs) Handles Me.Load
        '処理中はカーソルをビジー状態にする
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        ' Kept hidden while the grid is built so a half-built layout is never drawn.
        Me.Visible = False

        r_scale = "100"

        '汎用ロード処理
        Dim sc As New DevClassLib.ClassCommon
        sc.All_load(Me, Nothing, "", r_scale, "", "", 0, 0, 0, 0, 0, 0, "")

        '座標の補正
        If Me.Top = -1 And Me.Left = -1 Then
            Me.Left = 2
            Me.Top = 2
            Me.Width = 600
            Me.Height = 240
        End If

        Cmb_DispScaling.Items.Clear()
        ' Sixteen entries from 50% to 200% in steps of 10; for example ii = 7 gives "120%".
        For ii As Integer = 0 To 15
            Cmb_DispScaling.Items.Add(Trim(CStr(ii * 10 + 50)) + "%")
        Next
        Cmb_DispScaling.Text = r_scale

        ' Must run before the size limits below, since it fills Form_MinWidth and Form_MinHeight,
        ' and before Switch_DispType, which needs the heading array and the font settings.
        Call Select_Config()
        Me.MaximumSize = New System.Drawing.Size(SagyouWidth - 2, SagyouHeight)
        Me.MinimumSize = New System.Drawing.Size(Form_MinWidth, Form_MinHeight)

        ' An empty heading list ends the preview at once; closing goes through Local_Unload.
        If PhoneName_Cnt <= 0 Then
            MessageBox.Show("電話帳項目データがありません。処理を終了します。",
                            "設定読込",
                            MessageBoxButtons.OK, MessageBoxIcon.Hand)
            Me.Close()
            Exit Sub
        End If

        Call Switch_DispType(R_DispType)

        Call MeisaiGrid_Disp()

        ' From here on a zoom change rebuilds the grid.
        FLoad_sw = "Off"

        Me.Visible = True
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

    End Sub

    ''' <summary>
    ''' Entry point for other forms. "TypeChange" redraws only when the value is within 0 to 18 and
    ''' differs from the current type; "ValueChange" first rereads the heading list from the editor
    ''' so edited titles, widths and positions show, then reapplies the current type. Other commands
    ''' do nothing, and senderName and sendOption are not read.
    ''' </summary>
    Sub NotifyProcess(ByVal senderName As String, ByVal sendCommand As String,
                      Optional ByVal sendValue As Integer = -1, Optional ByVal sendOption As String = "")

        Select Case sendCommand
            Case "TypeChange"
                If sendValue >= 0 AndAlso sendValue <= 18 Then
                    If R_DispType <> sendValue Then
                        R_DispType = sendValue
                        Call Switch_DispType(R_DispType)
                        Call MeisaiGrid_Disp()
                    End If
                End If
            Case "ValueChange"

                Call Select_Config_PhoneName()
                Call Switch_DispType(R_DispType)
                Call MeisaiGrid_Disp()
        End Select

    End Sub

    ''' <summary>
    ''' Rebuilds column headers only; no rows are ever added. With PhoneCols at 0 it only clears any
    ''' existing columns.
    ''' </summary>
    Private Sub MeisaiGrid_Disp()

        Dim i As Integer

        If PhoneCols = 0 Then
            If MeisaiGridView.Columns.Count > 0 Then
                MeisaiGridView.Columns.Clear()
                Exit Sub
            End If
        Else

            MeisaiGridView.Visible = False
            MeisaiGridView.AllowUserToDeleteRows = False
            MeisaiGridView.Columns.Clear()
            MeisaiGridView.Rows.Clear()
            MeisaiGridView.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            MeisaiGridView.RowHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.True
            MeisaiGridView.RowHeadersVisible = False
            ' Creates MeisaiGrid_Col blank columns; positions claimed by no heading stay as
            ' untitled columns.
            MeisaiGridView.ColumnCount = MeisaiGrid_Col
            MeisaiGridView.EnableHeadersVisualStyles = False

            For i = 0 To PhoneName_Cnt - 1
                If MeisaiCol_Use(i) = 1 Then
                    ' Pos is 1-based, hence the minus 1. Width follows the zoom: width 120 at
                    ' "80%" gives 120 * 80 / 100 = 96.
                    MeisaiGridView.Columns(MeisaiCol_Pos(i) - 1).Width = MeisaiCol_Width(i) * (Val(r_scale) / 100)
                    MeisaiGridView.Columns(MeisaiCol_Pos(i) - 1).HeaderText = MeisaiCol_Title(i)
                End If
            Next

            ' データグリッドビューの列見出し表示Font
            MeisaiGridView.Font = New System.Drawing.Font(MeisaiGrid_FontName,
                                                          CSng(MeisaiGrid_FontSize * (Val(r_scale) / 100)))
            MeisaiGridView.AllowUserToDeleteRows = False
            MeisaiGridView.AllowUserToAddRows = False
            MeisaiGridView.AllowUserToResizeRows = False
            MeisaiGridView.AllowUserToResizeColumns = False
            MeisaiGridView.MultiSelect = False
            MeisaiGridView.RowCount = 0
            MeisaiGridView.Visible = True
        End If

    End Sub

    ''' <summary>
    ''' Loads everything the preview needs; the heading list is read in its no-argument mode so the
    ''' arrays are sized before any display type is applied.
    ''' </summary>
    Private Sub Select_Config()

        '①共通項目の処理
        PhoneKeySearchConfig = MainProc.cPhoneKeySearch.PhoneKeySearchConfig
        Call Select_Config_PhoneName()   '電話帳項目
        Form_MinHeight = MainProc.cPhoneNameEdit.PreviewForm_Height
        Form_MinWidth = MainProc.cPhoneNameEdit.PreviewForm_Width

        Call Select_Config_PhonePersonal()
        Call Select_Config_PhoneDisp()
        Call Select_Config_PhoneRecListEdit()

    End Sub

    ''' <summary>
    ''' Sets the caption and grid font for the type, recomputes each heading's position, then copies
    ''' headings into the MeisaiCol arrays that MeisaiGrid_Disp reads.
    ''' </summary>
    Private Sub Switch_DispType(ByVal dispType As Integer)

        Select Case dispType
            Case 0
                Me.Text = "見出し名称プレビュー（50音）"
                ' Types 0 and 3 both take their font from the key search settings.
                MeisaiGrid_FontName = PhoneKeySearchConfig.M90_yobi3.Trim
                MeisaiGrid_FontSize = CDec(Val(PhoneKeySearchConfig.M90_yobi4))
            Case 1
                Me.Text = "見出し名称プレビュー（パーソナル）"
                MeisaiGrid_FontName = PhonePersonalConfig.M90_yobi3.Trim
                MeisaiGrid_FontSize = CDec(Val(PhonePersonalConfig.M90_yobi4))
            Case 2
                Me.Text = "見出し名称プレビュー（検索結果）"
                MeisaiGrid_FontName = PhoneDispConfig.M90_yobi3.Trim
                MeisaiGrid_FontSize = CDec(Val(PhoneDispConfig.M90_yobi4))
            Case 3
                Me.Text = "見出し名称プレビュー（50音 (管理者)）"
                MeisaiGrid_FontName = PhoneKeySearchConfig.M90_yobi3.Trim
                MeisaiGrid_FontSize = CDec(Val(PhoneKeySearchConfig.M90_yobi4))
            Case Else
                ' Types from 4 up are numbered from 1 in the caption, so type 4 shows 1 and type
                ' 18 shows 15.
                Me.Text = "見出し名称プレビュー（部門一覧入力 " & dispType - 3 & "）"
                MeisaiGrid_FontName = PhoneRecListEditConfig.M90_yobi3.Trim
                MeisaiGrid_FontSize = CDec(Val(PhoneRecListEditConfig.M90_yobi4))
        End Select

        ' Recomputes Pos, Use and PhoneCols for this type before the copy below.
        Call Select_Config_PhoneName(dispType)   '電話帳項目

        If PhoneName_Cnt > 0 Then
            For ix As Integer = 0 To PhoneName_Cnt - 1
                MeisaiCol_Value(ix) = PhoneName(ix).Value
                MeisaiCol_Title(ix) = PhoneName(ix).Title
                MeisaiCol_Width(ix) = PhoneName(ix).Width

                ' 999 marks a heading as not shown; it stays 999 for any type outside 0 to 18.
                Dim W_POS As Integer = 999
                Select Case dispType
                    Case 0
                        W_POS = PhoneName(ix).Pos1
                    Case 1
                        W_POS = PhoneName(ix).Pos2
                    Case 2
                        W_POS = PhoneName(ix).Pos3
                    Case 3
                        W_POS = PhoneName(ix).Pos4
                    Case 4
                        ' Types 4 to 18 read the position from the editor's second settings array,
                        ' one field every three (yobi4, yobi7, up to yobi46), at the same index as
                        ' PhoneName.
                        W_POS = Val(MainProc.cPhoneNameEdit.PhoneName2Config(ix).M90_yobi4)
                    Case 5
                        W_POS = Val(MainProc.cPhoneNameEdit.PhoneName2Config(ix).M90_yobi7)
                    Case 6
                        W_POS = Val(MainProc.cPhoneNameEdit.PhoneName2Config(ix).M90_yobi10)
                    Case 7
                        W_POS = Val(MainProc.cPhoneNameEdit.PhoneName2Config(ix).M90_yobi13)
                    Case 8
                        W_POS = Val(MainProc.cPhoneNameEdit.PhoneName2Config(ix).M90_yobi16)
                    Case 9
                        W_POS = Val(MainProc.cPhoneNameEdit.PhoneName2Config(ix).M90_yobi19)
                    Case 10
                        W_POS = Val(MainProc.cPhoneNameEdit.PhoneName2Config(ix).M90_yobi22)
                    Case 11
                        W_POS = Val(MainProc.cPhoneNameEdit.PhoneName2Config(ix).M90_yobi25)
                    Case 12
                        W_POS = Val(MainProc.cPhoneNameEdit.PhoneName2Config(ix).M90_yobi28)
                    Case 13
                        W_POS = Val(MainProc.cPhoneNameEdit.PhoneName2Config(ix).M90_yobi31)
                    Case 14
                        W_POS = Val(MainProc.cPhoneNameEdit.PhoneName2Config(ix).M90_yobi34)
                    Case 15
                        W_POS = Val(MainProc.cPhoneNameEdit.PhoneName2Config(ix).M90_yobi37)
                    Case 16
                        W_POS = Val(MainProc.cPhoneNameEdit.PhoneName2Config(ix).M90_yobi40)
                    Case 17
                        W_POS = Val(MainProc.cPhoneNameEdit.PhoneName2Config(ix).M90_yobi43)
                    Case 18
                        W_POS = Val(MainProc.cPhoneNameEdit.PhoneName2Config(ix).M90_yobi46)
                End Select
                PhoneName(ix).Pos = W_POS
                PhoneName(ix).Use = If(W_POS <> 999, 1, 0)
                MeisaiCol_Pos(ix) = PhoneName(ix).Pos
                MeisaiCol_Use(ix) = PhoneName(ix).Use
            Next
            ' Column count comes from the GetUseCols result set by Select_Config_PhoneName above.
            MeisaiGrid_Col = PhoneCols
        End If

    End Sub

    ''' <summary>
    ''' Takes the combo text such as "120%" as the new zoom and rebuilds the columns, but only after
    ''' loading has finished.
    ''' </summary>
    Private Sub Cmb_DispScaling_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cmb_DispScaling.SelectedIndexChanged
        If FLoad_sw = "Off" Then
            r_scale = Cmb_DispScaling.Text
            Call MeisaiGrid_Disp()
        End If
    End Sub

    ''' <summary>
    ''' Reads the "PhonePersonal" settings record; on "NG" the record is cleared, so the defaults
    ''' below fill in font name and size.
    ''' </summary>
    Private Sub Select_Config_PhonePersonal(Optional ByVal w_diviceChange As String = "")
        Dim configdata As New DevClassLib.ClassConfig
        Dim W_Err As String

        configdata.KeyD_Config.M90_configname = "PhonePersonal"
        W_Err = configdata.ConfigSelect(15, configdata.KeyD_Config, w_diviceChange)
        If W_Err = "NG" Then
            configdata.ConfigClear(PhonePersonalConfig)
        Else
            PhonePersonalConfig = configdata.Get_Back_Config
        End If

        If PhonePersonalConfig.M90_yobi3.Trim = "" Then
            PhonePersonalConfig.M90_yobi3 = "MS Gothic"
        End If
        ' A missing, non-numeric or negative size becomes 9.75; zero is kept here.
        If IsNumeric(PhonePersonalConfig.M90_yobi4) = False OrElse Val(PhonePersonalConfig.M90_yobi4) < 0 Then
            PhonePersonalConfig.M90_yobi4 = "9.75"
        End If

    End Sub

    Private Sub Select_Config_PhoneRecListEdit(Optional ByVal w_diviceChange As String = "")
        Dim configdata As New DevClassLib.ClassConfig
        Dim W_Err As String

        configdata.KeyD_Config.M90_configname = "PhoneRecListEdit"
        W_Err = configdata.ConfigSelect(15, configdata.KeyD_Config, w_diviceChange)
        If W_Err = "NG" Then
            configdata.ConfigClear(PhoneRecListEditConfig)
        Else
            PhoneRecListEditConfig = configdata.Get_Back_Config
        End If

        If PhoneRecListEditConfig.M90_yobi3.Trim = "" Then
            PhoneRecListEditConfig.M90_yobi3 = "Meiryo UI"
        End If
        ' Unlike the personal and display settings, a zero size is also replaced here because of
        ' the <= 0 test.
        If IsNumeric(PhoneRecListEditConfig.M90_yobi4) = False OrElse CSng(PhoneRecListEditConfig.M90_yobi4) <= 0 Then
            PhoneRecListEditConfig.M90_yobi4 = "9.75"
        End If

    End Sub
    Private Sub Select_Config_PhoneDisp(Optional ByVal w_diviceChange As String = "")
        Dim configdata As New DevClassLib.ClassConfig
        Dim W_Err As String

        ' Same load-and-default steps as the other two records, for "PhoneDisp", which supplies
        ' the font of display type 2.
        configdata.KeyD_Config.M90_configname = "PhoneDisp"
        W_Err = configdata.ConfigSelect(15, configdata.KeyD_Config, w_diviceChange)
        If W_Err = "NG" Then
            configdata.ConfigClear(PhoneDispConfig)
        Else
            PhoneDispConfig = configdata.Get_Back_Config
        End If

        If PhoneDispConfig.M90_yobi3.Trim = "" Then
            PhoneDispConfig.M90_yobi3 = "MS Gothic"
        End If

        If IsNumeric(PhoneDispConfig.M90_yobi4) = False OrElse
           Val(PhoneDispConfig.M90_yobi4) < 0 Then
            PhoneDispConfig.M90_yobi4 = "9.75"
        End If
    End Sub

    ''' <summary>
    ''' With no argument, copies the editor's heading list into PhoneName and resizes the MeisaiCol
    ''' arrays to match; with a display type, only sets each heading's Pos and Use for that type and
    ''' recounts PhoneCols.
    ''' </summary>
    Private Sub Select_Config_PhoneName(Optional ByVal dispType As Integer = -1)

        Dim i As Integer

        If dispType = -1 Then
            ' An editor upper bound of -1 gives a count of 0 and an empty array, which Me_Load
            ' reports before closing.
            PhoneName_Cnt = MainProc.cPhoneNameEdit.PhoneNameConfig_UBound + 1
            ReDim PhoneName(PhoneName_Cnt - 1)
            For i = 0 To PhoneName_Cnt - 1
                With MainProc.cPhoneNameEdit.PhoneNameConfig(i)
                    PhoneName(i).No = CType(.M90_number, Integer)
                    PhoneName(i).Value = .M90_value.Trim
                    PhoneName(i).Title = .M90_yobi1.Trim
                    PhoneName(i).Width = Val(.M90_yobi2)
                    ' Positions for types 0 to 3 come from fields out of numeric order: type 0
                    ' from yobi26, 1 from yobi22, 2 from yobi10, 3 from yobi18.
                    PhoneName(i).Pos1 = Val(.M90_yobi26)
                    PhoneName(i).Pos2 = Val(.M90_yobi22)
                    PhoneName(i).Pos3 = Val(.M90_yobi10)
                    PhoneName(i).Pos4 = Val(.M90_yobi18)
                    PhoneName(i).Alignment = Val(.M90_yobi4)
                    PhoneName(i).ExcelFlg = 1
                    PhoneName(i).InputFlg = 0
                End With
            Next

            ' Preserve keeps earlier values, but Switch_DispType overwrites every entry before the
            ' grid reads them.
            ReDim Preserve MeisaiCol_Value(PhoneName_Cnt - 1)
            ReDim Preserve MeisaiCol_Width(PhoneName_Cnt - 1)
            ReDim Preserve MeisaiCol_Title(PhoneName_Cnt - 1)
            ReDim Preserve MeisaiCol_Pos(PhoneName_Cnt - 1)
            ReDim Preserve MeisaiCol_Use(PhoneName_Cnt - 1)
        Else
            Dim W_POS As Integer
            For i = 0 To PhoneName_Cnt - 1

                W_POS = 999
                Select Case dispType
                    Case 0
                        W_POS = PhoneName(i).Pos1
                    Case 1
                        W_POS = PhoneName(i).Pos2
                    Case 2
                        W_POS = PhoneName(i).Pos3
                    Case 3
                        W_POS = PhoneName(i).Pos4
                    Case 4
                        W_POS = Val(MainProc.cPhoneNameEdit.PhoneName2Config(i).M90_yobi4)
                    Case 5
                        W_POS = Val(MainProc.cPhoneNameEdit.PhoneName2Config(i).M90_yobi7)
                    Case 6
                        W_POS = Val(MainProc.cPhoneNameEdit.PhoneName2Config(i).M90_yobi10)
                    Case 7
                        W_POS = Val(MainProc.cPhoneNameEdit.PhoneName2Config(i).M90_yobi13)
                    Case 8
                        W_POS = Val(MainProc.cPhoneNameEdit.PhoneName2Config(i).M90_yobi16)
                    Case 9
                        W_POS = Val(MainProc.cPhoneNameEdit.PhoneName2Config(i).M90_yobi19)
                    Case 10
                        W_POS = Val(MainProc.cPhoneNameEdit.PhoneName2Config(i).M90_yobi22)
                    Case 11
                        W_POS = Val(MainProc.cPhoneNameEdit.PhoneName2Config(i).M90_yobi25)
                    Case 12
                        W_POS = Val(MainProc.cPhoneNameEdit.PhoneName2Config(i).M90_yobi28)
                    Case 13
                        W_POS = Val(MainProc.cPhoneNameEdit.PhoneName2Config(i).M90_yobi31)
                    Case 14
                        W_POS = Val(MainProc.cPhoneNameEdit.PhoneName2Config(i).M90_yobi34)
                    Case 15
                        W_POS = Val(MainProc.cPhoneNameEdit.PhoneName2Config(i).M90_yobi37)
                    Case 16
                        W_POS = Val(MainProc.cPhoneNameEdit.PhoneName2Config(i).M90_yobi40)
                    Case 17
                        W_POS = Val(MainProc.cPhoneNameEdit.PhoneName2Config(i).M90_yobi43)
                    Case 18
                        W_POS = Val(MainProc.cPhoneNameEdit.PhoneName2Config(i).M90_yobi46)
                End Select
                PhoneName(i).Pos = W_POS
                PhoneName(i).Use = If(W_POS <> 999, 1, 0)
            Next
            ' Must follow the loop, since the count is taken from the Pos and Use just set.
            PhoneCols = GetUseCols()
        End If

    End Sub

    ''' <summary>
    ''' Returns the largest Pos among shown headings, which is the number of grid columns needed;
    ''' for positions 3, 1 and 999 the uses are 1, 1, 0 and the result is 3. No shown heading gives
    ''' 0.
    ''' </summary>
    Private Function GetUseCols() As Integer

        Dim W_POS As Integer = 0
        Dim i As Integer
        For i = 0 To PhoneName_Cnt - 1
            If PhoneName(i).Use = 1 AndAlso PhoneName(i).Pos > W_POS Then
                W_POS = PhoneName(i).Pos
            End If
        Next

        '最大列制限
        If W_POS > 654 Then
            W_POS = 654
        End If

        Return W_POS

    End Function

End Class
