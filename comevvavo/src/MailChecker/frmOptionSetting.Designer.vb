Namespace MailChecker
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOptionSetting
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.btnAccept = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.tabBasic = New System.Windows.Forms.TabPage
        Me.chkAtOnce = New System.Windows.Forms.CheckBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.numShowSecond = New System.Windows.Forms.NumericUpDown
        Me.Label1 = New System.Windows.Forms.Label
        Me.numInterval = New System.Windows.Forms.NumericUpDown
        Me.chkTopMost = New System.Windows.Forms.CheckBox
        Me.tabHigh = New System.Windows.Forms.TabPage
        Me.chkErrorOff = New System.Windows.Forms.CheckBox
        Me.chkLogOutput = New System.Windows.Forms.CheckBox
        Me.chkTimeOut = New System.Windows.Forms.CheckBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.numTimeOut = New System.Windows.Forms.NumericUpDown
        Me.tipOption = New System.Windows.Forms.ToolTip(Me.components)
        Me.TabControl1.SuspendLayout()
        Me.tabBasic.SuspendLayout()
        CType(Me.numShowSecond, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numInterval, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabHigh.SuspendLayout()
        CType(Me.numTimeOut, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnAccept
        '
        Me.btnAccept.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAccept.Location = New System.Drawing.Point(120, 184)
        Me.btnAccept.Name = "btnAccept"
        Me.btnAccept.Size = New System.Drawing.Size(80, 24)
        Me.btnAccept.TabIndex = 0
        Me.btnAccept.Text = "了解"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(216, 184)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 24)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "取消"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.AddRange(New System.Windows.Forms.Control() {Me.tabBasic, Me.tabHigh})
        Me.TabControl1.Location = New System.Drawing.Point(8, 8)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(296, 168)
        Me.TabControl1.TabIndex = 26
        '
        'tabBasic
        '
        Me.tabBasic.Controls.AddRange(New System.Windows.Forms.Control() {Me.chkAtOnce, Me.Label2, Me.numShowSecond, Me.Label1, Me.numInterval, Me.chkTopMost})
        Me.tabBasic.Location = New System.Drawing.Point(4, 21)
        Me.tabBasic.Name = "tabBasic"
        Me.tabBasic.Size = New System.Drawing.Size(288, 143)
        Me.tabBasic.TabIndex = 0
        Me.tabBasic.Text = "基本"
        '
        'chkAtOnce
        '
        Me.chkAtOnce.Checked = True
        Me.chkAtOnce.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAtOnce.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkAtOnce.Location = New System.Drawing.Point(16, 112)
        Me.chkAtOnce.Name = "chkAtOnce"
        Me.chkAtOnce.Size = New System.Drawing.Size(168, 24)
        Me.chkAtOnce.TabIndex = 3
        Me.chkAtOnce.Text = "起動時にすぐチェックする"
        Me.tipOption.SetToolTip(Me.chkAtOnce, "ソフト起動時にすぐ新着メールの確認をします")
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(80, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(144, 16)
        Me.Label2.TabIndex = 30
        Me.Label2.Text = "秒間通知を表示する"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tipOption.SetToolTip(Me.Label2, "通知ウィンドウを表示する時間を秒単位で指定します")
        '
        'numShowSecond
        '
        Me.numShowSecond.Location = New System.Drawing.Point(16, 48)
        Me.numShowSecond.Maximum = New Decimal(New Integer() {600000, 0, 0, 0})
        Me.numShowSecond.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numShowSecond.Name = "numShowSecond"
        Me.numShowSecond.Size = New System.Drawing.Size(56, 19)
        Me.numShowSecond.TabIndex = 1
        Me.numShowSecond.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label1.Location = New System.Drawing.Point(80, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(144, 16)
        Me.Label1.TabIndex = 28
        Me.Label1.Text = "分毎にメールを確認する"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tipOption.SetToolTip(Me.Label1, "新着メールを確認して通知する間隔を分単位で指定します")
        '
        'numInterval
        '
        Me.numInterval.Location = New System.Drawing.Point(16, 16)
        Me.numInterval.Maximum = New Decimal(New Integer() {192, 0, 0, 0})
        Me.numInterval.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numInterval.Name = "numInterval"
        Me.numInterval.Size = New System.Drawing.Size(56, 19)
        Me.numInterval.TabIndex = 0
        Me.tipOption.SetToolTip(Me.numInterval, "新着メールを確認して通知する間隔を分単位で指定します")
        Me.numInterval.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'chkTopMost
        '
        Me.chkTopMost.Checked = True
        Me.chkTopMost.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkTopMost.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkTopMost.Location = New System.Drawing.Point(16, 80)
        Me.chkTopMost.Name = "chkTopMost"
        Me.chkTopMost.Size = New System.Drawing.Size(168, 24)
        Me.chkTopMost.TabIndex = 2
        Me.chkTopMost.Text = "通知を最前面に表示する"
        Me.tipOption.SetToolTip(Me.chkTopMost, "通知ウィンドウが一番手前に表示され他のウィンドウで隠れなくなります")
        '
        'tabHigh
        '
        Me.tabHigh.Controls.AddRange(New System.Windows.Forms.Control() {Me.chkErrorOff, Me.chkLogOutput, Me.chkTimeOut, Me.Label3, Me.numTimeOut})
        Me.tabHigh.Location = New System.Drawing.Point(4, 21)
        Me.tabHigh.Name = "tabHigh"
        Me.tabHigh.Size = New System.Drawing.Size(288, 143)
        Me.tabHigh.TabIndex = 1
        Me.tabHigh.Text = "高度"
        '
        'chkErrorOff
        '
        Me.chkErrorOff.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkErrorOff.Location = New System.Drawing.Point(16, 48)
        Me.chkErrorOff.Name = "chkErrorOff"
        Me.chkErrorOff.Size = New System.Drawing.Size(144, 16)
        Me.chkErrorOff.TabIndex = 32
        Me.chkErrorOff.Text = "通信エラーを無視する"
        Me.tipOption.SetToolTip(Me.chkErrorOff, "通信中にエラーが起きてもダイアログを表示しないようにします。通信が不安定な場合や、サーバーに問題がある場合に使用してください。")
        '
        'chkLogOutput
        '
        Me.chkLogOutput.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkLogOutput.Location = New System.Drawing.Point(16, 112)
        Me.chkLogOutput.Name = "chkLogOutput"
        Me.chkLogOutput.Size = New System.Drawing.Size(144, 16)
        Me.chkLogOutput.TabIndex = 31
        Me.chkLogOutput.Text = "プロトコルログを出力する"
        Me.tipOption.SetToolTip(Me.chkLogOutput, "通信ログを出力し、問題解決に役立てます。パスワードなどもそのまま出力されますので、取り扱いには注意してください。通常はオフにして使用してください。")
        '
        'chkTimeOut
        '
        Me.chkTimeOut.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkTimeOut.Location = New System.Drawing.Point(16, 16)
        Me.chkTimeOut.Name = "chkTimeOut"
        Me.chkTimeOut.Size = New System.Drawing.Size(144, 16)
        Me.chkTimeOut.TabIndex = 0
        Me.chkTimeOut.Text = "タイムアウトを指定する"
        Me.tipOption.SetToolTip(Me.chkTimeOut, "タイムアウトまでの時間を秒単位で指定します。チェックをはずした場合は、タイムアウトで終了しません。")
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(248, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(24, 16)
        Me.Label3.TabIndex = 30
        Me.Label3.Text = "秒"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'numTimeOut
        '
        Me.numTimeOut.Location = New System.Drawing.Point(184, 16)
        Me.numTimeOut.Maximum = New Decimal(New Integer() {600000, 0, 0, 0})
        Me.numTimeOut.Name = "numTimeOut"
        Me.numTimeOut.Size = New System.Drawing.Size(56, 19)
        Me.numTimeOut.TabIndex = 1
        Me.numTimeOut.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'frmOptionSetting
        '
        Me.AcceptButton = Me.btnAccept
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(312, 216)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.TabControl1, Me.btnCancel, Me.btnAccept})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmOptionSetting"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "オプション設定"
        Me.TabControl1.ResumeLayout(False)
        Me.tabBasic.ResumeLayout(False)
        CType(Me.numShowSecond, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numInterval, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabHigh.ResumeLayout(False)
        CType(Me.numTimeOut, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents numShowSecond As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents numInterval As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkTopMost As System.Windows.Forms.CheckBox
    Friend WithEvents tabBasic As System.Windows.Forms.TabPage
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents numTimeOut As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkTimeOut As System.Windows.Forms.CheckBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents tabHigh As System.Windows.Forms.TabPage
    Friend WithEvents btnAccept As System.Windows.Forms.Button
    Friend WithEvents chkAtOnce As System.Windows.Forms.CheckBox
    Friend WithEvents chkLogOutput As System.Windows.Forms.CheckBox
    Friend WithEvents chkErrorOff As System.Windows.Forms.CheckBox
    Friend WithEvents tipOption As System.Windows.Forms.ToolTip
End Class
End Namespace
