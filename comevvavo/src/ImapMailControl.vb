''' <summary>
''' Checks an IMAP account's INBOX through ImapCommand.
''' </summary>
Public Class ImapMailControl
    Inherits MailControl

    Private imapCmd As ImapCommand

    Public Overrides Sub Connect()
        MyBase.Connect()
        ' The command object wraps Me.mailTcp as it stands after MyBase.Connect, and is also
        ' stored in command for the base class.
        Me.imapCmd = New ImapCommand(Me.mailTcp)
        Me.command = Me.imapCmd
        Me.imapCmd.Connect()
    End Sub

    Public Overrides Function Login() As Boolean
        Return Me.imapCmd.Login(Me.UserID, Me.Password)
    End Function

    Public Overrides Function SearchMail() As Integer
        Dim count As Integer = Me.imapCmd.SelectInbox()
        ' A refusal of SELECT is passed on as -1 so GetMail can report it.
        If count = -1 Then Return -1
        Me.mailList = New ArrayList()
        ' FETCH 1:* is an error on an empty mailbox.
        If 0 < count Then Me.mailList = Me.imapCmd.FetchHeaders()
        ' With an empty INBOX the list stays the empty ArrayList set above, so this gives 0.
        Return Me.mailList.Count
    End Function

    Public Overrides Function Logout() As Boolean
        Return Me.imapCmd.Logout()
    End Function

End Class
