<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PhoneImpPreview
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
        Me.Pf_Close = New System.Windows.Forms.Button()
        Me.MeisaiGridView = New System.Windows.Forms.DataGridView()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.LblKeyCol = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TxtLine = New System.Windows.Forms.TextBox()
        Me.LblTargetCol = New System.Windows.Forms.Label()
        Me.Cmb_SheetName = New System.Windows.Forms.ComboBox()
        Me.Lbl_1 = New System.Windows.Forms.Label()
        CType(Me.MeisaiGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Pf_Close
        '
        Me.Pf_Close.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Pf_Close.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Pf_Close.Font = New System.Drawing.Font("ＭＳ ゴシック", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Pf_Close.ForeColor = System.Drawing.Color.Black
        Me.Pf_Close.Location = New System.Drawing.Point(715, 1)
        Me.Pf_Close.Name = "Pf_Close"
        Me.Pf_Close.Size = New System.Drawing.Size(38, 35)
        Me.Pf_Close.TabIndex = 794
        Me.Pf_Close.Text = "×"
        Me.Pf_Close.UseVisualStyleBackColor = False
        '
        'MeisaiGridView
        '
        Me.MeisaiGridView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MeisaiGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.MeisaiGridView.Location = New System.Drawing.Point(2, 73)
        Me.MeisaiGridView.Margin = New System.Windows.Forms.Padding(4)
        Me.MeisaiGridView.Name = "MeisaiGridView"
        Me.MeisaiGridView.ReadOnly = True
        Me.MeisaiGridView.RowHeadersWidth = 55
        Me.MeisaiGridView.RowTemplate.Height = 21
        Me.MeisaiGridView.Size = New System.Drawing.Size(750, 279)
        Me.MeisaiGridView.TabIndex = 1040
        Me.MeisaiGridView.TabStop = False
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.LblKeyCol)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.TxtLine)
        Me.Panel1.Controls.Add(Me.LblTargetCol)
        Me.Panel1.Controls.Add(Me.Cmb_SheetName)
        Me.Panel1.Controls.Add(Me.Lbl_1)
        Me.Panel1.Location = New System.Drawing.Point(1, 1)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(487, 70)
        Me.Panel1.TabIndex = 1041
        '
        'LblKeyCol
        '
        Me.LblKeyCol.BackColor = System.Drawing.Color.Gold
        Me.LblKeyCol.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblKeyCol.Location = New System.Drawing.Point(3, 51)
        Me.LblKeyCol.Name = "LblKeyCol"
        Me.LblKeyCol.Size = New System.Drawing.Size(103, 17)
        Me.LblKeyCol.TabIndex = 1056
        Me.LblKeyCol.Text = "【取込キー列】"
        Me.LblKeyCol.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.Location = New System.Drawing.Point(306, 12)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(130, 17)
        Me.Label4.TabIndex = 1055
        Me.Label4.Text = "行目から取り込みます。"
        '
        'TxtLine
        '
        Me.TxtLine.Font = New System.Drawing.Font("Meiryo UI", 9.75!)
        Me.TxtLine.Location = New System.Drawing.Point(260, 8)
        Me.TxtLine.Name = "TxtLine"
        Me.TxtLine.Size = New System.Drawing.Size(42, 24)
        Me.TxtLine.TabIndex = 1054
        Me.TxtLine.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'LblTargetCol
        '
        Me.LblTargetCol.BackColor = System.Drawing.Color.LightCyan
        Me.LblTargetCol.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblTargetCol.Location = New System.Drawing.Point(109, 51)
        Me.LblTargetCol.Name = "LblTargetCol"
        Me.LblTargetCol.Size = New System.Drawing.Size(103, 17)
        Me.LblTargetCol.TabIndex = 1053
        Me.LblTargetCol.Text = "【取込対象列】"
        Me.LblTargetCol.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Cmb_SheetName
        '
        Me.Cmb_SheetName.BackColor = System.Drawing.Color.LightGray
        Me.Cmb_SheetName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cmb_SheetName.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Cmb_SheetName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Cmb_SheetName.FormattingEnabled = True
        Me.Cmb_SheetName.Location = New System.Drawing.Point(86, 7)
        Me.Cmb_SheetName.Name = "Cmb_SheetName"
        Me.Cmb_SheetName.Size = New System.Drawing.Size(154, 25)
        Me.Cmb_SheetName.TabIndex = 1050
        '
        'Lbl_1
        '
        Me.Lbl_1.AutoSize = True
        Me.Lbl_1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Lbl_1.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Lbl_1.Location = New System.Drawing.Point(11, 10)
        Me.Lbl_1.Name = "Lbl_1"
        Me.Lbl_1.Size = New System.Drawing.Size(65, 17)
        Me.Lbl_1.TabIndex = 793
        Me.Lbl_1.Text = "シート選択"
        Me.Lbl_1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PhoneImpPreview
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(755, 354)
        Me.ControlBox = False
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.MeisaiGridView)
        Me.Controls.Add(Me.Pf_Close)
        Me.MaximizeBox = False
        Me.Name = "PhoneImpPreview"
        Me.Text = "PhoneImpPreview"
        CType(Me.MeisaiGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Pf_Close As Button
    Friend WithEvents MeisaiGridView As DataGridView
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Lbl_1 As Label
    Friend WithEvents Cmb_SheetName As ComboBox
    Friend WithEvents LblTargetCol As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents TxtLine As TextBox
    Friend WithEvents LblKeyCol As Label
End Class
