<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class PhoneMigration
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
        Me.components = New System.ComponentModel.Container()
        Me.Cmb_DispScaling = New System.Windows.Forms.ComboBox()
        Me.MenuPhone = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolTipBtn = New System.Windows.Forms.ToolTip(Me.components)
        Me.BtnRedisp = New System.Windows.Forms.Button()
        Me.BtnExcelOutput = New System.Windows.Forms.Button()
        Me.BtnTest = New System.Windows.Forms.Button()
        Me.BtnStart = New System.Windows.Forms.Button()
        Me.LstMsg = New System.Windows.Forms.ListBox()
        Me.GridPhone = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BtnBackup = New System.Windows.Forms.Button()
        CType(Me.GridPhone, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Cmb_DispScaling
        '
        Me.Cmb_DispScaling.BackColor = System.Drawing.Color.LightGray
        Me.Cmb_DispScaling.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Cmb_DispScaling.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Cmb_DispScaling.FormattingEnabled = True
        Me.Cmb_DispScaling.Location = New System.Drawing.Point(-1, -1)
        Me.Cmb_DispScaling.Name = "Cmb_DispScaling"
        Me.Cmb_DispScaling.Size = New System.Drawing.Size(80, 25)
        Me.Cmb_DispScaling.TabIndex = 40
        Me.Cmb_DispScaling.Text = "100%"
        '
        'MenuPhone
        '
        Me.MenuPhone.Name = "MenuPhone"
        Me.MenuPhone.Size = New System.Drawing.Size(61, 4)
        '
        'ToolTipBtn
        '
        '
        'BtnRedisp
        '
        Me.BtnRedisp.BackColor = System.Drawing.SystemColors.Control
        Me.BtnRedisp.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnRedisp.ForeColor = System.Drawing.Color.Black
        Me.BtnRedisp.Location = New System.Drawing.Point(103, 2)
        Me.BtnRedisp.Name = "BtnRedisp"
        Me.BtnRedisp.Size = New System.Drawing.Size(64, 33)
        Me.BtnRedisp.TabIndex = 10
        Me.BtnRedisp.Text = "再読込"
        Me.BtnRedisp.UseVisualStyleBackColor = False
        '
        'BtnExcelOutput
        '
        Me.BtnExcelOutput.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnExcelOutput.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.BtnExcelOutput.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnExcelOutput.ForeColor = System.Drawing.Color.Blue
        Me.BtnExcelOutput.Location = New System.Drawing.Point(938, 0)
        Me.BtnExcelOutput.Name = "BtnExcelOutput"
        Me.BtnExcelOutput.Size = New System.Drawing.Size(72, 50)
        Me.BtnExcelOutput.TabIndex = 20
        Me.BtnExcelOutput.Text = "Excel出力"
        Me.BtnExcelOutput.UseVisualStyleBackColor = False
        '
        'BtnTest
        '
        Me.BtnTest.BackColor = System.Drawing.SystemColors.Control
        Me.BtnTest.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnTest.ForeColor = System.Drawing.Color.Black
        Me.BtnTest.Location = New System.Drawing.Point(282, 2)
        Me.BtnTest.Name = "BtnTest"
        Me.BtnTest.Size = New System.Drawing.Size(81, 33)
        Me.BtnTest.TabIndex = 12
        Me.BtnTest.Text = "テスト実行"
        Me.BtnTest.UseVisualStyleBackColor = False
        '
        'BtnStart
        '
        Me.BtnStart.BackColor = System.Drawing.SystemColors.Control
        Me.BtnStart.Font = New System.Drawing.Font("Meiryo UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnStart.ForeColor = System.Drawing.Color.Black
        Me.BtnStart.Location = New System.Drawing.Point(369, 2)
        Me.BtnStart.Name = "BtnStart"
        Me.BtnStart.Size = New System.Drawing.Size(145, 44)
        Me.BtnStart.TabIndex = 13
        Me.BtnStart.Text = "移行処理実行"
        Me.BtnStart.UseVisualStyleBackColor = False
        '
        'LstMsg
        '
        Me.LstMsg.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LstMsg.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LstMsg.FormattingEnabled = True
        Me.LstMsg.ItemHeight = 17
        Me.LstMsg.Location = New System.Drawing.Point(4, 60)
        Me.LstMsg.Name = "LstMsg"
        Me.LstMsg.Size = New System.Drawing.Size(228, 497)
        Me.LstMsg.TabIndex = 30
        '
        'GridPhone
        '
        Me.GridPhone.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GridPhone.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GridPhone.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1})
        Me.GridPhone.Location = New System.Drawing.Point(237, 60)
        Me.GridPhone.Margin = New System.Windows.Forms.Padding(4)
        Me.GridPhone.Name = "GridPhone"
        Me.GridPhone.ReadOnly = True
        Me.GridPhone.RowTemplate.Height = 21
        Me.GridPhone.Size = New System.Drawing.Size(780, 498)
        Me.GridPhone.TabIndex = 31
        Me.GridPhone.TabStop = False
        '
        'Column1
        '
        Me.Column1.HeaderText = "GridPhone1"
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        '
        'BtnBackup
        '
        Me.BtnBackup.BackColor = System.Drawing.SystemColors.Control
        Me.BtnBackup.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnBackup.ForeColor = System.Drawing.Color.Black
        Me.BtnBackup.Location = New System.Drawing.Point(169, 2)
        Me.BtnBackup.Name = "BtnBackup"
        Me.BtnBackup.Size = New System.Drawing.Size(77, 33)
        Me.BtnBackup.TabIndex = 11
        Me.BtnBackup.Text = "バックアップ"
        Me.BtnBackup.UseVisualStyleBackColor = False
        '
        'PhoneMigration
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1022, 565)
        Me.Controls.Add(Me.BtnBackup)
        Me.Controls.Add(Me.GridPhone)
        Me.Controls.Add(Me.LstMsg)
        Me.Controls.Add(Me.BtnStart)
        Me.Controls.Add(Me.BtnTest)
        Me.Controls.Add(Me.BtnExcelOutput)
        Me.Controls.Add(Me.BtnRedisp)
        Me.Controls.Add(Me.Cmb_DispScaling)
        Me.Name = "PhoneMigration"
        Me.Text = "Form1"
        CType(Me.GridPhone, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Cmb_DispScaling As ComboBox
    Friend WithEvents MenuPhone As ContextMenuStrip
    Friend WithEvents ToolTipBtn As ToolTip
    Friend WithEvents BtnRedisp As Button
    Friend WithEvents BtnExcelOutput As Button
    Friend WithEvents BtnTest As Button
    Friend WithEvents BtnStart As Button
    Friend WithEvents LstMsg As ListBox
    Friend WithEvents GridPhone As DataGridView
    Friend WithEvents Column1 As DataGridViewTextBoxColumn
    Friend WithEvents BtnBackup As Button
End Class
