' Options dialog that copies a Setting object's values into its controls when the form loads and
' writes them back only when Accept is clicked; Cancel closes without writing anything. A TimeOut
' of 0 is shown as an unchecked timeout box with a disabled number field, and an unchecked box is
' saved back as 0.
Namespace MailChecker
Public Class frmOptionSetting

#Region "フィールド"
    ''' <summary>
    ''' Must be assigned through Setting before the form loads; otherwise every access in Load fails
    ''' and the error is only shown through MessageWindow.
    ''' </summary>
    Private mSetting As Setting
#End Region

    Public Property Setting() As Setting
        Get
            Return mSetting
        End Get
        Set(ByVal Value As Setting)
            mSetting = Value
        End Set
    End Property

    Private Sub frmOptionSetting_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            numInterval.Value = mSetting.Interval
            numShowSecond.Value = mSetting.ShowSecond
            chkTopMost.Checked = mSetting.TopMost
            chkAtOnce.Checked = mSetting.AtOnce
            chkLogOutput.Checked = mSetting.LogOutput
            chkErrorOff.Checked = mSetting.ErrorOff
            ' Enabled is set here directly because CheckedChanged does not fire when Checked
            ' already holds the value being assigned.
            If mSetting.TimeOut = 0 Then
                chkTimeOut.Checked = False
                numTimeOut.Enabled = False
            Else
                chkTimeOut.Checked = True
                numTimeOut.Enabled = True
            End If
            ' Assigned even when 0, so the unchecked state shows 0 in the number field.
            numTimeOut.Value = mSetting.TimeOut
        Catch ex As Exception
            MessageWindow.ShowErrorInfo(ex.Message)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            Me.Close()
        Catch ex As Exception
            MessageWindow.ShowErrorInfo(ex.Message)
        End Try
    End Sub

    Private Sub btnAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAccept.Click
        Try
            mSetting.Interval = numInterval.Value
            mSetting.ShowSecond = numShowSecond.Value
            mSetting.TopMost = chkTopMost.Checked
            mSetting.AtOnce = chkAtOnce.Checked
            mSetting.LogOutput = chkLogOutput.Checked
            mSetting.ErrorOff = chkErrorOff.Checked

            ' Clearing the field first means TimeOut is stored as 0 when unchecked, e.g. checkbox
            ' off with 30 entered saves 0, which Load reads back as unchecked.
            If chkTimeOut.Checked = False Then
                numTimeOut.Value = 0
            End If
            mSetting.TimeOut = numTimeOut.Value
            Me.Close()
        Catch ex As Exception
            MessageWindow.ShowErrorInfo(ex.Message)
        End Try
    End Sub

    Private Sub chkTimeOut_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkTimeOut.CheckedChanged
        Try
            If chkTimeOut.Checked = True Then
                numTimeOut.Enabled = True
            Else
                numTimeOut.Enabled = False
            End If
        Catch ex As Exception
            MessageWindow.ShowErrorInfo(ex.Message)
        End Try
    End Sub

    Private Sub chkLogOutput_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkLogOutput.Click
        '選択されている場合は警告内容を表示する
        If chkLogOutput.Checked Then
            MessageWindow.ShowWarningInfo("このオプションをチェックすると nemchi.exe のあるフォルダに Log.txt というファイル名で通信ログを書き出します" & vbNewLine & "メールの内容もそのまま書き出しますので、通常はチェックしないでください")
        End If
    End Sub

    Private Sub chkLogOutput_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkLogOutput.CheckedChanged

    End Sub
End Class
End Namespace
