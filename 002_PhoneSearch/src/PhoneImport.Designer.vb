<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PhoneImport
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
        Me.components = New System.ComponentModel.Container()
        Me.Panel_Import = New System.Windows.Forms.Panel()
        Me.flpDialogList = New System.Windows.Forms.FlowLayoutPanel()
        Me.Panel_Input = New System.Windows.Forms.Panel()
        Me.CmbField = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TxtSheet = New System.Windows.Forms.TextBox()
        Me.TxtSerialNo2 = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.TxtSerialNo1 = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.TxtLine = New System.Windows.Forms.TextBox()
        Me.BtnFile = New System.Windows.Forms.Button()
        Me.TxtFile = New System.Windows.Forms.TextBox()
        Me.BtnStart = New System.Windows.Forms.Button()
        Me.BtnPreview = New System.Windows.Forms.Button()
        Me.RBtnFormat2 = New System.Windows.Forms.RadioButton()
        Me.RBtnFormat1 = New System.Windows.Forms.RadioButton()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.RBtnFormat3 = New System.Windows.Forms.RadioButton()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Panel_Import.SuspendLayout()
        Me.Panel_Input.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel_Import
        '
        Me.Panel_Import.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel_Import.Controls.Add(Me.flpDialogList)
        Me.Panel_Import.Location = New System.Drawing.Point(2, 94)
        Me.Panel_Import.Name = "Panel_Import"
        Me.Panel_Import.Size = New System.Drawing.Size(779, 414)
        Me.Panel_Import.TabIndex = 1047
        '
        'flpDialogList
        '
        Me.flpDialogList.AutoScroll = True
        Me.flpDialogList.BackColor = System.Drawing.SystemColors.Control
        Me.flpDialogList.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.flpDialogList.Location = New System.Drawing.Point(5, 5)
        Me.flpDialogList.Name = "flpDialogList"
        Me.flpDialogList.Size = New System.Drawing.Size(770, 404)
        Me.flpDialogList.TabIndex = 1058
        '
        'Panel_Input
        '
        Me.Panel_Input.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel_Input.Controls.Add(Me.CmbField)
        Me.Panel_Input.Controls.Add(Me.Label4)
        Me.Panel_Input.Controls.Add(Me.Label3)
        Me.Panel_Input.Controls.Add(Me.Label2)
        Me.Panel_Input.Controls.Add(Me.Label1)
        Me.Panel_Input.Controls.Add(Me.TxtSheet)
        Me.Panel_Input.Controls.Add(Me.TxtSerialNo2)
        Me.Panel_Input.Controls.Add(Me.Label11)
        Me.Panel_Input.Controls.Add(Me.Label12)
        Me.Panel_Input.Controls.Add(Me.TxtSerialNo1)
        Me.Panel_Input.Controls.Add(Me.Label13)
        Me.Panel_Input.Controls.Add(Me.Label14)
        Me.Panel_Input.Controls.Add(Me.TxtLine)
        Me.Panel_Input.Controls.Add(Me.BtnFile)
        Me.Panel_Input.Controls.Add(Me.TxtFile)
        Me.Panel_Input.Location = New System.Drawing.Point(3, 2)
        Me.Panel_Input.Name = "Panel_Input"
        Me.Panel_Input.Size = New System.Drawing.Size(574, 89)
        Me.Panel_Input.TabIndex = 1052
        '
        'CmbField
        '
        Me.CmbField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbField.FormattingEnabled = True
        Me.CmbField.Location = New System.Drawing.Point(87, 33)
        Me.CmbField.Name = "CmbField"
        Me.CmbField.Size = New System.Drawing.Size(117, 20)
        Me.CmbField.TabIndex = 1064
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Meiryo UI", 9.75!)
        Me.Label4.Location = New System.Drawing.Point(10, 34)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(56, 17)
        Me.Label4.TabIndex = 1063
        Me.Label4.Text = "取込キー"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Meiryo UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Black
        Me.Label3.Location = New System.Drawing.Point(210, 37)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(324, 14)
        Me.Label3.TabIndex = 1062
        Me.Label3.Text = "※この項目で既存レコードと紐づけます。（一致：更新／新規：追加）"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(3, 5)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(117, 17)
        Me.Label2.TabIndex = 1061
        Me.Label2.Text = "取込元Excelファイル"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Meiryo UI", 9.75!)
        Me.Label1.Location = New System.Drawing.Point(349, 62)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(19, 17)
        Me.Label1.TabIndex = 1060
        Me.Label1.Text = "の"
        '
        'TxtSheet
        '
        Me.TxtSheet.Font = New System.Drawing.Font("Meiryo UI", 9.75!)
        Me.TxtSheet.Location = New System.Drawing.Point(313, 59)
        Me.TxtSheet.Name = "TxtSheet"
        Me.TxtSheet.Size = New System.Drawing.Size(32, 24)
        Me.TxtSheet.TabIndex = 13
        Me.TxtSheet.Text = "1"
        Me.TxtSheet.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TxtSerialNo2
        '
        Me.TxtSerialNo2.Font = New System.Drawing.Font("Meiryo UI", 9.75!)
        Me.TxtSerialNo2.Location = New System.Drawing.Point(158, 59)
        Me.TxtSerialNo2.Name = "TxtSerialNo2"
        Me.TxtSerialNo2.Size = New System.Drawing.Size(46, 24)
        Me.TxtSerialNo2.TabIndex = 12
        Me.TxtSerialNo2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Meiryo UI", 9.75!)
        Me.Label11.Location = New System.Drawing.Point(141, 62)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(14, 17)
        Me.Label11.TabIndex = 1057
        Me.Label11.Text = "-"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Meiryo UI", 9.75!)
        Me.Label12.Location = New System.Drawing.Point(10, 62)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(73, 17)
        Me.Label12.TabIndex = 1056
        Me.Label12.Text = "管理用連番"
        '
        'TxtSerialNo1
        '
        Me.TxtSerialNo1.Font = New System.Drawing.Font("Meiryo UI", 9.75!)
        Me.TxtSerialNo1.Location = New System.Drawing.Point(87, 59)
        Me.TxtSerialNo1.Name = "TxtSerialNo1"
        Me.TxtSerialNo1.Size = New System.Drawing.Size(52, 24)
        Me.TxtSerialNo1.TabIndex = 11
        Me.TxtSerialNo1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Meiryo UI", 9.75!)
        Me.Label13.Location = New System.Drawing.Point(416, 62)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(130, 17)
        Me.Label13.TabIndex = 1054
        Me.Label13.Text = "行目から取り込みます。"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Meiryo UI", 9.75!)
        Me.Label14.Location = New System.Drawing.Point(237, 62)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(72, 17)
        Me.Label14.TabIndex = 1053
        Me.Label14.Text = "Excelシート"
        '
        'TxtLine
        '
        Me.TxtLine.Font = New System.Drawing.Font("Meiryo UI", 9.75!)
        Me.TxtLine.Location = New System.Drawing.Point(371, 59)
        Me.TxtLine.Name = "TxtLine"
        Me.TxtLine.ReadOnly = True
        Me.TxtLine.Size = New System.Drawing.Size(42, 24)
        Me.TxtLine.TabIndex = 14
        Me.TxtLine.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'BtnFile
        '
        Me.BtnFile.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnFile.Location = New System.Drawing.Point(533, 2)
        Me.BtnFile.Name = "BtnFile"
        Me.BtnFile.Size = New System.Drawing.Size(34, 26)
        Me.BtnFile.TabIndex = 2
        Me.BtnFile.Text = "..."
        Me.BtnFile.UseVisualStyleBackColor = True
        '
        'TxtFile
        '
        Me.TxtFile.Font = New System.Drawing.Font("Meiryo UI", 9.75!)
        Me.TxtFile.Location = New System.Drawing.Point(126, 3)
        Me.TxtFile.Name = "TxtFile"
        Me.TxtFile.Size = New System.Drawing.Size(405, 24)
        Me.TxtFile.TabIndex = 1
        '
        'BtnStart
        '
        Me.BtnStart.Font = New System.Drawing.Font("Meiryo UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnStart.Location = New System.Drawing.Point(588, 32)
        Me.BtnStart.Name = "BtnStart"
        Me.BtnStart.Size = New System.Drawing.Size(118, 32)
        Me.BtnStart.TabIndex = 22
        Me.BtnStart.Text = "取込開始"
        Me.BtnStart.UseVisualStyleBackColor = True
        '
        'BtnPreview
        '
        Me.BtnPreview.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnPreview.Location = New System.Drawing.Point(588, 1)
        Me.BtnPreview.Name = "BtnPreview"
        Me.BtnPreview.Size = New System.Drawing.Size(118, 28)
        Me.BtnPreview.TabIndex = 21
        Me.BtnPreview.Text = "Excelプレビュー"
        Me.BtnPreview.UseVisualStyleBackColor = True
        '
        'RBtnFormat2
        '
        Me.RBtnFormat2.AutoSize = True
        Me.RBtnFormat2.BackColor = System.Drawing.Color.LightGreen
        Me.RBtnFormat2.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RBtnFormat2.Location = New System.Drawing.Point(65, 2)
        Me.RBtnFormat2.Name = "RBtnFormat2"
        Me.RBtnFormat2.Size = New System.Drawing.Size(60, 21)
        Me.RBtnFormat2.TabIndex = 1064
        Me.RBtnFormat2.Text = "形式2"
        Me.ToolTip1.SetToolTip(Me.RBtnFormat2, "取込元Excelファイルの形式に合わせて切り替えてください。")
        Me.RBtnFormat2.UseVisualStyleBackColor = False
        '
        'RBtnFormat1
        '
        Me.RBtnFormat1.AutoSize = True
        Me.RBtnFormat1.BackColor = System.Drawing.Color.LightGreen
        Me.RBtnFormat1.Checked = True
        Me.RBtnFormat1.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RBtnFormat1.Location = New System.Drawing.Point(4, 2)
        Me.RBtnFormat1.Name = "RBtnFormat1"
        Me.RBtnFormat1.Size = New System.Drawing.Size(60, 21)
        Me.RBtnFormat1.TabIndex = 1063
        Me.RBtnFormat1.TabStop = True
        Me.RBtnFormat1.Text = "形式1"
        Me.ToolTip1.SetToolTip(Me.RBtnFormat1, "取込元Excelファイルの形式に合わせて切り替えてください。")
        Me.RBtnFormat1.UseVisualStyleBackColor = False
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.LightGreen
        Me.Panel1.Controls.Add(Me.RBtnFormat3)
        Me.Panel1.Controls.Add(Me.RBtnFormat1)
        Me.Panel1.Controls.Add(Me.RBtnFormat2)
        Me.Panel1.Location = New System.Drawing.Point(580, 68)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(194, 25)
        Me.Panel1.TabIndex = 1065
        '
        'RBtnFormat3
        '
        Me.RBtnFormat3.AutoSize = True
        Me.RBtnFormat3.BackColor = System.Drawing.Color.LightGreen
        Me.RBtnFormat3.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RBtnFormat3.Location = New System.Drawing.Point(129, 2)
        Me.RBtnFormat3.Name = "RBtnFormat3"
        Me.RBtnFormat3.Size = New System.Drawing.Size(60, 21)
        Me.RBtnFormat3.TabIndex = 1065
        Me.RBtnFormat3.Text = "形式3"
        Me.ToolTip1.SetToolTip(Me.RBtnFormat3, "取込元Excelファイルの形式に合わせて切り替えてください。")
        Me.RBtnFormat3.UseVisualStyleBackColor = False
        '
        'PhoneImport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(785, 511)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.BtnPreview)
        Me.Controls.Add(Me.Panel_Input)
        Me.Controls.Add(Me.BtnStart)
        Me.Controls.Add(Me.Panel_Import)
        Me.MaximizeBox = False
        Me.Name = "PhoneImport"
        Me.Text = "PhoneImport"
        Me.Panel_Import.ResumeLayout(False)
        Me.Panel_Input.ResumeLayout(False)
        Me.Panel_Input.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel_Import As Panel
    Friend WithEvents Panel_Input As Panel
    Friend WithEvents TxtSheet As TextBox
    Friend WithEvents TxtSerialNo2 As TextBox
    Friend WithEvents Label11 As Label
    Friend WithEvents Label12 As Label
    Friend WithEvents TxtSerialNo1 As TextBox
    Friend WithEvents Label13 As Label
    Friend WithEvents Label14 As Label
    Friend WithEvents TxtLine As TextBox
    Friend WithEvents BtnFile As Button
    Friend WithEvents TxtFile As TextBox
    Friend WithEvents BtnStart As Button
    Friend WithEvents flpDialogList As FlowLayoutPanel
    Friend WithEvents BtnPreview As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents CmbField As ComboBox
    Friend WithEvents Label4 As Label
    Friend WithEvents RBtnFormat2 As RadioButton
    Friend WithEvents RBtnFormat1 As RadioButton
    Friend WithEvents Panel1 As Panel
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents RBtnFormat3 As RadioButton
End Class
