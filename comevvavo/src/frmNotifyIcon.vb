' Runs the mail checker as a tray-only application. The hidden form owns a tray icon, its context
' menu and two timers, loads per-user binary settings at startup, and polls every configured POP
' or IMAP account on each check timer tick. Each check fetches mail through one controller per
' account, sorts every message into shown or hidden counts, fills the list form, and switches the
' tray icon between normal, communicating, blinking-new and error images. Settings dialogs and
' checks follow one pattern: stop the check timer, disable the menu, do the work, then re-enable
' the menu and restart the timer unless paused. Saves keep a rotating set of five numbered
' backups, and loading falls back to them one by one, newest first, when deserialization fails.
Imports com.evvavo.MailChecker
Imports com.evvavo.MailChecker.AccountSetting
Imports System.Reflection
Imports System.Threading
Imports com.evvavo.Mail
Imports NemchiCore


Public Class frmNotifyIcon

    ''' <summary>
    ''' Subfolder under the user's ApplicationData folder that holds both settings files.
    ''' </summary>
    Private Const cNemchiSetting As String = "Evvavo\NEMCHI"
    ''' <summary>
    ''' File names inside that folder; the bare settings file name is also looked up relative to the
    ''' current directory when migrating an older install.
    ''' </summary>
    Private Const cSettingFile As String = "setting.bin"
    Private Const cGUISettingFIle As String = "gui.bin"
    ''' <summary>
    ''' Suffix of the temporary file that SaveData writes before copying it over the real settings
    ''' file.
    ''' </summary>
    Private Const cBackupExtend As String = ".bak"
    Private Const cLogName As String = "Log.txt"
    ''' <summary>
    ''' The Global\ prefix makes the mutex visible across sessions, so the single-instance check in
    ''' the Load handler covers every logged-on user.
    ''' </summary>
    Private Const cMutexName As String = "Global\NEMCHIbyEvvavo"
    ''' <summary>
    ''' Held in a shared field so the ownership taken at load is kept until the process exits.
    ''' </summary>
    Private Shared mMutexObj As Mutex
    Private objAssemble As Assembly
    ''' <summary>
    ''' Tray images loaded from embedded resources in the constructor; the normal and new images
    ''' alternate while new mail blinks.
    ''' </summary>
    Private mNormalIcon As Icon
    Private mNewIcon As Icon
    Private mComunicateIcon As Icon
    Private mErrorIcon As Icon
    ''' <summary>
    ''' Current blink phase: True while the new-mail image is showing.
    ''' </summary>
    Private mIsNew As Boolean
    ''' <summary>
    ''' Account, filter and behavior settings; Nothing after a first run with no file, until the
    ''' Load handler creates a default.
    ''' </summary>
    Private mSetting As Setting
    Private mGUISetting As GUISetting
    ''' <summary>
    ''' List of found mails; CheckMail replaces it with a fresh instance when the old one has been
    ''' closed.
    ''' </summary>
    Private mFrmList As frmMailList


    ''' <summary>
    ''' Icons and the list form are created before InitializeComponent, and the unhandled-exception
    ''' hook is attached last so later failures anywhere in the domain are reported and logged.
    ''' </summary>
    Public Sub New()
        objAssemble = System.Reflection.Assembly.GetExecutingAssembly()
        Me.mNormalIcon = New Icon(objAssemble.GetManifestResourceStream("com.evvavo.nemchi.ico"))
        Me.mNewIcon = New Icon(objAssemble.GetManifestResourceStream("com.evvavo.NewIcon.ico"))
        Me.mComunicateIcon = New Icon(objAssemble.GetManifestResourceStream("com.evvavo.comunicate.ico"))
        Me.mErrorIcon = New Icon(objAssemble.GetManifestResourceStream("com.evvavo.error.ico"))

        Me.mFrmList = New frmMailList

        mCurrentDomain = AppDomain.CurrentDomain

        InitializeComponent()
        ' The form exists only to host the tray icon and timers and is not meant to be seen.
        Me.Hide()

        AddHandler mCurrentDomain.UnhandledException, AddressOf UnhandledError

    End Sub
    ''' <summary>
    ''' Shared lock that serializes settings load and save and the clearing of new-mail
    ''' notifications.
    ''' </summary>
    Private Shared mLockObj As New Object
    ''' <summary>
    ''' Used after dialogs and checks instead of timCheck.Start, so that a pause chosen by the user
    ''' is not undone.
    ''' </summary>
    Private Sub RestartTimer()
        If Not Me.mSetting.Pause Then
            Me.timCheck.Start()
        End If

    End Sub
    ''' <summary>
    ''' A missing GUI file is not an error and defaults are used; an IOException thrown from here is
    ''' handled by LoadSetting, which also falls back to defaults.
    ''' </summary>
    Private Sub LoadGuiSetting()
        Dim settingFile As String = GetGUISettingFile()
        If Not IO.File.Exists(settingFile) Then
            mGUISetting = New GUISetting()
            Exit Sub
        End If

        Dim stream As System.IO.Stream = System.IO.File.Open(settingFile, System.IO.FileMode.Open)
        Try
            Dim formatter As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()

            mGUISetting = DirectCast(formatter.Deserialize(stream), GUISetting)
        Finally
            stream.Close()
        End Try

    End Sub
    Private Function GetGUISettingFile() As String
        Return IO.Path.Combine(GetSettingFolder, cGUISettingFIle)
    End Function
    Public Shared ErrPrgProblem As String = "プログラムの問題である可能性が高いです。http:mailchecker.example までご報告ください"
    Public Shared ErrBugPosibility As String = "エラーが多発する場合は http://mailchecker.example でエラー報告をお願いします"
    '設定ファイルの読み込み
    Private Function LoadSettingSub(ByRef errorMsg As String) As Boolean
        ' Returns True when settings were loaded or when no settings file exists at all, leaving
        ' mSetting Nothing for a first run. Returns False only when loading failed and the user
        ' asked to restore a backup, with errorMsg holding the flattened exception chain.
        ' Declining the restore ends the process.
        Dim stream As System.IO.Stream
        Try
            Dim settigFolder As String = GetSettingFolder()
            Dim settingFile As String = GetSettingFile()
            If Not IO.Directory.Exists(settigFolder) Then
                IO.Directory.CreateDirectory(settigFolder)
            End If
            If Not IO.File.Exists(settingFile) Then
                ' Migration: a settings file in the current directory, left by an older
                ' single-user install, is copied into the per-user folder and then removed; a
                ' failed delete only warns, because the copy already succeeded.
                If IO.File.Exists(cSettingFile) Then
                    IO.File.Copy(cSettingFile, settingFile)
                    Try
                        IO.File.Delete(cSettingFile)
                    Catch ex As Exception
                        MessageWindow.ShowWarningInfo( _
                            "マルチユーザー対応のため設定データをユーザー毎のApplication Dataフォルダに移行しました" & ControlChars.CrLf & _
                            "しかしProgram Files内のSetting.binを削除できませんでした" & _
                            "管理者権限でログインし、NEMCHIのインストールフォルダの中のSetting.binを削除することをおすすめします")
                    End Try
                Else
                    Me.mSetting = Nothing
                    Return True
                End If
            End If
            ' Reached both for an existing per-user file and for a freshly migrated one.
            stream = System.IO.File.Open(settingFile, System.IO.FileMode.Open)
            Dim formatter As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()

            mSetting = DirectCast(formatter.Deserialize(stream), Setting)

            ' Accounts that do not store their password are asked for it now, once per load, so
            ' the checks that follow can log in.
            ConfirmPassword()

        Catch ex As Exception
            MessageWindow.ShowErrorInfo("設定データの読み込みに失敗しました")
            ' Answering yes returns False to LoadSetting, which copies the next older backup over
            ' the settings file and calls this method again.
            If MessageWindow.ShowErrorYesNo("一つ前のバックアップデータを復元して再試行しますか?") = DialogResult.Yes Then
                Me.mSetting = Nothing
                errorMsg = CombineExceptionMessage(ex)
                Return False
            Else
                MessageWindow.ShowErrorInfo(CombineExceptionMessage(ex))
                End
            End If
        Finally
            If Not stream Is Nothing Then stream.Close()
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Joins the message of the exception and of each inner exception, outermost first, each
    ''' followed by CrLf; an outer "A" wrapping an inner "B" gives "A" CrLf "B" CrLf. The text
    ''' builds up in the function's implicit return variable.
    ''' </summary>
    Public Function CombineExceptionMessage(ByVal ex As Exception) As String
        Do While Not ex Is Nothing
            CombineExceptionMessage &= ex.Message & ControlChars.CrLf
            ex = ex.InnerException
        Loop
    End Function
    ''' <summary>
    ''' Retries loading one backup older per failure: the first failure restores setting.bin.1, the
    ''' second setting.bin.2, and so on, each time copying over the current file. When the next
    ''' numbered backup is missing, the user either clears all settings, which leaves mSetting
    ''' Nothing and is treated as a first run, or the process ends.
    ''' </summary>
    Private Sub LoadSetting()
        SyncLock mLockObj
            Dim generation As Integer = 0
            Dim errorMessage As String = ""
            Do While Not Me.LoadSettingSub(errorMessage)
                generation += 1
                Dim settingFile As String = GetSettingFile()
                Dim backupFile As String = settingFile & "." & generation.ToString()
                If IO.File.Exists(backupFile) Then
                    IO.File.Copy(backupFile, settingFile, True)
                Else
                    If MessageWindow.ShowErrorYesNo("バックアップされた設定ファイルは存在しません" & ControlChars.CrLf & _
                        "設定をクリアして続行しますか?" & ControlChars.CrLf & _
                        "!!! アカウント設定やフィルタ設定はすべてクリアされます !!!") = DialogResult.Yes Then
                        Me.mSetting = Nothing
                        Exit Do
                    Else
                        MessageWindow.ShowErrorInfo(errorMessage)
                        End
                    End If
                End If
            Loop

            ' GUI settings are loaded after the main settings and inside the same lock; only IO
            ' errors are turned into defaults here.
            Try
                LoadGuiSetting()
            Catch ex As System.IO.IOException
                MessageWindow.ShowErrorInfo(ex.Message)
                Me.mGUISetting = New GUISetting()
            End Try
        End SyncLock
    End Sub
    ''' <summary>
    ''' Prompts once for each account flagged NoSavePassword; a cancelled prompt leaves that
    ''' account's password unchanged. Each prompt form is disposed after use.
    ''' </summary>
    Private Sub ConfirmPassword()
        Dim pw As frmConfirmPassword
        For Each account As AccountSetting In mSetting.Account.Values
            If account.NoSavePassword Then
                pw = New frmConfirmPassword
                pw.AccountName = account.Title
                If pw.ShowDialog = DialogResult.OK Then
                    account.Password = pw.Password
                End If
                pw.Dispose()
            End If
        Next account

    End Sub
    Private Function GetSettingFolder() As String
        Return IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), cNemchiSetting)

    End Function
    Private Function GetSettingFile() As String
        Return IO.Path.Combine(GetSettingFolder, cSettingFile)
    End Function
    ''' <summary>
    ''' Writes the whole settings object to setting.bin.bak and only then copies it over
    ''' setting.bin, so a failure while serializing leaves the existing file intact. RotateSaveFile
    ''' runs first, so the file being replaced is kept as backup .1. Returns False after showing the
    ''' error, and the closing handler uses that to cancel shutdown.
    ''' </summary>
    Public Function SaveData() As Boolean
        ' GUI settings are saved first and outside this lock; their failures are silent and do not
        ' change the result.
        SaveGUISetting()
        SyncLock mLockObj
            RotateSaveFile()
            Dim settingFile As String = GetSettingFile()
            Dim tempFile As String = GetSettingFile() & cBackupExtend
            Dim stream As System.IO.Stream
            Try
                stream = System.IO.File.Open(tempFile, System.IO.FileMode.Create)
                Dim formatter As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()

                formatter.Serialize(stream, Me.mSetting)
                stream.Close()

                System.IO.File.Copy(tempFile, settingFile, True)
            Catch ex As Exception
                MessageWindow.ShowErrorInfo("設定の保存に失敗しました" & ControlChars.CrLf & ex.Message)
                Return False
            Finally
                If Not stream Is Nothing Then stream.Close()
            End Try
            Return True
        End SyncLock
    End Function
    ''' <summary>
    ''' Every failure is swallowed, so a lost window position is not reported and does not stop the
    ''' main save.
    ''' </summary>
    Private Sub SaveGUISetting()
        SyncLock mLockObj
            Dim settingFile As String = GetGUISettingFile()
            Dim stream As System.IO.Stream
            Try
                stream = System.IO.File.Open(settingFile, System.IO.FileMode.Create)
                Dim formatter As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()

                formatter.Serialize(stream, Me.mGUISetting)

            Catch ex As Exception
            Finally
                If Not stream Is Nothing Then stream.Close()
            End Try
        End SyncLock
    End Sub
    ''' <summary>
    ''' Shifts the numbered backups up by one and drops the oldest: .5 is deleted, .4 is copied to
    ''' .5, and so on down to .1 copied to .2, then the current file becomes .1. With all five
    ''' present, after a save .1 holds the previous settings and the former .5 is gone. Nothing
    ''' happens before the first save, when no settings file exists.
    ''' </summary>
    Private Sub RotateSaveFile()
        Dim fileName As String = GetSettingFile()
        If Not IO.File.Exists(fileName) Then
            Exit Sub
        End If

        Dim lastFile As String = fileName & ".5"
        ' File.Delete does not throw for a missing file, so no existence check is needed.
        IO.File.Delete(lastFile)

        ' The descending order matters: copying .1 to .2 first would overwrite .2 before it had
        ' moved on to .3.
        For index As Integer = 4 To 1 Step -1
            Dim srcFile As String = fileName & "." & index.ToString()
            If IO.File.Exists(srcFile) Then
                Dim destFile As String = fileName & "." & (index + 1).ToString()
                IO.File.Copy(srcFile, destFile, True)
            End If
        Next index
        IO.File.Copy(fileName, fileName & ".1", True)
    End Sub

    Private Sub Initializenotifyicon()
        ' The old tray icon is hidden and disposed before it is replaced. Without that, every
        ' rebuild (for example each pause toggle) would leave another icon in the tray.
        Me.notifyicon.Visible = False
        Me.notifyicon.Dispose()
        Me.notifyicon = New System.Windows.Forms.NotifyIcon
        Me.notifyicon.Icon = Me.mNormalIcon
        Me.notifyicon.Text = Application.ProductName
        ' The menu is rebuilt on every call, and the pause item's check mark is read from the
        ' settings; that is why toggling pause rebuilds the whole menu.
        Dim about As New System.Windows.Forms.MenuItem("NEMCHIについて", AddressOf ShowAboutSelect)
        Dim line1 As New System.Windows.Forms.MenuItem("-")
        Dim account As New System.Windows.Forms.MenuItem("アカウント設定", AddressOf ShowAccountSelect)
        Dim options As New System.Windows.Forms.MenuItem("オプション設定", AddressOf ShowOptionSelect)
        Dim filter As New System.Windows.Forms.MenuItem("フィルタ設定", AddressOf ShowFilterSelect)
        Dim line2 As New System.Windows.Forms.MenuItem("-")
        Dim pause As New System.Windows.Forms.MenuItem("チェックを一時停止", AddressOf ChangePause)
        Dim checkmailall As New System.Windows.Forms.MenuItem("非通知も含めて確認", AddressOf CheckMailAllSelect)
        Dim checkmail As New System.Windows.Forms.MenuItem("いますぐ確認", AddressOf CheckMailSelect)
        Dim runmailer As New System.Windows.Forms.MenuItem("メーラー起動", AddressOf RunMailerSelect)
        Dim clearnotify As New System.Windows.Forms.MenuItem("新着通知クリア", AddressOf ClearNotifySelect)
        Dim line3 As New System.Windows.Forms.MenuItem("-")
        Dim exit_nemchi As New System.Windows.Forms.MenuItem("終了", AddressOf ExitSelect)

        ' Needs mSetting to be set, so the Load handler calls this only after settings are loaded
        ' or defaulted.
        pause.Checked = Me.mSetting.Pause
        ' The default item is drawn in bold in the tray menu.
        checkmail.DefaultItem = True
        Dim cm As New System.Windows.Forms.ContextMenu( _
            New System.Windows.Forms.MenuItem() { _
                about, line1, account, options, filter, _
                line2, pause, checkmailall, checkmail, runmailer, clearnotify, _
                line3, _
                exit_nemchi _
                })
        Me.notifyicon.ContextMenu = cm
        Me.notifyicon.Visible = True

    End Sub
    ''' <summary>
    ''' Flips the pause flag and the check timer together, then rebuilds the menu so the check mark
    ''' matches.
    ''' </summary>
    Private Sub ChangePause(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me.mSetting.Pause Then
            Me.mSetting.Pause = False
            Me.timCheck.Enabled = True
        Else
            Me.mSetting.Pause = True
            Me.timCheck.Enabled = False
        End If
        Me.Initializenotifyicon()
    End Sub

    Public Sub ShowOptionSelect(ByVal sender As Object, ByVal e As System.EventArgs)
        ShowOption()
    End Sub
    Public Sub ShowAboutSelect(ByVal sender As Object, ByVal e As System.EventArgs)
        ShowAbout()
    End Sub
    ''' <summary>
    ''' Like the settings dialogs, this stops checks and disables the menu while the modal dialog is
    ''' open.
    ''' </summary>
    Private Sub ShowAbout()
        timCheck.Stop()
        ChangeMenuEnable(False)
        Dim fa As New frmAbout
        fa.ShowDialog()
        ClearMemory()
        ChangeMenuEnable(True)
        RestartTimer()
    End Sub
    ''' <summary>
    ''' Enables or disables every top-level tray menu item. The enabled state of the first item also
    ''' serves as a busy flag: the double-click handler acts only while it is enabled.
    ''' </summary>
    Private Sub ChangeMenuEnable(ByVal enable As Boolean)
        If notifyicon IsNot Nothing And notifyicon.ContextMenu IsNot Nothing Then
            With notifyicon.ContextMenu.MenuItems
                For index As Integer = 0 To .Count - 1
                    .Item(index).Enabled = enable
                Next
            End With
        End If
    End Sub
    ''' <summary>
    ''' The dialog edits the settings object and hands it back. The list form's layout is captured
    ''' before saving so both files are written together, and SetSetting applies a possibly changed
    ''' check interval. The Finally block restores the menu and timer even when saving fails.
    ''' </summary>
    Private Sub ShowOption()
        Try
            timCheck.Stop()
            ChangeMenuEnable(False)
            Dim opSetFrm As New frmOptionSetting
            opSetFrm.Setting = Me.mSetting
            opSetFrm.ShowDialog()
            Me.mSetting = opSetFrm.Setting
            SetListFrmInfo()
            SaveData()
            Me.SetSetting()
            ClearMemory()
        Catch ex As Exception
            MessageWindow.ShowErrorInfo(ex.Message)
        Finally
            Me.ChangeMenuEnable(True)
            Me.RestartTimer()
        End Try
    End Sub
    ''' <summary>
    ''' ShowAccountSetting has no Finally block of its own, so on an exception this wrapper restores
    ''' the menu and the timer.
    ''' </summary>
    Public Sub ShowAccountSelect(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Me.ShowAccountSetting()
        Catch ex As Exception
            MessageWindow.ShowErrorInfo(ex.Message)
            Me.ChangeMenuEnable(True)
            Me.RestartTimer()
        End Try

    End Sub
    ''' <summary>
    ''' Same recovery as ShowAccountSelect, here for the filter dialog.
    ''' </summary>
    Public Sub ShowFilterSelect(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Me.ShowFilterEdit()
        Catch ex As Exception
            MessageWindow.ShowErrorInfo(ex.Message)
            Me.ChangeMenuEnable(True)
            Me.RestartTimer()
        End Try
    End Sub
    Public Sub CheckMailSelect(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            CheckMail()
        Catch ex As Exception
            MessageWindow.ShowErrorInfo(ex.Message)
        End Try

    End Sub
    Public Sub ClearNotifySelect(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Me.ClearNotify()
        Catch ex As Exception
            MessageWindow.ShowErrorInfo(ex.Message)
        End Try
    End Sub
    Public Sub CheckMailAllSelect(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            CheckMail(True)
        Catch ex As Exception
            MessageWindow.ShowErrorInfo(ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Throws FileNotFoundException when the configured mailer path does not exist. Otherwise it
    ''' starts the mailer with the configured arguments, stops the blinking and hides the list.
    ''' </summary>
    Public Sub RunPG()
        If Not IO.File.Exists(Me.mSetting.MailerPath) Then
            Throw New IO.FileNotFoundException("指定されたプログラムが見つかりません")
        End If

        Process.Start(Me.mSetting.MailerPath, mSetting.MailerOption)
        Me.IconAnimation = False
        Me.mFrmList.HideWindow()
    End Sub
    Public Sub RunMailerSelect(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            RunPG()

        Catch ex As Exception
            MessageWindow.ShowErrorInfo(ex.Message)
        End Try

    End Sub
    Public Sub ExitSelect(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Me.Close()
        Catch ex As Exception
            MessageWindow.ShowErrorInfo(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Entry point: the message loop runs for the hidden form, which stays alive until the exit
    ''' menu closes it.
    ''' </summary>
    <STAThread()> _
    Public Shared Sub Main()
        Application.Run(New frmNotifyIcon)
    End Sub

#Region "設定画面を開く"


    ''' <summary>
    ''' Unlike the account and option dialogs, this neither records the list form's layout nor
    ''' reapplies the check interval.
    ''' </summary>
    Private Sub ShowFilterEdit()
        Me.timCheck.Stop()
        Me.ChangeMenuEnable(False)
        Dim setFrm As New frmFilterEdit
        setFrm.Setting = Me.mSetting
        setFrm.ShowDialog()
        Me.mSetting = setFrm.Setting
        SaveData()
        Me.ClearMemory()
        Me.ChangeMenuEnable(True)
        Me.RestartTimer()

    End Sub


    ''' <summary>
    ''' Also called from the Load handler on a first run, when mSetting is a fresh default object.
    ''' </summary>
    Private Sub ShowAccountSetting()
        Me.timCheck.Stop()
        Me.ChangeMenuEnable(False)
        Dim setFrm As New frmAccountSetting
        setFrm.Setting = Me.mSetting
        setFrm.ShowDialog()
        Me.mSetting = setFrm.Setting
        Me.SetListFrmInfo()
        SaveData()
        Me.SetSetting()
        Me.ClearMemory()

        Me.ChangeMenuEnable(True)
        Me.RestartTimer()
    End Sub

#End Region



    Private Sub SetSetting()
        ' The interval is set in minutes: 5 minutes gives 5 × 60000 = 300000 ms.
        Me.timCheck.Interval = Me.mSetting.Interval * 60000
    End Sub
    ''' <summary>
    ''' Runs the configured double-click action only while the menu is enabled, that is, when no
    ''' check or dialog is in progress.
    ''' </summary>
    Private Sub notifyicon_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles notifyicon.DoubleClick
        Try
            If notifyicon.ContextMenu.MenuItems(0).Enabled Then
                timCheck.Stop()
                Select Case Me.mSetting.DblClickTask
                    Case Setting.eDoubleClickTask.CheckMail
                        Me.CheckMail()
                    Case Setting.eDoubleClickTask.RunPG
                        Me.RunPG()
                    Case Setting.eDoubleClickTask.ClearNewNotify
                        Me.ClearNotify()
                End Select
            End If
        Catch ex As Exception
            MessageWindow.ShowErrorInfo(ex.Message)
        Finally
            ' A dialog still open keeps the menus disabled and restarts the timer when it closes.
            If notifyicon.ContextMenu.MenuItems(0).Enabled Then Me.RestartTimer()
        End Try


    End Sub

    Private Sub timCheck_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timCheck.Tick
        Try
            Me.CheckMail()
        Catch ex As Exception
            MessageWindow.ShowErrorInfo(ex.Message)
        End Try
    End Sub

#Region " メール チェック "

    ''' <summary>
    ''' Runs one full check. It shows the communicating image and makes sure the list form exists,
    ''' then for each account it fetches mail, classifies every message and prunes hidden uids. A
    ''' failing account is counted, logged when logging is on and reported, and the loop moves on.
    ''' Afterwards the tooltip shows the counts and the list is drawn if it holds mails. The icon
    ''' blinks only when something is displayable and no account failed. noFilter shows every mail,
    ''' ignoring hidden uids and filters.
    ''' </summary>
    Private Sub CheckMail(Optional ByVal noFilter As Boolean = False)
        If Not mSetting.CommunicateIconOff Then
            notifyicon.Icon = mComunicateIcon
        End If
        Dim errCount As Integer
        Dim errMessage As String
        Dim displayCount As Integer
        Dim hideCount As Integer


        Try
            ' Created is False once the list form has been closed. A new instance needs its
            ' handlers again, and the brief Show then Hide creates its window so it can be drawn
            ' later.
            If Not mFrmList.Created Then
                mFrmList = New frmMailList()
                Me.AddEventHandler()
                mFrmList.Show()
                mFrmList.Hide()
            End If
            Me.mFrmList.Clear()
            ' The timer is stopped so that a tick cannot start a second check while this one runs;
            ' the Finally block restarts it.
            Me.timCheck.Stop()
            ChangeMenuEnable(False)
            For Each ac As AccountSetting In Me.mSetting.Account.Values
                Try
                    Dim mc As MailControl
                    If ac.Protocol = AccountSetting.ProtocolName.Imap Then
                        mc = GetMail(New ImapMailControl, ac)
                    Else
                        mc = GetMail(New PopMailController, ac)
                    End If
                    Me.MakeMailList(ac, mc, displayCount, hideCount, noFilter)
                    ' Runs after MakeMailList on the same controller, and it rewinds that
                    ' controller itself.
                    CleanUpUidList(ac, mc)
                Catch ex As Exception
                    errCount += 1
                    errMessage = ""
                    ' Messages are joined without separators, and errMessage keeps only the last
                    ' failed account's text for the tooltip.
                    Do
                        errMessage &= ex.Message
                        ex = ex.InnerException
                    Loop While Not ex Is Nothing
                    If mSetting.LogOutput Then
                        With New Logger()
                            .PutLog(errMessage)
                            .Close()
                        End With
                    End If

                    Me.ShowCommunicationError(errMessage)
                End Try
            Next
        Catch ex As Exception
            Throw ex
        Finally
            Me.RestartTimer()
            Me.ChangeMenuEnable(True)
        End Try

        Try
            Me.notifyicon.Text = "新着 : " & displayCount.ToString() & "件　非通知 : " & hideCount.ToString() & "件"

            If 0 < Me.mFrmList.Count Then
                Me.mFrmList.Setting = Me.mSetting
                mFrmList.GUISetting = Me.mGUISetting
                Me.mFrmList.DrawForm()
            End If

            If 0 < displayCount And errCount = 0 Then
                Me.IconAnimation = True
            Else
                Me.IconAnimation = False
            End If


            If 0 < errCount And Not Me.mSetting.ErrorIconOff Then
                notifyicon.Icon = mErrorIcon
                Dim iconText As String
                iconText = notifyicon.Text & ControlChars.CrLf & errMessage
                ' NotifyIcon text is limited to 63 characters, so a longer text with the error
                ' appended is cut to its first 63.
                If iconText.Length < 64 Then
                    notifyicon.Text = iconText
                Else
                    notifyicon.Text = iconText.Substring(0, 63)
                End If
            End If
            Me.ChangeMenuEnable(True)
            Me.RestartTimer()
        Catch ex As Exception
            MessageWindow.ShowErrorInfo("新着一覧表示中にエラー発生" & ControlChars.CrLf & ex.Message & ControlChars.CrLf & ex.Source)
            timCheck.Start()
            Me.ChangeMenuEnable(True)
        End Try


    End Sub
    ''' <summary>
    ''' Removes every uid that is no longer on the server from the account's hidden uid list, so the
    ''' list does not grow without bound. Each hidden uid rescans the mail list from the first mail,
    ''' which costs hidden × mails comparisons. Removal waits for a second loop because the list
    ''' cannot change while it is being enumerated.
    ''' </summary>
    Private Sub CleanUpUidList(ByVal ac As AccountSetting, ByVal mc As MailControl)
        Dim deletedUidList As New ArrayList
        For Each uid As String In ac.HideUidList
            Dim existed As Boolean = False
            With mc
                .MoveFirstMail()
                Do While .HasNextMail()
                    Dim mi As MailItem = .GetNextMail()
                    If mi.Uid = uid Then
                        existed = True
                        Exit Do
                    End If
                Loop

                If Not existed Then
                    deletedUidList.Add(uid)
                End If

            End With
        Next uid
        For Each uid As String In deletedUidList
            ac.HideUidList.Remove(uid)
        Next uid

        ac.HideUidList.TrimToSize()
    End Sub
    ''' <summary>
    ''' Clears the account's last-notified uids, then classifies each mail from the controller's
    ''' current position. It is called right after GetMail, before anything moves the cursor.
    ''' </summary>
    Private Sub MakeMailList(ByVal ac As AccountSetting, _
                         ByVal mc As MailControl, ByRef displayCount As Integer, ByRef hideCount As Integer, _
                         ByVal noFilter As Boolean)
        ac.ClearLastUid()
        With mc
            Do While .HasNextMail()
                Dim mi As MailItem = .GetNextMail()
                Me.MakeMailListSub(ac, mi, displayCount, hideCount, noFilter)
            Loop
        End With
    End Sub

    ''' <summary>
    ''' Tests run in this order: noFilter adds every mail; otherwise a hidden uid, then a filter
    ''' match, counts the mail as hidden; with the list turned off a mail is only counted and
    ''' recorded; otherwise it is tagged with the account title and listed. Only mails counted as
    ''' displayed are recorded with AddLastUid.
    ''' </summary>
    Private Sub MakeMailListSub(ByVal ac As AccountSetting, _
        ByVal mi As MailItem, ByRef displayCount As Integer, ByRef hideCount As Integer, _
        ByVal noFilter As Boolean)

        If noFilter Then
            Me.mFrmList.Add(mi)
            ac.AddLastUid(mi.Uid)
            displayCount += 1
            Exit Sub
        End If


        If ac.IsHideUid(mi.Uid) Then
            hideCount += 1
            Exit Sub
        End If

        If mSetting.Filter.Verify(mi) Then
            'フィルタに一致した場合
            hideCount += 1
            Exit Sub
        End If

        If Not mSetting.ListUse Then
            '一覧表示を行わない
            ac.AddLastUid(mi.Uid)
            displayCount += 1
            Exit Sub
        End If

        mi.AccountName = ac.Title
        Me.mFrmList.Add(mi)
        ac.AddLastUid(mi.Uid)
        displayCount += 1
    End Sub


    ''' <summary>
    ''' Configures the controller from the account, then connects, logs in, searches and logs out; a
    ''' failed login or a search result of -1 throws. Any exception is rethrown as an IOException
    ''' naming the account, with the cause as its inner exception. The Finally block always closes
    ''' the connection and, when logging is on, drains the controller's log lines into the log.
    ''' </summary>
    Private Function GetMail(ByVal mc As MailControl, ByVal ac As AccountSetting) As MailControl
        With mc
            Try
                .ServerName = ac.Server
                .PortNumber = ac.Port
                .UserID = ac.User
                .Password = ac.Password
                ' A nonzero timeout in seconds is converted to milliseconds, so 30 becomes 30000;
                ' zero skips the assignment.
                If Me.mSetting.TimeOut Then
                    .TimeOut = Me.mSetting.TimeOut * 1000
                End If

                .Connect()
                If Not .Login() Then
                    Throw New IO.IOException("ログインに失敗しました")
                End If
                If .SearchMail() = -1 Then
                    Throw New IO.IOException("メールの確認に失敗しました")
                End If
                .Logout()
                Return mc
            Catch ex As Exception
                Throw New IO.IOException(ac.Title & "でエラーが発生しました", ex)
            Finally
                .Close()
                If mSetting.LogOutput Then
                    With New Logger()
                        Do While mc IsNot Nothing AndAlso mc.HasNextLog
                            .Put(mc.GetNextLog)
                        Loop
                        .Close()
                    End With
                End If
            End Try

        End With

    End Function

    ''' <summary>
    ''' Error popups are skipped when turned off, but the failure still counts toward the error icon
    ''' in CheckMail.
    ''' </summary>
    Private Sub ShowCommunicationError(ByVal msg As String)
        If Me.mSetting.ErrorOff Then Exit Sub

        MessageWindow.ShowErrorInfo(msg)
    End Sub

    ''' <summary>
    ''' Works only while the list form is alive: it records the form's position, size and column
    ''' widths into the GUI settings and writes them at once. It is also hooked to the list form's
    ''' FormClosing, so the layout survives closing that form.
    ''' </summary>
    Private Sub SetListFrmInfo()
        If Me.mFrmList IsNot Nothing AndAlso Me.mFrmList.Created Then
            Dim columnWidthes As New System.Collections.ArrayList
            For Each item As ColumnHeader In Me.mFrmList.lstMailList.Columns
                columnWidthes.Add(item.Width)
            Next
            Me.mGUISetting.ListPos = New System.Drawing.Point(Me.mFrmList.Left, Me.mFrmList.Top)
            Me.mGUISetting.ListSize = Me.mFrmList.Size
            Me.mGUISetting.ListColumn.ColumnWidthes = columnWidthes
            Me.SaveGUISetting()
        End If
    End Sub

    ''' <summary>
    ''' Alternates between the normal and new-mail images on each tick, which produces the blink.
    ''' </summary>
    Private Sub timAnimation_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timAnimation.Tick
        Try
            If mIsNew Then
                notifyicon.Icon = mNormalIcon
                mIsNew = False
            Else
                notifyicon.Icon = mNewIcon
                mIsNew = True
            End If
        Catch ex As Exception
            MessageWindow.ShowErrorInfo(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Startup order matters: the single-instance check comes first, then the settings load, the
    ''' interval, and finally the tray menu, which reads the pause flag. A missing or cleared
    ''' settings file opens the account dialog at once. Any failure here shows the message and
    ''' exits.
    ''' </summary>
    Private Sub frmNotifyIcon_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.Icon = mNormalIcon
            mMutexObj = New Mutex(False, cMutexName)
            ' WaitOne with a zero timeout only tests ownership; False means another instance holds
            ' the mutex, and End stops this process.
            If Not mMutexObj.WaitOne(0, False) Then
                MessageWindow.ShowErrorInfo("複数起動することはできません。")
                End
            End If
            Me.AddEventHandler()
            Me.LoadSetting()
            If Me.mSetting Is Nothing Then
                Me.mSetting = New Setting()
                Me.ShowAccountSetting()
            End If
            Me.SetSetting()
            Me.mFrmList.Setting = Me.mSetting
            Me.mFrmList.GUISetting = Me.mGUISetting
            Me.Initializenotifyicon()
            Me.notifyicon.Visible = True
            Me.Text = Application.ProductName
            If Me.mSetting.AtOnce Then
                Me.CheckMail()
            End If
            Me.ClearMemory()
            If Me.mSetting.Pause Then
                Me.timCheck.Enabled = False
            Else
                Me.timCheck.Enabled = True
            End If
        Catch ex As Exception
            MessageWindow.ShowErrorInfo(ex.Message)
            Application.Exit()
        End Try
    End Sub

    ''' <summary>
    ''' Wires list-form events: closing saves the form's layout, a double-click clears
    ''' notifications, and adding a filter saves the settings.
    ''' </summary>
    Private Sub AddEventHandler()
        AddHandler mFrmList.FormClosing, AddressOf SetListFrmInfo
        AddHandler mFrmList.DoubleClickedWindow, AddressOf ClearNotify
        AddHandler mFrmList.FilterAdding, AddressOf AddFilter
    End Sub

    Private Sub AddFilter()
        SaveData()
    End Sub

    ''' <summary>
    ''' Setting True starts the blink timer; setting False stops it and restores the normal image.
    ''' The getter returns the current blink phase, not whether blinking is running.
    ''' </summary>
    Public Property IconAnimation() As Boolean
        Get
            Return mIsNew
        End Get
        Set(ByVal value As Boolean)
            If value Then
                Me.timAnimation.Start()
            Else
                Me.timAnimation.Stop()
                notifyicon.Icon = mNormalIcon
                mIsNew = False
            End If
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Marks the current notifications as seen: EntryHideUid runs on every account, the blinking
    ''' stops and the list is hidden.
    ''' </summary>
    Private Sub ClearNotify()
        SyncLock mLockObj
            ClearMemory()
            For Each ac As AccountSetting In mSetting.Account.Values
                ac.EntryHideUid()
            Next
            Me.IconAnimation = False
            If Me.mFrmList IsNot Nothing Then
                Me.mFrmList.HideWindow()
            End If

        End SyncLock
    End Sub
    ''' <summary>
    ''' Minimizing a window makes Windows trim the process working set. The hidden form is briefly
    ''' shown, restored and minimized to trigger that, then hidden again.
    ''' </summary>
    Private Sub ClearMemory()
        Me.Show()
        Me.Location = New Point(Screen.PrimaryScreen.Bounds.Bottom, Screen.PrimaryScreen.Bounds.Right)
        Me.WindowState = FormWindowState.Normal
        Me.WindowState = FormWindowState.Minimized
        Me.Hide()
    End Sub


    ''' <summary>
    ''' Timers stop first so that no check runs during the save, and the close is cancelled when
    ''' SaveData fails so settings are not lost.
    ''' </summary>
    Private Sub frmNotifyIcon_Closing( _
    ByVal sender As Object, _
    ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing, frmNotifyIcon.Closing
        Try


            Me.timAnimation.Stop()
            Me.timCheck.Stop()
            SetListFrmInfo()
            If Not SaveData() Then
                e.Cancel = True
                Exit Sub
            End If
        Catch ex As Exception
            MessageWindow.ShowErrorInfo(ex.Message)
        End Try
    End Sub

    Private Sub frmNotifyIcon_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        ' Hiding the icon removes it from the tray at once, instead of leaving it there until the
        ' mouse passes over it.
        notifyicon.Visible = False
    End Sub


    ''' <summary>
    ''' Shows the top-level message, then writes every exception in the inner chain to the error
    ''' log.
    ''' </summary>
    Private Sub UnhandledError(ByVal sender As Object, ByVal args As UnhandledExceptionEventArgs)
        Dim ex As Exception = DirectCast(args.ExceptionObject, Exception)
        MessageWindow.ShowErrorInfo(ex.Message)
        Dim inner As Exception
        Dim errLogger As New Logger
        inner = ex
        Do While Not inner Is Nothing
            errLogger.PutErrorLog("致命的エラー", inner)
            inner = inner.InnerException
        Loop
    End Sub


    ''' <summary>
    ''' Domain whose UnhandledException event the constructor subscribes to.
    ''' </summary>
    Private mCurrentDomain As AppDomain

    ''' <summary>
    ''' Windows message identifier for WM_ENDSESSION, sent when the user session ends.
    ''' </summary>
    Private Const WM_ENDSESSION As Integer = &H16


End Class
