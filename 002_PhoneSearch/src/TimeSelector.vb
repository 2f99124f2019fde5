''' <summary>
''' Picker for an HH:mm time, using two lists of hours 00–23 and minutes 00–59. On load it can move
''' to StartLeft/StartTop, then preselects either the passed-in time or the current clock time. OK
''' requires a selection in both lists and stores the hour, minute and joined text, while Close
''' clears the text. Callers read the Result properties after the form closes.
''' </summary>
Public Class TimeSelector
    ''' <summary> overload引数 </summary>
    Private R_OptMode As String = ""
    ''' <summary> overload引数 </summary>
    Private R_OptData As String = ""
    ''' <summary> overload引数 </summary>
    Private R_TimeText As String = ""
    ''' <summary>
    ''' TimeText stays empty unless OK succeeds, but TimeHH and TimeMM already hold the preselected
    ''' time after Load, so only ResultTime shows a cancel.
    ''' </summary>
    Private TimeText As String = ""
    Private TimeHH As Integer = 0
    Private TimeMM As Integer = 0
    Private _StartTop As Integer
    Private _StartLeft As Integer
    ''' <summary>
    ''' 結果時刻
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property ResultTime() As String
        Get
            Return TimeText
        End Get
    End Property
    ''' <summary>
    ''' The Integer is converted to String without padding, so 9 is returned as "9", not "09".
    ''' </summary>
    Public ReadOnly Property ResultHour() As String
        Get
            Return TimeHH
        End Get
    End Property
    Public ReadOnly Property ResultMinute() As String
        Get
            Return TimeMM
        End Get
    End Property
    Public Property StartTop() As Integer
        Get
            Return _StartTop
        End Get
        Set(ByVal value As Integer)
            _StartTop = value
        End Set
    End Property
    Public Property StartLeft() As Integer
        Get
            Return _StartLeft
        End Get
        Set(ByVal value As Integer)
            _StartLeft = value
        End Set
    End Property
    ''' <summary>
    ''' 時刻入力変数
    ''' </summary>
    ''' <param name="timeText">時刻テキスト</param>
    Public Sub New(Optional ByVal timeText As String = "", Optional ByVal optMode As String = "", Optional ByVal optData As String = "")

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化処理を追加します。
        R_TimeText = timeText
        R_OptMode = optMode
        R_OptData = optData
        StartTop = 0
        StartLeft = 0
    End Sub
    Private Sub Me_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The stored position is used only when both values are non-zero, so a 0 on either axis
        ' counts as unset.
        If StartTop <> 0 AndAlso StartLeft <> 0 Then
            Me.Location = New System.Drawing.Point(StartLeft, StartTop)
        End If

        Form_Init()
    End Sub
    Private Sub Form_Init()
        Dim Hours(23) As String
        Dim Minutes(59) As String
        Dim i As Integer
        For i = 0 To 23
            Hours(i) = i.ToString.PadLeft(2, "0")
        Next
        CmbHH.Items.Clear()
        CmbHH.Items.AddRange(Hours)
        For i = 0 To 59
            Minutes(i) = i.ToString.PadLeft(2, "0")
        Next
        CmbMM.Items.Clear()
        CmbMM.Items.AddRange(Minutes)

        Dim startTime As String
        ' For example, "9:30" (length 4) and "25:00" (IsDate fails) fall back to the current time,
        ' while "07:45" is used.
        If R_TimeText.Length = 5 AndAlso _
           R_TimeText.Substring(2, 1) = ":" AndAlso IsDate(R_TimeText) = True Then
            startTime = R_TimeText
        Else
            startTime = Now.ToString("HH:mm")
        End If
        ' "07" becomes the Integer 7, and PadLeft below restores "07" so the text matches a list
        ' item.
        TimeHH = startTime.Substring(0, 2)
        TimeMM = startTime.Substring(3, 2)
        CmbHH.Text = TimeHH.ToString.PadLeft(2, "0")
        CmbMM.Text = TimeMM.ToString.PadLeft(2, "0")
    End Sub
    Private Sub Me_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
    End Sub
    Public Sub Local_Unload()
    End Sub
    Private Sub Pf_Close_Click(sender As Object, e As EventArgs) Handles Pf_Close.Click
        TimeText = ""
        Me.Close()
    End Sub
    Private Sub Pf_OK_Click(sender As Object, e As EventArgs) Handles Pf_OK.Click
        If CmbHH.SelectedIndex < 0 Then
            MessageBox.Show("時間を選択してください", "入力確認", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If
        If CmbMM.SelectedIndex < 0 Then
            MessageBox.Show("分を選択してください", "入力確認", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If
        TimeHH = CmbHH.Text
        TimeMM = CmbMM.Text
        TimeText = CmbHH.Text & ":" & CmbMM.Text
        Me.Close()
    End Sub
End Class
