Partial Class frmNotifyIcon
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private WithEvents frmNotifyIcon As System.Windows.Forms.Form
    Friend WithEvents timCheck As System.Windows.Forms.Timer
    Friend WithEvents timAnimation As System.Windows.Forms.Timer

    Private WithEvents notifyicon As System.Windows.Forms.NotifyIcon
    Private components As System.ComponentModel.IContainer

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.notifyicon = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.timCheck = New System.Windows.Forms.Timer(Me.components)
        Me.timAnimation = New System.Windows.Forms.Timer(Me.components)

        Me.notifyicon.Text = ""
        Me.notifyicon.Visible = True
        Me.timCheck.Interval = 60000
        Me.timAnimation.Interval = 500

        Me.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(21, 8)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Location = New System.Drawing.Point(500, 500)
        Me.Name = "frmNotifyIcon"
        Me.Opacity = 0
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.WindowState = System.Windows.Forms.FormWindowState.Minimized

    End Sub

End Class
