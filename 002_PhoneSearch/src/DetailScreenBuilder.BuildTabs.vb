' Builds one tab page of a detail screen from configuration rows whose config name is R_ProcName
' followed by the tab number, creating a Windows Forms control for each row and placing it from
' the row's position and size fields. Control_LoadTab walks the shared CtrlArrange_Config array.
' It takes the page caption and colour from the row numbered 0, and for every other row it creates
' a Label, CheckBox, ComboBox or PictureBox according to the row's type text. The page and each
' placed control are appended with their row to the shared CtrlArrange array through
' CtrlArrange_Set, which advances CtrlArrangeCnt, and Control_Count later counts those entries per
' tab. Link settings are collected into the ht_Pic, ht_Web, ht_GetName and ht_File tables, keyed
' by control name.
Imports System.ComponentModel
Imports DevClassLib
Partial Public Class DetailScreenBuilder
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' tabNumber is 1-based. Only one page is added when the control has too few, so tabs must be
    ''' loaded in order: with 2 pages, tabNumber 3 works, but tabNumber 4 makes TabPages(3) fail and
    ''' lands in the error handler.
    ''' </summary>
    Private Sub Control_LoadTab(ByVal tabNumber As Integer)
        '入力項目部のタブコントロールの作成
        Dim stMsg As String = ""
        Dim stConfname As String = ""
        Dim i As Integer
        Dim lblLabel As Label
        Dim lblText As Label
        Dim chkCheck As CheckBox
        Dim cmbCombo As ComboBox
        Dim picPicture As PictureBox
        Dim lblWeb As Label
        Dim lblButton As Label
        Dim stWork As String = ""
        Dim stFontName As String = ""
        ' nFontSize is overwritten for every row that sets a font, so its starting 9 is never
        ' carried into a control.
        Dim nFontSize As Single = 9
        ' nTab is the running tab order for rows that give no numeric tab index; nChk counts the
        ' controls placed on this page, not counting the page row itself.
        Dim nTab As Integer = 0
        Dim nChk As Integer = 0

        ' Any runtime error, such as CInt on a non-numeric position or an unreadable colour
        ' string, jumps to the handler at the end and skips all remaining rows for this tab.
        On Error GoTo Err_Control_LoadTab

        ' For tabNumber 3, only rows whose config name equals R_ProcName & "3" are used;
        ' CtrlArrange_Set later strips R_ProcName again to get the tab number back.
        stConfname = R_ProcName & CStr(tabNumber)
        If TabControl1.TabCount < tabNumber Then
            TabControl1.TabPages.Add("")
        End If
        ' Every row is checked against the name, so the order of matching rows in
        ' CtrlArrange_Config decides the order in which controls are added to the page.
        With TabControl1.TabPages(tabNumber - 1)
            For i = 0 To CtrlArrange_ConfigCnt - 1
                If CtrlArrange_Config(i).M90_configname = stConfname Then
                    stMsg = stConfname & ",処理項目:" & CStr(i)
                    With CtrlArrange_Config(i)
                        ' Row number 0 describes the page itself; CDec raises an error on a
                        ' non-numeric number, which stops the load through the handler.
                        If CDec(.M90_number) = 0 Then 'タブ自体
                            TabControl1.TabPages(tabNumber - 1).Text = .M90_value
                            ' Colours are read with ColorTranslator.FromHtml, so a blank field
                            ' keeps the default and any other text must be an HTML colour such as
                            ' "#FFCC00" or a named colour.
                            stWork = .M90_yobi12.Trim 'タブの色
                            If stWork <> "" Then
                                TabControl1.TabPages(tabNumber - 1).BackColor = ColorTranslator.FromHtml(stWork)
                            End If
                            ' The tab page itself is recorded in the layout list, with the page as
                            ' its control. CType passes a copy, so the ByRef argument is not written
                            ' back into TabPages (Mono removes the page on that write).
                            Call CtrlArrange_Set(CType(TabControl1.TabPages(tabNumber - 1), Control), CtrlArrange_Config(i))
                        Else
                            ' The type is compared after Trim and ToUpper, so "label " and "Label"
                            ' both select the LABEL branch.
                            stMsg = stMsg & ",Type:" & .M90_yobi2
                            Select Case .M90_yobi2.ToUpper.Trim
                                Case "LABEL"
                                    ' Field layout shared by the branches: yobi3 name, yobi4 text,
                                    ' yobi5 to yobi8 left, top, width and height, yobi11 and
                                    ' yobi12 fore and back colour, yobi13 and yobi14 font name and
                                    ' size.
                                    lblLabel = New Label
                                    With lblLabel
                                        .Name = CtrlArrange_Config(i).M90_yobi3
                                        .Text = CtrlArrange_Config(i).M90_yobi4
                                        .Left = CInt(CtrlArrange_Config(i).M90_yobi5)
                                        .Top = CInt(CtrlArrange_Config(i).M90_yobi6)
                                        .Width = CInt(CtrlArrange_Config(i).M90_yobi7)
                                        .Height = CInt(CtrlArrange_Config(i).M90_yobi8)
                                        stWork = CtrlArrange_Config(i).M90_yobi11.Trim '文字色
                                        If stWork <> "" Then
                                            .ForeColor = ColorTranslator.FromHtml(stWork)
                                        End If
                                        stWork = CtrlArrange_Config(i).M90_yobi12.Trim '背景色
                                        If stWork <> "" Then
                                            .BackColor = ColorTranslator.FromHtml(stWork)
                                        End If
                                        ' A blank font name falls back to DEFAULT_FONT_NAME.
                                        stWork = CtrlArrange_Config(i).M90_yobi13.Trim
                                        stFontName = If(stWork <> "", stWork, DEFAULT_FONT_NAME)
                                        stWork = CtrlArrange_Config(i).M90_yobi14.Trim
                                        ' Only a positive number is used as the size: "12" gives
                                        ' 12, while "", "abc", "0" or "-3" give DEFAULT_FONT_SIZE,
                                        ' so New Font is never asked for a size of zero or less.
                                        nFontSize = If(IsNumeric(stWork) AndAlso Val(stWork) > 0, CSng(stWork), DEFAULT_FONT_SIZE)
                                        .Font = New Font(stFontName, nFontSize, FontStyle.Regular)
                                        Select Case CtrlArrange_Config(i).M90_yobi16.Trim.ToUpper '使用可否
                                            Case "FALSE", "0"
                                        End Select

                                        ' Tag keeps the row's value field; CtrlArrange_Set stores
                                        ' the same text as FieldName.
                                        .Tag = CtrlArrange_Config(i).M90_value

                                        ' Every control placed by this method, whatever its type,
                                        ' is wired to the same three mouse handlers.
                                        AddHandler .MouseDown, AddressOf Ctrl_MouseDown
                                        AddHandler .MouseMove, AddressOf Ctrl_MouseMove
                                        AddHandler .MouseUp, AddressOf Ctrl_MouseUp

                                        TabControl1.TabPages(tabNumber - 1).Controls.Add(lblLabel)

                                        ' Counting here lets the end of the method clear the
                                        ' caption of a page that received no controls.
                                        nChk += 1

                                        ' Controls.Add appends to the end of the collection, so
                                        ' the last element is the label just added. The control is
                                        ' recorded with its row in CtrlArrange.
                                        Call CtrlArrange_Set(CType(TabControl1.TabPages(tabNumber - 1).Controls(TabControl1.TabPages(tabNumber - 1).Controls.Count - 1), Control), CtrlArrange_Config(i))
                                    End With
                                Case "TEXTBOX"
                                    ' A TEXTBOX row is drawn as a bordered Label with the window
                                    ' background, not as an editable text box.
                                    lblText = New Label
                                    With lblText
                                        ' The window background is set first so that a colour in
                                        ' yobi12 set below can override it.
                                        .BorderStyle = BorderStyle.FixedSingle
                                        .BackColor = SystemColors.Window
                                        .Name = CtrlArrange_Config(i).M90_yobi3
                                        .Text = CtrlArrange_Config(i).M90_yobi4
                                        .Left = CInt(CtrlArrange_Config(i).M90_yobi5)
                                        .Top = CInt(CtrlArrange_Config(i).M90_yobi6)
                                        .Width = CInt(CtrlArrange_Config(i).M90_yobi7)
                                        .Height = CInt(CtrlArrange_Config(i).M90_yobi8)
                                        If IsNumeric(CtrlArrange_Config(i).M90_yobi9) Then
                                        End If
                                        stWork = CtrlArrange_Config(i).M90_yobi11.Trim '文字色
                                        If stWork <> "" Then
                                            .ForeColor = ColorTranslator.FromHtml(stWork)
                                        End If
                                        stWork = CtrlArrange_Config(i).M90_yobi12.Trim '背景色
                                        If stWork <> "" Then
                                            .BackColor = ColorTranslator.FromHtml(stWork)
                                        End If
                                        stWork = CtrlArrange_Config(i).M90_yobi13.Trim
                                        stFontName = If(stWork <> "", stWork, DEFAULT_FONT_NAME)
                                        stWork = CtrlArrange_Config(i).M90_yobi14.Trim
                                        nFontSize = If(IsNumeric(stWork) AndAlso Val(stWork) > 0, CSng(stWork), DEFAULT_FONT_SIZE)
                                        .Font = New Font(stFontName, nFontSize, FontStyle.Regular)
                                        Select Case CtrlArrange_Config(i).M90_yobi16.Trim.ToUpper '使用可否
                                            Case "FALSE", "0"
                                        End Select

                                        ' A numeric yobi23 is used as the tab index as given and
                                        ' does not advance nTab. Blank rows take 0, 1, 2 in row
                                        ' order, so an explicit index can equal an automatic one.
                                        stWork = CtrlArrange_Config(i).M90_yobi23.Trim
                                        If IsNumeric(stWork) Then
                                            .TabIndex = CInt(CtrlArrange_Config(i).M90_yobi23)
                                        Else
                                            .TabIndex = nTab
                                            nTab += 1
                                        End If
                                        .Tag = CtrlArrange_Config(i).M90_value

                                        AddHandler .MouseDown, AddressOf Ctrl_MouseDown
                                        AddHandler .MouseMove, AddressOf Ctrl_MouseMove
                                        AddHandler .MouseUp, AddressOf Ctrl_MouseUp

                                        TabControl1.TabPages(tabNumber - 1).Controls.Add(lblText)

                                        nChk += 1

                                        Call CtrlArrange_Set(CType(TabControl1.TabPages(tabNumber - 1).Controls(TabControl1.TabPages(tabNumber - 1).Controls.Count - 1), Control), CtrlArrange_Config(i))

                                        ' yobi21 names a link type and yobi22 its data; the match
                                        ' is made after ToUpper on the trimmed text.
                                        stWork = CtrlArrange_Config(i).M90_yobi21.Trim.ToUpper
                                        Select Case stWork
                                            Case "連携:PICTUREBOX"
                                                ' The tables are keyed by control name. When two
                                                ' rows share a name, the first row's yobi22 is kept
                                                ' and later ones are ignored, which also keeps Add
                                                ' from failing on a duplicate key.
                                                If ht_Pic.Contains(.Name) = False Then
                                                    ht_Pic.Add(.Name, CtrlArrange_Config(i).M90_yobi22)
                                                End If
                                            Case "連携:WEBBROWSER"
                                                If ht_Web.Contains(.Name) = False Then
                                                    ht_Web.Add(.Name, CtrlArrange_Config(i).M90_yobi22)
                                                End If
                                            Case "連携:GETNAME"
                                                If ht_GetName.Contains(.Name) = False Then
                                                    ht_GetName.Add(.Name, CtrlArrange_Config(i).M90_yobi22)
                                                End If
                                        End Select
                                    End With
                                Case "CHECKBOX"
                                    ' The checkbox takes its caption from yobi4 and uses the same
                                    ' colour, font and tab-order rules as the other branches.
                                    chkCheck = New CheckBox
                                    With chkCheck
                                        .Name = CtrlArrange_Config(i).M90_yobi3
                                        .Text = CtrlArrange_Config(i).M90_yobi4
                                        .Left = CInt(CtrlArrange_Config(i).M90_yobi5)
                                        .Top = CInt(CtrlArrange_Config(i).M90_yobi6)
                                        .Width = CInt(CtrlArrange_Config(i).M90_yobi7)
                                        .Height = CInt(CtrlArrange_Config(i).M90_yobi8)
                                        stWork = CtrlArrange_Config(i).M90_yobi11.Trim '文字色
                                        If stWork <> "" Then
                                            .ForeColor = ColorTranslator.FromHtml(stWork)
                                        End If
                                        stWork = CtrlArrange_Config(i).M90_yobi12.Trim '背景色
                                        If stWork <> "" Then
                                            .BackColor = ColorTranslator.FromHtml(stWork)
                                        End If
                                        stWork = CtrlArrange_Config(i).M90_yobi13.Trim
                                        stFontName = If(stWork <> "", stWork, DEFAULT_FONT_NAME)
                                        stWork = CtrlArrange_Config(i).M90_yobi14.Trim
                                        nFontSize = If(IsNumeric(stWork) AndAlso Val(stWork) > 0, CSng(stWork), DEFAULT_FONT_SIZE)
                                        .Font = New Font(stFontName, nFontSize, FontStyle.Regular)
                                        Select Case CtrlArrange_Config(i).M90_yobi16.Trim.ToUpper '使用可否
                                            Case "FALSE", "0"
                                        End Select

                                        stWork = CtrlArrange_Config(i).M90_yobi23.Trim
                                        If IsNumeric(stWork) Then
                                            .TabIndex = CInt(CtrlArrange_Config(i).M90_yobi23)
                                        Else
                                            .TabIndex = nTab
                                            nTab += 1
                                        End If
                                        ' TabStop follows Enabled at this point, so the control is
                                        ' only reachable by Tab while it is enabled.
                                        .TabStop = .Enabled

                                        .Tag = CtrlArrange_Config(i).M90_value

                                        AddHandler .MouseDown, AddressOf Ctrl_MouseDown
                                        AddHandler .MouseMove, AddressOf Ctrl_MouseMove
                                        AddHandler .MouseUp, AddressOf Ctrl_MouseUp

                                        TabControl1.TabPages(tabNumber - 1).Controls.Add(chkCheck)

                                        nChk += 1

                                        Call CtrlArrange_Set(CType(TabControl1.TabPages(tabNumber - 1).Controls(TabControl1.TabPages(tabNumber - 1).Controls.Count - 1), Control), CtrlArrange_Config(i))
                                    End With
                                Case "COMBOBOX"
                                    ' The combo is not given the row's text; its contents come
                                    ' from MakeListItems further down.
                                    cmbCombo = New ComboBox
                                    With cmbCombo
                                        .Name = CtrlArrange_Config(i).M90_yobi3
                                        ' DropDownList restricts the user to the listed items and
                                        ' gives no free-text entry.
                                        .DropDownStyle = ComboBoxStyle.DropDownList
                                        .Left = CInt(CtrlArrange_Config(i).M90_yobi5)
                                        .Top = CInt(CtrlArrange_Config(i).M90_yobi6)
                                        .Width = CInt(CtrlArrange_Config(i).M90_yobi7)
                                        .Height = CInt(CtrlArrange_Config(i).M90_yobi8)
                                        stWork = CtrlArrange_Config(i).M90_yobi11.Trim '文字色
                                        If stWork <> "" Then
                                            .ForeColor = ColorTranslator.FromHtml(stWork)
                                        End If
                                        stWork = CtrlArrange_Config(i).M90_yobi12.Trim '背景色
                                        If stWork <> "" Then
                                            .BackColor = ColorTranslator.FromHtml(stWork)
                                        End If
                                        stWork = CtrlArrange_Config(i).M90_yobi13.Trim
                                        stFontName = If(stWork <> "", stWork, DEFAULT_FONT_NAME)
                                        stWork = CtrlArrange_Config(i).M90_yobi14.Trim
                                        nFontSize = If(IsNumeric(stWork) AndAlso Val(stWork) > 0, CSng(stWork), DEFAULT_FONT_SIZE)
                                        .Font = New Font(stFontName, nFontSize, FontStyle.Regular)
                                        ' The combo and its whole config row are handed to
                                        ' MakeListItems after the font is set and before the tab
                                        ' order is set.
                                        Call MakeListItems(cmbCombo, CtrlArrange_Config(i))
                                        Select Case CtrlArrange_Config(i).M90_yobi16.Trim.ToUpper '使用可否
                                            Case "FALSE", "0"
                                        End Select

                                        stWork = CtrlArrange_Config(i).M90_yobi23.Trim
                                        If IsNumeric(stWork) Then
                                            .TabIndex = CInt(CtrlArrange_Config(i).M90_yobi23)
                                        Else
                                            .TabIndex = nTab
                                            nTab += 1
                                        End If
                                        .TabStop = .Enabled

                                        .Tag = CtrlArrange_Config(i).M90_value

                                        AddHandler .MouseDown, AddressOf Ctrl_MouseDown
                                        AddHandler .MouseMove, AddressOf Ctrl_MouseMove
                                        AddHandler .MouseUp, AddressOf Ctrl_MouseUp

                                        TabControl1.TabPages(tabNumber - 1).Controls.Add(cmbCombo)

                                        nChk += 1

                                        Call CtrlArrange_Set(CType(TabControl1.TabPages(tabNumber - 1).Controls(TabControl1.TabPages(tabNumber - 1).Controls.Count - 1), Control), CtrlArrange_Config(i))
                                    End With
                                Case "PICTUREBOX"
                                    ' A picture box uses no fore colour or font fields, and yobi4
                                    ' holds an image location instead of a caption.
                                    picPicture = New PictureBox
                                    With picPicture
                                        .Name = CtrlArrange_Config(i).M90_yobi3
                                        .SizeMode = PictureBoxSizeMode.Zoom
                                        .BorderStyle = BorderStyle.FixedSingle
                                        ' ImageLocation is set only for a non-blank value, so an
                                        ' empty field leaves the box without an image instead of
                                        ' pointing it at an empty path.
                                        stWork = CtrlArrange_Config(i).M90_yobi4.Trim
                                        If stWork <> "" Then
                                            .ImageLocation = stWork
                                        End If
                                        .Left = CInt(CtrlArrange_Config(i).M90_yobi5)
                                        .Top = CInt(CtrlArrange_Config(i).M90_yobi6)
                                        .Width = CInt(CtrlArrange_Config(i).M90_yobi7)
                                        .Height = CInt(CtrlArrange_Config(i).M90_yobi8)
                                        stWork = CtrlArrange_Config(i).M90_yobi12.Trim '背景色
                                        If stWork <> "" Then
                                            .BackColor = ColorTranslator.FromHtml(stWork)
                                        End If
                                        ' Enabled is turned off when yobi16 is "FALSE" in any case
                                        ' or exactly "0". CtrlArrange_Set derives its Enabled
                                        ' entry from the same two values.
                                        Select Case CtrlArrange_Config(i).M90_yobi16.Trim.ToUpper '使用可否
                                            Case "FALSE", "0"
                                                .Enabled = False
                                        End Select

                                        AddHandler .MouseDown, AddressOf Ctrl_MouseDown
                                        AddHandler .MouseMove, AddressOf Ctrl_MouseMove
                                        AddHandler .MouseUp, AddressOf Ctrl_MouseUp

                                        TabControl1.TabPages(tabNumber - 1).Controls.Add(picPicture)

                                        nChk += 1

                                        Call CtrlArrange_Set(CType(TabControl1.TabPages(tabNumber - 1).Controls(TabControl1.TabPages(tabNumber - 1).Controls.Count - 1), Control), CtrlArrange_Config(i))
                                    End With
                                Case "WEBBROWSER"
                                    ' A WEBBROWSER row is drawn as an empty bordered Label in
                                    ' system colours. Only its name, position and size come from
                                    ' the row.
                                    lblWeb = New Label
                                    With lblWeb
                                        .BorderStyle = BorderStyle.FixedSingle
                                        .Name = CtrlArrange_Config(i).M90_yobi3
                                        .Left = CInt(CtrlArrange_Config(i).M90_yobi5)
                                        .Top = CInt(CtrlArrange_Config(i).M90_yobi6)
                                        .Width = CInt(CtrlArrange_Config(i).M90_yobi7)
                                        .Height = CInt(CtrlArrange_Config(i).M90_yobi8)
                                        .ForeColor = SystemColors.ControlText
                                        .BackColor = SystemColors.Control

                                        AddHandler .MouseDown, AddressOf Ctrl_MouseDown
                                        AddHandler .MouseMove, AddressOf Ctrl_MouseMove
                                        AddHandler .MouseUp, AddressOf Ctrl_MouseUp

                                        TabControl1.TabPages(tabNumber - 1).Controls.Add(lblWeb)

                                        nChk += 1

                                        Call CtrlArrange_Set(CType(TabControl1.TabPages(tabNumber - 1).Controls(TabControl1.TabPages(tabNumber - 1).Controls.Count - 1), Control), CtrlArrange_Config(i))
                                    End With
                                Case "BUTTON"
                                    ' A BUTTON row is drawn as a centred, bordered Label.
                                    lblButton = New Label
                                    With lblButton
                                        ' System colours are applied first and then replaced by
                                        ' yobi11 or yobi12 when those are filled, so this order
                                        ' must stay.
                                        .BorderStyle = BorderStyle.FixedSingle
                                        .TextAlign = ContentAlignment.MiddleCenter
                                        .ForeColor = SystemColors.ControlText
                                        .BackColor = SystemColors.Control
                                        .Name = CtrlArrange_Config(i).M90_yobi3
                                        .Text = CtrlArrange_Config(i).M90_yobi4
                                        .Left = CInt(CtrlArrange_Config(i).M90_yobi5)
                                        .Top = CInt(CtrlArrange_Config(i).M90_yobi6)
                                        .Width = CInt(CtrlArrange_Config(i).M90_yobi7)
                                        .Height = CInt(CtrlArrange_Config(i).M90_yobi8)
                                        stWork = CtrlArrange_Config(i).M90_yobi11.Trim '文字色
                                        If stWork <> "" Then
                                            .ForeColor = ColorTranslator.FromHtml(stWork)
                                        End If
                                        stWork = CtrlArrange_Config(i).M90_yobi12.Trim '背景色
                                        If stWork <> "" Then
                                            .BackColor = ColorTranslator.FromHtml(stWork)
                                        End If
                                        stWork = CtrlArrange_Config(i).M90_yobi13.Trim
                                        stFontName = If(stWork <> "", stWork, DEFAULT_FONT_NAME)
                                        stWork = CtrlArrange_Config(i).M90_yobi14.Trim
                                        nFontSize = If(IsNumeric(stWork) AndAlso Val(stWork) > 0, CSng(stWork), DEFAULT_FONT_SIZE)
                                        .Font = New Font(stFontName, nFontSize, FontStyle.Regular)
                                        Select Case CtrlArrange_Config(i).M90_yobi16.Trim.ToUpper '使用可否
                                            Case "FALSE", "0"
                                        End Select

                                        stWork = CtrlArrange_Config(i).M90_yobi23.Trim
                                        If IsNumeric(stWork) Then
                                            .TabIndex = CInt(CtrlArrange_Config(i).M90_yobi23)
                                        Else
                                            .TabIndex = nTab
                                            nTab += 1
                                        End If

                                        AddHandler .MouseDown, AddressOf Ctrl_MouseDown
                                        AddHandler .MouseMove, AddressOf Ctrl_MouseMove
                                        AddHandler .MouseUp, AddressOf Ctrl_MouseUp

                                        TabControl1.TabPages(tabNumber - 1).Controls.Add(lblButton)

                                        nChk += 1

                                        Call CtrlArrange_Set(CType(TabControl1.TabPages(tabNumber - 1).Controls(TabControl1.TabPages(tabNumber - 1).Controls.Count - 1), Control), CtrlArrange_Config(i))

                                        ' Only buttons can register a file-search link; the entry
                                        ' goes into ht_File under the button's name with yobi22 as
                                        ' its data.
                                        stWork = CtrlArrange_Config(i).M90_yobi21.Trim.ToUpper
                                        Select Case stWork
                                            Case "連携:FILESEARCH"
                                                If ht_File.Contains(.Name) = False Then
                                                    ht_File.Add(.Name, CtrlArrange_Config(i).M90_yobi22)
                                                End If
                                        End Select
                                    End With
                                ' A row with a blank type is skipped without a message, is not
                                ' counted in nChk and is not recorded in CtrlArrange.
                                Case ""
                                ' An unknown type shows an information message naming the row and
                                ' its type, then the loop continues; the row is neither placed nor
                                ' recorded.
                                Case Else
                                    MessageBox.Show("未対応のコントロールです。マスタ設定を確認して下さい。" & vbNewLine & stConfname & "(" & CtrlArrange_Config(i).M90_number & ") 種別:" & CtrlArrange_Config(i).M90_yobi2, "入力画面作成", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End Select
                        End If
                    End With
                End If
            Next
            ' If no rows for this tab produced a control, the caption taken from row 0 is cleared.
            ' The page and its CtrlArrange entry stay in place.
            If nChk = 0 Then
                .Text = "" 'タブ非表示
            End If
        End With

        ' Without this exit, a normal run would fall through into the error message.
        Exit Sub
' The handler reports the last row described in stMsg together with the error text, then the
' method ends; controls added before the failure stay on the page and in CtrlArrange.
Err_Control_LoadTab:
        MessageBox.Show("入力画面作成中にエラーが発生しました。マスタ設定を確認して下さい。" & vbNewLine & stMsg & vbNewLine & Err.Description, Err.Source, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    ''' <summary>
    ''' Appends one entry to CtrlArrange that pairs a control with a copy of its config fields. The
    ''' numeric fields are parsed with Val, so non-numeric text becomes 0 instead of raising an
    ''' error.
    ''' </summary>
    Private Sub CtrlArrange_Set(ByRef targetCtrl As Control, ByRef cnfData As ClassConfig.TYPE_Config)
        'CtrlArrange配列に1行追加
        '   targetCtrl...配列にセットする コントロールを指定
        '   cnfData...対応する設定データの配列
        On Error GoTo Err_CtrlArrange_Set

        ' ReDim Preserve with upper bound CtrlArrangeCnt grows the array to CtrlArrangeCnt + 1
        ' elements and keeps the existing entries. The new slot is at index CtrlArrangeCnt.
        ReDim Preserve CtrlArrange(CtrlArrangeCnt)
        ' The slot is cleared before filling, so nothing left from an earlier failed attempt at
        ' this index is kept.
        With CtrlArrange(CtrlArrangeCnt)
            '初期化
            .Clear()
            '対象コントロール以外の設定
            .TabNo = CInt(Val(cnfData.M90_configname.Replace(R_ProcName, "")))
            ' Storing the control here lets later code reach each placed control through its
            ' CtrlArrange entry.
            .Ctrl = targetCtrl
            ' Unlike the Val-based fields, Convert.ToInt32 and Convert.ToInt64 raise an error on
            ' unreadable text, which sends the call to the handler.
            .Number = Convert.ToInt32(cnfData.M90_number)
            .FieldName = cnfData.M90_value
            .Remarks = cnfData.M90_remarks
            .Line = Convert.ToInt64(cnfData.M90_line)
            '共通中項目の取得
            .DelFlg = cnfData.M90_yobi1
            .CtrlType = cnfData.M90_yobi2
            ' The page entry, with number 0, gets a made-up name, such as "(Tab3)" for tab 3,
            ' because the page row has no control name of its own.
            .CtrlName = If(.Number = 0, "(Tab" & .TabNo & ")", cnfData.M90_yobi3)
            '中項目の取得
            .CtrlText = cnfData.M90_yobi4
            ' Val reads the leading number: "120px" gives 120 and "" gives 0. The control itself
            ' was sized with CInt, which would have failed on such text.
            .CtrlLeft = CInt(Val(cnfData.M90_yobi5))
            .CtrlTop = CInt(Val(cnfData.M90_yobi6))
            .CtrlWidth = CInt(Val(cnfData.M90_yobi7))
            .CtrlHeight = CInt(Val(cnfData.M90_yobi8))
            .MaxLength = CInt(Val(cnfData.M90_yobi9))
            .TextFormat = cnfData.M90_yobi10
            .ForeColor = cnfData.M90_yobi11
            .BackColor = cnfData.M90_yobi12
            .FontName = cnfData.M90_yobi13
            ' A blank or invalid size is stored here as 0, whereas the placed control used
            ' DEFAULT_FONT_SIZE for the same row.
            .FontSize = CSng(Val(cnfData.M90_yobi14))
            .FontOther = cnfData.M90_yobi15
            ' Enabled is False only for "FALSE" in any case or exactly "0"; every other value,
            ' including blank, counts as enabled.
            .Enabled = If(cnfData.M90_yobi16.ToUpper = "FALSE" OrElse cnfData.M90_yobi16 = "0", False, True)
            .Other1 = cnfData.M90_yobi17
            .Other2 = cnfData.M90_yobi18
            .Other3 = cnfData.M90_yobi19
            .Other4 = cnfData.M90_yobi20
            .RelationName = cnfData.M90_yobi21
            .RelationData = cnfData.M90_yobi22
            .TabIndex = CInt(Val(cnfData.M90_yobi23))

            ' Every entry made while building the screen is marked with the status "Load".
            .Status = "Load"
            .Config = cnfData
            ' The count is raised only after every field has been set, so a failure partway
            ' through leaves CtrlArrangeCnt unchanged and the next call reuses the same slot.
            CtrlArrangeCnt += 1
        End With

        Exit Sub
