Partial Class PhoneKeySearch
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.LblUser = New System.Windows.Forms.Label()
        Me.TxtSearch = New System.Windows.Forms.TextBox()
        Me.ChkSearchAnd = New System.Windows.Forms.CheckBox()
        Me.BtnSearch = New System.Windows.Forms.Button()
        Me.BtnPersonal = New System.Windows.Forms.Button()
        Me.BtnSpecial = New System.Windows.Forms.Button()
        Me.PnlButton = New System.Windows.Forms.Panel()
        Me.ChkAllOccupation = New System.Windows.Forms.CheckBox()
        Me.ChkDoctor = New System.Windows.Forms.CheckBox()
        Me.ChkNurse = New System.Windows.Forms.CheckBox()
        Me.ChkComedical = New System.Windows.Forms.CheckBox()
        Me.ChkOfficework = New System.Windows.Forms.CheckBox()
        Me.BtnDoctor = New System.Windows.Forms.Button()
        Me.BtnNurse = New System.Windows.Forms.Button()
        Me.BtnComedical = New System.Windows.Forms.Button()
        Me.BtnOfficework = New System.Windows.Forms.Button()
        Me.PnlSysMenu = New System.Windows.Forms.Panel()
        Me.BtnImport = New System.Windows.Forms.Button()
        Me.BtnRecListEdit = New System.Windows.Forms.Button()
        Me.BtnNameEdit = New System.Windows.Forms.Button()
        Me.BtnFloor = New System.Windows.Forms.Button()
        Me.BtnChangeDisp = New System.Windows.Forms.Button()
        Me.BtnExcelOutput = New System.Windows.Forms.Button()
        Me.PnlButton2 = New System.Windows.Forms.Panel()
        Me.BtnContact = New System.Windows.Forms.Button()
        Me.BtnContactList = New System.Windows.Forms.Button()
        Me.BtnSysMenu = New System.Windows.Forms.Button()
        Me.BtnHelp = New System.Windows.Forms.Button()
        Me.BtnOrder = New System.Windows.Forms.Button()
        Me.BtnOrderGet = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.PnlMenu = New System.Windows.Forms.Panel()
        Me.PicPrintTmp = New System.Windows.Forms.PictureBox()
        Me.Lbl_ver = New System.Windows.Forms.Label()
        Me.PnlNameList = New System.Windows.Forms.Panel()
        Me.PnlFilter = New System.Windows.Forms.Panel()
        Me.BtnFilterLift = New System.Windows.Forms.Button()
        Me.BtnFilterDisp = New System.Windows.Forms.Button()
        Me.BtnFilterClose = New System.Windows.Forms.Button()
        Me.FilterTreeView = New System.Windows.Forms.TreeView()
        Me.LblRecCnt = New System.Windows.Forms.Label()
        Me.TabName = New System.Windows.Forms.TabControl()
        Me.TabPage11 = New System.Windows.Forms.TabPage()
        Me.TabPage12 = New System.Windows.Forms.TabPage()
        Me.TabPage13 = New System.Windows.Forms.TabPage()
        Me.TabPage14 = New System.Windows.Forms.TabPage()
        Me.TabPage15 = New System.Windows.Forms.TabPage()
        Me.TabPage16 = New System.Windows.Forms.TabPage()
        Me.TabPage17 = New System.Windows.Forms.TabPage()
        Me.TabPage18 = New System.Windows.Forms.TabPage()
        Me.TabPage19 = New System.Windows.Forms.TabPage()
        Me.TabPage20 = New System.Windows.Forms.TabPage()
        Me.TabPage21 = New System.Windows.Forms.TabPage()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabNameSub = New System.Windows.Forms.TabControl()
        Me.TabPage31 = New System.Windows.Forms.TabPage()
        Me.TabPage32 = New System.Windows.Forms.TabPage()
        Me.TabPage33 = New System.Windows.Forms.TabPage()
        Me.TabPage34 = New System.Windows.Forms.TabPage()
        Me.TabPage35 = New System.Windows.Forms.TabPage()
        Me.GridPhone = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PnlBase = New System.Windows.Forms.Panel()
        Me.PnlLinkSet = New System.Windows.Forms.Panel()
        Me.LblLinkTitle = New System.Windows.Forms.Label()
        Me.BtnLinkClose = New System.Windows.Forms.Button()
        Me.LblLinkDivTitle = New System.Windows.Forms.Label()
        Me.CmbLinkDiv = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.LblLinkPrefix = New System.Windows.Forms.Label()
        Me.PnlLinkSet3 = New System.Windows.Forms.Panel()
        Me.LblLinkCaption = New System.Windows.Forms.Label()
        Me.TxtLinkName = New System.Windows.Forms.TextBox()
        Me.CmbLinkPic = New System.Windows.Forms.ComboBox()
        Me.ChkExactMatching2 = New System.Windows.Forms.CheckBox()
        Me.ChkImageConv = New System.Windows.Forms.CheckBox()
        Me.PnlLinkSet1 = New System.Windows.Forms.Panel()
        Me.PnlLinkSet1Building = New System.Windows.Forms.Panel()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.CmbLinkBuilding = New System.Windows.Forms.ComboBox()
        Me.PnlLinkSet1Floor = New System.Windows.Forms.Panel()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.CmbLinkFloor = New System.Windows.Forms.ComboBox()
        Me.PnlLinkSet1Depart = New System.Windows.Forms.Panel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.CmbLinkDepart = New System.Windows.Forms.ComboBox()
        Me.PnlLinkSet1Phone = New System.Windows.Forms.Panel()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.CmbLinkPhone = New System.Windows.Forms.ComboBox()
        Me.PnlLinkSet2 = New System.Windows.Forms.Panel()
        Me.LblSearchCharTitle = New System.Windows.Forms.Label()
        Me.ChkExactMatching = New System.Windows.Forms.CheckBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.TxtLinkS1 = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.TxtLinkS2 = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TxtLinkS3 = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.TxtLinkS4 = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.TxtLinkS5 = New System.Windows.Forms.TextBox()
        Me.LblLinkSw = New System.Windows.Forms.Label()
        Me.BtnLinkClear = New System.Windows.Forms.Button()
        Me.BtnLinkPreview = New System.Windows.Forms.Button()
        Me.BtnLinkOK = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.LblRectU = New System.Windows.Forms.Label()
        Me.LblRectD = New System.Windows.Forms.Label()
        Me.LblRectL = New System.Windows.Forms.Label()
        Me.LblRectR = New System.Windows.Forms.Label()
        Me.BtnRoot = New System.Windows.Forms.Button()
        Me.BtnPrint = New System.Windows.Forms.Button()
        Me.Cmb_DispScaling = New System.Windows.Forms.ComboBox()
        Me.Cmb_DeviceChange = New System.Windows.Forms.ComboBox()
        Me.PicFloor = New System.Windows.Forms.PictureBox()
        Me.PicHilightBorder = New System.Windows.Forms.PictureBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolTipBtn = New System.Windows.Forms.ToolTip(Me.components)
        Me.MenuPhone = New System.Windows.Forms.ContextMenuStrip(Me.components)
        CType(Me.PicPrintTmp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridPhone, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicFloor, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicHilightBorder, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PnlButton.SuspendLayout()
        Me.PnlSysMenu.SuspendLayout()
        Me.PnlButton2.SuspendLayout()
        Me.PnlNameList.SuspendLayout()
        Me.PnlFilter.SuspendLayout()
        Me.TabName.SuspendLayout()
        Me.TabNameSub.SuspendLayout()
        Me.PnlBase.SuspendLayout()
        Me.PnlLinkSet.SuspendLayout()
        Me.PnlLinkSet3.SuspendLayout()
        Me.PnlLinkSet1.SuspendLayout()
        Me.PnlLinkSet1Building.SuspendLayout()
        Me.PnlLinkSet1Floor.SuspendLayout()
        Me.PnlLinkSet1Depart.SuspendLayout()
        Me.PnlLinkSet1Phone.SuspendLayout()
        Me.PnlLinkSet2.SuspendLayout()
        Me.SuspendLayout()
        '
        'LblUser
        '
        Me.LblUser.BackColor = System.Drawing.Color.White
        Me.LblUser.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LblUser.Cursor = System.Windows.Forms.Cursors.Hand
        Me.LblUser.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblUser.Location = New System.Drawing.Point(6, 4)
        Me.LblUser.Name = "LblUser"
        Me.LblUser.Size = New System.Drawing.Size(160, 22)
        Me.LblUser.TabIndex = 1001
        Me.LblUser.Text = ""
        Me.LblUser.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TxtSearch
        '
        Me.TxtSearch.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TxtSearch.ForeColor = System.Drawing.Color.Gray
        Me.TxtSearch.Location = New System.Drawing.Point(6, 29)
        Me.TxtSearch.Name = "TxtSearch"
        Me.TxtSearch.Size = New System.Drawing.Size(160, 27)
        Me.TxtSearch.TabIndex = 0
        Me.TxtSearch.Text = "検索する文字を入力"
        '
        'ChkSearchAnd
        '
        Me.ChkSearchAnd.AutoSize = True
        Me.ChkSearchAnd.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ChkSearchAnd.Location = New System.Drawing.Point(6, 58)
        Me.ChkSearchAnd.Name = "ChkSearchAnd"
        Me.ChkSearchAnd.Size = New System.Drawing.Size(72, 16)
        Me.ChkSearchAnd.TabIndex = 1002
        Me.ChkSearchAnd.Text = "AND検索"
        Me.ChkSearchAnd.UseVisualStyleBackColor = True
        '
        'BtnSearch
        '
        Me.BtnSearch.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnSearch.ForeColor = System.Drawing.Color.Blue
        Me.BtnSearch.Location = New System.Drawing.Point(170, 6)
        Me.BtnSearch.Name = "BtnSearch"
        Me.BtnSearch.Size = New System.Drawing.Size(60, 66)
        Me.BtnSearch.TabIndex = 1003
        Me.BtnSearch.Text = "検索"
        Me.BtnSearch.UseVisualStyleBackColor = True
        '
        'BtnPersonal
        '
        Me.BtnPersonal.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnPersonal.ForeColor = System.Drawing.Color.Blue
        Me.BtnPersonal.Location = New System.Drawing.Point(232, 6)
        Me.BtnPersonal.Name = "BtnPersonal"
        Me.BtnPersonal.Size = New System.Drawing.Size(60, 66)
        Me.BtnPersonal.TabIndex = 1004
        Me.BtnPersonal.Text = "パーソナル"
        Me.BtnPersonal.UseVisualStyleBackColor = True
        '
        'BtnSpecial
        '
        Me.BtnSpecial.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnSpecial.ForeColor = System.Drawing.Color.Blue
        Me.BtnSpecial.Location = New System.Drawing.Point(294, 6)
        Me.BtnSpecial.Name = "BtnSpecial"
        Me.BtnSpecial.Size = New System.Drawing.Size(60, 66)
        Me.BtnSpecial.TabIndex = 1005
        Me.BtnSpecial.Text = "スペシャル"
        Me.BtnSpecial.UseVisualStyleBackColor = True
        '
        'PnlButton
        '
        Me.PnlButton.Controls.Add(Me.ChkAllOccupation)
        Me.PnlButton.Controls.Add(Me.ChkDoctor)
        Me.PnlButton.Controls.Add(Me.ChkNurse)
        Me.PnlButton.Controls.Add(Me.ChkComedical)
        Me.PnlButton.Controls.Add(Me.ChkOfficework)
        Me.PnlButton.Controls.Add(Me.BtnDoctor)
        Me.PnlButton.Controls.Add(Me.BtnNurse)
        Me.PnlButton.Controls.Add(Me.BtnComedical)
        Me.PnlButton.Controls.Add(Me.BtnOfficework)
        Me.PnlButton.Location = New System.Drawing.Point(358, 4)
        Me.PnlButton.Name = "PnlButton"
        Me.PnlButton.Size = New System.Drawing.Size(306, 70)
        Me.PnlButton.TabIndex = 1006
        '
        'ChkAllOccupation
        '
        Me.ChkAllOccupation.Checked = True
        Me.ChkAllOccupation.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkAllOccupation.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ChkAllOccupation.Location = New System.Drawing.Point(2, 26)
        Me.ChkAllOccupation.Name = "ChkAllOccupation"
        Me.ChkAllOccupation.Size = New System.Drawing.Size(62, 22)
        Me.ChkAllOccupation.TabIndex = 1007
        Me.ChkAllOccupation.Text = "全職種"
        Me.ChkAllOccupation.UseVisualStyleBackColor = True
        '
        'ChkDoctor
        '
        Me.ChkDoctor.AutoSize = True
        Me.ChkDoctor.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ChkDoctor.Location = New System.Drawing.Point(66, 4)
        Me.ChkDoctor.Name = "ChkDoctor"
        Me.ChkDoctor.Size = New System.Drawing.Size(15, 14)
        Me.ChkDoctor.TabIndex = 1008
        Me.ChkDoctor.UseVisualStyleBackColor = True
        '
        'ChkNurse
        '
        Me.ChkNurse.AutoSize = True
        Me.ChkNurse.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ChkNurse.Location = New System.Drawing.Point(126, 4)
        Me.ChkNurse.Name = "ChkNurse"
        Me.ChkNurse.Size = New System.Drawing.Size(15, 14)
        Me.ChkNurse.TabIndex = 1009
        Me.ChkNurse.UseVisualStyleBackColor = True
        '
        'ChkComedical
        '
        Me.ChkComedical.AutoSize = True
        Me.ChkComedical.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ChkComedical.Location = New System.Drawing.Point(186, 4)
        Me.ChkComedical.Name = "ChkComedical"
        Me.ChkComedical.Size = New System.Drawing.Size(15, 14)
        Me.ChkComedical.TabIndex = 1010
        Me.ChkComedical.UseVisualStyleBackColor = True
        '
        'ChkOfficework
        '
        Me.ChkOfficework.AutoSize = True
        Me.ChkOfficework.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ChkOfficework.Location = New System.Drawing.Point(246, 4)
        Me.ChkOfficework.Name = "ChkOfficework"
        Me.ChkOfficework.Size = New System.Drawing.Size(15, 14)
        Me.ChkOfficework.TabIndex = 1011
        Me.ChkOfficework.UseVisualStyleBackColor = True
        '
        'BtnDoctor
        '
        Me.BtnDoctor.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnDoctor.ForeColor = System.Drawing.Color.Blue
        Me.BtnDoctor.Location = New System.Drawing.Point(64, 2)
        Me.BtnDoctor.Name = "BtnDoctor"
        Me.BtnDoctor.Size = New System.Drawing.Size(60, 66)
        Me.BtnDoctor.TabIndex = 1012
        Me.BtnDoctor.Text = "医師"
        Me.BtnDoctor.UseVisualStyleBackColor = True
        '
        'BtnNurse
        '
        Me.BtnNurse.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnNurse.ForeColor = System.Drawing.Color.Blue
        Me.BtnNurse.Location = New System.Drawing.Point(124, 2)
        Me.BtnNurse.Name = "BtnNurse"
        Me.BtnNurse.Size = New System.Drawing.Size(60, 66)
        Me.BtnNurse.TabIndex = 1013
        Me.BtnNurse.Text = "看護師"
        Me.BtnNurse.UseVisualStyleBackColor = True
        '
        'BtnComedical
        '
        Me.BtnComedical.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnComedical.ForeColor = System.Drawing.Color.Blue
        Me.BtnComedical.Location = New System.Drawing.Point(184, 2)
        Me.BtnComedical.Name = "BtnComedical"
        Me.BtnComedical.Size = New System.Drawing.Size(60, 66)
        Me.BtnComedical.TabIndex = 1014
        Me.BtnComedical.Text = "コメディカル"
        Me.BtnComedical.UseVisualStyleBackColor = True
        '
        'BtnOfficework
        '
        Me.BtnOfficework.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnOfficework.ForeColor = System.Drawing.Color.Blue
        Me.BtnOfficework.Location = New System.Drawing.Point(244, 2)
        Me.BtnOfficework.Name = "BtnOfficework"
        Me.BtnOfficework.Size = New System.Drawing.Size(60, 66)
        Me.BtnOfficework.TabIndex = 1015
        Me.BtnOfficework.Text = "事務"
        Me.BtnOfficework.UseVisualStyleBackColor = True
        '
        'PnlSysMenu
        '
        Me.PnlSysMenu.Controls.Add(Me.BtnImport)
        Me.PnlSysMenu.Controls.Add(Me.BtnRecListEdit)
        Me.PnlSysMenu.Controls.Add(Me.BtnNameEdit)
        Me.PnlSysMenu.Location = New System.Drawing.Point(358, 18)
        Me.PnlSysMenu.Name = "PnlSysMenu"
        Me.PnlSysMenu.Size = New System.Drawing.Size(306, 58)
        Me.PnlSysMenu.TabIndex = 1016
        Me.PnlSysMenu.Visible = False
        '
        'BtnImport
        '
        Me.BtnImport.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnImport.ForeColor = System.Drawing.Color.Blue
        Me.BtnImport.Location = New System.Drawing.Point(2, 0)
        Me.BtnImport.Name = "BtnImport"
        Me.BtnImport.Size = New System.Drawing.Size(60, 56)
        Me.BtnImport.TabIndex = 1017
        Me.BtnImport.Text = "Excel取込"
        Me.BtnImport.UseVisualStyleBackColor = True
        '
        'BtnRecListEdit
        '
        Me.BtnRecListEdit.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnRecListEdit.ForeColor = System.Drawing.Color.Blue
        Me.BtnRecListEdit.Location = New System.Drawing.Point(64, 0)
        Me.BtnRecListEdit.Name = "BtnRecListEdit"
        Me.BtnRecListEdit.Size = New System.Drawing.Size(60, 56)
        Me.BtnRecListEdit.TabIndex = 1018
        Me.BtnRecListEdit.Text = "一覧入力"
        Me.BtnRecListEdit.UseVisualStyleBackColor = True
        '
        'BtnNameEdit
        '
        Me.BtnNameEdit.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnNameEdit.ForeColor = System.Drawing.Color.Blue
        Me.BtnNameEdit.Location = New System.Drawing.Point(126, 0)
        Me.BtnNameEdit.Name = "BtnNameEdit"
        Me.BtnNameEdit.Size = New System.Drawing.Size(60, 56)
        Me.BtnNameEdit.TabIndex = 1019
        Me.BtnNameEdit.Text = "列名変更"
        Me.BtnNameEdit.UseVisualStyleBackColor = True
        '
        'BtnFloor
        '
        Me.BtnFloor.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnFloor.ForeColor = System.Drawing.Color.Blue
        Me.BtnFloor.Location = New System.Drawing.Point(668, 6)
        Me.BtnFloor.Name = "BtnFloor"
        Me.BtnFloor.Size = New System.Drawing.Size(60, 66)
        Me.BtnFloor.TabIndex = 1020
        Me.BtnFloor.Text = "建屋"
        Me.BtnFloor.UseVisualStyleBackColor = True
        '
        'BtnChangeDisp
        '
        Me.BtnChangeDisp.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnChangeDisp.ForeColor = System.Drawing.Color.Blue
        Me.BtnChangeDisp.Location = New System.Drawing.Point(730, 6)
        Me.BtnChangeDisp.Name = "BtnChangeDisp"
        Me.BtnChangeDisp.Size = New System.Drawing.Size(60, 66)
        Me.BtnChangeDisp.TabIndex = 1021
        Me.BtnChangeDisp.Text = "変更情報表示"
        Me.BtnChangeDisp.UseVisualStyleBackColor = True
        '
        'BtnExcelOutput
        '
        Me.BtnExcelOutput.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnExcelOutput.ForeColor = System.Drawing.Color.Blue
        Me.BtnExcelOutput.Location = New System.Drawing.Point(792, 6)
        Me.BtnExcelOutput.Name = "BtnExcelOutput"
        Me.BtnExcelOutput.Size = New System.Drawing.Size(60, 66)
        Me.BtnExcelOutput.TabIndex = 1022
        Me.BtnExcelOutput.Text = "Excel出力"
        Me.BtnExcelOutput.UseVisualStyleBackColor = True
        '
        'PnlButton2
        '
        Me.PnlButton2.Controls.Add(Me.BtnContact)
        Me.PnlButton2.Controls.Add(Me.BtnContactList)
        Me.PnlButton2.Controls.Add(Me.BtnSysMenu)
        Me.PnlButton2.Controls.Add(Me.BtnHelp)
        Me.PnlButton2.Location = New System.Drawing.Point(856, 4)
        Me.PnlButton2.Name = "PnlButton2"
        Me.PnlButton2.Size = New System.Drawing.Size(186, 70)
        Me.PnlButton2.TabIndex = 1023
        '
        'BtnContact
        '
        Me.BtnContact.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnContact.ForeColor = System.Drawing.Color.Blue
        Me.BtnContact.Location = New System.Drawing.Point(2, 2)
        Me.BtnContact.Name = "BtnContact"
        Me.BtnContact.Size = New System.Drawing.Size(60, 66)
        Me.BtnContact.TabIndex = 1024
        Me.BtnContact.Text = "お問い合わせ"
        Me.BtnContact.UseVisualStyleBackColor = True
        '
        'BtnContactList
        '
        Me.BtnContactList.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnContactList.ForeColor = System.Drawing.Color.Blue
        Me.BtnContactList.Location = New System.Drawing.Point(2, 2)
        Me.BtnContactList.Name = "BtnContactList"
        Me.BtnContactList.Size = New System.Drawing.Size(60, 66)
        Me.BtnContactList.TabIndex = 1025
        Me.BtnContactList.Text = "問合せ一覧"
        Me.BtnContactList.UseVisualStyleBackColor = True
        Me.BtnContactList.Visible = False
        '
        'BtnSysMenu
        '
        Me.BtnSysMenu.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnSysMenu.ForeColor = System.Drawing.Color.Blue
        Me.BtnSysMenu.Location = New System.Drawing.Point(64, 2)
        Me.BtnSysMenu.Name = "BtnSysMenu"
        Me.BtnSysMenu.Size = New System.Drawing.Size(60, 66)
        Me.BtnSysMenu.TabIndex = 1026
        Me.BtnSysMenu.Text = "管理者メニュー"
        Me.BtnSysMenu.UseVisualStyleBackColor = True
        '
        'BtnHelp
        '
        Me.BtnHelp.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnHelp.ForeColor = System.Drawing.Color.Blue
        Me.BtnHelp.Location = New System.Drawing.Point(126, 2)
        Me.BtnHelp.Name = "BtnHelp"
        Me.BtnHelp.Size = New System.Drawing.Size(60, 66)
        Me.BtnHelp.TabIndex = 1027
        Me.BtnHelp.Text = "ヘルプ"
        Me.BtnHelp.UseVisualStyleBackColor = True
        '
        'BtnOrder
        '
        Me.BtnOrder.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnOrder.ForeColor = System.Drawing.Color.Blue
        Me.BtnOrder.Location = New System.Drawing.Point(1046, 6)
        Me.BtnOrder.Name = "BtnOrder"
        Me.BtnOrder.Size = New System.Drawing.Size(60, 66)
        Me.BtnOrder.TabIndex = 1028
        Me.BtnOrder.Text = "並び順"
        Me.BtnOrder.UseVisualStyleBackColor = True
        Me.BtnOrder.Visible = False
        '
        'BtnOrderGet
        '
        Me.BtnOrderGet.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnOrderGet.ForeColor = System.Drawing.Color.Blue
        Me.BtnOrderGet.Location = New System.Drawing.Point(1046, 6)
        Me.BtnOrderGet.Name = "BtnOrderGet"
        Me.BtnOrderGet.Size = New System.Drawing.Size(60, 66)
        Me.BtnOrderGet.TabIndex = 1029
        Me.BtnOrderGet.Text = "並び順取得"
        Me.BtnOrderGet.UseVisualStyleBackColor = True
        Me.BtnOrderGet.Visible = False
        '
        'Button4
        '
        Me.Button4.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Button4.ForeColor = System.Drawing.Color.Blue
        Me.Button4.Location = New System.Drawing.Point(1108, 6)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(60, 66)
        Me.Button4.TabIndex = 1030
        Me.Button4.Text = "Button4"
        Me.Button4.UseVisualStyleBackColor = True
        Me.Button4.Visible = False
        '
        'PnlMenu
        '
        Me.PnlMenu.Location = New System.Drawing.Point(1108, 6)
        Me.PnlMenu.Name = "PnlMenu"
        Me.PnlMenu.Size = New System.Drawing.Size(60, 66)
        Me.PnlMenu.TabIndex = 1031
        Me.PnlMenu.Visible = False
        '
        'PicPrintTmp
        '
        Me.PicPrintTmp.Location = New System.Drawing.Point(1172, 6)
        Me.PicPrintTmp.Name = "PicPrintTmp"
        Me.PicPrintTmp.Size = New System.Drawing.Size(16, 16)
        Me.PicPrintTmp.TabIndex = 1032
        Me.PicPrintTmp.TabStop = False
        Me.PicPrintTmp.Visible = False
        '
        'Lbl_ver
        '
        Me.Lbl_ver.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Lbl_ver.AutoSize = True
        Me.Lbl_ver.Font = New System.Drawing.Font("Meiryo UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Lbl_ver.ForeColor = System.Drawing.Color.Gray
        Me.Lbl_ver.Location = New System.Drawing.Point(1150, 58)
        Me.Lbl_ver.Name = "Lbl_ver"
        Me.Lbl_ver.Size = New System.Drawing.Size(100, 12)
        Me.Lbl_ver.TabIndex = 1033
        Me.Lbl_ver.Text = ""
        '
        'PnlNameList
        '
        Me.PnlNameList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PnlNameList.Controls.Add(Me.PnlFilter)
        Me.PnlNameList.Controls.Add(Me.LblRecCnt)
        Me.PnlNameList.Controls.Add(Me.TabName)
        Me.PnlNameList.Controls.Add(Me.TabNameSub)
        Me.PnlNameList.Controls.Add(Me.GridPhone)
        Me.PnlNameList.Location = New System.Drawing.Point(6, 79)
        Me.PnlNameList.Name = "PnlNameList"
        Me.PnlNameList.Size = New System.Drawing.Size(1265, 618)
        Me.PnlNameList.TabIndex = 1034
        '
        'PnlFilter
        '
        Me.PnlFilter.BackColor = System.Drawing.Color.FloralWhite
        Me.PnlFilter.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PnlFilter.Controls.Add(Me.BtnFilterLift)
        Me.PnlFilter.Controls.Add(Me.BtnFilterDisp)
        Me.PnlFilter.Controls.Add(Me.BtnFilterClose)
        Me.PnlFilter.Controls.Add(Me.FilterTreeView)
        Me.PnlFilter.Location = New System.Drawing.Point(40, 90)
        Me.PnlFilter.Name = "PnlFilter"
        Me.PnlFilter.Size = New System.Drawing.Size(208, 266)
        Me.PnlFilter.TabIndex = 1035
        Me.PnlFilter.Visible = False
        '
        'BtnFilterLift
        '
        Me.BtnFilterLift.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnFilterLift.ForeColor = System.Drawing.Color.Black
        Me.BtnFilterLift.Location = New System.Drawing.Point(4, 3)
        Me.BtnFilterLift.Name = "BtnFilterLift"
        Me.BtnFilterLift.Size = New System.Drawing.Size(50, 30)
        Me.BtnFilterLift.TabIndex = 1036
        Me.BtnFilterLift.Text = "解除"
        Me.BtnFilterLift.UseVisualStyleBackColor = True
        '
        'BtnFilterDisp
        '
        Me.BtnFilterDisp.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnFilterDisp.ForeColor = System.Drawing.Color.Black
        Me.BtnFilterDisp.Location = New System.Drawing.Point(56, 3)
        Me.BtnFilterDisp.Name = "BtnFilterDisp"
        Me.BtnFilterDisp.Size = New System.Drawing.Size(108, 30)
        Me.BtnFilterDisp.TabIndex = 1037
        Me.BtnFilterDisp.Text = "絞込実行"
        Me.BtnFilterDisp.UseVisualStyleBackColor = True
        '
        'BtnFilterClose
        '
        Me.BtnFilterClose.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnFilterClose.ForeColor = System.Drawing.Color.Blue
        Me.BtnFilterClose.Location = New System.Drawing.Point(176, 3)
        Me.BtnFilterClose.Name = "BtnFilterClose"
        Me.BtnFilterClose.Size = New System.Drawing.Size(26, 26)
        Me.BtnFilterClose.TabIndex = 1038
        Me.BtnFilterClose.Text = "×"
        Me.BtnFilterClose.UseVisualStyleBackColor = True
        '
        'FilterTreeView
        '
        Me.FilterTreeView.BackColor = System.Drawing.Color.FloralWhite
        Me.FilterTreeView.CheckBoxes = True
        Me.FilterTreeView.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FilterTreeView.Location = New System.Drawing.Point(4, 36)
        Me.FilterTreeView.Name = "FilterTreeView"
        Me.FilterTreeView.Size = New System.Drawing.Size(197, 223)
        Me.FilterTreeView.TabIndex = 1039
        '
        'LblRecCnt
        '
        Me.LblRecCnt.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblRecCnt.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblRecCnt.Location = New System.Drawing.Point(1125, 4)
        Me.LblRecCnt.Name = "LblRecCnt"
        Me.LblRecCnt.Size = New System.Drawing.Size(138, 20)
        Me.LblRecCnt.TabIndex = 1040
        Me.LblRecCnt.Text = "0 件"
        Me.LblRecCnt.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TabName
        '
        Me.TabName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabName.Controls.Add(Me.TabPage11)
        Me.TabName.Controls.Add(Me.TabPage12)
        Me.TabName.Controls.Add(Me.TabPage13)
        Me.TabName.Controls.Add(Me.TabPage14)
        Me.TabName.Controls.Add(Me.TabPage15)
        Me.TabName.Controls.Add(Me.TabPage16)
        Me.TabName.Controls.Add(Me.TabPage17)
        Me.TabName.Controls.Add(Me.TabPage18)
        Me.TabName.Controls.Add(Me.TabPage19)
        Me.TabName.Controls.Add(Me.TabPage20)
        Me.TabName.Controls.Add(Me.TabPage21)
        Me.TabName.Controls.Add(Me.TabPage1)
        Me.TabName.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TabName.Location = New System.Drawing.Point(0, 0)
        Me.TabName.Name = "TabName"
        Me.TabName.SelectedIndex = 0
        Me.TabName.Size = New System.Drawing.Size(1120, 28)
        Me.TabName.TabIndex = 1041
        '
        'TabPage11
        '
        Me.TabPage11.Location = New System.Drawing.Point(4, 28)
        Me.TabPage11.Name = "TabPage11"
        Me.TabPage11.Size = New System.Drawing.Size(1112, 0)
        Me.TabPage11.TabIndex = 0
        Me.TabPage11.Text = "ア行"
        Me.TabPage11.UseVisualStyleBackColor = True
        '
        'TabPage12
        '
        Me.TabPage12.Location = New System.Drawing.Point(4, 28)
        Me.TabPage12.Name = "TabPage12"
        Me.TabPage12.Size = New System.Drawing.Size(1112, 0)
        Me.TabPage12.TabIndex = 1
        Me.TabPage12.Text = "カ行"
        Me.TabPage12.UseVisualStyleBackColor = True
        '
        'TabPage13
        '
        Me.TabPage13.Location = New System.Drawing.Point(4, 28)
        Me.TabPage13.Name = "TabPage13"
        Me.TabPage13.Size = New System.Drawing.Size(1112, 0)
        Me.TabPage13.TabIndex = 2
        Me.TabPage13.Text = "サ行"
        Me.TabPage13.UseVisualStyleBackColor = True
        '
        'TabPage14
        '
        Me.TabPage14.Location = New System.Drawing.Point(4, 28)
        Me.TabPage14.Name = "TabPage14"
        Me.TabPage14.Size = New System.Drawing.Size(1112, 0)
        Me.TabPage14.TabIndex = 3
        Me.TabPage14.Text = "タ行"
        Me.TabPage14.UseVisualStyleBackColor = True
        '
        'TabPage15
        '
        Me.TabPage15.Location = New System.Drawing.Point(4, 28)
        Me.TabPage15.Name = "TabPage15"
        Me.TabPage15.Size = New System.Drawing.Size(1112, 0)
        Me.TabPage15.TabIndex = 4
        Me.TabPage15.Text = "ナ行"
        Me.TabPage15.UseVisualStyleBackColor = True
        '
        'TabPage16
        '
        Me.TabPage16.Location = New System.Drawing.Point(4, 28)
        Me.TabPage16.Name = "TabPage16"
        Me.TabPage16.Size = New System.Drawing.Size(1112, 0)
        Me.TabPage16.TabIndex = 5
        Me.TabPage16.Text = "ハ行"
        Me.TabPage16.UseVisualStyleBackColor = True
        '
        'TabPage17
        '
        Me.TabPage17.Location = New System.Drawing.Point(4, 28)
        Me.TabPage17.Name = "TabPage17"
        Me.TabPage17.Size = New System.Drawing.Size(1112, 0)
        Me.TabPage17.TabIndex = 6
        Me.TabPage17.Text = "マ行"
        Me.TabPage17.UseVisualStyleBackColor = True
        '
        'TabPage18
        '
        Me.TabPage18.Location = New System.Drawing.Point(4, 28)
        Me.TabPage18.Name = "TabPage18"
        Me.TabPage18.Size = New System.Drawing.Size(1112, 0)
        Me.TabPage18.TabIndex = 7
        Me.TabPage18.Text = "ヤ行"
        Me.TabPage18.UseVisualStyleBackColor = True
        '
        'TabPage19
        '
        Me.TabPage19.Location = New System.Drawing.Point(4, 28)
        Me.TabPage19.Name = "TabPage19"
        Me.TabPage19.Size = New System.Drawing.Size(1112, 0)
        Me.TabPage19.TabIndex = 8
        Me.TabPage19.Text = "ラ行"
        Me.TabPage19.UseVisualStyleBackColor = True
        '
        'TabPage20
        '
        Me.TabPage20.Location = New System.Drawing.Point(4, 28)
        Me.TabPage20.Name = "TabPage20"
        Me.TabPage20.Size = New System.Drawing.Size(1112, 0)
        Me.TabPage20.TabIndex = 9
        Me.TabPage20.Text = "ワ行"
        Me.TabPage20.UseVisualStyleBackColor = True
        '
        'TabPage21
        '
        Me.TabPage21.Location = New System.Drawing.Point(4, 28)
        Me.TabPage21.Name = "TabPage21"
        Me.TabPage21.Size = New System.Drawing.Size(1112, 0)
        Me.TabPage21.TabIndex = 10
        Me.TabPage21.Text = "その他"
        Me.TabPage21.UseVisualStyleBackColor = True
        '
        'TabPage1
        '
        Me.TabPage1.Location = New System.Drawing.Point(4, 28)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(1112, 0)
        Me.TabPage1.TabIndex = 11
        Me.TabPage1.Text = "全表示"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'TabNameSub
        '
        Me.TabNameSub.Controls.Add(Me.TabPage31)
        Me.TabNameSub.Controls.Add(Me.TabPage32)
        Me.TabNameSub.Controls.Add(Me.TabPage33)
        Me.TabNameSub.Controls.Add(Me.TabPage34)
        Me.TabNameSub.Controls.Add(Me.TabPage35)
        Me.TabNameSub.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TabNameSub.Location = New System.Drawing.Point(0, 28)
        Me.TabNameSub.Name = "TabNameSub"
        Me.TabNameSub.SelectedIndex = 0
        Me.TabNameSub.Size = New System.Drawing.Size(400, 28)
        Me.TabNameSub.TabIndex = 1042
        Me.TabNameSub.Tag = ""
        Me.TabNameSub.Visible = False
        '
        'TabPage31
        '
        Me.TabPage31.Location = New System.Drawing.Point(4, 28)
        Me.TabPage31.Name = "TabPage31"
        Me.TabPage31.Size = New System.Drawing.Size(392, 0)
        Me.TabPage31.TabIndex = 0
        Me.TabPage31.Text = "ア"
        Me.TabPage31.UseVisualStyleBackColor = True
        '
        'TabPage32
        '
        Me.TabPage32.Location = New System.Drawing.Point(4, 28)
        Me.TabPage32.Name = "TabPage32"
        Me.TabPage32.Size = New System.Drawing.Size(392, 0)
        Me.TabPage32.TabIndex = 1
        Me.TabPage32.Text = "イ"
        Me.TabPage32.UseVisualStyleBackColor = True
        '
        'TabPage33
        '
        Me.TabPage33.Location = New System.Drawing.Point(4, 28)
        Me.TabPage33.Name = "TabPage33"
        Me.TabPage33.Size = New System.Drawing.Size(392, 0)
        Me.TabPage33.TabIndex = 2
        Me.TabPage33.Text = "ウ"
        Me.TabPage33.UseVisualStyleBackColor = True
        '
        'TabPage34
        '
        Me.TabPage34.Location = New System.Drawing.Point(4, 28)
        Me.TabPage34.Name = "TabPage34"
        Me.TabPage34.Size = New System.Drawing.Size(392, 0)
        Me.TabPage34.TabIndex = 3
        Me.TabPage34.Text = "エ"
        Me.TabPage34.UseVisualStyleBackColor = True
        '
        'TabPage35
        '
        Me.TabPage35.Location = New System.Drawing.Point(4, 28)
        Me.TabPage35.Name = "TabPage35"
        Me.TabPage35.Size = New System.Drawing.Size(392, 0)
        Me.TabPage35.TabIndex = 4
        Me.TabPage35.Text = "オ"
        Me.TabPage35.UseVisualStyleBackColor = True
        '
        'GridPhone
        '
        Me.GridPhone.AllowUserToAddRows = False
        Me.GridPhone.AllowUserToDeleteRows = False
        Me.GridPhone.AllowUserToResizeRows = False
        Me.GridPhone.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GridPhone.BackgroundColor = System.Drawing.Color.White
        Me.GridPhone.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GridPhone.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1})
        Me.GridPhone.Location = New System.Drawing.Point(0, 56)
        Me.GridPhone.Name = "GridPhone"
        Me.GridPhone.ReadOnly = True
        Me.GridPhone.RowHeadersWidth = 56
        Me.GridPhone.RowTemplate.Height = 21
        Me.GridPhone.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.GridPhone.Size = New System.Drawing.Size(1265, 562)
        Me.GridPhone.TabIndex = 1043
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "GridPhone1"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        '
        'PnlBase
        '
        Me.PnlBase.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PnlBase.BackColor = System.Drawing.Color.White
        Me.PnlBase.Controls.Add(Me.PnlLinkSet)
        Me.PnlBase.Controls.Add(Me.LblRectU)
        Me.PnlBase.Controls.Add(Me.LblRectD)
        Me.PnlBase.Controls.Add(Me.LblRectL)
        Me.PnlBase.Controls.Add(Me.LblRectR)
        Me.PnlBase.Controls.Add(Me.BtnRoot)
        Me.PnlBase.Controls.Add(Me.BtnPrint)
        Me.PnlBase.Controls.Add(Me.Cmb_DispScaling)
        Me.PnlBase.Controls.Add(Me.Cmb_DeviceChange)
        Me.PnlBase.Controls.Add(Me.PicFloor)
        Me.PnlBase.Location = New System.Drawing.Point(6, 79)
        Me.PnlBase.Name = "PnlBase"
        Me.PnlBase.Size = New System.Drawing.Size(1265, 618)
        Me.PnlBase.TabIndex = 1044
        '
        'PnlLinkSet
        '
        Me.PnlLinkSet.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PnlLinkSet.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.PnlLinkSet.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PnlLinkSet.Controls.Add(Me.LblLinkTitle)
        Me.PnlLinkSet.Controls.Add(Me.BtnLinkClose)
        Me.PnlLinkSet.Controls.Add(Me.LblLinkDivTitle)
        Me.PnlLinkSet.Controls.Add(Me.CmbLinkDiv)
        Me.PnlLinkSet.Controls.Add(Me.Label4)
        Me.PnlLinkSet.Controls.Add(Me.LblLinkPrefix)
        Me.PnlLinkSet.Controls.Add(Me.PnlLinkSet3)
        Me.PnlLinkSet.Controls.Add(Me.PnlLinkSet1)
        Me.PnlLinkSet.Controls.Add(Me.PnlLinkSet2)
        Me.PnlLinkSet.Controls.Add(Me.LblLinkSw)
        Me.PnlLinkSet.Controls.Add(Me.BtnLinkClear)
        Me.PnlLinkSet.Controls.Add(Me.BtnLinkPreview)
        Me.PnlLinkSet.Controls.Add(Me.BtnLinkOK)
        Me.PnlLinkSet.Controls.Add(Me.Label1)
        Me.PnlLinkSet.Controls.Add(Me.Label2)
        Me.PnlLinkSet.Controls.Add(Me.Label7)
        Me.PnlLinkSet.Location = New System.Drawing.Point(635, 44)
        Me.PnlLinkSet.Name = "PnlLinkSet"
        Me.PnlLinkSet.Size = New System.Drawing.Size(620, 208)
        Me.PnlLinkSet.TabIndex = 1045
        Me.PnlLinkSet.Visible = False
        '
        'LblLinkTitle
        '
        Me.LblLinkTitle.BackColor = System.Drawing.Color.SteelBlue
        Me.LblLinkTitle.Cursor = System.Windows.Forms.Cursors.SizeAll
        Me.LblLinkTitle.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblLinkTitle.ForeColor = System.Drawing.Color.White
        Me.LblLinkTitle.Location = New System.Drawing.Point(0, 0)
        Me.LblLinkTitle.Name = "LblLinkTitle"
        Me.LblLinkTitle.Size = New System.Drawing.Size(592, 24)
        Me.LblLinkTitle.TabIndex = 1046
        Me.LblLinkTitle.Text = "検索設定"
        Me.LblLinkTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BtnLinkClose
        '
        Me.BtnLinkClose.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnLinkClose.ForeColor = System.Drawing.Color.Blue
        Me.BtnLinkClose.Location = New System.Drawing.Point(593, 0)
        Me.BtnLinkClose.Name = "BtnLinkClose"
        Me.BtnLinkClose.Size = New System.Drawing.Size(24, 24)
        Me.BtnLinkClose.TabIndex = 1047
        Me.BtnLinkClose.Text = "×"
        Me.BtnLinkClose.UseVisualStyleBackColor = True
        '
        'LblLinkDivTitle
        '
        Me.LblLinkDivTitle.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblLinkDivTitle.Location = New System.Drawing.Point(4, 32)
        Me.LblLinkDivTitle.Name = "LblLinkDivTitle"
        Me.LblLinkDivTitle.Size = New System.Drawing.Size(76, 18)
        Me.LblLinkDivTitle.TabIndex = 1048
        Me.LblLinkDivTitle.Text = "検索種別"
        '
        'CmbLinkDiv
        '
        Me.CmbLinkDiv.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbLinkDiv.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CmbLinkDiv.FormattingEnabled = True
        Me.CmbLinkDiv.Location = New System.Drawing.Point(84, 29)
        Me.CmbLinkDiv.Name = "CmbLinkDiv"
        Me.CmbLinkDiv.Size = New System.Drawing.Size(220, 23)
        Me.CmbLinkDiv.TabIndex = 1049
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.Location = New System.Drawing.Point(4, 62)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(76, 18)
        Me.Label4.TabIndex = 1050
        Me.Label4.Text = "設定値"
        '
        'LblLinkPrefix
        '
        Me.LblLinkPrefix.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblLinkPrefix.ForeColor = System.Drawing.Color.Blue
        Me.LblLinkPrefix.Location = New System.Drawing.Point(4, 84)
        Me.LblLinkPrefix.Name = "LblLinkPrefix"
        Me.LblLinkPrefix.Size = New System.Drawing.Size(78, 18)
        Me.LblLinkPrefix.TabIndex = 1051
        Me.LblLinkPrefix.Text = "#Floor"
        '
        'PnlLinkSet3
        '
        Me.PnlLinkSet3.Controls.Add(Me.LblLinkCaption)
        Me.PnlLinkSet3.Controls.Add(Me.TxtLinkName)
        Me.PnlLinkSet3.Controls.Add(Me.CmbLinkPic)
        Me.PnlLinkSet3.Controls.Add(Me.ChkExactMatching2)
        Me.PnlLinkSet3.Controls.Add(Me.ChkImageConv)
        Me.PnlLinkSet3.Location = New System.Drawing.Point(84, 56)
        Me.PnlLinkSet3.Name = "PnlLinkSet3"
        Me.PnlLinkSet3.Size = New System.Drawing.Size(530, 80)
        Me.PnlLinkSet3.TabIndex = 1052
        Me.PnlLinkSet3.Visible = False
        '
        'LblLinkCaption
        '
        Me.LblLinkCaption.AutoSize = True
        Me.LblLinkCaption.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblLinkCaption.Location = New System.Drawing.Point(0, 4)
        Me.LblLinkCaption.Name = "LblLinkCaption"
        Me.LblLinkCaption.Size = New System.Drawing.Size(240, 15)
        Me.LblLinkCaption.TabIndex = 1053
        Me.LblLinkCaption.Text = "検索ワードを直接指定します（例：医事 事務）"
        '
        'TxtLinkName
        '
        Me.TxtLinkName.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TxtLinkName.Location = New System.Drawing.Point(0, 26)
        Me.TxtLinkName.Name = "TxtLinkName"
        Me.TxtLinkName.Size = New System.Drawing.Size(480, 23)
        Me.TxtLinkName.TabIndex = 1054
        '
        'CmbLinkPic
        '
        Me.CmbLinkPic.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CmbLinkPic.FormattingEnabled = True
        Me.CmbLinkPic.Location = New System.Drawing.Point(0, 26)
        Me.CmbLinkPic.Name = "CmbLinkPic"
        Me.CmbLinkPic.Size = New System.Drawing.Size(480, 23)
        Me.CmbLinkPic.TabIndex = 1055
        Me.CmbLinkPic.Visible = False
        '
        'ChkExactMatching2
        '
        Me.ChkExactMatching2.AutoSize = True
        Me.ChkExactMatching2.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ChkExactMatching2.Location = New System.Drawing.Point(0, 56)
        Me.ChkExactMatching2.Name = "ChkExactMatching2"
        Me.ChkExactMatching2.Size = New System.Drawing.Size(75, 19)
        Me.ChkExactMatching2.TabIndex = 1056
        Me.ChkExactMatching2.Text = "完全一致"
        Me.ChkExactMatching2.UseVisualStyleBackColor = True
        '
        'ChkImageConv
        '
        Me.ChkImageConv.AutoSize = True
        Me.ChkImageConv.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ChkImageConv.Location = New System.Drawing.Point(100, 56)
        Me.ChkImageConv.Name = "ChkImageConv"
        Me.ChkImageConv.Size = New System.Drawing.Size(170, 19)
        Me.ChkImageConv.TabIndex = 1057
        Me.ChkImageConv.Text = "画像に変換してフロア表示"
        Me.ChkImageConv.UseVisualStyleBackColor = True
        Me.ChkImageConv.Visible = False
        '
        'PnlLinkSet1
        '
        Me.PnlLinkSet1.Controls.Add(Me.PnlLinkSet1Building)
        Me.PnlLinkSet1.Controls.Add(Me.PnlLinkSet1Floor)
        Me.PnlLinkSet1.Controls.Add(Me.PnlLinkSet1Depart)
        Me.PnlLinkSet1.Controls.Add(Me.PnlLinkSet1Phone)
        Me.PnlLinkSet1.Location = New System.Drawing.Point(84, 56)
        Me.PnlLinkSet1.Name = "PnlLinkSet1"
        Me.PnlLinkSet1.Size = New System.Drawing.Size(530, 52)
        Me.PnlLinkSet1.TabIndex = 1058
        '
        'PnlLinkSet1Building
        '
        Me.PnlLinkSet1Building.Controls.Add(Me.Label14)
        Me.PnlLinkSet1Building.Controls.Add(Me.CmbLinkBuilding)
        Me.PnlLinkSet1Building.Location = New System.Drawing.Point(1, 0)
        Me.PnlLinkSet1Building.Name = "PnlLinkSet1Building"
        Me.PnlLinkSet1Building.Size = New System.Drawing.Size(130, 52)
        Me.PnlLinkSet1Building.TabIndex = 1059
        '
        'Label14
        '
        Me.Label14.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label14.Location = New System.Drawing.Point(2, 4)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(120, 18)
        Me.Label14.TabIndex = 1060
        Me.Label14.Text = "建屋"
        '
        'CmbLinkBuilding
        '
        Me.CmbLinkBuilding.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CmbLinkBuilding.FormattingEnabled = True
        Me.CmbLinkBuilding.Location = New System.Drawing.Point(2, 26)
        Me.CmbLinkBuilding.Name = "CmbLinkBuilding"
        Me.CmbLinkBuilding.Size = New System.Drawing.Size(124, 23)
        Me.CmbLinkBuilding.TabIndex = 1061
        '
        'PnlLinkSet1Floor
        '
        Me.PnlLinkSet1Floor.Controls.Add(Me.Label15)
        Me.PnlLinkSet1Floor.Controls.Add(Me.CmbLinkFloor)
        Me.PnlLinkSet1Floor.Location = New System.Drawing.Point(133, 0)
        Me.PnlLinkSet1Floor.Name = "PnlLinkSet1Floor"
        Me.PnlLinkSet1Floor.Size = New System.Drawing.Size(130, 52)
        Me.PnlLinkSet1Floor.TabIndex = 1062
        '
        'Label15
        '
        Me.Label15.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label15.Location = New System.Drawing.Point(2, 4)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(120, 18)
        Me.Label15.TabIndex = 1063
        Me.Label15.Text = "フロア"
        '
        'CmbLinkFloor
        '
        Me.CmbLinkFloor.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CmbLinkFloor.FormattingEnabled = True
        Me.CmbLinkFloor.Location = New System.Drawing.Point(2, 26)
        Me.CmbLinkFloor.Name = "CmbLinkFloor"
        Me.CmbLinkFloor.Size = New System.Drawing.Size(124, 23)
        Me.CmbLinkFloor.TabIndex = 1064
        '
        'PnlLinkSet1Depart
        '
        Me.PnlLinkSet1Depart.Controls.Add(Me.Label3)
        Me.PnlLinkSet1Depart.Controls.Add(Me.CmbLinkDepart)
        Me.PnlLinkSet1Depart.Location = New System.Drawing.Point(265, 0)
        Me.PnlLinkSet1Depart.Name = "PnlLinkSet1Depart"
        Me.PnlLinkSet1Depart.Size = New System.Drawing.Size(130, 52)
        Me.PnlLinkSet1Depart.TabIndex = 1065
        Me.PnlLinkSet1Depart.Visible = False
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.Location = New System.Drawing.Point(2, 4)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(120, 18)
        Me.Label3.TabIndex = 1066
        Me.Label3.Text = "部署"
        '
        'CmbLinkDepart
        '
        Me.CmbLinkDepart.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CmbLinkDepart.FormattingEnabled = True
        Me.CmbLinkDepart.Location = New System.Drawing.Point(2, 26)
        Me.CmbLinkDepart.Name = "CmbLinkDepart"
        Me.CmbLinkDepart.Size = New System.Drawing.Size(124, 23)
        Me.CmbLinkDepart.TabIndex = 1067
        '
        'PnlLinkSet1Phone
        '
        Me.PnlLinkSet1Phone.Controls.Add(Me.Label5)
        Me.PnlLinkSet1Phone.Controls.Add(Me.CmbLinkPhone)
        Me.PnlLinkSet1Phone.Location = New System.Drawing.Point(397, 0)
        Me.PnlLinkSet1Phone.Name = "PnlLinkSet1Phone"
        Me.PnlLinkSet1Phone.Size = New System.Drawing.Size(130, 52)
        Me.PnlLinkSet1Phone.TabIndex = 1068
        Me.PnlLinkSet1Phone.Visible = False
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label5.Location = New System.Drawing.Point(2, 4)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(120, 18)
        Me.Label5.TabIndex = 1069
        Me.Label5.Text = "電話種別"
        '
        'CmbLinkPhone
        '
        Me.CmbLinkPhone.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CmbLinkPhone.FormattingEnabled = True
        Me.CmbLinkPhone.Location = New System.Drawing.Point(2, 26)
        Me.CmbLinkPhone.Name = "CmbLinkPhone"
        Me.CmbLinkPhone.Size = New System.Drawing.Size(124, 23)
        Me.CmbLinkPhone.TabIndex = 1070
        '
        'PnlLinkSet2
        '
        Me.PnlLinkSet2.Controls.Add(Me.LblSearchCharTitle)
        Me.PnlLinkSet2.Controls.Add(Me.ChkExactMatching)
        Me.PnlLinkSet2.Controls.Add(Me.Label12)
        Me.PnlLinkSet2.Controls.Add(Me.TxtLinkS1)
        Me.PnlLinkSet2.Controls.Add(Me.Label8)
        Me.PnlLinkSet2.Controls.Add(Me.TxtLinkS2)
        Me.PnlLinkSet2.Controls.Add(Me.Label9)
        Me.PnlLinkSet2.Controls.Add(Me.TxtLinkS3)
        Me.PnlLinkSet2.Controls.Add(Me.Label11)
        Me.PnlLinkSet2.Controls.Add(Me.TxtLinkS4)
        Me.PnlLinkSet2.Controls.Add(Me.Label10)
        Me.PnlLinkSet2.Controls.Add(Me.TxtLinkS5)
        Me.PnlLinkSet2.Location = New System.Drawing.Point(84, 110)
        Me.PnlLinkSet2.Name = "PnlLinkSet2"
        Me.PnlLinkSet2.Size = New System.Drawing.Size(530, 56)
        Me.PnlLinkSet2.TabIndex = 1071
        '
        'LblSearchCharTitle
        '
        Me.LblSearchCharTitle.AutoSize = True
        Me.LblSearchCharTitle.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblSearchCharTitle.Location = New System.Drawing.Point(0, 4)
        Me.LblSearchCharTitle.Name = "LblSearchCharTitle"
        Me.LblSearchCharTitle.Size = New System.Drawing.Size(120, 15)
        Me.LblSearchCharTitle.TabIndex = 1072
        Me.LblSearchCharTitle.Text = "検索文字（１～５）"
        '
        'ChkExactMatching
        '
        Me.ChkExactMatching.AutoSize = True
        Me.ChkExactMatching.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ChkExactMatching.Location = New System.Drawing.Point(400, 2)
        Me.ChkExactMatching.Name = "ChkExactMatching"
        Me.ChkExactMatching.Size = New System.Drawing.Size(75, 19)
        Me.ChkExactMatching.TabIndex = 1073
        Me.ChkExactMatching.Text = "完全一致"
        Me.ChkExactMatching.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label12.Location = New System.Drawing.Point(0, 29)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(14, 18)
        Me.Label12.TabIndex = 1074
        Me.Label12.Text = "1"
        '
        'TxtLinkS1
        '
        Me.TxtLinkS1.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TxtLinkS1.Location = New System.Drawing.Point(14, 26)
        Me.TxtLinkS1.Name = "TxtLinkS1"
        Me.TxtLinkS1.Size = New System.Drawing.Size(86, 23)
        Me.TxtLinkS1.TabIndex = 1075
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label8.Location = New System.Drawing.Point(104, 29)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(14, 18)
        Me.Label8.TabIndex = 1076
        Me.Label8.Text = "2"
        '
        'TxtLinkS2
        '
        Me.TxtLinkS2.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TxtLinkS2.Location = New System.Drawing.Point(118, 26)
        Me.TxtLinkS2.Name = "TxtLinkS2"
        Me.TxtLinkS2.Size = New System.Drawing.Size(86, 23)
        Me.TxtLinkS2.TabIndex = 1077
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label9.Location = New System.Drawing.Point(208, 29)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(14, 18)
        Me.Label9.TabIndex = 1078
        Me.Label9.Text = "3"
        '
        'TxtLinkS3
        '
        Me.TxtLinkS3.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TxtLinkS3.Location = New System.Drawing.Point(222, 26)
        Me.TxtLinkS3.Name = "TxtLinkS3"
        Me.TxtLinkS3.Size = New System.Drawing.Size(86, 23)
        Me.TxtLinkS3.TabIndex = 1079
        '
        'Label11
        '
        Me.Label11.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label11.Location = New System.Drawing.Point(312, 29)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(14, 18)
        Me.Label11.TabIndex = 1080
        Me.Label11.Text = "4"
        '
        'TxtLinkS4
        '
        Me.TxtLinkS4.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TxtLinkS4.Location = New System.Drawing.Point(326, 26)
        Me.TxtLinkS4.Name = "TxtLinkS4"
        Me.TxtLinkS4.Size = New System.Drawing.Size(86, 23)
        Me.TxtLinkS4.TabIndex = 1081
        '
        'Label10
        '
        Me.Label10.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label10.Location = New System.Drawing.Point(416, 29)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(14, 18)
        Me.Label10.TabIndex = 1082
        Me.Label10.Text = "5"
        '
        'TxtLinkS5
        '
        Me.TxtLinkS5.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TxtLinkS5.Location = New System.Drawing.Point(430, 26)
        Me.TxtLinkS5.Name = "TxtLinkS5"
        Me.TxtLinkS5.Size = New System.Drawing.Size(86, 23)
        Me.TxtLinkS5.TabIndex = 1083
        '
        'LblLinkSw
        '
        Me.LblLinkSw.Cursor = System.Windows.Forms.Cursors.Hand
        Me.LblLinkSw.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblLinkSw.ForeColor = System.Drawing.Color.Blue
        Me.LblLinkSw.Location = New System.Drawing.Point(4, 178)
        Me.LblLinkSw.Name = "LblLinkSw"
        Me.LblLinkSw.Size = New System.Drawing.Size(76, 18)
        Me.LblLinkSw.TabIndex = 1084
        Me.LblLinkSw.Text = "入力切替"
        '
        'BtnLinkClear
        '
        Me.BtnLinkClear.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnLinkClear.ForeColor = System.Drawing.Color.Black
        Me.BtnLinkClear.Location = New System.Drawing.Point(340, 170)
        Me.BtnLinkClear.Name = "BtnLinkClear"
        Me.BtnLinkClear.Size = New System.Drawing.Size(80, 30)
        Me.BtnLinkClear.TabIndex = 1085
        Me.BtnLinkClear.Text = "クリア"
        Me.BtnLinkClear.UseVisualStyleBackColor = True
        '
        'BtnLinkPreview
        '
        Me.BtnLinkPreview.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnLinkPreview.ForeColor = System.Drawing.Color.Black
        Me.BtnLinkPreview.Location = New System.Drawing.Point(426, 170)
        Me.BtnLinkPreview.Name = "BtnLinkPreview"
        Me.BtnLinkPreview.Size = New System.Drawing.Size(90, 30)
        Me.BtnLinkPreview.TabIndex = 1086
        Me.BtnLinkPreview.Text = "確認"
        Me.BtnLinkPreview.UseVisualStyleBackColor = True
        '
        'BtnLinkOK
        '
        Me.BtnLinkOK.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnLinkOK.ForeColor = System.Drawing.Color.Black
        Me.BtnLinkOK.Location = New System.Drawing.Point(522, 170)
        Me.BtnLinkOK.Name = "BtnLinkOK"
        Me.BtnLinkOK.Size = New System.Drawing.Size(90, 30)
        Me.BtnLinkOK.TabIndex = 1087
        Me.BtnLinkOK.Text = "登録"
        Me.BtnLinkOK.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(4, 140)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(0, 12)
        Me.Label1.TabIndex = 1088
        Me.Label1.Text = ""
        Me.Label1.Visible = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(4, 140)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(0, 12)
        Me.Label2.TabIndex = 1089
        Me.Label2.Text = ""
        Me.Label2.Visible = False
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label7.Location = New System.Drawing.Point(4, 140)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(0, 12)
        Me.Label7.TabIndex = 1090
        Me.Label7.Text = ""
        Me.Label7.Visible = False
        '
        'LblRectU
        '
        Me.LblRectU.BackColor = System.Drawing.Color.Red
        Me.LblRectU.Location = New System.Drawing.Point(0, 0)
        Me.LblRectU.Name = "LblRectU"
        Me.LblRectU.Size = New System.Drawing.Size(10, 2)
        Me.LblRectU.TabIndex = 1091
        Me.LblRectU.Visible = False
        '
        'LblRectD
        '
        Me.LblRectD.BackColor = System.Drawing.Color.Red
        Me.LblRectD.Location = New System.Drawing.Point(0, 0)
        Me.LblRectD.Name = "LblRectD"
        Me.LblRectD.Size = New System.Drawing.Size(10, 2)
        Me.LblRectD.TabIndex = 1092
        Me.LblRectD.Visible = False
        '
        'LblRectL
        '
        Me.LblRectL.BackColor = System.Drawing.Color.Red
        Me.LblRectL.Location = New System.Drawing.Point(0, 0)
        Me.LblRectL.Name = "LblRectL"
        Me.LblRectL.Size = New System.Drawing.Size(2, 10)
        Me.LblRectL.TabIndex = 1093
        Me.LblRectL.Visible = False
        '
        'LblRectR
        '
        Me.LblRectR.BackColor = System.Drawing.Color.Red
        Me.LblRectR.Location = New System.Drawing.Point(0, 0)
        Me.LblRectR.Name = "LblRectR"
        Me.LblRectR.Size = New System.Drawing.Size(2, 10)
        Me.LblRectR.TabIndex = 1094
        Me.LblRectR.Visible = False
        '
        'BtnRoot
        '
        Me.BtnRoot.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnRoot.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnRoot.ForeColor = System.Drawing.Color.Black
        Me.BtnRoot.Location = New System.Drawing.Point(1165, 4)
        Me.BtnRoot.Name = "BtnRoot"
        Me.BtnRoot.Size = New System.Drawing.Size(90, 30)
        Me.BtnRoot.TabIndex = 1095
        Me.BtnRoot.Text = "全体図"
        Me.BtnRoot.UseVisualStyleBackColor = True
        '
        'BtnPrint
        '
        Me.BtnPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnPrint.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnPrint.ForeColor = System.Drawing.Color.Black
        Me.BtnPrint.Location = New System.Drawing.Point(1071, 4)
        Me.BtnPrint.Name = "BtnPrint"
        Me.BtnPrint.Size = New System.Drawing.Size(90, 30)
        Me.BtnPrint.TabIndex = 1096
        Me.BtnPrint.Text = "印刷"
        Me.BtnPrint.UseVisualStyleBackColor = True
        '
        'Cmb_DispScaling
        '
        Me.Cmb_DispScaling.BackColor = System.Drawing.Color.LightGray
        Me.Cmb_DispScaling.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Cmb_DispScaling.FormattingEnabled = True
        Me.Cmb_DispScaling.Location = New System.Drawing.Point(4, 4)
        Me.Cmb_DispScaling.Name = "Cmb_DispScaling"
        Me.Cmb_DispScaling.Size = New System.Drawing.Size(80, 23)
        Me.Cmb_DispScaling.TabIndex = 1097
        Me.Cmb_DispScaling.Text = "100%"
        '
        'Cmb_DeviceChange
        '
        Me.Cmb_DeviceChange.BackColor = System.Drawing.Color.LightGray
        Me.Cmb_DeviceChange.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Cmb_DeviceChange.FormattingEnabled = True
        Me.Cmb_DeviceChange.Location = New System.Drawing.Point(88, 4)
        Me.Cmb_DeviceChange.Name = "Cmb_DeviceChange"
        Me.Cmb_DeviceChange.Size = New System.Drawing.Size(110, 23)
        Me.Cmb_DeviceChange.TabIndex = 1098
        '
        'PicFloor
        '
        Me.PicFloor.BackColor = System.Drawing.Color.White
        Me.PicFloor.Controls.Add(Me.PicHilightBorder)
        Me.PicFloor.Location = New System.Drawing.Point(2, 2)
        Me.PicFloor.Name = "PicFloor"
        Me.PicFloor.Size = New System.Drawing.Size(1261, 614)
        Me.PicFloor.TabIndex = 1099
        Me.PicFloor.TabStop = False
        '
        'PicHilightBorder
        '
        Me.PicHilightBorder.BackColor = System.Drawing.Color.Orange
        Me.PicHilightBorder.Location = New System.Drawing.Point(0, 0)
        Me.PicHilightBorder.Name = "PicHilightBorder"
        Me.PicHilightBorder.Size = New System.Drawing.Size(44, 44)
        Me.PicHilightBorder.TabIndex = 1100
        Me.PicHilightBorder.TabStop = False
        Me.PicHilightBorder.Visible = False
        '
        'MenuPhone
        '
        Me.MenuPhone.Name = "MenuPhone"
        Me.MenuPhone.Size = New System.Drawing.Size(61, 4)
        '
        'PhoneKeySearch
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(1277, 703)
        Me.Controls.Add(Me.LblUser)
        Me.Controls.Add(Me.TxtSearch)
        Me.Controls.Add(Me.ChkSearchAnd)
        Me.Controls.Add(Me.BtnSearch)
        Me.Controls.Add(Me.BtnPersonal)
        Me.Controls.Add(Me.BtnSpecial)
        Me.Controls.Add(Me.PnlButton)
        Me.Controls.Add(Me.PnlSysMenu)
        Me.Controls.Add(Me.BtnFloor)
        Me.Controls.Add(Me.BtnChangeDisp)
        Me.Controls.Add(Me.BtnExcelOutput)
        Me.Controls.Add(Me.PnlButton2)
        Me.Controls.Add(Me.BtnOrder)
        Me.Controls.Add(Me.BtnOrderGet)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.PnlMenu)
        Me.Controls.Add(Me.PicPrintTmp)
        Me.Controls.Add(Me.Lbl_ver)
        Me.Controls.Add(Me.PnlNameList)
        Me.Controls.Add(Me.PnlBase)
        Me.Name = "PhoneKeySearch"
        Me.Text = "PhoneKeySearch"
        Me.PnlButton.ResumeLayout(False)
        Me.PnlButton.PerformLayout()
        Me.PnlSysMenu.ResumeLayout(False)
        Me.PnlButton2.ResumeLayout(False)
        CType(Me.PicPrintTmp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PnlNameList.ResumeLayout(False)
        Me.PnlFilter.ResumeLayout(False)
        Me.TabName.ResumeLayout(False)
        Me.TabNameSub.ResumeLayout(False)
        CType(Me.GridPhone, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PnlBase.ResumeLayout(False)
        Me.PnlLinkSet.ResumeLayout(False)
        Me.PnlLinkSet.PerformLayout()
        Me.PnlLinkSet3.ResumeLayout(False)
        Me.PnlLinkSet3.PerformLayout()
        Me.PnlLinkSet1.ResumeLayout(False)
        Me.PnlLinkSet1Building.ResumeLayout(False)
        Me.PnlLinkSet1Floor.ResumeLayout(False)
        Me.PnlLinkSet1Depart.ResumeLayout(False)
        Me.PnlLinkSet1Phone.ResumeLayout(False)
        Me.PnlLinkSet2.ResumeLayout(False)
        Me.PnlLinkSet2.PerformLayout()
        CType(Me.PicFloor, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicHilightBorder, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
