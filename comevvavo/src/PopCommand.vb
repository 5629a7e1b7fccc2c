Option Strict On
Option Explicit On 

Imports System
Imports System.IO
Imports System.Text.RegularExpressions


''' <summary>
''' Speaks POP3 commands over a TcpAsciiIO, logging each sent and received line to the inherited
''' protocolLog, except that credentials are logged masked.
''' </summary>
Public Class PopCommand
    Inherits MailCommand

#Region "構造体"

    ''' <summary>
    ''' One line of a LIST or UIDL listing: msgNo is the first field, data the second (the size for
    ''' LIST, the unique id for UIDL).
    ''' </summary>
    Public Structure ListData
        Dim msgNo As Integer
        Dim data As String
    End Structure

#End Region

#Region "メンバ"

    Private mailTcp As TcpAsciiIO

    Private Const FromHeader As String = "From"
    Private Const SubjectHeader As String = "Subject"
    Private Const ToHeader As String = "To"

    Private Function ReceiveLine(Optional ByVal noLog As Boolean = False) As String
        Dim line As String
        line = Me.mailTcp.Receive()
        If noLog = False Then Me.protocolLog.Enqueue(line)
        Return line
    End Function

    Private Function Receive(Optional ByVal noLog As Boolean = False) As String
        Return ReceiveLine(noLog)
    End Function

    ''' <summary>
    ''' Reads a multi-line response body after its status line has been consumed, stopping at the
    ''' terminator, which is not added; lines starting with ".." are kept with both dots.
    ''' </summary>
    Private Function ReceiveList(Optional ByVal noLog As Boolean = False) As ArrayList
        Dim line As String = ReceiveLine(noLog)
        Dim list As New ArrayList()
        While IsEndLine(line) = False
            list.Add(line)
            line = Receive(noLog)
        End While
        Return list
    End Function

    ''' <summary>
    ''' A line starting with one dot ends the listing; a leading ".." marks a dot-stuffed data line,
    ''' so that case is checked first.
    ''' </summary>
    Private Function IsEndLine(ByVal msg As String) As Boolean
        If msg.IndexOf("..") = 0 Then Return False

        If msg.IndexOf(".") = 0 Then Return True

        Return False
    End Function

#End Region

#Region "メソッド"

    Public Function Connect() As Boolean
        ReceiveLine()
        Return Nothing
    End Function

    Public Function SendUser(ByVal user As String) As Boolean
        ' Sent with logging off and a masked line logged in its place, so the user name, and
        ' likewise the password below, never reach protocolLog.
        SendMsg("USER " & user.Trim(), True)
        Me.protocolLog.Enqueue("USER *****")
        Return IsOkResponse(ReceiveLine())
    End Function

    Public Function SendPass(ByVal pass As String) As Boolean
        SendMsg("PASS " & pass.Trim(), True)
        Me.protocolLog.Enqueue("PASS *****")
        Return IsOkResponse(ReceiveLine())
    End Function

    Public Overloads Function List() As ListData()
        SendMsg("LIST")
        Return GetListData()
    End Function

    Public Overloads Function UIDL() As ListData()
        SendMsg("UIDL")
        Return GetListData()
    End Function

    ''' <summary>
    ''' Returns Nothing on a non-OK status. Slot 0 is left empty and entries start at index 1, so n
    ''' listed messages give Length n + 1; for "1 1200" and "2 800" slots 1 and 2 hold msgNo 1 and
    ''' 2.
    ''' </summary>
    Private Function GetListData() As ListData()
        Dim recv As String = ReceiveLine()
        Dim idx As Integer
        If IsOkResponse(recv) = True Then
            Dim listData As ArrayList = ReceiveList()
            Dim lines(0) As ListData
            Dim line As String
            Try
                For Each line In listData
                    Dim fields As String() = line.Split(" ".ToCharArray())
                    idx += 1
                    ReDim Preserve lines(idx)
                    ' A non-numeric first field raises FormatException, which is not converted
                    ' here.
                    lines(idx).msgNo = Int32.Parse(fields(0))
                    lines(idx).data = fields(1)
                Next
                Return lines
            Catch ex As System.IndexOutOfRangeException
                ' line still holds the entry that lacked a second field, for example "3" alone.
                Throw New IOException("サーバー応答を処理できませんでした 詳細情報:サーバーから返ってきた一覧の応答が異常です 内容=" & line)
            End Try
        Else
            Return Nothing
        End If
    End Function

    Public Function Top(ByVal msgNo As Integer) As Mail.MailItem
        ' A line count of 0 asks for headers only; the decoded header lines become the item's
        ' HeaderText.
        SendMsg("TOP " & msgNo.ToString() + " 0")
        Dim recv As String = ReceiveLine()
        If IsOkResponse(recv) = True Then
            Dim listData As ArrayList = ReceiveList()
            Dim mailItem As New Mail.MailItem()
            Dim mailDecode As New MailDecoder()
            mailItem.HeaderText = mailDecode.GetDecordedArray(listData)
            Return mailItem
        Else
            Return Nothing
        End If
    End Function

    Private Function IsOkResponse(ByVal recv As String) As Boolean
        ' Matches "+OK" anywhere in the line.
        Return Regex.IsMatch(recv, "\+OK")
    End Function

    Public Function Logout() As Boolean
        SendMsg("QUIT")
        Return IsOkResponse(ReceiveLine())
    End Function

    ''' <summary>
    ''' The line is logged only after Send succeeds; any failure is rethrown with the original as
    ''' InnerException.
    ''' </summary>
    Private Sub SendMsg(ByVal msg As String, Optional ByVal noLog As Boolean = False)
        Try
            Me.mailTcp.Send(msg)
            If noLog = False Then Me.protocolLog.Enqueue(msg)
        Catch ex As Exception
            Throw New Exception("データ送信中にエラーが発生しました", ex)
        End Try
    End Sub
#End Region

#Region "コンストラクタ"

    Public Sub New(ByVal mailTcpObject As TcpAsciiIO)
        Try
            ' This ArgumentException is caught just below, so callers receive it wrapped in a
            ' plain Exception.
            If mailTcpObject Is Nothing Then Throw New ArgumentException("TcpAsciiIOオブジェクトがNothingです")
            Me.mailTcp = mailTcpObject
        Catch ex As Exception
            Throw New Exception("ソケットオブジェクト作成中にエラー", ex)
        End Try
    End Sub

#End Region

End Class
