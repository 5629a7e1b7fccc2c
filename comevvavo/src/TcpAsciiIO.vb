Imports System
Imports System.IO
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading


''' <summary>
''' Sends and reads ASCII text lines over one TCP connection, which Send or Receive open on demand
''' when it is not open.
''' </summary>
Public Class TcpAsciiIO

#Region "メンバ"

    Private server As String
    Private port As Integer
    Private netStream As NetworkStream
    Private sReader As StreamReader
    Private mTimeOut As Integer
    ''' <summary>
    ''' Used in milliseconds as the socket read timeout, and by Receive as its retry count.
    ''' </summary>
    Private Const DefaultRecvTimeOut As Integer = 15000

#End Region

#Region "プロパティ"

    Public Property ServerName() As String
        Get
            Return server
        End Get
        Set(ByVal Value As String)
            server = Value
        End Set
    End Property

    Public Property PortNumber() As Integer
        Get
            Return port
        End Get
        Set(ByVal Value As Integer)
            port = Value
        End Set
    End Property

    Public Property ReceiveTimeOut() As Integer
        Get
            Return mTimeOut
        End Get
        Set(ByVal Value As Integer)
            mTimeOut = Value
        End Set
    End Property
#End Region

#Region "メソッド"

    Public Sub Connect()
        Try
            Dim client As New TcpClient
            client.Connect(server, port)
            ' Applied right after connecting, so later changes to ReceiveTimeOut take effect only
            ' on the next Connect.
            client.ReceiveTimeout = mTimeOut
            netStream = client.GetStream()
            sReader = New StreamReader(netStream)
        Catch ex As SocketException
            ' Only socket errors are rewrapped; other exceptions propagate unchanged.
            Throw New Exception("サーバーとの接続に失敗しました : " & ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Clearing both fields makes the next Send or Receive reconnect.
    ''' </summary>
    Public Function Close() As Boolean
        Try
            If Not sReader Is Nothing Then
                sReader.Close()
                sReader = Nothing
            End If
            If Not netStream Is Nothing Then
                netStream.Close()
                netStream = Nothing
            End If
            Return True
        Catch ex As Exception
            Throw New Exception("サーバーからの切断に失敗しました", ex)
        End Try
    End Function

    Public Function Receive() As String
        Dim msg As String
        Dim cnt As Integer
        Try
            If sReader Is Nothing Then Connect()
            ' ReadLine returns Nothing at end of stream; it is retried up to mTimeOut reads (15000
            ' by default), sleeping 1 ms and pumping window messages between tries, then the
            ' method throws if nothing arrived. A socket timeout instead surfaces from ReadLine as
            ' an exception.
            While 1
                msg = sReader.ReadLine()
                cnt += 1
                If msg Is Nothing And cnt < mTimeOut Then
                    Thread.Sleep(1)
                    Application.DoEvents()
                Else
                    Exit While
                End If
            End While
            If msg Is Nothing Then Throw New Exception("サーバーから応答がありません")

            Return msg
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Sub Send(ByVal msg As String)
        Try
            If netStream Is Nothing Then Connect()
            ' Every line is sent with CRLF appended; characters outside ASCII are encoded as "?".
            msg &= vbCrLf
            Dim sendBytes As [Byte]() = Encoding.ASCII.GetBytes(msg.ToCharArray())
            netStream.Write(sendBytes, 0, sendBytes.Length)
        Catch ex As Exception
            Throw New Exception("データ送信に失敗しました", ex)
        End Try
    End Sub

    Public Sub New()
        mTimeOut = DefaultRecvTimeOut
    End Sub
#End Region

End Class
