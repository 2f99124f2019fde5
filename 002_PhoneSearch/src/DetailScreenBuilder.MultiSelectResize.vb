' Manages selection and resizing in the layout editor: a multi-selection of CtrlArrange indices,
' tab switching, rubber-band area selection on the tab pages, and four edge handles that reshape
' the target control's frame. Selection state lives in SelectedCtrl and SelectedCtrlCnt, and each
' selected CtrlArrange entry is flagged Selected with its original BackColor kept in SavedColor so
' it can be restored. A left drag on a tab page runs MouseDown to start and show the rectangle,
' MouseMove to redraw it, and MouseUp to hide it and then either select by area or clear. Each
' handle drag runs MouseDown to record bDrag and ptDragStart, MouseMove to move the handle and
' reshape the frame, and MouseUp to end the drag and commit through ShapeHandle_Fix. bDrag is
' shared by the tab-page drag and all four handles.
Imports DevClassLib

Partial Public Class DetailScreenBuilder
	Inherits System.Windows.Forms.Form

#Region "複数選択管理"
	''' <summary>
	''' Dispatches on mode and returns 0, or -1 when a Multi, MultiSelect or AreaSelect request is
	''' rejected; Cnt returns SelectedCtrlCnt instead. SelectedCtrl holds CtrlArrange indices in
	''' selection order, and only its first SelectedCtrlCnt slots are meaningful.
	''' </summary>
	Private Function Control_MultiSelect(ByVal mode As String, Optional ctrlIdx As Integer = -1) As Integer
		Dim idx As Integer
		Dim idx1 As Integer
		Dim ctrl As Control
		Dim ctrlNames() As String

		Select Case mode
			' These modes, like MultiSelect_Remove, AreaSelectFirst and MultiEdit, change nothing
			' here and fall through to Return 0.
			Case "Add", "Remove"

			Case "MultiSelect_Remove"

			Case "AreaSelectFirst"

			Case "Cnt"
				Return SelectedCtrlCnt

			' Resets the list and labels without touching any control's BackColor, unlike the
			' Clear group below.
			Case "Init"
				SelectedCtrlCnt = 0
				ReDim SelectedCtrl(0)
				LblMultiSelect.Text = ""
				LblPropertyHeader.Text = ""

			' Each of these modes deselects everything: every flagged entry gets its saved color
			' back before the flags and list are reset. With nothing selected it does nothing, so
			' the labels keep their text.
			Case "Clear", "Single", "Start", "Focus", "Edit", "MouseUp", "Click"
				If SelectedCtrlCnt > 0 Then			' 複数選択中の場合
					For idx = 0 To CtrlArrangeCnt - 1
						If CtrlArrange(idx).Selected Then		' 選択対象の場合
							CType(CtrlArrange(idx).Ctrl, Control).BackColor = CtrlArrange(idx).SavedColor		' 背景色をもとに戻す
							CtrlArrange(idx).Selected = False
						End If
					Next idx
					SelectedCtrlCnt = 0
					ReDim SelectedCtrl(0)
					LblMultiSelect.Text = ""
					LblPropertyHeader.Text = ""
				End If

			Case "MultiEdit"

			Case "Multi", "MultiSelect", "AreaSelect"
				' An out-of-range index, a "(TabN)" entry that stands for a whole tab page, or an
				' entry with no control is rejected with -1 before any state changes.
				If ctrlIdx < 0 OrElse ctrlIdx >= CtrlArrangeCnt Then
					Return -1
				End If

				If CtrlArrange(ctrlIdx).CtrlName.StartsWith("(Tab") Then
					Return -1
				End If
				ctrl = CType(CtrlArrange(ctrlIdx).Ctrl, Control)

				If ctrl Is Nothing Then
					Return -1
				End If

				' Toggle: an index already present is removed, otherwise appended. Contains scans
				' the whole array, including the lone slot left by ReDim SelectedCtrl(0) when the
				' count is zero.
				If SelectedCtrl.Contains(ctrlIdx) Then			' 追加済みの場合
					' A lone remaining selection is never removed by a toggle, so the count cannot
					' drop to zero here.
					If SelectedCtrlCnt > 1 Then					' 基本となる1つ目は除く
						CtrlArrange(ctrlIdx).Selected = False
						ctrl.BackColor = CtrlArrange(ctrlIdx).SavedColor		' 背景色をもとに戻す

						' 削除対象の要素を除くように再作成

						Dim tmp = CType(SelectedCtrl.Clone(), Integer())
						' Rebuilds the array one slot shorter without the removed index, keeping
						' order; for example {3, 7, 9} with 7 removed becomes {3, 9} and the count
						' goes from 3 to 2.
						ReDim SelectedCtrl(SelectedCtrlCnt - 2)
						Dim idxNew As Integer = 0
						For idx = 0 To SelectedCtrlCnt - 1
							If tmp(idx) <> ctrlIdx Then
								SelectedCtrl(idxNew) = tmp(idx)
								idxNew += 1
							End If
						Next
						SelectedCtrlCnt -= 1

						' Handles are re-initialised on whatever is now first in the list, since
						' the removed entry may have been the first.
						ShapeHandle_Init("MultiSelect_Remove", SelectedCtrl(0))
					End If

				Else
					' The color has to be saved before the yellow highlight is applied, because
					' every deselect path restores SavedColor.
					CtrlArrange(ctrlIdx).Selected = True
					CtrlArrange(ctrlIdx).SavedColor = ctrl.BackColor		' 背景色を保存
					ctrl.BackColor = Color.Yellow					' 選択中を示す背景色に変更

					' ReDim Preserve grows the array to count + 1 slots; with a count of 0 after
					' Init it stays at one slot, which the new index then overwrites.
					ReDim Preserve SelectedCtrl(SelectedCtrlCnt)
					SelectedCtrl(SelectedCtrlCnt) = ctrlIdx
					SelectedCtrlCnt += 1
				End If

				' The label lists the selected entries' CtrlName values in selection order, joined
				' by commas.
				If SelectedCtrlCnt > 0 Then
					ReDim ctrlNames(SelectedCtrlCnt - 1)
					For idx1 = 0 To SelectedCtrlCnt - 1
						ctrlNames(idx1) = CtrlArrange(SelectedCtrl(idx1)).CtrlName
					Next
					LblMultiSelect.Text = "選択コントロール：" + String.Join(", ", ctrlNames)		' デバッグリストに追加表示
					LblPropertyHeader.Text = "複数選択モード"
				Else
					LblMultiSelect.Text = ""
					LblPropertyHeader.Text = ""
				End If

		End Select
		Return 0
	End Function
#End Region
#Region "TabPage"
	Private Sub TabControl1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.Click
		TabControl1_Change()
	End Sub

	Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl1.SelectedIndexChanged
		TabControl1_Change()
	End Sub

	''' <summary>
	''' Called from both Click and SelectedIndexChanged, so it can run twice for one tab change;
	''' each step sets state outright rather than toggling it, so a second run gives the same
	''' result.
	''' </summary>
	Private Sub TabControl1_Change()
		Dim TabNum As String
		Dim CtrlName As String
		' SelectedIndex is zero-based while the tab entry names are one-based: index 0 gives
		' "(Tab1)", the name GetCtrlIndex looks up.
		TabNum = CStr(1 + TabControl1.SelectedIndex)
		CtrlName = "(Tab" + TabNum + ")"
		CtrlTargetIndex = GetCtrlIndex(CtrlName)
		CtrlTargetName = CtrlName						' ここでも設定しておく
		ShapeHandle_Init("Clear", -1)					' この初期化を行わないと選択していないコントロールをコーナーハンドルで動かせてしまう
		GridProperty_Disp(CtrlName)
		' BaseTabPage is where Draw_Rectangle places its rectangle labels, so it must follow the
		' selected tab.
		BaseTabPage = TabControl1.TabPages.Item(TabControl1.SelectedIndex)
		LblLine.Text = "Tab" + TabNum + " Line : " + CStr(ConfigStartLine(TabControl1.SelectedIndex)) + "～"
		' KeyPreview off stops the form from seeing keystrokes before the focused control; the
		' multi-selection is dropped last so no highlight carries over to another tab.
		KeyPreview = False
		Control_MultiSelect("Clear")
	End Sub

	''' <summary>
	''' Only a plain left press starts a rubber-band drag; Shift or Control alone do nothing.
	''' Because bDrag is shared with the edge handles, a drag already running is not restarted.
	''' </summary>
	Private Sub TabPage1_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TabPage1.MouseDown, TabPage2.MouseDown, TabPage3.MouseDown, TabPage4.MouseDown, TabPage5.MouseDown
		Select Case e.Button
			Case Windows.Forms.MouseButtons.Left
				Select Case Control.ModifierKeys
					Case Keys.Shift
					Case Keys.Control
					Case Else
						If Not (bDrag) Then
							bDrag = True
							ptDragStart = e.Location
							' ポインタをドラッグ用に変更
							System.Windows.Forms.Cursor.Current = Cursors.Cross

							Draw_Rectangle("Init")
						End If
				End Select
			Case Else
		End Select
	End Sub

	''' <summary>
	''' While the left button is held, redraws the rectangle from the press point to the cursor,
	''' both in the tab page's coordinates.
	''' </summary>
	Private Sub TabPage1_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TabPage1.MouseMove, TabPage2.MouseMove, TabPage3.MouseMove, TabPage4.MouseMove, TabPage5.MouseMove
		Select Case e.Button
			Case Windows.Forms.MouseButtons.Left
				Select Case Control.ModifierKeys
					Case Keys.Shift
					Case Keys.Control
					Case Else
						If bDrag Then
							Draw_Rectangle("", ptDragStart.X, ptDragStart.Y, e.X, e.Y)
						End If
				End Select
			Case Else

		End Select
	End Sub

	''' <summary>
	''' num stays 0 when no rubber-band drag was running or when the area held no controls; in
	''' either case the page itself becomes the target, with handles cleared, tab properties shown
	''' and the selection dropped.
	''' </summary>
	Private Sub TabPage1_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TabPage1.MouseUp, TabPage2.MouseUp, TabPage3.MouseUp, TabPage4.MouseUp, TabPage5.MouseUp
		Select Case e.Button
			Case Windows.Forms.MouseButtons.Left
				Select Case Control.ModifierKeys
					Case Keys.Shift
					Case Keys.Control
					Case Else
						Dim num As Integer
						num = 0
						If bDrag Then
							bDrag = False
							Draw_Rectangle("Clear")							' Rectangle消去
							num = Control_AreaSelection(ptDragStart.X, ptDragStart.Y, e.X, e.Y)		' Rectangle エリア内のコントロールを選択
							System.Windows.Forms.Cursor.Current = Cursors.Default
						End If

						If num = 0 Then
							ShapeHandle_Init("Clear", -1)					' Rectangle内にコントロールが存在しない場合のみここに移行する
							GridProperty_Disp("(Tab" + CStr(1 + TabControl1.SelectedIndex) + ")")
							Control_MultiSelect("Clear")
						End If
				End Select
		End Select
	End Sub

	Private Sub TabPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabPage1.Click, TabPage2.Click, TabPage3.Click, TabPage4.Click, TabPage5.Click

	End Sub
#End Region
#Region "エリア選択"
	''' <summary>
	''' Draws the selection rectangle as four thin labels forming its edges. Init must run first,
	''' since it places the labels on BaseTabPage and sets their 2-pixel thickness; Clear only hides
	''' them.
	''' </summary>
	Private Sub Draw_Rectangle(ByVal mode As String, Optional ByVal start_x As Integer = 0, Optional ByVal start_y As Integer = 0, Optional ByVal end_x As Integer = 0, Optional ByVal end_y As Integer = 0)
		Dim temp As Integer
		Select Case mode
			Case "Init"
				BaseTabPage.Controls.Add(LblRectU)		' LblRectU, LblRectD, LblRectL, LblRectR はデフォルトでCONTROLSコレクションに追加されていないので追加する
				BaseTabPage.Controls.Add(LblRectD)
				BaseTabPage.Controls.Add(LblRectL)
				BaseTabPage.Controls.Add(LblRectR)
				LblRectU.Width = 10
				LblRectU.Height = 2
				LblRectD.Width = 10
				LblRectD.Height = 2
				LblRectL.Width = 2
				LblRectL.Height = 10
				LblRectR.Width = 2
				LblRectR.Height = 10
				LblRectU.Show()
				LblRectD.Show()
				LblRectL.Show()
				LblRectR.Show()
				LblRectU.BringToFront()
				LblRectD.BringToFront()
				LblRectL.BringToFront()
				LblRectR.BringToFront()
			Case "Clear"
				LblRectU.Hide()
				LblRectD.Hide()
				LblRectL.Hide()
				LblRectR.Hide()
			' Corners are normalised so dragging up or left works: start (50, 40) and end (20, 10)
			' become (20, 10) and (50, 40), giving a 30 by 30 box whose right edge label sits at x
			' = 50.
			Case "", "Draw"
				If start_x > end_x Then
					temp = end_x : end_x = start_x : start_x = temp
				End If
				If start_y > end_y Then
					temp = end_y : end_y = start_y : start_y = temp
				End If
				LblRectU.Left = start_x
				LblRectU.Top = start_y
				LblRectU.Width = end_x - start_x
				LblRectD.Left = LblRectU.Left
				LblRectD.Top = end_y
				LblRectD.Width = LblRectU.Width
				LblRectL.Left = LblRectU.Left
				LblRectL.Top = LblRectU.Top
				LblRectL.Height = end_y - start_y
				LblRectR.Left = LblRectU.Right
				LblRectR.Top = LblRectL.Top
				LblRectR.Height = LblRectL.Height
		End Select
	End Sub

	''' <summary>
	''' Selects, through the same toggle as a click, every control on the current tab whose top-left
	''' corner lies inside the rectangle, bounds inclusive; a control whose corner is outside is
	''' skipped even if the rest overlaps. Returns the number of hits, not the net selection size,
	''' so a control already selected and toggled off still counts.
	''' </summary>
	Private Function Control_AreaSelection(ByVal start_x As Integer, ByVal start_y As Integer, ByVal end_x As Integer, ByVal end_y As Integer) As Integer
		Dim idx As Integer
		Dim cnt As Integer
		Dim tempAy As Integer
		Dim curTabNo As Integer

		cnt = 0
		If start_x > end_x Then
			tempAy = end_x : end_x = start_x : start_x = tempAy
		End If
		If start_y > end_y Then
			tempAy = end_y : end_y = start_y : start_y = tempAy
		End If
		curTabNo = (1 + TabControl1.SelectedIndex)				' 1開始

		For idx = 0 To CtrlArrangeCnt - 1
			With CtrlArrange(idx)
				' TabNo is one-based, matching curTabNo.
				If .TabNo <> curTabNo Then
					Continue For
				End If
				If .Number = 0 Then						' Tab制御用コントロール対象外
					Continue For
				End If
				If .CtrlLeft >= start_x AndAlso .CtrlLeft <= end_x AndAlso .CtrlTop >= start_y AndAlso .CtrlTop <= end_y Then			' 範囲内の場合
					Control_MultiSelect("AreaSelect", idx)
					cnt += 1
				End If
			End With
		Next
		' After any hit, the handles and property grid follow the first entry of SelectedCtrl,
		' which may be an earlier selection rather than a control from this area.
		If cnt > 0 Then
			ShapeHandle_Init("AreaSelectFirst", SelectedCtrl(0))
			GridProperty_Disp(CtrlArrange(SelectedCtrl(0)).CtrlName)
		End If
		Return cnt
	End Function
