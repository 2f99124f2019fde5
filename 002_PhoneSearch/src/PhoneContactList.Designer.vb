<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PhoneContactList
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
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Cmb_DispScaling = New System.Windows.Forms.ComboBox()
        Me.LblCount = New System.Windows.Forms.Label()
        Me.ToolTipBtn = New System.Windows.Forms.ToolTip(Me.components)
        Me.PnlFilter = New System.Windows.Forms.Panel()
        Me.BtnFilterLift = New System.Windows.Forms.Button()
        Me.BtnFilterDisp = New System.Windows.Forms.Button()
        Me.FilterTreeView = New System.Windows.Forms.TreeView()
        Me.BtnFilterClose = New System.Windows.Forms.Button()
        Me.GridView1 = New System.Windows.Forms.DataGridView()
        Me.DateTimePicker1 = New System.Windows.Forms.DateTimePicker()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.PnlMsg = New System.Windows.Forms.Panel()
        Me.BtnMsgClose = New System.Windows.Forms.Button()
        Me.TxtMsg = New System.Windows.Forms.TextBox()
        Me.BtnAutoSend = New System.Windows.Forms.Button()
        Me.TxtAddress = New System.Windows.Forms.TextBox()
        Me.LblAddressTitle = New System.Windows.Forms.Label()
        Me.BtnEditAddress = New System.Windows.Forms.Button()
        Me.LblAddressTitle2 = New System.Windows.Forms.Label()
        Me.PnlFilter.SuspendLayout()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PnlMsg.SuspendLayout()
        Me.SuspendLayout()
        '
        'Cmb_DispScaling
        '
        Me.Cmb_DispScaling.BackColor = System.Drawing.Color.LightGray
        Me.Cmb_DispScaling.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Cmb_DispScaling.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Cmb_DispScaling.FormattingEnabled = True
        Me.Cmb_DispScaling.Location = New System.Drawing.Point(6, 55)
        Me.Cmb_DispScaling.Name = "Cmb_DispScaling"
        Me.Cmb_DispScaling.Size = New System.Drawing.Size(80, 25)
        Me.Cmb_DispScaling.TabIndex = 1018
        Me.Cmb_DispScaling.Text = "100%"
        '
        'LblCount
        '
        Me.LblCount.AutoSize = True
        Me.LblCount.Font = New System.Drawing.Font("Meiryo UI", 9.75!)
        Me.LblCount.Location = New System.Drawing.Point(91, 61)
        Me.LblCount.Name = "LblCount"
        Me.LblCount.Size = New System.Drawing.Size(21, 17)
        Me.LblCount.TabIndex = 1020
        Me.LblCount.Text = "件"
        '
        'PnlFilter
        '
        Me.PnlFilter.BackColor = System.Drawing.Color.FloralWhite
        Me.PnlFilter.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PnlFilter.Controls.Add(Me.BtnFilterLift)
        Me.PnlFilter.Controls.Add(Me.BtnFilterDisp)
        Me.PnlFilter.Controls.Add(Me.FilterTreeView)
        Me.PnlFilter.Controls.Add(Me.BtnFilterClose)
        Me.PnlFilter.Location = New System.Drawing.Point(543, 213)
        Me.PnlFilter.Name = "PnlFilter"
        Me.PnlFilter.Size = New System.Drawing.Size(208, 266)
        Me.PnlFilter.TabIndex = 1046
        Me.PnlFilter.Visible = False
        '
        'BtnFilterLift
        '
        Me.BtnFilterLift.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnFilterLift.Location = New System.Drawing.Point(4, 3)
        Me.BtnFilterLift.Name = "BtnFilterLift"
        Me.BtnFilterLift.Size = New System.Drawing.Size(50, 30)
        Me.BtnFilterLift.TabIndex = 1045
        Me.BtnFilterLift.Text = "解除"
        Me.BtnFilterLift.UseVisualStyleBackColor = True
        '
        'BtnFilterDisp
        '
        Me.BtnFilterDisp.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnFilterDisp.Location = New System.Drawing.Point(56, 3)
        Me.BtnFilterDisp.Name = "BtnFilterDisp"
        Me.BtnFilterDisp.Size = New System.Drawing.Size(108, 30)
        Me.BtnFilterDisp.TabIndex = 1044
        Me.BtnFilterDisp.Text = "絞込実行"
        Me.BtnFilterDisp.UseVisualStyleBackColor = True
        '
        'FilterTreeView
        '
        Me.FilterTreeView.BackColor = System.Drawing.Color.FloralWhite
        Me.FilterTreeView.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FilterTreeView.Location = New System.Drawing.Point(4, 36)
        Me.FilterTreeView.Name = "FilterTreeView"
        Me.FilterTreeView.Size = New System.Drawing.Size(197, 223)
        Me.FilterTreeView.TabIndex = 1043
        '
        'BtnFilterClose
        '
        Me.BtnFilterClose.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnFilterClose.Location = New System.Drawing.Point(176, 3)
        Me.BtnFilterClose.Name = "BtnFilterClose"
        Me.BtnFilterClose.Size = New System.Drawing.Size(26, 26)
        Me.BtnFilterClose.TabIndex = 1042
        Me.BtnFilterClose.Text = "×"
        Me.BtnFilterClose.UseVisualStyleBackColor = True
        '
        'GridView1
        '
        Me.GridView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GridView1.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        Me.GridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GridView1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke
        Me.GridView1.GridColor = System.Drawing.SystemColors.ControlLight
        Me.GridView1.Location = New System.Drawing.Point(6, 82)
        Me.GridView1.Margin = New System.Windows.Forms.Padding(4)
        Me.GridView1.Name = "GridView1"
        Me.GridView1.RowTemplate.Height = 21
        Me.GridView1.Size = New System.Drawing.Size(1085, 475)
        Me.GridView1.TabIndex = 1046
        Me.GridView1.TabStop = False
        '
        'DateTimePicker1
        '
        Me.DateTimePicker1.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DateTimePicker1.Location = New System.Drawing.Point(33, 26)
        Me.DateTimePicker1.Name = "DateTimePicker1"
        Me.DateTimePicker1.Size = New System.Drawing.Size(150, 23)
        Me.DateTimePicker1.TabIndex = 1047
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Meiryo UI", 9.75!)
        Me.Label1.Location = New System.Drawing.Point(31, 5)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(84, 17)
        Me.Label1.TabIndex = 1048
        Me.Label1.Text = "問合せ開始日"
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CheckBox1.Location = New System.Drawing.Point(129, 6)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(107, 19)
        Me.CheckBox1.TabIndex = 1049
        Me.CheckBox1.Text = "未処理のみ表示"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'PnlMsg
        '
        Me.PnlMsg.BackColor = System.Drawing.Color.Aquamarine
        Me.PnlMsg.Controls.Add(Me.BtnMsgClose)
        Me.PnlMsg.Controls.Add(Me.TxtMsg)
        Me.PnlMsg.Location = New System.Drawing.Point(309, 2)
        Me.PnlMsg.Name = "PnlMsg"
        Me.PnlMsg.Size = New System.Drawing.Size(342, 74)
        Me.PnlMsg.TabIndex = 1050
        Me.PnlMsg.Visible = False
        '
        'BtnMsgClose
        '
        Me.BtnMsgClose.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnMsgClose.Location = New System.Drawing.Point(311, 5)
        Me.BtnMsgClose.Name = "BtnMsgClose"
        Me.BtnMsgClose.Size = New System.Drawing.Size(27, 25)
        Me.BtnMsgClose.TabIndex = 1
        Me.BtnMsgClose.Text = "×"
        Me.BtnMsgClose.UseVisualStyleBackColor = True
        '
        'TxtMsg
        '
        Me.TxtMsg.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TxtMsg.Location = New System.Drawing.Point(3, 3)
        Me.TxtMsg.Multiline = True
        Me.TxtMsg.Name = "TxtMsg"
        Me.TxtMsg.ReadOnly = True
        Me.TxtMsg.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TxtMsg.Size = New System.Drawing.Size(306, 68)
        Me.TxtMsg.TabIndex = 0
        '
        'BtnAutoSend
        '
        Me.BtnAutoSend.BackColor = System.Drawing.Color.Aquamarine
        Me.BtnAutoSend.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnAutoSend.Location = New System.Drawing.Point(253, 0)
        Me.BtnAutoSend.Name = "BtnAutoSend"
        Me.BtnAutoSend.Size = New System.Drawing.Size(53, 43)
        Me.BtnAutoSend.TabIndex = 1051
        Me.BtnAutoSend.Text = "未送信チェック"
        Me.BtnAutoSend.UseVisualStyleBackColor = False
        '
        'TxtAddress
        '
        Me.TxtAddress.BackColor = System.Drawing.Color.LightGoldenrodYellow
        Me.TxtAddress.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TxtAddress.ForeColor = System.Drawing.Color.Gray
        Me.TxtAddress.Location = New System.Drawing.Point(657, 25)
        Me.TxtAddress.Multiline = True
        Me.TxtAddress.Name = "TxtAddress"
        Me.TxtAddress.ReadOnly = True
        Me.TxtAddress.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TxtAddress.Size = New System.Drawing.Size(301, 51)
        Me.TxtAddress.TabIndex = 1052
        Me.TxtAddress.Text = "user@mail.example"
        '
        'LblAddressTitle
        '
        Me.LblAddressTitle.AutoSize = True
        Me.LblAddressTitle.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblAddressTitle.Location = New System.Drawing.Point(661, 5)
        Me.LblAddressTitle.Name = "LblAddressTitle"
        Me.LblAddressTitle.Size = New System.Drawing.Size(86, 17)
        Me.LblAddressTitle.TabIndex = 1053
        Me.LblAddressTitle.Text = "送信先アドレス"
        '
        'BtnEditAddress
        '
        Me.BtnEditAddress.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnEditAddress.Location = New System.Drawing.Point(912, 1)
        Me.BtnEditAddress.Name = "BtnEditAddress"
        Me.BtnEditAddress.Size = New System.Drawing.Size(46, 25)
        Me.BtnEditAddress.TabIndex = 1054
        Me.BtnEditAddress.Text = "修正"
        Me.BtnEditAddress.UseVisualStyleBackColor = True
        '
        'LblAddressTitle2
        '
        Me.LblAddressTitle2.AutoSize = True
        Me.LblAddressTitle2.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblAddressTitle2.ForeColor = System.Drawing.Color.Maroon
        Me.LblAddressTitle2.Location = New System.Drawing.Point(761, 5)
        Me.LblAddressTitle2.Name = "LblAddressTitle2"
        Me.LblAddressTitle2.Size = New System.Drawing.Size(145, 17)
        Me.LblAddressTitle2.TabIndex = 1055
        Me.LblAddressTitle2.Text = "Enter:確定 / ESC:取消"
        Me.LblAddressTitle2.Visible = False
        '
        'PhoneContactList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1095, 561)
        Me.Controls.Add(Me.LblAddressTitle2)
        Me.Controls.Add(Me.BtnEditAddress)
        Me.Controls.Add(Me.LblAddressTitle)
        Me.Controls.Add(Me.TxtAddress)
        Me.Controls.Add(Me.BtnAutoSend)
        Me.Controls.Add(Me.PnlMsg)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.DateTimePicker1)
        Me.Controls.Add(Me.PnlFilter)
        Me.Controls.Add(Me.GridView1)
        Me.Controls.Add(Me.LblCount)
        Me.Controls.Add(Me.Cmb_DispScaling)
        Me.Name = "PhoneContactList"
        Me.Text = "Form1"
        Me.PnlFilter.ResumeLayout(False)
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PnlMsg.ResumeLayout(False)
        Me.PnlMsg.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Cmb_DispScaling As System.Windows.Forms.ComboBox
    Friend WithEvents LblCount As System.Windows.Forms.Label
    Friend WithEvents ToolTipBtn As System.Windows.Forms.ToolTip
    Friend WithEvents PnlFilter As System.Windows.Forms.Panel
    Friend WithEvents BtnFilterLift As System.Windows.Forms.Button
    Friend WithEvents BtnFilterDisp As System.Windows.Forms.Button
    Friend WithEvents FilterTreeView As System.Windows.Forms.TreeView
    Friend WithEvents BtnFilterClose As System.Windows.Forms.Button
    Friend WithEvents GridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents PnlMsg As System.Windows.Forms.Panel
    Friend WithEvents TxtMsg As System.Windows.Forms.TextBox
    Friend WithEvents BtnMsgClose As System.Windows.Forms.Button
    Friend WithEvents BtnAutoSend As System.Windows.Forms.Button
    Friend WithEvents TxtAddress As System.Windows.Forms.TextBox
    Friend WithEvents LblAddressTitle As System.Windows.Forms.Label
    Friend WithEvents BtnEditAddress As System.Windows.Forms.Button
    Friend WithEvents LblAddressTitle2 As System.Windows.Forms.Label

End Class
