' Declares the designer half of a partial Windows Forms form: WithEvents fields for two tab pages,
' a two-column grid, a combo box, edge and frame labels, buttons, a context menu and a lock check
' box. It also holds private state: an ADODB connection, tab-order records with a count, form
' size, a line number, default font settings, the tab page being edited, records of arranged
' controls, selected indices and a drag start point. Dispose frees the designer's component
' container before handing off to the base form's disposal.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class DetailScreenBuilder
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base form is still disposed even if freeing the
        ' component container throws.
        Try
            ' The container is freed only on an explicit Dispose (disposing is True), not during
            ' finalization. It is Nothing when the designer created no non-visual components, so
            ' the check avoids calling Dispose on Nothing.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods elsewhere in the partial class bind to these controls' events
    ''' through Handles clauses.
    ''' </summary>
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents Pf_OK As System.Windows.Forms.Button
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents GridProperty As System.Windows.Forms.DataGridView
    Friend WithEvents CmbControls As System.Windows.Forms.ComboBox
    Friend WithEvents ShapeHandleL As System.Windows.Forms.Label
    Friend WithEvents ShapeHandleU As System.Windows.Forms.Label
    Friend WithEvents ShapeHandleR As System.Windows.Forms.Label
    Friend WithEvents ShapeHandleD As System.Windows.Forms.Label
    Friend WithEvents ShapeFrameR As System.Windows.Forms.Label
    Friend WithEvents ShapeFrameL As System.Windows.Forms.Label
    Friend WithEvents ShapeFrameD As System.Windows.Forms.Label
    Friend WithEvents ShapeFrameU As System.Windows.Forms.Label
    Friend WithEvents TxtDummy As System.Windows.Forms.TextBox
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents LblPropertyMsg As System.Windows.Forms.Label
    Friend WithEvents BtnAdd1 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents BtnAdd2 As System.Windows.Forms.Button
    Friend WithEvents BtnAdd3 As System.Windows.Forms.Button
    Friend WithEvents BtnAdd4 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents BtnAdd6 As System.Windows.Forms.Button
    Friend WithEvents BtnAdd7 As System.Windows.Forms.Button
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents LblConfigName As System.Windows.Forms.Label
    Friend WithEvents LblLine As System.Windows.Forms.Label
    Friend WithEvents MenuCtrl As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ChkLock As System.Windows.Forms.CheckBox
    Friend WithEvents LblMultiSelect As System.Windows.Forms.Label
    Friend WithEvents LblPropertyHeader As System.Windows.Forms.Label
    Friend WithEvents LblRectU As System.Windows.Forms.Label
    Friend WithEvents LblRectD As System.Windows.Forms.Label
    Friend WithEvents LblRectR As System.Windows.Forms.Label
    Friend WithEvents LblRectL As System.Windows.Forms.Label
    Friend WithEvents btnSave As System.Windows.Forms.Button

    ''' <summary>
    ''' The single As clause declares both names as String.
    ''' </summary>
    Private HiKg, HiKan As String       '配色定義

    Private cnn As ADODB.Connection

    Private tabIndexInfo() As tabIndexInfo_type
    Private tabIndexInfo_Cnt As Integer


    Private Const MAX_DevArrange_yobi As Integer = 99 '全角が入った時用の退避サイズ加算（デバイスコード表)

    Private Form_Height As Integer                  '高さ(Windows標準枠は含まない）
    Private Form_Width As Integer                   '幅

    Private ConfigEndLine As Long              'コンフィグ行

    '画面基本部分用
    Private Const DEFAULT_FONT_NAME As String = "MS UI Gothic"
    ''' <summary>
    ''' Held as a Double, but a Font constructor takes a Single point size, so the value is narrowed
    ''' when passed; 11.25 is 45/4 and converts exactly.
    ''' </summary>
    Private Const DEFAULT_FONT_SIZE As Double = 11.25

    '配置されているコントロール管理
    Private BaseTabPage As TabPage                          '編集中のタブページ

    Private CtrlArrange() As CtrlArrange_Type              '配置されているコントロールの個数を把握する

    Private SelectedCtrl() As Integer                       '選択されているコントロールのIndex

    ''' <summary>
    ''' As a Point structure it starts at (0, 0) until code assigns it.
    ''' </summary>
    Private ptDragStart As Point                                'ドラッグされた時のマウスポインタの位置

End Class
