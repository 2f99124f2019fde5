' Stand-in for Microsoft Outlook (ProgId "Outlook.Application"), found by CreateObject("Outlook.Application").
' The only account's address comes from the environment variable OUTLOOK_ACCOUNT (default phone@localhost).
<System.Runtime.InteropServices.ProgId("Outlook.Application")>
Public Class Application

    Public ReadOnly Property Session As New [NameSpace]

    ' The program only passes 0 (olMailItem), so every item is a mail item.
    Public Function CreateItem(ByVal ItemType As Integer) As MailItem
        Return New MailItem(Session.Accounts(0))
    End Function

End Class

' Stand-in for Outlook's NameSpace (Application.Session).
Public Class [NameSpace]

    Public ReadOnly Property Accounts As New List(Of Account) From {New Account(AccountAddress())}

    Private Shared Function AccountAddress() As String
        Dim s As String = Environment.GetEnvironmentVariable("OUTLOOK_ACCOUNT")
        If String.IsNullOrEmpty(s) Then s = "phone@localhost"
        Return s
    End Function

End Class

' Stand-in for an Outlook Account.
Public Class Account

    Public ReadOnly Property SmtpAddress As String

    Public Sub New(ByVal address As String)
        SmtpAddress = address
    End Sub

End Class