#End Region
#Region "ShapeHandleD MouseDown/MouseMove/MouseUp"
	''' <summary>
	''' ptDragStart is in the handle's own coordinates, so later moves offset the handle by the
	''' pointer's travel relative to where it was grabbed.
	''' </summary>
	Private Sub ShapeHandleD_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ShapeHandleD.MouseDown
		Select Case e.Button
			Case Windows.Forms.MouseButtons.Left
				If Not (bDrag) Then
					bDrag = True
					ptDragStart = e.Location
				End If
		End Select
	End Sub

	''' <summary>
	''' Drags the bottom handle vertically and stretches the frame down from the stored top edge.
	''' Example: CtrlTop 100 and a 10-pixel handle at top 195 put ShapeFrameD at 200, so the frame
	''' becomes 100 high; the side frames take that height and the side handles re-centre on it.
	''' </summary>
	Private Sub ShapeHandleD_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ShapeHandleD.MouseMove
		Dim ctrl As Control
		Dim Rate As Single
		Select Case e.Button
			Case Windows.Forms.MouseButtons.Left
				If Not ChkLock.Checked Then					' Controlのサイズを固定している場合は実行しない 2014.8.5
					If bDrag Then
						ctrl = CType(sender, Control)
						With ctrl
							' The handle moves by the pointer's offset from the grab point, since
							' e is relative to the handle itself.
							.Location = New Point(.Left, .Top + e.Y - ptDragStart.Y)
							Try
								' Any exception in this block, for example when CtrlTargetIndex
								' does not index CtrlArrange, is caught and dropped; the handle
								' keeps its new position but the frame is not updated for this
								' event.
								With CtrlArrange(CtrlTargetIndex)
									Rate = CSng(.CtrlHeight / .CtrlWidth)			' 固定化している場合は高さと幅の比率を求めておく(1.0 / Rate の処理が必要)
									Control_KeepInside(ctrl, "Detail")									' 移動中コントロールがPictureBoxShape.DisplayRectangle内に収まるか？

									' The clamp runs after Control_KeepInside, so its assignment
									' is the final one when both apply.
									If ShapeHandleD.Top - ShapeHandleU.Top < CtrlMinHeight Then			' Controlの高さが最小の場合は移動をストップ 2014.8.21
										ctrl.Top = ShapeHandleU.Top + CtrlMinHeight						' 最小値にセット
									End If

									ShapeFrameD.Top = CInt(ctrl.Top + (ctrl.Height / 2))				' コントロールのDピッチにドラッグ中コントロールのDピッチを制限->ドラッグ中コントロールのDピッチにFrameのDピッチを合わせる
									Dim move_Height As Integer = ShapeFrameD.Top - .CtrlTop
									Dim move_Width As Integer = CInt(move_Height / Rate)
									ShapeFrameL.Height = move_Height					' デバッグの際の視に見やすいようFrameHをそのまま適用
									ShapeFrameR.Height = ShapeFrameL.Height 			' デバッグの際の視に見やすいようFrameHをそのまま適用
									ShapeHandleL.Left = CInt(ShapeFrameL.Left - (ShapeHandleL.Width / 2))
									ShapeHandleL.Top = CInt((ShapeFrameL.Top + (ShapeFrameL.Height / 2)) - (ShapeHandleL.Height / 2))
									ShapeHandleR.Left = CInt(ShapeFrameR.Left - (ShapeHandleR.Width / 2))
									ShapeHandleR.Top = ShapeHandleL.Top
								End With
							Catch ex As Exception
							End Try
						End With
					End If
				End If
		End Select
	End Sub

	''' <summary>
	''' Ending the drag always clears bDrag; the frame is committed through ShapeHandle_Fix only
	''' when ChkLock is unchecked, matching the move handler, which did nothing while locked.
	''' </summary>
	Private Sub ShapeHandleD_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ShapeHandleD.MouseUp
		Select Case e.Button
			Case Windows.Forms.MouseButtons.Left
				bDrag = False
				If Not ChkLock.Checked Then					' Controlのサイズを固定している場合は実行しない 2014.8.5
					ShapeHandle_Fix()
				End If
		End Select
	End Sub
#End Region
#Region "ShapeHandleL MouseDown/MouseMove/MouseUp"
	Private Sub ShapeHandleL_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ShapeHandleL.MouseDown
		Select Case e.Button
			Case Windows.Forms.MouseButtons.Left
				If Not (bDrag) Then
					bDrag = True
					ptDragStart = e.Location
				End If
		End Select
	End Sub

	''' <summary>
	''' The right edge stays at CtrlLeft + CtrlWidth and the left edge follows the handle's centre.
	''' Example: CtrlLeft 40 and CtrlWidth 120 fix the right edge at 160; a 10-pixel handle at left
	''' 55 puts ShapeFrameL at 60, so the width becomes 100 and the top and bottom frames span 60 to
	''' 160.
	''' </summary>
	Private Sub ShapeHandleL_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ShapeHandleL.MouseMove
		' 移動中コントロールをドラッグに追従してX移動
		Dim ctrl As Control
		Dim Rate As Single
		Select Case e.Button
			Case Windows.Forms.MouseButtons.Left
				If Not ChkLock.Checked Then					' Controlのサイズを固定している場合は実行しない 2014.8.5
					If bDrag Then
						ctrl = CType(sender, Control)
						With ctrl
							.Location = New Point(.Left + e.X - ptDragStart.X, .Top)			'選択したShapeHandleだけが現在位置を保持する
							Try
								With CtrlArrange(CtrlTargetIndex)
									Rate = CSng(.CtrlHeight / .CtrlWidth)			' 固定化している場合は高さと幅の比率を求めておく(1.0 / Rate の処理が必要)
									Control_KeepInside(ctrl, "Detail")									' 移動中コントロールがPictureBoxShape.DisplayRectangle内に収まるか？
									' If the handles come closer than CtrlMinWidth, the left
									' handle is pinned that distance to the left of the right
									' handle.
									If ShapeHandleR.Left - ShapeHandleL.Left < CtrlMinWidth Then			' Controlの幅が最小の場合は移動をストップ 2014.8.21
										ctrl.Left = ShapeHandleR.Left - CtrlMinWidth					' 最小値にセット
									End If

									ShapeFrameL.Left = CInt(ctrl.Left + (ctrl.Width / 2))
									Dim move_Width As Integer = (.CtrlLeft + .CtrlWidth) - ShapeFrameL.Left
									Dim move_Height As Integer = CInt(move_Width * Rate)
									ShapeFrameU.Left = ShapeFrameL.Left					' ShapeFrameU.Leftを基準とする
									ShapeFrameU.Width = move_Width
									ShapeFrameD.Left = ShapeFrameU.Left
									ShapeFrameD.Width = ShapeFrameU.Width
									' The top and bottom handles re-centre horizontally on the new
									' span.
									ShapeHandleU.Left = CInt((ShapeFrameU.Left + (ShapeFrameU.Width / 2)) - (ShapeHandleU.Width / 2))	' Ｘ軸基準位置
									ShapeHandleD.Left = ShapeHandleU.Left				' Ｘ軸基準位置
								End With
							Catch ex As Exception
							End Try
						End With
					End If
				End If
		End Select
	End Sub

	Private Sub ShapeHandleL_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ShapeHandleL.MouseUp
		Select Case e.Button
			Case Windows.Forms.MouseButtons.Left
				bDrag = False
				If Not ChkLock.Checked Then					' Controlのサイズを固定している場合は実行しない 2014.8.5
					ShapeHandle_Fix()
				End If
		End Select
	End Sub
#End Region
#Region "ShapeHandleR MouseDown/MouseMove/MouseUp"
	Private Sub ShapeHandleR_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ShapeHandleR.MouseDown
		Select Case e.Button
			Case Windows.Forms.MouseButtons.Left
				If Not (bDrag) Then
					bDrag = True
					ptDragStart = e.Location
				End If
		End Select
	End Sub

	''' <summary>
	''' Mirror of the left handle: the left edge stays at CtrlLeft and the width runs to this
	''' handle's centre, so only the widths of the top and bottom frames change, not their Left.
	''' </summary>
	Private Sub ShapeHandleR_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ShapeHandleR.MouseMove
		Dim ctrl As Control
		Dim Rate As Single
		Select Case e.Button
			Case Windows.Forms.MouseButtons.Left
				If Not ChkLock.Checked Then					' Controlのサイズを固定している場合は実行しない 2014.8.5
					If bDrag Then
						ctrl = CType(sender, Control)
						With ctrl
							.Location = New Point(.Left + e.X - ptDragStart.X, .Top)
							Try
								With CtrlArrange(CtrlTargetIndex)
									Rate = CSng(.CtrlHeight / .CtrlWidth)			' 固定化している場合は高さと幅の比率を求めておく(1.0 / Rate の処理が必要)
									Control_KeepInside(ctrl, "Detail")									' 移動中コントロールがPictureBoxShape.DisplayRectangle内に収まるか？
									' Here the right handle is pinned CtrlMinWidth to the right of
									' the left handle.
									If ShapeHandleR.Left - ShapeHandleL.Left < CtrlMinWidth Then			' Controlの幅が最小の場合は移動をストップ 2014.8.21
										ctrl.Left = ShapeHandleL.Left + CtrlMinWidth						' 最小値にセット
									End If
									ShapeFrameR.Left = CInt(ctrl.Left + (ctrl.Width / 2))
									Dim move_Width As Integer = ShapeFrameR.Left - .CtrlLeft
									Dim move_Height As Integer = CInt(move_Width * Rate)
									ShapeFrameU.Width = move_Width
									ShapeFrameD.Width = ShapeFrameU.Width 			' デバッグの際の視に見やすいようFrameHをそのまま適用
									ShapeHandleU.Left = CInt((ShapeFrameU.Left + (ShapeFrameU.Width / 2)) - (ShapeHandleU.Width / 2))	' Ｘ軸基準位置
									ShapeHandleD.Left = ShapeHandleU.Left				' Ｘ軸基準位置
								End With
							Catch ex As Exception
							End Try
						End With
					End If
				End If
		End Select
	End Sub

	Private Sub ShapeHandleR_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ShapeHandleR.MouseUp
		Select Case e.Button
			Case Windows.Forms.MouseButtons.Left
				bDrag = False
				If Not ChkLock.Checked Then					' Controlのサイズを固定している場合は実行しない 2014.8.5
					ShapeHandle_Fix()
				End If
		End Select
	End Sub
#End Region
#Region "ShapeHandleU MouseDown/MouseMove/MouseUp"
	Private Sub ShapeHandleU_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ShapeHandleU.MouseDown
		Select Case e.Button
			Case Windows.Forms.MouseButtons.Left
				If Not (bDrag) Then
					bDrag = True
					ptDragStart = e.Location
				End If
		End Select
	End Sub

	''' <summary>
	''' Mirror of the bottom handle: the bottom edge stays at CtrlTop + CtrlHeight and the top edge
	''' follows this handle's centre, so the side frames move their Top as well as their height.
	''' </summary>
	Private Sub ShapeHandleU_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ShapeHandleU.MouseMove
		Dim ctrl As Control
		Dim Rate As Single
		Select Case e.Button
			Case Windows.Forms.MouseButtons.Left
				If Not ChkLock.Checked Then					' Controlのサイズを固定している場合は実行しない 2014.8.5
					If bDrag Then
						ctrl = CType(sender, Control)
						With ctrl
							.Location = New Point(.Left, .Top + e.Y - ptDragStart.Y)				' 変更分をコントロールに反映
							Try
								With CtrlArrange(CtrlTargetIndex)
									Rate = CSng(.CtrlHeight / .CtrlWidth)			' 固定化している場合は高さと幅の比率を求めておく(1.0 / Rate の処理が必要)
									Control_KeepInside(ctrl, "Detail")									' 移動中コントロールがPictureBoxShape.DisplayRectangle内に収まるか？
									' Pins the top handle CtrlMinHeight above the bottom handle.
									If ShapeHandleD.Top - ShapeHandleU.Top < CtrlMinHeight Then			' Controlの高さが最小の場合は移動をストップ 2014.8.21
										ctrl.Top = ShapeHandleD.Top - CtrlMinHeight				' 最小値にセット
									End If

									ShapeFrameU.Top = CInt(ctrl.Top + (ctrl.Height / 2))				' コントロールのUピッチにドラッグ中コントロールのUピッチを制限->ドラッグ中コントロールのUピッチにFrameのUピッチを合わせる
									' For example, CtrlTop 100 and CtrlHeight 80 fix the bottom at
									' 180; a frame top of 130 gives a height of 50.
									Dim move_Height As Integer = (.CtrlTop + .CtrlHeight) - ShapeFrameU.Top
									Dim move_Width As Integer = CInt(move_Height / Rate)			' 揺れを防ぐために求め直し 2014.7.6
									ShapeFrameL.Height = move_Height						' デバッグの際の視に見やすいようFrameHをそのまま適用
									ShapeFrameL.Top = ShapeFrameU.Top
									ShapeFrameR.Height = ShapeFrameL.Height 			' デバッグの際の視に見やすいようFrameHをそのまま適用
									ShapeFrameR.Top = ShapeFrameL.Top
									ShapeHandleL.Left = CInt(ShapeFrameL.Left - (ShapeHandleL.Width / 2))
									ShapeHandleL.Top = CInt((ShapeFrameL.Top + (ShapeFrameL.Height / 2)) - (ShapeHandleL.Height / 2))
									ShapeHandleR.Left = CInt(ShapeFrameR.Left - (ShapeHandleR.Width / 2))
									ShapeHandleR.Top = ShapeHandleL.Top
								End With
							Catch ex As Exception
							End Try
						End With
					End If
				End If
		End Select
	End Sub
	Private Sub ShapeHandleU_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ShapeHandleU.MouseUp
		Select Case e.Button
			Case Windows.Forms.MouseButtons.Left
				bDrag = False
				If Not ChkLock.Checked Then					' Controlのサイズを固定している場合は実行しない 2014.8.5
					ShapeHandle_Fix()
				End If
		End Select
	End Sub
#End Region
#Region "コントロール作成ボタン領域 - - - - - - - - - - - - - - - - - - - - - "
	''' <summary>
	''' Each creation button passes Control_Add the type name to create; the other two arguments are
	''' the same for every button.
	''' </summary>
	Private Sub BtnAdd1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAdd1.Click
		Control_Add("LABEL", "", -1)
	End Sub

	Private Sub BtnAdd2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAdd2.Click
		Control_Add("TEXTBOX", "", -1)
	End Sub

	Private Sub BtnAdd3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAdd3.Click
		Control_Add("CHECKBOX", "", -1)
	End Sub

	Private Sub BtnAdd4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAdd4.Click
		Control_Add("COMBOBOX", "", -1)
	End Sub

	Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
		Control_Add("PICTUREBOX", "", -1)
	End Sub

	Private Sub BtnAdd6_Click(sender As Object, e As EventArgs) Handles BtnAdd6.Click
		Control_Add("WEBBROWSER", "", -1)
	End Sub

	Private Sub BtnAdd7_Click(sender As Object, e As EventArgs) Handles BtnAdd7.Click
		Control_Add("BUTTON", "", -1)
	End Sub
#End Region
#Region "GridProperty GotFocus"
	''' <summary>
	''' With KeyPreview off, the grid handles its own keystrokes without the form's key handlers
	''' seeing them first.
	''' </summary>
	Private Sub GridProperty_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GridProperty.GotFocus
		KeyPreview = False
	End Sub
#End Region
End Class
