' Lets the user edit a tree of mail filter conditions, where each TreeNode's Tag holds its
' MailFilter and node nesting mirrors the filters' own child lists. On load the setting's filter
' is cloned into mFilters and drawn recursively by SetTreeView. Selecting a node copies its fields
' into the editing controls, and each control's change handler writes back into the selected
' node's filter and rebuilds the node's text. Add and delete buttons change the tree and the
' filter lists together, so the two stay in step. Only Accept stores mFilters back into the
' setting.
Option Explicit On 


Imports System.Windows.Forms
Imports System.Drawing

Namespace MailChecker
Public Class frmFilterEdit

    Public Sub New()
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナーで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化を追加します。
    End Sub

#Region " メンバー変数 "
    ''' <summary>
    ''' Settings object supplied by the caller through the Setting property; it must be set before
    ''' the form loads, because Load reads its Filter.
    ''' </summary>
    Private mSetting As Setting
    Private mMailFilter As MailFilter = New MailFilter
    ''' <summary>
    ''' Working filter tree that every edit changes; Accept assigns it to mSetting.Filter.
    ''' </summary>
    Private mFilters As MailFilter
    ''' <summary>
    ''' Text of the root node, also used by AfterSelect and ChangeTreeText to tell the root apart
    ''' from condition nodes.
    ''' </summary>
    Private Const cRootName As String = "ルート"
    Private Const cNewName As String = "新規"
#End Region

#Region " プロパティー "
    Public Property Setting() As Setting
        Get
            Return mSetting
        End Get
        Set(ByVal Value As Setting)
            mSetting = Value
        End Set
    End Property
#End Region

#Region " メソッド "
    Private Sub frmFilterEdit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim node As TreeNode
        Try
            If Not (mSetting.Filter Is Nothing) Then
                mFilters = CType(mSetting.Filter.Clone, MailFilter)
            Else
                mFilters = New MailFilter()
            End If
            ' node is still Nothing here, so SetTreeView creates the root node and fills node
            ' through ByRef before it is added.
            Call SetTreeView(node, mFilters)
            tvFilter.Nodes.Add(node)
            tvFilter.ExpandAll()
        Catch ex As Exception
            MessageWindow.ShowErrorInfo(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Recursively builds nodes: when node is Nothing it becomes the root for filter, otherwise a
    ''' new child of node is made for filter. Each filter in GetFilterArray is then attached under
    ''' the current node. Example: HeaderName 0 with TargetString "abc" and Exist True gives the
    ''' text of cboHeader item 0, then " : abc", then the "contains" suffix.
    ''' </summary>
    Private Function SetTreeView(ByRef node As TreeNode, ByRef filter As MailFilter) As TreeNode
        Dim current As New TreeNode
        Dim filterList As ArrayList
        Dim exist As String
        If node Is Nothing Then
            node = New TreeNode()
            node.Text = cRootName
            node.Checked = filter.Enable
            node.Tag = filter
            current = node
        Else
            If filter.Exist = True Then
                exist = "を含む"
            Else
                exist = "を含まない"
            End If
            ' HeaderName is used as an index into cboHeader's items, so it must be within the
            ' combo's item range.
            current.Text = cboHeader.Items.Item(filter.HeaderName) & " : " & filter.TargetString & exist
            current.Checked = filter.Enable
            current.Tag = filter
            node.Nodes.Add(current)
        End If

        filterList = filter.GetFilterArray
        Dim one As MailFilter
        For Each one In filterList
            Call SetTreeView(current, one)
        Next

        Return Nothing
    End Function

    Private Sub btnAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAccept.Click
        Try
            mSetting.Filter = mFilters
            Me.Close()
        Catch ex As Exception
            MessageWindow.ShowErrorInfo(ex.Message)
        End Try
    End Sub

    Private Sub tvFilter_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvFilter.AfterSelect
        Try
            ' The root has no parent, so deleting it or adding a sibling to it is blocked; its
            ' fields are not edited either.
            If e.Node.Text = cRootName Then
                gpbCondition.Enabled = False
                btnDelete.Enabled = False
                btnAddOr.Enabled = False
                chkUseRegex.Enabled = False
            Else
                gpbCondition.Enabled = True
                btnDelete.Enabled = True
                btnAddOr.Enabled = True
                chkUseRegex.Enabled = True
            End If

            'フィルター条件を設定
            With CType(e.Node.Tag, MailFilter)
                cboHeader.SelectedIndex = .HeaderName
                txtString.Text = .TargetString
                If .Exist = True Then
                    rbInclude.Checked = True
                Else
                    rbNotInclude.Checked = True
                End If
                chkUseRegex.Checked = .UseRegex
            End With
        Catch ex As Exception
            MessageWindow.ShowErrorInfo(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Adds an empty filter as a child of the selected node, in both the tree and the selected
    ''' node's filter list.
    ''' </summary>
    Private Sub btnAddAnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddAnd.Click
        Try
            With tvFilter
                Dim aFilter As MailFilter = New MailFilter
                Dim node As New TreeNode
                node.Text = cNewName
                node.Tag = aFilter
                node.Checked = True
                .SelectedNode.Nodes.Add(node)
                CType(.SelectedNode.Tag, MailFilter).Add(aFilter)
                .SelectedNode.Expand()
                ' Selecting the new node fires AfterSelect, which loads the empty filter's values
                ' into the controls.
                .SelectedNode = node
                cboHeader.Focus()
            End With
        Catch ex As Exception
            MessageWindow.ShowErrorInfo(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Adds an empty filter beside the selected node, under its parent node and in the parent's
    ''' filter list.
    ''' </summary>
    Private Sub btnAddOr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddOr.Click
        Try
            With tvFilter
                Dim aFilter As MailFilter = New MailFilter
                Dim node As New TreeNode
                node.Text = cNewName
                node.Tag = aFilter
                node.Checked = True
                .SelectedNode.Parent.Nodes.Add(node)
                CType(.SelectedNode.Parent.Tag, MailFilter).Add(aFilter)
                .SelectedNode = node
                cboHeader.Focus()
            End With
        Catch ex As Exception
            MessageWindow.ShowErrorInfo(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Removes the selected filter from its parent's list before the node goes, because the parent
    ''' is only reachable through SelectedNode.Parent.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Try
            'フィルタから削除
            Dim parent As MailFilter = CType(tvFilter.SelectedNode.Parent.Tag, MailFilter)
            Dim child As MailFilter = CType(tvFilter.SelectedNode.Tag, MailFilter)

            parent.Remove(child)

            'ノードを削除
            tvFilter.SelectedNode.Remove()
        Catch ex As Exception
            MessageWindow.ShowErrorInfo(ex.Message)
        End Try
    End Sub

    Private Sub cboHeader_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboHeader.SelectedIndexChanged
        Try
            CType(tvFilter.SelectedNode.Tag, MailFilter).HeaderName = cboHeader.SelectedIndex
            Call Me.ChangeTreeText()
        Catch exNull As NullReferenceException
            Exit Sub
        Catch ex As Exception
            MessageWindow.ShowErrorInfo(ex.Message)
        End Try
    End Sub

    Private Sub txtString_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtString.TextChanged
        Try
            CType(tvFilter.SelectedNode.Tag, MailFilter).TargetString = txtString.Text
            Call Me.ChangeTreeText()
        Catch exNull As NullReferenceException
            Exit Sub
        Catch ex As Exception
            MessageWindow.ShowErrorInfo(ex.Message)
        End Try
    End Sub

    Private Sub rbInclude_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbInclude.CheckedChanged
        Try
            CType(tvFilter.SelectedNode.Tag, MailFilter).Exist = rbInclude.Checked
            Call Me.ChangeTreeText()
        Catch exNull As NullReferenceException
            Exit Sub
        Catch ex As Exception
            MessageWindow.ShowErrorInfo(ex.Message)
        End Try
    End Sub

    Private Sub tvFilter_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvFilter.AfterCheck
        Try
            'プログラムから操作された時はAction=0
            If e.Action <> TreeViewAction.Unknown Then
                Call Me.ChangeCheckbox(e.Node, e.Node.Checked)
            End If
        Catch exNull As NullReferenceException
            Exit Sub
        Catch ex As Exception
            MessageWindow.ShowErrorInfo(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sets Enable on this node's filter and on every descendant, depth first, and sets each
    ''' descendant's checkbox to match.
    ''' </summary>
    Private Sub ChangeCheckbox(ByVal node As TreeNode, ByVal isCheck As Boolean)

        CType(node.Tag, MailFilter).Enable = isCheck

        Dim aNode As TreeNode
        For Each aNode In node.Nodes
            Call Me.ChangeCheckbox(aNode, isCheck)
            aNode.Checked = isCheck
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds the selected node's label from the controls, using the combo's display text instead
    ''' of an item looked up by index as SetTreeView does.
    ''' </summary>
    Private Sub ChangeTreeText()
        Dim strInclude As String
        '最上位のノードは変更しない
        If tvFilter.SelectedNode.Text = cRootName Then
            Exit Sub
        End If

        If rbInclude.Checked = True Then
            strInclude = "を含む"
        Else
            strInclude = "を含まない"
        End If
        tvFilter.SelectedNode.Text = cboHeader.Text & " : " & txtString.Text & strInclude
    End Sub

    ''' <summary>
    ''' Changes only the filter's UseRegex flag; the node text does not show it, so ChangeTreeText
    ''' is not called.
    ''' </summary>
    Private Sub chkUseRegex_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseRegex.CheckedChanged
        Try
            CType(tvFilter.SelectedNode.Tag, MailFilter).UseRegex = chkUseRegex.Checked
        Catch exNull As NullReferenceException
            Exit Sub
        Catch ex As Exception
            MessageWindow.ShowErrorInfo(ex.Message)
        End Try
    End Sub

#End Region

End Class
End Namespace
