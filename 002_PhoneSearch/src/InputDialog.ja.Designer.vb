<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class InputDialog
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(InputDialog))
        Me.TxtInput = New System.Windows.Forms.TextBox()
        Me.LblMsg = New System.Windows.Forms.Label()
        Me.PicEyeOff = New System.Windows.Forms.PictureBox()
        Me.PicEyeOn = New System.Windows.Forms.PictureBox()
        Me.BtnOK = New System.Windows.Forms.Button()
        Me.BtnCancel = New System.Windows.Forms.Button()
        Me.LblTitle1 = New System.Windows.Forms.Label()
        Me.TxtUser = New System.Windows.Forms.TextBox()
        Me.LblTitle2 = New System.Windows.Forms.Label()
        Me.LblText = New System.Windows.Forms.Label()
        CType(Me.PicEyeOff, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicEyeOn, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TxtInput
        '
        Me.TxtInput.Font = New System.Drawing.Font("Meiryo UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TxtInput.Location = New System.Drawing.Point(12, 94)
        Me.TxtInput.Name = "TxtInput"
        Me.TxtInput.Size = New System.Drawing.Size(370, 32)
        Me.TxtInput.TabIndex = 2
        '
        'LblMsg
        '
        Me.LblMsg.Font = New System.Drawing.Font("Meiryo UI", 12.0!)
        Me.LblMsg.Location = New System.Drawing.Point(12, 10)
        Me.LblMsg.Name = "LblMsg"
        Me.LblMsg.Size = New System.Drawing.Size(345, 81)
        Me.LblMsg.TabIndex = 1
        Me.LblMsg.Text = "LblMsg"
        '
        'PicEyeOff
        '
        Me.PicEyeOff.BackgroundImage = CType(resources.GetObject("PicEyeOff.BackgroundImage"), System.Drawing.Image)
        Me.PicEyeOff.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.PicEyeOff.Location = New System.Drawing.Point(388, 95)
        Me.PicEyeOff.Name = "PicEyeOff"
        Me.PicEyeOff.Size = New System.Drawing.Size(42, 30)
        Me.PicEyeOff.TabIndex = 2
        Me.PicEyeOff.TabStop = False
        Me.PicEyeOff.Visible = False
        '
        'PicEyeOn
        '
        Me.PicEyeOn.BackgroundImage = CType(resources.GetObject("PicEyeOn.BackgroundImage"), System.Drawing.Image)
        Me.PicEyeOn.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.PicEyeOn.Location = New System.Drawing.Point(388, 95)
        Me.PicEyeOn.Name = "PicEyeOn"
        Me.PicEyeOn.Size = New System.Drawing.Size(42, 30)
        Me.PicEyeOn.TabIndex = 3
        Me.PicEyeOn.TabStop = False
        Me.PicEyeOn.Visible = False
        '
        'BtnOK
        '
        Me.BtnOK.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnOK.Location = New System.Drawing.Point(361, 6)
        Me.BtnOK.Name = "BtnOK"
        Me.BtnOK.Size = New System.Drawing.Size(75, 30)
        Me.BtnOK.TabIndex = 4
        Me.BtnOK.Text = "OK"
        Me.BtnOK.UseVisualStyleBackColor = True
        '
        'BtnCancel
        '
        Me.BtnCancel.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnCancel.Location = New System.Drawing.Point(361, 40)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Size = New System.Drawing.Size(75, 30)
        Me.BtnCancel.TabIndex = 5
        Me.BtnCancel.Text = "ｷｬﾝｾﾙ"
        Me.BtnCancel.UseVisualStyleBackColor = True
        '
        'LblTitle1
        '
        Me.LblTitle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.LblTitle1.Font = New System.Drawing.Font("Meiryo UI", 12.0!)
        Me.LblTitle1.Location = New System.Drawing.Point(12, 56)
        Me.LblTitle1.Name = "LblTitle1"
        Me.LblTitle1.Size = New System.Drawing.Size(101, 27)
        Me.LblTitle1.TabIndex = 6
        Me.LblTitle1.Text = "利用者ID"
        Me.LblTitle1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LblTitle1.Visible = False
        '
        'TxtUser
        '
        Me.TxtUser.Font = New System.Drawing.Font("Meiryo UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TxtUser.Location = New System.Drawing.Point(119, 54)
        Me.TxtUser.Name = "TxtUser"
        Me.TxtUser.Size = New System.Drawing.Size(218, 32)
        Me.TxtUser.TabIndex = 1
        Me.TxtUser.Visible = False
        '
        'LblTitle2
        '
        Me.LblTitle2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.LblTitle2.Font = New System.Drawing.Font("Meiryo UI", 12.0!)
        Me.LblTitle2.Location = New System.Drawing.Point(12, 97)
        Me.LblTitle2.Name = "LblTitle2"
        Me.LblTitle2.Size = New System.Drawing.Size(101, 27)
        Me.LblTitle2.TabIndex = 7
        Me.LblTitle2.Text = "パスワード"
        Me.LblTitle2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LblTitle2.Visible = False
        '
        'LblText
        '
        Me.LblText.Font = New System.Drawing.Font("Meiryo UI", 12.0!)
        Me.LblText.Location = New System.Drawing.Point(10, 124)
        Me.LblText.Name = "LblText"
        Me.LblText.Size = New System.Drawing.Size(26, 19)
        Me.LblText.TabIndex = 8
        '
        'InputDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(444, 141)
        Me.Controls.Add(Me.LblTitle2)
        Me.Controls.Add(Me.TxtUser)
        Me.Controls.Add(Me.LblTitle1)
        Me.Controls.Add(Me.BtnCancel)
        Me.Controls.Add(Me.BtnOK)
        Me.Controls.Add(Me.LblMsg)
        Me.Controls.Add(Me.TxtInput)
        Me.Controls.Add(Me.PicEyeOn)
        Me.Controls.Add(Me.PicEyeOff)
        Me.Controls.Add(Me.LblText)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "InputDialog"
        Me.Text = "InputDialog"
        CType(Me.PicEyeOff, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicEyeOn, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents TxtInput As TextBox
    Friend WithEvents LblMsg As Label
    Friend WithEvents PicEyeOff As PictureBox
    Friend WithEvents PicEyeOn As PictureBox
    Friend WithEvents BtnOK As Button
    Friend WithEvents BtnCancel As Button
    Friend WithEvents LblTitle1 As Label
    Friend WithEvents TxtUser As TextBox
    Friend WithEvents LblTitle2 As Label
    Friend WithEvents LblText As Label
End Class
