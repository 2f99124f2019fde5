<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PhoneChangeDisp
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
        Me.GridPhone = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Cmb_DispScaling = New System.Windows.Forms.ComboBox()
        Me.TabMain = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.LblCount = New System.Windows.Forms.Label()
        Me.MenuPhone = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolTipBtn = New System.Windows.Forms.ToolTip(Me.components)
        Me.BtnRedisp = New System.Windows.Forms.Button()
        Me.BtnExcelOutput = New System.Windows.Forms.Button()
        Me.PnlFilter = New System.Windows.Forms.Panel()
        Me.BtnFilterLift = New System.Windows.Forms.Button()
        Me.BtnFilterDisp = New System.Windows.Forms.Button()
        Me.FilterTreeView = New System.Windows.Forms.TreeView()
        Me.BtnFilterClose = New System.Windows.Forms.Button()
        Me.DateTimePicker1 = New System.Windows.Forms.DateTimePicker()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ChkChangeDisp = New System.Windows.Forms.CheckBox()
        Me.LblMsg = New System.Windows.Forms.Label()
        CType(Me.GridPhone, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabMain.SuspendLayout()
        Me.PnlFilter.SuspendLayout()
        Me.SuspendLayout()
        '
        'GridPhone
        '
        Me.GridPhone.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GridPhone.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GridPhone.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1})
        Me.GridPhone.Location = New System.Drawing.Point(3, 54)
        Me.GridPhone.Margin = New System.Windows.Forms.Padding(4)
        Me.GridPhone.Name = "GridPhone"
        Me.GridPhone.ReadOnly = True
        Me.GridPhone.RowTemplate.Height = 21
        Me.GridPhone.Size = New System.Drawing.Size(998, 504)
        Me.GridPhone.TabIndex = 1001
        Me.GridPhone.TabStop = False
        '
        'Column1
        '
        Me.Column1.HeaderText = "GridPhone1"
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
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
        Me.Cmb_DispScaling.TabIndex = 1018
        Me.Cmb_DispScaling.Text = "100%"
        '
        'TabMain
        '
        Me.TabMain.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabMain.Controls.Add(Me.TabPage1)
        Me.TabMain.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TabMain.Location = New System.Drawing.Point(-1, 30)
        Me.TabMain.Name = "TabMain"
        Me.TabMain.SelectedIndex = 0
        Me.TabMain.Size = New System.Drawing.Size(188, 20)
        Me.TabMain.TabIndex = 1019
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage1.Location = New System.Drawing.Point(4, 23)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(180, 0)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "修正履歴"
        '
        'LblCount
        '
        Me.LblCount.AutoSize = True
        Me.LblCount.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblCount.Location = New System.Drawing.Point(85, 5)
        Me.LblCount.Name = "LblCount"
        Me.LblCount.Size = New System.Drawing.Size(21, 17)
        Me.LblCount.TabIndex = 1020
        Me.LblCount.Text = "件"
        '
        'MenuPhone
        '
        Me.MenuPhone.Name = "MenuPhone"
        Me.MenuPhone.Size = New System.Drawing.Size(61, 4)
        '
        'BtnRedisp
        '
        Me.BtnRedisp.BackColor = System.Drawing.SystemColors.Control
        Me.BtnRedisp.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnRedisp.ForeColor = System.Drawing.Color.Black
        Me.BtnRedisp.Location = New System.Drawing.Point(385, 1)
        Me.BtnRedisp.Name = "BtnRedisp"
        Me.BtnRedisp.Size = New System.Drawing.Size(60, 29)
        Me.BtnRedisp.TabIndex = 1049
        Me.BtnRedisp.Text = "再読込"
        Me.BtnRedisp.UseVisualStyleBackColor = False
        '
        'BtnExcelOutput
        '
        Me.BtnExcelOutput.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.BtnExcelOutput.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnExcelOutput.ForeColor = System.Drawing.Color.Blue
        Me.BtnExcelOutput.Location = New System.Drawing.Point(928, 0)
        Me.BtnExcelOutput.Name = "BtnExcelOutput"
        Me.BtnExcelOutput.Size = New System.Drawing.Size(72, 50)
        Me.BtnExcelOutput.TabIndex = 1051
        Me.BtnExcelOutput.Text = "Excel出力"
        Me.BtnExcelOutput.UseVisualStyleBackColor = False
        '
        'PnlFilter
        '
        Me.PnlFilter.BackColor = System.Drawing.Color.FloralWhite
        Me.PnlFilter.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PnlFilter.Controls.Add(Me.BtnFilterLift)
        Me.PnlFilter.Controls.Add(Me.BtnFilterDisp)
        Me.PnlFilter.Controls.Add(Me.FilterTreeView)
        Me.PnlFilter.Controls.Add(Me.BtnFilterClose)
        Me.PnlFilter.Location = New System.Drawing.Point(288, 147)
        Me.PnlFilter.Name = "PnlFilter"
        Me.PnlFilter.Size = New System.Drawing.Size(208, 266)
        Me.PnlFilter.TabIndex = 1052
        Me.PnlFilter.Visible = False
        '
        'BtnFilterLift
        '
        Me.BtnFilterLift.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnFilterLift.Location = New System.Drawing.Point(4, 3)
        Me.BtnFilterLift.Name = "BtnFilterLift"
        Me.BtnFilterLift.Size = New System.Drawing.Size(50, 30)
        Me.BtnFilterLift.TabIndex = 1045
        Me.BtnFilterLift.Text = "解除"
        Me.BtnFilterLift.UseVisualStyleBackColor = True
        '
        'BtnFilterDisp
        '
        Me.BtnFilterDisp.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnFilterDisp.Location = New System.Drawing.Point(56, 3)
        Me.BtnFilterDisp.Name = "BtnFilterDisp"
        Me.BtnFilterDisp.Size = New System.Drawing.Size(108, 30)
        Me.BtnFilterDisp.TabIndex = 1044
        Me.BtnFilterDisp.Text = "絞込実行"
        Me.BtnFilterDisp.UseVisualStyleBackColor = True
        '
        'FilterTreeView
        '
        Me.FilterTreeView.BackColor = System.Drawing.Color.FloralWhite
        Me.FilterTreeView.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FilterTreeView.Location = New System.Drawing.Point(4, 36)
        Me.FilterTreeView.Name = "FilterTreeView"
        Me.FilterTreeView.Size = New System.Drawing.Size(197, 223)
        Me.FilterTreeView.TabIndex = 1043
        '
        'BtnFilterClose
        '
        Me.BtnFilterClose.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnFilterClose.Location = New System.Drawing.Point(176, 3)
        Me.BtnFilterClose.Name = "BtnFilterClose"
        Me.BtnFilterClose.Size = New System.Drawing.Size(26, 26)
        Me.BtnFilterClose.TabIndex = 1042
        Me.BtnFilterClose.Text = "×"
        Me.BtnFilterClose.UseVisualStyleBackColor = True
        '
        'DateTimePicker1
        '
        Me.DateTimePicker1.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DateTimePicker1.Location = New System.Drawing.Point(229, 4)
        Me.DateTimePicker1.Name = "DateTimePicker1"
        Me.DateTimePicker1.Size = New System.Drawing.Size(150, 23)
        Me.DateTimePicker1.TabIndex = 1053
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(152, 5)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(73, 17)
        Me.Label1.TabIndex = 1054
        Me.Label1.Text = "表示開始日"
        '
        'ChkChangeDisp
        '
        Me.ChkChangeDisp.AutoSize = True
        Me.ChkChangeDisp.BackColor = System.Drawing.SystemColors.Control
        Me.ChkChangeDisp.Checked = True
        Me.ChkChangeDisp.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkChangeDisp.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ChkChangeDisp.ForeColor = System.Drawing.Color.Black
        Me.ChkChangeDisp.Location = New System.Drawing.Point(819, 7)
        Me.ChkChangeDisp.Name = "ChkChangeDisp"
        Me.ChkChangeDisp.Size = New System.Drawing.Size(98, 19)
        Me.ChkChangeDisp.TabIndex = 1055
        Me.ChkChangeDisp.Text = "次回自動表示"
        Me.ChkChangeDisp.UseVisualStyleBackColor = False
        '
        'LblMsg
        '
        Me.LblMsg.Font = New System.Drawing.Font("Meiryo UI", 9.75!)
        Me.LblMsg.Location = New System.Drawing.Point(453, 7)
        Me.LblMsg.Name = "LblMsg"
        Me.LblMsg.Size = New System.Drawing.Size(346, 40)
        Me.LblMsg.TabIndex = 1056
        Me.LblMsg.Text = "※表示開始日を変えることで過去の変更内容の確認ができます。★"
        '
        'PhoneChangeDisp
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1004, 561)
        Me.Controls.Add(Me.LblMsg)
        Me.Controls.Add(Me.ChkChangeDisp)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.DateTimePicker1)
        Me.Controls.Add(Me.PnlFilter)
        Me.Controls.Add(Me.GridPhone)
        Me.Controls.Add(Me.BtnExcelOutput)
        Me.Controls.Add(Me.BtnRedisp)
        Me.Controls.Add(Me.LblCount)
        Me.Controls.Add(Me.Cmb_DispScaling)
        Me.Controls.Add(Me.TabMain)
        Me.Name = "PhoneChangeDisp"
        Me.Text = "Form1"
        CType(Me.GridPhone, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabMain.ResumeLayout(False)
        Me.PnlFilter.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GridPhone As System.Windows.Forms.DataGridView
    Friend WithEvents Cmb_DispScaling As System.Windows.Forms.ComboBox
    Friend WithEvents TabMain As System.Windows.Forms.TabControl
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LblCount As System.Windows.Forms.Label
    Friend WithEvents MenuPhone As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolTipBtn As System.Windows.Forms.ToolTip
    Friend WithEvents BtnRedisp As System.Windows.Forms.Button
    Friend WithEvents BtnExcelOutput As System.Windows.Forms.Button
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents PnlFilter As System.Windows.Forms.Panel
    Friend WithEvents BtnFilterLift As System.Windows.Forms.Button
    Friend WithEvents BtnFilterDisp As System.Windows.Forms.Button
    Friend WithEvents FilterTreeView As System.Windows.Forms.TreeView
    Friend WithEvents BtnFilterClose As System.Windows.Forms.Button
    Friend WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ChkChangeDisp As System.Windows.Forms.CheckBox
    Friend WithEvents LblMsg As System.Windows.Forms.Label
End Class
