''' <summary>PopMailController and ImapMailControl against the loopback Dovecot, driven as frmNotifyIcon.GetMail drives them.</summary>
Public Class ProtocolTests

    ''' <summary>The control for the account's protocol, set from it as GetMail sets it.</summary>
    Private Shared Function Control(ByVal ac As AccountSetting) As MailControl
        ' POP is used unless the account says IMAP. Server, port, user and password are then
        ' copied from the account.
        Dim mc As MailControl = New PopMailController()
        If ac.Protocol = AccountSetting.ProtocolName.Imap Then mc = New ImapMailControl()
        mc.ServerName = ac.Server
        mc.PortNumber = ac.Port
        mc.UserID = ac.User
        mc.Password = ac.Password
        Return mc
    End Function

    ''' <summary>
    ''' The control is driven in the order Connect, Login, SearchMail, Logout, Close. Mails and log
    ''' lines are read back only after Close, so the control keeps them after disconnecting. A
    ''' result of -1 from SearchMail is treated as failure. TimeOut 5000 limits how long the test
    ''' can hang.
    ''' </summary>
    Private Shared Function Check(ByVal protocol As AccountSetting.ProtocolName, ByVal user As String, ByRef log As String) As List(Of MailItem)
        Dim mc As MailControl = Control(Account("test", protocol, user))
        mc.TimeOut = 5000
        mc.Connect()
        Assert.True(mc.Login())
        Assert.NotEqual(-1, mc.SearchMail())
        Assert.True(mc.Logout())
        mc.Close()
        Dim mails As New List(Of MailItem)()
        Do While mc.HasNextMail()
            mails.Add(mc.GetNextMail())
        Loop
        log = ""
        Do While mc.HasNextLog()
            ' Log lines are joined with LF so that the assertions can search the whole text.
            log &= mc.GetNextLog() & ControlChars.Lf
        Loop
        Return mails
    End Function

    <Theory>
    <InlineData(AccountSetting.ProtocolName.Pop3)>
    <InlineData(AccountSetting.ProtocolName.Imap)>
    Public Sub TheMailsComeBackWithFromSubjectAndUid(ByVal protocol As AccountSetting.ProtocolName)
        Dim log As String = Nothing
        Dim mails As List(Of MailItem) = Check(protocol, "alice", log)
        Assert.Equal(2, mails.Count)
        Assert.Equal("山田太郎 <taro@example.jp>", mails(0).GetHeader("from"))
        Assert.Equal("日本語の件名です", mails(0).GetHeader("Subject"))
        Assert.Equal("Weekly news", mails(1).GetHeader("Subject"))
        ' The blank line that ends the header is received as a line of its own.
        Assert.Equal("", mails(0).HeaderText(mails(0).HeaderText.Count - 1))
        ' Each mail must have a unique, non-empty UID.
        Assert.NotEqual(mails(0).Uid, mails(1).Uid)
        Assert.False(String.IsNullOrEmpty(mails(1).Uid))
        Assert.Contains("*****", log)
        Assert.DoesNotContain("secret", log)
    End Sub

    <Fact>
    Public Sub AnEmptyImapMailboxGivesNoMail()
        Dim log As String = Nothing
        ' The mailbox of the user bob is empty, so the search succeeds but yields no mail.
        Assert.Empty(Check(AccountSetting.ProtocolName.Imap, "bob", log))
    End Sub

    <Theory>
    <InlineData(AccountSetting.ProtocolName.Pop3)>
    <InlineData(AccountSetting.ProtocolName.Imap)>
    Public Sub AWrongPasswordFailsTheLogin(ByVal protocol As AccountSetting.ProtocolName)
        Dim mc As MailControl = Control(Account("test", protocol, "alice", "wrong"))
        mc.Connect()
        ' A wrong password makes Login return False rather than throw, and Close is still called
        ' afterwards.
        Assert.False(mc.Login())
        mc.Close()
    End Sub

    <Fact>
    Public Sub AClosedPortThrowsAndCloseIsStillSafe()
        Dim mc As MailControl = New ImapMailControl()
        mc.ServerName = "127.0.0.1"
        mc.PortNumber = 10999
        ' Connecting to the closed port throws. Close afterwards must not throw, and no log lines
        ' are left over.
        Assert.ThrowsAny(Of Exception)(Sub() mc.Connect())
        mc.Close()
        Assert.False(mc.HasNextLog())
    End Sub

End Class
