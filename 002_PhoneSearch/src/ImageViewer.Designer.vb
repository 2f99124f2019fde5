<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImageViewer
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
        Me.PnlBase = New System.Windows.Forms.Panel()
        Me.PicImage = New System.Windows.Forms.PictureBox()
        Me.PnlBase.SuspendLayout()
        CType(Me.PicImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PnlBase
        '
        Me.PnlBase.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PnlBase.AutoScroll = True
        Me.PnlBase.Controls.Add(Me.PicImage)
        Me.PnlBase.Location = New System.Drawing.Point(2, 2)
        Me.PnlBase.Name = "PnlBase"
        Me.PnlBase.Size = New System.Drawing.Size(701, 488)
        Me.PnlBase.TabIndex = 0
        '
        'PicImage
        '
        Me.PicImage.BackColor = System.Drawing.Color.White
        Me.PicImage.Location = New System.Drawing.Point(193, 127)
        Me.PicImage.Name = "PicImage"
        Me.PicImage.Size = New System.Drawing.Size(312, 209)
        Me.PicImage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PicImage.TabIndex = 0
        Me.PicImage.TabStop = False
        '
        'ImageViewer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(705, 493)
        Me.Controls.Add(Me.PnlBase)
        Me.Name = "ImageViewer"
        Me.Text = "ImageViewer"
        Me.PnlBase.ResumeLayout(False)
        Me.PnlBase.PerformLayout()
        CType(Me.PicImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents PnlBase As System.Windows.Forms.Panel
    Friend WithEvents PicImage As System.Windows.Forms.PictureBox
End Class
