Imports DevClassLib

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PhoneIconSearch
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
        Panel_Input = New Panel()
        TextDir = New TextBox()
        Panel_List = New Panel()
        TabControl1 = New TabControl()
        TabPage1 = New TabPage()
        GridView1 = New DataGridView()
        LblMsg = New Label()
        Panel_Input.SuspendLayout()
        Panel_List.SuspendLayout()
        TabControl1.SuspendLayout()
        CType(GridView1, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' Panel_Input
        ' 
        Panel_Input.Controls.Add(TextDir)
        Panel_Input.Location = New Point(0, 1)
        Panel_Input.Name = "Panel_Input"
        Panel_Input.Size = New Size(242, 42)
        Panel_Input.TabIndex = 1052
        ' 
        ' TextDir
        ' 
        TextDir.Location = New Point(9, 8)
        TextDir.Name = "TextDir"
        TextDir.Size = New Size(225, 19)
        TextDir.TabIndex = 1024
        ' 
        ' Panel_List
        ' 
        Panel_List.BackColor = SystemColors.Control
        Panel_List.Controls.Add(TabControl1)
        Panel_List.Controls.Add(GridView1)
        Panel_List.Location = New Point(0, 49)
        Panel_List.Name = "Panel_List"
        Panel_List.Size = New Size(646, 530)
        Panel_List.TabIndex = 1053
        ' 
        ' TabControl1
        ' 
        TabControl1.Controls.Add(TabPage1)
        TabControl1.Location = New Point(10, 15)
        TabControl1.Name = "TabControl1"
        TabControl1.SelectedIndex = 0
        TabControl1.Size = New Size(180, 25)
        TabControl1.TabIndex = 1036
        ' 
        ' TabPage1
        ' 
        TabPage1.BackColor = SystemColors.Control
        TabPage1.Location = New Point(4, 22)
        TabPage1.Name = "TabPage1"
        TabPage1.Padding = New Padding(3)
        TabPage1.Size = New Size(172, 0)
        TabPage1.TabIndex = 0
        TabPage1.Text = "TabPage1"
        ' 
        ' GridView1
        ' 
        GridView1.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        GridView1.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        GridView1.EditMode = DataGridViewEditMode.EditOnKeystroke
        GridView1.GridColor = SystemColors.ControlLight
        GridView1.Location = New Point(11, 57)
        GridView1.Margin = New Padding(4)
        GridView1.Name = "GridView1"
        GridView1.RowTemplate.Height = 21
        GridView1.Size = New Size(625, 292)
        GridView1.TabIndex = 1035
        GridView1.TabStop = False
        ' 
        ' LblMsg
        ' 
        LblMsg.AutoSize = True
        LblMsg.Location = New Point(248, 9)
        LblMsg.Name = "LblMsg"
        LblMsg.Size = New Size(41, 12)
        LblMsg.TabIndex = 1054
        LblMsg.Text = "LblMsg"
        ' 
        ' PhoneIconSearch
        ' 
        AutoScaleDimensions = New SizeF(6F, 12F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(647, 591)
        Controls.Add(LblMsg)
        Controls.Add(Panel_List)
        Controls.Add(Panel_Input)
        Name = "PhoneIconSearch"
        Text = "Form1"
        Panel_Input.ResumeLayout(False)
        Panel_Input.PerformLayout()
        Panel_List.ResumeLayout(False)
        TabControl1.ResumeLayout(False)
        CType(GridView1, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents Panel_Input As Panel
    Friend WithEvents TextDir As TextBox
    Friend WithEvents Panel_List As Panel
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents GridView1 As DataGridView
    Friend WithEvents LblMsg As Label
End Class
