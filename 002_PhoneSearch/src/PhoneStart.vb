' Splash form whose message names the application using the configured Title, or a fixed name when
' that lookup throws or returns blank.
Imports DevClassLib

''' <summary>
''' 開始ローディングバックフォーム
''' </summary>
Public Class PhoneStart
    Private Sub PhoneStart_Load(sender As Object, e As EventArgs) Handles Me.Load
        '元々特にバック処理なし
        Dim lstrMsg = ""
        Try
            lstrMsg = New DevClassLib.ClassCommon().Get_Defalut("Title")
        Catch ex As Exception

        End Try
        If lstrMsg.Trim = "" Then
            lstrMsg = "電話帳（便利な'電話ちゃん）"
        End If
        LblMsg.Text = lstrMsg + " を起動しています。" & vbCrLf & _
                                "初期化完了までしばらくお待ちください。"
    End Sub
End Class
