' Edits the layout of a detail screen held in CtrlArrange, counted by CtrlArrangeCnt, where each
' entry pairs stored settings with a live Control, and entries whose Number is 0 stand for tab
' pages rather than placed controls. CmbControls lists one item per entry; choosing an item sets
' CtrlTargetIndex and CtrlTargetName, moves the selection handles through Control_Forcus and fills
' GridProperty with that entry's settings. The Control_Set methods push a new value onto the live
' control of the current target, so CtrlTargetIndex must already point at the right entry.
' Control_SetPropertyMulti can also spread a position or size over every index in SelectedCtrl,
' and Control_KeepInside clamps a control to the selected tab page.
Partial Public Class DetailScreenBuilder
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' コントロール位置補正
    ''' </summary>
    Private Sub Control_KeepInside(ByRef targetCtrl As Control, Optional ByVal mode As String = "Detail")

        ' Only the "Detail" mode acts; any other mode leaves the control where it is. Each edge is
        ' clamped so that at least half of the control stays inside the client area of the
        ' selected tab page.
        Select Case mode
            Case "Detail"
                ' The page is taken from SelectedIndex, so a tab page must be selected when this
                ' runs.
                Dim tabarea As Rectangle = Me.TabControl1.TabPages(Me.TabControl1.SelectedIndex).ClientRectangle
                ' Example: a 100-wide control at Left -80 is moved to -50, and on a 400-wide page
                ' a Left above 350 is pulled back to 350.
                If targetCtrl.Left < -1 * targetCtrl.Width / 2 Then
                    targetCtrl.Left = -1 * targetCtrl.Width / 2
                End If
                If targetCtrl.Left > tabarea.Width - targetCtrl.Width / 2 Then
                    targetCtrl.Left = tabarea.Width - targetCtrl.Width / 2
                End If
                If targetCtrl.Top < -1 * targetCtrl.Height / 2 Then
                    targetCtrl.Top = -1 * targetCtrl.Height / 2
                End If
                ' The test is made on Bottom but the correction goes through Top; both mean Top
                ' may be at most the page height less half the control height, e.g. 300 for a
                ' 100-high control on a 350-high page.
                If targetCtrl.Bottom > tabarea.Height + targetCtrl.Height / 2 Then
                    targetCtrl.Top = tabarea.Height - targetCtrl.Height / 2
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Shows the settings of the named control. When the name is already the combo's text, no
    ''' selection change would happen, so the grid is refilled directly; otherwise setting Text
    ''' selects the matching item and SelectedIndexChanged does the refill. An unknown name clears
    ''' the combo selection and empties the grid. Any exception is swallowed, leaving the grid as
    ''' far as it got.
    ''' </summary>
    Private Sub GridProperty_Disp(ByVal ctrlName As String)

        Try


            If CmbControls.Items.Contains(ctrlName) Then
                If CmbControls.Text = ctrlName Then
                    GridProperty_Disp(GetCtrlIndex(ctrlName), "")
                Else
                    CmbControls.Text = ctrlName
                End If
            Else
                CmbControls.SelectedIndex = -1
                GridProperty_Disp(0, "Clear")
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub GridProperty_Disp(ByVal index As Integer, Optional ByVal mode As String = "")
        ' Both "Init" and "Clear" end with 29 blank rows, one for each property row filled below;
        ' "Init" also sets the font and column colours. Only an empty mode goes on to fill the
        ' grid, and any other mode returns at once.
        Select Case mode
            Case "Init"
                GridProperty.Font = New Font("Meiryo UI", 10)

                GridProperty.Columns(0).DefaultCellStyle.BackColor = Color.WhiteSmoke
                GridProperty.Columns(PropColumn.value).DefaultCellStyle.BackColor = Color.White
                GridProperty.Rows.Clear()
                GridProperty.RowCount = 29
                Return
            Case "Clear"

                GridProperty.Rows.Clear()
                GridProperty.RowCount = 29
                Return
            Case ""
            Case Else
                Return
        End Select
        ' An index outside the arrangement leaves the grid untouched.
        If index < 0 OrElse index >= CtrlArrangeCnt Then
            Return
        End If
        ' The value column is made editable on each fill; single cells below are then locked and
        ' greyed where the entry must not be changed from the grid.
        Me.GridProperty.Columns(PropColumn.value).ReadOnly = False
        Me.GridProperty.Columns(PropColumn.value).DefaultCellStyle.ForeColor = Color.Black

        With Me.CtrlArrange(index)
            ' Labels go into column 0 by literal row number while values use PropRow members, so
            ' each PropRow value must match the row of its label.
            Me.GridProperty.Item(0, 0).Value = "タブ番号"
            Me.GridProperty.Item(PropColumn.value, 0).Value = CStr(.TabNo)
            Me.GridProperty.Item(PropColumn.value, 0).ReadOnly = True
            Me.GridProperty.Item(PropColumn.value, 0).Style.ForeColor = Color.Gray

            Me.GridProperty.Item(0, 1).Value = "連番 (number)"
            Me.GridProperty.Item(PropColumn.value, PropRow.Number).Value = CStr(.Number)
            ' Number 0 marks a tab entry, whose sequence number is fixed; the same test below
            ' chooses the title and tab-name labels.
            If .Number = 0 Then
                Me.GridProperty.Item(PropColumn.value, PropRow.Number).ReadOnly = True
                Me.GridProperty.Item(PropColumn.value, PropRow.Number).Style.ForeColor = Color.Gray
            Else
                Me.GridProperty.Item(PropColumn.value, PropRow.Number).Style.ForeColor = Color.Black

            End If


            If .Number = 0 Then
                Me.GridProperty.Item(0, 2).Value = "タイトル (value)"
                Me.GridProperty.Item(PropColumn.value, PropRow.FieldName).Value = .FieldName
            Else
                Me.GridProperty.Item(0, 2).Value = "フィールド (value)"
                Me.GridProperty.Item(PropColumn.value, PropRow.FieldName).Value = .FieldName
            End If
            Me.GridProperty.Item(0, 3).Value = "説明 (remarks)"
            Me.GridProperty.Item(PropColumn.value, PropRow.Remarks).Value = .Remarks
            Me.GridProperty.Item(0, 4).Value = "行番号 (line)"
            Me.GridProperty.Item(PropColumn.value, PropRow.Line).Value = CStr(.Line)
            Me.GridProperty.Item(0, 5).Value = "削除Flg (yobi1)"
            Me.GridProperty.Item(PropColumn.value, PropRow.DelFlg).Value = .DelFlg
            Me.GridProperty.Item(0, 6).Value = "種別 (yobi2)"
            Me.GridProperty.Item(PropColumn.value, 6).Value = .CtrlType
            Me.GridProperty.Item(PropColumn.value, 6).ReadOnly = True
            Me.GridProperty.Item(PropColumn.value, 6).Style.ForeColor = Color.Gray

            ' GridPropertyTargetName keeps the name of the entry the grid was filled for.
            Me.GridProperty.Item(PropColumn.value, PropRow.CtrlName).Value = .CtrlName
            Me.GridPropertyTargetName = .CtrlName

            If .Number = 0 Then
                Me.GridProperty.Item(0, 7).Value = "タブ名"
                Me.GridProperty.Item(PropColumn.value, PropRow.CtrlName).ReadOnly = True
                Me.GridProperty.Item(PropColumn.value, PropRow.CtrlName).Style.ForeColor = Color.Gray
            Else
                Me.GridProperty.Item(0, 7).Value = "Name (yobi3)"
                Me.GridProperty.Item(PropColumn.value, PropRow.CtrlName).Style.ForeColor = Color.Black

            End If
            Me.GridProperty.Item(0, 8).Value = "Text (yobi4)"
            Me.GridProperty.Item(PropColumn.value, PropRow.CtrlText).Value = .CtrlText


            Me.GridProperty.Item(0, 9).Value = "Left (yobi5)"
            ' A zero is shown as an empty cell rather than "0", here and in the other numeric
            ' rows.
            Me.GridProperty.Item(PropColumn.value, PropRow.Left).Value = If(.CtrlLeft = 0, "", CStr(.CtrlLeft))
            Me.GridProperty.Item(0, 10).Value = "Top (yobi6)"
            Me.GridProperty.Item(PropColumn.value, PropRow.Top).Value = If(.CtrlTop = 0, "", CStr(.CtrlTop))
            Me.GridProperty.Item(0, 11).Value = "Width (yobi7)"
            Me.GridProperty.Item(PropColumn.value, PropRow.Width).Value = If(.CtrlWidth = 0, "", CStr(.CtrlWidth))
            Me.GridProperty.Item(0, 12).Value = "Height (yobi8)"
            Me.GridProperty.Item(PropColumn.value, PropRow.Height).Value = If(.CtrlHeight = 0, "", CStr(.CtrlHeight))
            Me.GridProperty.Item(0, 13).Value = "MaxLength (yobi9)"
            Me.GridProperty.Item(PropColumn.value, PropRow.MaxLength).Value = If(.MaxLength = 0, "", CStr(.MaxLength))
            Me.GridProperty.Item(0, 14).Value = "書式 (yobi10)"
            Me.GridProperty.Item(PropColumn.value, PropRow.TextFormat).Value = .TextFormat
            Me.GridProperty.Item(0, 15).Value = "ForeColor (yobi11)"
            Me.GridProperty.Item(PropColumn.value, PropRow.ForeColor).Value = .ForeColor
            Me.GridProperty.Item(0, 16).Value = "BackColor (yobi12)"
            Me.GridProperty.Item(PropColumn.value, PropRow.BackColor).Value = .BackColor
            Me.GridProperty.Item(0, 17).Value = "FontName (yobi13)"
            Me.GridProperty.Item(PropColumn.value, PropRow.FontName).Value = .FontName
            Me.GridProperty.Item(0, 18).Value = "FontSize (yobi14)"
            Me.GridProperty.Item(PropColumn.value, PropRow.FontSize).Value = If(.FontSize = 0, "", CStr(.FontSize))
            Me.GridProperty.Item(0, 19).Value = "Font詳細 (yobi15)"
            Me.GridProperty.Item(PropColumn.value, PropRow.FontOther).Value = .FontOther

            Me.GridProperty.Item(0, 20).Value = "Enabled (yobi16)"
            ' Enabled is written as the text "True" or "False".
            Me.GridProperty.Item(PropColumn.value, PropRow.Enabled).Value = If(.Enabled, "True", "False")

            Me.GridProperty.Item(0, 21).Value = "個別設定1 (yobi17)"
            Me.GridProperty.Item(PropColumn.value, PropRow.Other1).Value = .Other1
            Me.GridProperty.Item(0, 22).Value = "個別設定2 (yobi18)"
            Me.GridProperty.Item(PropColumn.value, PropRow.Other2).Value = .Other2
            Me.GridProperty.Item(0, 23).Value = "個別設定3 (yobi19)"
            Me.GridProperty.Item(PropColumn.value, PropRow.Other3).Value = .Other3
            Me.GridProperty.Item(0, 24).Value = "属性 (yobi20)"
            Me.GridProperty.Item(PropColumn.value, PropRow.Other4).Value = .Other4

            Me.GridProperty.Item(0, 25).Value = "関連設定名 (yobi21)"
            Me.GridProperty.Item(PropColumn.value, PropRow.RelationName).Value = .RelationName
            Me.GridProperty.Item(0, 26).Value = "関連設定ﾃﾞｰﾀ (yobi22)"
            Me.GridProperty.Item(PropColumn.value, PropRow.RelationData).Value = .RelationData


            Me.GridProperty.Item(0, 27).Value = "TabIndex (yobi23)"
            Me.GridProperty.Item(PropColumn.value, PropRow.TabIndex).Value = If(.TabIndex = 0, "", CStr(.TabIndex))

            Me.GridProperty.Item(0, 28).Value = "ｺﾝﾄﾛｰﾙ編集状態"
            ' The edit status of the entry is shown for reference only and is locked.
            Me.GridProperty.Item(PropColumn.value, 28).Value = .Status
            Me.GridProperty.Item(PropColumn.value, 28).ReadOnly = True
            Me.GridProperty.Item(PropColumn.value, 28).Style.ForeColor = Color.Gray


        End With

    End Sub

    ''' <summary>
    ''' Rebuilds the combo with one item per arrangement entry in array order, so item position
    ''' follows the CtrlArrange index. Tab entries appear as "(Tab" plus TabNo plus ")", e.g.
    ''' "(Tab2)", and other entries by CtrlName. Modes other than "Init" do nothing.
    ''' </summary>
    Private Sub CmbControls_Init(Optional ByVal mode As String = "Init")
        Select Case mode
            Case "Init"
                ' With CtrlArrangeCnt of 0 the loop never runs and the single empty string becomes
                ' the only item.
                Dim lb As String() = {""}
                Dim j As Integer = 0
                For i As Integer = 0 To CtrlArrangeCnt - 1
                    ' The array grows by one element each pass, so j always equals i.
                    ReDim Preserve lb(j)
                    If Me.CtrlArrange(i).Number = 0 Then
                        lb(j) = "(Tab" & Me.CtrlArrange(i).TabNo & ")"
                    Else
                        lb(j) = Me.CtrlArrange(i).CtrlName
                    End If
                    j += 1
                Next
                Me.CmbControls.Items.Clear()
                Me.CmbControls.Items.AddRange(lb)
        End Select
    End Sub
    Private Sub CmbControls_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmbControls.SelectedIndexChanged
        ' The index is found from the combo text, and the target index and name are set before the
        ' handles and grid are updated, so later edits apply to this entry.
        CtrlTargetIndex = GetCtrlIndex(CmbControls.Text)
        CtrlTargetName = CtrlArrange(CtrlTargetIndex).CtrlName
        Control_Forcus(CmbControls.Text)
        GridProperty_Disp(CtrlTargetIndex, "")
    End Sub
    ''' <summary>
    ''' Keeps the combo in step with a renamed or deleted control. Rename replaces only the first
    ''' item whose text equals ctrlName with ctrlName2; Delete removes the item equal to ctrlName.
    ''' Any other mode changes nothing.
    ''' </summary>
    Private Sub CmbControls_ItemChange(ByVal mode As String, ByVal ctrlName As String, Optional ByVal ctrlName2 As String = "")

        Select Case mode
            Case "Rename"
                For i As Integer = 0 To Me.CmbControls.Items.Count - 1
                    If Me.CmbControls.Items.Item(i).ToString = ctrlName Then
                        Me.CmbControls.Items.Item(i) = ctrlName2
                        Exit For
                    End If
                Next
            Case "Delete"
                Me.CmbControls.Items.Remove(ctrlName)

        End Select
    End Sub
    Private Sub Control_Forcus(ByVal ctrlName As String)

        ' Tab entries, whose combo text starts with "(Tab", have no handles, so the handles are
        ' cleared.
        If ctrlName.StartsWith("(Tab") Then
            ShapeHandle_Init("Clear", -1)
            Return
        End If

        Try
            Dim targetIndex As Integer = GetCtrlIndex(ctrlName) 'これで例外が発生する。。
            ' Handles are shown only when the control sits on BaseTabPage; a control not on it, or
            ' a lookup that throws, clears them instead.
            If Me.BaseTabPage.Controls.Contains(Me.CtrlArrange(targetIndex).Ctrl) Then
                '直接選択
                ShapeHandle_Init("Focus", targetIndex)
            Else
                ShapeHandle_Init("Clear", -1)
            End If

        Catch ex As Exception
            ShapeHandle_Init("Clear", -1)
        End Try

    End Sub

    ''' <summary>
    ''' Applies a Left, Top, Width or Height value given as text; any other property name changes
    ''' nothing.
    ''' </summary>
    Private Sub Control_SetPropertyMulti(ByVal propertyName As String, ByVal value As String)
        Dim blnMultiMode As Boolean = False

        Dim formMode As String = "Edit"
        Dim i As Integer
        Dim targetCtrl As Control = Me.CtrlArrange(Me.CtrlTargetIndex).Ctrl
        ' With two or more controls selected the user chooses Yes to apply the value to all of
        ' them or No for the target only; formMode stays "MultiEdit" for the handle redraw either
        ' way.
        If Me.SelectedCtrlCnt >= 2 Then
            formMode = "MultiEdit"
            If MessageBox.Show("「" & propertyName & "=" & value & "」は選択コントロール全てに適用されます。よろしければ「はい」を、" & targetCtrl.Name & " のみに適用する場合は「いいえ」を選択してください。", "プロパティ変更", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                blnMultiMode = True
            End If

        End If

        ' visibleFlg decides whether handles are redrawn on the single-target path, and is only
        ' read there.
        Dim visibleFlg As Boolean = False
        If blnMultiMode Then
            visibleFlg = True
        Else
            visibleFlg = BaseTabPage.Controls.Contains(Me.CtrlArrange(Me.CtrlTargetIndex).Ctrl)
        End If


        Select Case propertyName
            Case "Left"
                ' In multi mode every selected entry gets both the stored value and the live
                ' property, tab entries included, and handles are redrawn once, for the target
                ' only.
                If blnMultiMode Then
                    For i = 0 To Me.SelectedCtrlCnt - 1
                        With Me.CtrlArrange(SelectedCtrl(i))
                            .CtrlLeft = Val(value)
                            .Ctrl.Left = .CtrlLeft
                            If SelectedCtrl(i) = CtrlTargetIndex Then
                                ShapeHandle_Init(formMode, CtrlTargetIndex)
                            End If
                        End With
                    Next
                    Exit Select
                End If
                With Me.CtrlArrange(Me.CtrlTargetIndex)
                    ' Val reads the leading number of the text, so "120px" gives 120 and "abc"
                    ' gives 0. The stored value is always updated, but the live control only moves
                    ' for entries with a nonzero Number.
                    .CtrlLeft = Val(value)
                    If .Number <> 0 Then
                        targetCtrl.Left = .CtrlLeft
                        If visibleFlg Then
                            ShapeHandle_Init(formMode, CtrlTargetIndex)
                        End If
                    End If
                End With
            Case "Top"
                If blnMultiMode Then
                    For i = 0 To Me.SelectedCtrlCnt - 1
                        With Me.CtrlArrange(SelectedCtrl(i))
                            .CtrlTop = Val(value)
                            .Ctrl.Top = .CtrlTop
                            If SelectedCtrl(i) = CtrlTargetIndex Then
                                ShapeHandle_Init(formMode, CtrlTargetIndex)
                            End If
                        End With
                    Next
                    Exit Select
                End If
                With Me.CtrlArrange(Me.CtrlTargetIndex)
                    ' As with Left, a tab entry keeps the new stored value without any live
                    ' change.
                    .CtrlTop = Val(value)
                    If .Number <> 0 Then
                        CType(.Ctrl, Control).Top = .CtrlTop
                        If visibleFlg Then
                            ShapeHandle_Init(formMode, CtrlTargetIndex)
                        End If
                    End If
                End With
            Case "Width"
                If blnMultiMode Then
                    For i = 0 To Me.SelectedCtrlCnt - 1
                        With Me.CtrlArrange(SelectedCtrl(i))
                            .CtrlWidth = Val(value)
                            .Ctrl.Width = .CtrlWidth
                            If SelectedCtrl(i) = CtrlTargetIndex Then
                                ShapeHandle_Init(formMode, CtrlTargetIndex)
                            End If
                        End With
                    Next
                    Exit Select
                End If
                With Me.CtrlArrange(Me.CtrlTargetIndex)
                    ' Width follows the same rule: stored always, live only for non-tab entries,
                    ' handles only when on BaseTabPage.
                    .CtrlWidth = Val(value)
                    If .Number <> 0 Then
                        targetCtrl.Width = .CtrlWidth
                        If visibleFlg Then
                            ShapeHandle_Init(formMode, CtrlTargetIndex)
                        End If
                    End If
                End With
            Case "Height"
                If blnMultiMode Then
                    For i = 0 To Me.SelectedCtrlCnt - 1
                        With Me.CtrlArrange(SelectedCtrl(i))
                            .CtrlHeight = Val(value)
                            .Ctrl.Height = .CtrlHeight
                            If SelectedCtrl(i) = CtrlTargetIndex Then
                                ShapeHandle_Init(formMode, CtrlTargetIndex)
                            End If
                        End With
                    Next
                    Exit Select
                End If
                With Me.CtrlArrange(Me.CtrlTargetIndex)
                    ' Height follows the same rule as the other three properties.
                    .CtrlHeight = Val(value)
                    If .Number <> 0 Then
                        targetCtrl.Height = .CtrlHeight
                        If visibleFlg Then
                            ShapeHandle_Init(formMode, CtrlTargetIndex)
                        End If

                    End If
                End With

        End Select

    End Sub


    Private Sub Control_SetBackColor(ByVal newColorName As String)

        ' Only the live control changes here; the stored BackColor is not written. An empty name
        ' restores a default by type: white for text boxes, combo boxes and picture boxes, the
        ' system control colour for labels, buttons and check boxes; web browsers and unlisted
        ' types keep their colour.
        If CtrlTargetIndex < 0 Or CtrlTargetIndex >= CtrlArrangeCnt Then Return
        With Me.CtrlArrange(CtrlTargetIndex)
            Dim c As Control = .Ctrl
            If newColorName = "" Then
                'デフォルト扱い
                Select Case .CtrlType.ToUpper
                    Case "TEXTBOX", "COMBOBOX", "PICTUREBOX"
                        '入力コントロールは白
                        c.BackColor = Color.White
                    Case "LABEL", "BUTTON", "CHECKBOX"
                        '出力・ボタンをコントロール色
                        c.BackColor = SystemColors.Control
                    Case "WEBBROWSER"
                End Select
            Else
                Select Case .CtrlType.ToUpper
                    Case "WEBBROWSER"
                    Case Else
                        ' FromHtml takes forms such as "#FF0000" or a colour name such as "Red".
                        c.BackColor = ColorTranslator.FromHtml(newColorName)
                End Select
            End If
        End With
    End Sub
    Private Sub Control_SetForeColor(ByVal newColorName As String)

        ' An empty name gives the system window-text colour to the five listed types; web browsers
        ' and picture boxes are never recoloured, whatever the name.
        If CtrlTargetIndex < 0 Or CtrlTargetIndex >= CtrlArrangeCnt Then Return
        With Me.CtrlArrange(CtrlTargetIndex)
            Dim c As Control = .Ctrl
            If newColorName = "" Then
                'デフォルト扱い
                Select Case .CtrlType.ToUpper
                    Case "TEXTBOX", "COMBOBOX", "LABEL", "BUTTON", "CHECKBOX"
                        '入力コントロールは文字は黒
                        c.ForeColor = SystemColors.WindowText
                    Case "WEBBROWSER", "PICTUREBOX"
                End Select
            Else
                Select Case .CtrlType.ToUpper
                    Case "WEBBROWSER", "PICTUREBOX"
                    Case Else
                        c.ForeColor = ColorTranslator.FromHtml(newColorName)
                End Select
            End If
        End With

    End Sub

    Private Sub Control_SetFont(ByVal newFontName As String, ByVal newFontSize As Single)

        ' An empty name or a size of zero or less falls back to the defaults, so ("", 0) gives
        ' DEFAULT_FONT_NAME at DEFAULT_FONT_SIZE. The style is always Regular, so other font
        ' details are not applied here.
        If CtrlTargetIndex < 0 Or CtrlTargetIndex >= CtrlArrangeCnt Then Return
        With Me.CtrlArrange(CtrlTargetIndex)
            Dim c As Control = .Ctrl
            If newFontName = "" Then
                newFontName = DEFAULT_FONT_NAME
            End If
            If newFontSize <= 0 Then
                newFontSize = DEFAULT_FONT_SIZE
            End If
            c.Font = New Font(newFontName, newFontSize, FontStyle.Regular)
        End With
    End Sub

    Private Sub Control_SetText(ByVal newText As String)

        If CtrlTargetIndex < 0 Or CtrlTargetIndex >= CtrlArrangeCnt Then Return
        With Me.CtrlArrange(CtrlTargetIndex)

            ' The text is used differently by type: plain text for labels, text boxes, check boxes
            ' and buttons, an item list for combo boxes, and an image location for picture boxes.
            Select Case .CtrlType.ToUpper
                Case "LABEL", "TEXTBOX", "CHECKBOX", "BUTTON"
                    CType(.Ctrl, Control).Text = newText
                Case "COMBOBOX"
                    ' Text starting with "#YOBI", in any letter case, leaves the current item list
                    ' as it is.
                    If newText.ToUpper.StartsWith("#YOBI") Then
                        'フィールド指定
                        Exit Sub
                    End If
                    Dim c As ComboBox = .Ctrl
                    c.Items.Clear()
                    ' Comma-separated text becomes the item list: "A,B,C" gives three items, and
                    ' empty text gives one empty item.
                    c.Items.AddRange(newText.Split(","c))
                Case "PICTUREBOX"
                    Dim c As PictureBox = .Ctrl
                    ' Any exception from setting the location is discarded, and the method returns
                    ' normally.
                    Try
                        '読み込みエラー対策
                        c.ImageLocation = newText
                    Catch ex As Exception

                    End Try
                ' Web browsers and unlisted types are left unchanged.
                Case "WEBBROWSER"

            End Select
        End With

    End Sub

End Class
