' Two-button choice dialog. The constructor stores the prompt, title, captions, guide texts and
' position, and Load copies them onto the controls. Either button records its number in ResultNo
' and its caption in Result, then closes the form, so callers read these fields after the dialog
' returns.
Imports DevClassLib

Public Class SelectDialog
    ''' <summary>
    ''' These stay empty and 0 when the form is closed without pressing a button, which lets callers
    ''' tell a cancel from a choice.
    ''' </summary>
    Public Result As String = ""
    Public ResultNo As Integer = 0
    ''' <summary> overload引数 </summary>
    Private R_BtnText1 As String = ""
    ''' <summary> overload引数 </summary>
    Private R_BtnText2 As String = ""
    ''' <summary> overload引数 </summary>
    Private R_BtnGuide1 As String = ""
    ''' <summary> overload引数 </summary>
    Private R_BtnGuide2 As String = ""
    ''' <summary> overload引数 </summary>
    Private R_OptMode As String = ""
    ''' <summary> overload引数 </summary>
    Private R_OptData As String = ""
    Private R_Left As Integer = -1
    Private R_Top As Integer = -1
    ''' <summary> overload引数 </summary>
    Private R_Prompt As String = ""
    ''' <summary> フォーム創造 </summary>
    Public Sub New(ByVal prompt As String, ByVal title As String,
                   ByVal btnText1 As String, ByVal btnText2 As String,
                   Optional ByVal btnGuide1 As String = "", Optional ByVal btnGuide2 As String = "",
                   Optional ByVal xPos As Integer = -1, Optional ByVal yPos As Integer = -1,
                   Optional ByVal optMode As String = "", Optional ByVal optData As String = "")
        ' この呼び出しは、デザイナで必要です。
        Me.InitializeComponent()
        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Me.R_Prompt = prompt
        Me.R_BtnText1 = btnText1
        Me.R_BtnText2 = btnText2
        Me.R_BtnGuide1 = btnGuide1
        Me.R_BtnGuide2 = btnGuide2
        Me.R_Left = xPos
        Me.R_Top = yPos
        Me.R_OptMode = optMode
        Me.R_OptData = optData
        Me.Text = title
    End Sub

    Private Sub Me_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' The dialog is centred on its owner only when both coordinates are -1; if just one is -1,
        ' that value is still applied as a literal coordinate.
        If R_Left = -1 AndAlso R_Top = -1 Then
            StartPosition = FormStartPosition.CenterParent
        Else
            Me.Left = R_Left
            Me.Top = R_Top
        End If
        LblMsg.Text = R_Prompt
        BtnFunc1.Text = R_BtnText1
        BtnFunc2.Text = R_BtnText2
        LblFunc1.Text = R_BtnGuide1
        LblFunc2.Text = R_BtnGuide2

    End Sub

    ''' <summary>
    ''' Focus is set in Shown rather than Load because controls can only take focus once the form is
    ''' visible.
    ''' </summary>
    Private Sub SelectDialog_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        BtnFunc1.Focus()
    End Sub

    Private Sub BtnFunc1_Click(sender As Object, e As EventArgs) Handles BtnFunc1.Click
        ResultNo = 1
        Result = BtnFunc1.Text
        Me.Close()
    End Sub

    Private Sub BtnFunc2_Click(sender As Object, e As EventArgs) Handles BtnFunc2.Click
        ResultNo = 2
        Result = BtnFunc2.Text
        Me.Close()
    End Sub
End Class
