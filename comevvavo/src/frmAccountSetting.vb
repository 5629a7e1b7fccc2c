#Region " モジュールのヘッダー "
'
'  名称: frmAccountSetting.vb
'  説明: メールアカウントの設定を行う　フォーム
'
'  履歴: 0.90  2004/05/23  新規作成
'        2.30  2005/05/18  バグ対応
'                          cboTitleのSelectedIndexChangedイベントで処理中の型が間違えている
'                          （ChangeCauseに別の処理中であることを表す項目の追加）
'        2.30  2005/05/21  "Select Case"による判定を"If"に変更
'
#End Region

Imports System.ComponentModel
Imports System.Windows.Forms

''' <summary>
''' Lets the user edit a working copy of the mail accounts held in a MailChecker.Setting, and
''' commits that copy only on accept. The Setting property must be assigned before the form loads:
''' it clones each account into a table keyed by title, and Load then lists those titles in the
''' title combo box. Selecting a title makes that account mCurrent and copies it into the controls;
''' each field's Validated event copies the controls back into mCurrent. mChangeCause tells the
''' selection handler whether a change came from the user, and so must be checked, or from the code
''' itself.
''' </summary>
Public Class frmAccountSetting
    Inherits System.Windows.Forms.Form

#Region " Windows フォーム デザイナーで生成されたコード "

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#End Region


    '変更の内容
    Private Enum ChangeCause
        ''' <summary>
        ''' Only UserSelect makes cboTitle_SelectedIndexChanged validate the displayed account
        ''' before switching; the other values let selection changes made by the code pass without a
        ''' check.
        ''' </summary>
        UserSelect              'ユーザ入力によて項目を変更した場
        Initializing            '初期化中
        InvalidInput            '無効な入力
        AddItem                 '項目が追加された
        DeleteItem              '項目が削除された
    End Enum

#Region " メンバー定数、メンバー変数 "

    'Class Member 
    Private mSetting As MailChecker.Setting          'アカウント設定

    'Local Member
    Private mAccount As Hashtable                    '設定に必要なアカウント
    ''' <summary>
    ''' Same object as the table entry under its title, so edits to it go straight into mAccount.
    ''' </summary>
    Private mCurrent As MailChecker.AccountSetting   '現在フォームに表示中の設定
    ''' <summary>
    ''' Set just before the code changes the selection, and set back to UserSelect by the selection
    ''' handler after each switch.
    ''' </summary>
    Private mChangeCause As ChangeCause              '設定変更の原因

#End Region


#Region " フォームイベント "

    ''' <summary>
    ''' Setting index 0 raises SelectedIndexChanged with the cause Initializing, which loads the
    ''' first account without validation. With no accounts, or with Setting not assigned, an
    ''' exception is raised here and shown as an error.
    ''' </summary>
    Private Sub frmAccountSetting_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try                                                     'エラー処理開始
            Dim account As MailChecker.AccountSetting
            For Each account In mAccount.Values
                cboTitle.Items.Add(account.Title)
            Next
            mChangeCause = ChangeCause.Initializing
            cboTitle.SelectedIndex = 0

        Catch ex As Exception                                   'エラーが発生した
            MessageWindow.ShowErrorInfo(ex.Message)
        End Try                                                 'エラー処理終了
    End Sub


    '画面の内容を変数に一括転送する
    Private Sub UpdateMemory()
        ' A blank or non-numeric port leaves Port as it was, and a non-numeric one also blanks the
        ' box. A number too large for Integer raises OverflowException, which reaches the caller's
        ' handler.
        mCurrent.Server = txtServer.Text
        If txtPort.Text.Trim <> "" Then
            Try
                mCurrent.Port = Integer.Parse(txtPort.Text)
            Catch ex As FormatException
                txtPort.Text = ""
            End Try
        End If
        mCurrent.User = txtUser.Text
        ' A blank password only sets NoSavePassword and keeps the stored Password; a typed one is
        ' stored trimmed.
        If txtPass.Text.Trim = "" Then
            mCurrent.NoSavePassword = True
        Else
            mCurrent.Password = txtPass.Text.Trim
            mCurrent.NoSavePassword = False
        End If
        If rdbImap.Checked Then
            mCurrent.Protocol = MailChecker.AccountSetting.ProtocolName.Imap
        Else
            mCurrent.Protocol = MailChecker.AccountSetting.ProtocolName.Pop3
        End If
    End Sub

    '変数の内容を画面に一括反映する
    Private Sub UpdateForm()
        ' The password box shows the stored password only when it is to be saved.
        txtServer.Text = mCurrent.Server
        txtUser.Text = mCurrent.User
        If mCurrent.NoSavePassword = False Then
            txtPass.Text = mCurrent.Password
        Else
            txtPass.Text = ""
        End If
        If mCurrent.Protocol = MailChecker.AccountSetting.ProtocolName.Imap Then
            rdbImap.Checked = True
        Else
            rdbPop.Checked = True
        End If
        txtPort.Text = mCurrent.Port.ToString
    End Sub

