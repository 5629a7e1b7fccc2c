Imports System.Text.RegularExpressions
Imports com.evvavo.Mail

Namespace MailChecker
    ''' <summary>
    ''' One node of the filter tree that frmFilterEdit draws. The root (Setting.Filter) holds no
    ''' condition; a child narrows its parent (AND) and siblings are alternatives (OR).
    ''' </summary>
    <Serializable()> _
    Public Class MailFilter

        Public HeaderName As String = ""
        Public TargetString As String = ""
        Public Exist As Boolean = True
        Public Enable As Boolean = True
        Public UseRegex As Boolean = False
        Private mFilters As New ArrayList()

        Public Sub Add(ByVal filter As MailFilter)
            mFilters.Add(filter)
        End Sub

        Public Sub Remove(ByVal filter As MailFilter)
            mFilters.Remove(filter)
        End Sub

        Public Function GetFilterArray() As ArrayList
            Return mFilters
        End Function

        ''' <summary>
        ''' A deep copy, so edits made to it leave this tree as it was.
        ''' </summary>
        Public Function Clone() As Object
            Dim copy As MailFilter = CType(Me.MemberwiseClone(), MailFilter)
            copy.mFilters = New ArrayList()
            For Each child As MailFilter In mFilters
                copy.mFilters.Add(child.Clone())
            Next child
            Return copy
        End Function

        ''' <summary>
        ''' True when this root is enabled and one of its enabled conditions matches the mail.
        ''' </summary>
        Public Function Verify(ByVal mail As MailItem) As Boolean
            Return Me.Enable AndAlso AnyMatch(mail)
        End Function

        Private Function AnyMatch(ByVal mail As MailItem) As Boolean
            For Each child As MailFilter In mFilters
                If child.Enable AndAlso child.Match(mail) Then Return True
            Next child
            Return False
        End Function

        Private Function Match(ByVal mail As MailItem) As Boolean
            Dim header As String = mail.GetHeader(HeaderName)
            Dim contains As Boolean
            If UseRegex Then
                contains = Regex.IsMatch(header, TargetString, RegexOptions.IgnoreCase)
            Else
                contains = 0 <= header.IndexOf(TargetString, StringComparison.OrdinalIgnoreCase)
            End If
            If contains <> Exist Then Return False
            ' Enabled children narrow the condition: one of them has to match as well.
            For Each child As MailFilter In mFilters
                If child.Enable Then Return AnyMatch(mail)
            Next child
            Return True
        End Function

    End Class
End Namespace
