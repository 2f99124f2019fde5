<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Dialog1
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.PnlColumn = New System.Windows.Forms.Panel()
        Me.flpLbl = New System.Windows.Forms.FlowLayoutPanel()
        Me.PnlColBtn = New System.Windows.Forms.Panel()
        Me.BtnClear = New System.Windows.Forms.Button()
        Me.BtnColCancel = New System.Windows.Forms.Button()
        Me.PnlColTop = New System.Windows.Forms.Panel()
        Me.LblColMsg = New System.Windows.Forms.Label()
        Me.ChkColType = New System.Windows.Forms.CheckBox()
        Me.PnlInfo = New System.Windows.Forms.Panel()
        Me.LblInfo = New System.Windows.Forms.Label()
        Me.BtnInfoOK = New System.Windows.Forms.Button()
        Me.BtnInfoCancel = New System.Windows.Forms.Button()
        Me.PnlProgress = New System.Windows.Forms.Panel()
        Me.Lbl_Progress1 = New System.Windows.Forms.Label()
        Me.Lbl_Progress3 = New System.Windows.Forms.Label()
        Me.Lbl_Progress4 = New System.Windows.Forms.Label()
        Me.Lbl_Progress2 = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.PnlColumn.SuspendLayout()
        Me.PnlColBtn.SuspendLayout()
        Me.PnlColTop.SuspendLayout()
        Me.PnlInfo.SuspendLayout()
        Me.PnlProgress.SuspendLayout()
        Me.SuspendLayout()
        '
        'PnlColumn
        '
        Me.PnlColumn.Controls.Add(Me.flpLbl)
        Me.PnlColumn.Controls.Add(Me.PnlColBtn)
        Me.PnlColumn.Controls.Add(Me.PnlColTop)
        Me.PnlColumn.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlColumn.Location = New System.Drawing.Point(0, 0)
        Me.PnlColumn.Name = "PnlColumn"
        Me.PnlColumn.Size = New System.Drawing.Size(550, 380)
        Me.PnlColumn.TabIndex = 0
        Me.PnlColumn.Visible = False
        '
        'flpLbl
        '
        Me.flpLbl.AutoScroll = True
        Me.flpLbl.BackColor = System.Drawing.Color.WhiteSmoke
        Me.flpLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flpLbl.Location = New System.Drawing.Point(0, 30)
        Me.flpLbl.Name = "flpLbl"
        Me.flpLbl.Padding = New System.Windows.Forms.Padding(3)
        Me.flpLbl.Size = New System.Drawing.Size(550, 303)
        Me.flpLbl.TabIndex = 1
        '
        'PnlColBtn
        '
        Me.PnlColBtn.Controls.Add(Me.BtnClear)
        Me.PnlColBtn.Controls.Add(Me.BtnColCancel)
        Me.PnlColBtn.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PnlColBtn.Location = New System.Drawing.Point(0, 333)
        Me.PnlColBtn.Name = "PnlColBtn"
        Me.PnlColBtn.Size = New System.Drawing.Size(550, 47)
        Me.PnlColBtn.TabIndex = 2
        '
        'BtnClear
        '
        Me.BtnClear.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnClear.Location = New System.Drawing.Point(8, 6)
        Me.BtnClear.Name = "BtnClear"
        Me.BtnClear.Size = New System.Drawing.Size(80, 35)
        Me.BtnClear.TabIndex = 0
        Me.BtnClear.Text = "クリア"
        Me.BtnClear.UseVisualStyleBackColor = True
        '
        'BtnColCancel
        '
        Me.BtnColCancel.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnColCancel.Location = New System.Drawing.Point(462, 6)
        Me.BtnColCancel.Name = "BtnColCancel"
        Me.BtnColCancel.Size = New System.Drawing.Size(80, 35)
        Me.BtnColCancel.TabIndex = 1
        Me.BtnColCancel.Text = "キャンセル"
        Me.BtnColCancel.UseVisualStyleBackColor = True
        '
        'PnlColTop
        '
        Me.PnlColTop.Controls.Add(Me.LblColMsg)
        Me.PnlColTop.Controls.Add(Me.ChkColType)
        Me.PnlColTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlColTop.Location = New System.Drawing.Point(0, 0)
        Me.PnlColTop.Name = "PnlColTop"
        Me.PnlColTop.Size = New System.Drawing.Size(550, 30)
        Me.PnlColTop.TabIndex = 0
        '
        'LblColMsg
        '
        Me.LblColMsg.AutoSize = True
        Me.LblColMsg.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblColMsg.Location = New System.Drawing.Point(8, 7)
        Me.LblColMsg.Name = "LblColMsg"
        Me.LblColMsg.Size = New System.Drawing.Size(200, 17)
        Me.LblColMsg.TabIndex = 0
        Me.LblColMsg.Text = "Excel列を選択してください。"
        '
        'ChkColType
        '
        Me.ChkColType.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ChkColType.AutoSize = True
        Me.ChkColType.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ChkColType.Location = New System.Drawing.Point(400, 6)
        Me.ChkColType.Name = "ChkColType"
        Me.ChkColType.Size = New System.Drawing.Size(140, 19)
        Me.ChkColType.TabIndex = 1
        Me.ChkColType.Text = "1行目の見出しを表示"
        Me.ChkColType.UseVisualStyleBackColor = True
        Me.ChkColType.Visible = False
        '
        'PnlInfo
        '
        Me.PnlInfo.Controls.Add(Me.LblInfo)
        Me.PnlInfo.Controls.Add(Me.BtnInfoOK)
        Me.PnlInfo.Controls.Add(Me.BtnInfoCancel)
        Me.PnlInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlInfo.Location = New System.Drawing.Point(0, 0)
        Me.PnlInfo.Name = "PnlInfo"
        Me.PnlInfo.Size = New System.Drawing.Size(550, 380)
        Me.PnlInfo.TabIndex = 1
        Me.PnlInfo.Visible = False
        '
        'LblInfo
        '
        Me.LblInfo.Font = New System.Drawing.Font("Meiryo UI", 12.0!)
        Me.LblInfo.Location = New System.Drawing.Point(12, 8)
        Me.LblInfo.Name = "LblInfo"
        Me.LblInfo.Size = New System.Drawing.Size(360, 150)
        Me.LblInfo.TabIndex = 2
        Me.LblInfo.Text = "LblInfo"
        '
        'BtnInfoOK
        '
        Me.BtnInfoOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.BtnInfoOK.Font = New System.Drawing.Font("Meiryo UI", 12.0!)
        Me.BtnInfoOK.Location = New System.Drawing.Point(80, 164)
        Me.BtnInfoOK.Name = "BtnInfoOK"
        Me.BtnInfoOK.Size = New System.Drawing.Size(120, 40)
        Me.BtnInfoOK.TabIndex = 0
        Me.BtnInfoOK.Text = "OK"
        Me.BtnInfoOK.UseVisualStyleBackColor = True
        '
        'BtnInfoCancel
        '
        Me.BtnInfoCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnInfoCancel.Font = New System.Drawing.Font("Meiryo UI", 12.0!)
        Me.BtnInfoCancel.Location = New System.Drawing.Point(216, 164)
        Me.BtnInfoCancel.Name = "BtnInfoCancel"
        Me.BtnInfoCancel.Size = New System.Drawing.Size(120, 40)
        Me.BtnInfoCancel.TabIndex = 1
        Me.BtnInfoCancel.Text = "キャンセル"
        Me.BtnInfoCancel.UseVisualStyleBackColor = True
        '
        'PnlProgress
        '
        Me.PnlProgress.BackColor = System.Drawing.Color.Gainsboro
        Me.PnlProgress.Controls.Add(Me.Lbl_Progress1)
        Me.PnlProgress.Controls.Add(Me.Lbl_Progress3)
        Me.PnlProgress.Controls.Add(Me.Lbl_Progress4)
        Me.PnlProgress.Controls.Add(Me.Lbl_Progress2)
        Me.PnlProgress.Controls.Add(Me.ProgressBar1)
        Me.PnlProgress.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlProgress.Location = New System.Drawing.Point(0, 0)
        Me.PnlProgress.Name = "PnlProgress"
        Me.PnlProgress.Size = New System.Drawing.Size(550, 380)
        Me.PnlProgress.TabIndex = 2
        Me.PnlProgress.Visible = False
        '
        'Lbl_Progress1
        '
        Me.Lbl_Progress1.BackColor = System.Drawing.Color.Gainsboro
        Me.Lbl_Progress1.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Lbl_Progress1.Location = New System.Drawing.Point(43, 25)
        Me.Lbl_Progress1.Name = "Lbl_Progress1"
        Me.Lbl_Progress1.Size = New System.Drawing.Size(426, 21)
        Me.Lbl_Progress1.TabIndex = 1021
        Me.Lbl_Progress1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lbl_Progress3
        '
        Me.Lbl_Progress3.BackColor = System.Drawing.Color.Gainsboro
        Me.Lbl_Progress3.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Lbl_Progress3.Location = New System.Drawing.Point(238, 120)
        Me.Lbl_Progress3.Name = "Lbl_Progress3"
        Me.Lbl_Progress3.Size = New System.Drawing.Size(45, 21)
        Me.Lbl_Progress3.TabIndex = 1020
        Me.Lbl_Progress3.Text = "／"
        Me.Lbl_Progress3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lbl_Progress4
        '
        Me.Lbl_Progress4.BackColor = System.Drawing.Color.Gainsboro
        Me.Lbl_Progress4.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Lbl_Progress4.Location = New System.Drawing.Point(307, 120)
        Me.Lbl_Progress4.Name = "Lbl_Progress4"
        Me.Lbl_Progress4.Size = New System.Drawing.Size(123, 21)
        Me.Lbl_Progress4.TabIndex = 1019
        Me.Lbl_Progress4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lbl_Progress2
        '
        Me.Lbl_Progress2.BackColor = System.Drawing.Color.Gainsboro
        Me.Lbl_Progress2.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Lbl_Progress2.Location = New System.Drawing.Point(98, 120)
        Me.Lbl_Progress2.Name = "Lbl_Progress2"
        Me.Lbl_Progress2.Size = New System.Drawing.Size(123, 21)
        Me.Lbl_Progress2.TabIndex = 1018
        Me.Lbl_Progress2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(43, 59)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(426, 42)
        Me.ProgressBar1.TabIndex = 0
        '
        'Dialog1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(550, 380)
        Me.Controls.Add(Me.PnlColumn)
        Me.Controls.Add(Me.PnlInfo)
        Me.Controls.Add(Me.PnlProgress)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Dialog1"
        Me.ShowInTaskbar = False
        Me.Text = "Dialog1"
        Me.PnlColumn.ResumeLayout(False)
        Me.PnlColBtn.ResumeLayout(False)
        Me.PnlColTop.ResumeLayout(False)
        Me.PnlColTop.PerformLayout()
        Me.PnlInfo.ResumeLayout(False)
        Me.PnlProgress.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents PnlColumn As Panel
    Friend WithEvents flpLbl As FlowLayoutPanel
    Friend WithEvents PnlColBtn As Panel
    Friend WithEvents BtnClear As Button
    Friend WithEvents BtnColCancel As Button
    Friend WithEvents PnlColTop As Panel
    Friend WithEvents LblColMsg As Label
    Friend WithEvents ChkColType As CheckBox
    Friend WithEvents PnlInfo As Panel
    Friend WithEvents LblInfo As Label
    Friend WithEvents BtnInfoOK As Button
    Friend WithEvents BtnInfoCancel As Button
    Friend WithEvents PnlProgress As Panel
    Friend WithEvents Lbl_Progress1 As Label
    Friend WithEvents Lbl_Progress3 As Label
    Friend WithEvents Lbl_Progress4 As Label
    Friend WithEvents Lbl_Progress2 As Label
    Friend WithEvents ProgressBar1 As ProgressBar
End Class
