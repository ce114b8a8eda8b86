' A user control that shows the model's jobs as a tree of check boxes and lets the user pick one
' job. LoadJobs copies and sorts the top-level jobs, then AddJob adds each job and, recursively,
' its child jobs. AddJob and tv_AfterCheck share the remembered node, so checking a node unchecks
' the one checked before it. The close link raises CloseUp for the host.
Imports System.ComponentModel

Public Class SingleJobPicker

    Public Event CloseUp(sender As Object, e As EventArgs)
#Region "Properties"
    Private _Model As CostModel
    Public Property Model As CostModel
        Get
            ' With no model assigned, the shared Services.Model is used instead.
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

    Private _SelectedJob As Job
    ''' <summary>
    ''' Returning False keeps the designer from writing SelectedJob into form code.
    ''' </summary>
    Public Function ShouldSerializeSelectedJob() As Boolean
        Return False
    End Function
    <Browsable(True)> _
    Public Property SelectedJob As Job
        Get
            Return _SelectedJob
        End Get
        Set(value As Job)
            _SelectedJob = value
        End Set
    End Property
#End Region

#Region "Methods"

    Private Sub SingleJobPicker_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' At design time no jobs are loaded.
        If Me.DesignMode Then Return
        LoadJobs()

    End Sub

    Public Sub LoadJobs()
        tv.Nodes.Clear()

        Dim list As New List(Of Job)
        For Each item In Model.Jobs
            list.Add(item)
        Next
        ' Sorting the copy leaves the order of the model's own Jobs collection unchanged.
        list.Sort(New JobSorter)
        For Each item In list
            AddJob(item)
        Next
    End Sub

    Private _SelectedNode As TreeNode
    Private Sub AddJob(Job As Job, Optional tParent As TreeNode = Nothing)
        ' A job that is skipped here, whether inactive while chkInactive is unchecked or excluded,
        ' is skipped together with all of its child jobs.
        If Job.IsActive = True OrElse chkInactive.Checked = True Then
            If Job.Excluded = False Then
                Dim t As New TreeNode
                t.Text = Job.Name
                t.Tag = Job
                If Job.IsActive Then
                    t.ForeColor = Color.Black
                Else
                    t.ForeColor = Color.Gray
                End If
                ' Jobs are compared by reference, so only the node tagged with that same Job
                ' instance starts checked.
                If SelectedJob IsNot Nothing AndAlso SelectedJob Is Job Then
                    t.Checked = True
                    _SelectedNode = t
                End If

                If tParent Is Nothing Then
                    tv.Nodes.Add(t)
                Else
                    tParent.Nodes.Add(t)
                End If

                For Each j As Job In Job.Jobs
                    AddJob(j, t)
                Next
            End If
        End If
        
    End Sub

    Private Sub lnkClose_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkClose.LinkClicked
        RaiseEvent CloseUp(Me, EventArgs.Empty)
    End Sub

    Private Sub tv_AfterCheck(sender As Object, e As System.Windows.Forms.TreeViewEventArgs) Handles tv.AfterCheck
        ' Only user actions are handled here. Setting Checked on the previous node below raises
        ' AfterCheck with an unknown action, so this handler ignores that call instead of
        ' recursing.
        If e.Action = TreeViewAction.ByKeyboard OrElse e.Action = TreeViewAction.ByMouse Then
            If _SelectedNode IsNot Nothing Then
                _SelectedNode.Checked = False
            End If
            _SelectedNode = e.Node
            _SelectedJob = e.Node.Tag
        End If
    End Sub

    Private Sub chkInactive_CheckedChanged(sender As Object, e As EventArgs) Handles chkInactive.CheckedChanged
        ' Rebuilds the tree so that inactive jobs appear or disappear.
        LoadJobs()
    End Sub
#End Region

End Class
