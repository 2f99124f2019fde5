''' <summary>
''' A progress form that centres itself on the primary screen's working area and shows a title
''' label, a progress bar and count labels. Callers set Proc_Max, Proc_cnt1, Proc_cnt2 and
''' optionally TitleText before showing it, because Load reads them once to set up the bar and
''' labels. Afterwards, ProgressValue and ProgressCountText update the display, and both write the
''' same count label, so the later call wins. A title set before Load replaces the default caption.
''' A Proc_Max the bar rejects, such as a negative value, falls back to 0.
''' </summary>
Public Class Progress
    Private Sagyou_heigth As Integer = Screen.PrimaryScreen.WorkingArea.Height
    Private Sagyou_width As Integer = Screen.PrimaryScreen.WorkingArea.Width
    Property Proc_cnt1 As Integer = 0
    Property Proc_cnt2 As Integer = 0
    Property Proc_Max As Integer = 0
    Private Title_set As Boolean = False

    Public Property TitleText As String
        Set(value As String)
            Lbl_Progress1.Text = value
            Title_set = True
            Lbl_Progress1.Update()
        End Set
        Get
            Return Lbl_Progress1.Text
        End Get
    End Property

    Public Property ProgressValue As Integer
        Set(value As Integer)
            ' A value outside Minimum to Maximum throws here. Setting one step higher and then
            ' back makes the bar draw at the target at once instead of animating toward it. The
            ' guard keeps value + 1 from exceeding Maximum.
            ProgressBar1.Value = value
            If ProgressBar1.Value < ProgressBar1.Maximum Then
                ProgressBar1.Value = value + 1
                ProgressBar1.Value = value
            End If
            ProgressBar1.Update()
            Lbl_Progress2.Text = ProgressBar1.Value
            Lbl_Progress2.Update()
        End Set
        Get
            Return ProgressBar1.Value
        End Get
    End Property

    Public Property ProgressCountText As String
        Set(value As String)
            Lbl_Progress2.Text = value
            Lbl_Progress2.Update()
        End Set
        Get
            Return Lbl_Progress2.Text
        End Get
    End Property

    Private Sub Me_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The form stays hidden while it is positioned. For example, a 1920-wide working area and
        ' a 400-wide form give Left = 760.
        Me.Visible = False
        Me.Left = CInt((Sagyou_width / 2) - (Me.Width / 2))
        Me.Top = CInt((Sagyou_heigth / 2) - (Me.Height / 2))
        If Not Title_set Then
            Lbl_Progress1.Text = "【　ＥＸＣＥＬへ出力中　】"
        End If
        Lbl_Progress2.Text = Proc_cnt1
        Lbl_Progress4.Text = Proc_cnt2
        ProgressBar1.Minimum = 0
        Try
            ProgressBar1.Maximum = Proc_Max
        Catch ex As Exception
            ProgressBar1.Maximum = 0
        End Try
        ProgressBar1.Value = 0
        Me.Visible = True
        Me.Refresh()
    End Sub
End Class
