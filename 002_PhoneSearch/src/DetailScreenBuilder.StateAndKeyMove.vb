' Lets the user nudge arranged controls on the form one pixel at a time with the arrow keys.
' Me_KeyDown passes arrow keys to Control_Move. Control_Move moves either every entry listed in
' SelectedCtrl, when SelectedCtrlCnt is above zero, or only the entry at CtrlTargetIndex. It
' writes the new position back into that CtrlArrange entry and marks it "Move". After a move, the
' selection frame and the property grid are redrawn for the target entry.
Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms.ComboBox

Partial Public Class DetailScreenBuilder
    Inherits System.Windows.Forms.Form

    Private lobjDevice As New ADODB.Recordset
    Private ht_Pic As New Hashtable
    Private ht_Web As New Hashtable
    Private ht_File As New Hashtable
    Private ht_GetName As New Hashtable
    Private CtrlArrange_ConfigCnt As Integer = 0
    Private Ini_Other As String = ""
    Private wDevice_Cnt As Short = 0

    ''' <summary>
    ''' Indexes run from 0 to 4, so this holds five start lines.
    ''' </summary>
    Private ConfigStartLine(4) As Long

    Private ShapeHandleTargetName As String = ""

    Private CtrlArrangeCnt As Integer = 0

    ''' <summary>
    ''' -1 means no control is targeted, and Control_Move does nothing until this lies in 0 to
    ''' CtrlArrangeCnt - 1.
    ''' </summary>
    Private CtrlTargetIndex As Integer = -1 'コントロールの番号
    Private CtrlTargetName As String = ""
    ''' <summary>
    ''' When above zero, a key move applies to the first SelectedCtrlCnt indexes in SelectedCtrl
    ''' instead of only the target.
    ''' </summary>
    Private SelectedCtrlCnt As Integer = 0

    Private GridPropertyTargetName As String = ""
    Private CtrlMinWidth As Integer = 22
    Private CtrlMinHeight As Integer = 22
    Private R_ProcName As String = ""

    Private bDrag As Boolean = False  '追加(2009/1/19)
    Private IsMultiDrag As Boolean = False

    Public Sub New(Optional ByVal procName As String = "DevArrangeDetail",
                   Optional ByVal optMode As String = "",
                   Optional ByVal optData As String = "")
        InitializeComponent()
        ' Defaults to DevArrangeDetail when the caller gives no name; optMode and optData are not
        ' stored here.
        R_ProcName = procName
    End Sub

    ''ファンクションキー
    Private Sub Me_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        Select Case e.KeyCode
            Case Keys.Left, Keys.Right, Keys.Up, Keys.Down
                Call Control_Move(e)
        End Select

    End Sub

    'コントロールをキー入力により移動
    Private Sub Control_Move(e As System.Windows.Forms.KeyEventArgs)
        ' Arrow keys are left to the property grid while it has focus, so editing there does not
        ' move controls.
        If Me.ActiveControl.Name = GridProperty.Name Then Exit Sub
        If CtrlTargetIndex < 0 Then Exit Sub
        If CtrlTargetIndex >= CtrlArrangeCnt Then Exit Sub

        Try
            Dim wCtrl As Control
            If SelectedCtrlCnt > 0 Then
                For i As Integer = 0 To SelectedCtrlCnt - 1
                    With CtrlArrange(SelectedCtrl(i))
                        ' Entries whose name starts with (Tab are not moved, but they can still
                        ' trigger the redraw below when they are the target.
                        If .CtrlName.StartsWith("(Tab") = False Then
                            wCtrl = CtrlArrange(SelectedCtrl(i)).Ctrl
                            Select Case e.KeyCode
                                Case Keys.Up
                                    wCtrl.Top -= 1
                                    ' The stored position is read back from the control after the
                                    ' change; for example, Up on Top 40 gives 39, and CtrlTop is
                                    ' set to 39.
                                    .CtrlTop = wCtrl.Top
                                Case Keys.Down
                                    wCtrl.Top += 1
                                    .CtrlTop = wCtrl.Top
                                Case Keys.Left
                                    wCtrl.Left -= 1
                                    .CtrlLeft = wCtrl.Left
                                Case Keys.Right
                                    wCtrl.Left += 1
                                    .CtrlLeft = wCtrl.Left
                                Case Else
                                    Exit Sub
                            End Select
                            .Status = "Move"
                        End If

                        ' The frame and grid are redrawn once, when the loop reaches the target
                        ' entry, using MultiEdit mode.
                        If SelectedCtrl(i) = CtrlTargetIndex Then
                            '座標の枠表示
                            Call ShapeHandle_Init("MultiEdit", CtrlTargetIndex)
                            Call GridProperty_Disp(CtrlArrange(CtrlTargetIndex).CtrlName)
                        End If
                    End With
                Next
            Else
                With CtrlArrange(CtrlTargetIndex)
                    ' A lone (Tab entry is left in place, with no status change and no redraw.
                    If .CtrlName.StartsWith("(Tab") Then
                        Exit Sub
                    End If
                    wCtrl = CtrlArrange(CtrlTargetIndex).Ctrl

                    Select Case e.KeyCode
                        Case Keys.Up
                            wCtrl.Top -= 1
                            .CtrlTop = wCtrl.Top
                        Case Keys.Down
                            wCtrl.Top += 1
                            .CtrlTop = wCtrl.Top
                        Case Keys.Left
                            wCtrl.Left -= 1
                            .CtrlLeft = wCtrl.Left
                        Case Keys.Right
                            wCtrl.Left += 1
                            .CtrlLeft = wCtrl.Left
                        Case Else
                            Exit Sub
                    End Select
                    .Status = "Move"
                    '座標の枠表示
                    Call ShapeHandle_Init("Edit", CtrlTargetIndex)
                    Call GridProperty_Disp(CtrlArrange(CtrlTargetIndex).CtrlName)
                End With
            End If
        Catch ex As Exception
        End Try

    End Sub

End Class
