''' <summary>
''' The program's message boxes: its name as caption and the icon that matches the message.
''' </summary>
Public Class MessageWindow

    Public Shared Sub ShowInfo(ByVal message As String)
        MessageBox.Show(message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Public Shared Sub ShowWarningInfo(ByVal message As String)
        MessageBox.Show(message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
    End Sub

    Public Shared Sub ShowErrorInfo(ByVal message As String)
        MessageBox.Show(message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    Public Shared Function ShowErrorYesNo(ByVal message As String) As DialogResult
        Return MessageBox.Show(message, Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Error)
    End Function

End Class
