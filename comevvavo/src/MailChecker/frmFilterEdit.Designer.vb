Namespace MailChecker
Partial Class frmFilterEdit
    Inherits System.Windows.Forms.Form

    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents gpbCondition As System.Windows.Forms.GroupBox
    Friend WithEvents tvFilter As System.Windows.Forms.TreeView
    Friend WithEvents cboHeader As System.Windows.Forms.ComboBox
    Friend WithEvents txtString As System.Windows.Forms.TextBox
    Friend WithEvents rbInclude As System.Windows.Forms.RadioButton
    Friend WithEvents rbNotInclude As System.Windows.Forms.RadioButton
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnAddOr As System.Windows.Forms.Button
    Friend WithEvents btnAddAnd As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnAccept As System.Windows.Forms.Button
    Friend WithEvents chkUseRegex As System.Windows.Forms.CheckBox

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは「Windows フォーム デザイナー」で必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    Friend WithEvents txtParent As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tipFilter As System.Windows.Forms.ToolTip
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.tvFilter = New System.Windows.Forms.TreeView
        Me.gpbCondition = New System.Windows.Forms.GroupBox
        Me.chkUseRegex = New System.Windows.Forms.CheckBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.rbNotInclude = New System.Windows.Forms.RadioButton
        Me.rbInclude = New System.Windows.Forms.RadioButton
        Me.txtString = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.cboHeader = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnAccept = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnAddOr = New System.Windows.Forms.Button
        Me.btnAddAnd = New System.Windows.Forms.Button
        Me.btnDelete = New System.Windows.Forms.Button
        Me.txtParent = New System.Windows.Forms.TextBox
        Me.tipFilter = New System.Windows.Forms.ToolTip(Me.components)
        Me.gpbCondition.SuspendLayout()
        Me.SuspendLayout()
        '
        'tvFilter
        '
        Me.tvFilter.CheckBoxes = True
        Me.tvFilter.ImageIndex = -1
        Me.tvFilter.Location = New System.Drawing.Point(8, 8)
        Me.tvFilter.Name = "tvFilter"
        Me.tvFilter.SelectedImageIndex = -1
        Me.tvFilter.Size = New System.Drawing.Size(360, 232)
        Me.tvFilter.TabIndex = 0
        Me.tipFilter.SetToolTip(Me.tvFilter, "通知フィルターの一覧を表示しています。絞り込み条件は一段下に表示されます。チェックボックスでルールの有効・無効を切り替えることが出来ます。")
        '
        'gpbCondition
        '
        Me.gpbCondition.Controls.AddRange(New System.Windows.Forms.Control() {Me.chkUseRegex, Me.Label4, Me.Label3, Me.rbNotInclude, Me.rbInclude, Me.txtString, Me.Label2, Me.cboHeader, Me.Label1})
        Me.gpbCondition.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.gpbCondition.Location = New System.Drawing.Point(376, 8)
        Me.gpbCondition.Name = "gpbCondition"
        Me.gpbCondition.Size = New System.Drawing.Size(272, 136)
        Me.gpbCondition.TabIndex = 1
        Me.gpbCondition.TabStop = False
        Me.gpbCondition.Text = "条件"
        '
        'chkUseRegex
        '
        Me.chkUseRegex.Location = New System.Drawing.Point(16, 104)
        Me.chkUseRegex.Name = "chkUseRegex"
        Me.chkUseRegex.Size = New System.Drawing.Size(168, 16)
        Me.chkUseRegex.TabIndex = 17
        Me.chkUseRegex.Text = "正規表現を使用する"
        Me.tipFilter.SetToolTip(Me.chkUseRegex, "条件の「文字列」に正規表現を使用します")
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(232, 48)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(32, 16)
        Me.Label4.TabIndex = 16
        Me.Label4.Text = "を"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(184, 72)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(80, 24)
        Me.Label3.TabIndex = 15
        Me.Label3.Text = "場合に非通知"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'rbNotInclude
        '
        Me.rbNotInclude.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbNotInclude.Location = New System.Drawing.Point(120, 72)
        Me.rbNotInclude.Name = "rbNotInclude"
        Me.rbNotInclude.Size = New System.Drawing.Size(64, 24)
        Me.rbNotInclude.TabIndex = 3
        Me.rbNotInclude.Text = "含まない"
        '
        'rbInclude
        '
        Me.rbInclude.Checked = True
        Me.rbInclude.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbInclude.Location = New System.Drawing.Point(64, 72)
        Me.rbInclude.Name = "rbInclude"
        Me.rbInclude.Size = New System.Drawing.Size(48, 24)
        Me.rbInclude.TabIndex = 2
        Me.rbInclude.TabStop = True
        Me.rbInclude.Text = "含む"
        '
        'txtString
        '
        Me.txtString.Location = New System.Drawing.Point(56, 48)
        Me.txtString.Name = "txtString"
        Me.txtString.Size = New System.Drawing.Size(176, 19)
        Me.txtString.TabIndex = 1
        Me.txtString.Text = ""
        Me.tipFilter.SetToolTip(Me.txtString, "正規表現で条件を入力します")
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(48, 16)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "文字列"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cboHeader
        '
        Me.cboHeader.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboHeader.Items.AddRange(New Object() {"From", "To", "Subject"})
        Me.cboHeader.Location = New System.Drawing.Point(56, 16)
        Me.cboHeader.Name = "cboHeader"
        Me.cboHeader.Size = New System.Drawing.Size(176, 20)
        Me.cboHeader.TabIndex = 0
        Me.tipFilter.SetToolTip(Me.cboHeader, "From(差出人)、To(宛先)、Subject(件名)から選択します")
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(48, 16)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "ヘッダに"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnAccept
        '
        Me.btnAccept.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAccept.Location = New System.Drawing.Point(440, 216)
        Me.btnAccept.Name = "btnAccept"
        Me.btnAccept.Size = New System.Drawing.Size(96, 24)
        Me.btnAccept.TabIndex = 4
        Me.btnAccept.Text = "登録"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(552, 216)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(96, 24)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "キャンセル"
        '
        'btnAddOr
        '
        Me.btnAddOr.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAddOr.Location = New System.Drawing.Point(384, 184)
        Me.btnAddOr.Name = "btnAddOr"
        Me.btnAddOr.Size = New System.Drawing.Size(152, 24)
        Me.btnAddOr.TabIndex = 2
        Me.btnAddOr.Text = "並列条件(OR)を追加"
        '
        'btnAddAnd
        '
        Me.btnAddAnd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAddAnd.Location = New System.Drawing.Point(384, 152)
        Me.btnAddAnd.Name = "btnAddAnd"
        Me.btnAddAnd.Size = New System.Drawing.Size(152, 24)
        Me.btnAddAnd.TabIndex = 1
        Me.btnAddAnd.Text = "絞り込み条件(AND)を追加"
        '
        'btnDelete
        '
        Me.btnDelete.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDelete.Location = New System.Drawing.Point(552, 152)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(80, 24)
        Me.btnDelete.TabIndex = 3
        Me.btnDelete.Text = "削除"
        '
        'txtParent
        '
        Me.txtParent.Location = New System.Drawing.Point(240, 256)
        Me.txtParent.Name = "txtParent"
        Me.txtParent.Size = New System.Drawing.Size(216, 19)
        Me.txtParent.TabIndex = 13
        Me.txtParent.Text = "TextBox1"
        '
        'frmFilterEdit
        '
        Me.AcceptButton = Me.btnAccept
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(658, 248)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.txtParent, Me.btnDelete, Me.btnAddOr, Me.btnAddAnd, Me.btnCancel, Me.btnAccept, Me.gpbCondition, Me.tvFilter})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmFilterEdit"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "フィルタ編集"
        Me.gpbCondition.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
