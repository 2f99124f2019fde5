''' <summary>
''' Dialog of the phone-book Excel export and import, one mode per use:
''' COLUMN_PhoneEXP / COLUMN_PhoneIMP / COLUMN_NameEdit: modeless Excel column picker. A clicked
''' column closes it with DialogResult Yes and its 1-based number in ResultTxt; クリア gives OK;
''' キャンセル, ESC and the close box give Cancel.
''' INFO_S_Phone / INFO_E_Phone: modal import confirmation (Cancel aborts) and import result.
''' PROGRESS_Phone / PROGRESSFirst: modeless progress; PhoneImport writes ProgressBar1 and
''' Lbl_Progress2 itself.
''' </summary>
Public Class Dialog1
    ''' <summary> 選択された列番号（1から） </summary>
    Public ResultTxt As String = ""
    Private R_Mode As String = ""
    ''' <summary> 列選択の表示サイズ（ExportConfig / ImportConfig の yobi20～25） </summary>
    Private R_Config As DevClassLib.ClassConfig.TYPE_Config
    Private SagyouWidth As Integer = Screen.PrimaryScreen.WorkingArea.Width
    Private SagyouHeight As Integer = Screen.PrimaryScreen.WorkingArea.Height

    ''' <summary> フォーム創造。flag と opt は全呼出元が False / "" で渡し、未使用 </summary>
    Public Sub New(ByVal mode As String, ByVal flag As Boolean, Optional ByVal opt As String = "",
                   Optional ByVal x As Integer = -1, Optional ByVal y As Integer = -1)
        ' この呼び出しは、デザイナで必要です。
        Me.InitializeComponent()
        Me.R_Mode = mode
        ' -1, -1 centres the dialog; otherwise it opens at the given screen point (the cursor).
        If x = -1 AndAlso y = -1 Then
            Me.StartPosition = FormStartPosition.CenterScreen
        Else
            Me.StartPosition = FormStartPosition.Manual
            Me.Location = New Point(x, y)
        End If
    End Sub

    Private Sub Me_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Select Case R_Mode
            Case "COLUMN_PhoneEXP", "COLUMN_PhoneIMP", "COLUMN_NameEdit"
                Me.Text = "Excel列選択"
                Me.TopMost = True
                Me.CancelButton = BtnColCancel
                PnlColumn.Visible = True
                If R_Mode = "COLUMN_PhoneEXP" Then
                    R_Config = cPhoneExport.ExportConfig
                ElseIf R_Mode = "COLUMN_NameEdit" Then
                    R_Config = cPhoneNameEdit.ExportConfig
                Else
                    R_Config = cPhoneImport.ImportConfig
                    ChkColType.Visible = True
                End If
                ' yobi22 x yobi23 = button size, yobi24 = dialog width (yobi20/21/25 in flpLbl_Disp).
                BtnClear.Size = New Size(CInt(Val(R_Config.M90_yobi22)), CInt(Val(R_Config.M90_yobi23)))
                BtnColCancel.Size = BtnClear.Size
                PnlColBtn.Height = BtnClear.Height + 12
                Me.ClientSize = New Size(CInt(Val(R_Config.M90_yobi24)), Me.ClientSize.Height)
                BtnColCancel.Left = Me.ClientSize.Width - BtnColCancel.Width - 8
                flpLbl_Disp(If(R_Mode = "COLUMN_PhoneIMP" AndAlso cPhoneImport.TargetColumnType, "On", "Off"))
                ' Kept inside the working area when opened near its edges (the callers lift it above
                ' their own bottom edge, which can put it above the screen).
                If Me.Right > SagyouWidth Then Me.Left = SagyouWidth - Me.Width
                If Me.Bottom > SagyouHeight Then Me.Top = SagyouHeight - Me.Height
                If Me.Top < 0 Then Me.Top = 0

            Case "INFO_S_Phone", "INFO_E_Phone"
                Me.ClientSize = New Size(LblInfo.Right + LblInfo.Left, BtnInfoOK.Bottom + LblInfo.Top)
                Me.AcceptButton = BtnInfoOK
                Me.CancelButton = BtnInfoCancel
                PnlInfo.Visible = True
                If R_Mode = "INFO_S_Phone" Then
                    Me.Text = "Excel取込確認"
                    BtnInfoOK.Text = "取込開始"
                    LblInfo.Text = "取込対象件数：　" & cPhoneImport.Import_Cnt & " 件" & vbCrLf & vbCrLf &
                                   "取込を開始しますか？"
                Else
                    Me.Text = "Excel取込結果"
                    BtnInfoCancel.Visible = False
                    BtnInfoOK.Left = (Me.ClientSize.Width - BtnInfoOK.Width) \ 2
                    LblInfo.Text = "取込が完了しました。" & vbCrLf &
                                   "取込対象件数：　" & cPhoneImport.Import_Cnt & " 件" & vbCrLf &
                                   "追加件数：　" & cPhoneImport.Import_AddCnt & " 件" & vbCrLf &
                                   "更新件数：　" & cPhoneImport.Import_UpdCnt & " 件" & vbCrLf &
                                   "対象外件数：　" & cPhoneImport.Import_NoCnt & " 件"
                End If

            Case "PROGRESS_Phone", "PROGRESSFirst"
                ' As in DevClassLib.Progress: hidden while set up, then shown and painted at once,
                ' because the caller keeps the UI thread busy right after Show.
                Me.Visible = False
                Me.Text = "進捗状況"
                Me.ClientSize = New Size(ProgressBar1.Right + ProgressBar1.Left, Lbl_Progress2.Bottom + Lbl_Progress1.Top)
                Me.ControlBox = False
                Me.TopMost = True
                PnlProgress.Visible = True
                If R_Mode = "PROGRESSFirst" Then
                    Lbl_Progress1.Text = "【　ＥＸＣＥＬ読込中　】　しばらくお待ちください。"
                    ProgressBar1.Visible = False
                    Lbl_Progress2.Visible = False
                    Lbl_Progress3.Visible = False
                    Lbl_Progress4.Visible = False
                Else
                    Lbl_Progress1.Text = "【　ＥＸＣＥＬ取込中　】"
                    Lbl_Progress2.Text = cPhoneImport.Proc_cnt1
                    Lbl_Progress4.Text = cPhoneImport.Proc_cnt2
                    ProgressBar1.Minimum = 0
                    ProgressBar1.Maximum = Math.Max(0, cPhoneImport.Proc_Max)
                    ProgressBar1.Value = 0
                End If
                Me.Visible = True
                Me.Refresh()
        End Select
    End Sub

    ''' <summary>
    ''' Rebuilds the column labels from the caller's TargetColumnCount / TargetColumnName.
    ''' "On" (import only) adds each column's row-1 text from the preview under the letter;
    ''' "Off" shows the letters only. PhoneImpPreview calls "Off" after a sheet change.
    ''' </summary>
    Public Sub flpLbl_Disp(ByVal mode As String)
        Dim colCount As Integer
        Dim colName() As String
        Select Case R_Mode
            Case "COLUMN_PhoneEXP"
                colCount = cPhoneExport.TargetColumnCount
                colName = cPhoneExport.TargetColumnName
            Case "COLUMN_NameEdit"
                colCount = cPhoneNameEdit.TargetColumnCount
                colName = cPhoneNameEdit.TargetColumnName
            Case Else
                colCount = cPhoneImport.TargetColumnCount
                colName = cPhoneImport.TargetColumnName
                cPhoneImport.TargetColumnType = (mode = "On")
                ChkColType.Checked = (mode = "On")
        End Select

        ' yobi20 x yobi21 = label size ("On" uses the button width yobi22), yobi25 = max height.
        Dim lblW As Integer = CInt(Val(If(mode = "On", R_Config.M90_yobi22, R_Config.M90_yobi20)))
        Dim lblH As Integer = CInt(Val(R_Config.M90_yobi21))
        Dim wdt As DataTable = Nothing
        If mode = "On" AndAlso cPhoneImpPreview IsNot Nothing Then wdt = cPhoneImpPreview.Wdt

        flpLbl.SuspendLayout()
        Do While flpLbl.Controls.Count > 0
            flpLbl.Controls(0).Dispose()
        Loop
        For i As Integer = 0 To colCount - 1
            Dim lbl As New Label
            lbl.Text = colName(i)
            If wdt IsNot Nothing AndAlso wdt.Rows.Count > 0 AndAlso i < wdt.Columns.Count Then
                lbl.Text &= vbCrLf & wdt.Rows(0)(i).ToString
            End If
            lbl.Tag = i + 1
            lbl.Size = New Size(lblW, lblH)
            lbl.TextAlign = ContentAlignment.MiddleCenter
            lbl.BorderStyle = BorderStyle.FixedSingle
            lbl.BackColor = Color.White
            lbl.Cursor = Cursors.Hand
            AddHandler lbl.Click, AddressOf Lbl_Click
            flpLbl.Controls.Add(lbl)
        Next
        flpLbl.ResumeLayout()

        ' Height for all label rows, capped at yobi25; beyond that flpLbl scrolls.
        Dim perRow As Integer = Math.Max(1, (Me.ClientSize.Width - 6 - SystemInformation.VerticalScrollBarWidth) \ (lblW + 6))
        Dim rows As Integer = Math.Max(1, (colCount + perRow - 1) \ perRow)
        Dim h As Integer = PnlColTop.Height + rows * (lblH + 6) + 8 + PnlColBtn.Height
        Me.ClientSize = New Size(Me.ClientSize.Width, Math.Min(h, CInt(Val(R_Config.M90_yobi25))))
    End Sub

    Private Sub Lbl_Click(sender As Object, e As EventArgs)
        ResultTxt = CStr(CType(sender, Label).Tag)
        Me.DialogResult = DialogResult.Yes
        Me.Close()
    End Sub

    Private Sub BtnClear_Click(sender As Object, e As EventArgs) Handles BtnClear.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub BtnColCancel_Click(sender As Object, e As EventArgs) Handles BtnColCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub ChkColType_Click(sender As Object, e As EventArgs) Handles ChkColType.Click
        flpLbl_Disp(If(ChkColType.Checked, "On", "Off"))
    End Sub

    Private Sub Me_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' A modeless close by the close box leaves None; the callers read it as Cancel.
        If Me.DialogResult = DialogResult.None Then Me.DialogResult = DialogResult.Cancel
    End Sub
End Class
