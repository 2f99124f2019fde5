<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PhoneExpPreview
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
        Me.MeisaiGridView = New System.Windows.Forms.DataGridView()
        Me.BtnExcelOutput = New System.Windows.Forms.Button()
        Me.TabMain = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.CmbTarget = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.LblOutMode = New System.Windows.Forms.Label()
        Me.ChkListTarget = New System.Windows.Forms.CheckedListBox()
        Me.PnlCheck = New System.Windows.Forms.Panel()
        Me.BtnChkClose = New System.Windows.Forms.Button()
        Me.BtnCheckOK = New System.Windows.Forms.Button()
        Me.LblFilter = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.LblRecCnt = New System.Windows.Forms.Label()
        Me.ChkNoHeader = New System.Windows.Forms.CheckBox()
        Me.BtnCSVOutput = New System.Windows.Forms.Button()
        CType(Me.MeisaiGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabMain.SuspendLayout()
        Me.PnlCheck.SuspendLayout()
        Me.SuspendLayout()
        '
        'MeisaiGridView
        '
        Me.MeisaiGridView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MeisaiGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.MeisaiGridView.Location = New System.Drawing.Point(7, 67)
        Me.MeisaiGridView.Margin = New System.Windows.Forms.Padding(4)
        Me.MeisaiGridView.Name = "MeisaiGridView"
        Me.MeisaiGridView.ReadOnly = True
        Me.MeisaiGridView.RowTemplate.Height = 21
        Me.MeisaiGridView.Size = New System.Drawing.Size(960, 427)
        Me.MeisaiGridView.TabIndex = 1001
        Me.MeisaiGridView.TabStop = False
        '
        'BtnExcelOutput
        '
        Me.BtnExcelOutput.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnExcelOutput.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.BtnExcelOutput.Font = New System.Drawing.Font("Meiryo UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnExcelOutput.ForeColor = System.Drawing.Color.Black
        Me.BtnExcelOutput.Location = New System.Drawing.Point(824, 3)
        Me.BtnExcelOutput.Name = "BtnExcelOutput"
        Me.BtnExcelOutput.Size = New System.Drawing.Size(96, 35)
        Me.BtnExcelOutput.TabIndex = 1015
        Me.BtnExcelOutput.Text = "Excel出力"
        Me.BtnExcelOutput.UseVisualStyleBackColor = False
        '
        'TabMain
        '
        Me.TabMain.Controls.Add(Me.TabPage1)
        Me.TabMain.Controls.Add(Me.TabPage2)
        Me.TabMain.Controls.Add(Me.TabPage3)
        Me.TabMain.Controls.Add(Me.TabPage4)
        Me.TabMain.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TabMain.Location = New System.Drawing.Point(8, 41)
        Me.TabMain.Name = "TabMain"
        Me.TabMain.SelectedIndex = 0
        Me.TabMain.Size = New System.Drawing.Size(754, 24)
        Me.TabMain.TabIndex = 1020
        '
        'TabPage1
        '
        Me.TabPage1.Location = New System.Drawing.Point(4, 26)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(746, 0)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "電話帳1"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Location = New System.Drawing.Point(4, 26)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(746, 0)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "電話帳2"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'TabPage3
        '
        Me.TabPage3.Location = New System.Drawing.Point(4, 26)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(746, 0)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "電話帳3"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'TabPage4
        '
        Me.TabPage4.Location = New System.Drawing.Point(4, 26)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(746, 0)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "電話帳4"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'CmbTarget
        '
        Me.CmbTarget.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbTarget.Font = New System.Drawing.Font("Meiryo UI", 11.25!)
        Me.CmbTarget.FormattingEnabled = True
        Me.CmbTarget.Items.AddRange(New Object() {"表示中のタブ", "全てのタブ", "任意の複数タブ"})
        Me.CmbTarget.Location = New System.Drawing.Point(241, 7)
        Me.CmbTarget.Name = "CmbTarget"
        Me.CmbTarget.Size = New System.Drawing.Size(123, 27)
        Me.CmbTarget.TabIndex = 1021
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(167, 11)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(69, 19)
        Me.Label1.TabIndex = 1022
        Me.Label1.Text = "出力対象"
        '
        'LblOutMode
        '
        Me.LblOutMode.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LblOutMode.Font = New System.Drawing.Font("Meiryo UI", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblOutMode.ForeColor = System.Drawing.Color.Black
        Me.LblOutMode.Location = New System.Drawing.Point(4, 4)
        Me.LblOutMode.Name = "LblOutMode"
        Me.LblOutMode.Size = New System.Drawing.Size(134, 31)
        Me.LblOutMode.TabIndex = 1025
        Me.LblOutMode.Text = "通常"
        Me.LblOutMode.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ChkListTarget
        '
        Me.ChkListTarget.CheckOnClick = True
        Me.ChkListTarget.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ChkListTarget.FormattingEnabled = True
        Me.ChkListTarget.Items.AddRange(New Object() {"電話帳1", "電話帳2", "電話帳3", "電話帳4"})
        Me.ChkListTarget.Location = New System.Drawing.Point(3, 4)
        Me.ChkListTarget.Name = "ChkListTarget"
        Me.ChkListTarget.Size = New System.Drawing.Size(122, 137)
        Me.ChkListTarget.TabIndex = 1026
        '
        'PnlCheck
        '
        Me.PnlCheck.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.PnlCheck.Controls.Add(Me.BtnChkClose)
        Me.PnlCheck.Controls.Add(Me.BtnCheckOK)
        Me.PnlCheck.Controls.Add(Me.ChkListTarget)
        Me.PnlCheck.Location = New System.Drawing.Point(371, 4)
        Me.PnlCheck.Name = "PnlCheck"
        Me.PnlCheck.Size = New System.Drawing.Size(128, 175)
        Me.PnlCheck.TabIndex = 1027
        Me.PnlCheck.Visible = False
        '
        'BtnChkClose
        '
        Me.BtnChkClose.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnChkClose.ForeColor = System.Drawing.Color.Gray
        Me.BtnChkClose.Location = New System.Drawing.Point(95, 142)
        Me.BtnChkClose.Name = "BtnChkClose"
        Me.BtnChkClose.Size = New System.Drawing.Size(30, 30)
        Me.BtnChkClose.TabIndex = 1028
        Me.BtnChkClose.Text = "▲"
        Me.BtnChkClose.UseVisualStyleBackColor = True
        '
        'BtnCheckOK
        '
        Me.BtnCheckOK.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnCheckOK.Location = New System.Drawing.Point(3, 142)
        Me.BtnCheckOK.Name = "BtnCheckOK"
        Me.BtnCheckOK.Size = New System.Drawing.Size(70, 30)
        Me.BtnCheckOK.TabIndex = 1027
        Me.BtnCheckOK.Text = "出力"
        Me.BtnCheckOK.UseVisualStyleBackColor = True
        '
        'LblFilter
        '
        Me.LblFilter.AutoSize = True
        Me.LblFilter.Font = New System.Drawing.Font("Meiryo UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblFilter.ForeColor = System.Drawing.Color.DarkGreen
        Me.LblFilter.Location = New System.Drawing.Point(505, 11)
        Me.LblFilter.Name = "LblFilter"
        Me.LblFilter.Size = New System.Drawing.Size(65, 20)
        Me.LblFilter.TabIndex = 1028
        Me.LblFilter.Text = "絞込ON"
        Me.ToolTip1.SetToolTip(Me.LblFilter, "絞込を解除するには、表示中のタブを一旦別なタブに切り替えてください。")
        Me.LblFilter.Visible = False
        '
        'LblRecCnt
        '
        Me.LblRecCnt.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblRecCnt.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblRecCnt.ForeColor = System.Drawing.Color.DarkGreen
        Me.LblRecCnt.Location = New System.Drawing.Point(905, 46)
        Me.LblRecCnt.Name = "LblRecCnt"
        Me.LblRecCnt.Size = New System.Drawing.Size(58, 20)
        Me.LblRecCnt.TabIndex = 1046
        Me.LblRecCnt.Text = "0 件"
        Me.LblRecCnt.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ChkNoHeader
        '
        Me.ChkNoHeader.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ChkNoHeader.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ChkNoHeader.Location = New System.Drawing.Point(760, 4)
        Me.ChkNoHeader.Name = "ChkNoHeader"
        Me.ChkNoHeader.Size = New System.Drawing.Size(54, 36)
        Me.ChkNoHeader.TabIndex = 1049
        Me.ChkNoHeader.Text = "ヘッダ無し"
        Me.ChkNoHeader.UseVisualStyleBackColor = True
        '
        'BtnCSVOutput
        '
        Me.BtnCSVOutput.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnCSVOutput.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.BtnCSVOutput.Font = New System.Drawing.Font("Meiryo UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnCSVOutput.ForeColor = System.Drawing.Color.Black
        Me.BtnCSVOutput.Location = New System.Drawing.Point(668, 3)
        Me.BtnCSVOutput.Name = "BtnCSVOutput"
        Me.BtnCSVOutput.Size = New System.Drawing.Size(90, 35)
        Me.BtnCSVOutput.TabIndex = 1048
        Me.BtnCSVOutput.Text = "CSV出力"
        Me.BtnCSVOutput.UseVisualStyleBackColor = False
        '
        'PhoneExpPreview
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.LightGreen
        Me.ClientSize = New System.Drawing.Size(973, 500)
        Me.Controls.Add(Me.ChkNoHeader)
        Me.Controls.Add(Me.BtnCSVOutput)
        Me.Controls.Add(Me.LblRecCnt)
        Me.Controls.Add(Me.PnlCheck)
        Me.Controls.Add(Me.LblOutMode)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.CmbTarget)
        Me.Controls.Add(Me.BtnExcelOutput)
        Me.Controls.Add(Me.MeisaiGridView)
        Me.Controls.Add(Me.LblFilter)
        Me.Controls.Add(Me.TabMain)
        Me.Name = "PhoneExpPreview"
        Me.Text = "PhoneExpPreview"
        CType(Me.MeisaiGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabMain.ResumeLayout(False)
        Me.PnlCheck.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MeisaiGridView As System.Windows.Forms.DataGridView
    Friend WithEvents BtnExcelOutput As System.Windows.Forms.Button
    Friend WithEvents TabMain As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents CmbTarget As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents LblOutMode As System.Windows.Forms.Label
    Friend WithEvents ChkListTarget As System.Windows.Forms.CheckedListBox
    Friend WithEvents PnlCheck As System.Windows.Forms.Panel
    Friend WithEvents BtnChkClose As System.Windows.Forms.Button
    Friend WithEvents BtnCheckOK As System.Windows.Forms.Button
    Friend WithEvents LblFilter As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents LblRecCnt As System.Windows.Forms.Label
    Friend WithEvents ChkNoHeader As System.Windows.Forms.CheckBox
    Friend WithEvents BtnCSVOutput As System.Windows.Forms.Button
End Class
