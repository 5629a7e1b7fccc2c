' Loads a MailChecker.Setting into the dialog's controls when the form opens, and writes the
' control values back into that same object only when Accept is clicked. Cancel just closes the
' dialog and leaves the object untouched. The caller must assign Setting before the form loads,
' because Load reads mSetting directly. A time-out of zero means no time-out, and the "no list"
' box is the inverse of ListUse. Each handler shows errors through MessageWindow instead of
' passing them on.
Option Strict On
Option Explicit On 
Public Class frmOptionSetting
    Inherits System.Windows.Forms.Form

#Region " プロパティ "
    ''' <summary>
    ''' Accept writes into this object, so the caller reads the results through Setting after the
    ''' dialog closes.
    ''' </summary>
    Private mSetting As MailChecker.Setting
    Public Property Setting() As MailChecker.Setting
        Get
            Return mSetting
        End Get
        Set(ByVal Value As MailChecker.Setting)
            mSetting = Value
        End Set
    End Property
#End Region

    '------------------------------------------------------------------------------
    ' コントロールのイベント
    '------------------------------------------------------------------------------
    Private Sub frmOptionSetting_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' ダイアログ上に表示されるコントロールの各項目の表示設定
            With Me.tipOption
                .SetToolTip(Me.rdbDoRunPRG, "指定されたプログラムを起動します")
                .SetToolTip(Me.rdbDoMailCheck, "新着メールを確認します")
                .SetToolTip(Me.rdbDoNewClear, "新着通知をクリアします")
                .SetToolTip(Me.chkNonList, "リストでの通知をせずに、タスクトレイのアイコンの点滅でのみ通知します")
            End With

            ' 基本設定の表示
            ' 通知間隔
            Me.numInterval.Value = mSetting.Interval
            ' 通知の表示秒数
            Me.numShowSecond.Value = mSetting.ShowSecond
            Me.chkTopMost.Checked = mSetting.TopMost

            ' すぐに通知するか
            Me.chkAtOnce.Checked = mSetting.AtOnce
            ' 通信ログ
            Me.chkLogOutput.Checked = mSetting.LogOutput
            ' エラーのダイアログ通知
            Me.chkErrorOff.Checked = mSetting.ErrorOff
            ' エラーのアイコン化
            Me.chkErrorIconOff.Checked = mSetting.ErrorIconOff
            ' 通信中を示すアイコン
            Me.chkCommuniIcon.Checked = mSetting.CommunicateIconOff
            ' フェード設定
            Me.chkDiableFade.Checked = mSetting.DisableFade

            ' タイムアウト有無設定
            If mSetting.TimeOut = 0 Then
                Me.chkTimeOut.Checked = False
                Me.numTimeOut.Enabled = False
            Else
                Me.chkTimeOut.Checked = True
                Me.numTimeOut.Enabled = True
            End If
            ' タイムアウト時間設定
            Me.numTimeOut.Value = mSetting.TimeOut

            ' アイコンダブルクリック時動作設定
            ' 設定を読み込む
            Select Case mSetting.DblClickTask
                ' Only RunPG enables the program path box. A value that matches no Case leaves the
                ' radio buttons as the designer set them.
                Case MailChecker.Setting.eDoubleClickTask.RunPG
                    Me.rdbDoRunPRG.Checked = True
                    Me.txtRunPg.Enabled = True
                Case MailChecker.Setting.eDoubleClickTask.CheckMail
                    Me.rdbDoMailCheck.Checked = True
                Case MailChecker.Setting.eDoubleClickTask.ClearNewNotify
                    Me.rdbDoNewClear.Checked = True
            End Select

            ' メーラーパス設定
            Me.txtRunPg.Text = mSetting.MailerPath
            ' 引数設定
            Me.txtRunPgOption.Text = mSetting.MailerOption
            ' リストを使用するか
            Me.chkNonList.Checked = Not mSetting.ListUse

        Catch ex As Exception
            ' A failure above aborts the rest of the load, yet the dialog still opens with partly
            ' filled controls.
            MessageWindow.ShowErrorInfo(ex.Message)

        End Try

    End Sub

    '------------------------------------------------------------------------------
    ' ボタン押された時のイベント
    '------------------------------------------------------------------------------
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            Me.Close()

        Catch ex As Exception
            MessageWindow.ShowErrorInfo(ex.Message)

        End Try
    End Sub

    Private Sub btnAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAccept.Click
        Try
            ' Fields are copied one at a time, so an exception midway leaves the Setting partly
            ' updated and the dialog still open.
            mSetting.Interval = CInt(Me.numInterval.Value)
            mSetting.ShowSecond = CInt(Me.numShowSecond.Value)
            mSetting.TopMost = Me.chkTopMost.Checked
            mSetting.AtOnce = Me.chkAtOnce.Checked
            mSetting.LogOutput = Me.chkLogOutput.Checked
            mSetting.ErrorOff = Me.chkErrorOff.Checked
            mSetting.ErrorIconOff = Me.chkErrorIconOff.Checked
            mSetting.CommunicateIconOff = Me.chkCommuniIcon.Checked
            mSetting.DisableFade = Me.chkDiableFade.Checked

            ' タイムアウトチェックなしならタイムアウト０
            If Me.chkTimeOut.Checked = False Then Me.numTimeOut.Value = 0
            ' An unchecked box with the spinner at 30 saves 0, which matches the rule Load uses to
            ' read it back.
            mSetting.TimeOut = CInt(Me.numTimeOut.Value)

            ' Mail check wins over run program. If neither is checked, the choice falls through to
            ' ClearNewNotify.
            If Me.rdbDoMailCheck.Checked Then
                mSetting.DblClickTask = MailChecker.Setting.eDoubleClickTask.CheckMail
            ElseIf Me.rdbDoRunPRG.Checked Then
                mSetting.DblClickTask = MailChecker.Setting.eDoubleClickTask.RunPG
            Else
                mSetting.DblClickTask = MailChecker.Setting.eDoubleClickTask.ClearNewNotify
            End If
            mSetting.MailerPath = Me.txtRunPg.Text
            mSetting.MailerOption = Me.txtRunPgOption.Text
            ' Stored inverted, mirroring Load.
            mSetting.ListUse = Not Me.chkNonList.Checked
            Me.Close()

        Catch ex As Exception
            MessageWindow.ShowErrorInfo(ex.Message)

        End Try
    End Sub

    Private Sub chkTimeOut_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTimeOut.CheckedChanged
        Try
            ' The spinner keeps its value while disabled, and Accept zeroes it only if the box is
            ' still unchecked.
            If Me.chkTimeOut.Checked Then
                Me.numTimeOut.Enabled = True
            Else
                Me.numTimeOut.Enabled = False
            End If

        Catch ex As Exception
            MessageWindow.ShowErrorInfo(ex.Message)

        End Try
    End Sub

    Private Sub chkLogOutput_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLogOutput.Click
        ' Click is raised after the box toggles, so Checked is already the new state. The warning
        ' appears only when logging is turned on.
        If Me.chkLogOutput.Checked Then
            MessageWindow.ShowWarningInfo("このオプションをチェックすると Setting.bin のあるフォルダに Log.txt という" & _
                                            "ファイル名で通信ログを書き出します" & vbCrLf & _
                                            "メールの内容もそのまま書き出しますので、通常はチェックしないでください")
        End If
    End Sub

    Private Sub btnDoFileSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDoFileSelect.Click
        ' If the user cancels, the path text is kept. Otherwise the chosen file's full name
        ' replaces it, and the arguments box is left as it is.
        If Me.dlgOpenFile.ShowDialog() = DialogResult.OK Then
            Me.txtRunPg.Text = Me.dlgOpenFile.FileName
        End If
    End Sub

End Class
