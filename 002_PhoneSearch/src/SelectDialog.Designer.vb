<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SelectDialog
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
        Me.LblMsg = New System.Windows.Forms.Label()
        Me.BtnFunc1 = New System.Windows.Forms.Button()
        Me.BtnFunc2 = New System.Windows.Forms.Button()
        Me.LblFunc1 = New System.Windows.Forms.Label()
        Me.LblFunc2 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'LblMsg
        '
        Me.LblMsg.Font = New System.Drawing.Font("Meiryo UI", 12.0!)
        Me.LblMsg.Location = New System.Drawing.Point(12, 8)
        Me.LblMsg.Name = "LblMsg"
        Me.LblMsg.Size = New System.Drawing.Size(440, 62)
        Me.LblMsg.TabIndex = 8
        Me.LblMsg.Text = "LblMsg"
        '
        'BtnFunc1
        '
        Me.BtnFunc1.BackColor = System.Drawing.SystemColors.Control
        Me.BtnFunc1.Font = New System.Drawing.Font("Meiryo UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnFunc1.Location = New System.Drawing.Point(14, 74)
        Me.BtnFunc1.Name = "BtnFunc1"
        Me.BtnFunc1.Size = New System.Drawing.Size(210, 70)
        Me.BtnFunc1.TabIndex = 9
        Me.BtnFunc1.Text = "処理１"
        Me.BtnFunc1.UseVisualStyleBackColor = True
        '
        'BtnFunc2
        '
        Me.BtnFunc2.BackColor = System.Drawing.SystemColors.Control
        Me.BtnFunc2.Font = New System.Drawing.Font("Meiryo UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnFunc2.Location = New System.Drawing.Point(236, 74)
        Me.BtnFunc2.Name = "BtnFunc2"
        Me.BtnFunc2.Size = New System.Drawing.Size(210, 70)
        Me.BtnFunc2.TabIndex = 10
        Me.BtnFunc2.Text = "処理２"
        Me.BtnFunc2.UseVisualStyleBackColor = True
        '
        'LblFunc1
        '
        Me.LblFunc1.Font = New System.Drawing.Font("Meiryo UI", 12.0!)
        Me.LblFunc1.ForeColor = System.Drawing.Color.DimGray
        Me.LblFunc1.Location = New System.Drawing.Point(18, 147)
        Me.LblFunc1.Name = "LblFunc1"
        Me.LblFunc1.Size = New System.Drawing.Size(202, 70)
        Me.LblFunc1.TabIndex = 11
        Me.LblFunc1.Text = "処理１の説明"
        '
        'LblFunc2
        '
        Me.LblFunc2.Font = New System.Drawing.Font("Meiryo UI", 12.0!)
        Me.LblFunc2.ForeColor = System.Drawing.Color.DimGray
        Me.LblFunc2.Location = New System.Drawing.Point(240, 147)
        Me.LblFunc2.Name = "LblFunc2"
        Me.LblFunc2.Size = New System.Drawing.Size(202, 70)
        Me.LblFunc2.TabIndex = 12
        Me.LblFunc2.Text = "処理２の説明"
        '
        'SelectDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(464, 221)
        Me.Controls.Add(Me.LblFunc2)
        Me.Controls.Add(Me.LblFunc1)
        Me.Controls.Add(Me.BtnFunc2)
        Me.Controls.Add(Me.BtnFunc1)
        Me.Controls.Add(Me.LblMsg)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SelectDialog"
        Me.Text = "SelectDialog"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents LblMsg As Windows.Forms.Label
    Friend WithEvents BtnFunc1 As Windows.Forms.Button
    Friend WithEvents BtnFunc2 As Windows.Forms.Button
    Friend WithEvents LblFunc1 As Windows.Forms.Label
    Friend WithEvents LblFunc2 As Windows.Forms.Label
End Class
