''' <summary>
''' Shows the jobs of a cost model as a tree, so the user can pick one job or several. The picked
''' ids live in one list. SelectedJobId reads and writes its first entry, and SelectedJobIds exposes
''' the whole list. The tree is rebuilt when the form loads and whenever the inactive filter
''' changes. In multi-select mode, checking a node adds or removes its id and cascades down to its
''' children. In single-select mode, selecting a node replaces the first id, and a double-click
''' presses OK. After each change, OK is enabled only when the first id is not empty.
''' </summary>
Public Class JobListDialog
    ''' <summary>
    ''' Created lazily by the properties below, and not by the constructor.
    ''' </summary>
    Private _SelectedJobIds As List(Of String)
    Private _MultiSelect As Boolean = True
    Private _Model As CostModel
    ''' <summary>
    ''' Falls back to Services.Model while no model is assigned; assigning Nothing brings the
    ''' fallback back.
    ''' </summary>
    Public Property Model As CostModel
        Get
            If _Model Is Nothing Then
                Return Services.Model
            Else
                Return _Model
            End If
        End Get
        Set(value As CostModel)
            _Model = value
        End Set
    End Property

    Public Property MultiSelect As Boolean
        Get
            Return Me._MultiSelect
        End Get
        Set(ByVal value As Boolean)
            _MultiSelect = value
            If value Then
                Me.tv.CheckBoxes = True
            Else
                Me.tv.CheckBoxes = False
            End If
        End Set
    End Property

    ''' <summary>
    ''' Setting replaces index 0 instead of clearing the list. For example, {"A","B"} set to "C"
    ''' becomes {"C","B"}.
    ''' </summary>
    Public Property SelectedJobId As String
        Get
            If _SelectedJobIds Is Nothing OrElse _SelectedJobIds.Count = 0 Then
                Return String.Empty
            Else
                Return _SelectedJobIds.Item(0)
            End If
        End Get
        Set(ByVal value As String)
            If _SelectedJobIds Is Nothing Then _SelectedJobIds = New List(Of String)
            If _SelectedJobIds.Count = 0 Then
                _SelectedJobIds.Add(value)
            Else
                _SelectedJobIds(0) = value
            End If

        End Set
    End Property

    ''' <summary>
    ''' The getter never returns Nothing. A list assigned here is used as is, so later checks change
    ''' the caller's list.
    ''' </summary>
    Public Property SelectedJobIds As List(Of String)
        Get
            If _SelectedJobIds Is Nothing Then _SelectedJobIds = New List(Of String)
            Return _SelectedJobIds
        End Get
        Set(ByVal value As List(Of String))
            _SelectedJobIds = value
        End Set
    End Property

    Private Sub JobListDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadTree()
    End Sub

    Private Sub chkInactive_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkInactive.CheckedChanged
        LoadTree()
    End Sub

    ''' <summary>
    ''' Existing ids are re-applied as checks in AddJob, so a selection survives the rebuild.
    ''' </summary>
    Private Sub LoadTree()
        Me.tv.Nodes.Clear()
        For Each jobItem As Job In Me.Model.Jobs
            AddJob(jobItem)
        Next
        CheckState()
    End Sub

    ''' <summary>
    ''' When a job is filtered out, its whole subtree is skipped, including any active sub-jobs.
    ''' Children are attached before the node goes into the tree.
    ''' </summary>
    Private Sub AddJob(ByVal Job As Job, Optional ByVal ParentNode As TreeNode = Nothing)
        If Job.IsActive OrElse Me.chkInactive.Checked Then
            Dim node As New TreeNode
            node.Text = Job.Name
            node.Tag = Job.id
            If Me.SelectedJobIds.Contains(Job.id) Then
                node.Checked = True
            End If
            For Each sub_job As Job In Job.Jobs
                AddJob(sub_job, node)
            Next
            If ParentNode Is Nothing Then
                Me.tv.Nodes.Add(node)
            Else
                ParentNode.Nodes.Add(node)
            End If
        End If

    End Sub


    ''' <summary>
    ''' Nodes without a Tag are neither recorded nor cascaded.
    ''' </summary>
    Private Sub tv_AfterCheck(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tv.AfterCheck
        If e.Node.Tag IsNot Nothing Then
            OnJobChecked(e.Node.Tag, e.Node.Checked)
            PropogateCheck(e.Node)
        End If
        CheckState()
    End Sub

    ''' <summary>
    ''' Gives every tagged descendant the same checked state as Node and records each one, going
    ''' depth first.
    ''' </summary>
    Private Sub PropogateCheck(ByVal Node As TreeNode)
        For Each chd As TreeNode In Node.Nodes
            If chd.Tag IsNot Nothing Then
                chd.Checked = Node.Checked
                OnJobChecked(chd.Tag, chd.Checked)
                PropogateCheck(chd)
            End If
        Next
    End Sub

    ''' <summary>
    ''' The contains checks keep ids unique. Unchecking an id that is not in the list does nothing.
    ''' </summary>
    Private Sub OnJobChecked(ByVal JobId As String, ByVal Checked As Boolean)
        If Checked Then
            If SelectedJobIds.Contains(JobId) = False Then
                SelectedJobIds.Add(JobId)
            End If
        Else
            If SelectedJobIds.Contains(JobId) Then
                SelectedJobIds.Remove(JobId)
            End If
        End If
        CheckState()
    End Sub

    Private Sub tv_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tv.AfterSelect
        ' In multi-select mode, clicking a node only highlights it; checking is what selects.
        If e.Node IsNot Nothing AndAlso e.Node.IsSelected AndAlso Not MultiSelect Then
            SelectedJobId = e.Node.Tag
        End If
        CheckState()
    End Sub

    ''' <summary>
    ''' Only the first id counts. For example, an empty list, or an empty first id, disables OK.
    ''' </summary>
    Private Sub CheckState()
        If String.IsNullOrEmpty(SelectedJobId) Then
            Me.cmdOK.Enabled = False
        Else
            Me.cmdOK.Enabled = True
        End If
    End Sub

    Private Sub tv_NodeMouseDoubleClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles tv.NodeMouseDoubleClick
        If Not MultiSelect Then
            cmdOK.PerformClick()
        End If
    End Sub
End Class
