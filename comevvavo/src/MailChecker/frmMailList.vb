' Shows a short-lived popup listing mail senders and subjects, which closes itself when its timer
' fires, and lets the user add sender or recipient filters from a context menu. Callers obtain a
' form through GetInstance, assign Setting, call Add for each MailItem, then call DrawForm. The
' mailLists array and the list view rows are filled in the same order, so a selected row index
' looks up its MailItem. Moving or resizing restarts the close timer, and pointing at the list
' pauses it.
Option Strict On
Imports com.evvavo.Mail
Namespace MailChecker
''' <summary>
'''	frmMailList の概要の説明です。
''' </summary>
Public Class frmMailList

    ''' <summary>
    ''' Used by DrawForm to bring the window to the top and show it without taking keyboard focus.
    ''' </summary>
    Private Declare Auto Function SetWindowPos Lib "user32" (ByVal hwnd As IntPtr, ByVal hWndInsertAfter As Integer, ByVal x As Integer, ByVal y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As Integer

    Private Const SWP_NOSIZE As Integer = &H1
    Private Const SWP_NOMOVE As Integer = &H2
    Private Const SWP_NOACTIVATE As Integer = &H10
    Private Const SWP_SHOWWINDOW As Integer = &H40

    ''' <summary>
    ''' Created when the class loads, so GetInstance always finds an instance to close.
    ''' </summary>
    Private Shared mFrmMailList As New frmMailList()

    Public Event FormClosing As ClosingEventHandler

    Private Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Closes the current popup, which raises its FormClosing, and returns a newly built one, so at
    ''' most one list stays open.
    ''' </summary>
    Shared Function GetInstance() As frmMailList
        If Not mFrmMailList Is Nothing Then
            mFrmMailList.Close()
            mFrmMailList = New frmMailList
        End If
        Return mFrmMailList
    End Function

    ''' <summary>
    ''' Holds MailItem objects whose positions match the list view rows built in DrawForm.
    ''' </summary>
    Private mailLists As New ArrayList
    Private mSetting As Setting
    ''' <summary>
    ''' Pixels reserved for the column header when DrawForm sizes the window.
    ''' </summary>
    Private Const cHeaderHeight As Integer = 28
    '設定
    Property Setting() As Setting
        Get
            Return mSetting
        End Get
        Set(ByVal Value As Setting)
            mSetting = Value
        End Set
    End Property

    '追加されたメール情報
    Sub Add(ByVal mi As MailItem)
        mailLists.Add(mi)
    End Sub

    '消去
    Sub Clear()
        mailLists = New ArrayList
        lstMailList.Items.Clear()
    End Sub

    ''' <summary>
    ''' Setting must be assigned first, or the first mSetting access throws. The timer is stopped so
    ''' the popup cannot close while it is being laid out.
    ''' </summary>
    Sub DrawForm()
        timShow.Stop()
        '設定
        Me.TopMost = mSetting.TopMost
        Me.Size = mSetting.ListSize
        Me.Left = mSetting.ListPos.X
        Me.Top = mSetting.ListPos.Y
        Dim i As Integer
        ' Each saved width is applied to the column at the same position, so ListColW must not
        ' hold more entries than there are columns.
        For i = 0 To mSetting.ListColW.Count - 1
            lstMailList.Columns(i).Width = CInt(mSetting.ListColW(i))
        Next
        lstMailList.ContextMenu = cntMenu

        lstMailList.Visible = True

        Dim lstItem As ListViewItem
        Dim mi As MailItem

        ' Rows are appended to whatever the view already holds, and only Clear empties it.
        For i = 0 To mailLists.Count - 1
            lstItem = New ListViewItem
            mi = CType(mailLists(i), MailItem)
            lstItem.Text = mi.fromName
            lstItem.SubItems.Add(mi.subject)
            lstMailList.Items.Add(lstItem)
        Next

        ' Sizes the window to fit every row: with a font height of 12 and 3 mails, the client
        ' height is (12 + 1) * 3 + 28 = 67.
        Me.ClientSize = New Size( _
                                    Me.ClientSize.Width, _
                                    ((lstMailList.Font.Height + 1) * lstMailList.Items.Count) + cHeaderHeight _
                                 )
        Me.Show()
        Me.Hide()
        ' Insert-after 0 puts the window at the top; the flags keep its size and position and show
        ' it without activating it.
        SetWindowPos(Me.Handle, 0, 0, 0, 0, 0, SWP_NOSIZE Or SWP_NOMOVE Or SWP_NOACTIVATE Or SWP_SHOWWINDOW)
        Me.Show()
        timShow.Start()

    End Sub

    Private Sub timShow_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timShow.Tick
        Me.Close()
    End Sub

    ''' <summary>
    ''' Exceptions thrown by FormClosing handlers are shown in a message box instead of propagating.
    ''' </summary>
    Private Sub frmMailList_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Try
            RaiseEvent FormClosing()
        Catch ex As System.Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub ResetTimer()
        timShow.Stop()
        timShow.Start()
    End Sub

    Private Sub frmMailList_LocationChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.LocationChanged
        Try
            ResetTimer()
        Catch ex As System.Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub lstMailList_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstMailList.Resize
        Try
            ResetTimer()
        Catch ex As System.Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    Private Sub lstMailList_Layout(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles lstMailList.Layout
        Try
            ResetTimer()
        Catch ex As System.Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' With no row selected, SelectedIndices(0) throws ArgumentOutOfRangeException, which is caught
    ''' and ignored, so no filter is added.
    ''' </summary>
    Private Sub miFromFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miFromFilter.Click
        Try
            Dim mFilter As New MailFilter
            With mFilter
                .HeaderName = MailItem.HeaderType.FromHeader
                .TargetString = CType(mailLists(lstMailList.SelectedIndices(0)), MailItem).fromName
                .Exist = True
                .Enable = True
            End With
            mSetting.Filter.Add(mFilter)
        Catch ex As ArgumentOutOfRangeException
        Catch ex As Exception
            MessageWindow.ShowErrorInfo(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the same kind of filter as the sender item, but matches the To header against the
    ''' mail's toName.
    ''' </summary>
    Private Sub miToFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miToFilter.Click
        Try
            Dim mFilter As New MailFilter
            With mFilter
                .HeaderName = MailItem.HeaderType.ToHeader
                .TargetString = CType(mailLists(lstMailList.SelectedIndices(0)), MailItem).toName
                .Exist = True
                .Enable = True
            End With
            mSetting.Filter.Add(mFilter)
        Catch ex As ArgumentOutOfRangeException
        Catch ex As Exception
            MessageWindow.ShowErrorInfo(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' While the pointer is over the list the timer stays stopped, and MouseLeave starts it again.
    ''' </summary>
    Private Sub lstMailList_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstMailList.MouseMove
        timShow.Stop()
    End Sub

    Private Sub lstMailList_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstMailList.MouseHover
        timShow.Stop()
    End Sub

    Private Sub frmMailList_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        ResetTimer()
    End Sub

    Private Sub lstMailList_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstMailList.MouseLeave
        timShow.Start()
    End Sub

End Class
End Namespace
