Imports System.Text.RegularExpressions

''' <summary>
''' The IMAP commands that a check needs, over the same TcpAsciiIO as PopCommand: the greeting,
''' LOGIN, SELECT INBOX, the header and UID of every message, LOGOUT.
''' </summary>
Public Class ImapCommand
    Inherits MailCommand

    Private mailTcp As TcpAsciiIO
    Private tagNumber As Integer

    Public Sub New(ByVal mailTcpObject As TcpAsciiIO)
        Me.mailTcp = mailTcpObject
    End Sub

    Private Function ReceiveLine() As String
        Dim line As String = Me.mailTcp.Receive()
        Me.protocolLog.Enqueue(line)
        Return line
    End Function

    ''' <summary>
    ''' Sends a tagged command and gives its tag. logText stands for the command in the log.
    ''' </summary>
    Private Function SendCommand(ByVal cmd As String, Optional ByVal logText As String = Nothing) As String
        tagNumber += 1
        Dim tag As String = "A" & tagNumber.ToString("000")
        Me.mailTcp.Send(tag & " " & cmd)
        If logText Is Nothing Then logText = cmd
        Me.protocolLog.Enqueue(tag & " " & logText)
        Return tag
    End Function

    ''' <summary>
    ''' Reads the untagged lines into lines up to the tagged answer; True when that is OK.
    ''' </summary>
    Private Function ReceiveResponse(ByVal tag As String, ByVal lines As ArrayList) As Boolean
        Do
            Dim line As String = ReceiveLine()
            If line.StartsWith(tag & " ") Then
                Return line.Substring(tag.Length + 1).StartsWith("OK")
            End If
            lines.Add(line)
        Loop
    End Function

    Private Function Quote(ByVal text As String) As String
        Return """" & text.Replace("\", "\\").Replace("""", "\""") & """"
    End Function

    Public Function Connect() As Boolean
        Return ReceiveLine().StartsWith("* OK")
    End Function

    Public Function Login(ByVal user As String, ByVal pass As String) As Boolean
        Dim tag As String = SendCommand("LOGIN " & Quote(user) & " " & Quote(pass), "LOGIN " & Quote(user) & " *****")
        Return ReceiveResponse(tag, New ArrayList())
    End Function

    ''' <summary>
    ''' Selects INBOX and gives the number of its messages, or -1 when the server refuses.
    ''' </summary>
    Public Function SelectInbox() As Integer
        Dim lines As New ArrayList()
        If Not ReceiveResponse(SendCommand("SELECT INBOX"), lines) Then Return -1
        For Each line As String In lines
            Dim m As Match = Regex.Match(line, "^\* (\d+) EXISTS")
            If m.Success Then Return Integer.Parse(m.Groups(1).Value)
        Next line
        Return 0
    End Function

    ''' <summary>
    ''' The header and UID of every message in the selected mailbox, as MailItems.
    ''' </summary>
    Public Function FetchHeaders() As ArrayList
        Dim lines As New ArrayList()
        If Not ReceiveResponse(SendCommand("FETCH 1:* (UID BODY.PEEK[HEADER])"), lines) Then
            Throw New IO.IOException("メール一覧の取得に失敗しました")
        End If
        Dim mails As New ArrayList()
        Dim header As ArrayList = Nothing
        Dim uid As String = Nothing
        For Each line As String In lines
            Dim m As Match = Regex.Match(line, "^\* \d+ FETCH \(.*UID (\d+)")
            If m.Success Then
                ' The header literal follows on the next lines, up to the line ")".
                uid = m.Groups(1).Value
                header = New ArrayList()
            ElseIf header IsNot Nothing AndAlso line = ")" Then
                Dim mailItem As New Mail.MailItem()
                mailItem.HeaderText = New MailDecoder().GetDecordedArray(header)
                mailItem.Uid = uid
                mails.Add(mailItem)
                header = Nothing
            ElseIf header IsNot Nothing Then
                header.Add(line)
            End If
        Next line
        Return mails
    End Function

    Public Function Logout() As Boolean
        Return ReceiveResponse(SendCommand("LOGOUT"), New ArrayList())
    End Function

End Class
