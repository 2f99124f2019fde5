<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Progress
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
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Lbl_Progress1 = New System.Windows.Forms.Label()
        Me.Lbl_Progress3 = New System.Windows.Forms.Label()
        Me.Lbl_Progress4 = New System.Windows.Forms.Label()
        Me.Lbl_Progress2 = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Lbl_Progress1)
        Me.Panel1.Controls.Add(Me.Lbl_Progress3)
        Me.Panel1.Controls.Add(Me.Lbl_Progress4)
        Me.Panel1.Controls.Add(Me.Lbl_Progress2)
        Me.Panel1.Controls.Add(Me.ProgressBar1)
        Me.Panel1.Location = New System.Drawing.Point(5, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(510, 163)
        Me.Panel1.TabIndex = 1053
        '
        'Lbl_Progress1
        '
        Me.Lbl_Progress1.BackColor = System.Drawing.Color.Gainsboro
        Me.Lbl_Progress1.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Lbl_Progress1.Location = New System.Drawing.Point(38, 25)
        Me.Lbl_Progress1.Name = "Lbl_Progress1"
        Me.Lbl_Progress1.Size = New System.Drawing.Size(426, 21)
        Me.Lbl_Progress1.TabIndex = 1021
        Me.Lbl_Progress1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lbl_Progress3
        '
        Me.Lbl_Progress3.BackColor = System.Drawing.Color.Gainsboro
        Me.Lbl_Progress3.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Lbl_Progress3.Location = New System.Drawing.Point(233, 120)
        Me.Lbl_Progress3.Name = "Lbl_Progress3"
        Me.Lbl_Progress3.Size = New System.Drawing.Size(45, 21)
        Me.Lbl_Progress3.TabIndex = 1020
        Me.Lbl_Progress3.Text = "／"
        Me.Lbl_Progress3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lbl_Progress4
        '
        Me.Lbl_Progress4.BackColor = System.Drawing.Color.Gainsboro
        Me.Lbl_Progress4.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Lbl_Progress4.Location = New System.Drawing.Point(302, 120)
        Me.Lbl_Progress4.Name = "Lbl_Progress4"
        Me.Lbl_Progress4.Size = New System.Drawing.Size(123, 21)
        Me.Lbl_Progress4.TabIndex = 1019
        Me.Lbl_Progress4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lbl_Progress2
        '
        Me.Lbl_Progress2.BackColor = System.Drawing.Color.Gainsboro
        Me.Lbl_Progress2.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Lbl_Progress2.Location = New System.Drawing.Point(93, 120)
        Me.Lbl_Progress2.Name = "Lbl_Progress2"
        Me.Lbl_Progress2.Size = New System.Drawing.Size(123, 21)
        Me.Lbl_Progress2.TabIndex = 1018
        Me.Lbl_Progress2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(38, 59)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(426, 42)
        Me.ProgressBar1.TabIndex = 0
        '
        'Progress
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.Gainsboro
        Me.ClientSize = New System.Drawing.Size(522, 168)
        Me.ControlBox = False
        Me.Controls.Add(Me.Panel1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Progress"
        Me.Text = "進捗状況"
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Timer1 As Timer
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Lbl_Progress1 As Label
    Friend WithEvents Lbl_Progress3 As Label
    Friend WithEvents Lbl_Progress4 As Label
    Friend WithEvents Lbl_Progress2 As Label
    Friend WithEvents ProgressBar1 As ProgressBar
End Class
