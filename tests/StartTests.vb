Imports System.IO

''' <summary>Start, exit, broken settings and unhandled errors.</summary>
Public Class StartTests

    Private Shared Sub FillAccount(ByVal form As Form)
        Dim dialog As frmAccountSetting = CType(form, frmAccountSetting)
        dialog.txtServer.Text = "127.0.0.1"
        dialog.txtUser.Text = "alice"
        dialog.txtPass.Text = "secret"
        ' Leave is called on the password box before Accept is clicked.
        Leave(dialog.txtPass)
        dialog.btnAccept.PerformClick()
    End Sub

    <Fact>
    Public Sub FirstRunOpensTheAccountDialogThenTheTrayGetsItsMenu()
        Dim folder As String = NewUserFolder()
        Run(Sub()
                Dim program As frmNotifyIcon = Nothing
                ' With no setting file, the account dialog opens during Start, so its handler has
                ' to be queued before Start is called.
                Answer(AddressOf FillAccount)
                Dim tray As NotifyIcon = Start(program)
                Assert.True(tray.Visible)
                ' Once an account exists, the tray menu is expected to have 13 items.
                Assert.Equal(13, tray.ContextMenu.MenuItems.Count)
                Click(program, "終了")
                Assert.False(tray.Visible)
            End Sub)
        ' The first-run account is saved under the title "Default".
        Dim account As AccountSetting = CType(LoadSetting(Path.Combine(folder, "setting.bin")).Account("Default"), AccountSetting)
        Assert.Equal("127.0.0.1", account.Server)
        Assert.Equal("secret", account.Password)
    End Sub

    <Fact>
    Public Sub ASettingFileInTheWorkingFolderIsMovedToTheUserFolder()
        Dim folder As String = NewUserFolder()
        Dim working As String = Path.Combine(folder, "working")
        Directory.CreateDirectory(working)
        Dim old As New Setting()
        old.Interval = 42
        SaveSetting(working, old)
        Dim current As String = Environment.CurrentDirectory
        ' The old setting.bin lies in the current directory. CurrentDirectory is restored in
        ' Finally so that a failure cannot leave later tests running in this folder.
        Environment.CurrentDirectory = working
        Try
            Run(Sub()
                    Dim program As frmNotifyIcon = Nothing
                    Start(program)
                    Assert.Equal(42, CType(GetField(program, "mSetting"), Setting).Interval)
                    Click(program, "終了")
                End Sub)
        Finally
            Environment.CurrentDirectory = current
        End Try
        ' The file is moved, not copied. It is gone from the working folder, and the user folder
        ' now holds its Interval value.
        Assert.False(File.Exists(Path.Combine(working, "setting.bin")))
        Assert.Equal(42, LoadSetting(Path.Combine(folder, "setting.bin")).Interval)
    End Sub

    <Fact>
    Public Sub ExitSavesTheSettingsWithBackupsAndTheListGeometry()
        Dim folder As String = NewUserFolder()
        SaveSetting(folder, New Setting())
        ' Two start-and-exit rounds over an existing file leave backups up to setting.bin.2 and
        ' none beyond.
        For round As Integer = 1 To 2
            Run(Sub()
                    Dim program As frmNotifyIcon = Nothing
                    Dim tray As NotifyIcon = Start(program)
                    Click(program, "終了")
                    Assert.False(tray.Visible)
                End Sub)
        Next
        Assert.True(File.Exists(Path.Combine(folder, "setting.bin.2")))
        Assert.False(File.Exists(Path.Combine(folder, "setting.bin.3")))
        Using stream As Stream = File.OpenRead(Path.Combine(folder, "gui.bin"))
            Dim gui As NemchiCore.GUISetting = CType(New Runtime.Serialization.Formatters.Binary.BinaryFormatter().Deserialize(stream), NemchiCore.GUISetting)
            ' gui.bin is written on exit even though the list was never shown, and it keeps the
            ' three default widths.
            Assert.Equal(3, gui.ListColumn.ColumnWidthes.Count)
        End Using
    End Sub

    <Fact>
    Public Sub BrokenSettingsOfferTheNewestBackupThenOlderOnes()
        Dim folder As String = NewUserFolder()
        Dim good As New Setting()
        good.Interval = 7
        SaveSetting(folder, good)
        ' setting.bin and setting.bin.1 are broken, and only setting.bin.2 holds the good data
        ' with Interval 7.
        File.Move(Path.Combine(folder, "setting.bin"), Path.Combine(folder, "setting.bin.2"))
        File.WriteAllText(Path.Combine(folder, "setting.bin"), "broken")
        File.WriteAllText(Path.Combine(folder, "setting.bin.1"), "broken too")
        Run(Sub()
                Dim program As frmNotifyIcon = Nothing
                ' The four replies are used in order. Each broken file is acknowledged with OK,
                ' and each offer to restore an older backup is accepted with Yes, until
                ' setting.bin.2 loads.
                Answer(Reply(DialogResult.OK), Reply(DialogResult.Yes), Reply(DialogResult.OK), Reply(DialogResult.Yes))
                Start(program)
                Assert.Equal(7, CType(GetField(program, "mSetting"), Setting).Interval)
                Assert.Contains("一つ前のバックアップデータを復元", Messages(1))
                Click(program, "終了")
            End Sub)
    End Sub

    <Fact>
    Public Sub BrokenSettingsWithoutABackupAreCleared()
        Dim folder As String = NewUserFolder()
        File.WriteAllText(Path.Combine(folder, "setting.bin"), "broken")
        Run(Sub()
                Dim program As frmNotifyIcon = Nothing
                ' With no backup to offer, the replies accept clearing the setting. The account
                ' dialog that follows is then cancelled.
                Answer(Reply(DialogResult.OK), Reply(DialogResult.Yes), Reply(DialogResult.Yes),
                       Sub(dialog) CType(dialog, frmAccountSetting).btnCancel.PerformClick())
                Start(program)
                Assert.Contains("設定をクリアして続行しますか", Messages(2))
                ' After clearing, Interval is 5, the value a cleared setting holds.
                Assert.Equal(5, CType(GetField(program, "mSetting"), Setting).Interval)
                Click(program, "終了")
            End Sub)
    End Sub

    <Fact>
    Public Sub AnUnhandledErrorIsShownAndLogged()
        Dim folder As String = NewUserFolder()
        SaveSetting(folder, New Setting())
        Run(Sub()
                Dim program As frmNotifyIcon = Nothing
                Start(program)
                Answer(Reply(DialogResult.OK))
                Dim ex As New InvalidOperationException("outer failure", New IOException("inner failure"))
                ' The private handler is called with an exception that wraps another one. The
                ' message box shows the outer message, and the log must keep the inner message
                ' too.
                CallPrivate(program, "UnhandledError", AppDomain.CurrentDomain, New UnhandledExceptionEventArgs(ex, False))
                Assert.Contains("outer failure", Messages(0))
                Click(program, "終了")
            End Sub)
        Dim log As String = File.ReadAllText(Path.Combine(folder, "Log.txt"))
        Assert.Contains("outer failure", log)
        Assert.Contains("inner failure", log)
    End Sub

End Class
