''' <summary>
''' Appends lines with their time to a log file: the protocol log, messages and errors.
''' </summary>
Public Class Logger

    Private mWriter As IO.StreamWriter

    ''' <summary>
    ''' Log.txt in the per-user settings folder.
    ''' </summary>
    Public Sub New()
        Me.New(IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Evvavo\NEMCHI\Log.txt"))
    End Sub

    Public Sub New(ByVal path As String)
        mWriter = New IO.StreamWriter(path, True)
        mWriter.AutoFlush = True
    End Sub

    ''' <summary>
    ''' A line of the dialogue with the server.
    ''' </summary>
    Public Sub Put(ByVal line As String)
        mWriter.WriteLine(DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss") & " " & line)
    End Sub

    Public Sub PutLog(ByVal message As String)
        Put("[LOG] " & message)
    End Sub

    Public Sub PutErrorLog(ByVal title As String, ByVal ex As Exception)
        Put("[ERROR] " & title & " : " & ex.GetType().FullName & " : " & ex.Message & ControlChars.CrLf & ex.StackTrace)
    End Sub

    Public Sub Close()
        mWriter.Close()
    End Sub

End Class
