Namespace MailChecker

Partial Class frmNortifyIcon
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    'Windows フォーム デザイナのサポートに必要です。
    'Windows フォーム デザイナを使って変更できます。  
    'コード エディタを使って変更しないでください。
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.notifyicon = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.timCheck = New System.Windows.Forms.Timer(Me.components)
        Me.timAnimation = New System.Windows.Forms.Timer(Me.components)
        '
        'notifyicon
        '
        Me.notifyicon.Text = ""
        Me.notifyicon.Visible = True
        '
        'timCheck
        '
        Me.timCheck.Enabled = True
        Me.timCheck.Interval = 60000
        '
        'timAnimation
        '
        Me.timAnimation.Interval = 500
        '
        'frmNortifyIcon
        '
        Me.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(104, 16)
        Me.ControlBox = False
        Me.Enabled = False
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmNortifyIcon"
        Me.Opacity = 0
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual

    End Sub

    Private WithEvents notifyicon As System.Windows.Forms.NotifyIcon
    Friend WithEvents timCheck As System.Windows.Forms.Timer
    Friend WithEvents timAnimation As System.Windows.Forms.Timer

End Class

End Namespace
