<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PhoneNameEdit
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
        Me.components = New System.ComponentModel.Container()
        Me.Cmb_DispScaling = New System.Windows.Forms.ComboBox()
        Me.BtnPreview = New System.Windows.Forms.Button()
        Me.MeisaiGridView = New System.Windows.Forms.DataGridView()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.RadioButton4 = New System.Windows.Forms.RadioButton()
        Me.RadioButton3 = New System.Windows.Forms.RadioButton()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.BtnSave = New System.Windows.Forms.Button()
        Me.BtnExcelColCreate = New System.Windows.Forms.Button()
        Me.CmbTarget = New System.Windows.Forms.ComboBox()
        Me.BtnDepartEdit = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.PnlDepartEdit = New System.Windows.Forms.Panel()
        Me.LblDepartEditGuide = New System.Windows.Forms.Label()
        Me.GridDepartEdit = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BtnDepartClose = New System.Windows.Forms.Button()
        Me.BtnDepartOK = New System.Windows.Forms.Button()
        Me.PnlFoot = New System.Windows.Forms.Panel()
        Me.UpDownCol = New System.Windows.Forms.NumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        CType(Me.MeisaiGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.PnlDepartEdit.SuspendLayout()
        CType(Me.GridDepartEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PnlFoot.SuspendLayout()
        CType(Me.UpDownCol, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Cmb_DispScaling
        '
        Me.Cmb_DispScaling.BackColor = System.Drawing.Color.LightGray
        Me.Cmb_DispScaling.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cmb_DispScaling.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Cmb_DispScaling.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Cmb_DispScaling.FormattingEnabled = True
        Me.Cmb_DispScaling.Location = New System.Drawing.Point(2, 2)
        Me.Cmb_DispScaling.Name = "Cmb_DispScaling"
        Me.Cmb_DispScaling.Size = New System.Drawing.Size(68, 25)
        Me.Cmb_DispScaling.TabIndex = 10
        '
        'BtnPreview
        '
        Me.BtnPreview.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnPreview.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.BtnPreview.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnPreview.ForeColor = System.Drawing.Color.Black
        Me.BtnPreview.Location = New System.Drawing.Point(438, 1)
        Me.BtnPreview.Name = "BtnPreview"
        Me.BtnPreview.Size = New System.Drawing.Size(94, 29)
        Me.BtnPreview.TabIndex = 35
        Me.BtnPreview.Text = "プレビュー"
        Me.BtnPreview.UseVisualStyleBackColor = False
        '
        'MeisaiGridView
        '
        Me.MeisaiGridView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MeisaiGridView.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        Me.MeisaiGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.MeisaiGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke
        Me.MeisaiGridView.Location = New System.Drawing.Point(4, 64)
        Me.MeisaiGridView.Margin = New System.Windows.Forms.Padding(4)
        Me.MeisaiGridView.Name = "MeisaiGridView"
        Me.MeisaiGridView.RowTemplate.Height = 21
        Me.MeisaiGridView.Size = New System.Drawing.Size(596, 495)
        Me.MeisaiGridView.TabIndex = 1021
        Me.MeisaiGridView.TabStop = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RadioButton4)
        Me.GroupBox1.Controls.Add(Me.RadioButton3)
        Me.GroupBox1.Controls.Add(Me.RadioButton1)
        Me.GroupBox1.Controls.Add(Me.RadioButton2)
        Me.GroupBox1.Location = New System.Drawing.Point(31, 74)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(190, 52)
        Me.GroupBox1.TabIndex = 1040
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Visible = False
        '
        'RadioButton4
        '
        Me.RadioButton4.AutoSize = True
        Me.RadioButton4.Location = New System.Drawing.Point(88, 11)
        Me.RadioButton4.Name = "RadioButton4"
        Me.RadioButton4.Size = New System.Drawing.Size(95, 16)
        Me.RadioButton4.TabIndex = 22
        Me.RadioButton4.Text = "50音 (管理者)"
        Me.RadioButton4.UseVisualStyleBackColor = True
        '
        'RadioButton3
        '
        Me.RadioButton3.AutoSize = True
        Me.RadioButton3.Location = New System.Drawing.Point(88, 30)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Size = New System.Drawing.Size(71, 16)
        Me.RadioButton3.TabIndex = 24
        Me.RadioButton3.Text = "検索結果"
        Me.RadioButton3.UseVisualStyleBackColor = True
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Location = New System.Drawing.Point(8, 10)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(47, 16)
        Me.RadioButton1.TabIndex = 21
        Me.RadioButton1.Text = "50音"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(8, 30)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(72, 16)
        Me.RadioButton2.TabIndex = 23
        Me.RadioButton2.Text = "パーソナル"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'BtnSave
        '
        Me.BtnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnSave.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.BtnSave.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnSave.ForeColor = System.Drawing.Color.Black
        Me.BtnSave.Location = New System.Drawing.Point(543, 1)
        Me.BtnSave.Name = "BtnSave"
        Me.BtnSave.Size = New System.Drawing.Size(57, 29)
        Me.BtnSave.TabIndex = 40
        Me.BtnSave.Text = "保存"
        Me.BtnSave.UseVisualStyleBackColor = False
        '
        'BtnExcelColCreate
        '
        Me.BtnExcelColCreate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnExcelColCreate.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.BtnExcelColCreate.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnExcelColCreate.ForeColor = System.Drawing.Color.Black
        Me.BtnExcelColCreate.Location = New System.Drawing.Point(438, 32)
        Me.BtnExcelColCreate.Name = "BtnExcelColCreate"
        Me.BtnExcelColCreate.Size = New System.Drawing.Size(94, 29)
        Me.BtnExcelColCreate.TabIndex = 30
        Me.BtnExcelColCreate.Text = "列名自動作成"
        Me.BtnExcelColCreate.UseVisualStyleBackColor = False
        '
        'CmbTarget
        '
        Me.CmbTarget.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbTarget.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CmbTarget.FormattingEnabled = True
        Me.CmbTarget.Location = New System.Drawing.Point(6, 18)
        Me.CmbTarget.Name = "CmbTarget"
        Me.CmbTarget.Size = New System.Drawing.Size(181, 25)
        Me.CmbTarget.TabIndex = 1041
        '
        'BtnDepartEdit
        '
        Me.BtnDepartEdit.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.BtnDepartEdit.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnDepartEdit.ForeColor = System.Drawing.Color.Black
        Me.BtnDepartEdit.Location = New System.Drawing.Point(192, 16)
        Me.BtnDepartEdit.Name = "BtnDepartEdit"
        Me.BtnDepartEdit.Size = New System.Drawing.Size(70, 29)
        Me.BtnDepartEdit.TabIndex = 1042
        Me.BtnDepartEdit.Text = "部門設定"
        Me.BtnDepartEdit.UseVisualStyleBackColor = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.BtnDepartEdit)
        Me.GroupBox2.Controls.Add(Me.CmbTarget)
        Me.GroupBox2.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me.GroupBox2.Location = New System.Drawing.Point(84, 7)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(268, 51)
        Me.GroupBox2.TabIndex = 1044
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "カスタマイズ対象"
        '
        'PnlDepartEdit
        '
        Me.PnlDepartEdit.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PnlDepartEdit.BackColor = System.Drawing.Color.Khaki
        Me.PnlDepartEdit.Controls.Add(Me.LblDepartEditGuide)
        Me.PnlDepartEdit.Controls.Add(Me.GridDepartEdit)
        Me.PnlDepartEdit.Controls.Add(Me.BtnDepartClose)
        Me.PnlDepartEdit.Controls.Add(Me.BtnDepartOK)
        Me.PnlDepartEdit.Location = New System.Drawing.Point(4, 64)
        Me.PnlDepartEdit.Name = "PnlDepartEdit"
        Me.PnlDepartEdit.Size = New System.Drawing.Size(596, 527)
        Me.PnlDepartEdit.TabIndex = 1045
        Me.PnlDepartEdit.Visible = False
        '
        'LblDepartEditGuide
        '
        Me.LblDepartEditGuide.AutoSize = True
        Me.LblDepartEditGuide.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me.LblDepartEditGuide.Location = New System.Drawing.Point(8, 11)
        Me.LblDepartEditGuide.Name = "LblDepartEditGuide"
        Me.LblDepartEditGuide.Size = New System.Drawing.Size(119, 15)
        Me.LblDepartEditGuide.TabIndex = 44
        Me.LblDepartEditGuide.Text = "LblDepartEditGuide"
        '
        'GridDepartEdit
        '
        Me.GridDepartEdit.AllowUserToAddRows = False
        Me.GridDepartEdit.AllowUserToDeleteRows = False
        Me.GridDepartEdit.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GridDepartEdit.BackgroundColor = System.Drawing.Color.Khaki
        Me.GridDepartEdit.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GridDepartEdit.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2, Me.Column3})
        Me.GridDepartEdit.Location = New System.Drawing.Point(4, 34)
        Me.GridDepartEdit.Name = "GridDepartEdit"
        Me.GridDepartEdit.RowTemplate.Height = 21
        Me.GridDepartEdit.Size = New System.Drawing.Size(589, 490)
        Me.GridDepartEdit.TabIndex = 43
        '
        'Column1
        '
        Me.Column1.HeaderText = "部門名"
        Me.Column1.Name = "Column1"
        Me.Column1.Width = 120
        '
        'Column2
        '
        Me.Column2.HeaderText = "パスワード"
        Me.Column2.Name = "Column2"
        Me.Column2.Width = 120
        '
        'Column3
        '
        Me.Column3.HeaderText = "レイアウト番号"
        Me.Column3.Name = "Column3"
        '
        'BtnDepartClose
        '
        Me.BtnDepartClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnDepartClose.BackColor = System.Drawing.Color.Gold
        Me.BtnDepartClose.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnDepartClose.ForeColor = System.Drawing.Color.Black
        Me.BtnDepartClose.Location = New System.Drawing.Point(563, 2)
        Me.BtnDepartClose.Name = "BtnDepartClose"
        Me.BtnDepartClose.Size = New System.Drawing.Size(29, 29)
        Me.BtnDepartClose.TabIndex = 42
        Me.BtnDepartClose.Text = "×"
        Me.BtnDepartClose.UseVisualStyleBackColor = False
        '
        'BtnDepartOK
        '
        Me.BtnDepartOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnDepartOK.BackColor = System.Drawing.Color.Gold
        Me.BtnDepartOK.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnDepartOK.ForeColor = System.Drawing.Color.Black
        Me.BtnDepartOK.Location = New System.Drawing.Point(504, 2)
        Me.BtnDepartOK.Name = "BtnDepartOK"
        Me.BtnDepartOK.Size = New System.Drawing.Size(57, 29)
        Me.BtnDepartOK.TabIndex = 41
        Me.BtnDepartOK.Text = "確定"
        Me.BtnDepartOK.UseVisualStyleBackColor = False
        '
        'PnlFoot
        '
        Me.PnlFoot.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PnlFoot.BackColor = System.Drawing.SystemColors.Control
        Me.PnlFoot.Controls.Add(Me.UpDownCol)
        Me.PnlFoot.Controls.Add(Me.Label1)
        Me.PnlFoot.Location = New System.Drawing.Point(2, 559)
        Me.PnlFoot.Name = "PnlFoot"
        Me.PnlFoot.Size = New System.Drawing.Size(598, 32)
        Me.PnlFoot.TabIndex = 45
        '
        'UpDownCol
        '
        Me.UpDownCol.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.UpDownCol.Location = New System.Drawing.Point(77, 5)
        Me.UpDownCol.Name = "UpDownCol"
        Me.UpDownCol.Size = New System.Drawing.Size(43, 24)
        Me.UpDownCol.TabIndex = 1
        Me.UpDownCol.Visible = False
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me.Label1.Location = New System.Drawing.Point(10, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(68, 19)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "固定列数："
        Me.Label1.Visible = False
        '
        'PhoneNameEdit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(604, 596)
        Me.Controls.Add(Me.PnlFoot)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.BtnExcelColCreate)
        Me.Controls.Add(Me.BtnSave)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.BtnPreview)
        Me.Controls.Add(Me.Cmb_DispScaling)
        Me.Controls.Add(Me.MeisaiGridView)
        Me.Controls.Add(Me.PnlDepartEdit)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PhoneNameEdit"
        Me.Text = "PhoneNameEdit"
        CType(Me.MeisaiGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.PnlDepartEdit.ResumeLayout(False)
        Me.PnlDepartEdit.PerformLayout()
        CType(Me.GridDepartEdit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PnlFoot.ResumeLayout(False)
        CType(Me.UpDownCol, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Cmb_DispScaling As System.Windows.Forms.ComboBox
    Friend WithEvents BtnPreview As System.Windows.Forms.Button
    Friend WithEvents MeisaiGridView As System.Windows.Forms.DataGridView
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents BtnSave As System.Windows.Forms.Button
    Friend WithEvents RadioButton4 As System.Windows.Forms.RadioButton
    Friend WithEvents BtnExcelColCreate As System.Windows.Forms.Button
    Friend WithEvents CmbTarget As System.Windows.Forms.ComboBox
    Friend WithEvents BtnDepartEdit As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents PnlDepartEdit As System.Windows.Forms.Panel
    Friend WithEvents BtnDepartClose As System.Windows.Forms.Button
    Friend WithEvents BtnDepartOK As System.Windows.Forms.Button
    Friend WithEvents GridDepartEdit As System.Windows.Forms.DataGridView
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LblDepartEditGuide As System.Windows.Forms.Label
    Friend WithEvents PnlFoot As System.Windows.Forms.Panel
    Friend WithEvents UpDownCol As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
