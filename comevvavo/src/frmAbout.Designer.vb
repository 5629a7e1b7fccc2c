Partial Class frmAbout
#Region " Windows フォーム デザイナで生成されたコード "

    'フォームは、デザイナ用に dispose をオーバーライドします。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents llbMail As System.Windows.Forms.LinkLabel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents llbWeb As System.Windows.Forms.LinkLabel

    Private Sub InitializeComponent()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.lblVersion = New System.Windows.Forms.Label
        Me.llbWeb = New System.Windows.Forms.LinkLabel
        Me.llbMail = New System.Windows.Forms.LinkLabel
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = mNormalIcon.ToBitmap()
        Me.PictureBox1.Location = New System.Drawing.Point(16, 16)
        Me.PictureBox1.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        '
        'lblVersion
        '
        Me.lblVersion.Location = New System.Drawing.Point(64, 16)
        Me.lblVersion.Size = New System.Drawing.Size(216, 16)
        '
        'llbWeb
        '
        Me.llbWeb.LinkArea = New System.Windows.Forms.LinkArea(0, 0)
        Me.llbWeb.Location = New System.Drawing.Point(64, 40)
        Me.llbWeb.Size = New System.Drawing.Size(216, 16)
        Me.llbWeb.Text = "www.sample-site.example"
        '
        'llbMail
        '
        Me.llbMail.LinkArea = New System.Windows.Forms.LinkArea(0, 0)
        Me.llbMail.Location = New System.Drawing.Point(64, 64)
        Me.llbMail.Size = New System.Drawing.Size(216, 16)
        Me.llbMail.Text = "info@sample-site.example"
        '
        'frmAbout
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(296, 96)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.llbWeb)
        Me.Controls.Add(Me.llbMail)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAbout"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "NEMCHIについて"
        Me.ResumeLayout(False)

    End Sub

#End Region


End Class
