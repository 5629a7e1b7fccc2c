''' <summary>
''' An About dialog that shows the product version, makes the full text of two link labels
''' clickable, and sets the window icon from an embedded resource. The icon is loaded in the
''' constructor and applied in Load; each click handler hands the link's stored target to
''' Process.Start, which opens it with the system's default handler.
''' </summary>
Public Class frmAbout
    Inherits System.Windows.Forms.Form

    Private objAssemble As System.Reflection.Assembly
    Private mNormalIcon As System.Drawing.Icon

#Region " Windows フォーム デザイナで生成されたコード "

    Public Sub New()
        MyBase.New()

        objAssemble = System.Reflection.Assembly.GetExecutingAssembly()
        ' If the resource name matches nothing, the stream is Nothing, the Icon constructor
        ' throws, and the form cannot be created.
        mNormalIcon = New System.Drawing.Icon(objAssemble.GetManifestResourceStream("com.evvavo.nemchi.ico"))

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

#End Region

#Region "React Window Event"
    Private Sub frmAbout_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.lblVersion.Text = "Version " & Application.ProductVersion

        '追加したリンクの色、アドレス、開始位置、長さを設定する
        llbWeb.Links.Add(0, llbWeb.Text.Length, "http://www.sample-site.example")

        'メールボックス
        '追加したリンクの色、アドレス、開始位置、長さを設定する
        llbMail.Links.Add(0, llbMail.Text.Length, "mailto:info@sample-site.example")

        Me.Icon = mNormalIcon


    End Sub

#End Region

#Region "React Control Event"
    ''' <summary>
    ''' LinkData is the target attached in Load, because the link spans from 0 to the label's text
    ''' length.
    ''' </summary>
    Private Sub llbWeb_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llbWeb.LinkClicked

        'リンクが結合されているデータを取得する
        System.Diagnostics.Process.Start(e.Link.LinkData.ToString)

    End Sub

    ''' <summary>
    ''' Same as the web link, but the target is a mailto address, so the default mail client opens.
    ''' </summary>
    Private Sub llbMail_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llbMail.LinkClicked

        'リンクが結合されているデータを取得する
        System.Diagnostics.Process.Start(e.Link.LinkData.ToString)

    End Sub
#End Region
End Class
