Option Strict On
Option Explicit On 
Partial Class frmOptionSetting
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents btnAccept As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents numShowSecond As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents numInterval As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkTopMost As System.Windows.Forms.CheckBox
    Friend WithEvents tabBasic As System.Windows.Forms.TabPage
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents numTimeOut As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkTimeOut As System.Windows.Forms.CheckBox
    Friend WithEvents tabHigh As System.Windows.Forms.TabPage
    Friend WithEvents chkAtOnce As System.Windows.Forms.CheckBox
    Friend WithEvents chkLogOutput As System.Windows.Forms.CheckBox
    Friend WithEvents chkErrorOff As System.Windows.Forms.CheckBox
    Friend WithEvents tipOption As System.Windows.Forms.ToolTip
    Friend WithEvents chkCommuniIcon As System.Windows.Forms.CheckBox
    Friend WithEvents chkErrorIconOff As System.Windows.Forms.CheckBox
    Friend WithEvents chkNonList As System.Windows.Forms.CheckBox
    Friend WithEvents dlgOpenFile As System.Windows.Forms.OpenFileDialog
    Friend WithEvents rdbDoNewClear As System.Windows.Forms.RadioButton
    Friend WithEvents rdbDoRunPRG As System.Windows.Forms.RadioButton
    Friend WithEvents rdbDoMailCheck As System.Windows.Forms.RadioButton
    Friend WithEvents tabMain As System.Windows.Forms.TabControl
    Friend WithEvents btnDoFileSelect As System.Windows.Forms.Button
    Friend WithEvents txtRunPg As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtRunPgOption As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents chkDiableFade As System.Windows.Forms.CheckBox

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.btnAccept = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.tabMain = New System.Windows.Forms.TabControl()
        Me.tabBasic = New System.Windows.Forms.TabPage()
        Me.chkCommuniIcon = New System.Windows.Forms.CheckBox()
        Me.chkNonList = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtRunPgOption = New System.Windows.Forms.TextBox()
        Me.rdbDoNewClear = New System.Windows.Forms.RadioButton()
        Me.btnDoFileSelect = New System.Windows.Forms.Button()
        Me.txtRunPg = New System.Windows.Forms.TextBox()
        Me.rdbDoMailCheck = New System.Windows.Forms.RadioButton()
        Me.rdbDoRunPRG = New System.Windows.Forms.RadioButton()
        Me.chkAtOnce = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.numShowSecond = New System.Windows.Forms.NumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.numInterval = New System.Windows.Forms.NumericUpDown()
        Me.chkTopMost = New System.Windows.Forms.CheckBox()
        Me.tabHigh = New System.Windows.Forms.TabPage()
        Me.chkErrorIconOff = New System.Windows.Forms.CheckBox()
        Me.chkErrorOff = New System.Windows.Forms.CheckBox()
        Me.chkLogOutput = New System.Windows.Forms.CheckBox()
        Me.chkTimeOut = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.numTimeOut = New System.Windows.Forms.NumericUpDown()
        Me.tipOption = New System.Windows.Forms.ToolTip(Me.components)
        Me.dlgOpenFile = New System.Windows.Forms.OpenFileDialog()
        Me.chkDiableFade = New System.Windows.Forms.CheckBox()
        Me.tabMain.SuspendLayout()
        Me.tabBasic.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.numShowSecond, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numInterval, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabHigh.SuspendLayout()
        CType(Me.numTimeOut, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnAccept
        '
        Me.btnAccept.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAccept.Location = New System.Drawing.Point(280, 344)
        Me.btnAccept.Name = "btnAccept"
        Me.btnAccept.Size = New System.Drawing.Size(80, 24)
        Me.btnAccept.TabIndex = 0
        Me.btnAccept.Text = "了解"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(376, 344)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 24)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "取消"
        '
        'tabMain
        '
        Me.tabMain.Controls.Add(Me.tabBasic)
        Me.tabMain.Controls.Add(Me.tabHigh)
        Me.tabMain.Location = New System.Drawing.Point(8, 8)
        Me.tabMain.Name = "tabMain"
        Me.tabMain.SelectedIndex = 0
        Me.tabMain.Size = New System.Drawing.Size(448, 328)
        Me.tabMain.TabIndex = 26
        '
        'tabBasic
        '
        Me.tabBasic.Controls.Add(Me.chkDiableFade)
        Me.tabBasic.Controls.Add(Me.chkCommuniIcon)
        Me.tabBasic.Controls.Add(Me.chkNonList)
        Me.tabBasic.Controls.Add(Me.GroupBox1)
        Me.tabBasic.Controls.Add(Me.chkAtOnce)
        Me.tabBasic.Controls.Add(Me.Label2)
        Me.tabBasic.Controls.Add(Me.numShowSecond)
        Me.tabBasic.Controls.Add(Me.Label1)
        Me.tabBasic.Controls.Add(Me.numInterval)
        Me.tabBasic.Controls.Add(Me.chkTopMost)
        Me.tabBasic.Location = New System.Drawing.Point(4, 21)
        Me.tabBasic.Name = "tabBasic"
        Me.tabBasic.Size = New System.Drawing.Size(440, 303)
        Me.tabBasic.TabIndex = 0
        Me.tabBasic.Text = "基本"
        '
        'chkCommuniIcon
        '
        Me.chkCommuniIcon.Checked = True
        Me.chkCommuniIcon.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCommuniIcon.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkCommuniIcon.Location = New System.Drawing.Point(216, 88)
        Me.chkCommuniIcon.Name = "chkCommuniIcon"
        Me.chkCommuniIcon.Size = New System.Drawing.Size(208, 16)
        Me.chkCommuniIcon.TabIndex = 33
        Me.chkCommuniIcon.Text = "通信中にアイコンを変更しない"
        Me.tipOption.SetToolTip(Me.chkCommuniIcon, "チェックすると通信中を示すイナズママークをタスクトレイのアイコンに表示しません。アイコンの変化が気になる場合はチェックしてください。")
        '
        'chkNonList
        '
        Me.chkNonList.Checked = True
        Me.chkNonList.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkNonList.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkNonList.Location = New System.Drawing.Point(216, 64)
        Me.chkNonList.Name = "chkNonList"
        Me.chkNonList.Size = New System.Drawing.Size(208, 16)
        Me.chkNonList.TabIndex = 32
        Me.chkNonList.Text = "リストを表示しない(アイコン点滅のみ)"
        Me.tipOption.SetToolTip(Me.chkNonList, "メールが来ても通知リストを表示せずにタスクトレイアイコンの点滅のみでお知らせします")
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.txtRunPgOption)
        Me.GroupBox1.Controls.Add(Me.rdbDoNewClear)
        Me.GroupBox1.Controls.Add(Me.btnDoFileSelect)
        Me.GroupBox1.Controls.Add(Me.txtRunPg)
        Me.GroupBox1.Controls.Add(Me.rdbDoMailCheck)
        Me.GroupBox1.Controls.Add(Me.rdbDoRunPRG)
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox1.Location = New System.Drawing.Point(16, 136)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(416, 152)
        Me.GroupBox1.TabIndex = 31
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "トレイアイコンダブルクリック時の動作"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(32, 56)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(56, 16)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "起動引数"
        '
        'txtRunPgOption
        '
        Me.txtRunPgOption.Location = New System.Drawing.Point(88, 56)
        Me.txtRunPgOption.Name = "txtRunPgOption"
        Me.txtRunPgOption.Size = New System.Drawing.Size(240, 19)
        Me.txtRunPgOption.TabIndex = 5
        Me.txtRunPgOption.Text = ""
        Me.tipOption.SetToolTip(Me.txtRunPgOption, "メーラーを起動する時に特殊な動作をさせるためのオプションです。通常、指定する必要はありません")
        '
        'rdbDoNewClear
        '
        Me.rdbDoNewClear.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdbDoNewClear.Location = New System.Drawing.Point(16, 128)
        Me.rdbDoNewClear.Name = "rdbDoNewClear"
        Me.rdbDoNewClear.Size = New System.Drawing.Size(296, 16)
        Me.rdbDoNewClear.TabIndex = 4
        Me.rdbDoNewClear.Text = "新着通知クリアを行う"
        '
        'btnDoFileSelect
        '
        Me.btnDoFileSelect.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDoFileSelect.Location = New System.Drawing.Point(336, 32)
        Me.btnDoFileSelect.Name = "btnDoFileSelect"
        Me.btnDoFileSelect.Size = New System.Drawing.Size(72, 24)
        Me.btnDoFileSelect.TabIndex = 3
        Me.btnDoFileSelect.Text = "参照"
        '
        'txtRunPg
        '
        Me.txtRunPg.Location = New System.Drawing.Point(32, 32)
        Me.txtRunPg.Name = "txtRunPg"
        Me.txtRunPg.Size = New System.Drawing.Size(296, 19)
        Me.txtRunPg.TabIndex = 2
        Me.txtRunPg.Text = ""
        Me.tipOption.SetToolTip(Me.txtRunPg, "メールソフトのパスを入力するか、参照ボタンを押してメールプログラムを選択します")
        '
        'rdbDoMailCheck
        '
        Me.rdbDoMailCheck.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdbDoMailCheck.Location = New System.Drawing.Point(16, 96)
        Me.rdbDoMailCheck.Name = "rdbDoMailCheck"
        Me.rdbDoMailCheck.Size = New System.Drawing.Size(296, 16)
        Me.rdbDoMailCheck.TabIndex = 1
        Me.rdbDoMailCheck.Text = "メールチェックを行う"
        '
        'rdbDoRunPRG
        '
        Me.rdbDoRunPRG.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdbDoRunPRG.Location = New System.Drawing.Point(16, 16)
        Me.rdbDoRunPRG.Name = "rdbDoRunPRG"
        Me.rdbDoRunPRG.Size = New System.Drawing.Size(296, 16)
        Me.rdbDoRunPRG.TabIndex = 0
        Me.rdbDoRunPRG.Text = "メーラーを起動する"
        '
        'chkAtOnce
        '
        Me.chkAtOnce.Checked = True
        Me.chkAtOnce.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAtOnce.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkAtOnce.Location = New System.Drawing.Point(216, 40)
        Me.chkAtOnce.Name = "chkAtOnce"
        Me.chkAtOnce.Size = New System.Drawing.Size(168, 16)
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
        Me.tipOption.SetToolTip(Me.numShowSecond, "通知ウィンドウを表示する時間を秒単位で指定します")
        Me.numShowSecond.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label1.Location = New System.Drawing.Point(80, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(128, 16)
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
        Me.chkTopMost.Location = New System.Drawing.Point(216, 16)
        Me.chkTopMost.Name = "chkTopMost"
        Me.chkTopMost.Size = New System.Drawing.Size(168, 16)
        Me.chkTopMost.TabIndex = 2
        Me.chkTopMost.Text = "通知を常に最前面に表示する"
        Me.tipOption.SetToolTip(Me.chkTopMost, "通知ウィンドウが一番手前に表示され他のウィンドウで隠れなくなります")
        '
        'tabHigh
        '
        Me.tabHigh.Controls.Add(Me.chkErrorIconOff)
        Me.tabHigh.Controls.Add(Me.chkErrorOff)
        Me.tabHigh.Controls.Add(Me.chkLogOutput)
        Me.tabHigh.Controls.Add(Me.chkTimeOut)
        Me.tabHigh.Controls.Add(Me.Label3)
        Me.tabHigh.Controls.Add(Me.numTimeOut)
        Me.tabHigh.Location = New System.Drawing.Point(4, 21)
        Me.tabHigh.Name = "tabHigh"
        Me.tabHigh.Size = New System.Drawing.Size(440, 271)
        Me.tabHigh.TabIndex = 1
        Me.tabHigh.Text = "高度"
        '
        'chkErrorIconOff
        '
        Me.chkErrorIconOff.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkErrorIconOff.Location = New System.Drawing.Point(16, 88)
        Me.chkErrorIconOff.Name = "chkErrorIconOff"
        Me.chkErrorIconOff.Size = New System.Drawing.Size(192, 16)
        Me.chkErrorIconOff.TabIndex = 33
        Me.chkErrorIconOff.Text = "通信エラーをアイコンで通知しない"
        Me.tipOption.SetToolTip(Me.chkErrorIconOff, "通信中にエラーが起きてもタスクトレイアイコンをエラーアイコンにしません")
        '
        'chkErrorOff
        '
        Me.chkErrorOff.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkErrorOff.Location = New System.Drawing.Point(16, 56)
        Me.chkErrorOff.Name = "chkErrorOff"
        Me.chkErrorOff.Size = New System.Drawing.Size(192, 16)
        Me.chkErrorOff.TabIndex = 32
        Me.chkErrorOff.Text = "通信エラーをダイアログで通知しない"
        Me.tipOption.SetToolTip(Me.chkErrorOff, "通信中にエラーが起きてもダイアログを表示しないようにします。通信が不安定な場合や、サーバーに問題がある場合に使用してください。")
        '
        'chkLogOutput
        '
        Me.chkLogOutput.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkLogOutput.Location = New System.Drawing.Point(16, 136)
        Me.chkLogOutput.Name = "chkLogOutput"
        Me.chkLogOutput.Size = New System.Drawing.Size(144, 16)
        Me.chkLogOutput.TabIndex = 31
        Me.chkLogOutput.Text = "プロトコルログを出力する"
        Me.tipOption.SetToolTip(Me.chkLogOutput, "通信ログを出力し、問題解決に役立てます。件名などはそのまま出力されますので、取り扱いには注意してください。通常はオフにして使用してください。")
        '
        'chkTimeOut
        '
        Me.chkTimeOut.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkTimeOut.Location = New System.Drawing.Point(16, 16)
        Me.chkTimeOut.Name = "chkTimeOut"
        Me.chkTimeOut.Size = New System.Drawing.Size(144, 16)
        Me.chkTimeOut.TabIndex = 0
        Me.chkTimeOut.Text = "タイムアウトを指定する"
        Me.tipOption.SetToolTip(Me.chkTimeOut, "タイムアウトまでの時間を秒単位で指定します。チェックをはずした場合は、サーバーの応答をずっと待ち続けます。")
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
        'dlgOpenFile
        '
        Me.dlgOpenFile.DefaultExt = "exe"
        Me.dlgOpenFile.Filter = "実行ﾌｧｲﾙ(*.exe)|*.exe|すべてのﾌｧｲﾙ(*.*)|*.*"
        '
        'chkDiableFade
        '
        Me.chkDiableFade.Checked = True
        Me.chkDiableFade.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDiableFade.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkDiableFade.Location = New System.Drawing.Point(216, 112)
        Me.chkDiableFade.Name = "chkDiableFade"
        Me.chkDiableFade.Size = New System.Drawing.Size(208, 16)
        Me.chkDiableFade.TabIndex = 34
        Me.chkDiableFade.Text = "フェード効果を無効にする"
        Me.tipOption.SetToolTip(Me.chkDiableFade, "通知ウィンドウのフェードイン、フェードアウト効果を無効にします")
        '
        'frmOptionSetting
        '
        Me.AcceptButton = Me.btnAccept
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(474, 379)
        Me.Controls.Add(Me.tabMain)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnAccept)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "frmOptionSetting"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "オプション設定"
        Me.tabMain.ResumeLayout(False)
        Me.tabBasic.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.numShowSecond, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numInterval, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabHigh.ResumeLayout(False)
        CType(Me.numTimeOut, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
