' A pop-up list window that shows queued mail items, one row each with account name, From and
' Subject. It hides itself after a set number of seconds unless the pointer is over it, and it can
' build filters from the selected mail. Callers assign Setting and GUISetting, call Add for each
' mail, then call DrawForm. DrawForm fills the rows, sizes and positions the window, fades it in
' and starts timShow. When timShow fires, HideWindow raises FormClosing and fades the window out.
' timMousePosition holds timShow stopped while the pointer is over the window.
Imports com.evvavo.MailChecker
Imports com.evvavo.Mail
Imports System.Text.RegularExpressions

Public Class frmMailList

    ''' <summary>
    ''' Win32 call used only to change z-order; the SWP_NOSIZE and SWP_NOMOVE flags keep the
    ''' window's size and position.
    ''' </summary>
    Private Declare Auto Function SetWindowPos Lib "user32" (ByVal hwnd As IntPtr, _
                                             ByVal hWndInsertAfter As Integer, _
                                             ByVal x As Integer, _
                                             ByVal y As Integer, _
                                             ByVal cx As Integer, _
                                             ByVal cy As Integer, _
                                             ByVal wFlags As Integer) As Integer


    'HWND_TOPMOST/HWND_NOTOPMOST
    Private Const HWND_TOP As Integer = &H0
    Private Const HWND_BOTTOM As Integer = &H1
    ''' <summary>
    ''' HWND_TOPMOST and HWND_NOTOPMOST are the special insert-after handles that set or clear the
    ''' window's always-on-top state.
    ''' </summary>
    Private Const HWND_TOPMOST As Integer = -1
    Private Const HWND_NOTOPMOST As Integer = -2

    'SetWindowPosで表示されるフラグ
    Private Const SWP_NOSIZE As Integer = &H1
    Private Const SWP_NOMOVE As Integer = &H2
    Private Const SWP_NOACTIVATE As Integer = &H10
    Private Const SWP_SHOWWINDOW As Integer = &H40


    Private Const WM_ENDSESSION As Integer = &H16

#Region " フィールド "

    ''' <summary>
    ''' Holds MailItem objects in the same order as the ListView rows. The filter menu handlers rely
    ''' on this, because they index this list with the selected row's index.
    ''' </summary>
    Private mailLists As New ArrayList()
    Private mSetting As MailChecker.Setting
    Private mGUISetting As NemchiCore.GUISetting
    ''' <summary>
    ''' Tracks the faded-in state set by FadeIn and FadeOut, separately from the form's Visible
    ''' property.
    ''' </summary>
    Private mVisible As Boolean = False
    Private mAfterClosed As Boolean
    ''' <summary>
    ''' Starts True, so ResetTimer does nothing until Clear or DrawForm has run its Finally block.
    ''' </summary>
    Private mNonEvent As Boolean = True
    ''' <summary>
    ''' Pixels added for the column header when the client height is computed.
    ''' </summary>
    Const cHeaderHeight As Integer = 28
#End Region

#Region " パラメータ "
    Public Property Setting() As MailChecker.Setting
        Get
            Return mSetting
        End Get
        Set(ByVal Value As MailChecker.Setting)
            mSetting = Value
        End Set
    End Property
    Public Property GUISetting() As NemchiCore.GUISetting
        Get
            Return mGUISetting
        End Get
        Set(ByVal Value As NemchiCore.GUISetting)
            ' The setter repositions the window at once, so the value must not be Nothing.
            mGUISetting = Value
            'ウィンドウ位置変更
            Call SetWindowPosision()
        End Set
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            Return mailLists.Count
        End Get
    End Property

    Public ReadOnly Property VisibleForm() As Boolean
        Get
            Return mVisible
        End Get
    End Property

#End Region

#Region " New "

    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' With opacity 0, the Show/Hide pair creates the window without a visible flash, so later
        ' SetWindowPos calls have a real handle to work on.
        Me.Opacity = 0

        MyBase.Show()
        MyBase.Hide()
    End Sub

#End Region

