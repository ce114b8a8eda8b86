''' <summary>
''' Shows the jobs of the shared cost model as a tree and lets the user view and edit the contract
''' details of one job at a time. LoadJobs builds the tree, and selecting a node sets SelectedJob,
''' whose setter calls UpdateDisplay to copy that job's fields into the controls. Each edit
''' control's event writes its value straight back into the same job object, so the selected job is
''' the state every handler shares. When the form deactivates, the selected job ids are stored in
''' the user settings and the model is saved.
''' </summary>
Public Class ContractViewOrig

    Private Property SelectedJob() As Job
        Get
            Return _SelectedJob
        End Get
        Set(ByVal value As Job)
            ' The field is assigned before UpdateDisplay runs, because UpdateDisplay reads
            ' _SelectedJob rather than the property.
            _SelectedJob = value
            UpdateDisplay()
        End Set
    End Property
    Private _SelectedJob As Job

    Private ReadOnly Property Model() As CostModel
        Get
            ' Resolved through Services on every access, so the form holds no reference of its own
            ' to the model.
            Return Services.Model
        End Get
    End Property

    Private Sub ContractView_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate
        ' Settings are written before the model is saved; an exception from either step is caught
        ' and ends the handler with nothing further done.
        Try
            UpdateSelectedJobs()

            Model.Save()

        Catch ex As Exception

        End Try
    End Sub

    Private Sub ContractView_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.BackColor = System.Drawing.Color.White
        Me.lblJob.Font = New System.Drawing.Font(Me.Font, System.Drawing.FontStyle.Bold)

        ' The combo holds enum descriptions, not values, so UpdateDisplay and the combo's change
        ' handler must convert with the same EnumUtil description mapping.
        cmbContractType.Items.AddRange(EnumUtil.ToDescriptionList(GetType(ContractTypeEnum)))


        ' Runs last because selecting the first node triggers UpdateDisplay, which needs the combo
        ' items already in place.
        LoadJobs()
    End Sub

    Private Sub LoadJobs()
        tvJobs.Nodes.Clear()

        For Each job As Job In Model.Jobs
            ' Inactive jobs are added, in gray, only while chkInactive is checked; a hidden parent
            ' also hides all its children, since recursion runs only for added nodes.
            If job.IsActive OrElse chkInactive.Checked Then
                Dim node As New TreeNode
                node.Text = job.Name
                node.Tag = job
                If job.IsActive Then
                    node.ForeColor = Color.Black
                Else
                    node.ForeColor = Color.Gray
                End If
                ' LoadSubJobs reads the parent job from node.Tag, so Tag must be set before this
                ' call.
                If job.Jobs.Count > 0 Then
                    LoadSubJobs(node)
                End If
                tvJobs.Nodes.Add(node)
            End If
        Next

        If tvJobs.Nodes.Count > 0 Then
            tvJobs.SelectedNode = tvJobs.Nodes(0)
        End If

    End Sub

    ''' <summary>
    ''' Recursive: each level of nested Jobs adds one level of tree nodes.
    ''' </summary>
    Private Sub LoadSubJobs(ByVal tParent As TreeNode)
        Dim iJobParent As Job = CType(tParent.Tag, Job)
        For Each iJob As Job In iJobParent.Jobs
            If iJob.IsActive OrElse chkInactive.Checked Then
                Dim node As New TreeNode
                node.Text = iJob.Name
                node.Tag = iJob

                If iJob.IsActive Then
                    node.ForeColor = Color.Black
                Else
                    node.ForeColor = Color.Gray
                End If
                If iJob.Jobs.Count > 0 Then
                    LoadSubJobs(node)
                End If

                tParent.Nodes.Add(node)
            End If
        Next
    End Sub

    Private Sub tvJobs_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvJobs.AfterSelect
        SelectedJob = CType(e.Node.Tag, Job)
    End Sub

    Private Sub UpdateDisplay()
        If _SelectedJob Is Nothing Then
            lblJob.Text = ""

            pnlContractType.Visible = False
            gbDetail.Visible = False
            chkExclude.Visible = False
            Return
        End If

        lblJob.Text = _SelectedJob.Name

        ' If this changes the selection, SelectedIndexChanged fires, writes the same type back and
        ' redraws once more; the nested pass finds the item unchanged and stops.
        cmbContractType.SelectedItem = EnumUtil.ToDescription(GetType(ContractTypeEnum), _SelectedJob.ContractType)

        chkExclude.Checked = _SelectedJob.Excluded

        ' Only the direct parent is checked: an excluded parent locks the child's checkbox, but a
        ' grandparent does not.
        If _SelectedJob.ParentJob IsNot Nothing AndAlso _SelectedJob.ParentJob.Excluded Then
            chkExclude.Enabled = False
        Else
            chkExclude.Enabled = True
        End If


        ' For NONE the fields are blanked and disabled on screen only; the job's stored values are
        ' not cleared.
        If _SelectedJob.ContractType = ContractTypeEnum.NONE Then
            txtContractNumber.Text = ""
            txtJobNumber.Text = ""
            txtContractDescription.Text = ""
            txtFunded.Text = ""
            txtCeiling.Text = ""

            gbDetail.Enabled = False

        Else

            txtContractNumber.Text = _SelectedJob.ContractNumber
            txtJobNumber.Text = _SelectedJob.JobNumber
            txtContractDescription.Text = _SelectedJob.ContractDescription
            txtFunded.Text = Converter.FormatCurrency(_SelectedJob.TotalFundedAmount)
            txtCeiling.Text = Converter.FormatCurrency(_SelectedJob.ContractCeiling)

            ' Date.MinValue counts as no date, and the picker is then left as it was.
            If _SelectedJob.InceptionDate > Date.MinValue Then
                dtInceptionDate.Value = _SelectedJob.InceptionDate
            End If

            gbDetail.Enabled = True
        End If

        pnlContractType.Visible = True
        gbDetail.Visible = True
        chkExclude.Visible = True
    End Sub

    Private Sub cmbContractType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbContractType.SelectedIndexChanged
        ' SelectedIndex is -1 when nothing is chosen, which this guard skips.
        If cmbContractType.SelectedIndex >= 0 AndAlso _SelectedJob IsNot Nothing Then

            _SelectedJob.ContractType = CType(EnumUtil.ParseDescription(GetType(ContractTypeEnum), CStr(cmbContractType.SelectedItem)), ContractTypeEnum)

            ' Redrawing switches the detail group between enabled and cleared when the type moves
            ' to or from NONE.
            UpdateDisplay()
        End If
    End Sub

    Private Sub txtContractDescription_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtContractDescription.Validated
        If _SelectedJob IsNot Nothing Then
            _SelectedJob.ContractDescription = txtContractDescription.Text
        End If
    End Sub

    Private Sub txtContractNumber_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtContractNumber.Validated
        If _SelectedJob IsNot Nothing Then

            _SelectedJob.ContractNumber = txtContractNumber.Text

        End If
    End Sub

    Private Sub txtJobNumber_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtJobNumber.Validated
        If _SelectedJob IsNot Nothing Then
            _SelectedJob.JobNumber = txtJobNumber.Text
        End If
    End Sub

    Public Sub FileSave()
        Services.Model.Save()
    End Sub

    Private Sub dtInceptionDate_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtInceptionDate.Validated
        If _SelectedJob IsNot Nothing Then
            _SelectedJob.InceptionDate = dtInceptionDate.Value
        End If
    End Sub

    Private Sub txtFunded_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtFunded.Validating
        If _SelectedJob IsNot Nothing Then
            ' Parses the text and writes it back formatted, so the box shows the same currency
            ' form as UpdateDisplay; the event is never cancelled.
            _SelectedJob.TotalFundedAmount = Converter.DoubleFromCurrencyString(txtFunded.Text)
            txtFunded.Text = Converter.FormatCurrency(_SelectedJob.TotalFundedAmount)
        End If
    End Sub

    Private Sub txtCeiling_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCeiling.Validated
        If _SelectedJob IsNot Nothing Then
            _SelectedJob.ContractCeiling = Converter.DoubleFromCurrencyString(txtCeiling.Text)
            txtCeiling.Text = Converter.FormatCurrency(_SelectedJob.ContractCeiling)
        End If
    End Sub

    Private Sub chkInactive_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkInactive.CheckedChanged
        ' Rebuilding the tree also resets the selection to the first root node.
        LoadJobs()
    End Sub

    Private Sub chkExclude_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkExclude.CheckedChanged
        If _SelectedJob IsNot Nothing Then
            _SelectedJob.Excluded = chkExclude.Checked
        End If
    End Sub

    Private Sub UpdateSelectedJobs()
        ' The stored id string is handed to the model before its SelectedJobs list is read.
        Model.LoadPreviousSelectedJobs(My.Settings.SelectedJobs)
        Dim jobs As List(Of Job) = Me.Model.SelectedJobs
        ' Ids are joined with "|": for ids 3, 7 and 12 the setting becomes "3|7|12". An empty list
        ' leaves the stored setting unchanged.
        If jobs.Count > 0 Then
            Dim sb As New System.Text.StringBuilder
            sb.Append(jobs(0).id)
            For i As Integer = 1 To jobs.Count - 1
                sb.Append("|")
                sb.Append(jobs(i).id)
            Next
            My.Settings.SelectedJobs = sb.ToString
            My.Settings.Save()
        End If
    End Sub


End Class
