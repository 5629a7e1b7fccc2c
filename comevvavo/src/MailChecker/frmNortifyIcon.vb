Imports com.evvavo.Mail
Imports com.evvavo.File
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Reflection

Namespace MailChecker

''' <summary>
''' Hidden main form behind the tray icon. It loads and saves setting.bin, runs a check of every
''' account on timCheck or from the menu, fills the frmMailList pop-up with the mails the filter
''' lets through, and blinks the icon while new mail is waiting.
''' </summary>
Public Class frmNortifyIcon
    Inherits System.Windows.Forms.Form

    Private objAssemble As Assembly
    Private mNormalIcon As Icon
    Private mNewIcon As Icon
    ''' <summary>
    ''' True while timAnimation_Tick has mNewIcon on display.
    ''' </summary>
    Private mIsNew As Boolean

    Private mSetting As Setting
    Private mFrmList As frmMailList

    ''' <summary>
    ''' Refers to this form itself, so that its Closing event can be named in a Handles clause.
    ''' </summary>
    Private WithEvents frmNortifyIcon As System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
        objAssemble = Assembly.GetExecutingAssembly
        ' Resources are looked up by their manifest names, so these names have to match the
        ' embedded icons exactly.
        mNormalIcon = New Icon(objAssemble.GetManifestResourceStream("nemchi.ico"))
        mNewIcon = New Icon(objAssemble.GetManifestResourceStream("NewIcon.ico"))

        frmNortifyIcon = Me
        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

        '必要な場合は、InitializeComponent() 呼び出しの後で初期化処理を追加してください。
        Me.Hide()
        ' The tray menu is built in the constructor, before Load, so it already exists when Load
        ' opens the account dialog and ChangeMenuEnable walks its items.
        Initializenotifyicon()
    End Sub

    Private Sub LoadSetting()
        '設定を復元する
        Dim objStream As Stream

        Try
            ' A relative name, so setting.bin is looked up in the current directory.
            objStream = System.IO.File.Open("setting.bin", FileMode.Open)
            Dim objFormatter As New BinaryFormatter
            mSetting = CType(objFormatter.Deserialize(objStream), Setting)

        Catch ex As FileNotFoundException
            ' No file means a first start; Load then makes a default Setting and opens the account
            ' dialog.
            mSetting = Nothing
            Exit Sub
        Catch ex As Exception
            'エラー処理
            If MessageWindow.ShowErrorYesNo("設定の読込中にエラーが発生しました" & vbCrLf & "設定をクリアして続行しますか?") = DialogResult.Yes Then
                mSetting = Nothing
            Else
                Dim msg As String
                ' Collects each nested exception's message, outermost first, one per line.
                While ex IsNot Nothing
                    msg &= ex.Message & vbCrLf
                    ex = ex.InnerException
                End While
                MessageWindow.ShowErrorInfo(msg)
                End
            End If
        Finally
            If Not objStream Is Nothing Then
                objStream.Close()
            End If
        End Try
    End Sub

    Public Function SaveData() As Boolean
        '設定を保存する
        Dim objStream As Stream = System.IO.File.Open("setting.bin", FileMode.Create)
        Try
            Dim objFormatter As New BinaryFormatter

            ' The whole Setting graph is written as one object; each AccountSetting decides
            ' through GetObjectData what of it is stored.
            objFormatter.Serialize(objStream, mSetting)
        Finally
            ' Closed even when Serialize throws. The exception still reaches the caller, and by
            ' then FileMode.Create has already emptied the file.
            objStream.Close()
        End Try
        Return True
    End Function

    Private Sub Initializenotifyicon()
        ' Ten slots, 0 to 9, filled in order below.
        Dim mis(9) As MenuItem
        Dim i As Integer

        Me.notifyicon = New NotifyIcon

        Me.notifyicon.Icon = Me.mNormalIcon
        Me.notifyicon.Text = Application.ProductName


        mis(i) = New MenuItem("NEMCHIについて", AddressOf ShowAboutSelect)
        i += 1
        mis(i) = New MenuItem("-")
        i += 1
        mis(i) = New MenuItem("アカウント設定", AddressOf ShowAccountSelect)
        i += 1
        mis(i) = New MenuItem("オプション設定", AddressOf ShowOptionSelect)
        i += 1
        mis(i) = New MenuItem("フィルタ設定", AddressOf ShowFilterSelect)
        i += 1
        mis(i) = New MenuItem("-")
        i += 1
        mis(i) = New MenuItem("非通知も含めて確認", AddressOf CheckMailAllSelect)
        i += 1
        mis(i) = New MenuItem("いますぐ確認", AddressOf CheckMailSelect)
        ' Shown in bold as the default entry.
        mis(i).DefaultItem = True
        i += 1
        mis(i) = New MenuItem("-")
        i += 1
        mis(i) = New MenuItem("終了", AddressOf ExitSelect)

        Dim makeMenu As New ContextMenu(mis)
        Me.notifyicon.ContextMenu = makeMenu
    End Sub

    Public Sub ShowOptionSelect(ByVal sender As Object, ByVal e As EventArgs)
        '全共通、オプション設定を表示する
        ShowOption()
    End Sub

    Public Sub ShowAboutSelect(ByVal sender As Object, ByVal e As EventArgs)
        '全共通、Aboutを表示する
        ShowAbout()
    End Sub

    Private Sub ShowAbout()
        Dim frmAbout As frmAbout

        ' The timer is stopped and the menu disabled while the modal dialog is open, so no check
        ' starts meanwhile; both are restored after it closes.
        Me.timCheck.Stop()
        Me.ChangeMenuEnable(False)
        frmAbout = New frmAbout
        frmAbout.ShowDialog()
        ClearMemory()
        Me.ChangeMenuEnable(True)
        Me.timCheck.Start()
    End Sub

    ''' <summary>
    ''' Enables or disables every tray menu item at once. notifyicon_DoubleClick reads item 0 as the
    ''' sign that no dialog or check is running.
    ''' </summary>
    Private Sub ChangeMenuEnable(ByVal enable As Boolean)
        Dim idx As Integer
        Dim sel As Menu.MenuItemCollection = Me.notifyicon.ContextMenu.MenuItems

        For idx = 0 To sel.Count - 1
            sel.Item(idx).Enabled = enable
        Next
        sel = Nothing
    End Sub

    Private Sub ShowOption()
        Dim frmSet As frmOptionSetting

        Try
            Me.timCheck.Stop()
            Me.ChangeMenuEnable(False)
            frmSet = New frmOptionSetting
            frmSet.Setting = mSetting
            frmSet.ShowDialog()
            ' Whatever Setting the dialog holds on closing becomes the current one.
            mSetting = frmSet.Setting
            ' The pop-up's position, size and column widths are copied into mSetting first, so the
            ' save below includes them.
            Me.SetListFrmInfo()
            SaveData()
            ' Runs only after SaveData, so a failed save goes to the Catch and the timer keeps its
            ' old interval.
            Me.SetSetting()
            Me.ClearMemory()

        Catch ex As Exception
            MessageWindow.ShowErrorInfo(ex.Message)
        Finally
            Me.ChangeMenuEnable(True)
            Me.timCheck.Start()
        End Try
    End Sub

    Public Sub ShowAccountSelect(ByVal sender As Object, ByVal e As EventArgs)
        '全共通、アカウント設定を表示する
        Try
            ' ShowAccountSetting has no Try of its own, so on an exception the menu and timer are
            ' switched back on here.
            ShowAccountSetting()
        Catch ex As Exception
            MessageWindow.ShowErrorInfo(ex.Message)
            Me.ChangeMenuEnable(True)
            Me.timCheck.Start()
        End Try
    End Sub

    Public Sub ShowFilterSelect(ByVal sender As Object, ByVal e As EventArgs)
        '全共通、フィルタ設定を表示する
        Try
            ' ShowFilterEdit has no Try either; this Catch restores the menu and timer in its
            ' place.
            ShowFilterEdit()
        Catch ex As Exception
            MessageWindow.ShowErrorInfo(ex.Message)
            Me.ChangeMenuEnable(True)
            Me.timCheck.Start()
        End Try
    End Sub

    Public Sub CheckMailSelect(ByVal sender As Object, ByVal e As EventArgs)
        '全共通、すぐにチェックする
        Try
            CheckMail()
        Catch ex As Exception
            MessageWindow.ShowErrorInfo(ex.Message)
        End Try
    End Sub

    Public Sub CheckMailAllSelect(ByVal sender As Object, ByVal e As EventArgs)
        'フィルタに関係なく、すぐにチェックする
        Try
            ' With noFilter, mails that the filter matches are listed too.
            CheckMail(noFilter:=True)
        Catch ex As Exception
            MessageWindow.ShowErrorInfo(ex.Message)
        End Try
    End Sub

    Public Sub ExitSelect(ByVal sender As Object, ByVal e As EventArgs)
        '全共通、終了
        Try
            Me.Close()
        Catch ex As Exception
            MessageWindow.ShowErrorInfo(ex.Message)
        End Try
    End Sub

    Private Sub ShowFilterEdit()
        Dim frmSet As frmFilterEdit

        Me.timCheck.Stop()
        Me.ChangeMenuEnable(False)
        frmSet = New frmFilterEdit
        frmSet.Setting = mSetting
        frmSet.ShowDialog()
        mSetting = frmSet.Setting
        SaveData()
        ClearMemory()
        Me.ChangeMenuEnable(True)
        Me.timCheck.Start()
    End Sub

    Private Sub ShowAccountSetting()
        Dim frmSet As frmAccountSetting

        Me.timCheck.Stop()
        Me.ChangeMenuEnable(False)
        frmSet = New frmAccountSetting
        frmSet.Setting = mSetting
        frmSet.ShowDialog()
        mSetting = frmSet.Setting
        Me.SetListFrmInfo()
        SaveData()
        Me.SetSetting()
        ClearMemory()
        Me.ChangeMenuEnable(True)
        Me.timCheck.Start()
    End Sub


    ''' <summary>
    ''' Interval is given in minutes, at 60000 ms each: 5 gives 300000.
    ''' </summary>
    Private Sub SetSetting()
        '設定を反映する
        Me.timCheck.Interval = mSetting.Interval * 60000
    End Sub
    Private Sub notifyicon_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles notifyicon.DoubleClick
        Try
            ' Item 0 is disabled only while a dialog or check has the menu switched off, so a
            ' double-click then does nothing.
            If Me.notifyicon.ContextMenu.MenuItems(0).Enabled = True Then
                CheckMail()
            End If
            ClearMemory()
        Catch ex As Exception
            MessageWindow.ShowErrorInfo(ex.Message)
        End Try

    End Sub

    Private Sub timCheck_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles timCheck.Tick
        Try
            CheckMail()
        Catch ex As Exception
            MessageWindow.ShowErrorInfo(ex.Message)
        End Try

    End Sub

    Private Sub CheckMail(Optional ByVal noFilter As Boolean = False)
        Dim mc As MailControl
        Dim mi As MailItem
        Dim ac As AccountSetting
        Dim mailCount As Integer
        Dim noFilterCount As Integer

        Try
            Me.timCheck.Stop()
            Me.ChangeMenuEnable(False)

            ' GetInstance closes the previous pop-up and returns an empty one, so the Closing
            ' handler is attached to each new form.
            mFrmList = frmMailList.GetInstance
            AddHandler mFrmList.FormClosing, AddressOf SetListFrmInfo

            For Each ac In mSetting.Account.Values
                ' A new control for each account. Nothing means that account failed and has
                ' already been reported.
                mc = GetMail(New ImapMailControl, ac)
                If mc IsNot Nothing Then
                    With mc
                        While .HasNextMail
                            mi = .GetNextMail
                            ' Verify is True when the filter matches, and here that means the mail
                            ' is held back.
                            If Not mSetting.Filter.Verify(mi) Then
                                'フィルタに引っかからなかった
                                mFrmList.Add(mi)
                                mailCount += 1
                            Else
                                If noFilter = True Then
                                    '表示強制モードだった
                                    mFrmList.Add(mi)
                                    noFilterCount += 1
                                Else
                                    noFilterCount += 1
                                End If
                            End If
                        End While
                    End With
                End If
            Next

        Catch ex As Exception
            ' Passed on to the caller, which shows the message; the Finally restarts the timer
            ' first.
            Throw ex
        Finally
            Me.timCheck.Start()
            Me.ChangeMenuEnable(True)
        End Try

        'メッセージ表示
        Try
            Me.notifyicon.Text = "新着 : " & mailCount.ToString & "件　非通知 : " & noFilterCount.ToString & "件"
            ' There is nothing to show when noFilter is off and no new mail came, or when noFilter
            ' is on and nothing came at all. With noFilter off, 0 new and 3 matched ends here, and
            ' the icon stops blinking.
            If (noFilter = False And mailCount = 0) Or (noFilter = True And mailCount = 0 And noFilterCount = 0) Then
                Me.ChangeMenuEnable(True)
                timAnimation.Stop()
                Me.notifyicon.Icon = mNormalIcon
                mIsNew = False
                Me.timCheck.Start()
                Exit Sub
            End If

            ' ShowSecond is in seconds and the pop-up's timer counts milliseconds, so 5 gives
            ' 5000.
            mFrmList.timShow.Interval = mSetting.ShowSecond * 1000
            mFrmList.Setting = mSetting
            mFrmList.DrawForm()

            ' Only new mail starts the blinking; a forced list of matched mails does not.
            If mailCount > 0 Then timAnimation.Start()
            Me.ChangeMenuEnable(True)
            Me.timCheck.Start()
        Catch ex As Exception
            MessageWindow.ShowErrorInfo("新着一覧表示中にエラー発生" & vbCrLf & ex.Message)
            Me.timCheck.Start()
            Me.ChangeMenuEnable(True)
        End Try
    End Sub
    ''' <summary>
    ''' Connects, logs in, lists the mails and logs out, returning mc with its list filled, or
    ''' Nothing after reporting the failure. The Finally closes the connection and, when LogOutput
    ''' is on, writes the protocol lines queued in mc to the log.
    ''' </summary>
    Private Function GetMail(ByVal mc As MailControl, ByVal ac As AccountSetting) As MailControl
        Dim mailCount As Integer
        Dim myCrypto As Crypto
        Dim loggedIn As Boolean

        With mc
            Try
                .ServerName = ac.Server
                .PortNumber = ac.Port
                .UserID = ac.User
                myCrypto = New Crypto
                myCrypto.Key = frmAccountSetting.cKey
                myCrypto.IV = frmAccountSetting.cIV
                ' The stored password is encrypted, and it is decrypted with frmAccountSetting's
                ' key and IV just before use.
                .Password = myCrypto.Decrypt(ac.Password)
                ' TimeOut is in seconds and 0 leaves the control's own value; 30 gives 30000 ms.
                If mSetting.TimeOut <> 0 Then .TimeOut = mSetting.TimeOut * 1000
                .Connect()
                loggedIn = .Login()
                If loggedIn = False Then
                    ShowCommunicationError(ac.Title & " のログインに失敗しました")
                    Return Nothing
                Else
                    mailCount = .SearchMail()
                    If mailCount = -1 Then
                        ShowCommunicationError("メールの確認に失敗しました")
                        Return Nothing
                    Else
                        ' The Logout result is not looked at, since the mails are already in mc.
                        .Logout()
                        Return mc
                    End If
                End If
            Catch ex As Exception
                ShowCommunicationError(ac.Title & "で何らかの通信エラーが発生しました" & vbCrLf & ex.Message)
                If mSetting.LogOutput = True Then
                    Dim log As New Logger
                    log.PutLog(ex.Message)
                    ' Each inner exception goes on its own log line, outermost first.
                    While ex.InnerException IsNot Nothing
                        ex = ex.InnerException
                        log.PutLog(ex.Message)
                    End While
                End If
                Return Nothing
            Finally
                ' Runs on success and on failure alike, the early Return Nothing paths included.
                .Close()
                If mSetting.LogOutput = True Then
                    Dim log As New Logger
                    ' The queue is emptied even after a failure, so the exchange up to that point
                    ' reaches the log.
                    Do While mc IsNot Nothing AndAlso mc.HasNextLog = True
                        log.Put(mc.GetNextLog)
                    Loop
                End If
            End Try
        End With
    End Function

    Private Sub ShowCommunicationError(ByVal msg As String)
        ' With ErrorOff set, communication errors are not shown at all.
        If mSetting.ErrorOff = False Then
            'エラー表示しないにチェックが入ってない場合表示
            MessageWindow.ShowErrorInfo(msg)
        End If
    End Sub

    ''' <summary>
    ''' Copies the current pop-up's position, size and column widths into mSetting. The widths are
    ''' keyed 0, 1, and so on by column, in the order DrawForm reads them back. Runs as the pop-up's
    ''' FormClosing handler and before each save.
    ''' </summary>
    Private Sub SetListFrmInfo()
        'ListフォームのHashtableを作成する
        Dim colHT As New Hashtable
        Dim i As Integer
        For Each colHead As ColumnHeader In mFrmList.lstMailList.Columns
            colHT.Add(i, colHead.Width)
            i += 1
        Next

        '各フォームに格納する
        mSetting.ListPos = New Point(mFrmList.Left, mFrmList.Top)
        mSetting.ListSize = mFrmList.Size
        mSetting.ListColW = colHT
    End Sub

    Private Sub frmNortifyIcon_Closed(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Closed
        Try
            ' The pop-up is closed along with the main form.
            mFrmList.Close()
            mFrmList = Nothing
            notifyicon.Visible = False
        Catch ex As Exception
            MessageWindow.ShowErrorInfo(ex.Message)
        End Try
    End Sub

    Private Sub timAnimation_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles timAnimation.Tick
        Try
            ' Each tick swaps the two icons, so timAnimation's interval is the blink period.
            If mIsNew = True Then
                Me.notifyicon.Icon = mNormalIcon
                mIsNew = False
            Else
                Me.notifyicon.Icon = mNewIcon
                mIsNew = True
            End If
        Catch ex As Exception
            MessageWindow.ShowErrorInfo(ex.Message)
        End Try
    End Sub

    Private Sub frmNortifyIcon_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Try
            '多重起動判定
            If UBound(Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName)) > 0 Then
                MessageWindow.ShowErrorInfo("複数起動することはできません。")
                Application.Exit()
                End
            End If

            ' A pop-up exists before any check, so SetListFrmInfo always has one to read.
            mFrmList = frmMailList.GetInstance
            AddHandler mFrmList.FormClosing, AddressOf SetListFrmInfo

            '設定のロード
            LoadSetting()
            ' On a first start, a default Setting is made and the account dialog is opened before
            ' SetSetting reads the interval.
            If mSetting Is Nothing Then
                mSetting = New Setting
                '設定が無ければ、初期設定を表示
                ShowAccountSetting()
            End If

            SetSetting()
            '通知アイコンを表示する
            notifyicon.Visible = True

            '起動時にすぐにチェック
            Me.Text = Application.ProductName
            ' AtOnce runs one check as soon as the program starts, without waiting for the first
            ' timer tick.
            If mSetting.AtOnce = True Then
                CheckMail()
            End If

            ClearMemory()
        Catch ex As Exception
            MessageWindow.ShowErrorInfo(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Moves the hidden form to a point taken from the primary screen's bounds and switches it to
    ''' Normal and then Minimized.
    ''' </summary>
    Private Sub ClearMemory()
        '必要ないメモリ開放、表示位置を画面外に退避
        Me.Location = New Point(Screen.PrimaryScreen.Bounds.Bottom, Screen.PrimaryScreen.Bounds.Right)
        Me.WindowState = FormWindowState.Normal
        Me.WindowState = FormWindowState.Minimized
    End Sub

    ''' <summary>
    ''' On closing, saves the pop-up's layout together with the whole setting.
    ''' </summary>
    Private Sub frmNortifyIcon_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing, frmNortifyIcon.Closing
        Try
            SetListFrmInfo()
            SaveData()
        Catch ex As Exception
            MessageWindow.ShowErrorInfo(ex.Message)
        End Try
    End Sub
End Class

End Namespace
