Option Strict On
Option Explicit On 

Imports System

Public Class PopMailController
    Inherits MailControl

#Region "メンバ"

    Private popCmd As PopCommand

#End Region

#Region "関数"

    ''' <summary>
    ''' Must run before Login, SearchMail or Logout, which use popCmd; after MyBase.Connect it wraps
    ''' the inherited mailTcp, publishes the command through the inherited command field and reads
    ''' the server greeting.
    ''' </summary>
    Public Overrides Sub Connect()
        MyBase.Connect()
        Me.popCmd = New PopCommand(Me.mailTcp)
        Me.command = Me.popCmd
        Me.popCmd.Connect()
    End Sub

    Public Overrides Function Logout() As Boolean
        Return Me.popCmd.Logout()
    End Function

    Public Overrides Function SearchMail() As Integer
        Me.mailList = New ArrayList()
        Dim cnt As Integer
        Dim idx As Integer
        Dim mailHead As Mail.MailItem
        Dim lastIndex As Integer

        Dim mailListData As PopCommand.ListData()
        Dim uidlData As PopCommand.ListData()

        ' Repeats LIST and UIDL until their lengths agree or one returns Nothing; the eleventh
        ' pass throws even if they agree.
        Do
            mailListData = Me.popCmd.List()
            uidlData = Me.popCmd.UIDL()
            cnt += 1
            If cnt > 10 Then
                Throw New Exception("メール一覧の取得に失敗しました" & vbCrLf & "同時に複数の場所で同じアカウントにアクセスしている可能性があります")
            End If
        Loop While mailListData IsNot Nothing AndAlso uidlData IsNot Nothing AndAlso mailListData.Length <> uidlData.Length

        If mailListData Is Nothing Or uidlData Is Nothing Then Throw New Exception("メール一覧取得に失敗")
        lastIndex = mailListData.Length - 1

        ' Starts at 1 because slot 0 of each listing is empty; entries are paired by position, so
        ' UIDL entry idx supplies the Uid for LIST entry idx.
        For idx = 1 To lastIndex
            mailHead = Me.popCmd.Top(mailListData(idx).msgNo)
            If mailHead Is Nothing Then Throw New IO.IOException("Listで取得したメッセージIDが見つかりませんでした")
            mailHead.Uid = uidlData(idx).data
            Me.mailList.Add(mailHead)
        Next
        Return Me.mailList.Count
    End Function

    Public Overrides Function Login() As Boolean
        ' PASS is sent only after USER is accepted.
        If Not Me.popCmd.SendUser(Me.UserID) Then Return False
        Return Me.popCmd.SendPass(Me.Password)
    End Function

#End Region

#Region "コンストラクタ"

    Public Sub New()
        MyBase.New()
    End Sub

#End Region

End Class
