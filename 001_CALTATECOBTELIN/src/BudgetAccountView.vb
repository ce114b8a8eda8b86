' Shows expense accounts in a tree whose child nodes are built on first expansion, and for the
' selected account decides its budgeting method, which method radio buttons are usable and which
' view the entry grid shows. Budget must be set before InitView, which passes it to the grid and
' fills the tree. Selecting the first node raises AfterSelect, which calls ShowAccount.
' ShowAccount first commits pending grid edits, then may overwrite the account's BudgetingMethod
' in memory from its children and reporting-category flags. A radio-button click stores the new
' method in the Accounts table, clears or creates escalation data, and shows the account again.
Imports System.Text.RegularExpressions

Public Class BudgetAccountView

    Implements IBudgetSubView

#Region " Properties "

    Public Property Budget As Budget Implements IBudgetSubView.Budget

    Public Property BudgetView As BudgetView Implements IBudgetSubView.BudgetView

    ''' <summary>
    ''' Account most recently shown; while it is Nothing, UpdateDisplay and radio clicks do nothing.
    ''' </summary>
    Private SelectedAccount As Account
    ''' <summary>
    ''' Cost pool found for SelectedAccount; when Nothing, ShowAccount sets only the account label
    ''' and leaves the radio buttons and grid as they were.
    ''' </summary>
    Private SelectedPool As CostPool

#End Region

#Region " Methods "

    ''' <summary>
    ''' Budget must be assigned first, because both the grid and LoadAccounts read it.
    ''' </summary>
    Public Sub InitView() Implements IBudgetSubView.InitView
        EntryGrid.Budget = Me.Budget
        LoadAccounts()
    End Sub

    ''' <summary>
    ''' Goes through ShowAccount, so pending grid edits are saved and the account's method rules are
    ''' applied again.
    ''' </summary>
    Public Sub UpdateDisplay() Implements IBudgetSubView.UpdateDisplay
        If SelectedAccount IsNot Nothing Then
            ShowAccount(SelectedAccount)
        End If
    End Sub

    Public Sub ApplyChanges() Implements IBudgetSubView.ApplyChanges
        EntryGrid.SaveChanges()
    End Sub

    ''' <summary>
    ''' Adds a root node for each Expense-class account in Model.Accounts; selecting the first node
    ''' raises AfterSelect, so the first account is shown at once.
    ''' </summary>
    Private Sub LoadAccounts()
        tvAccounts.Nodes.Clear()
        For Each Account As Account In Me.Budget.Model.Accounts
            If Account.AccountClass = AccountClassEnum.Expense Then
                tvAccounts.Nodes.Add(CreateTreeNode(Account))
            End If
        Next
        If tvAccounts.Nodes.Count > 0 Then
            tvAccounts.SelectedNode = tvAccounts.Nodes(0)
        End If
    End Sub

    Private Function CreateTreeNode(Account As Account) As TreeNode
        Dim node As New TreeNode
        node.Text = Account.Name
        node.Tag = Account
        ' A placeholder child gives the node an expand glyph without building the subtree;
        ' BeforeExpand replaces it with the real children.
        If Account.Accounts.Count > 0 Then
            node.Nodes.Add(New TreeNode("Loading..."))
        End If
        Return node
    End Function

    ''' <summary>
    ''' Placeholder nodes have no Tag, so selecting one does not change the shown account.
    ''' </summary>
    Private Sub tvAccounts_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles tvAccounts.AfterSelect
        If e.Node.Tag IsNot Nothing Then
            ShowAccount(CType(e.Node.Tag, Account))
        End If
    End Sub

    Private Sub tvAccounts_BeforeExpand(sender As Object, e As TreeViewCancelEventArgs) Handles tvAccounts.BeforeExpand
        ' Children are built only while the lone placeholder is still present, so later expansions
        ' keep the nodes already created.
        If e.Node.Nodes.Count = 1 AndAlso e.Node.Nodes(0).Text = "Loading..." AndAlso e.Node.Tag IsNot Nothing Then
            e.Node.Nodes.Clear()
            For Each Account As Account In CType(e.Node.Tag, Account).Accounts
                e.Node.Nodes.Add(CreateTreeNode(Account))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Flag names come back comma-separated, e.g. Labor with "Bonus, Benefit" gives
    ''' "LaborBonusBenefit" before MakeCaption; "indirect" comes before "direct" in the pattern so
    ''' "Indirect" is removed whole rather than leaving "In".
    ''' </summary>
    Private Function FormatCategory(PoolClass As PoolClassEnum, Category As ReportingCategoryFlags) As String
        Dim RemoveMe As New Regex("indirect|direct|other|none|,", RegexOptions.IgnoreCase)
        Dim sb As New System.Text.StringBuilder
        sb.Append(PoolClass.ToString)
        sb.Append(RemoveMe.Replace(Category.ToString, "").Replace(" ", ""))
        Return StringUtil.MakeCaption(sb.ToString.Trim)
    End Function

    ''' <summary>
    ''' Always saves the grid's pending edits first, so a previous account's entries are committed
    ''' before the grid is pointed at a new one.
    ''' </summary>
    Private Sub ShowAccount(Account As Account)
        ApplyChanges()
        Dim method_message As String
        Dim BudgetingMethods() As BudgetingMethodEnum
        If Account IsNot Nothing Then
            BudgetingMethods = {}
            method_message = ""
            ' if account is a parent of other accounts, we don't allow changing the budget method
            If Account.HasChildren Then
                Account.BudgetingMethod = BudgetingMethodEnum.Calculated
                method_message = "Account total calculated from sub-accounts"
            ElseIf Account.ReportingCategory And ReportingCategoryFlags.BenefitUI Then
                Account.BudgetingMethod = BudgetingMethodEnum.Calculated
                method_message = "Payroll tax budget calculated from employee entries"
            ElseIf Account.ReportingCategory And ReportingCategoryFlags.Benefit Then
                Account.BudgetingMethod = BudgetingMethodEnum.DetailedBudget
            ElseIf Account.ReportingCategory And ReportingCategoryFlags.Bonus Then
                Account.BudgetingMethod = BudgetingMethodEnum.DetailedBudget
            ElseIf Account.ReportingCategory And ReportingCategoryFlags.DirectOtherUI Then
                Account.BudgetingMethod = BudgetingMethodEnum.DetailedBudget
            ElseIf Account.ReportingCategory And ReportingCategoryFlags.IndirectLabor Then
                Account.BudgetingMethod = BudgetingMethodEnum.DetailedBudget
            ElseIf Account.BudgetingMethod = BudgetingMethodEnum.Undefined OrElse Account.BudgetingMethod = BudgetingMethodEnum.Calculated Then
                Account.BudgetingMethod = BudgetingMethodEnum.EscalatedAmount
            End If
            lblAccount.Text = Account.NameWithNumber
            SelectedAccount = Account
            SelectedPool = Me.Budget.Model.CostPools.FindPoolForAccount(SelectedAccount)
            If SelectedPool IsNot Nothing Then
                '' save account id so display-set events can save it to database
                EntryGrid.AccountId = SelectedAccount.id
                ' Clears job and employee ids so values from an earlier selection don't carry into
                ' this account's grid.
                EntryGrid.JobId = ""
                EntryGrid.EmployeeId = ""
                Dim Category = SelectedAccount.ReportingCategory
                lblExpenseType.Text = FormatCategory(SelectedPool.PoolClass, Category)

                ' what budgeting types can user choose from?
                Select Case SelectedPool.PoolClass
                    ' The methods listed here are only the ones a user may switch to; the method
                    ' already set may fall outside them.
                    Case PoolClassEnum.Labor
                        ' labor expenses
                        BudgetingMethods = {BudgetingMethodEnum.DetailedBudget}
                    Case PoolClassEnum.DirectNonLabor, PoolClassEnum.Equipment
                        If Category And ReportingCategoryFlags.IndirectLabor Then
                            BudgetingMethods = {BudgetingMethodEnum.DetailedBudget}
                        ElseIf Category And ReportingCategoryFlags.BenefitUI OrElse Category And ReportingCategoryFlags.Benefit Then
                            BudgetingMethods = {BudgetingMethodEnum.Calculated}
                        Else
                            ' non-labor expenses
                            BudgetingMethods = {BudgetingMethodEnum.EscalatedAmount, BudgetingMethodEnum.FixedAmount, BudgetingMethodEnum.DetailedBudget}
                        End If
                    Case Else
                        ' non-labor overheads
                        BudgetingMethods = {BudgetingMethodEnum.EscalatedAmount, BudgetingMethodEnum.FixedAmount, BudgetingMethodEnum.DetailedBudget}
                End Select
                ' make radio buttons for valid budgeting types available to user
                For Each ctl As RadioButton In gbBudgetMethod.Controls
                    ' Each radio button's Tag holds the integer value of its BudgetingMethodEnum.
                    Dim ix As BudgetingMethodEnum = CInt(ctl.Tag)
                    ctl.Checked = Account.BudgetingMethod = ix
                    ' The checked button stays enabled even when not permitted. Example: a
                    ' Labor-pool parent forced to Calculated has permitted list {DetailedBudget},
                    ' so Calculated shows checked and Detailed is enabled, while Fixed and
                    ' Escalation are disabled.
                    ctl.Enabled = ctl.Checked OrElse Array.IndexOf(Of BudgetingMethodEnum)(BudgetingMethods, ix) >= 0
                Next

                ' if account is categorized as labor, table shows detailed budget; for equipment and non-labor, table shows escalated amount
                Dim ViewMode As String = ""
                Select Case Account.BudgetingMethod
                    Case BudgetingMethodEnum.EscalatedAmount ' user wants to use escalation
                        ViewMode = "AccountEscalation"
                        ' Escalation data is created before the grid switches to the escalation
                        ' view.
                        Me.Budget.EnsureEscalation(Account.id)
                    Case BudgetingMethodEnum.FixedAmount ' user wants to enter fixed amount
                        ViewMode = "AccountFixed"
                    Case BudgetingMethodEnum.Calculated ' this account's total is calculated from its sub-accounts' totals
                        ViewMode = "AccountCalculated"
                    Case Else
                        ' Each test needs every bit of its flag, so a multi-bit flag matches only
                        ' when fully set. Tests run in this order and the first match wins;
                        ' AccountLineItem is the fallback.
                        If (Account.ReportingCategory And ReportingCategoryFlags.LaborUI) = ReportingCategoryFlags.LaborUI Then
                            ViewMode = "AccountDirectLabor"
                        ElseIf (Account.ReportingCategory And ReportingCategoryFlags.DirectOtherUI) = ReportingCategoryFlags.DirectOtherUI Then
                            ViewMode = "AccountDirectOther"
                        ElseIf (Account.ReportingCategory And ReportingCategoryFlags.IndirectLabor) = ReportingCategoryFlags.IndirectLabor Then
                            ViewMode = "AccountIndirectLabor"
                        ElseIf (Account.ReportingCategory And ReportingCategoryFlags.Bonus) = ReportingCategoryFlags.Bonus Then
                            ViewMode = "AccountEmployeeBonus"
                        ElseIf (Account.ReportingCategory And ReportingCategoryFlags.Benefit) = ReportingCategoryFlags.Benefit Then
                            ViewMode = "AccountGroupBenefit"
                        Else
                            ViewMode = "AccountLineItem"
                        End If
                End Select
                ' give the data entry grid on the right the appropriate view
                EntryGrid.SetView(ViewMode, True)
                ' if a message is set then the grid is not allowing user entry
                If Not String.IsNullOrEmpty(method_message) Then
                    ' The message is only set for parent accounts and BenefitUI accounts, where
                    ' the method was forced to Calculated.
                    EntryGrid.ShowMessage(method_message)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' One handler serves all four method buttons; the chosen method comes from the sender's Tag.
    ''' </summary>
    Private Sub optBMCalculated_Click(sender As Object, e As EventArgs) Handles optBMDetailed.Click, optBMFixed.Click, optBMEscalation.Click, optBMCalculated.Click
        If SelectedAccount IsNot Nothing Then
            Dim NewMethod As BudgetingMethodEnum = CInt(DirectCast(sender, RadioButton).Tag)
            ' Re-clicking the current method does nothing, so no database write or redisplay
            ' happens.
            If NewMethod <> SelectedAccount.BudgetingMethod Then
                ' This test reads the old method, so it must run before the new one is assigned.
                If SelectedAccount.BudgetingMethod = BudgetingMethodEnum.EscalatedAmount Then
                    ' user doesn't want to escalate anymore; delete any escalation data stored in database
                    Me.Budget.ClearEscalation(SelectedAccount.id)
                End If
                SelectedAccount.BudgetingMethod = NewMethod
                ' save new budgeting method
                DBUtil.ExecNonQuery(Me.Budget.Connection, "update Accounts set BudgetingMethod={0} where AccountId='{1}';", CInt(NewMethod), Replace(SelectedAccount.id, "'", "''"))
                ' Escalation data is created before the redisplay below, which shows the
                ' escalation view for this method.
                If NewMethod = BudgetingMethodEnum.EscalatedAmount Then
                    Me.Budget.EnsureEscalation(SelectedAccount.id)
                End If
                ' refresh the display
                ShowAccount(SelectedAccount)
            End If
        End If
    End Sub

#End Region

End Class
