' Lists the budget's provisional jobs as proposals, lets the user add, edit and delete them, and
' keeps the in-memory model and the SQLite Jobs table in step. InitView must run first, because it
' builds the prepared insert and update commands on the budget's connection before filling the
' list. Selecting a list item leads to ShowJob, which first pushes pending form edits of the
' previously shown job through ApplyChanges and then loads the selected job into the form and the
' entry grid. CurrentJob is the state these steps share: it names the job whose values the form
' holds, and Nothing means there is nothing to write back.
Imports System.Data.SQLite
Imports System.Text

Public Class BudgetProposedContractView
    Implements IBudgetSubView

    ''' Budget
    Public Property Budget As Budget Implements IBudgetSubView.Budget

    ''' BudgetView
    Public Property BudgetView As BudgetView Implements IBudgetSubView.BudgetView

    ''' <summary>
    ''' Job whose values currently fill the form; ApplyChanges compares the form against it and
    ''' writes differences back, and it is set to Nothing when a write-back must be skipped.
    ''' </summary>
    Private CurrentJob As Job

    ''' <summary>
    ''' Sets up the toolbar with addsub and delete disabled until a job is shown, prepares the
    ''' insert and update commands, then loads the list. EntryGrid.Budget is set before LoadJobs
    ''' because selecting the first item shows that job in the grid.
    ''' </summary>
    Public Sub InitView() Implements IBudgetSubView.InitView

        'Set Tool Images
        ToolbarManager.Tools("add").SharedProps.AppearancesSmall.Appearance.Image = My.Resources.add_16
        ToolbarManager.Tools("addsub").SharedProps.AppearancesSmall.Appearance.Image = My.Resources.add_16
        ToolbarManager.Tools("addsub").SharedProps.Enabled = False
        ToolbarManager.Tools("delete").SharedProps.AppearancesSmall.Appearance.Image = My.Resources.delete_16
        ToolbarManager.Tools("delete").SharedProps.Enabled = False
        ToolbarManager.Toolbars("tb").Settings.FillEntireRow = Infragistics.Win.DefaultableBoolean.True
        ToolbarManager.Toolbars("tb").Settings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False
        ToolbarManager.Toolbars("tb").Settings.AllowFloating = Infragistics.Win.DefaultableBoolean.False
        ToolbarManager.Toolbars("tb").Settings.GrabHandleStyle = Infragistics.Win.UltraWinToolbars.GrabHandleStyle.None

        Dim sqlInsert As New StringBuilder
        sqlInsert.Append("insert into Jobs (JobId, ParentId, Name, FullName, ContractType, ContractNumber, JobNumber, ContractDescription, InceptionDate, TotalFundedAmount, ContractCeiling, IsActive, Sequence, Excluded, BillingMethod, Fee, Price, IsProvisional) ")
        ' IsProvisional is fixed to 1 in the SQL rather than passed as a parameter, so every row
        ' this command inserts is a proposal, which is the filter LoadJobs uses when reading the
        ' model.
        sqlInsert.Append("  values (@JobId, @ParentId, @Name, @FullName, @ContractType, @ContractNumber, @JobNumber, @ContractDescription, @InceptionDate, @TotalFundedAmount, @ContractCeiling, @IsActive, @Sequence, @Excluded, @BillingMethod, @Fee, @Price, 1);")
        InsertCommand = New SQLiteCommand(sqlInsert.ToString, Budget.Connection)
        InsertCommand.Parameters.Add("JobId", DbType.String)
        InsertCommand.Parameters.Add("ParentId", DbType.String)
        InsertCommand.Parameters.Add("Name", DbType.String)
        InsertCommand.Parameters.Add("FullName", DbType.String)
        InsertCommand.Parameters.Add("ContractType", DbType.Int32)
        InsertCommand.Parameters.Add("ContractNumber", DbType.String)
        InsertCommand.Parameters.Add("JobNumber", DbType.String)
        InsertCommand.Parameters.Add("ContractDescription", DbType.String)
        InsertCommand.Parameters.Add("InceptionDate", DbType.DateTime)
        InsertCommand.Parameters.Add("TotalFundedAmount", DbType.Double)
        InsertCommand.Parameters.Add("ContractCeiling", DbType.Double)
        InsertCommand.Parameters.Add("IsActive", DbType.Boolean)
        InsertCommand.Parameters.Add("Sequence", DbType.Int32)
        InsertCommand.Parameters.Add("Excluded", DbType.Boolean)
        InsertCommand.Parameters.Add("BillingMethod", DbType.Int32)
        InsertCommand.Parameters.Add("Fee", DbType.Double)
        InsertCommand.Parameters.Add("Price", DbType.Double)
        ' Prepared once here; AddJob only assigns parameter values and executes, so the command
        ' must exist before any add.
        InsertCommand.Prepare()

        'Setup update command
        sqlInsert = New StringBuilder
        ' The update writes only the fields the form can edit; the StringBuilder variable is
        ' reused for this text. ApplyChanges writes the same value to FullName as to Name.
        sqlInsert.Append("update Jobs set Name=@Name, FullName=@FullName, ContractNumber=@ContractNumber, ContractDescription=@ContractDescription, JobNumber=@JobNumber, Excluded=@Excluded, BillingMethod=@BillingMethod, Fee=@Fee, Price=@Price")
        sqlInsert.Append(" where JobId=@JobId")
        UpdateCommand = New SQLiteCommand(sqlInsert.ToString, Budget.Connection)
        UpdateCommand.Parameters.Add("JobId", DbType.String)
        UpdateCommand.Parameters.Add("Name", DbType.String)
        UpdateCommand.Parameters.Add("FullName", DbType.String)
        UpdateCommand.Parameters.Add("ContractNumber", DbType.String)
        UpdateCommand.Parameters.Add("ContractDescription", DbType.String)
        UpdateCommand.Parameters.Add("JobNumber", DbType.String)
        UpdateCommand.Parameters.Add("Excluded", DbType.Boolean)
        UpdateCommand.Parameters.Add("BillingMethod", DbType.Int32)
        UpdateCommand.Parameters.Add("Fee", DbType.Double)
        UpdateCommand.Parameters.Add("Price", DbType.Double)
        UpdateCommand.Prepare()

        'Set BudgetEntryGrid to Job entry mode
        EntryGrid.Budget = Budget

        'Populate Jobs
        LoadJobs()

    End Sub

    ''' <summary>
    ''' Created in InitView and reused for every call; they stay Nothing, and any use throws, until
    ''' InitView has run.
    ''' </summary>
    Private InsertCommand As SQLiteCommand
    Private UpdateCommand As SQLiteCommand
    Private AddJobCommand As SQLiteCommand
    Private DelJobCommand As SQLiteCommand

    ''' <summary>
    ''' Rebuilds the list from Budget.Model.Jobs, keeping only provisional jobs, with each item's
    ''' Tag holding its Job. The tabs and panel stay hidden and disabled until a selection enables
    ''' them.
    ''' </summary>
    Private Sub LoadJobs()
        Me.EntryTabs.Visible = False
        ClearEntry()
        ToolbarManager.Tools("delete").SharedProps.Enabled = False
        Me.EntryTabs.Visible = False
        Panel1.Enabled = False

        lv.Clear()

        lv.MultiSelect = False
        lv.HideSelection = False
        lv.Columns.Add("Proposal")

        For Each j As Job In Budget.Model.Jobs
            If j.IsProvisional Then
                Dim trnItem As ListViewItem = lv.Items.Add(j.Name)
                trnItem.Tag = j
                Dim ln As Integer = j.Name.Length
            End If
        Next
        ' The automatic width of -2 is set after the items are added.
        lv.Columns(0).Width = -2

        ' Selecting the first item raises SelectedIndexChanged, which shows that job and enables
        ' the tabs and panel; an empty list leaves them hidden.
        If lv.Items.Count > 0 Then
            lv.Items(0).Selected = True
        End If

    End Sub


    ''' <summary>
    ''' Delegates to ShowJob, so refreshing also saves pending edits of the current job before
    ''' redisplaying the selection.
    ''' </summary>
    Public Sub UpdateDisplay() Implements IBudgetSubView.UpdateDisplay
        ShowJob()
    End Sub

    ''' <summary>
    ''' Push changes on the job form back into the current job object 
    ''' </summary>
    Public Sub ApplyChanges() Implements IBudgetSubView.ApplyChanges
        ' With no job shown there is nothing to save, so the branch is left empty.
        If CurrentJob Is Nothing Then

        Else
            ' Grid edits are saved first, whether or not any form field changed.
            EntryGrid.SaveChanges()

            ' Each field is copied into the job only when it differs, and the flag makes the
            ' database update run once at the end, and only if something changed.
            Dim changes As Boolean = False
            If CurrentJob.Name <> txtContractName.Text Then
                CurrentJob.Name = txtContractName.Text
                ' A rename also updates the list item text so the list and the model keep the same
                ' name.
                UpdateListItem(CurrentJob.id, txtContractName.Text)
                changes = True
            End If
            If CurrentJob.ContractDescription <> txtDescription.Text Then
                CurrentJob.ContractDescription = txtDescription.Text
                changes = True
            End If
            If CurrentJob.ContractNumber <> txtContractNumber.Text Then
                CurrentJob.ContractNumber = txtContractNumber.Text
                changes = True
            End If
            If CurrentJob.JobNumber <> txtJobNumber.Text Then
                CurrentJob.JobNumber = txtJobNumber.Text
                changes = True
            End If
            ' The parsed value is compared, not the text, so text that parses to the stored fee is
            ' not counted as a change.
            Dim decFee As Decimal = StringUtil.ParsePercent(txtFee.Text, True)
            If CurrentJob.Fee <> decFee Then
                CurrentJob.Fee = decFee
                changes = True
            End If
            Dim decPrice As Decimal = StringUtil.ParseCurrency(txtPrice.Text)
            If CurrentJob.Price <> decPrice Then
                CurrentJob.Price = decPrice
                changes = True
            End If
            ' Time and materials is the fallback: it is chosen when optTM is checked and also when
            ' no option is checked.
            Dim method As ContractBillingMethodEnum = ContractBillingMethodEnum.TimeAndMaterials
            If optCostPlus.Checked Then
                method = ContractBillingMethodEnum.CostPlusFixedFee
            ElseIf optFixedPrice.Checked Then
                method = ContractBillingMethodEnum.FixedPrice
            Else
                method = ContractBillingMethodEnum.TimeAndMaterials
            End If
            If CurrentJob.BillingMethod <> method Then
                CurrentJob.BillingMethod = method
                changes = True
            End If
            If CurrentJob.Excluded <> chkExclude.Checked Then
                CurrentJob.Excluded = chkExclude.Checked

                ' A change to Excluded also keeps SelectedJobs in step: an excluded job is removed
                ' from it and an included one is added only if absent, so it never holds the job
                ' twice. If SelectedJobs is Nothing, only the job and the database are updated.
                If Not Budget.Model.SelectedJobs Is Nothing Then
                    If CurrentJob.Excluded Then
                        If Budget.Model.SelectedJobs.IndexOf(CurrentJob) >= 0 Then
                            Budget.Model.SelectedJobs.Remove(CurrentJob)
                        End If
                    Else
                        If Budget.Model.SelectedJobs.IndexOf(CurrentJob) < 0 Then
                            Budget.Model.SelectedJobs.Add(CurrentJob)
                        End If
                    End If
                End If

                changes = True
            End If

            If changes Then
                'Apply changes to the database
                UpdateCommand.Parameters("JobId").Value = CurrentJob.id
                UpdateCommand.Parameters("Name").Value = CurrentJob.Name
                ' FullName is always written with the same value as Name.
                UpdateCommand.Parameters("FullName").Value = CurrentJob.Name
                UpdateCommand.Parameters("ContractNumber").Value = CurrentJob.ContractNumber
                UpdateCommand.Parameters("JobNumber").Value = CurrentJob.JobNumber
                UpdateCommand.Parameters("ContractDescription").Value = CurrentJob.ContractDescription
                UpdateCommand.Parameters("Excluded").Value = CurrentJob.Excluded
                UpdateCommand.Parameters("BillingMethod").Value = CurrentJob.BillingMethod
                UpdateCommand.Parameters("Fee").Value = CurrentJob.Fee
                UpdateCommand.Parameters("Price").Value = CurrentJob.Price
                UpdateCommand.ExecuteNonQuery()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Finds the first list item whose tagged Job has the given id and sets its text; each item's
    ''' Tag must be a Job or CType throws.
    ''' </summary>
    Private Sub UpdateListItem(ByVal JobId As String, JobName As String)
        For Each lvItem As ListViewItem In lv.Items
            If CType(lvItem.Tag, Job).id = JobId Then
                lvItem.Text = JobName
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Depth-first search that checks the node itself before its children and returns the first
    ''' node whose Tag is a Job with the given id. Nodes whose Tag is not a Job are not matched, but
    ''' their children are still searched; Nothing comes back when no node matches.
    ''' </summary>
    Private Function FindTreeNode(ByVal Parent As TreeNode, ByVal JobId As String) As TreeNode

        Dim j As Job = TryCast(Parent.Tag, Job)
        If Not j Is Nothing AndAlso j.id = JobId Then
            Return Parent
        Else
            For Each tn As TreeNode In Parent.Nodes
                Dim match As TreeNode = FindTreeNode(tn, JobId)
                If Not match Is Nothing Then
                    Return match
                End If
            Next
            Return Nothing

        End If


    End Function

    ''' <summary>
    ''' Redisplays the list selection through ShowJob; the tree event arguments are not used.
    ''' </summary>
    Private Sub tv_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs)

        ShowJob()
    End Sub


    ''' <summary>
    ''' ApplyChanges runs while the form still holds the previous job's values and CurrentJob still
    ''' points at it; clearing or loading first would save the wrong values into that job. When
    ''' nothing is selected the form is left cleared.
    ''' </summary>
    Private Sub ShowJob()
        ApplyChanges()
        ClearEntry()
        If lv.SelectedItems.Count <> 0 Then
            ' The Tag object is converted to Job implicitly.
            Dim j As Job = lv.SelectedItems(0).Tag
            txtContractName.Text = j.Name
            txtContractNumber.Text = j.ContractNumber
            txtJobNumber.Text = j.JobNumber
            txtDescription.Text = j.ContractDescription
            txtFee.Text = FormatPercent(j.Fee)
            txtPrice.Text = FormatCurrency(j.Price)
            chkExclude.Checked = j.Excluded
            optCostPlus.Checked = (j.BillingMethod = ContractBillingMethodEnum.CostPlusFixedFee)
            optTM.Checked = (j.BillingMethod = ContractBillingMethodEnum.TimeAndMaterials)
            optFixedPrice.Checked = (j.BillingMethod = ContractBillingMethodEnum.FixedPrice)
            ' CurrentJob is set only after the fields are filled, so it always names the job the
            ' form now shows.
            CurrentJob = j

            ToolbarManager.Tools("addsub").SharedProps.Enabled = True
            ToolbarManager.Tools("delete").SharedProps.Enabled = True

            'Set the grid to the current job
            EntryGrid.JobId = j.id
            ' With no tab selected the labor tab is used, and the grid's view is chosen by the
            ' selected tab's Tag.
            If EntryTabs.SelectedTab Is Nothing Then
                EntryTabs.SelectedTab = EntryTabs.Tabs("labor")
            End If
            EntryGrid.SetView(EntryTabs.SelectedTab.Tag, True)
        End If
    End Sub

    ''' <summary>
    ''' Blanks every field and disables addsub and delete; CurrentJob is left unchanged.
    ''' </summary>
    Private Sub ClearEntry()
        txtContractName.Text = ""
        txtContractNumber.Text = ""
        txtJobNumber.Text = ""
        txtDescription.Text = ""
        txtFee.Text = ""
        txtPrice.Text = ""
        optCostPlus.Checked = False
        optTM.Checked = False
        optFixedPrice.Checked = False
        chkExclude.Checked = False
        ToolbarManager.Tools("addsub").SharedProps.Enabled = False
        ToolbarManager.Tools("delete").SharedProps.Enabled = False
    End Sub

    ''' <summary>
    ''' The grid view follows the active tab only while a job is shown.
    ''' </summary>
    Private Sub EntryTabs_ActiveTabChanged(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTabControl.ActiveTabChangedEventArgs) Handles EntryTabs.ActiveTabChanged
        If Not CurrentJob Is Nothing Then
            If e.Tab.Tag = "labor" Then

            End If
            EntryGrid.SetView(e.Tab.Tag, True)
        End If
    End Sub

    ''' <summary>
    ''' Saves pending edits, then builds a provisional job with a new id and the next free proposal
    ''' name. It is added to the model and the list before the insert, so if the insert throws both
    ''' additions are undone and the error is shown. ParentId is written as an empty string.
    ''' </summary>
    Private Sub AddJob()
        ApplyChanges()

        Dim Job As New Job
        Job.id = StringUtil.NewId()
        Job.Name = GetNextJobName()

        Job.IsProvisional = True
        Budget.Model.Jobs.Add(Job)
        Dim trnItem As ListViewItem = lv.Items.Add(Job.Name)
        trnItem.Tag = Job

        'Add the job to the database
        InsertCommand.Parameters("JobId").Value = Job.id
        InsertCommand.Parameters("ParentId").Value = ""
        InsertCommand.Parameters("Name").Value = Job.Name
        InsertCommand.Parameters("FullName").Value = Job.FullName
        InsertCommand.Parameters("ContractType").Value = Job.ContractType
        InsertCommand.Parameters("ContractNumber").Value = Job.ContractNumber
        InsertCommand.Parameters("JobNumber").Value = Job.JobNumber
        InsertCommand.Parameters("ContractDescription").Value = Job.ContractDescription
        InsertCommand.Parameters("InceptionDate").Value = Job.InceptionDate
        InsertCommand.Parameters("TotalFundedAmount").Value = Job.TotalFundedAmount
        InsertCommand.Parameters("ContractCeiling").Value = Job.ContractCeiling
        InsertCommand.Parameters("IsActive").Value = Job.IsActive
        InsertCommand.Parameters("Sequence").Value = Job.Sequence
        InsertCommand.Parameters("Excluded").Value = Job.Excluded
        InsertCommand.Parameters("BillingMethod").Value = Job.BillingMethod
        InsertCommand.Parameters("Fee").Value = Job.Fee
        InsertCommand.Parameters("Price").Value = Job.Price
        Try
            InsertCommand.ExecuteNonQuery()
        Catch ex As Exception
            ExceptionManager.ShowError(ex)
            lv.Items.Remove(trnItem)
            Budget.Model.Jobs.Remove(Job)
            Return
        End Try

        ' Changes were applied at the start of this method. Clearing CurrentJob makes the ShowJob
        ' triggered by selecting the new item skip a second apply.
        CurrentJob = Nothing

        ' Selecting the new item raises SelectedIndexChanged, which shows it in the form.
        trnItem.Selected = True

    End Sub

    ''' <summary>
    ''' Get the next available "Proposal" name
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetNextJobName() As String

        ' Only names of the form "Proposal n", matched case-insensitively, count. For example,
        ' list names "Proposal 2", "proposal 7" and "Proposal X" give a highest number of 7 and
        ' the result "Proposal 8"; an empty list gives "Proposal 1". Numbers too large for Integer
        ' fail TryParse and are ignored.
        Dim regJobName As New System.Text.RegularExpressions.Regex("^Proposal\s\d+$", System.Text.RegularExpressions.RegexOptions.IgnoreCase)

        Dim HighestNumber As Integer = 0
        Dim JobNumber As Integer = 0

        For Each lvItem As ListViewItem In lv.Items
            Dim JobName As String = DirectCast(lvItem.Tag, Job).Name

            If regJobName.IsMatch(JobName) Then
                If Integer.TryParse(JobName.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)(1), JobNumber) Then
                    If JobNumber > HighestNumber Then
                        HighestNumber = JobNumber
                    End If
                End If
            End If
        Next

        Return String.Format("Proposal {0}", HighestNumber + 1)

    End Function

    ''' <summary>
    ''' Delete a proposal
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DeleteJob()

        ' Acts only on the selected item. Confirmation is asked only when the job or any
        ' descendant has entries; otherwise deletion proceeds at once.
        If lv.SelectedItems.Count <> 0 Then
            Dim lvItem As ListViewItem = lv.SelectedItems(0)
            Dim j As Job = lvItem.Tag

            If Not j Is Nothing Then
                Dim OkToDelete As Boolean = False
                If JobHasTransactions(j) Then
                    Dim response As DialogResult = MessageBox.Show(String.Format(My.Resources.DeleteBudgetJob, j.Name), "Delete Job", MessageBoxButtons.YesNo)
                    If response = System.Windows.Forms.DialogResult.Yes Then
                        OkToDelete = True
                    Else
                        OkToDelete = False
                    End If
                Else
                    OkToDelete = True
                End If

                If OkToDelete Then
                    Budget.DeleteJob(j)
                    ' Cleared so the ShowJob raised by the next selection does not write form
                    ' values back into the deleted job.
                    CurrentJob = Nothing

                    ' The index is taken before removal to pick the neighbour to select. With
                    ' three items, deleting index 2 leaves a count of 2, so index 1 is selected;
                    ' deleting index 1 selects the item that moved into index 1.
                    Dim Index As Integer = lvItem.Index

                    lv.Items.Remove(lvItem)
                    If lv.Items.Count > 0 Then
                        If Index <= 0 Then
                            lv.Items(0).Selected = True
                        ElseIf Index >= lv.Items.Count Then
                            lv.Items(lv.Items.Count - 1).Selected = True
                        Else
                            lv.Items(Index).Selected = True
                        End If
                    Else
                        ' With the list now empty, the form is blanked because no selection will
                        ' show another job.
                        ClearEntry()
                    End If

                End If
            End If
        End If


    End Sub

    ''' <summary>
    ''' Counts Entries rows for the job and then recurses through its child jobs depth-first,
    ''' returning True at the first job that has any entries.
    ''' </summary>
    Private Function JobHasTransactions(ByVal Job As Job) As Boolean

        Using cmd As New SQLiteCommand("select count(*) from Entries where JobId=@JobId;", Budget.Connection)
            cmd.Parameters.AddWithValue("JobId", Job.id)
            If CInt(cmd.ExecuteScalar()) > 0 Then
                Return True
            End If
        End Using

        'Recurse through children
        If Job.Jobs.Count > 0 Then
            For Each j As Job In Job.Jobs
                If JobHasTransactions(j) Then
                    Return True
                End If
            Next
        End If

        Return False

    End Function

    Private Sub ToolbarManager_ToolClick(sender As Object, e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles ToolbarManager.ToolClick
        ' Only the add and delete tools are handled here; other tool keys do nothing.
        Select Case e.Tool.Key
            Case "add"
                AddJob()
            Case "delete"
                DeleteJob()
        End Select
    End Sub

    ''' <summary>
    ''' Rewrites the fee text as its parsed and reformatted value. Cancel is always False, so focus
    ''' can always leave the box.
    ''' </summary>
    Private Sub txtFee_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtFee.Validating
        Dim decFee As Decimal = StringUtil.ParsePercent(txtFee.Text, True)
        txtFee.Text = FormatPercent(decFee)
        e.Cancel = False
    End Sub

    ''' <summary>
    ''' A selection shows the job and enables the tabs and panel; losing the selection hides and
    ''' disables them, but ShowJob is not called, so the form keeps its last values.
    ''' </summary>
    Private Sub lv_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lv.SelectedIndexChanged
        If lv.SelectedItems.Count > 0 Then
            ShowJob()
            ToolbarManager.Tools("delete").SharedProps.Enabled = True
            EntryTabs.Visible = True
            Panel1.Enabled = True
        Else
            ToolbarManager.Tools("delete").SharedProps.Enabled = False
            EntryTabs.Visible = False
            Panel1.Enabled = False
        End If
    End Sub
End Class