#End Region


#Region " プロパティー "

    Public Property Setting() As MailChecker.Setting
        Get
            Return mSetting
        End Get
        Set(ByVal Value As MailChecker.Setting)

            mSetting = Value
            '一時的に設定を保持
            '[IMPL] ちゃんと深いコピーにするため、ハッシュテーブルのクローンを作成するのではなく、
            '       個々の要素をクローンにする。浅い? コピーだとアクセプトされても元の設定が
            '       変更されてしまう。
            mAccount = New Hashtable
            ' Titles are the keys, so duplicate titles in the incoming table would make Add throw.
            Dim account As MailChecker.AccountSetting
            For Each account In mSetting.Account.Values
                mAccount.Add(account.Title, account.Clone)
            Next

        End Set
    End Property


#End Region


#Region " コントロールイベント "

    Private Sub btnAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAccept.Click
        Try
            If Not ValidateSetting() Then Exit Sub 'ユーザーのキャンセル
            ' Replaces the account table with the working copy, so deleted, added and renamed
            ' entries all take effect together.
            mSetting.Account = mAccount
            Me.Close()
        Catch ex As Exception                                   'エラーが発生した
            MessageWindow.ShowErrorInfo(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Closing without assigning mAccount leaves the caller's Setting untouched, since only clones
    ''' were edited.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            Me.Close()
        Catch ex As Exception                                   'エラーが発生した
            MessageWindow.ShowErrorInfo(ex.Message)
        End Try
    End Sub

    Private Sub cboTitle_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTitle.SelectedIndexChanged
        Try
            ' Mono's ComboBox also raises this with no item selected, when a title is typed or the
            ' selected item is removed; there is no account to show then.
            If cboTitle.SelectedIndex = -1 Then Exit Sub
            ' On an invalid account the previous title is reselected. That raises this event again
            ' with InvalidInput, which skips the check, reloads the same account and refills the
            ' boxes from it.
            If mChangeCause = ChangeCause.UserSelect AndAlso Not ValidateSetting() Then
                mChangeCause = ChangeCause.InvalidInput
                cboTitle.SelectedItem = mCurrent.Title
                Exit Sub
            End If
            ' mAccount is indexed by cboTitle.Text, which at this point holds the newly selected
            ' title.
            mChangeCause = ChangeCause.UserSelect
            mCurrent = CType(mAccount(cboTitle.Text), MailChecker.AccountSetting)
            UpdateForm()
        Catch ex As Exception
            MessageWindow.ShowErrorInfo(ex.Message)
        End Try
    End Sub

    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.Click
        Try
            ' The displayed account must pass the check before a new one is added.
            If Not ValidateSetting() Then Return
            AddNewSetting()

        Catch ex As Exception                                   'エラーが発生した
            MessageWindow.ShowErrorInfo(ex.Message)
        End Try
    End Sub

    '新しい設定を作成する
    Private Sub AddNewSetting()
        mCurrent = New MailChecker.AccountSetting
        Dim intNum As Integer
        Dim strTitle As String
        ' Tries "[設定1]", "[設定2]" and so on and takes the first free title; e.g. with [設定1] and
        ' [設定3] present it picks [設定2].
        Do
            intNum = intNum + 1
            strTitle = "[設定" & intNum.ToString & "]"
        Loop Until mAccount.ContainsKey(strTitle) = False
        mCurrent.Title = strTitle
        mAccount.Add(mCurrent.Title, mCurrent)
        cboTitle.Items.Add(mCurrent.Title)
        '選択項目を新しい項目に変更する
        mChangeCause = ChangeCause.AddItem
        ' The new last item is selected with cause AddItem, so the blank new account is loaded
        ' without being validated; the boxes, port included, are then cleared.
        cboTitle.SelectedIndex = cboTitle.Items.Count - 1
        txtServer.Text = ""
        txtPort.Text = ""
        txtUser.Text = ""
        txtPass.Text = ""
        cboTitle.Focus()
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Try
            ' DeleteItem keeps the selection changes below from validating the entry being
            ' discarded.
            mChangeCause = ChangeCause.DeleteItem
            cboTitle.Items.RemoveAt(cboTitle.SelectedIndex)
            mAccount.Remove(mCurrent.Title)
            ' Removing the last account adds a fresh one, so the list is never left empty.
            If cboTitle.Items.Count = 0 Then
                AddNewSetting()
            Else
                cboTitle.SelectedIndex = 0
            End If

        Catch ex As Exception                                   'エラーが発生した
            MessageWindow.ShowErrorInfo(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Cancelling keeps focus in the combo box and restores the current title; keeping the current
    ''' title unchanged is allowed.
    ''' </summary>
    Private Sub cboTitle_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cboTitle.Validating
        Try
            If cboTitle.Text.Trim = "" Then
                MessageWindow.ShowWarningInfo("設定名を入れてください")
                cboTitle.Text = mCurrent.Title
                e.Cancel = True
            ElseIf mCurrent.Title <> cboTitle.Text.Trim AndAlso mAccount.ContainsKey(cboTitle.Text.Trim) Then
                MessageWindow.ShowWarningInfo("既にその設定名は登録されています")
                cboTitle.Text = mCurrent.Title
                e.Cancel = True
            End If

        Catch ex As Exception            'エラーが発生した
            MessageWindow.ShowErrorInfo(ex.Message)
        End Try
    End Sub

    Private Sub cboTitle_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTitle.Validated
        Try
            ' Renaming re-keys the entry: it is removed under the old title, added under the new
            ' one, and moves to the end of the list.
            If mCurrent.Title <> cboTitle.Text.Trim Then
                ' The new title is read first: Mono's ComboBox clears its text when the selected
                ' item is removed, and shows the renamed item only when it is selected again.
                Dim newTitle As String = cboTitle.Text.Trim
                cboTitle.Items.Remove(mCurrent.Title)
                mAccount.Remove(mCurrent.Title)
                mCurrent.Title = newTitle
                mAccount.Add(mCurrent.Title, mCurrent)
                cboTitle.Items.Add(mCurrent.Title)
                ' Selecting the renamed item raises SelectedIndexChanged, which reloads the same
                ' account, validating it first when the cause is UserSelect.
                cboTitle.SelectedItem = mCurrent.Title
            End If
        Catch ex As Exception            'エラーが発生した
            MessageWindow.ShowErrorInfo(ex.Message)
        End Try

    End Sub

    Private Sub txtServer_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtServer.Validated
        Try
            UpdateMemory()
        Catch ex As Exception            'エラーが発生した
            MessageWindow.ShowErrorInfo(ex.Message)
        End Try

    End Sub

    Private Sub txtUser_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUser.Validated
        Try
            UpdateMemory()
        Catch ex As Exception            'エラーが発生した
            MessageWindow.ShowErrorInfo(ex.Message)
        End Try

    End Sub

    Private Sub txtPort_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPort.Validated
        Try
            UpdateMemory()
        Catch ex As Exception            'エラーが発生した
            MessageWindow.ShowErrorInfo(ex.Message)
        End Try

    End Sub

    '設定値を検査する
    '戻り値 : エラーが起こる場合はFalse、それ以外では True を返す
    Private Function ValidateSetting() As Boolean
        ' Port is only checked for being blank, not for being a number.
        If txtServer.Text.Trim = "" Or txtPort.Text.Trim = "" Or txtUser.Text.Trim = "" Then
            MessageWindow.ShowInfo("サーバー名、ポート、ユーザー名のいずれかが空欄です")
            Return False
        ElseIf txtPass.Text.Trim = "" Then
            MessageWindow.ShowInfo("パスワードを記憶しないようにしました" & vbCrLf & _
                                   "NEMCHI起動の度にパスワードの確認を行うようになります")
            Return True
        End If
        Return True
    End Function


    ''' <summary>
    ''' Clicking a protocol puts its well-known port, 143 for IMAP, into the port box, replacing any
    ''' custom port, and stores protocol and port at once.
    ''' </summary>
    Private Sub rdbImap_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdbImap.Click
        Try
            txtPort.Text = "143"
            UpdateMemory()
        Catch ex As Exception                                   'エラーが発生した
            MessageWindow.ShowErrorInfo(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same as rdbImap_Click, with POP3's port 110.
    ''' </summary>
    Private Sub rdbPop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdbPop.Click
        Try
            txtPort.Text = "110"
            UpdateMemory()
        Catch ex As Exception                                   'エラーが発生した
            MessageWindow.ShowErrorInfo(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Every text box commits through UpdateMemory, which copies all fields, not just the one that
    ''' changed.
    ''' </summary>
    Private Sub txtPass_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPass.Validated
        Try
            UpdateMemory()
        Catch ex As Exception                                   'エラーが発生した
            MessageWindow.ShowErrorInfo(ex.Message)
        End Try
    End Sub

#End Region

End Class
