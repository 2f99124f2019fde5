<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class PhoneNamePreview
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
        Me.MeisaiGridView = New System.Windows.Forms.DataGridView()
        Me.Cmb_DispScaling = New System.Windows.Forms.ComboBox()
        CType(Me.MeisaiGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MeisaiGridView
        '
        Me.MeisaiGridView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.MeisaiGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.MeisaiGridView.Location = New System.Drawing.Point(5, 35)
        Me.MeisaiGridView.Margin = New System.Windows.Forms.Padding(4)
        Me.MeisaiGridView.Name = "MeisaiGridView"
        Me.MeisaiGridView.ReadOnly = True
        Me.MeisaiGridView.RowTemplate.Height = 21
        Me.MeisaiGridView.Size = New System.Drawing.Size(771, 88)
        Me.MeisaiGridView.TabIndex = 1040
        Me.MeisaiGridView.TabStop = False
        '
        'Cmb_DispScaling
        '
        Me.Cmb_DispScaling.BackColor = System.Drawing.Color.LightGray
        Me.Cmb_DispScaling.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Cmb_DispScaling.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Cmb_DispScaling.FormattingEnabled = True
        Me.Cmb_DispScaling.Location = New System.Drawing.Point(5, 5)
        Me.Cmb_DispScaling.Name = "Cmb_DispScaling"
        Me.Cmb_DispScaling.Size = New System.Drawing.Size(80, 25)
        Me.Cmb_DispScaling.TabIndex = 1041
        Me.Cmb_DispScaling.Text = "100%"
        '
        'PhoneNamePreview
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(781, 128)
        Me.Controls.Add(Me.Cmb_DispScaling)
        Me.Controls.Add(Me.MeisaiGridView)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PhoneNamePreview"
        Me.Text = "PhoneNamePreview"
        CType(Me.MeisaiGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MeisaiGridView As DataGridView
    Friend WithEvents Cmb_DispScaling As ComboBox
End Class
