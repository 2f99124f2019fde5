<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TimeSelector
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.CmbHH = New System.Windows.Forms.ComboBox()
        Me.CmbMM = New System.Windows.Forms.ComboBox()
        Me.Pf_OK = New System.Windows.Forms.Button()
        Me.Pf_Close = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'CmbHH
        '
        Me.CmbHH.BackColor = System.Drawing.SystemColors.Window
        Me.CmbHH.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbHH.Font = New System.Drawing.Font("Meiryo UI", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CmbHH.FormattingEnabled = True
        Me.CmbHH.Location = New System.Drawing.Point(13, 12)
        Me.CmbHH.Name = "CmbHH"
        Me.CmbHH.Size = New System.Drawing.Size(67, 32)
        Me.CmbHH.TabIndex = 0
        '
        'CmbMM
        '
        Me.CmbMM.BackColor = System.Drawing.SystemColors.Window
        Me.CmbMM.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbMM.Font = New System.Drawing.Font("Meiryo UI", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CmbMM.FormattingEnabled = True
        Me.CmbMM.Items.AddRange(New Object() {"00", "01", "02", "03", "04", "05", "06", "07", "08", "09", "10", "11", "12", "13", "14", "15", "16", "17", "18", "19", "20", "21", "22", "23"})
        Me.CmbMM.Location = New System.Drawing.Point(107, 12)
        Me.CmbMM.Name = "CmbMM"
        Me.CmbMM.Size = New System.Drawing.Size(67, 32)
        Me.CmbMM.TabIndex = 1
        '
        'Pf_OK
        '
        Me.Pf_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Pf_OK.Font = New System.Drawing.Font("Meiryo UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Pf_OK.Location = New System.Drawing.Point(211, 2)
        Me.Pf_OK.Name = "Pf_OK"
        Me.Pf_OK.Size = New System.Drawing.Size(44, 32)
        Me.Pf_OK.TabIndex = 102
        Me.Pf_OK.Text = "OK"
        Me.Pf_OK.UseVisualStyleBackColor = True
        '
        'Pf_Close
        '
        Me.Pf_Close.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Pf_Close.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Pf_Close.Font = New System.Drawing.Font("ＭＳ ゴシック", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Pf_Close.ForeColor = System.Drawing.Color.Black
        Me.Pf_Close.Location = New System.Drawing.Point(259, 2)
        Me.Pf_Close.Name = "Pf_Close"
        Me.Pf_Close.Size = New System.Drawing.Size(34, 32)
        Me.Pf_Close.TabIndex = 103
        Me.Pf_Close.Text = "×"
        Me.Pf_Close.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Meiryo UI", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(84, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(18, 24)
        Me.Label1.TabIndex = 104
        Me.Label1.Text = ":"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(234, 22)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(45, 19)
        Me.TextBox1.TabIndex = 1003
        Me.TextBox1.Visible = False
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Bisque
        Me.Panel1.Controls.Add(Me.CmbHH)
        Me.Panel1.Controls.Add(Me.CmbMM)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Location = New System.Drawing.Point(2, 2)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(189, 56)
        Me.Panel1.TabIndex = 1004
        '
        'TimeSelector
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.LightYellow
        Me.ClientSize = New System.Drawing.Size(296, 60)
        Me.ControlBox = False
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Pf_Close)
        Me.Controls.Add(Me.Pf_OK)
        Me.Controls.Add(Me.TextBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "TimeSelector"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "時刻入力"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents CmbHH As ComboBox
    Friend WithEvents CmbMM As ComboBox
    Friend WithEvents Pf_OK As Button
    Friend WithEvents Pf_Close As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents Panel1 As Panel
End Class
