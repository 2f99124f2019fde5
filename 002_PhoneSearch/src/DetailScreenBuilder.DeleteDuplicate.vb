' Deletes or copies designer controls: deletion covers every entry in SelectedCtrl when any are
' selected, otherwise the entry at CtrlTargetIndex. Copying works only on that single target
' entry. Deleted entries stay in CtrlArrange, marked Status "Delete" with Ctrl cleared. Both
' methods ignore any exception.
Option Explicit On

Imports System.Drawing.Drawing2D

Partial Public Class DetailScreenBuilder
    Inherits System.Windows.Forms.Form

    Private Sub Control_Delete()
        Try
            ' Only a selection of two or more asks for confirmation, so a single control is
            ' deleted at once.
            If SelectedCtrlCnt >= 2 Then
                If MessageBox.Show("選択されている全てのコントロールを削除しますか？", "コントロール削除",
                          MessageBoxButtons.YesNo,
                          MessageBoxIcon.Question,
                          MessageBoxDefaultButton.Button1) = DialogResult.No Then
                    Exit Sub
                End If
            End If

            If SelectedCtrlCnt > 0 Then
                For idx1 As Integer = 0 To SelectedCtrlCnt - 1
                    With CtrlArrange(SelectedCtrl(idx1))
                        BaseTabPage.Controls.Remove(.Ctrl)
                        ' The control is taken off the tab page and disposed, and then the
                        ' reference is set to Nothing.
                        If .Ctrl IsNot Nothing Then .Ctrl.Dispose()
                        .Ctrl = Nothing
                        .Status = "Delete"
                        .Selected = False
                        Call CmbControls_ItemChange("Delete", .CtrlName, "")
                    End With
                Next

                ' The selection is reset only after the loop, because the loop reads SelectedCtrl.
                ReDim SelectedCtrl(0)
                SelectedCtrlCnt = 0
                LblMultiSelect.Text = ""
                LblPropertyHeader.Text = ""
            Else
                With CtrlArrange(CtrlTargetIndex)
                    BaseTabPage.Controls.Remove(.Ctrl)
                    If .Ctrl IsNot Nothing Then .Ctrl.Dispose()

                    .Ctrl = Nothing
                    .Status = "Delete"
                    Call CmbControls_ItemChange("Delete", .CtrlName, "")
                End With
            End If

            ' Runs once, after either branch has marked its entries.
            Call TabControl1_Change()

        Catch ex As Exception

        End Try
    End Sub

    Private Sub Control_Duplicate()
        Try
            ' Any nonzero count means multi-select mode, where copying is refused.
            If SelectedCtrlCnt > 0 Then
                MessageBox.Show("複数選択モードでは未対応の機能です。", "コントロール複製",
                          MessageBoxButtons.OK,
                          MessageBoxIcon.Information)
                Exit Sub
            End If

            Call Control_Add(CtrlArrange(CtrlTargetIndex).CtrlType, "Ref", CtrlTargetIndex)

        Catch ex As Exception

        End Try
    End Sub

End Class
