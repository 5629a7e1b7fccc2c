Imports System.IO
Imports System.Reflection

''' <summary>The account, option, filter and About dialogs, opened from the tray menu.</summary>
Public Class DialogTests

    Private Shared Function Prepared(ByVal folder As String) As Setting
        Dim value As New Setting()
        value.Account = New Hashtable()
        value.Account.Add("pop", Account("pop", AccountSetting.ProtocolName.Pop3))
        SaveSetting(folder, value)
        Return value
    End Function

    ''' <summary>Starts the program, clicks the menu item with the dialog's answers, exits.</summary>
    Private Shared Function Use(ByVal folder As String, ByVal item As String, ByVal ParamArray steps() As Action(Of Form)) As Setting
        ' The setting is read from the program's private mSetting field after the menu item has
        ' run and before exit. Callers can then check what stayed in memory even when a dialog was
        ' cancelled and nothing was saved.
        Dim used As Setting = Nothing
        Run(Sub()
                Dim program As frmNotifyIcon = Nothing
                Start(program)
                ' The answers are handed over before Click, so they are ready by the time the
                ' clicked menu item opens its dialog.
                Answer(steps)
                Click(program, item)
                used = CType(GetField(program, "mSetting"), Setting)
                Click(program, "終了")
            End Sub)
        Return used
    End Function

    <Fact>
    Public Sub AccountsAreAddedRenamedAndDeletedOnAccept()
        ' After the whole sequence, only an IMAP account titled imap should remain in the saved
        ' file.
        Dim folder As String = NewUserFolder()
        Prepared(folder)
        Use(folder, "アカウント設定",
            Sub(form)
                Dim dialog As frmAccountSetting = CType(form, frmAccountSetting)
                dialog.btnNew.PerformClick()
                ' A new account starts with a placeholder title before it is given a name.
                Assert.Equal("[設定1]", dialog.cboTitle.Text)
                dialog.txtServer.Text = "127.0.0.1"
                dialog.txtUser.Text = "alice"
                dialog.txtPass.Text = "secret"
                dialog.rdbImap.PerformClick()
                ' Leave runs on the password box before the title is edited, and the saved
                ' password assertion depends on that.
                Leave(dialog.txtPass)
                dialog.cboTitle.Text = "imap"
                Leave(dialog.cboTitle)
                dialog.cboTitle.SelectedItem = "pop"
                ' The original pop account is selected and deleted, so the renamed account is the
                ' only one left.
                dialog.btnDelete.PerformClick()
                dialog.btnAccept.PerformClick()
            End Sub)
        Dim saved As Setting = LoadSetting(Path.Combine(folder, "setting.bin"))
        Assert.Equal(New String() {"imap"}, saved.Account.Keys.Cast(Of String)().ToArray())
        Dim imap As AccountSetting = CType(saved.Account("imap"), AccountSetting)
        Assert.Equal(AccountSetting.ProtocolName.Imap, imap.Protocol)
        ' 143 is the standard IMAP port, so choosing the IMAP button is expected to set it.
        Assert.Equal(143, imap.Port)
        Assert.Equal("secret", imap.Password)
    End Sub

    <Fact>
    Public Sub DeletingTheLastAccountLeavesAFreshOne()
        Dim folder As String = NewUserFolder()
        Prepared(folder)
        Dim used As Setting = Use(folder, "アカウント設定",
            Sub(form)
                Dim dialog As frmAccountSetting = CType(form, frmAccountSetting)
                ' Deleting the only account is expected to leave a blank one with the placeholder
                ' title instead of an empty list.
                dialog.btnDelete.PerformClick()
                Assert.Equal("[設定1]", dialog.cboTitle.Text)
                Assert.Equal("", dialog.txtServer.Text)
                dialog.btnCancel.PerformClick()
            End Sub)
        ' The setting returned by Use is the in-memory one, and Cancel has left its pop account
        ' untouched.
        Assert.Equal("127.0.0.1", CType(used.Account("pop"), AccountSetting).Server)
    End Sub

    <Fact>
    Public Sub AnEmptyServerIsRefusedAndCancelKeepsTheAccount()
        Dim folder As String = NewUserFolder()
        Prepared(folder)
        Dim used As Setting = Use(folder, "アカウント設定",
            Sub(form)
                Dim dialog As frmAccountSetting = CType(form, frmAccountSetting)
                dialog.txtServer.Text = ""
                Leave(dialog.txtServer)
                dialog.btnAccept.PerformClick()
                dialog.btnCancel.PerformClick()
            End Sub,
            Reply(DialogResult.OK))
        Assert.Contains("いずれかが空欄です", Messages(0))
        Assert.Equal("127.0.0.1", CType(used.Account("pop"), AccountSetting).Server)
    End Sub

    <Fact>
    Public Sub AnEmptyPasswordIsNotStoredAndIsAskedForAtStart()
        Dim folder As String = NewUserFolder()
        Prepared(folder)
        Use(folder, "アカウント設定",
            Sub(form)
                Dim dialog As frmAccountSetting = CType(form, frmAccountSetting)
                dialog.txtPass.Text = ""
                Leave(dialog.txtPass)
                dialog.btnAccept.PerformClick()
            End Sub,
            Reply(DialogResult.OK))
        ' An empty password is accepted after a notice about not storing it. The account is then
        ' saved with NoSavePassword set and an empty password.
        Assert.Contains("パスワードを記憶しない", Messages(0))
        Dim saved As AccountSetting = CType(LoadSetting(Path.Combine(folder, "setting.bin")).Account("pop"), AccountSetting)
        Assert.True(saved.NoSavePassword)
        Assert.Equal("", saved.Password)
        Run(Sub()
                Dim program As frmNotifyIcon = Nothing
                ' In this second run the answer is registered before Start, because the password
                ' prompt appears during startup rather than from a menu click.
                Answer(Sub(form)
                           Dim ask As frmConfirmPassword = CType(form, frmConfirmPassword)
                           Assert.Equal("pop", ask.AccountName)
                           ask.txtPassword.Text = "typed"
                           ask.btnOK.PerformClick()
                       End Sub)
                Start(program)
                Dim account As AccountSetting = CType(CType(GetField(program, "mSetting"), Setting).Account("pop"), AccountSetting)
                ' The password typed at the prompt reaches the in-memory account, while the saved
                ' file still holds none.
                Assert.Equal("typed", account.Password)
                Click(program, "終了")
            End Sub)
    End Sub

    <Fact>
    Public Sub OptionsLoadFromAndSaveToTheSettingAndTheIntervalTakesEffect()
        Dim folder As String = NewUserFolder()
        Dim value As Setting = Prepared(folder)
        ' These values are saved before the program starts, so the dialog's Load has to show them.
        value.ShowSecond = 12
        value.DblClickTask = Setting.eDoubleClickTask.RunPG
        value.MailerPath = "/bin/true"
        SaveSetting(folder, value)
        Dim interval As Integer
        Run(Sub()
                Dim program As frmNotifyIcon = Nothing
                Start(program)
                Answer(Sub(form)
                           Dim dialog As com.evvavo.frmOptionSetting = CType(form, com.evvavo.frmOptionSetting)
                           ' NumericUpDown.Value is a Decimal, so the expected value is written as
                           ' 12D.
                           Assert.Equal(12D, dialog.numShowSecond.Value)
                           Assert.True(dialog.rdbDoRunPRG.Checked)
                           Assert.Equal("/bin/true", dialog.txtRunPg.Text)
                           dialog.numInterval.Value = 9
                           ' Setting Checked in code does not raise Click, so no log warning box
                           ' appears that would need a reply.
                           dialog.chkLogOutput.Checked = True
                           dialog.chkNonList.Checked = True
                           dialog.rdbDoNewClear.Checked = True
                           ' With the timeout box unchecked, Accept forces the value to 0 before
                           ' saving.
                           dialog.chkTimeOut.Checked = False
                           dialog.btnAccept.PerformClick()
                       End Sub)
                Click(program, "オプション設定")
                ' The check interval is read while the program is still running, which shows the
                ' new value is applied immediately and not only stored.
                interval = program.timCheck.Interval
                Click(program, "終了")
            End Sub)
        ' Interval is kept in minutes and the timer works in milliseconds, so 9 minutes becomes 9
        ' * 60000 = 540000.
        Assert.Equal(9 * 60000, interval)
        Dim saved As Setting = LoadSetting(Path.Combine(folder, "setting.bin"))
        Assert.Equal(9, saved.Interval)
        Assert.True(saved.LogOutput)
        ' Checking chkNonList saves ListUse as its inverse, False.
        Assert.False(saved.ListUse)
        Assert.Equal(Setting.eDoubleClickTask.ClearNewNotify, saved.DblClickTask)
        Assert.Equal(0, saved.TimeOut)
    End Sub

    <Fact>
    Public Sub OptionsCancelChangesNothing()
        Dim folder As String = NewUserFolder()
        Prepared(folder)
        Dim used As Setting = Use(folder, "オプション設定",
            Sub(form)
                Dim dialog As com.evvavo.frmOptionSetting = CType(form, com.evvavo.frmOptionSetting)
                dialog.numInterval.Value = 9
                dialog.btnCancel.PerformClick()
            End Sub)
        ' The dialog's value was changed to 9, but Cancel left the in-memory Interval at the 5
        ' from Prepared.
        Assert.Equal(5, used.Interval)
    End Sub

    ''' <summary>
    ''' Fills in the header and text of the condition currently being edited in the filter dialog.
    ''' </summary>
    Private Shared Sub SetCondition(ByVal dialog As com.evvavo.frmFilterEdit, ByVal header As String, ByVal text As String)
        dialog.cboHeader.Text = header
        dialog.txtString.Text = text
    End Sub

    <Fact>
    Public Sub TheFilterTreeIsEditedAndAccepted()
        Dim folder As String = NewUserFolder()
        Prepared(folder)
        Use(folder, "フィルタ設定",
            Sub(form)
                Dim dialog As com.evvavo.frmFilterEdit = CType(form, com.evvavo.frmFilterEdit)
                Dim top As TreeNode = dialog.tvFilter.Nodes(0)
                dialog.tvFilter.SelectedNode = top
                ' AND and OR nodes are added, one of them is deleted, and a branch is switched
                ' off. The assertions after the dialog closes check the tree that results.
                dialog.btnAddAnd.PerformClick()
                SetCondition(dialog, "From", "news")
                Dim fromNode As TreeNode = dialog.tvFilter.SelectedNode
                ' The node text joins the header and the search text.
                Assert.Equal("From : newsを含む", fromNode.Text)
                dialog.btnAddAnd.PerformClick()
                SetCondition(dialog, "Subject", "weekly")
                dialog.btnAddOr.PerformClick()
                SetCondition(dialog, "Subject", "daily")
                dialog.rbNotInclude.Checked = True
                ' This OR node is added and then deleted at once, so it must not appear in the
                ' saved tree.
                dialog.btnAddOr.PerformClick()
                dialog.btnDelete.PerformClick()
                dialog.tvFilter.SelectedNode = fromNode
                dialog.btnAddOr.PerformClick()
                SetCondition(dialog, "To", "^list@")
                dialog.chkUseRegex.Checked = True
                ' A click on a check box switches the branch under it off.
                fromNode.Checked = False
                ' Setting Checked in code raises AfterCheck with TreeViewAction.Unknown. The
                ' protected OnAfterCheck is therefore called again through reflection with
                ' ByMouse, so it acts as a click.
                GetType(TreeView).GetMethod("OnAfterCheck", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(dialog.tvFilter, New Object() {New TreeViewEventArgs(fromNode, TreeViewAction.ByMouse)})
                dialog.btnAccept.PerformClick()
            End Sub)
        Dim root As MailFilter = LoadSetting(Path.Combine(folder, "setting.bin")).Filter
        Dim children As ArrayList = root.GetFilterArray()
        ' The saved tree has two top-level children: the From node with its two conditions, and
        ' the To node using a regex.
        Assert.Equal(2, children.Count)
        Dim fromFilter As MailFilter = CType(children(0), MailFilter)
        Assert.Equal("From", fromFilter.HeaderName)
        Assert.False(fromFilter.Enable)
        Dim ands As ArrayList = fromFilter.GetFilterArray()
        Assert.Equal(2, ands.Count)
        ' The weekly condition is disabled along with its switched-off parent, and the daily
        ' condition keeps its "does not include" choice as Exist False.
        Assert.False(CType(ands(0), MailFilter).Enable)
        Assert.False(CType(ands(1), MailFilter).Exist)
        Assert.Equal("daily", CType(ands(1), MailFilter).TargetString)
        Assert.True(CType(children(1), MailFilter).UseRegex)
    End Sub

    <Fact>
    Public Sub FilterCancelLeavesTheSavedFilter()
        Dim folder As String = NewUserFolder()
        Prepared(folder)
        Dim used As Setting = Use(folder, "フィルタ設定",
            Sub(form)
                Dim dialog As com.evvavo.frmFilterEdit = CType(form, com.evvavo.frmFilterEdit)
                dialog.tvFilter.SelectedNode = dialog.tvFilter.Nodes(0)
                dialog.btnAddAnd.PerformClick()
                SetCondition(dialog, "From", "news")
                dialog.btnCancel.PerformClick()
            End Sub)
        ' The node added before Cancel must not reach the in-memory filter, which stays empty.
        Assert.Empty(used.Filter.GetFilterArray())
    End Sub

    <Fact>
    Public Sub AFailedSaveAfterTheFilterDialogLeavesTheMenusAndTimerOn()
        Dim folder As String = NewUserFolder()
        Prepared(folder)
        ' A folder where the oldest backup goes makes the backup rotation fail.
        Directory.CreateDirectory(Path.Combine(folder, "setting.bin.5"))
        Run(Sub()
                Dim program As frmNotifyIcon = Nothing
                Start(program)
                ' The Cancel answer closes the filter dialog, and the OK reply answers the error
                ' shown when the save fails.
                Answer(Sub(form) CType(form, com.evvavo.frmFilterEdit).btnCancel.PerformClick(), Reply(DialogResult.OK))
                Click(program, "フィルタ設定")
                ' After the failed save, the check timer and the first tray menu item must still
                ' be enabled.
                Assert.True(program.timCheck.Enabled)
                Assert.True(Tray(program).ContextMenu.MenuItems(0).Enabled)
                ' The blocking directory is removed again before the program exits.
                Directory.Delete(Path.Combine(folder, "setting.bin.5"))
                Click(program, "終了")
            End Sub)
    End Sub

    <Fact>
    Public Sub AboutShowsTheIconVersionAndLinks()
        Dim folder As String = NewUserFolder()
        Prepared(folder)
        Use(folder, "NEMCHIについて",
            Sub(form)
                Dim about As frmAbout = CType(form, frmAbout)
                ' The dialog is expected to load its picture, show its version text and give each
                ' link label a link target.
                Assert.NotNull(about.PictureBox1.Image)
                Assert.Equal("Version 1.0.0", about.lblVersion.Text)
                Assert.Equal("http://www.sample-site.example", about.llbWeb.Links(0).LinkData)
                Assert.Equal("mailto:info@sample-site.example", about.llbMail.Links(0).LinkData)
                ' The dialog is closed directly, since the test checks only what it displays.
                about.Close()
            End Sub)
    End Sub

End Class
