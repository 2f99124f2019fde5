<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class PhoneExport
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.flpDialogList = New System.Windows.Forms.FlowLayoutPanel()
        Me.BtnPreview = New System.Windows.Forms.Button()
        Me.RBtnOutMode2 = New System.Windows.Forms.RadioButton()
        Me.RBtnOutMode1 = New System.Windows.Forms.RadioButton()
        Me.BtnSetting = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'flpDialogList
        '
        Me.flpDialogList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
        Or System.Windows.Forms.AnchorStyles.Left) _
        Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.flpDialogList.AutoScroll = True
        Me.flpDialogList.BackColor = System.Drawing.SystemColors.Control
        Me.flpDialogList.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.flpDialogList.Location = New System.Drawing.Point(5, 40)
        Me.flpDialogList.Name = "flpDialogList"
        Me.flpDialogList.Size = New System.Drawing.Size(571, 66)
        Me.flpDialogList.TabIndex = 1058
        '
        'BtnPreview
        '
        Me.BtnPreview.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnPreview.Location = New System.Drawing.Point(297, 4)
        Me.BtnPreview.Name = "BtnPreview"
        Me.BtnPreview.Size = New System.Drawing.Size(107, 32)
        Me.BtnPreview.TabIndex = 22
        Me.BtnPreview.Text = "プレビュー表示"
        Me.BtnPreview.UseVisualStyleBackColor = True
        '
        'RBtnOutMode2
        '
        Me.RBtnOutMode2.AutoSize = True
        Me.RBtnOutMode2.Font = New System.Drawing.Font("Meiryo UI", 11.25!)
        Me.RBtnOutMode2.Location = New System.Drawing.Point(76, 7)
        Me.RBtnOutMode2.Name = "RBtnOutMode2"
        Me.RBtnOutMode2.Size = New System.Drawing.Size(89, 23)
        Me.RBtnOutMode2.TabIndex = 11
        Me.RBtnOutMode2.Text = "モバイル用"
        Me.RBtnOutMode2.UseVisualStyleBackColor = True
        '
        'RBtnOutMode1
        '
        Me.RBtnOutMode1.AutoSize = True
        Me.RBtnOutMode1.Checked = True
        Me.RBtnOutMode1.Font = New System.Drawing.Font("Meiryo UI", 11.25!)
        Me.RBtnOutMode1.Location = New System.Drawing.Point(9, 7)
        Me.RBtnOutMode1.Name = "RBtnOutMode1"
        Me.RBtnOutMode1.Size = New System.Drawing.Size(57, 23)
        Me.RBtnOutMode1.TabIndex = 10
        Me.RBtnOutMode1.TabStop = True
        Me.RBtnOutMode1.Text = "通常"
        Me.RBtnOutMode1.UseVisualStyleBackColor = True
        '
        'BtnSetting
        '
        Me.BtnSetting.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnSetting.Location = New System.Drawing.Point(184, 4)
        Me.BtnSetting.Name = "BtnSetting"
        Me.BtnSetting.Size = New System.Drawing.Size(107, 32)
        Me.BtnSetting.TabIndex = 21
        Me.BtnSetting.Text = "設定変更"
        Me.BtnSetting.UseVisualStyleBackColor = True
        '
        'PhoneExport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(581, 111)
        Me.Controls.Add(Me.BtnSetting)
        Me.Controls.Add(Me.RBtnOutMode2)
        Me.Controls.Add(Me.RBtnOutMode1)
        Me.Controls.Add(Me.BtnPreview)
        Me.Controls.Add(Me.flpDialogList)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PhoneExport"
        Me.Text = "PhoneExport"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents flpDialogList As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents BtnPreview As System.Windows.Forms.Button
    Friend WithEvents RBtnOutMode2 As System.Windows.Forms.RadioButton
    Friend WithEvents RBtnOutMode1 As System.Windows.Forms.RadioButton
    Friend WithEvents BtnSetting As System.Windows.Forms.Button
End Class
