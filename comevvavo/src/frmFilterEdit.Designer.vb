Partial Class frmFilterEdit
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents tvFilter As System.Windows.Forms.TreeView
    Friend WithEvents btnAccept As System.Windows.Forms.Button
    Friend WithEvents pnlRightSide As System.Windows.Forms.Panel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents tipFilter As System.Windows.Forms.ToolTip
    Friend WithEvents rbNotInclude As System.Windows.Forms.RadioButton
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents chkUseRegex As System.Windows.Forms.CheckBox
    Friend WithEvents btnAddOr As System.Windows.Forms.Button
    Friend WithEvents cboHeader As System.Windows.Forms.ComboBox
    Friend WithEvents btnAddAnd As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents gpbCondition As System.Windows.Forms.GroupBox
    Friend WithEvents rbInclude As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtString As System.Windows.Forms.TextBox
#Region " Windows フォーム デザイナで生成されたコード "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.tvFilter = New System.Windows.Forms.TreeView
        Me.tipFilter = New System.Windows.Forms.ToolTip(Me.components)
        Me.chkUseRegex = New System.Windows.Forms.CheckBox
        Me.txtString = New System.Windows.Forms.TextBox
        Me.cboHeader = New System.Windows.Forms.ComboBox
        Me.pnlRightSide = New System.Windows.Forms.Panel
        Me.btnDelete = New System.Windows.Forms.Button
        Me.btnAddOr = New System.Windows.Forms.Button
        Me.btnAddAnd = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnAccept = New System.Windows.Forms.Button
        Me.gpbCondition = New System.Windows.Forms.GroupBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.rbNotInclude = New System.Windows.Forms.RadioButton
        Me.rbInclude = New System.Windows.Forms.RadioButton
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.pnlRightSide.SuspendLayout()
        Me.gpbCondition.SuspendLayout()
        Me.SuspendLayout()
        '
        'tvFilter
        '
        Me.tvFilter.CheckBoxes = True
        Me.tvFilter.Dock = System.Windows.Forms.DockStyle.Left
        Me.tvFilter.ImageIndex = -1
        Me.tvFilter.Location = New System.Drawing.Point(0, 0)
        Me.tvFilter.Name = "tvFilter"
        Me.tvFilter.SelectedImageIndex = -1
        Me.tvFilter.Size = New System.Drawing.Size(376, 262)
        Me.tvFilter.TabIndex = 0
        Me.tipFilter.SetToolTip(Me.tvFilter, "通知フィルターの一覧を表示しています。絞り込み条件は一段下に表示されます。チェックボックスでル" & _
                "ールの有効・無効を切り替えることが出来ます。")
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
        'txtString
        '
        Me.txtString.Location = New System.Drawing.Point(56, 48)
        Me.txtString.Name = "txtString"
        Me.txtString.Size = New System.Drawing.Size(176, 19)
        Me.txtString.TabIndex = 1
        Me.txtString.Text = ""
        Me.tipFilter.SetToolTip(Me.txtString, "正規表現で条件を入力します")
        '
        'cboHeader
        '
        Me.cboHeader.Items.AddRange(New Object() {"From", "To", "Subject", "Cc"})
        Me.cboHeader.Location = New System.Drawing.Point(56, 16)
        Me.cboHeader.Name = "cboHeader"
        Me.cboHeader.Size = New System.Drawing.Size(176, 20)
        Me.cboHeader.TabIndex = 0
        Me.tipFilter.SetToolTip(Me.cboHeader, "From(差出人)、To(宛先)、Subject(件名)などを選択するか、キーボードからヘッダーを入力します")
        '
        'pnlRightSide
        '
        Me.pnlRightSide.Controls.Add(Me.btnDelete)
        Me.pnlRightSide.Controls.Add(Me.btnAddOr)
        Me.pnlRightSide.Controls.Add(Me.btnAddAnd)
        Me.pnlRightSide.Controls.Add(Me.btnCancel)
        Me.pnlRightSide.Controls.Add(Me.btnAccept)
        Me.pnlRightSide.Controls.Add(Me.gpbCondition)
        Me.pnlRightSide.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlRightSide.Location = New System.Drawing.Point(376, 0)
        Me.pnlRightSide.Name = "pnlRightSide"
        Me.pnlRightSide.Size = New System.Drawing.Size(288, 262)
        Me.pnlRightSide.TabIndex = 14
        '
        'btnDelete
        '
        Me.btnDelete.CausesValidation = False
        Me.btnDelete.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDelete.Location = New System.Drawing.Point(184, 152)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(80, 24)
        Me.btnDelete.TabIndex = 9
        Me.btnDelete.Text = "削除"
        '
        'btnAddOr
        '
        Me.btnAddOr.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAddOr.Location = New System.Drawing.Point(16, 184)
        Me.btnAddOr.Name = "btnAddOr"
        Me.btnAddOr.Size = New System.Drawing.Size(152, 24)
        Me.btnAddOr.TabIndex = 8
        Me.btnAddOr.Text = "並列条件(OR)を追加"
        '
        'btnAddAnd
        '
        Me.btnAddAnd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAddAnd.Location = New System.Drawing.Point(16, 152)
        Me.btnAddAnd.Name = "btnAddAnd"
        Me.btnAddAnd.Size = New System.Drawing.Size(152, 24)
        Me.btnAddAnd.TabIndex = 6
        Me.btnAddAnd.Text = "絞り込み条件(AND)を追加"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
        Me.btnCancel.CausesValidation = False
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(176, 224)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(96, 24)
        Me.btnCancel.TabIndex = 11
        Me.btnCancel.Text = "キャンセル"
        '
        'btnAccept
        '
        Me.btnAccept.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
        Me.btnAccept.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.btnAccept.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAccept.Location = New System.Drawing.Point(72, 224)
        Me.btnAccept.Name = "btnAccept"
        Me.btnAccept.Size = New System.Drawing.Size(96, 24)
        Me.btnAccept.TabIndex = 10
        Me.btnAccept.Text = "登録"
        '
        'gpbCondition
        '
        Me.gpbCondition.Controls.Add(Me.chkUseRegex)
        Me.gpbCondition.Controls.Add(Me.Label4)
        Me.gpbCondition.Controls.Add(Me.Label3)
        Me.gpbCondition.Controls.Add(Me.rbNotInclude)
        Me.gpbCondition.Controls.Add(Me.rbInclude)
        Me.gpbCondition.Controls.Add(Me.txtString)
        Me.gpbCondition.Controls.Add(Me.Label2)
        Me.gpbCondition.Controls.Add(Me.cboHeader)
        Me.gpbCondition.Controls.Add(Me.Label1)
        Me.gpbCondition.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.gpbCondition.Location = New System.Drawing.Point(8, 8)
        Me.gpbCondition.Name = "gpbCondition"
        Me.gpbCondition.Size = New System.Drawing.Size(272, 136)
        Me.gpbCondition.TabIndex = 7
        Me.gpbCondition.TabStop = False
        Me.gpbCondition.Text = "条件"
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
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(48, 16)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "文字列"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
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
        'frmFilterEdit
        '
        Me.AcceptButton = Me.btnAccept
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(664, 262)
        Me.Controls.Add(Me.tvFilter)
        Me.Controls.Add(Me.pnlRightSide)
        Me.Name = "frmFilterEdit"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "フィルタ編集"
        Me.pnlRightSide.ResumeLayout(False)
        Me.gpbCondition.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
