''' <summary>
''' Lets the user tick any number of jobs from the cost model in a tree, and keeps SelectedJobs in
''' step with the check boxes. LoadJobs builds the tree from Model.Jobs, recursing into sub-jobs,
''' and ticks each node whose job is already selected. Setting SelectedJobs re-ticks the existing
''' nodes without rebuilding them. Ticking a node adds or removes its job through OnNodeChecked and
''' pushes the same state down to its child nodes. Both the rebuild and the re-sync detach the
''' AfterCheck handler so that ticks set by code do not change the selection.
''' </summary>
Public Class MultiJobPicker
    Event CloseUp(ByVal sender As Object, ByVal e As EventArgs)

    Public Property Model() As CostModel
        Get
            ' With no model assigned, the shared model from Services is used, so the control works
            ' without any setup.
            If _Model Is Nothing Then
                Return Services.Model
            Else
                Return _Model
            End If
        End Get
        Set(ByVal value As CostModel)
            _Model = value
        End Set
    End Property
    Private _Model As CostModel

    ''' <summary>
    ''' By the WinForms designer convention, returning False stops the designer from writing the
    ''' selection into the form's generated code.
    ''' </summary>
    Public Function ShouldSerializeSelectedJobs() As Boolean
        Return False
    End Function

    <ComponentModel.Browsable(False)> _
    Public Property SelectedJobs() As List(Of Job)
        Get
            If _SelectedJobs Is Nothing Then _SelectedJobs = New List(Of Job)
            ' The list is sorted on every read, so callers see jobs in JobSorter order rather than
            ' in the order they were ticked.
            _SelectedJobs.Sort(New JobSorter)
            Return _SelectedJobs
        End Get
        Set(ByVal value As List(Of Job))
            _SelectedJobs = value
            UpdateSelection()
        End Set
    End Property
    Private _SelectedJobs As List(Of Job)

    Private Sub JobPicker_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Me.DesignMode Then Exit Sub
        LoadJobs()
    End Sub
    Public Sub LoadJobs()
        ' The handler is detached during the rebuild so ticks copied from SelectedJobs are not fed
        ' back into it. The rebuild also reruns whenever the inactive check box changes.
        RemoveHandler tv.AfterCheck, AddressOf tv_AfterCheck
        tv.Nodes.Clear()
        For Each j As Job In Model.Jobs
            AddJob(j)
        Next
        AddHandler tv.AfterCheck, AddressOf tv_AfterCheck
    End Sub
    Private Sub AddJob(ByVal Job As Job, Optional ByVal tParent As TreeNode = Nothing)
        ' A skipped job also hides all of its sub-jobs, because the recursion below never runs for
        ' it.
        If Not Job.IsActive AndAlso chkInactive.Checked = False Then Exit Sub
        If Job.Excluded Then Exit Sub
        Dim t As New TreeNode
        t.Text = Job.Name
        t.Tag = Job
        If Job.IsActive Then
            t.ForeColor = Color.Black
        Else
            t.ForeColor = Color.Gray
        End If
        If SelectedJobs.Contains(Job) Then t.Checked = True
        If tParent Is Nothing Then
            tv.Nodes.Add(t)
        Else
            tParent.Nodes.Add(t)
        End If
        For Each sj As Job In Job.Jobs
            AddJob(sj, t)
        Next
    End Sub

    Private Sub UpdateSelection()
        RemoveHandler tv.AfterCheck, AddressOf tv_AfterCheck
        UpdateSelection(tv.Nodes)
        AddHandler tv.AfterCheck, AddressOf tv_AfterCheck
    End Sub
    Private Sub UpdateSelection(ByVal List As TreeNodeCollection)
        For Each t As TreeNode In List
            If t.Tag IsNot Nothing Then
                If SelectedJobs.Contains(DirectCast(t.Tag, Job)) Then
                    t.Checked = True
                Else
                    t.Checked = False
                End If
            End If
            If t.Nodes.Count > 0 Then UpdateSelection(t.Nodes)
        Next
    End Sub

    Private Sub chkInactive_CheckedChanged(sender As Object, e As EventArgs) Handles chkInactive.CheckedChanged
        LoadJobs()
    End Sub

    Private Sub OnNodeChecked(ByVal Node As TreeNode)
        If Node.Tag IsNot Nothing Then
            Dim oJob As Job = DirectCast(Node.Tag, Job)
            Dim nIndex As Integer = SelectedJobs.IndexOf(oJob)
            If Node.Checked Then
                ' The index check keeps a job from being added twice when a node is ticked again.
                If nIndex < 0 Then SelectedJobs.Add(oJob)
            Else
                If nIndex >= 0 Then SelectedJobs.Remove(oJob)
            End If
        End If
    End Sub

    Private Sub tv_AfterCheck(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs)
        OnNodeChecked(e.Node)
        For Each x As TreeNode In e.Node.Nodes
            ' Each child's change raises AfterCheck again, so the state cascades through the whole
            ' subtree. The clear-all and select-all links only set top-level nodes and rely on
            ' this cascade.
            x.Checked = e.Node.Checked
        Next
    End Sub

    Private Sub lnkClose_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkClose.LinkClicked
        RaiseEvent CloseUp(Me, EventArgs.Empty)
    End Sub

    Private Sub lnkClearAll_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkClearAll.LinkClicked
        For Each t As TreeNode In tv.Nodes
            t.Checked = False
        Next
    End Sub

    Private Sub lnkSelectAll_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkSelectAll.LinkClicked
        For Each t As TreeNode In tv.Nodes
            t.Checked = True
        Next
    End Sub
End Class
