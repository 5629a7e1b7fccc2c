Imports System.Collections.Concurrent
Imports System.IO
Imports System.Reflection
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Threading

''' <summary>
''' Runs the program's forms on one thread, as the program does, answers the modal dialogs that
''' open meanwhile, and reads the program's private state.
''' </summary>
Public Module Ui

    Private ReadOnly work As New BlockingCollection(Of Action)()
    Private ReadOnly answers As New Queue(Of Action(Of Form))()
    Private ReadOnly answered As New List(Of Form)()
    Private ticker As System.Windows.Forms.Timer
    ''' <summary>The texts of the message boxes answered so far.</summary>
    Public ReadOnly Messages As New List(Of String)()
    Private ReadOnly unexpected As New List(Of String)()

    Sub New()
        Dim thread As New Thread(Sub()
                                     For Each item As Action In work.GetConsumingEnumerable()
                                         item()
                                     Next
                                 End Sub)
        thread.IsBackground = True
        thread.SetApartmentState(ApartmentState.STA)
        thread.Start()
    End Sub

    ''' <summary>Runs body on the forms' thread; its failure is the caller's.</summary>
    Public Sub Run(ByVal body As Action)
        Dim failure As Exception = Nothing
        Dim done As New ManualResetEventSlim()
        work.Add(Sub()
                     Try
                         answers.Clear()
                         Messages.Clear()
                         unexpected.Clear()
                         body()
                         Assert.Empty(unexpected)
                         Assert.Empty(answers)
                     Catch ex As Exception
                         failure = ex
                     Finally
                         done.Set()
                     End Try
                 End Sub)
        If Not done.Wait(120000) Then Throw New TimeoutException("the forms' thread hangs")
        If failure IsNot Nothing Then Throw New TargetInvocationException(failure)
    End Sub

    ''' <summary>Each answer, in turn, handles the next modal form that opens.</summary>
    Public Sub Answer(ByVal ParamArray steps() As Action(Of Form))
        For Each stepAction As Action(Of Form) In steps
            answers.Enqueue(stepAction)
        Next
        If ticker Is Nothing Then
            ticker = New System.Windows.Forms.Timer()
            ticker.Interval = 50
            AddHandler ticker.Tick, AddressOf Tick
            ticker.Start()
        End If
    End Sub

    Private Sub Tick(ByVal sender As Object, ByVal e As EventArgs)
        For index As Integer = Application.OpenForms.Count - 1 To 0 Step -1
            Dim form As Form = Application.OpenForms(index)
            If form.Modal AndAlso form.Visible AndAlso Not answered.Contains(form) Then
                answered.Add(form)
                ' A dialog that the test did not expect is noted and cancelled.
                Dim stepAction As Action(Of Form) = Sub(f)
                                                        unexpected.Add(Text(f))
                                                        f.DialogResult = DialogResult.Cancel
                                                    End Sub
                If 0 < answers.Count Then stepAction = answers.Dequeue()
                form.BeginInvoke(New MethodInvoker(Sub()
                                                       Try
                                                           stepAction(form)
                                                       Catch ex As Exception
                                                           unexpected.Add(ex.ToString())
                                                           form.DialogResult = DialogResult.Cancel
                                                       End Try
                                                   End Sub))
                Return
            End If
        Next
    End Sub

    ''' <summary>Answers a message box with the button given, keeping its text.</summary>
    Public Function Reply(ByVal result As DialogResult) As Action(Of Form)
        Return Sub(box)
                   Messages.Add(Text(box))
                   box.DialogResult = result
               End Sub
    End Function

    ''' <summary>A form's caption and, for a message box, its message.</summary>
    Private Function Text(ByVal form As Form) As String
        Dim found As String = form.Text
        For Each field As FieldInfo In form.GetType().GetFields(BindingFlags.NonPublic Or BindingFlags.Instance)
            If field.FieldType Is GetType(String) Then found &= ControlChars.Lf & CStr(field.GetValue(form))
        Next
        Return found
    End Function

    ''' <summary>Waits, with the messages pumped, until the condition holds.</summary>
    Public Sub WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Integer = 20)
        Dim limit As DateTime = DateTime.Now.AddSeconds(seconds)
        Do Until condition()
            If limit < DateTime.Now Then Throw New TimeoutException("the condition did not hold")
            Application.DoEvents()
            Thread.Sleep(20)
        Loop
    End Sub

    ''' <summary>What leaving the control does: Validating, then Validated unless cancelled.</summary>
    Public Sub Leave(ByVal control As Control)
        Dim e As New ComponentModel.CancelEventArgs()
        CallPrivate(control, "OnValidating", e)
        If Not e.Cancel Then CallPrivate(control, "OnValidated", EventArgs.Empty)
    End Sub

    Public Function GetField(ByVal target As Object, ByVal name As String) As Object
        Return target.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(target)
    End Function

    Public Function CallPrivate(ByVal target As Object, ByVal name As String, ByVal ParamArray args() As Object) As Object
        Return target.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, Type.GetTypeArray(args), Nothing).Invoke(target, args)
    End Function

    ''' <summary>
    ''' Gives the program a new, empty per-user folder (ApplicationData is XDG_CONFIG_HOME under
    ''' Mono) and returns its settings folder.
    ''' </summary>
    Public Function NewUserFolder() As String
        Dim root As String = Path.Combine(Path.GetTempPath(), "comevvavo-tests", Guid.NewGuid().ToString("N"))
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", root)
        Dim folder As String = Path.Combine(root, "Evvavo", "NEMCHI")
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    ''' <summary>Writes setting.bin into the folder as the program writes it.</summary>
    Public Sub SaveSetting(ByVal folder As String, ByVal value As Setting)
        Using stream As Stream = File.Create(Path.Combine(folder, "setting.bin"))
            Call New BinaryFormatter().Serialize(stream, value)
        End Using
    End Sub

    Public Function LoadSetting(ByVal file As String) As Setting
        Using stream As Stream = IO.File.OpenRead(file)
            Return CType(New BinaryFormatter().Deserialize(stream), Setting)
        End Using
    End Function

    ''' <summary>Starts the program as Sub Main does, and gives its tray icon.</summary>
    Public Function Start(ByRef program As frmNotifyIcon) As NotifyIcon
        program = New frmNotifyIcon()
        program.Show()
        Return Tray(program)
    End Function

    Public Function Tray(ByVal program As frmNotifyIcon) As NotifyIcon
        Return CType(GetType(frmNotifyIcon).GetProperty("notifyicon", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(program), NotifyIcon)
    End Function

    ''' <summary>Clicks the tray menu's item with this text.</summary>
    Public Sub Click(ByVal program As frmNotifyIcon, ByVal text As String)
        For Each item As MenuItem In Tray(program).ContextMenu.MenuItems
            If item.Text = text Then
                item.PerformClick()
                Return
            End If
        Next
        Throw New ArgumentException("no menu item " & text)
    End Sub

    ''' <summary>An account on the loopback Dovecot that tests/dovecot.sh starts.</summary>
    Public Function Account(ByVal title As String, ByVal protocol As AccountSetting.ProtocolName, Optional ByVal user As String = "alice", Optional ByVal password As String = "secret") As AccountSetting
        Dim ac As New AccountSetting()
        ac.Title = title
        ac.Server = "127.0.0.1"
        ac.Protocol = protocol
        ac.Port = If(protocol = AccountSetting.ProtocolName.Imap, 10143, 10110)
        ac.User = user
        ac.Password = password
        Return ac
    End Function

End Module