#Region " プロパティ "

    Public Event DoubleClickedWindow As DoubleClickEventHandler
    Public Event FormClosing As ClosingEventHandler
    Public Event FilterAdding As FillterAddingEventHandler

    ''' <summary>
    ''' Adding only queues the mail; it appears only after the next DrawForm.
    ''' </summary>
    Public Sub Add(ByVal mi As Mail.MailItem)
        mailLists.Add(mi)
    End Sub

    Public Sub Clear()
        Try
            ' Rows are cleared while mNonEvent is True, and the Finally block always sets it back
            ' to False.
            mNonEvent = True
            mailLists = New ArrayList()
            lstMailList.Items.Clear()
        Catch ex As Exception
            Throw ex
        Finally
            mNonEvent = False
        End Try
    End Sub

    Public Sub DrawForm()
        Try
            ' With no mail queued the window is neither rebuilt nor shown.
            If mailLists.Count = 0 Then
                Exit Sub
            End If
            mNonEvent = True
            lstMailList.Items.Clear()

            'タイマリセット
            timShow.Stop()
            timMousePosition.Start()

            ' 設定に基づいてフォーム表示
            Call SetWindowPosision()

            Dim columns As ListView.ColumnHeaderCollection = lstMailList.Columns
            Dim i As Integer
            ' Both column arrays are read by index, so the ListView must have at least as many
            ' columns as ColumnNames has names.
            For i = 0 To mGUISetting.ListColumn.ColumnNames.Count - 1
                columns(i).Width = mGUISetting.ListColumn.ColumnWidthes(i)
            Next

            lstMailList.ContextMenu = cntMenu
            For i = 0 To mailLists.Count - 1
                Dim row As ListViewItem = New ListViewItem()
                Dim mi As Mail.MailItem = CType(mailLists(i), Mail.MailItem)

                row.Text = mi.AccountName
                row.SubItems.Add(mi.GetHeader("From"))
                row.SubItems.Add(mi.GetHeader("Subject"))
                lstMailList.Items.Add(row)
            Next i
            ' The height reserves one row more than the item count, plus the header. For example,
            ' 17-pixel rows and 3 items give 17*(3+1)+28 = 96.
            Dim r As Rectangle = lstMailList.Items(0).Bounds
            Me.ClientSize = New Size(Me.ClientSize.Width, r.Height * (lstMailList.Items.Count + 1) + cHeaderHeight)
            If mSetting.TopMost Then
                SetWindowPos(Me.Handle, HWND_TOPMOST, 0, 0, 0, 0, SWP_NOSIZE + SWP_NOMOVE + SWP_NOACTIVATE + SWP_SHOWWINDOW)
            Else
                ' Making the window topmost and then dropping that state brings it above other
                ' windows once without pinning it there.
                SetWindowPos(Me.Handle, HWND_TOPMOST, 0, 0, 0, 0, SWP_NOSIZE + SWP_NOMOVE + SWP_NOACTIVATE + SWP_SHOWWINDOW)
                SetWindowPos(Me.Handle, HWND_NOTOPMOST, 0, 0, 0, 0, SWP_NOSIZE + SWP_NOMOVE + SWP_NOACTIVATE)
            End If
            ' Where user32 is only emulated, as under Mono, SWP_SHOWWINDOW leaves the form hidden.
            Me.Visible = True
            Call FadeIn()
            mAfterClosed = False

            ' タイマー作動
            timShow.Interval = mSetting.ShowSecond * 1000
            timShow.Start()
        Catch ex As Exception
            Throw
        Finally
            mNonEvent = False
        End Try
    End Sub
    ''' <summary>
    ''' Applies the stored size and position, then checks them against the bounds of the screen the
    ''' form now lies on. A coordinate outside those bounds is reset to 0 and written back into
    ''' GUISetting. On a 0–1920 wide screen, X=2500 becomes 0 while Y is kept.
    ''' </summary>
    Private Sub SetWindowPosision()
        Me.Size = mGUISetting.ListSize
        Me.Left = mGUISetting.ListPos.X
        Me.Top = mGUISetting.ListPos.Y

        Dim r As Rectangle = Screen.GetBounds(Me)

        If mGUISetting.ListPos.X < r.Left Or r.Right < mGUISetting.ListPos.X Then
            mGUISetting.ListPos = New Point(0, mGUISetting.ListPos.Y)
            Me.Left = mGUISetting.ListPos.X
        End If
        If mGUISetting.ListPos.Y < r.Top Or r.Bottom < mGUISetting.ListPos.Y Then
            mGUISetting.ListPos = New Point(mGUISetting.ListPos.X, 0)
            Me.Top = mGUISetting.ListPos.Y
        End If
    End Sub

    ''' <summary>
    ''' Steps opacity from 0 to 1 in 11 steps of 0.1 with 5 ms pauses. DoEvents lets the form
    ''' repaint between steps, but other events can also run during the fade. When the window is
    ''' already shown or fading is disabled, it jumps straight to opaque.
    ''' </summary>
    Private Sub FadeIn()

        If mVisible = False And mSetting.DisableFade = False Then
            mVisible = True
            Dim i As Integer
            For i = 0 To 100 Step 10
                Application.DoEvents()
                System.Threading.Thread.Sleep(5)
                Me.Opacity = i / 100
            Next
        End If
        mVisible = True
        Me.Opacity = 1

    End Sub

    Private Sub FadeOut()
        ' Also works before Setting is assigned, in which case it simply goes transparent.
        If Not mSetting Is Nothing Then
            If mVisible = True And mSetting.DisableFade = False Then
                mVisible = False
                Dim i As Integer
                For i = 100 To 0 Step -10
                    Application.DoEvents()
                    System.Threading.Thread.Sleep(5)
                    Me.Opacity = i / 100
                Next
            End If
        End If
        mVisible = False
        Me.Opacity = 0
    End Sub

    Private Sub timShow_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timShow.Tick
        Call HideWindow()
    End Sub

    ''' <summary>
    ''' Both timers are stopped first, so neither can fire again during the fade. FormClosing is
    ''' raised before the window fades. Errors are shown in a message box instead of being passed to
    ''' the caller.
    ''' </summary>
    Public Sub HideWindow()
        Try
            timShow.Stop()
            timMousePosition.Stop()
            RaiseEvent FormClosing()
            Call Me.FadeOut()
            Me.Hide()
        Catch ex As Exception
            MessageBox.Show(ex.Message + vbCrLf + ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Stop followed by Start restarts the hide countdown from its full interval.
    ''' </summary>
    Private Sub ResetTimer()
        If mNonEvent Then
            Exit Sub
        End If
        timShow.Stop()
        timShow.Start()
    End Sub


    Private Sub miFromFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miFromFilter.Click
        Try
            Dim f As New MailChecker.MailFilter()
            With f
                .HeaderName = "From"
                ' With no row selected, SelectedIndices(0) throws ArgumentOutOfRangeException.
                ' That exception is silently caught, so the menu item does nothing.
                .TargetString = CType(mailLists.Item(lstMailList.SelectedIndices(0)), Mail.MailItem).GetHeader("From")
                .Exist = True
                .Enable = True
            End With
            Call AddFilter(f)
        Catch ex As System.ArgumentOutOfRangeException
        Catch ex As Exception
            MessageWindow.ShowErrorInfo(ex.Message)
        End Try
    End Sub

    Private Sub miToFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miToFilter.Click
        Try
            Dim f As New MailChecker.MailFilter()
            With f
                .HeaderName = "To"
                ' Uses the same selection rules as the From filter, but takes the To header.
                .TargetString = CType(mailLists.Item(lstMailList.SelectedIndices(0)), Mail.MailItem).GetHeader("To")
                .Exist = True
                .Enable = True
            End With
            Call AddFilter(f)
        Catch ex As System.ArgumentOutOfRangeException
        Catch ex As Exception
            MessageWindow.ShowErrorInfo(ex.Message)
        End Try
    End Sub

    Private Sub lstMailList_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstMailList.MouseMove
        Me.Visible = True
    End Sub

    Private Sub frmMailList_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        mAfterClosed = True
    End Sub

    Private Sub frmMailList_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Closing the form raises the same FormClosing event that HideWindow raises.
        RaiseEvent FormClosing()
    End Sub

    Private Sub miDomain_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles miDomain.Click
        Try
            Dim from As String = CType(mailLists.Item(lstMailList.SelectedIndices(0)), Mail.MailItem).GetHeader("From")

            Dim reg As New Regex("\<.+(?<value>@.+)\>")
            Dim ma As Match = reg.Match(from)
            Dim domain As String
            If ma.Success Then
                domain = ma.Result("${value}")
            Else
                reg = New Regex("(?<value>@.+)")
                ma = reg.Match(from)
                If ma.Success = False Then
                    MessageWindow.ShowInfo("アドレス '" + from + "' からドメイン部分を抽出できませんでした")
                    Exit Sub
                End If
                domain = ma.Result("${value}")
            End If

            Dim f As New MailChecker.MailFilter()
            With f
                .HeaderName = "From"
                ' The target is the domain part including its leading @, not the full address.
                .TargetString = domain
                .Exist = True
                .Enable = True
            End With
            Call AddFilter(f)
        Catch ex As System.ArgumentOutOfRangeException
        Catch ex As Exception
            MessageWindow.ShowErrorInfo(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Appends to the shared Setting's filter list and then raises FilterAdding, so subscribers
    ''' learn that the list changed.
    ''' </summary>
    Public Sub AddFilter(ByVal filter As MailChecker.MailFilter)
        mSetting.Filter.Add(filter)
        RaiseEvent FilterAdding()
    End Sub

    Private Sub lstMailList_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstMailList.DoubleClick
        RaiseEvent DoubleClickedWindow()
    End Sub


    Private Sub lstMailList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstMailList.SelectedIndexChanged

    End Sub

    Private Sub frmMailList_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    Private Sub timMousePosition_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles timMousePosition.Tick
        ' A 1×1 rectangle at the cursor tests whether the pointer is inside the window. While it
        ' is, timShow stays stopped; once the pointer leaves, Start resumes the countdown with a
        ' full interval.
        Dim mr As New Rectangle(System.Windows.Forms.Control.MousePosition.X, System.Windows.Forms.Control.MousePosition.Y, 1, 1)
        Dim r As Rectangle = Me.DesktopBounds
        If r.IntersectsWith(mr) Then
            timShow.Stop()
        Else
            timShow.Start()
        End If
    End Sub
#End Region

End Class
