Partial Class frmMailList
    Inherits System.Windows.Forms.Form

#Region " Windows フォーム デザイナで生成されたコード "

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not (components Is Nothing) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    Friend WithEvents lstMailList As System.Windows.Forms.ListView
    Friend WithEvents chFrom As System.Windows.Forms.ColumnHeader
    Friend WithEvents chSubject As System.Windows.Forms.ColumnHeader
    Friend WithEvents timShow As System.Windows.Forms.Timer
    Friend WithEvents cntMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents miFromFilter As System.Windows.Forms.MenuItem
    Friend WithEvents miToFilter As System.Windows.Forms.MenuItem
    Friend WithEvents miDomain As System.Windows.Forms.MenuItem
    Friend WithEvents chAccount As System.Windows.Forms.ColumnHeader
    Friend WithEvents timMousePosition As System.Windows.Forms.Timer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.lstMailList = New System.Windows.Forms.ListView
        Me.chAccount = New System.Windows.Forms.ColumnHeader
        Me.chFrom = New System.Windows.Forms.ColumnHeader
        Me.chSubject = New System.Windows.Forms.ColumnHeader
        Me.timShow = New System.Windows.Forms.Timer(Me.components)
        Me.cntMenu = New System.Windows.Forms.ContextMenu
        Me.miFromFilter = New System.Windows.Forms.MenuItem
        Me.miToFilter = New System.Windows.Forms.MenuItem
        Me.miDomain = New System.Windows.Forms.MenuItem
        Me.timMousePosition = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'lstMailList
        '
        Me.lstMailList.BackColor = System.Drawing.SystemColors.Window
        Me.lstMailList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chAccount, Me.chFrom, Me.chSubject})
        Me.lstMailList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstMailList.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstMailList.FullRowSelect = True
        Me.lstMailList.GridLines = True
        Me.lstMailList.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lstMailList.Location = New System.Drawing.Point(0, 0)
        Me.lstMailList.Name = "lstMailList"
        Me.lstMailList.Size = New System.Drawing.Size(584, 54)
        Me.lstMailList.TabIndex = 0
        Me.lstMailList.View = System.Windows.Forms.View.Details
        '
        'chAccount
        '
        Me.chAccount.Text = "アカウント"
        Me.chAccount.Width = 86
        '
        'chFrom
        '
        Me.chFrom.Text = "差出人"
        Me.chFrom.Width = 208
        '
        'chSubject
        '
        Me.chSubject.Text = "件名"
        Me.chSubject.Width = 295
        '
        'timShow
        '
        Me.timShow.Interval = 5000
        '
        'cntMenu
        '
        Me.cntMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.miFromFilter, Me.miToFilter, Me.miDomain})
        '
        'miFromFilter
        '
        Me.miFromFilter.Index = 0
        Me.miFromFilter.Text = "この差出人のメールをフィルタする"
        '
        'miToFilter
        '
        Me.miToFilter.Index = 1
        Me.miToFilter.Text = "この宛名のメールをフィルタする"
        '
        'miDomain
        '
        Me.miDomain.Index = 2
        Me.miDomain.Text = "この差出人のドメインをフィルタする"
        '
        'timMousePosition
        '
        Me.timMousePosition.Interval = 500
        '
        'frmMailList
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(584, 54)
        Me.Controls.Add(Me.lstMailList)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "frmMailList"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "新着一覧"
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
