''' <summary>
''' One check of one mailbox: Connect, Login, SearchMail, Logout and Close, then the mails found
''' through the mail cursor and the protocol log through HasNextLog and GetNextLog.
''' </summary>
Public MustInherit Class MailControl

    ''' <summary>
    ''' Server, port and timeout pass straight through to the shared TCP connection, so they take
    ''' effect on the next Connect. Subclasses implement Login, Logout and SearchMail, filling
    ''' mailList with mail items and setting command to the protocol command whose log is read here.
    ''' The mail cursor walks mailList by index, while the log reader empties the command's queue.
    ''' </summary>
    Protected mailTcp As New TcpAsciiIO()
    Protected command As MailCommand
    Protected mailList As New ArrayList()
    Private mailIndex As Integer
    Private mUserID As String
    Private mPassword As String

    Public Property ServerName() As String
        Get
            Return mailTcp.ServerName
        End Get
        Set(ByVal Value As String)
            mailTcp.ServerName = Value
        End Set
    End Property

    Public Property PortNumber() As Integer
        Get
            Return mailTcp.PortNumber
        End Get
        Set(ByVal Value As Integer)
            mailTcp.PortNumber = Value
        End Set
    End Property

    Public Property UserID() As String
        Get
            Return mUserID
        End Get
        Set(ByVal Value As String)
            mUserID = Value
        End Set
    End Property

    Public Property Password() As String
        Get
            Return mPassword
        End Get
        Set(ByVal Value As String)
            mPassword = Value
        End Set
    End Property

    ''' <summary>
    ''' Milliseconds to wait for the server.
    ''' </summary>
    Public Property TimeOut() As Integer
        Get
            Return mailTcp.ReceiveTimeOut
        End Get
        Set(ByVal Value As Integer)
            mailTcp.ReceiveTimeOut = Value
        End Set
    End Property

    Public Overridable Sub Connect()
        mailTcp.Connect()
    End Sub

    Public MustOverride Function Login() As Boolean
    Public MustOverride Function Logout() As Boolean
    Public MustOverride Function SearchMail() As Integer

    Public Sub Close()
        mailTcp.Close()
    End Sub

    Public Sub MoveFirstMail()
        mailIndex = 0
    End Sub

    Public Function HasNextMail() As Boolean
        Return mailIndex < mailList.Count
    End Function

    Public Function GetNextMail() As Mail.MailItem
        ' The index moves first, so the item at the old index is returned; past the end the list
        ' access throws, so check HasNextMail first.
        mailIndex += 1
        Return CType(mailList(mailIndex - 1), Mail.MailItem)
    End Function

    Public Function HasNextLog() As Boolean
        ' A command still unset counts as no log instead of failing; each GetNextLog dequeues an
        ' entry, so every log line is read once.
        Return command IsNot Nothing AndAlso 0 < command.protocolLog.Count
    End Function

    Public Function GetNextLog() As String
        Return CStr(command.protocolLog.Dequeue())
    End Function

End Class
