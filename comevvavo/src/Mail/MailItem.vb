Namespace Mail
    ''' <summary>
    ''' One mail as the list shows it: its decoded header lines, its UID on the server and the
    ''' account it came from.
    ''' </summary>
    Public Class MailItem

        Public HeaderText As ArrayList
        Public Uid As String
        Public AccountName As String

        ''' <summary>
        ''' The value of the named header, the name matched ignoring case; "" when the mail has
        ''' none.
        ''' </summary>
        Public Function GetHeader(ByVal name As String) As String
            For Each line As String In Me.HeaderText
                Dim colon As Integer = line.IndexOf(":")
                If 0 < colon AndAlso String.Compare(line.Substring(0, colon).Trim(), name, True) = 0 Then
                    Return line.Substring(colon + 1).Trim()
                End If
            Next line
            Return ""
        End Function

    End Class
End Namespace
