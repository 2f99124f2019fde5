''' <summary>
''' Shows a prompt with an answer box, plus a user box in "user" mode, and hands the outcome back
''' through public fields that the caller reads once the form closes. The constructor stores the
''' prompt, default answer, position and mode. Load lays out the controls for that mode, and Shown
''' focuses the answer box. OK copies both boxes into ResponseText and ResponseUser with Result
''' "OK", while Cancel clears them with Result "Cancel". Enter and Escape in the text boxes run the
''' same button handlers, and the eye pictures switch password masking on and off.
''' </summary>
Public Class InputDialog
    '
    ' [InputDialog] フォーム
    '
    '　[TxtInput] 回答を入力　キーイベントでOK/Cancel
    '  [LblMsg]   メッセージ
    '  [PicEyeOff]   目を開く
    '  [PicEyeOn]     目を閉じる
    '  [BtnOK]      OKボタン
    '  [BtnCancel]  Cancelボタン
    '  [LblTitle1]   OPTUSERが設定されている場合表示する
    '  [TxtUser]    OPTUSERが設定されている場合表示する
    '
    ' メッセージで表示する回答を入力する
    ' フォームの初期設定
    ' 　　タイトル設定
    ' 　　メッセージ設定
    ' 　　回答ボックス設定
    ' 　　パスワードでけす設定
    '
    ' OPTUSER=1あり
    '     利用者の表示
    '
    Public ResponseText As String = ""                 '回答テキスト
    Public ResponseUser As String = ""              '回答利用者
    ''' <summary>
    ''' Only the OK, Cancel and debug handlers set this, so closing the form any other way leaves it
    ''' "".
    ''' </summary>
    Public Result As String = ""       'OK Cancel
    Private R_OptMode As String = ""  'パスワード　ユーザ
    Private R_OptData As String = ""  '利用者データ
    ''' <summary>
    ''' R_Left and R_Top of -1 together mean "centre on parent"; other values are applied directly
    ''' as Left and Top.
    ''' </summary>
    Private R_Left As Integer = -1
    Private R_Top As Integer = -1
    Private R_Prompt As String = ""
    Private R_DefaultResponse As String = ""

    Sub New(prompt As String, title As String, Optional defaultResponse As String = "", Optional xPos As Integer = -1, Optional yPos As Integer = -1, Optional optMode As String = "", Optional optData As String = "")
        InitializeComponent()
        R_Prompt = prompt
        R_DefaultResponse = defaultResponse        ' defaultResponse:既存の回答
        R_Left = xPos
        R_Top = yPos
        R_OptMode = optMode
        R_OptData = optData
        Me.Text = title
    End Sub

    ' フォームロード
    Private Sub Me_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Both values must be -1 to centre. For example, xPos=200 with yPos=-1 sets Left to 200
        ' and Top to -1.
        If R_Left = -1 AndAlso R_Top = -1 Then
            Me.StartPosition = FormStartPosition.CenterParent
        Else
            Me.Left = R_Left
            Me.Top = R_Top
        End If
        ' The mode match ignores case, so "User" and "USER" select the same branch. Any other
        ' value, including "", gives a plain unmasked box holding the default answer.
        Select Case R_OptMode.ToLower
            ' User mode does not load R_DefaultResponse. The masked answer box is aligned to
            ' TxtUser's left edge and width, and both eye icons sit 6 pixels to its right.
            Case "user"
                LblMsg.Text = R_Prompt
                TxtUser.Show()
                TxtUser.Text = R_OptData
                LblTitle1.Show()
                LblTitle2.Show()
                TxtInput.PasswordChar = "*"
                TxtInput.Left = TxtUser.Left
                TxtInput.Width = TxtUser.Width
                PicEyeOn.Hide()
                ' PicEyeOn is positioned while still hidden, so toggling later shows it in the
                ' same spot as PicEyeOff.
                PicEyeOn.Left = TxtInput.Right + 6
                PicEyeOff.Show()
                PicEyeOff.Left = PicEyeOn.Left
                Me.BackColor = Color.PeachPuff
            Case "pass"
                LblMsg.Text = R_Prompt
                TxtInput.Text = R_DefaultResponse
                TxtInput.PasswordChar = "*"
                PicEyeOn.Hide()
                PicEyeOff.Show()
                Me.BackColor = Color.PeachPuff
            Case Else
                LblMsg.Text = R_Prompt
                TxtInput.Text = R_DefaultResponse
        End Select
    End Sub

    ' フォーム表示後　入力ボックスにフォーカス
    Private Sub InputDialog_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Select Case R_OptMode.ToLower
            Case "user"
                TxtInput.Focus()
            Case Else
                TxtInput.Focus()
        End Select
    End Sub

    ' PasswordChar　目を開く　表示
    Private Sub PicEyeOff_Click(sender As Object, e As EventArgs) Handles PicEyeOff.Click
        ' Assigning "" gives the null character, which turns masking off.
        TxtInput.PasswordChar = ""
        PicEyeOn.Show()
        PicEyeOff.Hide()
    End Sub

    ' PasswordChar 目を閉じる　非表示
    Private Sub PicEyeOn_Click(sender As Object, e As EventArgs) Handles PicEyeOn.Click
        TxtInput.PasswordChar = "*"
        PicEyeOn.Hide()
        PicEyeOff.Show()
    End Sub

    Private Sub BtnOK_Click(sender As Object, e As EventArgs) Handles BtnOK.Click
        ResponseText = TxtInput.Text
        ' Outside user mode this form never fills TxtUser.
        ResponseUser = TxtUser.Text
        Result = "OK"
        Me.Close()
    End Sub

    Private Sub BtnCancel_Click(sender As Object, e As EventArgs) Handles BtnCancel.Click
        ResponseText = ""
        ResponseUser = ""
        Result = "Cancel"
        Me.Close()
    End Sub

    ' 入力ボックスのフォーカス取得処理
    Private Sub TxtInput_GotFocus(sender As Object, e As EventArgs) Handles TxtInput.GotFocus
        ' Selecting everything on focus lets typing replace a prefilled default at once.
        TxtInput.SelectAll()
    End Sub

    Private Sub TxtInput_KeyDown(sender As Object, e As KeyEventArgs) Handles TxtInput.KeyDown
        Select Case e.KeyCode
            Case Keys.Enter
                BtnOK.PerformClick()
            Case Keys.Escape
                BtnCancel.PerformClick()
        End Select
    End Sub

    ' ユーザーボックスのフォーカス取得処理
    Private Sub TxtUser_GotFocus(sender As Object, e As EventArgs) Handles TxtUser.GotFocus
        TxtUser.SelectAll()
    End Sub

    Private Sub TxtUser_KeyDown(sender As Object, e As KeyEventArgs) Handles TxtUser.KeyDown
        Select Case e.KeyCode
            Case Keys.Enter
                ' Enter here moves to the answer box instead of confirming, so both fields are
                ' filled before OK.
                TxtInput.Focus()
            Case Keys.Escape
                BtnCancel.PerformClick()
        End Select
    End Sub

    '　開発時のテストコード
    Private Sub LblText_DoubleClick(sender As Object, e As EventArgs) Handles LblText.DoubleClick
#If DEBUG Then
        ' This is compiled only in debug builds, where double-clicking the label returns fixed
        ' sample values as an OK result.
        ResponseText = "SampleText"
        ResponseUser = "TestOperator"
        Result = "OK"
        Me.Close()
#End If
    End Sub

End Class
