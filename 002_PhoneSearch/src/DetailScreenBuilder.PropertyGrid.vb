' Backs the property grid of the screen builder. Each row of GridProperty maps through PropRow to
' one field of the CtrlArrange entry at CtrlTargetIndex, and only the PropColumn.value column is
' acted on. CellValidating checks typed text before the grid commits it, and a message box plus
' e.Cancel rejects a bad number, line range or duplicate control name. CellEndEdit then copies the
' committed text into the entry and, for visible properties, into the live control through the
' Control_Set* helpers. Both handlers act only while CtrlTargetIndex lies within 0 to
' CtrlArrangeCnt-1 and GridPropertyTargetName equals CtrlTargetName, so the grid and the selected
' entry must be loaded together.
Partial Public Class DetailScreenBuilder
    Inherits Form

    'プロパティグリッドの列（GridProperty）
    Private Enum PropColumn
        ''' <summary>
        ''' Only this column index is checked in validation and written back in CellEndEdit; edits
        ''' in any other column are ignored by both handlers.
        ''' </summary>
        value = 1       '値
    End Enum
    'プロパティグリッドの行（GridProperty、DetailScreenBuilder_ES の表示順）
    Private Enum PropRow
        Number = 1
        FieldName = 2
        Remarks = 3
        Line = 4
        DelFlg = 5
        CtrlName = 7
        CtrlText = 8
        Left = 9
        Top = 10
        Width = 11
        Height = 12
        MaxLength = 13
        TextFormat = 14
        ForeColor = 15
        BackColor = 16
        FontName = 17
        FontSize = 18
        FontOther = 19
        Enabled = 20
        Other1 = 21
        Other2 = 22
        Other3 = 23
        Other4 = 24
        RelationName = 25
        RelationData = 26
        TabIndex = 27
    End Enum

    ''' <summary>
    ''' One entry per arranged control or tab page, held in CtrlArrange and addressed by
    ''' CtrlTargetIndex; the grid handlers treat entries with Number 0 as tab pages, which skip the
    ''' numeric checks and keep their name.
    ''' </summary>
    Private Structure CtrlArrange_Type
        Dim TabNo As Integer    'タブ番号(バックアップ時はタブページTag)
        Dim Ctrl As Object      '          (バックアップ時はコントロールタグ)
        Dim Number As Integer   '          (バックアップ時はコントロールTag.Number)
        Dim FieldName As String '          (バックアップ時はコントロールタグ)
        Dim Remarks As String   '          (バックアップ時はコントロールタグ)
        Dim Line As Long        'タブ番号相対の行番号
        Dim DelFlg As String
        Dim CtrlType As String
        Dim CtrlName As String 'XML
        Dim CtrlText As String
        Dim CtrlLeft As Integer 'XML
        Dim CtrlTop As Integer  'XML
        Dim CtrlWidth As Integer 'XML
        Dim CtrlHeight As Integer 'XML
        Dim MaxLength As Integer
        Dim TextFormat As String
        Dim ForeColor As String
        Dim BackColor As String
        Dim FontName As String
        Dim FontSize As Single
        Dim FontOther As String
        Dim Enabled As Boolean
        Dim Other1 As String
        Dim Other2 As String
        Dim Other3 As String
        Dim Other4 As String
        Dim RelationName As String
        Dim RelationData As String
        Dim TabIndex As Integer
        Dim Status As String 'Add,Update,MoveA,MoveB,Delete
        Dim Selected As Boolean
        Dim SavedColor As Color 'SelectCtrl_Init/Resetで選択/非選択色相互に保存/復旧
        Dim Config As DevClassLib.ClassConfig.TYPE_Config '読込んだ行（保存時にyobi24～50・devicechangeを引継ぐ）
        ''' <summary>
        ''' Resets every field except SavedColor and Config, which keep their previous values;
        ''' Enabled goes back to True, not False.
        ''' </summary>
        Sub Clear()
            TabNo = 0
            Ctrl = Nothing
            Number = 0
            FieldName = ""
            Remarks = ""
            Line = 0
            DelFlg = ""
            CtrlType = ""
            CtrlName = ""
            CtrlText = ""
            CtrlLeft = 0
            CtrlTop = 0
            CtrlWidth = 0
            CtrlHeight = 0
            MaxLength = 0
            TextFormat = ""
            ForeColor = ""
            BackColor = ""
            FontName = ""
            FontSize = 0
            FontOther = ""
            Enabled = True
            Other1 = ""
            Other2 = ""
            Other3 = ""
            Other4 = ""
            RelationName = ""
            RelationData = ""
            TabIndex = 0
            Status = ""
            Selected = False
        End Sub
    End Structure
    Private Structure tabIndexInfo_type
        Dim Index As Integer
        Dim Name As String
        Dim Page As Integer
        Dim BackColor As Color
    End Structure


    'DataGridViewのCellValidatingイベントハンドラ
    'DataGrid内容のチェック用
    'プロパティ設定のチェックを行う(ショートカット)
    Private Sub GridProperty_CellValidating(sender As Object, e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles GridProperty.CellValidating

        ' Any exception in here is swallowed with e.Cancel left as already set, so an unexpected
        ' error lets the edit commit.
        Try
            ' When focus has moved to Pf_Close no check runs, so a rejected value cannot cancel
            ' that focus change.
            If Me.ActiveControl Is Nothing OrElse Me.ActiveControl.Name = "Pf_Close" Then Exit Sub
            If CtrlTargetIndex < 0 Or CtrlTargetIndex >= CtrlArrangeCnt Then Exit Sub
            Dim checkText As String = CStr(e.FormattedValue)
            If e.ColumnIndex <> PropColumn.value Then Exit Sub
            ' If the grid still shows a different control from the current target, nothing is
            ' checked, because the row would describe another entry.
            If GridPropertyTargetName <> CtrlTargetName Then Exit Sub
            With CtrlArrange(CtrlTargetIndex)
                Select Case e.RowIndex
                    Case PropRow.Number
                        ' Numeric checks apply only to control entries; for a Number 0 entry any
                        ' text passes.
                        If .Number <> 0 Then
                            If IsNumeric(checkText) = False OrElse Val(checkText) < 1 Then
                                MessageBox.Show("連番は1以上の数値で設定してください", "プロパティ確認", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                e.Cancel = True
                            End If
                        End If
                    Case PropRow.Line
                        ' Tab n accepts ConfigStartLine(n-1) up to ConfigStartLine(n)-1, so tab 2
                        ' runs from ConfigStartLine(1) to ConfigStartLine(2)-1, while tab 5 ends
                        ' at ConfigEndLine instead. Val gives 0 for text like "abc", but IsNumeric
                        ' refuses such text before the range is tested.
                        Dim targetLine As Long = Val(checkText)
                        Dim rangeMin As Long = ConfigStartLine(.TabNo - 1)
                        Dim rangeMax As Long = If(.TabNo = 5, ConfigEndLine, ConfigStartLine(.TabNo) - 1)
                        If IsNumeric(checkText) = False OrElse targetLine < rangeMin OrElse targetLine > rangeMax Then
                            MessageBox.Show("行番号は" & rangeMin & "～" & rangeMax & "で設定してください", "プロパティ確認", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            e.Cancel = True
                        End If
                    Case PropRow.CtrlName
                        Dim targetName As String = checkText.Trim
                        ' Keeping the unchanged name always passes; a new name is trimmed and
                        ' compared case-sensitively against every entry's CtrlName, and the first
                        ' match rejects it.
                        If GridPropertyTargetName <> targetName Then
                            For i As Integer = 0 To CtrlArrangeCnt - 1
                                If CtrlArrange(i).CtrlName = targetName Then
                                    MessageBox.Show("コントロール名 " & targetName & " は既に存在するため使用できません。", "プロパティ確認", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    e.Cancel = True
                                    Exit For
                                End If
                            Next
                        End If
                    Case PropRow.Left
                        If .Number <> 0 Then
                            If IsNumeric(checkText) = False Then
                                MessageBox.Show("Leftは数値で設定してください", "プロパティ確認", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                e.Cancel = True
                            End If
                        End If
                    Case PropRow.Top
                        If .Number <> 0 Then
                            If IsNumeric(checkText) = False Then
                                MessageBox.Show("Topは数値で設定してください", "プロパティ確認", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                e.Cancel = True
                            End If
                        End If
                    Case PropRow.Width
                        If .Number <> 0 Then
                            If IsNumeric(checkText) = False Then
                                MessageBox.Show("Widthは数値で設定してください", "プロパティ確認", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                e.Cancel = True
                            End If
                        End If
                    Case PropRow.Height
                        If .Number <> 0 Then
                            If IsNumeric(checkText) = False Then
                                MessageBox.Show("Heightは数値で設定してください", "プロパティ確認", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                e.Cancel = True
                            End If
                        End If
                    Case PropRow.MaxLength
                        If .Number <> 0 Then
                            ' Blank passes here and is stored as 0 by Val in CellEndEdit.
                            If checkText.Trim <> "" Then
                                If IsNumeric(checkText) = False Then
                                    MessageBox.Show("MaxLengthは数値または空白で設定してください", "プロパティ確認", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    e.Cancel = True
                                End If
                            End If
                        End If
                    Case PropRow.FontSize
                        If .Number <> 0 Then
                            If checkText.Trim <> "" Then
                                ' Blank means the default size and is stored as 0 by CellEndEdit;
                                ' otherwise the value must be at least 1, so "0.5" is refused.
                                If IsNumeric(checkText) = False OrElse Val(checkText) < 1 Then
                                    MessageBox.Show("FontSizeは1以上の数値または空白(デフォルト値を使用)で設定してください", "プロパティ確認", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    e.Cancel = True
                                End If
                            End If
                        End If
                    Case PropRow.TabIndex
                        If .Number <> 0 Then
                            If checkText.Trim <> "" Then
                                If IsNumeric(checkText) = False OrElse Val(checkText) < 1 Then
                                    MessageBox.Show("TabIndexは1以上の数値または空白で設定してください", "プロパティ確認", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    e.Cancel = True
                                End If
                            End If
                        End If
                    Case Else
                        'pass
                End Select
            End With
        Catch ex As Exception
            'pass
        End Try
    End Sub
    'DataGridViewのCellEndEditイベントハンドラ
    Private Sub GridProperty_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles GridProperty.CellEndEdit
        ' Same range guard as validation, checked before the cell is read, so an edit with no
        ' valid selected entry is dropped.
        If CtrlTargetIndex < 0 Or CtrlTargetIndex >= CtrlArrangeCnt Then Exit Sub
        Dim value As String = ""
        ' An empty cell holds Nothing, which becomes "" here so the Trim and Val calls below
        ' always get a string.
        If Not GridProperty.Item(e.ColumnIndex, e.RowIndex).Value Is Nothing Then
            value = GridProperty.Item(e.ColumnIndex, e.RowIndex).Value.ToString
        End If
        If e.ColumnIndex = PropColumn.value AndAlso GridPropertyTargetName = CtrlTargetName Then
            Try
                With CtrlArrange(CtrlTargetIndex)
                    Select Case e.RowIndex
                        Case PropRow.Number
                            ' Val reads the leading number, so "12" gives 12 and "" gives 0; for
                            ' control entries, validation has already refused non-numeric text.
                            .Number = Val(value)
                        Case PropRow.FieldName
                            .FieldName = value
                            ' A tab-page entry's FieldName doubles as the tab caption of its own page.
                            If .Number = 0 Then
                                CType(.Ctrl, Control).Text = value
                            End If
                        Case PropRow.Remarks
                            .Remarks = value
                        Case PropRow.Line
                            .Line = Val(value)
                        Case PropRow.DelFlg
                            .DelFlg = value
                        Case PropRow.CtrlName
                            ' Tab-page entries keep their name; for a control, the old name is
                            ' kept first so CmbControls_ItemChange receives both the previous and
                            ' the new name.
                            If .Number <> 0 Then
                                Dim currentName As String = .CtrlName
                                .CtrlName = value.Trim
                                CType(.Ctrl, Control).Name = .CtrlName
                                CmbControls_ItemChange("Rename", currentName, .CtrlName)
                            End If
                        Case PropRow.CtrlText
                            .CtrlText = value
                            ' The text is stored on the entry and also pushed to the live control
                            ' by Control_SetText.
                            Control_SetText(.CtrlText)
                        Case PropRow.Left
                            ' Position and size are not written to the structure here; the
                            ' property name and the raw text go to Control_SetPropertyMulti.
                            Control_SetPropertyMulti("Left", value)
                        Case PropRow.Top
                            Control_SetPropertyMulti("Top", value)
                        Case PropRow.Width
                            Control_SetPropertyMulti("Width", value)
                        Case PropRow.Height
                            Control_SetPropertyMulti("Height", value)
                        Case PropRow.MaxLength
                            .MaxLength = Val(value)
                        Case PropRow.TextFormat
                            .TextFormat = value.Trim
                        Case PropRow.ForeColor
                            .ForeColor = value.Trim
                            Control_SetForeColor(.ForeColor)
                        Case PropRow.BackColor
                            .BackColor = value.Trim
                            Control_SetBackColor(.BackColor)
                        Case PropRow.FontName
                            .FontName = value.Trim
                            ' Font name and size are always sent as a pair, so changing either one
                            ' re-sends the other's current value.
                            Control_SetFont(.FontName, .FontSize)
                        Case PropRow.FontSize
                            ' Blank or non-numeric text becomes 0, the value that validation
                            ' describes as using the default size.
                            .FontSize = If(IsNumeric(value), CSng(value), 0)
                            Control_SetFont(.FontName, .FontSize)
                        Case PropRow.FontOther
                            .FontOther = value.Trim
                        Case PropRow.Enabled
                            ' Only "FALSE" in any letter case disables; every other text,
                            ' including blank, sets Enabled to True.
                            Select Case value.ToUpper
                                Case "TRUE"
                                    .Enabled = True
                                Case "FALSE"
                                    .Enabled = False
                                Case Else
                                    .Enabled = True
                            End Select
                        Case PropRow.Other1
                            .Other1 = value.Trim
                        Case PropRow.Other2
                            .Other2 = value.Trim
                        Case PropRow.Other3
                            .Other3 = value.Trim
                        Case PropRow.Other4
                            .Other4 = value.Trim
                        Case PropRow.RelationName
                            .RelationName = value.Trim
                        Case PropRow.RelationData
                            .RelationData = value.Trim
                        Case PropRow.TabIndex
                            ' Blank gives 0 through Val, because validation lets blank through.
                            .TabIndex = Val(value)
                        Case Else
                            'pass
                    End Select
                End With
            Catch ex As Exception
                ' The dialog title is this method's own name, obtained by reflection.
                MessageBox.Show("プロパティを更新できませんでした。" & vbCrLf & ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If

    End Sub

    'ロックチェックボックスのイチェックイベントハンドラ
    'コントロールのリサイズ、ドラッグとプロパティダイアログの起動禁止
    Private Sub ChkLock_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChkLock.CheckedChanged

        ' Locked handles are painted gray with the default cursor; unlocked handles are gold with
        ' resize cursors, vertical for D and U and horizontal for L and R. Only the handles'
        ' appearance changes here.
        If ChkLock.Checked Then
            ShapeHandleD.BackColor = Color.Gray
            ShapeHandleU.BackColor = Color.Gray
            ShapeHandleL.BackColor = Color.Gray
            ShapeHandleR.BackColor = Color.Gray
            ShapeHandleD.Cursor = Cursors.Default
            ShapeHandleU.Cursor = Cursors.Default
            ShapeHandleL.Cursor = Cursors.Default
            ShapeHandleR.Cursor = Cursors.Default
        Else
            ShapeHandleD.BackColor = Color.Gold
            ShapeHandleU.BackColor = Color.Gold
            ShapeHandleL.BackColor = Color.Gold
            ShapeHandleR.BackColor = Color.Gold
            ShapeHandleD.Cursor = Cursors.SizeNS
            ShapeHandleU.Cursor = Cursors.SizeNS
            ShapeHandleL.Cursor = Cursors.SizeWE
            ShapeHandleR.Cursor = Cursors.SizeWE
        End If

    End Sub

    '分割文字列から目的のKeyに対応するデータを取得するサブルーチン
    Private Function GetTargetSplitData(ByVal targetKey As String, ByVal srcString As String, Optional ByVal delimiter As String = "|") As String
        Dim value As String = ""
        ' Only the first character of delimiter is used for splitting.
        Dim srcArray() As String = srcString.Split(CChar(delimiter))
        ' Items are read as alternating key and value, and an odd last item has no value and is
        ' skipped. For "a|1|b|2", DataCount is 2, and key "B" matches index 2 case-insensitively,
        ' returning "2".
        Dim DataCount As Integer = srcArray.Length \ 2
        If DataCount > 0 Then
            For i As Integer = 0 To DataCount - 1
                If srcArray(i * 2).ToLower = targetKey.ToLower Then
                    value = srcArray(i * 2 + 1)
                    Exit For
                End If
            Next
        End If
        ' Gives "" when no key matches; if a key repeats, the first one wins.
        Return value
    End Function
    '分割文字列からインデックストで目的のデータを取得するサブルーチン
    Private Function GetTargetSplitData(ByVal targetIndex As Integer, ByVal srcString As String, Optional ByVal delimiter As String = "|") As String
        Dim value As String = ""
        Try
            Dim srcArray() As String = srcString.Split(CChar(delimiter))
            Dim DataCount As Integer = srcArray.Length
            ' An index past the end gives "", and a negative one throws inside the Try and also
            ' ends as "". For "x|y|z", index 2 gives "z" and index 3 gives "".
            If targetIndex < DataCount Then
                value = srcArray(targetIndex)
            End If
        Catch ex As Exception
            'pass
        End Try

        Return value
    End Function


    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        'フォーカス設定された影響でGridPropertyにてCellBeginEditが発生しませんようにするおまじない
        ShapeHandle_Init("Clear", -1)

        ' Saving starts only after the handles have been cleared.
        Save_DetailScreen()

    End Sub

End Class