' The message names the config row by its config name and number; the entry is left uncounted.
Err_CtrlArrange_Set:
        MessageBox.Show("入力画面作成中にエラーが発生しました。マスタ設定を確認して下さい。" & vbNewLine & cnfData.M90_configname & "(" & cnfData.M90_number & ")" & vbNewLine & Err.Description, Err.Source, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    ''' <summary>
    ''' Counts the CtrlArrange entries recorded for one tab, including the page's own entry, since
    ''' Control_LoadTab records the page as well.
    ''' </summary>
    Private Function Control_Count(ByVal tabIndex As Integer) As Integer
        '指定されたタブに属するコントロールの数を返す
        '   tabIndex:タブのインデックス（タブ番号-1）
        Dim tabNo As Integer = tabIndex + 1
        Dim i As Integer

        ' For tabIndex 0 (tab 1), a page with four placed controls gives 5: one page entry plus
        ' four controls. An empty array gives 0.
        Dim ctrlcnt As Integer
        ctrlcnt = 0
        ' Only the first CtrlArrangeCnt elements are scanned, which are the fully recorded
        ' entries.
        For i = 0 To CtrlArrangeCnt - 1
            If CtrlArrange(i).TabNo = tabNo Then
                ctrlcnt += 1
            End If
        Next i

        Return ctrlcnt
    End Function


End Class
