' Stand-in for an Outlook MailItem. Send writes the message as a .eml file into the pickup folder named by
' the environment variable OUTLOOK_PICKUP_DIR (default: MailPickup under the current directory); no server is called.
Public Class MailItem

    Public Property [To] As String = ""
    Public Property Subject As String = ""
    Public Property Body As String = ""
    ' Without it the mail goes out from the default (first) account, as in Outlook.
    Public Property SendUsingAccount As Account
    Public ReadOnly Property Attachments As New Attachments

    Public Sub New(ByVal defaultAccount As Account)
        SendUsingAccount = defaultAccount
    End Sub

    Public Sub Send()
        Dim dir As String = Environment.GetEnvironmentVariable("OUTLOOK_PICKUP_DIR")
        If String.IsNullOrEmpty(dir) Then dir = Path.Combine(Directory.GetCurrentDirectory(), "MailPickup")
        Directory.CreateDirectory(dir)
        Using msg As New MailMessage()
            msg.From = New MailAddress(SendUsingAccount.SmtpAddress)
            ' Outlook separates recipients with ";".
            msg.To.Add([To].Replace(";", ","))
            msg.Subject = Subject
            msg.Body = Body
            ' UTF-8 without a byte order mark, so the body does not start with one.
            msg.SubjectEncoding = New Text.UTF8Encoding(False)
            msg.BodyEncoding = New Text.UTF8Encoding(False)
            For Each f As String In Attachments.Files
                msg.Attachments.Add(New Attachment(f))
            Next
            Dim client As New SmtpClient()
            client.DeliveryMethod = SmtpDeliveryMethod.SpecifiedPickupDirectory
            client.PickupDirectoryLocation = Path.GetFullPath(dir)
            client.Send(msg)
        End Using
    End Sub

End Class

' Stand-in for Outlook's Attachments collection of a MailItem.
Public Class Attachments

    Friend ReadOnly Files As New List(Of String)

    ' Type 1 = olByValue (a copy of the file goes with the mail); Position only places it in the body.
    ' A missing file fails at Send.
    Public Sub Add(ByVal Source As String, Optional ByVal Type As Object = Nothing, Optional ByVal Position As Object = Nothing)
        Files.Add(Source)
    End Sub

End Class
