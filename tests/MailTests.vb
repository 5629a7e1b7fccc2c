Imports System.IO
Imports System.Reflection

''' <summary>Checking mail from the tray menu against the loopback Dovecot, and the new-mail list.</summary>
Public Class MailTests

    ''' <summary>
    ''' Builds a Setting that holds the given accounts, keyed by Title, and saves it to the user
    ''' folder before the program starts. Hashtable.Add throws on a duplicate key, so each account
    ''' passed needs its own title. ShowSecond 60 with DisableFade keeps the list window open and
    ''' fully opaque while the assertions run. The value is returned so a test can change more
    ''' fields, but those changes only reach the program if SaveSetting is called again.
    ''' </summary>
    Private Shared Function Prepared(ByVal folder As String, ByVal ParamArray accounts() As AccountSetting) As Setting
        Dim value As New Setting()
        value.Account = New Hashtable()
        For Each ac As AccountSetting In accounts
            value.Account.Add(ac.Title, ac)
        Next
        value.ShowSecond = 60
        value.DisableFade = True
        SaveSetting(folder, value)
        Return value
    End Function

    ''' <summary>
    ''' Reads the program's private mFrmList field by reflection, so the tests work on the list
    ''' window the tray itself owns.
    ''' </summary>
    Private Shared Function List(ByVal program As frmNotifyIcon) As frmMailList
        Return CType(GetField(program, "mFrmList"), frmMailList)
    End Function

    ''' <summary>
    ''' Turns each row into "account|from|subject" (the row text, then sub-items 1 and 2), so that a
    ''' whole row can be matched against one string.
    ''' </summary>
    Private Shared Function Rows(ByVal program As frmNotifyIcon) As String()
        Return List(program).lstMailList.Items.Cast(Of ListViewItem)().Select(
            Function(row) row.Text & "|" & row.SubItems(1).Text & "|" & row.SubItems(2).Text).ToArray()
    End Function

    <Fact>
    Public Sub EveryAccountIsCheckedAndAFailingOneShowsItsError()
        Dim folder As String = NewUserFolder()
        ' Changing only the port of an otherwise ordinary account makes it fail. One check
        ' therefore covers two working accounts and one failing account together.
        Dim broken As AccountSetting = Account("broken", AccountSetting.ProtocolName.Pop3)
        broken.Port = 10999
        Dim value As Setting = Prepared(folder, Account("pop", AccountSetting.ProtocolName.Pop3), Account("imap", AccountSetting.ProtocolName.Imap), broken)
        ' Logging is switched on after Prepared has already saved the setting, so the setting is
        ' saved a second time.
        value.LogOutput = True
        SaveSetting(folder, value)
        Run(Sub()
                Dim program As frmNotifyIcon = Nothing
                Dim tray As NotifyIcon = Start(program)
                ' This reply is queued before the click because the error message for the failing
                ' account appears during the check.
                Answer(Reply(DialogResult.OK))
                Click(program, "いますぐ確認")
                Assert.Contains("brokenでエラーが発生しました", Messages(0))
                ' Four new mails means two from each working account and none from the failing
                ' one. Only the start of the tray text is compared.
                Assert.StartsWith("新着 : 4件　非通知 : 0件", tray.Text)
                ' After a failed account, the tray is expected to show the exact icon object held
                ' in mErrorIcon.
                Assert.Same(GetField(program, "mErrorIcon"), tray.Icon)
                Dim shown As String() = Rows(program)
                Assert.Equal(4, shown.Length)
                Assert.Contains("imap|山田太郎 <taro@example.jp>|日本語の件名です", shown)
                Assert.Contains("pop|News Letter <news@lists.example.com>|Weekly news", shown)
                Assert.True(List(program).Visible)
                Click(program, "終了")
            End Sub)
        ' The log is read after Run returns, once the program has exited. Both the POP PASS
        ' command and the IMAP LOGIN command must appear with the password masked, and the plain
        ' password must not appear anywhere.
        Dim log As String = File.ReadAllText(Path.Combine(folder, "Log.txt"))
        Assert.Contains("PASS *****", log)
        Assert.Contains("LOGIN ""alice"" *****", log)
        Assert.Contains("brokenでエラーが発生しました", log)
        Assert.DoesNotContain("secret", log)
    End Sub

    <Fact>
    Public Sub AFilterFromTheDialogHidesMailButCheckIncludingHiddenListsIt()
        Dim folder As String = NewUserFolder()
        Dim value As Setting = Prepared(folder, Account("imap", AccountSetting.ProtocolName.Imap))
        ' With AtOnce set, the tray already reports two new mails and animates right after Start,
        ' before any menu item is clicked.
        value.AtOnce = True
        value.ErrorIconOff = True
        SaveSetting(folder, value)
        Run(Sub()
                Dim program As frmNotifyIcon = Nothing
                Dim tray As NotifyIcon = Start(program)
                Assert.Equal("新着 : 2件　非通知 : 0件", tray.Text)
                Assert.True(program.timAnimation.Enabled)
                ' Drives the filter dialog: it selects the root node, adds an AND condition, and
                ' matches "weekly" in the Subject header. Accepting the dialog stores the filter.
                Answer(Sub(form)
                           Dim dialog As com.evvavo.frmFilterEdit = CType(form, com.evvavo.frmFilterEdit)
                           dialog.tvFilter.SelectedNode = dialog.tvFilter.Nodes(0)
                           dialog.btnAddAnd.PerformClick()
                           dialog.cboHeader.Text = "Subject"
                           dialog.txtString.Text = "weekly"
                           dialog.btnAccept.PerformClick()
                       End Sub)
                Click(program, "フィルタ設定")
                Click(program, "いますぐ確認")
                ' The filtered mail now counts as hidden instead of new. The match ignores case,
                ' because the data's subject is "Weekly news".
                Assert.Equal("新着 : 1件　非通知 : 1件", tray.Text)
                ' Checking with hidden mail included brings the filtered mail back as new, and it
                ' shows as a second row in the list.
                Click(program, "非通知も含めて確認")
                Assert.Equal("新着 : 2件　非通知 : 0件", tray.Text)
                Assert.Equal(2, Rows(program).Length)
                Click(program, "終了")
            End Sub)
    End Sub

    <Fact>
    Public Sub ClearingTheNotificationHidesTheMailsFromLaterChecks()
        Dim folder As String = NewUserFolder()
        Prepared(folder, Account("pop", AccountSetting.ProtocolName.Pop3))
        Run(Sub()
                Dim program As frmNotifyIcon = Nothing
                Dim tray As NotifyIcon = Start(program)
                ' The first check finds both POP mails and starts the tray animation.
                Click(program, "いますぐ確認")
                Assert.True(program.timAnimation.Enabled)
                ' Clearing the notification stops the animation and hides the list. The next check
                ' then counts both mails as hidden rather than new.
                Click(program, "新着通知クリア")
                Assert.False(program.timAnimation.Enabled)
                Assert.False(List(program).Visible)
                Click(program, "いますぐ確認")
                Assert.Equal("新着 : 0件　非通知 : 2件", tray.Text)
                Click(program, "終了")
            End Sub)
    End Sub

    <Fact>
    Public Sub PauseStopsTheTimerAndAgainRestartsIt()
        Dim folder As String = NewUserFolder()
        Prepared(folder, Account("pop", AccountSetting.ProtocolName.Pop3))
        Run(Sub()
                Dim program As frmNotifyIcon = Nothing
                Start(program)
                Assert.True(program.timCheck.Enabled)
                Click(program, "チェックを一時停止")
                Assert.False(program.timCheck.Enabled)
                ' The menu item at index 6 is expected to carry the pause check mark, which
                ' follows the state of timCheck.
                Assert.True(Tray(program).ContextMenu.MenuItems(6).Checked)
                Click(program, "チェックを一時停止")
                Assert.True(program.timCheck.Enabled)
                Assert.False(Tray(program).ContextMenu.MenuItems(6).Checked)
                Click(program, "終了")
            End Sub)
    End Sub

    <Fact>
    Public Sub TheListFiltersFromItsMenuHidesInTimeAndKeepsItsGeometry()
        Dim folder As String = NewUserFolder()
        Dim value As Setting = Prepared(folder, Account("pop", AccountSetting.ProtocolName.Pop3))
        ' ShowSecond 1 with fading on lets the window hide by itself within the test. Right after
        ' the check, the window is still fully opaque.
        value.ShowSecond = 1
        value.DisableFade = False
        SaveSetting(folder, value)
        Run(Sub()
                Dim program As frmNotifyIcon = Nothing
                Start(program)
                Click(program, "いますぐ確認")
                Dim window As frmMailList = List(program)
                Assert.Equal(1.0, window.Opacity)
                ' Row 1 feeds miDomain, which adds a filter on its sender's domain. Row 0 feeds
                ' miToFilter, which adds a filter on the To header. Together these filters hide
                ' both mails on the next check.
                window.lstMailList.Items(1).Selected = True
                window.miDomain.PerformClick()
                window.lstMailList.Items(0).Selected = True
                window.miToFilter.PerformClick()
                ' The position and column width are changed before the window hides. The
                ' assertions on gui.bin after exit show that both are kept.
                window.Left = 40
                window.Top = 50
                window.lstMailList.Columns(2).Width = 123
                WaitFor(Function() Not window.Visible)
                Click(program, "いますぐ確認")
                Assert.Equal("新着 : 0件　非通知 : 2件", Tray(program).Text)
                Click(program, "終了")
            End Sub)
        ' setting.bin is expected to hold the two filters in the order they were added: the domain
        ' filter first, then the To filter.
        Dim saved As Setting = LoadSetting(Path.Combine(folder, "setting.bin"))
        Dim filters As ArrayList = saved.Filter.GetFilterArray()
        Assert.Equal("@lists.example.com", CType(filters(0), MailFilter).TargetString)
        Assert.Equal("To", CType(filters(1), MailFilter).HeaderName)
        Using stream As Stream = File.OpenRead(Path.Combine(folder, "gui.bin"))
            Dim gui As NemchiCore.GUISetting = CType(New Runtime.Serialization.Formatters.Binary.BinaryFormatter().Deserialize(stream), NemchiCore.GUISetting)
            Assert.Equal(New Drawing.Point(40, 50), gui.ListPos)
            Assert.Equal(123, gui.ListColumn.ColumnWidthes(2))
        End Using
    End Sub

    <Fact>
    Public Sub DoubleClickingTheListClearsTheNotification()
        Dim folder As String = NewUserFolder()
        Prepared(folder, Account("pop", AccountSetting.ProtocolName.Pop3))
        Run(Sub()
                Dim program As frmNotifyIcon = Nothing
                Start(program)
                Click(program, "いますぐ確認")
                ' The list's protected OnDoubleClick is called directly. It has the same effect as
                ' clearing the notification from the tray menu.
                CallPrivate(List(program).lstMailList, "OnDoubleClick", EventArgs.Empty)
                Assert.False(List(program).Visible)
                Assert.False(program.timAnimation.Enabled)
                Click(program, "いますぐ確認")
                Assert.Equal("新着 : 0件　非通知 : 2件", Tray(program).Text)
                Click(program, "終了")
            End Sub)
    End Sub

    <Fact>
    Public Sub RunMailerStartsTheProgramOrSaysItIsMissing()
        Dim folder As String = NewUserFolder()
        Dim value As Setting = Prepared(folder, Account("pop", AccountSetting.ProtocolName.Pop3))
        ' The mailer path points at a file that does not exist, so the first launch shows a "not
        ' found" message.
        value.MailerPath = Path.Combine(folder, "missing")
        SaveSetting(folder, value)
        Dim marker As String = Path.Combine(folder, "started")
        Run(Sub()
                Dim program As frmNotifyIcon = Nothing
                Start(program)
                Answer(Reply(DialogResult.OK))
                Click(program, "メーラー起動")
                Assert.Contains("指定されたプログラムが見つかりません", Messages(0))
                ' The live setting object is changed in place without saving it. The next launch
                ' runs /bin/sh with -c, and the marker file it creates proves that both the path
                ' and the options were passed.
                Dim used As Setting = CType(GetField(program, "mSetting"), Setting)
                used.MailerPath = "/bin/sh"
                used.MailerOption = "-c ""touch '" & marker & "'"""
                Click(program, "メーラー起動")
                WaitFor(Function() File.Exists(marker))
                Click(program, "終了")
            End Sub)
    End Sub

    <Fact>
    Public Sub DoubleClickingTheTrayIconDoesTheChosenTask()
        Dim folder As String = NewUserFolder()
        Dim value As Setting = Prepared(folder, Account("pop", AccountSetting.ProtocolName.Pop3))
        value.DblClickTask = Setting.eDoubleClickTask.CheckMail
        SaveSetting(folder, value)
        Run(Sub()
                Dim program As frmNotifyIcon = Nothing
                Dim tray As NotifyIcon = Start(program)
                ' NotifyIcon's protected OnDoubleClick is called by reflection so that the
                ' double-click handler can be triggered from code.
                Dim doubleClick As MethodInfo = GetType(NotifyIcon).GetMethod("OnDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance)
                doubleClick.Invoke(tray, New Object() {EventArgs.Empty})
                Assert.Equal("新着 : 2件　非通知 : 0件", tray.Text)
                ' The live setting is switched to ClearNewNotify, so the second double-click stops
                ' the animation instead of checking.
                CType(GetField(program, "mSetting"), Setting).DblClickTask = Setting.eDoubleClickTask.ClearNewNotify
                doubleClick.Invoke(tray, New Object() {EventArgs.Empty})
                Assert.False(program.timAnimation.Enabled)
                ' While a dialog is open a double-click is ignored and the timer stays stopped.
                Answer(Sub(form)
                           doubleClick.Invoke(tray, New Object() {EventArgs.Empty})
                           Assert.False(program.timCheck.Enabled)
                           CType(form, com.evvavo.frmOptionSetting).btnCancel.PerformClick()
                       End Sub)
                ' The options dialog that this menu item opens is answered by the handler above.
                ' That handler cancels the dialog, so no option is changed.
                Click(program, "オプション設定")
                Click(program, "終了")
            End Sub)
    End Sub

End Class
