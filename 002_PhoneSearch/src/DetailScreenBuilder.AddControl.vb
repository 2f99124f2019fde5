' Adds a new control to the page of the selected tab and records it in the CtrlArrange layout
' array. Control_Add fills one CtrlArrange_Type entry for the requested kind. In default mode the
' entry is centred on BaseTabPage; in "Ref" mode it copies the entry at CtrlTargetIndex, shifted
' 10 pixels right and down. It then builds a WinForms control from that entry, hooks the form's
' Ctrl_MouseDown, Ctrl_MouseMove and Ctrl_MouseUp handlers, and appends the entry at index
' CtrlArrangeCnt. GetNewCtrlName supplies a name that no entry uses, and GetNewCtrlNumber supplies
' the per-tab Number, Line and TabIndex values. The new name is then added to CmbControls and
' passed to GridProperty_Disp, so the array, the page's Controls collection and the combo list
' grow together.
Partial Public Class DetailScreenBuilder
    Inherits Form

    '=============================================================================
    'コントロールの追加
    '=============================================================================
    Private Sub Control_Add(ctrlType As String, Optional mode As String = "", Optional refIndex As Integer = -1)

        ' Control_Add takes a case-insensitive kind name (Label, TextBox, CheckBox, ComboBox,
        ' PictureBox, WebBrowser or Button) and an optional mode, where "Ref" clones
        ' CtrlArrange(CtrlTargetIndex). The selected tab must first have a positive Control_Count.
        ' Otherwise the user is told that the tab needs initialising in the master settings, and
        ' nothing is created or recorded.
        If Control_Count(TabControl1.SelectedIndex) < 1 Then
            MessageBox.Show("このページに追加するにはマスタ設定でタブの初期化とLineの範囲変更が必要です。", "コントロール追加",
            MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ' TabControl1.SelectedIndex is zero-based, but TabNo is one-based. The first tab gives
        ' TabNo 1, which is stored in the entry and also becomes part of generated names such as
        ' "Lbl1".
        Dim TabNo As Integer = 1 + TabControl1.SelectedIndex

        ' One working entry is filled per call. On success it becomes the element appended to
        ' CtrlArrange.
        Dim WkCtrlArrange_Type As New CtrlArrange_Type()

        ' Any exception in the Try, such as an unknown colour name, an unknown font or an
        ' out-of-range CtrlTargetIndex, lands in the Catch below. Those steps run before
        ' Controls.Add and the ReDim, so such a failure leaves the page, CtrlArrange and
        ' CtrlArrangeCnt unchanged.
        Try
            ' ToUpper makes the match case-insensitive, so "label", "Label" and "LABEL" all pick
            ' the first branch.
            Select Case ctrlType.ToUpper()
                Case "LABEL"
                    Dim NewControl As Label = New Label()

                    WkCtrlArrange_Type.Clear()
                    WkCtrlArrange_Type.TabNo = TabNo
                    ' GetNewCtrlNumber receives the tab and the field name as a string via NameOf
                    ' ("Number", "Line" or "TabIndex"), so one helper serves all three per-tab
                    ' counters.
                    WkCtrlArrange_Type.Number = GetNewCtrlNumber(TabNo, NameOf(WkCtrlArrange_Type.Number))
                    WkCtrlArrange_Type.Line = GetNewCtrlNumber(TabNo, NameOf(WkCtrlArrange_Type.Line))
                    WkCtrlArrange_Type.TabIndex = 0   ' 0は非表示
                    WkCtrlArrange_Type.CtrlType = "Label"
                    ' The base name joins a type prefix and the tab number. On tab 2 the first
                    ' free label name is therefore "Lbl201" ("Lbl2" plus suffix "01"); see
                    ' GetNewCtrlName.
                    WkCtrlArrange_Type.CtrlName = GetNewCtrlName("Lbl" & TabNo)
                    WkCtrlArrange_Type.Ctrl = NewControl

                    ' Ref mode copies the source entry's text, size, colours and font, and moves
                    ' the copy 10 pixels right and down so it does not cover its source exactly.
                    ' For example, a source at Left 100, Top 50 yields a copy at 110, 60.
                    ' CtrlTargetIndex must point at a valid entry.
                    If mode = "Ref" Then
                        With CtrlArrange(CtrlTargetIndex)
                            WkCtrlArrange_Type.CtrlText = .CtrlText
                            WkCtrlArrange_Type.CtrlWidth = .CtrlWidth
                            WkCtrlArrange_Type.CtrlHeight = .CtrlHeight
                            WkCtrlArrange_Type.CtrlLeft = .CtrlLeft + 10
                            WkCtrlArrange_Type.CtrlTop = .CtrlTop + 10
                            ' Blank colour and font fields in the source fall back to the label
                            ' defaults. This means FromHtml and New Font below always receive a
                            ' colour name, a font name and a size other than zero in this branch.
                            WkCtrlArrange_Type.ForeColor = If(.ForeColor.Trim() = "", "Black", .ForeColor)
                            WkCtrlArrange_Type.BackColor = If(.BackColor.Trim() = "", "LightYellow", .BackColor)
                            WkCtrlArrange_Type.FontName = If(.FontName.Trim() = "", DEFAULT_FONT_NAME, .FontName)
                            ' A stored size of 0 is replaced with DEFAULT_FONT_SIZE, because New
                            ' Font rejects a zero size and would send the add into the Catch.
                            WkCtrlArrange_Type.FontSize = If(.FontSize = 0, DEFAULT_FONT_SIZE, .FontSize)
                        End With
                    Else
                        ' A fresh label shows its own generated name as text, so it is visible and
                        ' identifiable on the page before the user edits it.
                        WkCtrlArrange_Type.CtrlText = WkCtrlArrange_Type.CtrlName
                        WkCtrlArrange_Type.CtrlWidth = 145
                        WkCtrlArrange_Type.CtrlHeight = 23
                        ' Centres the control in BaseTabPage's client area. With a 600 by 400 page
                        ' and the 145 by 23 default, Left = 300 - 72.5 = 227.5 and Top = 200 -
                        ' 11.5 = 188.5. Because / yields a Double, the control's Integer Left and
                        ' Top become 228 and 188, since VB rounds halves to the even integer.
                        WkCtrlArrange_Type.CtrlLeft = BaseTabPage.ClientRectangle.Width / 2 - WkCtrlArrange_Type.CtrlWidth / 2
                        WkCtrlArrange_Type.CtrlTop = BaseTabPage.ClientRectangle.Height / 2 - WkCtrlArrange_Type.CtrlHeight / 2
                        WkCtrlArrange_Type.ForeColor = "Black"
                        WkCtrlArrange_Type.BackColor = "LightYellow"
                        WkCtrlArrange_Type.FontName = DEFAULT_FONT_NAME
                        WkCtrlArrange_Type.FontSize = DEFAULT_FONT_SIZE
                    End If
                    ' Each branch sets Status to "Add" after its style values are settled, so both
                    ' default and Ref entries carry it.
                    WkCtrlArrange_Type.Status = "Add"

                    ' The live control is configured only from the finished entry, so what appears
                    ' on the page matches what is stored in CtrlArrange.
                    NewControl.Name = WkCtrlArrange_Type.CtrlName
                    NewControl.Text = WkCtrlArrange_Type.CtrlText
                    NewControl.Width = WkCtrlArrange_Type.CtrlWidth
                    NewControl.Height = WkCtrlArrange_Type.CtrlHeight
                    NewControl.Left = WkCtrlArrange_Type.CtrlLeft
                    NewControl.Top = WkCtrlArrange_Type.CtrlTop
                    ' FromHtml accepts named colours such as "Black" and "LightYellow" as well as
                    ' #RRGGBB strings. An unknown name throws, and the Catch reports it.
                    NewControl.ForeColor = System.Drawing.ColorTranslator.FromHtml(WkCtrlArrange_Type.ForeColor)
                    NewControl.BackColor = System.Drawing.ColorTranslator.FromHtml(WkCtrlArrange_Type.BackColor)
                    NewControl.Font = New Font(WkCtrlArrange_Type.FontName, WkCtrlArrange_Type.FontSize, FontStyle.Regular)

                    ' Every branch hooks all three mouse events of the new control to the form's
                    ' shared Ctrl_MouseDown, Ctrl_MouseMove and Ctrl_MouseUp handlers, whatever
                    ' the control's kind.
                    AddHandler NewControl.MouseDown, AddressOf Ctrl_MouseDown
                    AddHandler NewControl.MouseMove, AddressOf Ctrl_MouseMove
                    AddHandler NewControl.MouseUp, AddressOf Ctrl_MouseUp

                    ' The control goes onto BaseTabPage, not the selected TabPage. BringToFront
                    ' puts it above existing controls, which matters when a Ref copy overlaps its
                    ' source everywhere except a 10-pixel margin.
                    BaseTabPage.Controls.Add(NewControl)
                    NewControl.BringToFront()
                    ' Appending keeps CtrlArrangeCnt equal to the number of used entries. With 5
                    ' entries (indexes 0 to 4), ReDim Preserve raises the upper bound to 5, the
                    ' new entry goes to index 5, and the count becomes 6. The array and the count
                    ' must change together, because GetNewCtrlName scans only indexes below
                    ' CtrlArrangeCnt.
                    ReDim Preserve CtrlArrange(CtrlArrangeCnt)
                    CtrlArrange(CtrlArrangeCnt) = WkCtrlArrange_Type
                    CtrlArrangeCnt += 1

                Case "TEXTBOX"
                    ' The TextBox kind is drawn as a bordered Label while CtrlType records
                    ' "TextBox". The page therefore shows its outline and text, and a Label cannot
                    ' be typed into.
                    Dim NewControl As Label = New Label()
                    NewControl.BorderStyle = BorderStyle.FixedSingle

                    WkCtrlArrange_Type.Clear()
                    WkCtrlArrange_Type.TabNo = TabNo
                    WkCtrlArrange_Type.Number = GetNewCtrlNumber(TabNo, NameOf(WkCtrlArrange_Type.Number))
                    WkCtrlArrange_Type.Line = GetNewCtrlNumber(TabNo, NameOf(WkCtrlArrange_Type.Line))
                    ' Label and PictureBox keep TabIndex 0, but this kind draws its own TabIndex
                    ' from GetNewCtrlNumber.
                    WkCtrlArrange_Type.TabIndex = GetNewCtrlNumber(TabNo, NameOf(WkCtrlArrange_Type.TabIndex))
                    WkCtrlArrange_Type.CtrlType = "TextBox"
                    WkCtrlArrange_Type.CtrlName = GetNewCtrlName("Txt" & TabNo)
                    WkCtrlArrange_Type.Ctrl = NewControl

                    If mode = "Ref" Then
                        With CtrlArrange(CtrlTargetIndex)
                            WkCtrlArrange_Type.CtrlText = .CtrlText
                            WkCtrlArrange_Type.CtrlWidth = .CtrlWidth
                            WkCtrlArrange_Type.CtrlHeight = .CtrlHeight
                            WkCtrlArrange_Type.CtrlLeft = .CtrlLeft + 10
                            WkCtrlArrange_Type.CtrlTop = .CtrlTop + 10
                            WkCtrlArrange_Type.ForeColor = If(.ForeColor.Trim() = "", "Black", .ForeColor)
                            ' Text boxes default to a white background rather than the label's
                            ' LightYellow, both when the source colour is blank and for a fresh
                            ' control.
                            WkCtrlArrange_Type.BackColor = If(.BackColor.Trim() = "", "White", .BackColor)
                            WkCtrlArrange_Type.FontName = If(.FontName.Trim() = "", DEFAULT_FONT_NAME, .FontName)
                            WkCtrlArrange_Type.FontSize = If(.FontSize = 0, DEFAULT_FONT_SIZE, .FontSize)
                        End With
                    Else
                        ' A fresh text box starts with empty text and is 200 pixels wide, so
                        ' centred on a 600-pixel page its Left is 300 - 100 = 200.
                        WkCtrlArrange_Type.CtrlText = ""
                        WkCtrlArrange_Type.CtrlWidth = 200
                        WkCtrlArrange_Type.CtrlHeight = 23
                        WkCtrlArrange_Type.CtrlLeft = BaseTabPage.ClientRectangle.Width / 2 - WkCtrlArrange_Type.CtrlWidth / 2
                        WkCtrlArrange_Type.CtrlTop = BaseTabPage.ClientRectangle.Height / 2 - WkCtrlArrange_Type.CtrlHeight / 2
                        WkCtrlArrange_Type.ForeColor = "Black"
                        WkCtrlArrange_Type.BackColor = "White"
                        WkCtrlArrange_Type.FontName = DEFAULT_FONT_NAME
                        WkCtrlArrange_Type.FontSize = DEFAULT_FONT_SIZE
                    End If
                    WkCtrlArrange_Type.Status = "Add"

                    NewControl.Name = WkCtrlArrange_Type.CtrlName
                    NewControl.Text = WkCtrlArrange_Type.CtrlText
                    NewControl.Width = WkCtrlArrange_Type.CtrlWidth
                    NewControl.Height = WkCtrlArrange_Type.CtrlHeight
                    NewControl.Left = WkCtrlArrange_Type.CtrlLeft
                    NewControl.Top = WkCtrlArrange_Type.CtrlTop
                    NewControl.ForeColor = System.Drawing.ColorTranslator.FromHtml(WkCtrlArrange_Type.ForeColor)
                    NewControl.BackColor = System.Drawing.ColorTranslator.FromHtml(WkCtrlArrange_Type.BackColor)
                    NewControl.Font = New Font(WkCtrlArrange_Type.FontName, WkCtrlArrange_Type.FontSize, FontStyle.Regular)

                    AddHandler NewControl.MouseDown, AddressOf Ctrl_MouseDown
                    AddHandler NewControl.MouseMove, AddressOf Ctrl_MouseMove
                    AddHandler NewControl.MouseUp, AddressOf Ctrl_MouseUp

                    BaseTabPage.Controls.Add(NewControl)
                    NewControl.BringToFront()
                    ReDim Preserve CtrlArrange(CtrlArrangeCnt)
                    CtrlArrange(CtrlArrangeCnt) = WkCtrlArrange_Type
                    CtrlArrangeCnt += 1

                Case "CHECKBOX"
                    ' Unlike TextBox, WebBrowser and Button, the CheckBox kind is created as a
                    ' real CheckBox. Its caption therefore appears beside a tick box.
                    Dim NewControl As CheckBox = New CheckBox()

                    WkCtrlArrange_Type.Clear()
                    WkCtrlArrange_Type.TabNo = TabNo
                    WkCtrlArrange_Type.Number = GetNewCtrlNumber(TabNo, NameOf(WkCtrlArrange_Type.Number))
                    WkCtrlArrange_Type.Line = GetNewCtrlNumber(TabNo, NameOf(WkCtrlArrange_Type.Line))
                    ' Like TextBox, a check box takes its TabIndex from GetNewCtrlNumber instead
                    ' of 0.
                    WkCtrlArrange_Type.TabIndex = GetNewCtrlNumber(TabNo, NameOf(WkCtrlArrange_Type.TabIndex))
                    WkCtrlArrange_Type.CtrlType = "CheckBox"
                    WkCtrlArrange_Type.CtrlName = GetNewCtrlName("Chk" & TabNo)
                    WkCtrlArrange_Type.Ctrl = NewControl

                    If mode = "Ref" Then
                        With CtrlArrange(CtrlTargetIndex)
                            WkCtrlArrange_Type.CtrlText = .CtrlText
                            WkCtrlArrange_Type.CtrlWidth = .CtrlWidth
                            WkCtrlArrange_Type.CtrlHeight = .CtrlHeight
                            WkCtrlArrange_Type.CtrlLeft = .CtrlLeft + 10
                            WkCtrlArrange_Type.CtrlTop = .CtrlTop + 10
                            WkCtrlArrange_Type.ForeColor = If(.ForeColor.Trim() = "", "Black", .ForeColor)
                            ' Blank source background colours fall back to WhiteSmoke for check
                            ' boxes, matching the default used for a fresh one below.
                            WkCtrlArrange_Type.BackColor = If(.BackColor.Trim() = "", "WhiteSmoke", .BackColor)
                            WkCtrlArrange_Type.FontName = If(.FontName.Trim() = "", DEFAULT_FONT_NAME, .FontName)
                            WkCtrlArrange_Type.FontSize = If(.FontSize = 0, DEFAULT_FONT_SIZE, .FontSize)
                        End With
                    Else
                        ' A fresh check box uses its generated name as its caption, for example
                        ' "Chk101" on tab 1, so it can be told apart on the page.
                        WkCtrlArrange_Type.CtrlText = WkCtrlArrange_Type.CtrlName
                        WkCtrlArrange_Type.CtrlWidth = 145
                        WkCtrlArrange_Type.CtrlHeight = 23
                        WkCtrlArrange_Type.CtrlLeft = BaseTabPage.ClientRectangle.Width / 2 - WkCtrlArrange_Type.CtrlWidth / 2
                        WkCtrlArrange_Type.CtrlTop = BaseTabPage.ClientRectangle.Height / 2 - WkCtrlArrange_Type.CtrlHeight / 2
                        WkCtrlArrange_Type.ForeColor = "Black"
                        WkCtrlArrange_Type.BackColor = "WhiteSmoke"
                        WkCtrlArrange_Type.FontName = DEFAULT_FONT_NAME
                        WkCtrlArrange_Type.FontSize = DEFAULT_FONT_SIZE
                    End If
                    WkCtrlArrange_Type.Status = "Add"

                    NewControl.Name = WkCtrlArrange_Type.CtrlName
                    NewControl.Text = WkCtrlArrange_Type.CtrlText
                    NewControl.Width = WkCtrlArrange_Type.CtrlWidth
                    NewControl.Height = WkCtrlArrange_Type.CtrlHeight
                    NewControl.Left = WkCtrlArrange_Type.CtrlLeft
                    NewControl.Top = WkCtrlArrange_Type.CtrlTop
                    NewControl.ForeColor = System.Drawing.ColorTranslator.FromHtml(WkCtrlArrange_Type.ForeColor)
                    NewControl.BackColor = System.Drawing.ColorTranslator.FromHtml(WkCtrlArrange_Type.BackColor)
                    NewControl.Font = New Font(WkCtrlArrange_Type.FontName, WkCtrlArrange_Type.FontSize, FontStyle.Regular)

                    AddHandler NewControl.MouseDown, AddressOf Ctrl_MouseDown
                    AddHandler NewControl.MouseMove, AddressOf Ctrl_MouseMove
                    AddHandler NewControl.MouseUp, AddressOf Ctrl_MouseUp

                    BaseTabPage.Controls.Add(NewControl)
                    NewControl.BringToFront()
                    ReDim Preserve CtrlArrange(CtrlArrangeCnt)
                    CtrlArrange(CtrlArrangeCnt) = WkCtrlArrange_Type
                    CtrlArrangeCnt += 1

                Case "COMBOBOX"
                    ' The ComboBox kind is created as a real ComboBox. Its colours are stored in
                    ' the entry but never applied to the control.
                    Dim NewControl As ComboBox = New ComboBox()

                    WkCtrlArrange_Type.Clear()
                    WkCtrlArrange_Type.TabNo = TabNo
                    WkCtrlArrange_Type.Number = GetNewCtrlNumber(TabNo, NameOf(WkCtrlArrange_Type.Number))
                    WkCtrlArrange_Type.Line = GetNewCtrlNumber(TabNo, NameOf(WkCtrlArrange_Type.Line))
                    WkCtrlArrange_Type.TabIndex = GetNewCtrlNumber(TabNo, NameOf(WkCtrlArrange_Type.TabIndex))
                    WkCtrlArrange_Type.CtrlType = "ComboBox"
                    WkCtrlArrange_Type.CtrlName = GetNewCtrlName("Cmb" & TabNo)
                    WkCtrlArrange_Type.Ctrl = NewControl

                    If mode = "Ref" Then
                        With CtrlArrange(CtrlTargetIndex)
                            WkCtrlArrange_Type.CtrlText = .CtrlText
                            WkCtrlArrange_Type.CtrlWidth = .CtrlWidth
                            WkCtrlArrange_Type.CtrlHeight = .CtrlHeight
                            WkCtrlArrange_Type.CtrlLeft = .CtrlLeft + 10
                            WkCtrlArrange_Type.CtrlTop = .CtrlTop + 10
                            ' For this kind the colours are copied verbatim, blank values
                            ' included, with no fallback. They reach only the stored entry,
                            ' because this branch sets no colour on the ComboBox.
                            WkCtrlArrange_Type.ForeColor = .ForeColor
                            WkCtrlArrange_Type.BackColor = .BackColor
                            WkCtrlArrange_Type.FontName = If(.FontName.Trim() = "", DEFAULT_FONT_NAME, .FontName)
                            WkCtrlArrange_Type.FontSize = If(.FontSize = 0, DEFAULT_FONT_SIZE, .FontSize)
                        End With
                    Else
                        WkCtrlArrange_Type.CtrlText = ""
                        WkCtrlArrange_Type.CtrlWidth = 120
                        WkCtrlArrange_Type.CtrlHeight = 23
                        WkCtrlArrange_Type.CtrlLeft = BaseTabPage.ClientRectangle.Width / 2 - WkCtrlArrange_Type.CtrlWidth / 2
                        WkCtrlArrange_Type.CtrlTop = BaseTabPage.ClientRectangle.Height / 2 - WkCtrlArrange_Type.CtrlHeight / 2
                        ' A fresh combo box stores blank colours. They never reach FromHtml, since
                        ' this branch makes no FromHtml call.
                        WkCtrlArrange_Type.ForeColor = ""
                        WkCtrlArrange_Type.BackColor = ""
                        WkCtrlArrange_Type.FontName = DEFAULT_FONT_NAME
                        WkCtrlArrange_Type.FontSize = DEFAULT_FONT_SIZE
                    End If
                    WkCtrlArrange_Type.Status = "Add"

                    NewControl.Name = WkCtrlArrange_Type.CtrlName
                    NewControl.Text = WkCtrlArrange_Type.CtrlText
                    NewControl.Width = WkCtrlArrange_Type.CtrlWidth
                    NewControl.Height = WkCtrlArrange_Type.CtrlHeight
                    NewControl.Left = WkCtrlArrange_Type.CtrlLeft
                    NewControl.Top = WkCtrlArrange_Type.CtrlTop
                    ' Font is the only style applied to the ComboBox. Its Text comes from the
                    ' entry and is empty in default mode.
                    NewControl.Font = New Font(WkCtrlArrange_Type.FontName, WkCtrlArrange_Type.FontSize, FontStyle.Regular)

                    AddHandler NewControl.MouseDown, AddressOf Ctrl_MouseDown
                    AddHandler NewControl.MouseMove, AddressOf Ctrl_MouseMove
                    AddHandler NewControl.MouseUp, AddressOf Ctrl_MouseUp

                    BaseTabPage.Controls.Add(NewControl)
                    NewControl.BringToFront()
                    ReDim Preserve CtrlArrange(CtrlArrangeCnt)
                    CtrlArrange(CtrlArrangeCnt) = WkCtrlArrange_Type
                    CtrlArrangeCnt += 1

                Case "PICTUREBOX"
                    ' Zoom scales any image later assigned so that it fits inside the box and
                    ' keeps its aspect ratio. The FixedSingle border outlines the area.
                    Dim NewControl As PictureBox = New PictureBox()
                    NewControl.SizeMode = PictureBoxSizeMode.Zoom
                    NewControl.BorderStyle = BorderStyle.FixedSingle

                    WkCtrlArrange_Type.Clear()
                    WkCtrlArrange_Type.TabNo = TabNo
                    WkCtrlArrange_Type.Number = GetNewCtrlNumber(TabNo, NameOf(WkCtrlArrange_Type.Number))
                    WkCtrlArrange_Type.Line = GetNewCtrlNumber(TabNo, NameOf(WkCtrlArrange_Type.Line))
                    WkCtrlArrange_Type.TabIndex = 0   ' 0は非表示
                    WkCtrlArrange_Type.CtrlType = "PictureBox"
                    WkCtrlArrange_Type.CtrlName = GetNewCtrlName("Pic" & TabNo)
                    WkCtrlArrange_Type.Ctrl = NewControl

                    If mode = "Ref" Then
                        ' The picture box copies colours verbatim like the combo box, but the
                        ' control below gets a fixed white background regardless.
                        With CtrlArrange(CtrlTargetIndex)
                            WkCtrlArrange_Type.CtrlText = .CtrlText
                            WkCtrlArrange_Type.CtrlWidth = .CtrlWidth
                            WkCtrlArrange_Type.CtrlHeight = .CtrlHeight
                            WkCtrlArrange_Type.CtrlLeft = .CtrlLeft + 10
                            WkCtrlArrange_Type.CtrlTop = .CtrlTop + 10
                            WkCtrlArrange_Type.ForeColor = .ForeColor
                            WkCtrlArrange_Type.BackColor = .BackColor
                            WkCtrlArrange_Type.FontName = If(.FontName.Trim() = "", DEFAULT_FONT_NAME, .FontName)
                            WkCtrlArrange_Type.FontSize = If(.FontSize = 0, DEFAULT_FONT_SIZE, .FontSize)
                        End With
                    Else
                        ' A fresh picture box is 120 by 120, so on a 600 by 400 page it lands at
                        ' Left 240 and Top 140.
                        WkCtrlArrange_Type.CtrlText = ""
                        WkCtrlArrange_Type.CtrlWidth = 120
                        WkCtrlArrange_Type.CtrlHeight = 120
                        WkCtrlArrange_Type.CtrlLeft = BaseTabPage.ClientRectangle.Width / 2 - WkCtrlArrange_Type.CtrlWidth / 2
                        WkCtrlArrange_Type.CtrlTop = BaseTabPage.ClientRectangle.Height / 2 - WkCtrlArrange_Type.CtrlHeight / 2
                        WkCtrlArrange_Type.ForeColor = ""
                        WkCtrlArrange_Type.BackColor = ""
                        WkCtrlArrange_Type.FontName = DEFAULT_FONT_NAME
                        WkCtrlArrange_Type.FontSize = DEFAULT_FONT_SIZE
                    End If
                    WkCtrlArrange_Type.Status = "Add"

                    ' No Text is assigned to the PictureBox, although CtrlText is copied in Ref
                    ' mode and stays in the entry.
                    NewControl.Name = WkCtrlArrange_Type.CtrlName
                    NewControl.Width = WkCtrlArrange_Type.CtrlWidth
                    NewControl.Height = WkCtrlArrange_Type.CtrlHeight
                    NewControl.Left = WkCtrlArrange_Type.CtrlLeft
                    NewControl.Top = WkCtrlArrange_Type.CtrlTop
                    NewControl.BackColor = Color.White   '大きさを確認するため白く表示。
                    NewControl.Font = New Font(WkCtrlArrange_Type.FontName, WkCtrlArrange_Type.FontSize, FontStyle.Regular)

                    AddHandler NewControl.MouseDown, AddressOf Ctrl_MouseDown
                    AddHandler NewControl.MouseMove, AddressOf Ctrl_MouseMove
                    AddHandler NewControl.MouseUp, AddressOf Ctrl_MouseUp

                    BaseTabPage.Controls.Add(NewControl)
                    NewControl.BringToFront()
                    ReDim Preserve CtrlArrange(CtrlArrangeCnt)
                    CtrlArrange(CtrlArrangeCnt) = WkCtrlArrange_Type
                    CtrlArrangeCnt += 1

                Case "WEBBROWSER"
                    ' The WebBrowser kind is laid out as a bordered Label with no text, so only
                    ' its area shows on the page. CtrlType records "WebBrowser".
                    Dim NewControl As Label = New Label()
                    NewControl.BorderStyle = BorderStyle.FixedSingle

                    WkCtrlArrange_Type.Clear()
                    WkCtrlArrange_Type.TabNo = TabNo
                    WkCtrlArrange_Type.Number = GetNewCtrlNumber(TabNo, NameOf(WkCtrlArrange_Type.Number))
                    WkCtrlArrange_Type.Line = GetNewCtrlNumber(TabNo, NameOf(WkCtrlArrange_Type.Line))
                    ' This kind also draws its own TabIndex from GetNewCtrlNumber, like TextBox,
                    ' CheckBox, ComboBox and Button.
                    WkCtrlArrange_Type.TabIndex = GetNewCtrlNumber(TabNo, NameOf(WkCtrlArrange_Type.TabIndex))
                    WkCtrlArrange_Type.CtrlType = "WebBrowser"
                    WkCtrlArrange_Type.CtrlName = GetNewCtrlName("Web" & TabNo)
                    WkCtrlArrange_Type.Ctrl = NewControl

                    If mode = "Ref" Then
                        With CtrlArrange(CtrlTargetIndex)
                            WkCtrlArrange_Type.CtrlText = .CtrlText
                            WkCtrlArrange_Type.CtrlWidth = .CtrlWidth
                            WkCtrlArrange_Type.CtrlHeight = .CtrlHeight
                            WkCtrlArrange_Type.CtrlLeft = .CtrlLeft + 10
                            WkCtrlArrange_Type.CtrlTop = .CtrlTop + 10
                            WkCtrlArrange_Type.ForeColor = .ForeColor
                            WkCtrlArrange_Type.BackColor = .BackColor
                            WkCtrlArrange_Type.FontName = If(.FontName.Trim() = "", DEFAULT_FONT_NAME, .FontName)
                            WkCtrlArrange_Type.FontSize = If(.FontSize = 0, DEFAULT_FONT_SIZE, .FontSize)
                        End With
                    Else
                        ' A fresh entry is 200 by 200 with blank colours. On a 600 by 400 page it
                        ' sits at Left 200, Top 100.
                        WkCtrlArrange_Type.CtrlText = ""
                        WkCtrlArrange_Type.CtrlWidth = 200
                        WkCtrlArrange_Type.CtrlHeight = 200
                        WkCtrlArrange_Type.CtrlLeft = BaseTabPage.ClientRectangle.Width / 2 - WkCtrlArrange_Type.CtrlWidth / 2
                        WkCtrlArrange_Type.CtrlTop = BaseTabPage.ClientRectangle.Height / 2 - WkCtrlArrange_Type.CtrlHeight / 2
                        WkCtrlArrange_Type.ForeColor = ""
                        WkCtrlArrange_Type.BackColor = ""
                        WkCtrlArrange_Type.FontName = DEFAULT_FONT_NAME
                        WkCtrlArrange_Type.FontSize = DEFAULT_FONT_SIZE
                    End If
                    WkCtrlArrange_Type.Status = "Add"

                    NewControl.Name = WkCtrlArrange_Type.CtrlName
                    NewControl.Width = WkCtrlArrange_Type.CtrlWidth
                    NewControl.Height = WkCtrlArrange_Type.CtrlHeight
                    NewControl.Left = WkCtrlArrange_Type.CtrlLeft
                    NewControl.Top = WkCtrlArrange_Type.CtrlTop
                    ' The page ignores the stored colours here. This Label always uses the system
                    ' control colours, whatever a Ref copy carries in its entry.
                    NewControl.ForeColor = SystemColors.ControlText
                    NewControl.BackColor = SystemColors.Control
                    NewControl.Font = New Font(WkCtrlArrange_Type.FontName, WkCtrlArrange_Type.FontSize, FontStyle.Regular)

                    AddHandler NewControl.MouseDown, AddressOf Ctrl_MouseDown
                    AddHandler NewControl.MouseMove, AddressOf Ctrl_MouseMove
                    AddHandler NewControl.MouseUp, AddressOf Ctrl_MouseUp

                    BaseTabPage.Controls.Add(NewControl)
                    NewControl.BringToFront()
                    ReDim Preserve CtrlArrange(CtrlArrangeCnt)
                    CtrlArrange(CtrlArrangeCnt) = WkCtrlArrange_Type
                    CtrlArrangeCnt += 1

                Case "BUTTON"
                    ' The Button kind is also drawn as a bordered Label, with CtrlType set to
                    ' "Button".
                    Dim NewControl As Label = New Label()
                    NewControl.BorderStyle = BorderStyle.FixedSingle
                    ' MiddleCenter centres the caption within the 50 by 23 default box.
                    NewControl.TextAlign = ContentAlignment.MiddleCenter

                    WkCtrlArrange_Type.Clear()
                    WkCtrlArrange_Type.TabNo = TabNo
                    WkCtrlArrange_Type.Number = GetNewCtrlNumber(TabNo, NameOf(WkCtrlArrange_Type.Number))
                    WkCtrlArrange_Type.Line = GetNewCtrlNumber(TabNo, NameOf(WkCtrlArrange_Type.Line))
                    WkCtrlArrange_Type.TabIndex = GetNewCtrlNumber(TabNo, NameOf(WkCtrlArrange_Type.TabIndex))
                    WkCtrlArrange_Type.CtrlType = "Button"
                    WkCtrlArrange_Type.CtrlName = GetNewCtrlName("Btn" & TabNo)
                    WkCtrlArrange_Type.Ctrl = NewControl

                    If mode = "Ref" Then
                        With CtrlArrange(CtrlTargetIndex)
                            WkCtrlArrange_Type.CtrlText = .CtrlText
                            WkCtrlArrange_Type.CtrlWidth = .CtrlWidth
                            WkCtrlArrange_Type.CtrlHeight = .CtrlHeight
                            WkCtrlArrange_Type.CtrlLeft = .CtrlLeft + 10
                            WkCtrlArrange_Type.CtrlTop = .CtrlTop + 10
                            WkCtrlArrange_Type.ForeColor = .ForeColor
                            WkCtrlArrange_Type.BackColor = .BackColor
                            WkCtrlArrange_Type.FontName = If(.FontName.Trim() = "", DEFAULT_FONT_NAME, .FontName)
                            WkCtrlArrange_Type.FontSize = If(.FontSize = 0, DEFAULT_FONT_SIZE, .FontSize)
                        End With
                    Else
                        ' A fresh button shows its generated name, such as "Btn101" on tab 1, and
                        ' is centred with Left = page width / 2 - 25.
                        WkCtrlArrange_Type.CtrlText = WkCtrlArrange_Type.CtrlName
                        WkCtrlArrange_Type.CtrlWidth = 50
                        WkCtrlArrange_Type.CtrlHeight = 23
                        WkCtrlArrange_Type.CtrlLeft = BaseTabPage.ClientRectangle.Width / 2 - WkCtrlArrange_Type.CtrlWidth / 2
                        WkCtrlArrange_Type.CtrlTop = BaseTabPage.ClientRectangle.Height / 2 - WkCtrlArrange_Type.CtrlHeight / 2
                        WkCtrlArrange_Type.ForeColor = ""
                        WkCtrlArrange_Type.BackColor = ""
                        WkCtrlArrange_Type.FontName = DEFAULT_FONT_NAME
                        WkCtrlArrange_Type.FontSize = DEFAULT_FONT_SIZE
                    End If
                    WkCtrlArrange_Type.Status = "Add"

                    NewControl.Name = WkCtrlArrange_Type.CtrlName
                    NewControl.Text = WkCtrlArrange_Type.CtrlText
                    NewControl.Width = WkCtrlArrange_Type.CtrlWidth
                    NewControl.Height = WkCtrlArrange_Type.CtrlHeight
                    NewControl.Left = WkCtrlArrange_Type.CtrlLeft
                    NewControl.Top = WkCtrlArrange_Type.CtrlTop
                    ' As with WebBrowser, stored colours are not applied. The Label uses the
                    ' system ControlText and Control colours.
                    NewControl.ForeColor = SystemColors.ControlText
                    NewControl.BackColor = SystemColors.Control
                    NewControl.Font = New Font(WkCtrlArrange_Type.FontName, WkCtrlArrange_Type.FontSize, FontStyle.Regular)

                    AddHandler NewControl.MouseDown, AddressOf Ctrl_MouseDown
                    AddHandler NewControl.MouseMove, AddressOf Ctrl_MouseMove
                    AddHandler NewControl.MouseUp, AddressOf Ctrl_MouseUp

                    BaseTabPage.Controls.Add(NewControl)
                    NewControl.BringToFront()
                    ReDim Preserve CtrlArrange(CtrlArrangeCnt)
                    CtrlArrange(CtrlArrangeCnt) = WkCtrlArrange_Type
                    CtrlArrangeCnt += 1

                ' An unrecognised kind returns here, before CmbControls and GridProperty_Disp, so
                ' nothing is added to the page, the array or the list.
                Case Else
                    '処理なし
                    Exit Sub
            End Select

            'CtrlListの更新
            CmbControls.Items.Add(WkCtrlArrange_Type.CtrlName)
            ' By the time GridProperty_Disp receives the new name, the entry is already in
            ' CtrlArrange and the control is already on BaseTabPage.
            GridProperty_Disp(WkCtrlArrange_Type.CtrlName)

        Catch ex As Exception
            ' The dialog shows ex.Source as its caption after a fixed message prefix. An exception
            ' from CmbControls or GridProperty_Disp comes after the append, so in that case the
            ' entry stays in CtrlArrange and on the page.
            MessageBox.Show("コントロールを追加できません。" & ex.Message, ex.Source,
            MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try

    End Sub

    '=============================================================================
    '新しいコントロール名を返す
    '=============================================================================
    Private Function GetNewCtrlName(ByVal baseName As String) As String
        ' GetNewCtrlName tries suffixes 1 to 999 in order. It returns the first candidate that
        ' matches no CtrlName at indexes 0 to CtrlArrangeCnt - 1, across all tabs. Each candidate
        ' costs a full scan, so the work grows with the number of names already taken.
        Dim newName As String
        Dim CreateOK As Boolean

        ' PadLeft(2, "0"c) gives at least two digits. From base "Lbl1", i = 1 makes "Lbl101", i =
        ' 10 makes "Lbl110", and i = 100 makes "Lbl1100" with no padding.
        For i As Integer = 1 To 999
            newName = baseName & CStr(i).PadLeft(2, "0"c)

            ' CreateOK starts True for each candidate and turns False at the first entry that
            ' already has that name.
            CreateOK = True

            ' Every tab's entries are scanned, so two spellings that coincide cannot both be
            ' issued. For example, tab 1 with suffix 101 and tab 11 with suffix 01 both spell
            ' "Lbl1101".
            For j As Integer = 0 To CtrlArrangeCnt - 1
                'もし既存のコントロールと重複する場合はFalse
                If CtrlArrange(j).CtrlName = newName Then
                    CreateOK = False
                    ' Exit For leaves only the inner scan; the outer loop then moves on to the
                    ' next suffix.
                    Exit For
                End If
            Next

            'すべてのコントロールと重複しない場合はOK
            If CreateOK Then Return newName

        Next
        ' When all 999 suffixes are taken, the bare base name, such as "Lbl1", is returned without
        ' being checked against existing names.
        Return baseName
    End Function

End Class
