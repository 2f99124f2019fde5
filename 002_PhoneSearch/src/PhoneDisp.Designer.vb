<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PhoneDisp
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
        Me.GridPhone = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Cmb_DispScaling = New System.Windows.Forms.ComboBox()
        Me.TabMain = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.PnlFilter = New System.Windows.Forms.Panel()
        Me.BtnFilterLift = New System.Windows.Forms.Button()
        Me.BtnFilterDisp = New System.Windows.Forms.Button()
        Me.FilterTreeView = New System.Windows.Forms.TreeView()
        Me.BtnFilterClose = New System.Windows.Forms.Button()
        Me.LblCount = New System.Windows.Forms.Label()
        Me.MenuPhone = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.PnlButton = New System.Windows.Forms.Panel()
        Me.LblAllOccupation = New System.Windows.Forms.Label()
        Me.ChkAllOccupation = New System.Windows.Forms.CheckBox()
        Me.ChkOfficework = New System.Windows.Forms.CheckBox()
        Me.ChkComedical = New System.Windows.Forms.CheckBox()
        Me.ChkNurse = New System.Windows.Forms.CheckBox()
        Me.ChkDoctor = New System.Windows.Forms.CheckBox()
        Me.BtnOfficework = New System.Windows.Forms.Button()
        Me.BtnDoctor = New System.Windows.Forms.Button()
        Me.BtnComedical = New System.Windows.Forms.Button()
        Me.BtnNurse = New System.Windows.Forms.Button()
        Me.ToolTipBtn = New System.Windows.Forms.ToolTip(Me.components)
        Me.BtnRedisp = New System.Windows.Forms.Button()
        Me.BtnExcelOutput = New System.Windows.Forms.Button()
        CType(Me.GridPhone, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabMain.SuspendLayout()
        Me.PnlFilter.SuspendLayout()
        Me.PnlButton.SuspendLayout()
        Me.SuspendLayout()
        '
        'GridPhone
        '
        Me.GridPhone.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GridPhone.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1})
        Me.GridPhone.Location = New System.Drawing.Point(3, 53)
        Me.GridPhone.Margin = New System.Windows.Forms.Padding(4)
        Me.GridPhone.Name = "GridPhone"
        Me.GridPhone.ReadOnly = True
        Me.GridPhone.RowTemplate.Height = 21
        Me.GridPhone.Size = New System.Drawing.Size(778, 472)
        Me.GridPhone.TabIndex = 1001
        Me.GridPhone.TabStop = False
        '
        'Column1
        '
        Me.Column1.HeaderText = "GridPhone1"
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        '
        'Cmb_DispScaling
        '
        Me.Cmb_DispScaling.BackColor = System.Drawing.Color.LightGray
        Me.Cmb_DispScaling.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Cmb_DispScaling.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Cmb_DispScaling.FormattingEnabled = True
        Me.Cmb_DispScaling.Location = New System.Drawing.Point(-1, -1)
        Me.Cmb_DispScaling.Name = "Cmb_DispScaling"
        Me.Cmb_DispScaling.Size = New System.Drawing.Size(80, 25)
        Me.Cmb_DispScaling.TabIndex = 1018
        Me.Cmb_DispScaling.Text = "100%"
        '
        'TabMain
        '
        Me.TabMain.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabMain.Controls.Add(Me.TabPage1)
        Me.TabMain.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TabMain.Location = New System.Drawing.Point(1, 30)
        Me.TabMain.Name = "TabMain"
        Me.TabMain.SelectedIndex = 0
        Me.TabMain.Size = New System.Drawing.Size(692, 24)
        Me.TabMain.TabIndex = 1019
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage1.Location = New System.Drawing.Point(4, 23)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(684, 0)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "TabPage1"
        '
        'PnlFilter
        '
        Me.PnlFilter.BackColor = System.Drawing.Color.FloralWhite
        Me.PnlFilter.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PnlFilter.Controls.Add(Me.BtnFilterLift)
        Me.PnlFilter.Controls.Add(Me.BtnFilterDisp)
        Me.PnlFilter.Controls.Add(Me.FilterTreeView)
        Me.PnlFilter.Controls.Add(Me.BtnFilterClose)
        Me.PnlFilter.Location = New System.Drawing.Point(39, 190)
        Me.PnlFilter.Name = "PnlFilter"
        Me.PnlFilter.Size = New System.Drawing.Size(208, 266)
        Me.PnlFilter.TabIndex = 1045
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
        'LblCount
        '
        Me.LblCount.AutoSize = True
        Me.LblCount.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblCount.Location = New System.Drawing.Point(85, 10)
        Me.LblCount.Name = "LblCount"
        Me.LblCount.Size = New System.Drawing.Size(20, 13)
        Me.LblCount.TabIndex = 1020
        Me.LblCount.Text = "件"
        '
        'MenuPhone
        '
        Me.MenuPhone.Name = "MenuPhone"
        Me.MenuPhone.Size = New System.Drawing.Size(61, 4)
        '
        'PnlButton
        '
        Me.PnlButton.Controls.Add(Me.LblAllOccupation)
        Me.PnlButton.Controls.Add(Me.ChkAllOccupation)
        Me.PnlButton.Controls.Add(Me.ChkOfficework)
        Me.PnlButton.Controls.Add(Me.ChkComedical)
        Me.PnlButton.Controls.Add(Me.ChkNurse)
        Me.PnlButton.Controls.Add(Me.ChkDoctor)
        Me.PnlButton.Controls.Add(Me.BtnOfficework)
        Me.PnlButton.Controls.Add(Me.BtnDoctor)
        Me.PnlButton.Controls.Add(Me.BtnComedical)
        Me.PnlButton.Controls.Add(Me.BtnNurse)
        Me.PnlButton.Location = New System.Drawing.Point(217, -1)
        Me.PnlButton.Name = "PnlButton"
        Me.PnlButton.Size = New System.Drawing.Size(280, 48)
        Me.PnlButton.TabIndex = 1048
        '
        'LblAllOccupation
        '
        Me.LblAllOccupation.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.LblAllOccupation.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblAllOccupation.ForeColor = System.Drawing.Color.Blue
        Me.LblAllOccupation.Location = New System.Drawing.Point(4, 21)
        Me.LblAllOccupation.Name = "LblAllOccupation"
        Me.LblAllOccupation.Size = New System.Drawing.Size(38, 23)
        Me.LblAllOccupation.TabIndex = 1052
        Me.LblAllOccupation.Text = "職種"
        Me.LblAllOccupation.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'ChkAllOccupation
        '
        Me.ChkAllOccupation.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ChkAllOccupation.Checked = True
        Me.ChkAllOccupation.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkAllOccupation.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ChkAllOccupation.ForeColor = System.Drawing.Color.Blue
        Me.ChkAllOccupation.Location = New System.Drawing.Point(4, 3)
        Me.ChkAllOccupation.Name = "ChkAllOccupation"
        Me.ChkAllOccupation.Size = New System.Drawing.Size(38, 18)
        Me.ChkAllOccupation.TabIndex = 1051
        Me.ChkAllOccupation.Text = "全"
        Me.ChkAllOccupation.UseVisualStyleBackColor = False
        '
        'ChkOfficework
        '
        Me.ChkOfficework.AutoSize = True
        Me.ChkOfficework.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ChkOfficework.Location = New System.Drawing.Point(219, 5)
        Me.ChkOfficework.Name = "ChkOfficework"
        Me.ChkOfficework.Size = New System.Drawing.Size(15, 14)
        Me.ChkOfficework.TabIndex = 1046
        Me.ChkOfficework.UseVisualStyleBackColor = False
        '
        'ChkComedical
        '
        Me.ChkComedical.AutoSize = True
        Me.ChkComedical.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ChkComedical.Location = New System.Drawing.Point(161, 5)
        Me.ChkComedical.Name = "ChkComedical"
        Me.ChkComedical.Size = New System.Drawing.Size(15, 14)
        Me.ChkComedical.TabIndex = 1045
        Me.ChkComedical.UseVisualStyleBackColor = False
        '
        'ChkNurse
        '
        Me.ChkNurse.AutoSize = True
        Me.ChkNurse.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ChkNurse.Location = New System.Drawing.Point(103, 5)
        Me.ChkNurse.Name = "ChkNurse"
        Me.ChkNurse.Size = New System.Drawing.Size(15, 14)
        Me.ChkNurse.TabIndex = 1044
        Me.ChkNurse.UseVisualStyleBackColor = False
        '
        'ChkDoctor
        '
        Me.ChkDoctor.AutoSize = True
        Me.ChkDoctor.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ChkDoctor.Location = New System.Drawing.Point(45, 5)
        Me.ChkDoctor.Name = "ChkDoctor"
        Me.ChkDoctor.Size = New System.Drawing.Size(15, 14)
        Me.ChkDoctor.TabIndex = 1043
        Me.ChkDoctor.UseVisualStyleBackColor = False
        '
        'BtnOfficework
        '
        Me.BtnOfficework.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BtnOfficework.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnOfficework.ForeColor = System.Drawing.Color.Blue
        Me.BtnOfficework.Location = New System.Drawing.Point(217, 2)
        Me.BtnOfficework.Name = "BtnOfficework"
        Me.BtnOfficework.Size = New System.Drawing.Size(58, 43)
        Me.BtnOfficework.TabIndex = 1037
        Me.BtnOfficework.Text = "事務"
        Me.BtnOfficework.UseVisualStyleBackColor = False
        '
        'BtnDoctor
        '
        Me.BtnDoctor.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BtnDoctor.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnDoctor.ForeColor = System.Drawing.Color.Blue
        Me.BtnDoctor.Location = New System.Drawing.Point(43, 2)
        Me.BtnDoctor.Name = "BtnDoctor"
        Me.BtnDoctor.Size = New System.Drawing.Size(58, 43)
        Me.BtnDoctor.TabIndex = 1034
        Me.BtnDoctor.Text = "医師"
        Me.BtnDoctor.UseVisualStyleBackColor = False
        '
        'BtnComedical
        '
        Me.BtnComedical.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BtnComedical.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnComedical.ForeColor = System.Drawing.Color.Blue
        Me.BtnComedical.Location = New System.Drawing.Point(159, 2)
        Me.BtnComedical.Name = "BtnComedical"
        Me.BtnComedical.Size = New System.Drawing.Size(58, 43)
        Me.BtnComedical.TabIndex = 1036
        Me.BtnComedical.Text = "コメデカル"
        Me.BtnComedical.UseVisualStyleBackColor = False
        '
        'BtnNurse
        '
        Me.BtnNurse.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BtnNurse.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnNurse.ForeColor = System.Drawing.Color.Blue
        Me.BtnNurse.Location = New System.Drawing.Point(101, 2)
        Me.BtnNurse.Name = "BtnNurse"
        Me.BtnNurse.Size = New System.Drawing.Size(58, 43)
        Me.BtnNurse.TabIndex = 1035
        Me.BtnNurse.Text = "看護師"
        Me.BtnNurse.UseVisualStyleBackColor = False
        '
        'BtnRedisp
        '
        Me.BtnRedisp.BackColor = System.Drawing.SystemColors.Control
        Me.BtnRedisp.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnRedisp.ForeColor = System.Drawing.Color.Black
        Me.BtnRedisp.Location = New System.Drawing.Point(542, 4)
        Me.BtnRedisp.Name = "BtnRedisp"
        Me.BtnRedisp.Size = New System.Drawing.Size(64, 29)
        Me.BtnRedisp.TabIndex = 1049
        Me.BtnRedisp.Text = "再表示"
        Me.BtnRedisp.UseVisualStyleBackColor = False
        Me.BtnRedisp.Visible = False
        '
        'BtnExcelOutput
        '
        Me.BtnExcelOutput.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnExcelOutput.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.BtnExcelOutput.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnExcelOutput.ForeColor = System.Drawing.Color.Blue
        Me.BtnExcelOutput.Location = New System.Drawing.Point(700, 0)
        Me.BtnExcelOutput.Name = "BtnExcelOutput"
        Me.BtnExcelOutput.Size = New System.Drawing.Size(72, 50)
        Me.BtnExcelOutput.TabIndex = 1051
        Me.BtnExcelOutput.Text = "Excel出力"
        Me.BtnExcelOutput.UseVisualStyleBackColor = False
        '
        'PhoneDisp
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 528)
        Me.Controls.Add(Me.PnlFilter)
        Me.Controls.Add(Me.GridPhone)
        Me.Controls.Add(Me.BtnExcelOutput)
        Me.Controls.Add(Me.BtnRedisp)
        Me.Controls.Add(Me.PnlButton)
        Me.Controls.Add(Me.LblCount)
        Me.Controls.Add(Me.TabMain)
        Me.Controls.Add(Me.Cmb_DispScaling)
        Me.Name = "PhoneDisp"
        Me.Text = "Form1"
        CType(Me.GridPhone, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabMain.ResumeLayout(False)
        Me.PnlFilter.ResumeLayout(False)
        Me.PnlButton.ResumeLayout(False)
        Me.PnlButton.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GridPhone As System.Windows.Forms.DataGridView
    Friend WithEvents Cmb_DispScaling As System.Windows.Forms.ComboBox
    Friend WithEvents TabMain As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents Column1 As DataGridViewTextBoxColumn
    Friend WithEvents LblCount As System.Windows.Forms.Label
    Friend WithEvents MenuPhone As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents PnlButton As Panel
    Friend WithEvents ChkOfficework As CheckBox
    Friend WithEvents ChkComedical As CheckBox
    Friend WithEvents ChkNurse As CheckBox
    Friend WithEvents ChkDoctor As CheckBox
    Friend WithEvents BtnOfficework As Button
    Friend WithEvents BtnDoctor As Button
    Friend WithEvents BtnComedical As Button
    Friend WithEvents BtnNurse As Button
    Friend WithEvents ToolTipBtn As ToolTip
    Friend WithEvents LblAllOccupation As Label
    Friend WithEvents ChkAllOccupation As CheckBox
    Friend WithEvents BtnRedisp As Button
    Friend WithEvents BtnExcelOutput As Button
    Friend WithEvents PnlFilter As Panel
    Friend WithEvents BtnFilterLift As Button
    Friend WithEvents BtnFilterDisp As Button
    Friend WithEvents FilterTreeView As TreeView
    Friend WithEvents BtnFilterClose As Button

    Private HiKg As String
    Private HiKan As String
    Private cnn As ADODB.Connection
    Private lstrSQL As String
    Private Const MAX_TabCount As Integer = 99
    Private MeisaiGrid_RowHeight As Integer
    Private MeisaiGrid_FontName As String
    Private MeisaiGrid_FontSize As Decimal
    Private MeisaiCol_Arrangement() As Integer
    Private MeisaiGrid_USBnumber As String
    Private Form_MinHeight As Integer
    Private Form_MinWidth As Integer
    Private PhoneTabName As String
    Private PhoneName() As PhoneName_Type
    Private PhoneName_Cnt As Integer
    Private PhoneCols As Integer
    Private PhoneRec() As DevClassLib.ClassPhone.Type_Phone
    Private PhoneRec_Cnt As Integer
    Private PhoneRecMulti() As DevClassLib.ClassPhone.Type_Phone
    Private PhoneRecMulti_Cnt As Integer
    Private PhoneKeySearchConfig As DevClassLib.ClassConfig.TYPE_Config
    Private PhoneDispConfig As DevClassLib.ClassConfig.TYPE_Config
    Private PhoneNameConfig() As DevClassLib.ClassConfig.TYPE_Config
    Private PersonalTabName() As String
    Private PersonalTabName_Cnt As Integer
    Private SpecialTabName() As String
    Private SpecialTabName_Cnt As Integer
    Private Color_Back1 As Color
    Private Color_Back2 As Color
    Private PersonalList() As PersonalList_Type
    Private PersonalList_Cnt As Integer
    Private SpecialList() As PersonalList_Type
    Private SpecialList_Cnt As Integer
    Private Const COL_RecIdx As Integer = 0
    Private Const COL_MultiRecIdx As Integer = 1
    Private Const COL_HeadCnt As Integer = 0
    Private R_SearchText() As String
    Private R_SearchFloorTbl() As String
    Private FilterCol As Integer
    Private TreeViewItems() As String
    Private TreeViewCnt As Integer
    Private ColOccupation As Integer
    Private Const TV_AllSelect As String = "（すべて選択）"
    Private Const TV_Space As String = "（空白）"
    Private FilterColumn() As FilterColumn_Type
End Class
