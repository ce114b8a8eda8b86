' Lists the budget model's active, non-provisional jobs in a tree whose sub-jobs are added only
' when a node expands, and shows the selected job's contract fields. Edits to fee, price, billing
' method and exclusion are written back to the Job object and to the Jobs table. InitView must run
' first: it prepares the reusable insert-or-replace command on the budget's connection, gives the
' entry grid the budget, and fills the tree. Every selection change goes through ShowJob, which
' calls ApplyChanges to save the previously shown job before clearing and refilling the fields.
' CurrentJob links the two calls.
Imports System.Data.SQLite
Imports Infragistics.Win.UltraWinGrid

Public Class BudgetContractView
    Implements IBudgetSubView

    Private _Budget As Budget
    Public Property Budget As Budget Implements IBudgetSubView.Budget
        Get
            Return _Budget
        End Get
        Set(value As Budget)
            _Budget = value
        End Set
    End Property

    Private _BudgetView As BudgetView
    Public Property BudgetView As BudgetView Implements IBudgetSubView.BudgetView
        Get
            Return _BudgetView
        End Get
        Set(value As BudgetView)
            _BudgetView = value
        End Set
    End Property

    ''' <summary>
    ''' The job whose values were last put into the fields; set only by ShowJob. While it is
    ''' Nothing, ApplyChanges does nothing and tab changes are ignored.
    ''' </summary>
    Private CurrentJob As Job

    ''' <summary>
    ''' Built and prepared once in InitView, then reused for each save by overwriting every
    ''' parameter value.
    ''' </summary>
    Private InsertCommand As SQLiteCommand

    Public Sub InitView() Implements IBudgetSubView.InitView
        Dim sb As New Text.StringBuilder
        ' Writes the whole job row, so every column is sent even when only one field changed; a
        ' row that clashes on a unique or primary key is replaced instead of duplicated.
        sb.Append("insert or replace into Jobs (JobId, ParentId, Name, FullName, ContractType, ContractNumber, JobNumber, ContractDescription, InceptionDate, TotalFundedAmount, ContractCeiling, IsActive, Sequence, Excluded, BillingMethod, Fee, Price, IsProvisional) ")
        sb.Append("  values (@JobId, @ParentId, @Name, @FullName, @ContractType, @ContractNumber, @JobNumber, @ContractDescription, @InceptionDate, @TotalFundedAmount, @ContractCeiling, @IsActive, @Sequence, @Excluded, @BillingMethod, @Fee, @Price, @IsProvisional);")

        ' Budget must already be assigned, because the command is bound to its connection here.
        Me.InsertCommand = New SQLiteCommand(sb.ToString, Me.Budget.Connection)
        Me.InsertCommand.Parameters.Add("JobId", DbType.String)
        Me.InsertCommand.Parameters.Add("ParentId", DbType.String)
        Me.InsertCommand.Parameters.Add("Name", DbType.String)
        Me.InsertCommand.Parameters.Add("FullName", DbType.String)
        Me.InsertCommand.Parameters.Add("ContractType", DbType.Int32)
        Me.InsertCommand.Parameters.Add("ContractNumber", DbType.String)
        Me.InsertCommand.Parameters.Add("JobNumber", DbType.String)
        Me.InsertCommand.Parameters.Add("ContractDescription", DbType.String)
        Me.InsertCommand.Parameters.Add("InceptionDate", DbType.DateTime)
        Me.InsertCommand.Parameters.Add("TotalFundedAmount", DbType.Double)
        Me.InsertCommand.Parameters.Add("ContractCeiling", DbType.Double)
        Me.InsertCommand.Parameters.Add("IsActive", DbType.Boolean)
        Me.InsertCommand.Parameters.Add("Sequence", DbType.Int32)
        Me.InsertCommand.Parameters.Add("Excluded", DbType.Boolean)
        Me.InsertCommand.Parameters.Add("BillingMethod", DbType.Int32)
        Me.InsertCommand.Parameters.Add("Fee", DbType.Double)
        Me.InsertCommand.Parameters.Add("Price", DbType.Double)
        Me.InsertCommand.Parameters.Add("IsProvisional", DbType.Boolean)
        Me.InsertCommand.Prepare()

        ' The grid needs the budget before LoadJobs, because selecting the first node raises
        ' AfterSelect, which reaches EntryGrid.SetView through ShowJob.
        EntryGrid.Budget = Me.Budget
        LoadJobs()
    End Sub

    Private Sub LoadJobs()
        ' Only the top level is filtered by IsProvisional and IsActive; children added by
        ' LoadSubJobs are not filtered.
        Me.tv.Nodes.Clear()
        For Each tJob As Job In Me.Budget.Model.Jobs
            If tJob.IsProvisional = False AndAlso tJob.IsActive = True Then
                Dim tNode As New TreeNode
                tNode.Text = tJob.ShortName
                tNode.Tag = tJob
                ' A placeholder child makes the node expandable without building its subtree;
                ' tv_BeforeExpand swaps it for the real sub-jobs.
                If tJob.Jobs.Count > 0 Then
                    tNode.Nodes.Add(New TreeNode("Loading..."))
                End If
                Me.tv.Nodes.Add(tNode)
            End If
        Next
        ' Setting SelectedNode raises AfterSelect, so the first job is shown at once; an empty
        ' model leaves the fields blank.
        If Me.tv.Nodes.Count > 0 Then
            Me.tv.SelectedNode = Me.tv.Nodes(0)
        End If
    End Sub

    Private Sub LoadSubJobs(ByVal tNode As TreeNode)
        Dim tJobs As Job
        tJobs = CType(tNode.Tag, Job)
        ' Removes the placeholder before the real children are added, so it never sits next to
        ' them.
        tNode.Nodes.Clear()

        For Each tJob As Job In tJobs.Jobs
            Dim newNode As New TreeNode
            newNode.Text = tJob.ShortName
            newNode.Tag = tJob
            If tJob.Jobs.Count > 0 Then
                newNode.Nodes.Add(New TreeNode("Loading..."))
            End If
            tNode.Nodes.Add(newNode)
        Next
    End Sub

    Public Sub UpdateDisplay() Implements IBudgetSubView.UpdateDisplay
        ShowJob()
    End Sub

    Public Sub ApplyChanges() Implements IBudgetSubView.ApplyChanges
        If CurrentJob Is Nothing Then
            Exit Sub
        End If

        ' The grid saves its own edits on every call, whether or not any field below changed.
        Me.EntryGrid.SaveChanges()

        Dim tNewValue As Double
        Dim isModified As Boolean = False

        ' Each field is compared with the job's stored value, and only a difference marks the row
        ' for writing.
        tNewValue = CDbl(StringUtil.ParsePercent(txtFee.Text, True))
        If CurrentJob.Fee <> tNewValue Then
            CurrentJob.Fee = tNewValue
            isModified = True
        End If

        tNewValue = CDbl(StringUtil.ParseCurrency(txtPrice.Text))
        If CurrentJob.Price <> tNewValue Then
            CurrentJob.Price = tNewValue
            isModified = True
        End If

        ' Any state other than Cost Plus or Fixed Price, including no option checked, is saved as
        ' Time and Materials.
        Dim tBillingMethod As ContractBillingMethodEnum
        If optCostPlus.Checked = True Then
            tBillingMethod = ContractBillingMethodEnum.CostPlusFixedFee
        ElseIf optFixedPrice.Checked = True Then
            tBillingMethod = ContractBillingMethodEnum.FixedPrice
        Else
            tBillingMethod = ContractBillingMethodEnum.TimeAndMaterials
        End If
        If CurrentJob.BillingMethod <> tBillingMethod Then
            CurrentJob.BillingMethod = tBillingMethod
            isModified = True
        End If

        ' Keeps SelectedJobs in step with the flag: an excluded job is removed and an included one
        ' is added, and the IndexOf checks stop a second copy from being added. This is skipped
        ' when SelectedJobs is Nothing.
        If CurrentJob.Excluded <> Me.chkExclude.Checked Then
            CurrentJob.Excluded = Me.chkExclude.Checked
            If Me.Budget.Model.SelectedJobs IsNot Nothing Then
                If CurrentJob.Excluded = True Then
                    If Me.Budget.Model.SelectedJobs.IndexOf(CurrentJob) >= 0 Then
                        Me.Budget.Model.SelectedJobs.Remove(CurrentJob)
                    End If
                Else
                    If Me.Budget.Model.SelectedJobs.IndexOf(CurrentJob) < 0 Then
                        Me.Budget.Model.SelectedJobs.Add(CurrentJob)
                    End If
                End If
            End If
            isModified = True
        End If

        ' Only the four fields above decide whether the row is written; grid edits alone do not
        ' cause a write.
        If isModified = True Then
            Me.InsertCommand.Parameters("JobId").Value = CurrentJob.id
            If CurrentJob.ParentJob Is Nothing Then
                ' A job without a parent is stored with an empty ParentId rather than a null.
                Me.InsertCommand.Parameters("ParentId").Value = ""
            Else
                Me.InsertCommand.Parameters("ParentId").Value = CurrentJob.ParentJob.id
            End If
            Me.InsertCommand.Parameters("Name").Value = CurrentJob.Name
            Me.InsertCommand.Parameters("FullName").Value = CurrentJob.FullName
            Me.InsertCommand.Parameters("ContractType").Value = CurrentJob.ContractType
            Me.InsertCommand.Parameters("ContractNumber").Value = CurrentJob.ContractNumber
            Me.InsertCommand.Parameters("JobNumber").Value = CurrentJob.JobNumber
            Me.InsertCommand.Parameters("ContractDescription").Value = CurrentJob.ContractDescription
            Me.InsertCommand.Parameters("InceptionDate").Value = CurrentJob.InceptionDate
            Me.InsertCommand.Parameters("TotalFundedAmount").Value = CurrentJob.TotalFundedAmount
            Me.InsertCommand.Parameters("ContractCeiling").Value = CurrentJob.ContractCeiling
            Me.InsertCommand.Parameters("IsActive").Value = CurrentJob.IsActive
            Me.InsertCommand.Parameters("Sequence").Value = CurrentJob.Sequence
            Me.InsertCommand.Parameters("Excluded").Value = CurrentJob.Excluded
            Me.InsertCommand.Parameters("BillingMethod").Value = CurrentJob.BillingMethod
            Me.InsertCommand.Parameters("Fee").Value = CurrentJob.Fee
            Me.InsertCommand.Parameters("Price").Value = CurrentJob.Price
            Me.InsertCommand.Parameters("IsProvisional").Value = CurrentJob.IsProvisional
            Me.InsertCommand.ExecuteNonQuery()
        End If
    End Sub

    ''' <summary>
    ''' Renames the node for a job id. The selected node is checked first; otherwise the whole tree
    ''' is searched. Sub-jobs under nodes that were never expanded have no node, so nothing is
    ''' renamed for them.
    ''' </summary>
    Private Sub UpdateTreeNode(ByVal JobId As String, ByVal JobName As String)
        If Me.tv.SelectedNode IsNot Nothing Then
            Dim tJob As Job = TryCast(Me.tv.SelectedNode.Tag, Job)
            If tJob IsNot Nothing AndAlso tJob.id = JobId Then
                Me.tv.SelectedNode.Text = JobName
                Exit Sub
            End If
        End If

        Dim tNode As TreeNode = FindTreeNode(JobId)
        If tNode IsNot Nothing Then
            tNode.Text = JobName
        End If
    End Sub

    ''' <summary>
    ''' Searches each root in turn, depth first, and returns the first match or Nothing.
    ''' </summary>
    Private Function FindTreeNode(ByVal JobId As String) As TreeNode
        For Each tNode As TreeNode In Me.tv.Nodes
            Dim tChildNode As TreeNode = FindTreeNode(tNode, JobId)
            If tChildNode IsNot Nothing Then
                Return tChildNode
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Tests the node itself, then recurses into its children; placeholder nodes have no Job tag,
    ''' so TryCast yields Nothing and they never match.
    ''' </summary>
    Private Function FindTreeNode(ByVal Parent As TreeNode, ByVal JobId As String) As TreeNode
        Dim tJob As Job = TryCast(Parent.Tag, Job)
        If tJob IsNot Nothing AndAlso tJob.id = JobId Then
            Return Parent
        End If
        For Each tNode As TreeNode In Parent.Nodes
            Dim tChildNode As TreeNode = FindTreeNode(tNode, JobId)
            If tChildNode IsNot Nothing Then
                Return tChildNode
            End If
        Next
        Return Nothing
    End Function

    Private Sub tv_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tv.AfterSelect
        ShowJob()
    End Sub

    Private Sub tv_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tv.BeforeExpand
        ' Loads only while the single child is still the placeholder, so expanding the node again
        ' does not rebuild its children.
        If e.Node.Nodes.Count = 1 AndAlso e.Node.Nodes(0).Text = "Loading..." Then
            LoadSubJobs(e.Node)
        End If
    End Sub

    Private Sub ShowJob()
        ' Must come before ClearEntry. The previous job's edits are read from the fields here;
        ' clearing first would save blanks over it.
        ApplyChanges()
        ClearEntry()
        If Me.tv.SelectedNode IsNot Nothing Then
            Dim Job As Job = CType(Me.tv.SelectedNode.Tag, Job)
            Me.txtContractName.Text = Job.Name
            Me.txtContractNumber.Text = Job.ContractNumber
            Me.txtJobNumber.Text = Job.JobNumber
            Me.txtDescription.Text = Job.ContractDescription
            Me.txtFee.Text = FormatPercent(Job.Fee)
            Me.txtPrice.Text = FormatCurrency(Job.Price)
            Me.chkExclude.Checked = Job.Excluded
            Me.optCostPlus.Checked = Job.BillingMethod = ContractBillingMethodEnum.CostPlusFixedFee
            Me.optTM.Checked = Job.BillingMethod = ContractBillingMethodEnum.TimeAndMaterials
            Me.optFixedPrice.Checked = Job.BillingMethod = ContractBillingMethodEnum.FixedPrice
            ' Set only after the fields hold this job's values, so the next ApplyChanges compares
            ' those fields against the matching job.
            CurrentJob = Job
            Me.EntryGrid.JobId = Job.id
            ' With no tab selected, the "labor" tab is chosen. The selected tab's Tag string is
            ' passed to the grid as the view name.
            If Me.EntryTabs.SelectedTab Is Nothing Then
                Me.EntryTabs.SelectedTab = Me.EntryTabs.Tabs("labor")
            End If
            Me.EntryGrid.SetView(CType(Me.EntryTabs.SelectedTab.Tag, String), True)
        End If
    End Sub

    Private Sub ClearEntry()
        Me.txtContractName.Text = ""
        Me.txtContractNumber.Text = ""
        Me.txtJobNumber.Text = ""
        Me.txtDescription.Text = ""
        Me.txtFee.Text = ""
        Me.txtPrice.Text = ""
        Me.optCostPlus.Checked = False
        Me.optTM.Checked = False
        Me.optFixedPrice.Checked = False
        Me.chkExclude.Checked = False
    End Sub

    Private Sub EntryTabs_ActiveTabChanged(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTabControl.ActiveTabChangedEventArgs) Handles EntryTabs.ActiveTabChanged
        ' Switching tabs before any job has been shown does not load a grid view.
        If CurrentJob IsNot Nothing Then
            Me.EntryGrid.SetView(CType(e.Tab.Tag, String), True)
        End If
    End Sub

    ''' <summary>
    ''' Rewrites the typed fee in the standard percent format when the box loses focus. Cancel stays
    ''' False, so focus can always move on.
    ''' </summary>
    Private Sub txtFee_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtFee.Validating
        Dim n As Decimal
        n = StringUtil.ParsePercent(Me.txtFee.Text, True)
        Me.txtFee.Text = FormatPercent(n)
        e.Cancel = False
    End Sub

End Class
