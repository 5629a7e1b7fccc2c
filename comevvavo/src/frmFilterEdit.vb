' Lets the user edit a tree of mail filter conditions held in a Setting. Load works on the result
' of cloning the Setting's filter and builds a TreeView from it, with each node's Tag holding its
' MailFilter. Selecting a node copies its filter into the editing controls, and the change
' handlers write control values back to the selected node's filter and relabel it. The add and
' delete buttons change the TreeView and the filter model together, and Accept assigns the edited
' tree back to the Setting. The Setting property must be assigned before the form loads.
Imports com.evvavo.MailChecker

Public Class frmFilterEdit

    Public Sub New()
        InitializeComponent()
    End Sub

    ' 対象settingオブジェクトを外部からセットします。	2004/12/25
    Public Property Setting() As Setting
        Get
            Return mSetting
        End Get
        Set(ByVal value As Setting)
            mSetting = value
        End Set
    End Property
    ''' <summary>
    ''' Backing field for Setting; Load reads mSetting.Filter, so a Nothing value here ends up in
    ''' Load's error handler.
    ''' </summary>
    Private mSetting As Setting

    ' オーナーフォームから渡されたSettingオブジェクトをTreeViewにセットします
    Private Sub frmFilterEdit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            '要素値の設定	2005/1/11
            Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
            ' The icon comes from an embedded resource; if this throws, mFilters stays Nothing and
            ' Accept keeps the Setting's existing filter.
            Me.Icon = New System.Drawing.Icon(asm.GetManifestResourceStream("com.evvavo.nemchi.ico"))

            If Not mSetting.Filter Is Nothing Then
                ' Edits go to the result of Clone, so the Setting's filter is replaced only when
                ' Accept assigns mFilters back.
                mFilters = CType(mSetting.Filter.Clone(), MailFilter)
            Else
                mFilters = New MailFilter()
            End If

            Dim tn As TreeNode    '	2004/5/23
            ' tn is Nothing and is passed ByRef, so SetTreeView creates the root node and assigns
            ' it back into tn before it is added.
            SetTreeView(tn, mFilters)

            Me.tvFilter.Nodes.Add(tn)
            Me.tvFilter.ExpandAll()
        Catch ex As System.Exception
            MessageWindow.ShowErrorInfo(ex.Message)
        End Try
    End Sub

    ' Settingオブジェクトに含まれるFilterオブジェクトをTreeViewにセットします
    ' 再帰関数でセグメントをしゅつりょくします。 '2004/5/23
    Private Function SetTreeView(ByRef node As TreeNode, ByRef filter As MailFilter) As TreeNode	'2004/5/23

        ' With a Nothing node it builds the root labelled cRootName; otherwise it builds a child
        ' node and attaches it under node. For example, HeaderName "Subject", TargetString "sale"
        ' and Exist True give the text "Subject : saleを含む".
        Dim ret As New TreeNode

        If node Is Nothing Then
            ' ノードがないなら今のを追加
            node = New TreeNode
            node.Text = cRootName
            node.Checked = filter.Enable
            node.Tag = filter
            ret = node

        Else
            Dim stExist As String
            If filter.Exist = True Then
                stExist = "を含む"
            Else
                stExist = "を含まない"
            End If

            ret.Text = filter.HeaderName & " : " & filter.TargetString & stExist
            ret.Checked = filter.Enable
            ret.Tag = filter
            ' 今のを追加
            node.Nodes.Add(ret)

        End If

        ' 配下のノードをセット
        Dim children As System.Collections.ArrayList = filter.GetFilterArray()
        Dim child As MailFilter
        ' Depth-first recursion: each child's subtree is built under the node just created for its
        ' parent.
        For Each child In children
            SetTreeView(ret, child)
        Next

    End Function

