Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' Turns a mail's header lines, as the server sent them, into readable ones: folded lines are
''' joined and RFC 2047 encoded words are decoded in their charset.
''' </summary>
Public Class MailDecoder

    Private Shared ReadOnly EncodedWord As New Regex("=\?([^?]+)\?([BbQq])\?([^?]*)\?=")

    Public Function GetDecordedArray(ByVal lines As ArrayList) As ArrayList
        Dim headers As New ArrayList()
        For Each line As String In lines
            ' A line that starts with a blank continues the one before it.
            If 0 < headers.Count AndAlso 0 < line.Length AndAlso (line.Chars(0) = " "c Or line.Chars(0) = ControlChars.Tab) Then
                headers(headers.Count - 1) = CStr(headers(headers.Count - 1)) & line
            Else
                headers.Add(line)
            End If
        Next line
        For index As Integer = 0 To headers.Count - 1
            headers(index) = DecodeLine(CStr(headers(index)))
        Next index
        Return headers
    End Function

    Private Function DecodeLine(ByVal line As String) As String
        Dim result As New StringBuilder()
        Dim last As Integer = 0
        Dim match As Match = EncodedWord.Match(line)
        Do While match.Success
            Dim between As String = line.Substring(last, match.Index - last)
            ' The blank between two adjacent encoded words is not part of the text.
            If last = 0 OrElse between.Trim() <> "" Then
                result.Append(between)
            End If
            result.Append(DecodeWord(match))
            last = match.Index + match.Length
            match = match.NextMatch()
        Loop
        result.Append(line.Substring(last))
        Return result.ToString()
    End Function

    Private Function DecodeWord(ByVal word As Match) As String
        Try
            Dim enc As Encoding = Encoding.GetEncoding(word.Groups(1).Value)
            Dim text As String = word.Groups(3).Value
            If word.Groups(2).Value.ToUpper() = "B" Then
                Return enc.GetString(Convert.FromBase64String(text))
            End If
            Dim bytes As New IO.MemoryStream()
            Dim index As Integer = 0
            Do While index < text.Length
                If text.Chars(index) = "="c AndAlso index + 2 < text.Length Then
                    bytes.WriteByte(Convert.ToByte(text.Substring(index + 1, 2), 16))
                    index += 3
                Else
                    Dim c As Char = text.Chars(index)
                    If c = "_"c Then c = " "c
                    bytes.WriteByte(CByte(AscW(c)))
                    index += 1
                End If
            Loop
            Return enc.GetString(bytes.ToArray())
        Catch ex As Exception
            ' An unknown charset or a broken word stays as it was sent.
            Return word.Value
        End Try
    End Function

End Class
