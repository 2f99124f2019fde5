Partial Class DetailScreenBuilder
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New ComponentModel.Container()
        TabControl1 = New TabControl()
        TabPage1 = New TabPage()
        TabPage2 = New TabPage()
        TabPage3 = New TabPage()
        TabPage4 = New TabPage()
        TabPage5 = New TabPage()
        Pf_OK = New Button()
        TextBox1 = New TextBox()
        GridProperty = New DataGridView()
        Column1 = New DataGridViewTextBoxColumn()
        Column2 = New DataGridViewTextBoxColumn()
        CmbControls = New ComboBox()
        ShapeHandleL = New Label()
        ShapeHandleU = New Label()
        ShapeHandleR = New Label()
        ShapeHandleD = New Label()
        ShapeFrameR = New Label()
        ShapeFrameL = New Label()
        ShapeFrameD = New Label()
        ShapeFrameU = New Label()
        TxtDummy = New TextBox()
        Panel1 = New Panel()
        LblPropertyHeader = New Label()
        LblPropertyMsg = New Label()
        BtnAdd1 = New Button()
        Label1 = New Label()
        BtnAdd2 = New Button()
        BtnAdd3 = New Button()
        BtnAdd4 = New Button()
        Button1 = New Button()
        BtnAdd6 = New Button()
        BtnAdd7 = New Button()
        Panel2 = New Panel()
        LblConfigName = New Label()
        LblLine = New Label()
        MenuCtrl = New ContextMenuStrip(components)
        ChkLock = New CheckBox()
        LblMultiSelect = New Label()
        LblRectU = New Label()
        LblRectD = New Label()
        LblRectR = New Label()
        LblRectL = New Label()
        btnSave = New Button()
        TabControl1.SuspendLayout()
        CType(GridProperty, ComponentModel.ISupportInitialize).BeginInit()
        Panel1.SuspendLayout()
        Panel2.SuspendLayout()
        SuspendLayout()
        ' 
        ' TabControl1
        ' 
        TabControl1.Controls.Add(TabPage1)
        TabControl1.Controls.Add(TabPage2)
        TabControl1.Controls.Add(TabPage3)
        TabControl1.Controls.Add(TabPage4)
        TabControl1.Controls.Add(TabPage5)
        TabControl1.Font = New Font("Meiryo UI", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(128))
        TabControl1.ItemSize = New Size(74, 22)
        TabControl1.Location = New Point(4, 43)
        TabControl1.Name = "TabControl1"
        TabControl1.SelectedIndex = 0
        TabControl1.Size = New Size(1155, 657)
        TabControl1.TabIndex = 1
        ' 
        ' TabPage1
        ' 
        TabPage1.Location = New Point(4, 26)
        TabPage1.Name = "TabPage1"
        TabPage1.Padding = New Padding(3)
        TabPage1.Size = New Size(1147, 627)
        TabPage1.TabIndex = 1
        TabPage1.Text = "TabPage1"
        TabPage1.UseVisualStyleBackColor = True
        ' 
        ' TabPage2
        ' 
        TabPage2.Location = New Point(4, 26)
        TabPage2.Name = "TabPage2"
        TabPage2.Padding = New Padding(3)
        TabPage2.Size = New Size(1147, 627)
        TabPage2.TabIndex = 2
        TabPage2.Text = "TabPage2"
        TabPage2.UseVisualStyleBackColor = True
        ' 
        ' TabPage3
        ' 
        TabPage3.Location = New Point(4, 26)
        TabPage3.Name = "TabPage3"
        TabPage3.Padding = New Padding(3)
        TabPage3.Size = New Size(1147, 627)
        TabPage3.TabIndex = 3
        TabPage3.Text = "TabPage3"
        TabPage3.UseVisualStyleBackColor = True
        ' 
        ' TabPage4
        ' 
        TabPage4.Location = New Point(4, 26)
        TabPage4.Name = "TabPage4"
        TabPage4.Padding = New Padding(3)
        TabPage4.Size = New Size(1147, 627)
        TabPage4.TabIndex = 4
        TabPage4.Text = "TabPage4"
        TabPage4.UseVisualStyleBackColor = True
        ' 
        ' TabPage5
        ' 
        TabPage5.Location = New Point(4, 26)
        TabPage5.Name = "TabPage5"
        TabPage5.Padding = New Padding(3)
        TabPage5.Size = New Size(1147, 627)
        TabPage5.TabIndex = 5
        TabPage5.Text = "TabPage5"
        TabPage5.UseVisualStyleBackColor = True
        ' 
        ' Pf_OK
        ' 
        Pf_OK.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        Pf_OK.Font = New Font("Meiryo UI", 11.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(128))
        Pf_OK.Location = New Point(1355, 2)
        Pf_OK.Name = "Pf_OK"
        Pf_OK.Size = New Size(90, 35)
        Pf_OK.TabIndex = 376
        Pf_OK.Text = "保存"
        Pf_OK.UseVisualStyleBackColor = True
        ' 
        ' TextBox1
        ' 
        TextBox1.Location = New Point(1166, 25)
        TextBox1.Name = "TextBox1"
        TextBox1.Size = New Size(35, 19)
        TextBox1.TabIndex = 1002
        TextBox1.Visible = False
        ' 
        ' GridProperty
        ' 
        GridProperty.AllowUserToAddRows = False
        GridProperty.AllowUserToDeleteRows = False
        GridProperty.AllowUserToResizeRows = False
        GridProperty.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        GridProperty.ColumnHeadersVisible = False
        GridProperty.Columns.AddRange(New DataGridViewColumn() {Column1, Column2})
        GridProperty.Location = New Point(3, 37)
        GridProperty.Name = "GridProperty"
        GridProperty.RowHeadersVisible = False
        GridProperty.RowTemplate.Height = 21
        GridProperty.Size = New Size(312, 614)
        GridProperty.TabIndex = 1003
        ' 
        ' Column1
        ' 
        Column1.HeaderText = "Column1"
        Column1.Name = "Column1"
        Column1.ReadOnly = True
        Column1.Width = 145
        ' 
        ' Column2
        ' 
        Column2.HeaderText = "Column2"
        Column2.Name = "Column2"
        Column2.Width = 145
        ' 
        ' CmbControls
        ' 
        CmbControls.DropDownStyle = ComboBoxStyle.DropDownList
        CmbControls.Font = New Font("Meiryo UI", 11.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(128))
        CmbControls.FormattingEnabled = True
        CmbControls.Location = New Point(4, 3)
        CmbControls.Name = "CmbControls"
        CmbControls.Size = New Size(169, 27)
        CmbControls.Sorted = True
        CmbControls.TabIndex = 1004
        ' 
        ' ShapeHandleL
        ' 
        ShapeHandleL.BackColor = Color.Gold
        ShapeHandleL.BorderStyle = BorderStyle.FixedSingle
        ShapeHandleL.Cursor = Cursors.SizeWE
        ShapeHandleL.Location = New Point(1164, 14)
        ShapeHandleL.Name = "ShapeHandleL"
        ShapeHandleL.Size = New Size(8, 8)
        ShapeHandleL.TabIndex = 1082
        ShapeHandleL.Visible = False
        ' 
        ' ShapeHandleU
        ' 
        ShapeHandleU.BackColor = Color.Gold
        ShapeHandleU.BorderStyle = BorderStyle.FixedSingle
        ShapeHandleU.Cursor = Cursors.SizeNS
        ShapeHandleU.Location = New Point(1180, 9)
        ShapeHandleU.Name = "ShapeHandleU"
        ShapeHandleU.Size = New Size(8, 8)
        ShapeHandleU.TabIndex = 1080
        ShapeHandleU.Visible = False
        ' 
        ' ShapeHandleR
        ' 
        ShapeHandleR.BackColor = Color.Gold
        ShapeHandleR.BorderStyle = BorderStyle.FixedSingle
        ShapeHandleR.Cursor = Cursors.SizeWE
        ShapeHandleR.Location = New Point(1192, 14)
        ShapeHandleR.Name = "ShapeHandleR"
        ShapeHandleR.Size = New Size(8, 8)
        ShapeHandleR.TabIndex = 1083
        ShapeHandleR.Visible = False
        ' 
        ' ShapeHandleD
        ' 
        ShapeHandleD.BackColor = Color.Gold
        ShapeHandleD.BorderStyle = BorderStyle.FixedSingle
        ShapeHandleD.Cursor = Cursors.SizeNS
        ShapeHandleD.Location = New Point(1180, 23)
        ShapeHandleD.Name = "ShapeHandleD"
        ShapeHandleD.Size = New Size(8, 8)
        ShapeHandleD.TabIndex = 1081
        ShapeHandleD.Visible = False
        ' 
        ' ShapeFrameR
        ' 
        ShapeFrameR.BackColor = Color.Silver
        ShapeFrameR.BorderStyle = BorderStyle.Fixed3D
        ShapeFrameR.Cursor = Cursors.Default
        ShapeFrameR.Location = New Point(1226, 15)
        ShapeFrameR.Name = "ShapeFrameR"
        ShapeFrameR.Size = New Size(2, 30)
        ShapeFrameR.TabIndex = 1087
        ShapeFrameR.Visible = False
        ' 
        ' ShapeFrameL
        ' 
        ShapeFrameL.BackColor = Color.Silver
        ShapeFrameL.BorderStyle = BorderStyle.Fixed3D
        ShapeFrameL.Cursor = Cursors.Default
        ShapeFrameL.Location = New Point(1219, 14)
        ShapeFrameL.Name = "ShapeFrameL"
        ShapeFrameL.Size = New Size(2, 30)
        ShapeFrameL.TabIndex = 1086
        ShapeFrameL.Visible = False
        ' 
        ' ShapeFrameD
        ' 
        ShapeFrameD.BackColor = Color.Silver
        ShapeFrameD.BorderStyle = BorderStyle.Fixed3D
        ShapeFrameD.Cursor = Cursors.Default
        ShapeFrameD.Location = New Point(1177, 11)
        ShapeFrameD.Name = "ShapeFrameD"
        ShapeFrameD.Size = New Size(46, 2)
        ShapeFrameD.TabIndex = 1085
        ShapeFrameD.Visible = False
        ' 
        ' ShapeFrameU
        ' 
        ShapeFrameU.BackColor = Color.Silver
        ShapeFrameU.BorderStyle = BorderStyle.Fixed3D
        ShapeFrameU.Cursor = Cursors.Default
        ShapeFrameU.Location = New Point(1177, 5)
        ShapeFrameU.Name = "ShapeFrameU"
        ShapeFrameU.Size = New Size(46, 2)
        ShapeFrameU.TabIndex = 1084
        ShapeFrameU.Visible = False
        ' 
        ' TxtDummy
        ' 
        TxtDummy.Location = New Point(1375, 111)
        TxtDummy.Name = "TxtDummy"
        TxtDummy.Size = New Size(66, 19)
        TxtDummy.TabIndex = 1089
        ' 
        ' Panel1
        ' 
        Panel1.BackColor = Color.FromArgb(CByte(224), CByte(224), CByte(224))
        Panel1.Controls.Add(LblPropertyHeader)
        Panel1.Controls.Add(LblPropertyMsg)
        Panel1.Controls.Add(GridProperty)
        Panel1.Controls.Add(CmbControls)
        Panel1.Location = New Point(1161, 49)
        Panel1.Name = "Panel1"
        Panel1.Size = New Size(318, 695)
        Panel1.TabIndex = 1090
        ' 
        ' LblPropertyHeader
        ' 
        LblPropertyHeader.Font = New Font("Meiryo UI", 11.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(128))
        LblPropertyHeader.ForeColor = Color.Gray
        LblPropertyHeader.Location = New Point(179, 3)
        LblPropertyHeader.Name = "LblPropertyHeader"
        LblPropertyHeader.Size = New Size(117, 24)
        LblPropertyHeader.TabIndex = 1104
        LblPropertyHeader.Text = "複数選択モード"
        ' 
        ' LblPropertyMsg
        ' 
        LblPropertyMsg.BorderStyle = BorderStyle.Fixed3D
        LblPropertyMsg.Location = New Point(4, 654)
        LblPropertyMsg.Name = "LblPropertyMsg"
        LblPropertyMsg.Size = New Size(310, 37)
        LblPropertyMsg.TabIndex = 1005
        ' 
        ' BtnAdd1
        ' 
        BtnAdd1.Font = New Font("Meiryo UI", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(128))
        BtnAdd1.Location = New Point(49, 3)
        BtnAdd1.Name = "BtnAdd1"
        BtnAdd1.Size = New Size(62, 24)
        BtnAdd1.TabIndex = 1091
        BtnAdd1.Text = "ラベル"
        BtnAdd1.UseVisualStyleBackColor = True
        ' 
        ' Label1
        ' 
        Label1.AutoSize = True
        Label1.Font = New Font("Meiryo UI", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(128))
        Label1.Location = New Point(3, 8)
        Label1.Name = "Label1"
        Label1.Size = New Size(43, 15)
        Label1.TabIndex = 1092
        Label1.Text = "追加："
        ' 
        ' BtnAdd2
        ' 
        BtnAdd2.Font = New Font("Meiryo UI", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(128))
        BtnAdd2.Location = New Point(111, 3)
        BtnAdd2.Name = "BtnAdd2"
        BtnAdd2.Size = New Size(62, 24)
        BtnAdd2.TabIndex = 1093
        BtnAdd2.Text = "テキスト"
        BtnAdd2.UseVisualStyleBackColor = True
        ' 
        ' BtnAdd3
        ' 
        BtnAdd3.Font = New Font("Meiryo UI", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(128))
        BtnAdd3.Location = New Point(173, 3)
        BtnAdd3.Name = "BtnAdd3"
        BtnAdd3.Size = New Size(62, 24)
        BtnAdd3.TabIndex = 1094
        BtnAdd3.Text = "チェック"
        BtnAdd3.UseVisualStyleBackColor = True
        ' 
        ' BtnAdd4
        ' 
        BtnAdd4.Font = New Font("Meiryo UI", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(128))
        BtnAdd4.Location = New Point(235, 3)
        BtnAdd4.Name = "BtnAdd4"
        BtnAdd4.Size = New Size(62, 24)
        BtnAdd4.TabIndex = 1095
        BtnAdd4.Text = "コンボ"
        BtnAdd4.UseVisualStyleBackColor = True
        ' 
        ' Button1
        ' 
        Button1.Font = New Font("Meiryo UI", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(128))
        Button1.Location = New Point(297, 3)
        Button1.Name = "Button1"
        Button1.Size = New Size(62, 24)
        Button1.TabIndex = 1096
        Button1.Text = "ピクチャー"
        Button1.UseVisualStyleBackColor = True
        ' 
        ' BtnAdd6
        ' 
        BtnAdd6.Font = New Font("Meiryo UI", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(128))
        BtnAdd6.Location = New Point(359, 3)
        BtnAdd6.Name = "BtnAdd6"
        BtnAdd6.Size = New Size(62, 24)
        BtnAdd6.TabIndex = 1097
        BtnAdd6.Text = "ブラウザ"
        BtnAdd6.UseVisualStyleBackColor = True
        ' 
        ' BtnAdd7
        ' 
        BtnAdd7.Font = New Font("Meiryo UI", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(128))
        BtnAdd7.Location = New Point(421, 3)
        BtnAdd7.Name = "BtnAdd7"
        BtnAdd7.Size = New Size(62, 24)
        BtnAdd7.TabIndex = 1098
        BtnAdd7.Text = "ボタン"
        BtnAdd7.UseVisualStyleBackColor = True
        ' 
        ' Panel2
        ' 
        Panel2.BackColor = Color.LightYellow
        Panel2.BorderStyle = BorderStyle.FixedSingle
        Panel2.Controls.Add(Label1)
        Panel2.Controls.Add(BtnAdd7)
        Panel2.Controls.Add(BtnAdd1)
        Panel2.Controls.Add(BtnAdd6)
        Panel2.Controls.Add(BtnAdd2)
        Panel2.Controls.Add(Button1)
        Panel2.Controls.Add(BtnAdd3)
        Panel2.Controls.Add(BtnAdd4)
        Panel2.Location = New Point(659, 0)
        Panel2.Name = "Panel2"
        Panel2.Size = New Size(496, 31)
        Panel2.TabIndex = 1099
        ' 
        ' LblConfigName
        ' 
        LblConfigName.Font = New Font("Times New Roman", 20.25F, FontStyle.Italic, GraphicsUnit.Point, CByte(0))
        LblConfigName.ForeColor = Color.Gray
        LblConfigName.Location = New Point(3, 2)
        LblConfigName.Name = "LblConfigName"
        LblConfigName.Size = New Size(400, 32)
        LblConfigName.TabIndex = 1100
        LblConfigName.Text = "Detail"
        ' 
        ' LblLine
        ' 
        LblLine.AutoSize = True
        LblLine.Font = New Font("Times New Roman", 12F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        LblLine.ForeColor = Color.Gray
        LblLine.Location = New Point(1016, 48)
        LblLine.Name = "LblLine"
        LblLine.Size = New Size(77, 19)
        LblLine.TabIndex = 1101
        LblLine.Text = "Tab1 Line :"
        ' 
        ' MenuCtrl
        ' 
        MenuCtrl.Name = "MenuCtrl"
        MenuCtrl.Size = New Size(61, 4)
        ' 
        ' ChkLock
        ' 
        ChkLock.AutoSize = True
        ChkLock.Location = New Point(530, 9)
        ChkLock.Name = "ChkLock"
        ChkLock.Size = New Size(112, 16)
        ChkLock.TabIndex = 1102
        ChkLock.Text = "コントロールのロック"
        ChkLock.UseVisualStyleBackColor = True
        ' 
        ' LblMultiSelect
        ' 
        LblMultiSelect.Font = New Font("Meiryo UI", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(128))
        LblMultiSelect.ForeColor = Color.Gray
        LblMultiSelect.Location = New Point(5, 703)
        LblMultiSelect.Name = "LblMultiSelect"
        LblMultiSelect.Size = New Size(1150, 39)
        LblMultiSelect.TabIndex = 1103
        LblMultiSelect.Text = "複数選択モード："
        ' 
        ' LblRectU
        ' 
        LblRectU.BackColor = Color.Green
        LblRectU.Location = New Point(1204, 26)
        LblRectU.Name = "LblRectU"
        LblRectU.Size = New Size(10, 2)
        LblRectU.TabIndex = 1104
        LblRectU.Visible = False
        ' 
        ' LblRectD
        ' 
        LblRectD.BackColor = Color.Green
        LblRectD.Location = New Point(1204, 31)
        LblRectD.Name = "LblRectD"
        LblRectD.Size = New Size(10, 2)
        LblRectD.TabIndex = 1105
        LblRectD.Visible = False
        ' 
        ' LblRectR
        ' 
        LblRectR.BackColor = Color.Green
        LblRectR.Location = New Point(1212, 37)
        LblRectR.Name = "LblRectR"
        LblRectR.Size = New Size(2, 10)
        LblRectR.TabIndex = 1107
        LblRectR.Visible = False
        ' 
        ' LblRectL
        ' 
        LblRectL.BackColor = Color.Green
        LblRectL.Location = New Point(1204, 37)
        LblRectL.Name = "LblRectL"
        LblRectL.Size = New Size(2, 10)
        LblRectL.TabIndex = 1106
        LblRectL.Visible = False
        ' 
        ' btnSave
        ' 
        btnSave.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnSave.Font = New Font("Meiryo UI", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(128))
        btnSave.Location = New Point(1256, 2)
        btnSave.Name = "btnSave"
        btnSave.Size = New Size(80, 35)
        btnSave.TabIndex = 1108
        btnSave.Text = "一時保存"
        btnSave.UseVisualStyleBackColor = True
        ' 
        ' DetailScreenBuilder
        ' 
        AutoScaleDimensions = New SizeF(6F, 12F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(1484, 747)
        Controls.Add(btnSave)
        Controls.Add(LblRectR)
        Controls.Add(LblRectL)
        Controls.Add(LblRectD)
        Controls.Add(LblRectU)
        Controls.Add(LblMultiSelect)
        Controls.Add(ChkLock)
        Controls.Add(LblLine)
        Controls.Add(LblConfigName)
        Controls.Add(Panel2)
        Controls.Add(ShapeFrameR)
        Controls.Add(ShapeFrameL)
        Controls.Add(ShapeFrameD)
        Controls.Add(ShapeFrameU)
        Controls.Add(ShapeHandleD)
        Controls.Add(ShapeHandleL)
        Controls.Add(ShapeHandleU)
        Controls.Add(ShapeHandleR)
        Controls.Add(TextBox1)
        Controls.Add(Pf_OK)
        Controls.Add(TabControl1)
        Controls.Add(Panel1)
        Controls.Add(TxtDummy)
        FormBorderStyle = FormBorderStyle.FixedSingle
        MaximizeBox = False
        Name = "DetailScreenBuilder"
        Text = "DetailScreenBuilder"
        TabControl1.ResumeLayout(False)
        CType(GridProperty, ComponentModel.ISupportInitialize).EndInit()
        Panel1.ResumeLayout(False)
        Panel2.ResumeLayout(False)
        Panel2.PerformLayout()
        ResumeLayout(False)
        PerformLayout()
    End Sub
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents TabPage3 As TabPage
End Class