#Region " クリックイベント "

    Private Sub btnAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAccept.Click
        Try
            ' mFilters is unset when loading failed; the settings' filter is then kept.
            If Not mFilters Is Nothing Then mSetting.Filter = Me.mFilters
            Me.Close()
        Catch ex As Exception
            MessageWindow.ShowErrorInfo(ex.Message)
        End Try
    End Sub

    Private Sub tvFilter_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvFilter.AfterSelect
        Try
            ' The root is recognised by its label, so nodes whose text equals cRootName get the
            ' root's disabled controls.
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

            ' Setting these controls fires their change handlers, which write the same values back
            ' to this filter; ChangeTreeText leaves the root label unchanged.
            Dim currentFilter As MailFilter = CType(e.Node.Tag, MailFilter)	'2004/5/23
            With currentFilter
                cboHeader.Text = currentFilter.HeaderName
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
    ''' The root label also serves as the marker that AfterSelect and ChangeTreeText use to detect
    ''' the root.
    ''' </summary>
    Private Const cRootName As String = "ルート"	'2005/1/10
    Private Const cNewName As String = "新規"	'2005/1/10

#End Region

#Region " ツリーの対象ノードを削除します	2004/5/21 "

    Private Sub btnAddAnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddAnd.Click

        Try
            With Me.tvFilter

                Dim f As New MailFilter
                Dim tn As New TreeNode
                tn.Text = cNewName
                tn.Tag = f
                tn.Checked = True

                ' An AND condition becomes a child of the selected node, and the same filter is
                ' added to the selected filter so the tree and model stay parallel. With no node
                ' selected, this throws and the error is shown.
                .SelectedNode.Nodes.Add(tn)

                CType(.SelectedNode.Tag, MailFilter).Add(f)

                .SelectedNode.Expand()
                .SelectedNode = tn

                Me.cboHeader.Focus()

            End With
        Catch ex As Exception
            MessageWindow.ShowErrorInfo(ex.Message)
        End Try
    End Sub

    Private Sub btnAddOr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddOr.Click

        Try

            With tvFilter

                Dim f As New MailFilter
                Dim tn As New TreeNode
                tn.Text = cNewName
                tn.Tag = f
                tn.Checked = True

                ' An OR condition becomes a sibling under the parent; the button is disabled on
                ' the root, which has no parent.
                .SelectedNode.Parent.Nodes.Add(tn)

                CType(.SelectedNode.Parent.Tag, MailFilter).Add(f)

                .SelectedNode = tn

                Me.cboHeader.Focus()

            End With

        Catch ex As Exception
            MessageWindow.ShowErrorInfo(ex.Message)
        End Try
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Try
            ' Delete is disabled on the root, so a parent exists; the filter is removed from the
            ' parent model before its node leaves the tree.
            Dim parentFilter As MailFilter = CType(tvFilter.SelectedNode.Parent.Tag, MailFilter)
            Dim deleteFilter As MailFilter = CType(tvFilter.SelectedNode.Tag, MailFilter)
            parentFilter.Remove(deleteFilter)
            Me.tvFilter.SelectedNode.Remove()
        Catch ex As Exception
            MessageWindow.ShowErrorInfo(ex.Message)
        End Try
    End Sub

#End Region

#Region " 各コントロールがクリックされたらif文後半の処理を実行します '2004/5/23 "

    Private Sub cboHeader_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboHeader.SelectedIndexChanged
        Try
            ' The NullReferenceException catch covers events that fire while no node is selected.
            CType(tvFilter.SelectedNode.Tag, MailFilter).HeaderName = Me.cboHeader.Text
            ChangeTreeText()
        Catch nullEx As System.NullReferenceException
            ' 単なるクラック
        Catch ex As Exception
            MessageWindow.ShowErrorInfo(ex.Message)
        End Try
    End Sub

    Private Sub txtString_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtString.TextChanged
        Try
            CType(tvFilter.SelectedNode.Tag, MailFilter).TargetString = Me.txtString.Text
            ChangeTreeText()
        Catch nullEx As System.NullReferenceException
            ' 単なるクラック
        Catch ex As Exception
            MessageWindow.ShowErrorInfo(ex.Message)
        End Try
    End Sub

    Private Sub rbInclude_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbInclude.CheckedChanged
        Try
            CType(Me.tvFilter.SelectedNode.Tag, MailFilter).Exist = rbInclude.Checked
            ChangeTreeText()
        Catch nullEx As System.NullReferenceException
            ' 単なるクラック
        Catch ex As Exception
            MessageWindow.ShowErrorInfo(ex.Message)
        End Try
    End Sub

#End Region

#Region " TreeViewでチェックをクリックしたとき、クリックイベントを実行します '2004/5/23 "

    Private Sub tvFilter_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvFilter.AfterCheck
        Try
            ' Unknown is the action for programmatic changes, such as n.Checked in ChangeCheckbox;
            ' skipping them stops every descendant from restarting the recursion.
            If Not (e.Action = TreeViewAction.Unknown) Then
                ChangeCheckbox(e.Node, e.Node.Checked)
            End If

        Catch nullEx As System.NullReferenceException
            ' 単なるクラック
        Catch ex As Exception
            MessageWindow.ShowErrorInfo(ex.Message)
        End Try

    End Sub

    ' 子ノードのチェックを変更 '2004/5/23
    Private Sub ChangeCheckbox(ByVal node As TreeNode, ByVal isCheck As Boolean)
        ' Sets Enable on this node's filter and every descendant's filter, and ticks each
        ' descendant to match; unchecking a parent therefore disables its whole subtree.
        CType(node.Tag, MailFilter).Enable = isCheck
        Dim n As TreeNode
        For Each n In node.Nodes
            ChangeCheckbox(n, isCheck)
            n.Checked = isCheck
        Next
    End Sub

#End Region

    ' 表示ノードも変更 '2004/5/23
    Private Sub ChangeTreeText()

        ' The root keeps its fixed label.
        If Me.tvFilter.SelectedNode.Text = cRootName Then Exit Sub

        Dim stExist As String
        If rbInclude.Checked = True Then
            stExist = "を含む"
        Else
            stExist = "を含まない"
        End If

        ' The label is built from the controls rather than the filter, in the same format as
        ' SetTreeView.
        Me.tvFilter.SelectedNode.Text = Me.cboHeader.Text & " : " & Me.txtString.Text & stExist

    End Sub

    Private mMailFilter As New MailFilter

    ''' <summary>
    ''' Root of the working filter tree; stays Nothing if Load fails before assigning it.
    ''' </summary>
    Private mFilters As MailFilter

    Private Sub chkUseRegex_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseRegex.CheckedChanged
        Try
            ' UseRegex is not part of the node text, so the label is not refreshed here.
            CType(tvFilter.SelectedNode.Tag, MailFilter).UseRegex = Me.chkUseRegex.Checked
        Catch nullEx As System.NullReferenceException
            ' 単なるクラック
        Catch ex As Exception
            MessageWindow.ShowErrorInfo(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Together with SelectedIndexChanged, this covers both typed headers and picks from the list;
    ''' exceptions other than NullReferenceException are not caught here.
    ''' </summary>
    Private Sub cboHeader_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboHeader.TextChanged
        Try
            CType(tvFilter.SelectedNode.Tag, MailFilter).HeaderName = Me.cboHeader.Text
            ChangeTreeText()
        Catch nullEx As System.NullReferenceException
            ' 単なるクラック
        End Try
    End Sub

    ''' <summary>
    ''' テキストボックス入力後の処理。cboHeaderが空の場合警告
    ''' </summary>
    Private Sub txtString_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtString.Validating

        Try

            ' This only warns and moves focus to the header box; validation is not cancelled.
            If Me.cboHeader.Text.Trim = "" Then
                Me.cboHeader.Focus()
                MessageWindow.ShowInfo("ヘッダーを入力してください")
                Exit Sub
            End If

        Catch ex As Exception
            MessageWindow.ShowErrorInfo(ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' cboHeader入力後の処理。テキストボックスに値が入っている場合警告
    ''' </summary>
    Private Sub cboHeader_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cboHeader.Validating

        Try

            ' Validation is cancelled only when the header is blank after trimming and the target
            ' text is not, so focus stays in the header box. For example, header "  " with text
            ' "abc" cancels, while both blank passes. Exceptions here are discarded.
            If Me.cboHeader.Text.Trim = "" And Me.txtString.Text.Trim <> "" Then
                e.Cancel = True
                MessageWindow.ShowInfo("ヘッダーに何か入力してください")
            End If

        Catch ex As Exception

        End Try

    End Sub
End Class
