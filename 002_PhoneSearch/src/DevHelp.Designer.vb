<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DevHelp
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Pf_Close = New System.Windows.Forms.Button()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Pf_Manual1 = New System.Windows.Forms.Button()
        Me.Pf_Manual2 = New System.Windows.Forms.Button()
        Me.Pf_Manual3 = New System.Windows.Forms.Button()
        Me.Pf_Manual4 = New System.Windows.Forms.Button()
        Me.TabControl = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl.SuspendLayout()
        Me.SuspendLayout()
        '
        'Pf_Close
        '
        Me.Pf_Close.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Pf_Close.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Pf_Close.Font = New System.Drawing.Font("ＭＳ ゴシック", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Pf_Close.ForeColor = System.Drawing.Color.Black
        Me.Pf_Close.Location = New System.Drawing.Point(570, 3)
        Me.Pf_Close.Name = "Pf_Close"
        Me.Pf_Close.Size = New System.Drawing.Size(38, 35)
        Me.Pf_Close.TabIndex = 377
        Me.Pf_Close.Text = "×"
        Me.Pf_Close.UseVisualStyleBackColor = False
        '
        'DataGridView1
        '
        Me.DataGridView1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2})
        Me.DataGridView1.Location = New System.Drawing.Point(5, 76)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.RowTemplate.Height = 21
        Me.DataGridView1.Size = New System.Drawing.Size(605, 745)
        Me.DataGridView1.TabIndex = 613
        Me.DataGridView1.TabStop = False
        '
        'Column1
        '
        Me.Column1.HeaderText = "項目名"
        Me.Column1.Name = "Column1"
        '
        'Column2
        '
        Me.Column2.HeaderText = "内　容"
        Me.Column2.Name = "Column2"
        '
        'Pf_Manual1
        '
        Me.Pf_Manual1.BackColor = System.Drawing.Color.Yellow
        Me.Pf_Manual1.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Pf_Manual1.ForeColor = System.Drawing.Color.Black
        Me.Pf_Manual1.Location = New System.Drawing.Point(12, 12)
        Me.Pf_Manual1.Name = "Pf_Manual1"
        Me.Pf_Manual1.Size = New System.Drawing.Size(71, 26)
        Me.Pf_Manual1.TabIndex = 378
        Me.Pf_Manual1.Text = "設計書"
        Me.Pf_Manual1.UseVisualStyleBackColor = False
        '
        'Pf_Manual2
        '
        Me.Pf_Manual2.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Pf_Manual2.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Pf_Manual2.ForeColor = System.Drawing.Color.Black
        Me.Pf_Manual2.Location = New System.Drawing.Point(89, 12)
        Me.Pf_Manual2.Name = "Pf_Manual2"
        Me.Pf_Manual2.Size = New System.Drawing.Size(71, 26)
        Me.Pf_Manual2.TabIndex = 614
        Me.Pf_Manual2.Text = "マニュアル"
        Me.Pf_Manual2.UseVisualStyleBackColor = False
        '
        'Pf_Manual3
        '
        Me.Pf_Manual3.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Pf_Manual3.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Pf_Manual3.ForeColor = System.Drawing.Color.Black
        Me.Pf_Manual3.Location = New System.Drawing.Point(166, 13)
        Me.Pf_Manual3.Name = "Pf_Manual3"
        Me.Pf_Manual3.Size = New System.Drawing.Size(71, 26)
        Me.Pf_Manual3.TabIndex = 615
        Me.Pf_Manual3.Text = "操作例"
        Me.Pf_Manual3.UseVisualStyleBackColor = False
        '
        'Pf_Manual4
        '
        Me.Pf_Manual4.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Pf_Manual4.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Pf_Manual4.ForeColor = System.Drawing.Color.Black
        Me.Pf_Manual4.Location = New System.Drawing.Point(243, 13)
        Me.Pf_Manual4.Name = "Pf_Manual4"
        Me.Pf_Manual4.Size = New System.Drawing.Size(71, 26)
        Me.Pf_Manual4.TabIndex = 616
        Me.Pf_Manual4.Text = "その他"
        Me.Pf_Manual4.UseVisualStyleBackColor = False
        '
        'TabControl
        '
        Me.TabControl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl.Controls.Add(Me.TabPage1)
        Me.TabControl.Controls.Add(Me.TabPage2)
        Me.TabControl.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabControl.Location = New System.Drawing.Point(6, 45)
        Me.TabControl.Name = "TabControl"
        Me.TabControl.SelectedIndex = 0
        Me.TabControl.Size = New System.Drawing.Size(602, 28)
        Me.TabControl.TabIndex = 617
        '
        'TabPage1
        '
        Me.TabPage1.Location = New System.Drawing.Point(4, 26)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(594, 0)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "TabPage1"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Location = New System.Drawing.Point(4, 26)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(472, 0)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "TabPage2"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'DevHelp
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(614, 826)
        Me.Controls.Add(Me.TabControl)
        Me.Controls.Add(Me.Pf_Manual4)
        Me.Controls.Add(Me.Pf_Manual3)
        Me.Controls.Add(Me.Pf_Manual2)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.Pf_Manual1)
        Me.Controls.Add(Me.Pf_Close)
        Me.Name = "DevHelp"
        Me.Text = "DevHelp"
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Pf_Close As Button
    Friend WithEvents DataGridView1 As DataGridView
    Friend WithEvents Column1 As DataGridViewTextBoxColumn
    Friend WithEvents Column2 As DataGridViewTextBoxColumn
    Friend WithEvents Pf_Manual1 As Button
    Friend WithEvents Pf_Manual2 As Button
    Friend WithEvents Pf_Manual3 As Button
    Friend WithEvents Pf_Manual4 As Button
    Friend WithEvents TabControl As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents TabPage2 As TabPage
End Class
