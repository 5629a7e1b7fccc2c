''' <summary>
''' Asks at start for the password of an account whose password is not stored.
''' </summary>
Public Class frmConfirmPassword

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Property AccountName() As String
        Get
            Return Me.lblAccount.Text
        End Get
        Set(ByVal Value As String)
            Me.lblAccount.Text = Value
        End Set
    End Property

    Public ReadOnly Property Password() As String
        Get
            Return Me.txtPassword.Text
        End Get
    End Property

End Class
