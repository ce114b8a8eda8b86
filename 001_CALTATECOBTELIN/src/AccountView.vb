''' <summary>
''' Lets the user view and edit the reporting category flags of expense accounts, which are shown in
''' a tree, and writes the edits back into the shared cost model. Load fills the tree with top-level
''' expense accounts, and child nodes are built only when a node is expanded. Selecting a node calls
''' ShowAccount, which first writes the previous selection back through SaveChanges and then sets
''' the radio buttons from the new account's flags, depending on its cost pool's class.
''' SelectedAccount and SelectedPool carry the current selection between these calls. Deactivating
''' the form saves the pending edits and then the model.
''' </summary>
Public Class AccountView

    Private SelectedPool As CostPool
    Private SelectedAccount As Account

    ''' <summary>
    ''' Read from Services.Model on every access rather than cached, so the form always works
    ''' against whatever model the services currently hold.
    ''' </summary>
    Private ReadOnly Property Model As CostModel
        Get
            Return Services.Model
        End Get
    End Property


    Private Sub AccountView_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Icon = My.Resources.report_categories
        BackColor = Color.White
        lblAccounts.Font = New Drawing.Font(Font, FontStyle.Bold)
        lblAccount.Font = lblAccounts.Font
        LoadAccounts()
    End Sub

    ''' <summary>
    ''' SaveChanges runs before Model.Save so that the current radio button state reaches the
    ''' account before the model is persisted. Any exception from either call is caught and
    ''' discarded, so deactivation goes ahead.
    ''' </summary>
    Private Sub AccountView_Deactivate(sender As Object, e As EventArgs) Handles Me.Deactivate
        Try
            SaveChanges()
            Model.Save()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub LoadAccounts()
        tvAccounts.Nodes.Clear()
        ' Only the top level is filtered to expense accounts; children added later in BeforeExpand
        ' are not filtered by class.
        For Each Account As Account In Model.Accounts
            If Account.AccountClass = AccountClassEnum.ExpenseAccount Then
                tvAccounts.Nodes.Add(CreateTreeNode(Account))
            End If
        Next
    End Sub

    ''' <summary>
    ''' An account with children gets a single "Loading..." placeholder, so the tree shows an expand
    ''' glyph without building the subtree. BeforeExpand recognises the placeholder by this exact
    ''' text, so the two strings must match.
    ''' </summary>
    Private Function CreateTreeNode(Account As Account) As TreeNode
        Dim TreeNode As New TreeNode()
        TreeNode.Text = Account.Name
        TreeNode.Tag = Account
        If Account.Accounts.Count > 0 Then
            TreeNode.Nodes.Add(New TreeNode("Loading..."))
        End If
        Return TreeNode
    End Function

    Private Sub tvAccounts_AfterSelect(sender As Object, e As System.Windows.Forms.TreeViewEventArgs) Handles tvAccounts.AfterSelect
        If e.Node.Tag IsNot Nothing Then ShowAccount(CType(e.Node.Tag, Account))
    End Sub

    Private Sub tvAccounts_BeforeExpand(sender As Object, e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvAccounts.BeforeExpand
        ' The placeholder test means only the first expansion rebuilds the children. For example,
        ' an account with three subaccounts has its placeholder replaced by three nodes, and later
        ' expansions see a count of three and skip.
        If e.Node.Nodes.Count = 1 AndAlso e.Node.Nodes(0).Text = "Loading..." AndAlso e.Node.Tag IsNot Nothing Then
            e.Node.Nodes.Clear()
            For Each Account As Account In CType(e.Node.Tag, Account).Accounts
                e.Node.Nodes.Add(CreateTreeNode(Account))
            Next
        End If
    End Sub

    Private Sub ShowAccount(Account As Account)
        If Account Is Nothing Then Return

        ' Runs before the selection fields change, so the edits on screen are written to the
        ' previous account before the controls are overwritten.
        SaveChanges()

        lblAccount.Text = Account.NameWithNumber
        SelectedAccount = Account

        ' SelectedAccount is already set at this point. If no pool is found, SelectedPool becomes
        ' Nothing and the controls keep their old state. SaveChanges then skips this account until
        ' another one is shown.
        SelectedPool = Model.CostPools.FindPoolForAccount(SelectedAccount)
        If SelectedPool Is Nothing Then Return

        ' Each option below is checked when its bit is set in Flags. For example, Flags holding
        ' only Travel checks optTravel and clears optECOther.
        Dim Flags As ReportingCategoryFlags = SelectedAccount.ReportingCategory

        If SelectedPool IsNot Nothing Then
            Select Case SelectedPool.PoolClass

                ' For direct pools the indirect type group and the payroll tax, group benefit and
                ' bonus options are disabled. Other is checked when none of the four direct
                ' categories is set.
                Case PoolClassEnum.Direct
                    optDirect.Checked = True
                    optLabor.Checked = (Flags And ReportingCategoryFlags.Labor) <> 0
                    optTravel.Checked = (Flags And ReportingCategoryFlags.Travel) <> 0
                    optMaterials.Checked = (Flags And ReportingCategoryFlags.Materials) <> 0
                    optSubcontractor.Checked = (Flags And ReportingCategoryFlags.Subcontractor) <> 0
                    optPayrollTax.Checked = False
                    optGroupBenefit.Checked = False
                    optPayrollTax.Enabled = False
                    optGroupBenefit.Enabled = False
                    optEmployeeBonus.Enabled = False
                    optECOther.Checked = Not (optLabor.Checked OrElse optTravel.Checked OrElse optMaterials.Checked OrElse optSubcontractor.Checked)
                    optBP.Checked = Not (optRD.Checked = optIEOther.Checked)
                    gbIndirectExpenseType.Enabled = False
                    gbExpenseCategory.Enabled = True

                ' Both indirect classes are handled the same way: BP, RD or Other for the type,
                ' plus all seven expense categories.
                Case PoolClassEnum.PrimaryIndirect, PoolClassEnum.SecondaryIndirect
                    optIndirect.Checked = True
                    optBP.Checked = (Flags And ReportingCategoryFlags.BP) <> 0
                    optRD.Checked = (Flags And ReportingCategoryFlags.RD) <> 0
                    optIEOther.Checked = Not (optBP.Checked OrElse optRD.Checked)
                    optLabor.Checked = (Flags And ReportingCategoryFlags.Labor) <> 0
                    optTravel.Checked = (Flags And ReportingCategoryFlags.Travel) <> 0
                    optMaterials.Checked = (Flags And ReportingCategoryFlags.Materials) <> 0
                    optSubcontractor.Checked = (Flags And ReportingCategoryFlags.Subcontractor) <> 0
                    optPayrollTax.Checked = (Flags And ReportingCategoryFlags.PayrollTax) <> 0
                    optGroupBenefit.Checked = (Flags And ReportingCategoryFlags.GroupBenefits) <> 0
                    optEmployeeBonus.Checked = (Flags And ReportingCategoryFlags.EmployeeBonus) <> 0
                    optPayrollTax.Enabled = True
                    optGroupBenefit.Enabled = True
                    optEmployeeBonus.Enabled = True
                    optECOther.Checked = Not (optLabor.Checked OrElse optTravel.Checked OrElse optMaterials.Checked OrElse optSubcontractor.Checked OrElse optPayrollTax.Checked OrElse optGroupBenefit.Checked OrElse optEmployeeBonus.Checked)
                    gbIndirectExpenseType.Enabled = True
                    gbExpenseCategory.Enabled = True

                ' Covers Unallowable and any other pool class, with the indirect type group
                ' disabled.
                Case Else
                    optUnallowable.Checked = True
                    gbIndirectExpenseType.Enabled = False
                    gbExpenseCategory.Enabled = True
                    optLabor.Checked = (Flags And ReportingCategoryFlags.Labor) <> 0
                    optTravel.Checked = (Flags And ReportingCategoryFlags.Travel) <> 0
                    optMaterials.Checked = (Flags And ReportingCategoryFlags.Materials) <> 0
                    optSubcontractor.Checked = (Flags And ReportingCategoryFlags.Subcontractor) <> 0
                    optPayrollTax.Checked = (Flags And ReportingCategoryFlags.PayrollTax) <> 0
                    optGroupBenefit.Checked = (Flags And ReportingCategoryFlags.GroupBenefits) <> 0
                    optEmployeeBonus.Checked = (Flags And ReportingCategoryFlags.EmployeeBonus) <> 0
                    optPayrollTax.Enabled = True
                    optGroupBenefit.Enabled = True
                    optEmployeeBonus.Enabled = True
                    optECOther.Checked = Not (optLabor.Checked OrElse optTravel.Checked OrElse optMaterials.Checked OrElse optSubcontractor.Checked OrElse optPayrollTax.Checked OrElse optGroupBenefit.Checked OrElse optEmployeeBonus.Checked)

            End Select
        End If

    End Sub


    ''' <summary>
    ''' Looks the pool up again in the model instead of using SelectedPool, so the class that
    ''' decides the flags is the one the model holds now.
    ''' </summary>
    Private Sub SaveChanges()
        If Me.SelectedAccount IsNot Nothing AndAlso Me.SelectedPool IsNot Nothing Then
            Dim pool As CostPool = Model.CostPools.FindPoolForAccount(Me.SelectedAccount)

            If pool IsNot Nothing Then

                ' collect reporting category flags
                Dim rb As RadioButton = Nothing
                ' The result starts from the pool class flag and ORs in the integer Tag of each
                ' checked radio button. For example, an indirect pool with RD and Labor checked
                ' gives Indirect Or the RD tag Or the Labor tag. A class not matched below leaves
                ' None, and None is then assigned.
                Dim category As ReportingCategoryFlags = ReportingCategoryFlags.None
                Select Case pool.PoolClass
                    Case PoolClassEnum.Direct
                        category = ReportingCategoryFlags.Direct
                        ' expense categories - mutually exclusive
                        For Each rb In gbExpenseCategory.Controls
                            If rb.Checked Then
                                category = category Or CInt(rb.Tag)
                            End If
                        Next

                    Case PoolClassEnum.PrimaryIndirect, PoolClassEnum.SecondaryIndirect
                        category = ReportingCategoryFlags.Indirect

                        ' indirect expense type - mutually exclusive
                        For Each rb In gbIndirectExpenseType.Controls
                            If rb.Checked Then
                                category = category Or CInt(rb.Tag)
                            End If
                        Next

                        ' expense categories - mutually exclusive
                        For Each rb In gbExpenseCategory.Controls
                            If rb.Checked Then
                                category = category Or CInt(rb.Tag)
                            End If
                        Next

                    ' Only the expense category group is read here, matching the disabled indirect
                    ' type group in ShowAccount.
                    Case PoolClassEnum.Unallowable
                        category = ReportingCategoryFlags.Unallowable

                        ' expense categories 
                        For Each rb In gbExpenseCategory.Controls
                            If rb.Checked Then
                                category = category Or CInt(rb.Tag)
                            End If
                        Next
                End Select

                ' assign account's reporting category 
                Me.SelectedAccount.ReportingCategory = category

            End If
        End If
    End Sub

End Class
