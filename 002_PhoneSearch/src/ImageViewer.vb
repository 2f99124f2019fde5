' Shows one image in PicImage, centred within PnlBase whenever the form is resized or a new image
' is set. A path and title given to the constructor are held until Load, where the shared
' ClassCommon setup runs first and the file is then loaded through SetImage. Either SetImage
' overload can also be called later. Closing runs the common unload and clears
' MainProc.cImageViewer.
Imports DevClassLib
Imports System.IO

Public Class ImageViewer

    Private R_FilePath As String = ""
    Private R_Title As String = ""


#Region "初期化/終了処理"

    Public Sub New(Optional ByVal filePath As String = "", Optional ByVal title As String = "")

        ' この呼び出しは、Windows フォーム デザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        R_FilePath = filePath
        R_Title = title
    End Sub


    Private Sub ImageViewer_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim Prm_Text As String = ""
        Dim Prm_Text2 As String = ""

        Dim cFunc As New ClassCommon
        cFunc.All_load(Me, Nothing, "", Prm_Text, "", "", 0, 0, 0, 0, 0, 0, Prm_Text2)

        If R_FilePath <> "" Then
            SetImage(R_FilePath, R_Title)
        End If

    End Sub


    Private Sub ImageViewer_Resize(sender As Object, e As EventArgs) Handles Me.Resize

        CenterDisplay()

    End Sub

    Private Sub ImageViewer_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

        Local_Unload()
        ' Clearing the shared reference means MainProc no longer holds the closed form.
        MainProc.cImageViewer = Nothing

    End Sub

    Public Sub Local_Unload()

        Dim cCommon As New ClassCommon
        cCommon.All_UNload(Me, "Close", "", "", 0, 0, 0, 0, 0, 0, "")

    End Sub

#End Region

#Region "表示処理"

    Public Sub SetImage(targetImage As System.Drawing.Image, Optional title As String = "")
        If title <> "" Then
            Text = title
        End If
        PicImage.Image = targetImage
        CenterDisplay()
    End Sub


    Public Sub SetImage(filePath As String, Optional title As String = "")

        ' Without a title, the window caption shows the file path.
        If title = "" Then
            Text = filePath
        Else
            Text = title
        End If

        Try
            Using fs As New FileStream(filePath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                ' The image keeps reading its source stream while shown, so it gets an in-memory copy.
                Dim ms As New MemoryStream()
                fs.CopyTo(ms)
                ms.Position = 0
                PicImage.Image = Image.FromStream(ms)
            End Using
        Catch ex As Exception
            ' On any failure the previous image stays and only this message is shown.
            MessageBox.Show("未対応のファイルです。" & vbCrLf & "(" & filePath & ")", "画像表示", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

        CenterDisplay()

    End Sub

    Private Sub CenterDisplay()

        If PicImage.Width <= PnlBase.Width Then
            ' With a panel 500 wide and an image 300 wide, Left becomes 100; an image wider or
            ' taller than the panel is pinned to 0 on that axis instead.
            PicImage.Left = (PnlBase.Width - PicImage.Width) / 2
        Else
            PicImage.Left = 0
        End If
        If PicImage.Height <= PnlBase.Height Then
            PicImage.Top = (PnlBase.Height - PicImage.Height) / 2
        Else
            PicImage.Top = 0
        End If

    End Sub

#End Region
End Class
