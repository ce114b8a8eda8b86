' Lets the user edit the employees of a budget: a list of employees, a form for the selected one,
' and a grid of that employee's entries split across tabs. InitView must run first, because it
' prepares the SQLite commands and then loads the list. From then on, selecting a list item drives
' ShowEmployee. ShowEmployee first commits the outgoing employee through ApplyChanges, then fills
' the form, the entry grid and the labor-hour total for the new one. CurrentEmpRow is shared by
' every editing action and marks which in-memory row, if any, is open. Each saved change is
' written to the Employees table through an insert-or-replace, and a delete removes the employee
' and its entries together in one transaction.
Imports System.Data.SQLite
Imports System.Text
Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinTabControl
Imports System.Text.RegularExpressions

Public Class BudgetEmployeeView
    Implements IBudgetSubView

    ''' <summary>
    ''' Must be assigned before InitView, since every command, table and model lookup here comes
    ''' from it.
    ''' </summary>
    Property Budget As Budget Implements IBudgetSubView.Budget
    Property BudgetView As BudgetView Implements IBudgetSubView.BudgetView

    ''' <summary>
    ''' Prepared once in InitView and reused for both new and edited employees; insert or replace
    ''' makes it an upsert keyed on EmployeeId.
    ''' </summary>
    Private InsertCommand As SQLiteCommand
    Private DeleteCommand As SQLiteCommand
    ''' <summary>
    ''' Both hours commands bind the labor account ids once at creation; only the EmployeeId
    ''' parameter changes per query.
    ''' </summary>
    Private LaborHoursCommand As SQLiteCommand
    Private TotalHoursCommand As SQLiteCommand

    ''' <summary>
    ''' The row whose values the form shows; Nothing means there is nothing to save, and
    ''' ApplyChanges and most actions return early.
    ''' </summary>
    Private CurrentEmpRow As DataRow
    Dim ListViewSorter As ListViewColumnSorter

    ''' <summary>
    ''' Commit changes to the currently displayed employee
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ApplyChanges() Implements IBudgetSubView.ApplyChanges
        ' Called from ShowEmployee, AddEmployee and the copy actions, so it must be harmless when
        ' no employee is open.
        If CurrentEmpRow Is Nothing Then
            Return
        End If

        ' Flushes the entry grid before the employee fields are compared.
        EntryGrid.SaveChanges()

        Dim EmpId As String = DBUtil.GetRowValue(CurrentEmpRow, "EmployeeId", "")

        ' Hourly is stored as one code: 1 for hourly, 2 for salaried with prorating, 0 for plain
        ' salaried; the prorate box only counts when hourly is off.
        Dim hr As Integer = 0
        If optHourly.Checked Then
            hr = 1
        ElseIf chkProrateSalary.Checked Then
            hr = 2
        Else
            hr = 0
        End If

        ' VB's Or does not short-circuit, so every SetIfChanged runs and every edited field
        ' reaches the row, even after an earlier one reports a change. The row is saved only if at
        ' least one field differed.
        If _
            DBUtil.SetIfChanged(CurrentEmpRow, "Name", txtName.Text) Or _
            DBUtil.SetIfChanged(CurrentEmpRow, "BasePay", StringUtil.ParseCurrency(txtBasePay.Text)) Or _
            DBUtil.SetIfChanged(CurrentEmpRow, "Hourly", hr) Or _
            DBUtil.SetIfChanged(CurrentEmpRow, "State", DBUtil.o2s(cmbState.SelectedItem)) Or _
            DBUtil.SetIfChanged(CurrentEmpRow, "SupervisorId", DBUtil.o2s(cmbSupervisor.SelectedValue)) Or _
            DBUtil.SetIfChanged(CurrentEmpRow, "Title", DBUtil.o2s(cmbTitle.Text)) Or _
            DBUtil.SetIfChanged(CurrentEmpRow, "PrimaryJob", DBUtil.o2s(txtPrimaryJob.Tag)) _
            Then
            SaveEmpRow(CurrentEmpRow)
            ' Keeps the list's name and title columns in step with the saved row without reloading
            ' the whole list.
            Dim item As ListViewItem = GetEmpListItem(EmpId)
            If Not item Is Nothing Then
                item.Text = DBUtil.GetRowValue(CurrentEmpRow, "Name", "")
                item.SubItems(1).Text = DBUtil.GetRowValue(CurrentEmpRow, "Title", "")
            End If
        End If


    End Sub

    Private Sub SaveEmpRow(ByVal Row As DataRow)
        ' Fills a parameter for each column of EmployeeTable by name, so the table's column names
        ' must match the command's parameters. Any exception is reported through ExceptionManager,
        ' not passed to the caller.
        Try
            InsertCommand.Parameters("EmployeeId").Value = Row("EmployeeId")
            For Each col As DataColumn In Budget.EmployeeTable.Columns
                InsertCommand.Parameters(col.ColumnName).Value = Row(col.ColumnName)
            Next
            InsertCommand.ExecuteNonQuery()
        Catch ex As Exception
            ExceptionManager.ShowError(ex, "Error saving employee changes")
        End Try
    End Sub

    ''' <summary>
    ''' Set up the display for the selected component
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub InitView() Implements IBudgetSubView.InitView
        ' Sets toolbar images and enables only add. Delete and the copy tools wait until an
        ' employee or an entry row is active.
        ToolbarManager.Tools("add").SharedProps.AppearancesSmall.Appearance.Image = My.Resources.add_16
        ToolbarManager.Tools("delete").SharedProps.AppearancesSmall.Appearance.Image = My.Resources.delete_16
        ToolbarManager.Tools("delete").SharedProps.Enabled = False

        ToolbarManager.Tools("copySettings").SharedProps.Enabled = False
        ToolbarManager.Tools("copySettings").SharedProps.AppearancesSmall.Appearance.Image = My.Resources.copy_16

        ToolbarManager.Tools("copyTransaction").SharedProps.Enabled = False
        ToolbarManager.Tools("copyTransaction").SharedProps.AppearancesSmall.Appearance.Image = My.Resources.copy_16

        ToolbarManager.Toolbars("tb").Settings.FillEntireRow = Infragistics.Win.DefaultableBoolean.True
        ToolbarManager.Toolbars("tb").Settings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False
        ToolbarManager.Toolbars("tb").Settings.AllowFloating = Infragistics.Win.DefaultableBoolean.False
        ToolbarManager.Toolbars("tb").Settings.GrabHandleStyle = Infragistics.Win.UltraWinToolbars.GrabHandleStyle.Hidden

        ' Upsert for one employee; the parameters are registered under the column names that
        ' SaveEmpRow looks up.
        Dim s As New StringBuilder()
        s.Append("insert or replace into Employees(EmployeeId, SupervisorId, Name, Title, State, BasePay, Hourly, Provisional, PrimaryJob) ")
        s.Append(" values (@EmployeeId, @SupervisorId, @Name, @Title, @State, @BasePay, @Hourly, @Provisional, @PrimaryJob)")
        InsertCommand = New SQLiteCommand(s.ToString, Budget.Connection)
        InsertCommand.Parameters.Add("EmployeeId", DbType.String)
        InsertCommand.Parameters.Add("SupervisorId", DbType.String)
        InsertCommand.Parameters.Add("Name", DbType.String)
        InsertCommand.Parameters.Add("Title", DbType.String)
        InsertCommand.Parameters.Add("State", DbType.String)
        InsertCommand.Parameters.Add("BasePay", DbType.Single)
        InsertCommand.Parameters.Add("Hourly", DbType.Int32)
        InsertCommand.Parameters.Add("Provisional", DbType.Int32)
        InsertCommand.Parameters.Add("PrimaryJob", DbType.String)
        InsertCommand.Prepare()

        DeleteCommand = New SQLiteCommand("delete from Employees where EmployeeId=@EmployeeId;", Budget.Connection)
        DeleteCommand.Parameters.Add("EmployeeId", DbType.String)
        DeleteCommand.Prepare()

        CreateHoursCommands()

        ' A tab stays hidden unless at least one account in the flattened chart falls in its
        ' reporting category; each check stops once its tab is visible.
        For Each Acct As Account In Budget.Model.Accounts.Flatten
            If Not EntryTabs.Tabs("benefits").Visible AndAlso Acct.InReportingCategory(ReportingCategoryFlags.Benefits) Then
                EntryTabs.Tabs("benefits").Visible = True
            End If
            If Not EntryTabs.Tabs("bonus").Visible AndAlso Acct.InReportingCategory(ReportingCategoryFlags.Bonus) Then
                EntryTabs.Tabs("bonus").Visible = True
            End If
            If Not EntryTabs.Tabs("unallowable").Visible AndAlso Acct.InReportingCategory(ReportingCategoryFlags.CostPoolLabor Or ReportingCategoryFlags.CostPoolRate) Then
                EntryTabs.Tabs("unallowable").Visible = True
            End If
        Next

        EntryTabs.Tabs("direct").Selected = True

        ' Assigned before LoadEmployees, because selecting an item there raises
        ' SelectedIndexChanged, which reaches ShowEmployee and the grid.
        EntryGrid.Budget = Budget

        LoadEmployees()
    End Sub

    Private Sub CreateHoursCommands()
        ' Builds one placeholder per labor account. With three labor accounts the clause is
        ' "AccountId in (@Account0,@Account1,@Account2)", and Ids holds the matching account ids
        ' in the same order.
        Dim s As New StringBuilder()
        Dim c As Integer = 0
        Dim Ids As New List(Of String)
        s.Append("AccountId in (")
        For Each Acct As Account In Budget.Model.Accounts.FindAllFlag(ReportingCategoryFlags.Labor)
            If c > 0 Then
                s.Append(",")
            End If
            s.AppendFormat("@Account{0}", c)
            Ids.Add(Acct.id)
            c += 1
        Next
        s.Append(")")

        ' Returns each labor entry's account and quantity, so RecalcLabor can skip the accounts
        ' the grid already shows.
        LaborHoursCommand = New SQLiteCommand("select AccountId, Quantity from Entries where EmployeeId=@EmployeeId and " & s.ToString, Budget.Connection)
        LaborHoursCommand.Parameters.Add("EmployeeId", DbType.String)
        For i As Integer = 0 To Ids.Count - 1
            LaborHoursCommand.Parameters.AddWithValue("Account" & i, Ids(i))
        Next
        LaborHoursCommand.Prepare()

        ' Sums every labor quantity for the employee, used when the grid is not showing labor.
        TotalHoursCommand = New SQLiteCommand("select sum(Quantity) from Entries where EmployeeId=@EmployeeId and " & s.ToString, Budget.Connection)
        TotalHoursCommand.Parameters.Add("EmployeeId", DbType.String)
        For i As Integer = 0 To Ids.Count - 1
            TotalHoursCommand.Parameters.AddWithValue("Account" & i, Ids(i))
        Next
        TotalHoursCommand.Prepare()
    End Sub



    ''' <summary>
    ''' Refresh the view
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub UpdateDisplay() Implements IBudgetSubView.UpdateDisplay
        ' Goes through ShowEmployee, so pending edits are committed before the form is reloaded.
        ShowEmployee()
    End Sub


    ''' <summary>
    ''' Load the list of current employees into the listview
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadEmployees()
        ' The selected employee id is remembered so the rebuild can reselect it.
        Dim sel As String = ""
        If lv.SelectedItems.Count > 0 Then sel = CStr(lv.SelectedItems(0).Tag)

        ' Clear also removes the columns, so they are added again below.
        lv.Clear()

        lv.Columns.Add("Employee")
        lv.Columns.Add("Title")

        For Each row In Budget.EmployeeTable.Rows
            Dim Item As ListViewItem = lv.Items.Add(DBUtil.GetRowValue(row, "Name", ""))
            Item.SubItems.Add(DBUtil.GetRowValue(row, "Title", ""))
            Item.Tag = DBUtil.GetRowValue(row, "EmployeeId", "")
            If Item.Tag = sel Then Item.Selected = True
        Next
        lv.Columns(0).AutoResize(ColumnHeaderAutoResizeStyle.ColumnContent)
        ' A width of -2 makes the list view size the column to its header text.
        lv.Columns(1).Width = -2

        ' The sorter is rebuilt on each load, with a name-aware comparer for the first column.
        ListViewSorter = New ListViewColumnSorter(lv, 0)
        ListViewSorter.SetColumnComparer(0, New EmployeeNameComparer)

        lv.Sort()

        ' Falls back to the first item so that a non-empty list always opens with an employee
        ' shown.
        If lv.Items.Count > 0 AndAlso lv.SelectedItems.Count = 0 Then
            lv.Items(0).Selected = True
        End If
    End Sub


    ''' <summary>
    ''' Each selection change commits the previous employee and shows the new one.
    ''' </summary>
    Private Sub lv_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lv.SelectedIndexChanged
        ShowEmployee()
    End Sub

    ''' <summary>
    ''' Clear the info for the current employee.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ClearEntry()
        ' Setting CurrentEmpRow to Nothing here is what stops a later ApplyChanges from writing
        ' stale form values into a row.
        txtName.Tag = ""
        txtName.Text = ""
        txtBasePay.Text = ""
        cmbState.SelectedValue = ""
        cmbSupervisor.SelectedValue = ""
        cmbTitle.SelectedItem = ""
        chkProrateSalary.Checked = False
        txtPrimaryJob.Text = ""
        txtPrimaryJob.Tag = ""

        CurrentEmpRow = Nothing

        ToolbarManager.Tools("delete").SharedProps.Enabled = False

    End Sub

    ''' <summary>
    ''' Show the info for the currently selected employee.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ShowEmployee()
        ' Must come before ClearEntry: it saves the outgoing employee while CurrentEmpRow still
        ' points at it and the controls still hold its values.
        ApplyChanges()

        ClearEntry()

        If lv.SelectedItems.Count > 0 Then
            Dim EmpId As Object = lv.SelectedItems(0).Tag
            ' A missing table or an item with no id leaves the panel disabled and the form blank.
            If Budget.EmployeeTable Is Nothing OrElse String.IsNullOrEmpty(EmpId) Then
                EntryPanel.Enabled = False
                Exit Sub
            End If

            Dim Row As DataRow = GetEmployeeRow(EmpId)
            If Row Is Nothing Then
                EntryPanel.Enabled = False
                CurrentEmpRow = Nothing
                Exit Sub
            End If

            CurrentEmpRow = Row
            txtName.Text = DBUtil.GetRowValue(Row, "Name", "")
            txtBasePay.Text = FormatCurrency(DBUtil.GetRowValue(Row, "BasePay", 0.0), 2)

            ' Decodes the Hourly code: 1 selects hourly, anything else selects salaried, and 2
            ' also ticks prorate.
            Dim h As Integer = DBUtil.GetRowValue(Row, "Hourly", 0)
            optHourly.Checked = (h = 1)
            optSalary.Checked = Not (h = 1)
            chkProrateSalary.Visible = optSalary.Checked
            chkProrateSalary.Checked = h = 2

            ' The supervisor list depends on which employee is shown, so it is rebuilt before its
            ' value is set.
            LoadSupervisors(EmpId, DBUtil.GetRowValue(Row, "SupervisorId", ""))
            cmbSupervisor.SelectedValue = DBUtil.GetRowValue(Row, "SupervisorId", "")
            LoadTitles()
            cmbTitle.SelectedItem = DBUtil.GetRowValue(Row, "Title", "")
            LoadStates()
            cmbState.SelectedItem = DBUtil.GetRowValue(Row, "State", "")

            ' An id with no matching job shows as blank, so a later ApplyChanges stores an empty
            ' PrimaryJob.
            Dim jid As String = DBUtil.GetRowValue(Row, "PrimaryJob", "")
            Dim job As Job = Nothing
            If Not String.IsNullOrEmpty(jid) Then job = Budget.Model.Jobs.Find(jid)
            If job Is Nothing Then
                txtPrimaryJob.Text = ""
                txtPrimaryJob.Tag = ""
            Else
                txtPrimaryJob.Text = job.FullName
                txtPrimaryJob.Tag = job.id
            End If

            EntryPanel.Enabled = True

            ToolbarManager.Tools("delete").SharedProps.Enabled = True
            ToolbarManager.Tools("copySettings").SharedProps.Enabled = True

            ' The tab's Tag holds the grid view mode passed to SetView.
            If EntryTabs.SelectedTab Is Nothing Then
                EntryTabs.SelectedTab = EntryTabs.Tabs("direct")
            End If

            EntryGrid.EmployeeId = CStr(EmpId)
            EntryGrid.SetView(CType(EntryTabs.SelectedTab.Tag, String), True)

            ' Refreshes the hours total for the newly shown employee and tab.
            RecalcLabor()
        End If
    End Sub

    Private Sub LoadSupervisors(EmpId As String, SuperId As String)

        '
        ' Remove emps superseded by me to avoid circular loops.
        '
        Dim List As New SortedDictionary(Of String, String)
        ' Every path runs from a top-level employee down to one employee. Paths containing EmpId
        ' end at that employee or someone below them, so skipping them keeps the employee and its
        ' subordinates out of the list and prevents a reporting loop. For example, if A has no
        ' supervisor, B reports to A and C reports to B, then for B only the path [A] remains, so
        ' A is the one candidate.
        Dim Paths = GetOrgPaths(Nothing)

        For Each Path In Paths
            If Not Path.Contains(EmpId) Then
                Dim r As DataRow = GetEmployeeRow(Path(Path.Count - 1))
                ' Keyed by name, so candidates are sorted by name; only the first employee with a
                ' given name is kept.
                If Not r Is Nothing AndAlso Not List.ContainsKey(r("Name")) Then
                    List.Add(r("Name"), r("EmployeeId"))
                End If
            End If
        Next

        Dim t As New DataTable()
        t.Columns.Add("EmployeeId", GetType(String))
        t.Columns.Add("Name", GetType(String))
        ' The leading blank row lets the user choose no supervisor, which matches the empty
        ' SupervisorId that marks a top-level employee.
        t.Rows.Add("", "")

        For Each kv In List
            t.Rows.Add(kv.Value, kv.Key)
        Next

        cmbSupervisor.DataSource = t
        cmbSupervisor.ValueMember = "EmployeeId"
        cmbSupervisor.DisplayMember = "Name"
    End Sub

    Private Sub LoadTitles()
        cmbTitle.Items.Clear()
        ' A blank first item allows an empty title.
        cmbTitle.Items.Add("")
        For Each Title In GetAllTitles()
            cmbTitle.Items.Add(Title)
        Next
    End Sub

    Private Sub LoadStates()
        cmbState.Items.Clear()
        cmbState.Items.Add("")
        ' A blank first item allows an empty state.
        cmbState.Items.AddRange(GetStates().ToArray)
    End Sub

    Private Function GetAllTitles() As List(Of String)
        ' Builds a sorted list of distinct non-empty titles from all employees.
        Dim All As New List(Of String)
        For Each Row In Budget.EmployeeTable.Rows
            Dim s As String = DBUtil.GetRowValue(Row, "Title", "")
            If Not String.IsNullOrEmpty(s) Then
                ' BinarySearch returns the complement of the insertion point when the value is
                ' missing, and Not turns it back. For example, -3 becomes index 2, which keeps the
                ' list sorted without a separate sort.
                Dim i As Integer = All.BinarySearch(s)
                If i < 0 Then
                    All.Insert(Not i, s)
                End If
            End If
        Next
        Return All
    End Function

    ''' <summary>
    ''' Return the reporting to paths for the organization.
    ''' either a depth-first treewalk or list of path lists to the root node.
    ''' </summary>
    ''' <param name="Path"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetOrgPaths(Optional Path As List(Of String) = Nothing) As List(Of List(Of String))
        ' Recursive walk that starts from employees whose SupervisorId is an empty string. For
        ' each employee under the last id in Path, it adds the path extended by that employee,
        ' then all deeper paths from there. The result is every root-to-employee path, in
        ' depth-first order.
        Dim l As New List(Of List(Of String))
        If Path Is Nothing Then Path = New List(Of String)
        Dim SupId As String = ""
        If Path.Count > 0 Then SupId = Path(Path.Count - 1)
        For Each r As DataRow In Budget.EmployeeTable.Select(String.Format("SupervisorId='{0}'", SupId))
            Dim id As String = DBUtil.GetRowValue(r, "EmployeeId", "")
            Dim flat As New List(Of String)
            flat.AddRange(Path)
            flat.Add(id)
            l.Add(flat)
            l.AddRange(GetOrgPaths(flat))
        Next
        Return l
    End Function


    Private Function GetEmployeeRow(ByVal id As String) As DataRow
        ' Returns the first row with a matching EmployeeId, or Nothing for an empty id, a missing
        ' table or no match.
        If Budget.EmployeeTable Is Nothing OrElse String.IsNullOrEmpty(id) Then Return Nothing
        Dim rows As DataRow() = Budget.EmployeeTable.Select(String.Format("EmployeeId='{0}'", id))
        If rows.Length > 0 Then
            Return rows(0)
        Else
            Return Nothing
        End If
    End Function


    ''' <summary>
    ''' Return a list of unique states in the tax rates list.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetStates() As List(Of String)
        ' Sorted, distinct, non-empty locations of state-level tax rates, using the same
        ' BinarySearch insertion as GetAllTitles.
        Dim l As New List(Of String)
        For Each tr In Budget.TaxRates
            If tr.Authority = TaxAuthorityEnum.State AndAlso Not String.IsNullOrEmpty(tr.Location) Then
                Dim i As Integer = l.BinarySearch(tr.Location)
                If i < 0 Then
                    l.Insert(Not i, tr.Location)
                End If
            End If
        Next
        Return l
    End Function

    Private Sub txtBasePay_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtBasePay.Validating
        ' Normalizes whatever was typed into currency text; -1 digits uses the regional default
        ' for decimals.
        txtBasePay.Text = FormatCurrency(StringUtil.ParseCurrency(txtBasePay.Text), -1)
    End Sub

    Private Sub ToolbarManager_ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles ToolbarManager.ToolClick
        If e.Tool.Key = "add" Then
            AddEmployee()
        ElseIf e.Tool.Key = "delete" Then
            ' Passes False, so deleting from the toolbar skips the confirmation branch.
            DeleteEmployee(False)
        ElseIf e.Tool.Key = "copySettings" Then
            CopyEmployeeSettings()
        ElseIf e.Tool.Key = "copyTransaction" Then
            CopyTransaction()
        End If
    End Sub

    ''' <summary>
    ''' Selects the first item whose Tag equals id, which raises the selection change and shows that
    ''' employee.
    ''' </summary>
    Private Sub SelectEmployee(ByVal id As String)
        For Each lvi As ListViewItem In lv.Items
            If lvi.Tag = id Then
                lvi.Selected = True
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Linear search by employee id stored in Tag; returns Nothing when the employee is not listed.
    ''' </summary>
    Private Function GetEmpListItem(id As String) As ListViewItem
        For Each lvi As ListViewItem In lv.Items
            If lvi.Tag = id Then
                Return lvi
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Add a new employee to the list.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub AddEmployee()
        ' Saves the current employee and clears the form before the new row becomes current.
        ApplyChanges()
        ClearEntry()

        '
        ' Get new hire increment
        '
        Dim MaxNum As Integer = 0
        ' Finds the highest existing "New Hire N", matching case-insensitively with any
        ' whitespace, so the new name continues the sequence. For example, "New Hire 3" and "new
        ' hire 7" produce "New Hire 8"; with none, the name is "New Hire 1".
        Dim re As New Regex("^new\s+hire\s+(\d+)", RegexOptions.IgnoreCase)
        For Each Row In Budget.EmployeeTable.Rows
            Dim RowName As String = DBUtil.GetRowValue(Row, "Name", "")
            Dim m As Match = re.Match(RowName)
            If m.Success Then
                Dim i As Integer = Integer.Parse(m.Groups(1).Value)
                If i > MaxNum Then
                    MaxNum = i
                End If
            End If
        Next
        MaxNum += 1

        Dim EmpId As String = StringUtil.NewId
        Dim Name As String = "New Hire " & MaxNum
        ' The values are positional: id, supervisor, name, title, state, base pay, hourly code,
        ' provisional. So they rely on EmployeeTable's column order, and PrimaryJob is left unset.
        Dim r As DataRow = Budget.EmployeeTable.Rows.Add(New Object() {EmpId, "", Name, "", Budget.DefaultState, 0, 0, 0})

        ' Saved to the database at once, so the new employee exists even if nothing is edited.
        SaveEmpRow(r)

        Dim Item As ListViewItem = lv.Items.Add(Name)
        Item.SubItems.Add("")
        Item.Tag = EmpId
        lv.Sort()
        ' Selecting after the sort raises the selection change, which shows and opens the new row
        ' for editing.
        Item.Selected = True
    End Sub


    ''' <summary>
    ''' Delete the current employee
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DeleteEmployee(Optional Prompt As Boolean = False)
        ' Works only on the employee currently shown in the form.
        If CurrentEmpRow Is Nothing Then Exit Sub

        Dim EmpId As String = DBUtil.GetRowValue(CurrentEmpRow, "EmployeeId", "")
        If String.IsNullOrEmpty(EmpId) Then Exit Sub

        If Prompt Then
            MessageBox.Show(Me, "Are you sure you want to delete this employee", "Delete Employee", MessageBoxButtons.YesNo)
        End If

        ' Entries and the employee row are deleted in one transaction, so a failure rolls both
        ' back. The in-memory removals also sit inside the try, before the commit.
        Dim trans As SQLiteTransaction = Budget.Connection.BeginTransaction
        Dim Item As ListViewItem = GetEmpListItem(EmpId)
        Try
            ' Entries are removed first, so none are left pointing at a deleted employee.
            Dim c1 As New SQLiteCommand("delete from Entries where EmployeeId=@EmployeeId;", Budget.Connection, trans)
            c1.Parameters.AddWithValue("EmployeeId", EmpId)
            c1.ExecuteNonQuery()

            Dim c2 As New SQLiteCommand("delete from Employees where EmployeeId=@EmployeeId;", Budget.Connection, trans)
            c2.Parameters.AddWithValue("EmployeeId", EmpId)
            c2.ExecuteNonQuery()

            Budget.EmployeeTable.Rows.Remove(CurrentEmpRow)
            ' Cleared before the list changes, so the selection events that follow reach
            ' ApplyChanges with nothing to save, instead of writing the deleted row back through
            ' InsertCommand.
            CurrentEmpRow = Nothing

            If Not Item Is Nothing Then
                ' The index is taken before removal, so the next item moves up into it and is
                ' selected. For example, deleting index 1 of 5 selects what was index 2.
                Dim i As Integer = Math.Min(Item.Index, lv.Items.Count - 1)
                lv.Items.Remove(Item)
                If i >= 0 AndAlso i < lv.Items.Count Then lv.Items(i).Selected = True
            End If
            trans.Commit()
        Catch ex As Exception
            trans.Rollback()
            ExceptionManager.ShowError(ex, "Error deleting employee")
        End Try
    End Sub

    Private Sub SaveEntries()

    End Sub


    Private Sub ShowEntries(ByVal EntryType As String)

    End Sub

    Private Sub ShowEntries_direct()

    End Sub

    ''' <summary>
    ''' Tab changes only reload the grid when an employee is open; the tab's Tag names the view
    ''' mode.
    ''' </summary>
    Private Sub EntryTabs_ActiveTabChanged(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTabControl.ActiveTabChangedEventArgs) Handles EntryTabs.ActiveTabChanged
        If Not CurrentEmpRow Is Nothing Then
            EntryGrid.SetView(CType(e.Tab.Tag, String), True)
            RecalcLabor()
        End If
    End Sub

    Private Sub EntryGrid_EntryDataChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EntryGrid.EntryDataChanged
        ' Only labor views affect the hours total, so other grid edits skip the recalculation.
        If EntryGrid.ViewMode.Contains("Labor") Then
            RecalcLabor()
        End If
    End Sub

    Private Sub RecalcLabor()
        ' Stays 0 when no employee is open, so the label then shows 0 in black, unless AnnualHours
        ' is negative.
        Dim TotalHours As Single = 0
        If Not CurrentEmpRow Is Nothing Then
            Dim EmpId As String = DBUtil.GetRowValue(CurrentEmpRow, "EmployeeId", "")
            If Not String.IsNullOrEmpty(EmpId) Then
                Dim hr As Single = 0
                ' In a labor view, the grid may hold unsaved quantities. So database hours are
                ' counted only for labor accounts the grid is not showing, and the grid's Quantity
                ' cells are added on top, avoiding double counting. For example, 1000 stored hours
                ' on an unshown account plus grid rows of 800 and 300 give 2100.
                Select Case EntryGrid.ViewMode
                    Case "EmployeeDirectLabor", _
                    "EmployeeIndirectLabor", _
                    "EmployeeUnallowableLabor"
                        LaborHoursCommand.Parameters("EmployeeId").Value = EmpId
                        Using r As SQLiteDataReader = LaborHoursCommand.ExecuteReader
                            Do While r.Read
                                If Not EntryGrid.AccountIds.Contains(r.GetString(0)) Then
                                    TotalHours += DBUtil.GetValue(Of Single)(r.GetValue(1), 0)
                                End If
                            Loop
                        End Using
                        For Each row As UltraGridRow In EntryGrid.Grid.Rows
                            ' Cells whose value does not parse as a number are skipped rather than
                            ' failing the total.
                            If Single.TryParse(row.Cells("Quantity").Value, hr) Then
                                TotalHours += hr
                            End If
                        Next
                    Case Else
                        ' Outside the labor views the grid holds no labor rows, so the stored sum
                        ' is used on its own.
                        TotalHoursCommand.Parameters("EmployeeId").Value = EmpId
                        TotalHours += DBUtil.GetScalar(TotalHoursCommand, hr)
                End Select
            End If
        End If

        lblTotalHours.Text = TotalHours

        ' Red flags an employee whose hours exceed the budget's annual hours; for example, 2100
        ' against 2000 turns red.
        If TotalHours > Budget.AnnualHours Then
            lblTotalHours.ForeColor = Color.Red
        Else
            lblTotalHours.ForeColor = Color.Black
        End If
    End Sub

    Private Sub CopyEmployeeSettings()
        ' Needs a saved employee with an id; ApplyChanges then makes sure the dialog reads
        ' committed values.
        If CurrentEmpRow Is Nothing OrElse String.IsNullOrEmpty(CurrentEmpRow("EmployeeId")) Then Exit Sub

        ApplyChanges()

        Using EmployeeDialog As New CopyEmployeeSettingsDialog
            EmployeeDialog.Budget = Budget
            EmployeeDialog.SourceEmpRow = CurrentEmpRow
            ' On OK, the budget's EmployeeTable is reset and the list rebuilt, and LoadEmployees
            ' keeps the previous selection by id.
            If EmployeeDialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                Budget.EmployeeTable = Nothing
                LoadEmployees()
            End If
        End Using
    End Sub

    Private Sub CopyTransaction()
        If CurrentEmpRow Is Nothing OrElse String.IsNullOrEmpty(CurrentEmpRow("EmployeeId")) Then Exit Sub

        ApplyChanges()

        ' Only an existing, non-new grid row can be copied, the same rule that enables the toolbar
        ' button.
        Dim row As DataRowView = EntryGrid.GetActiveEntryRow
        If Not row Is Nothing AndAlso Not row.Row Is Nothing AndAlso Not row.IsNew Then
            Using TransactionDialog As New CopyEmployeeTransactionDialog
                TransactionDialog.Budget = Budget
                TransactionDialog.SourceEmployeeRow = CurrentEmpRow
                TransactionDialog.SourceEntryRow = row.Row
                TransactionDialog.ShowDialog(Me)
            End Using
        End If
    End Sub

    Private Sub EntryGrid_GridRowActivated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EntryGrid.GridRowActivated
        Dim row As DataRowView = EntryGrid.GetActiveEntryRow
        ' Enables copying only when the active row is a saved entry, never for the grid's new-row
        ' placeholder.
        If row Is Nothing OrElse row.Row Is Nothing OrElse row.IsNew Then
            ToolbarManager.Tools("copyTransaction").SharedProps.Enabled = False
        Else
            ToolbarManager.Tools("copyTransaction").SharedProps.Enabled = True
        End If

    End Sub

    Private Sub EntryGrid_GridReset(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EntryGrid.GridReset
        ' After a grid reset no row is active, so copying is disabled until a row is activated
        ' again.
        ToolbarManager.Tools("copyTransaction").SharedProps.Enabled = False
    End Sub

    Private Sub optSalary_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optSalary.CheckedChanged
        CheckState()
    End Sub

    Private Sub optHourly_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optHourly.CheckedChanged
        CheckState()
    End Sub

    Private Sub CheckState()
        ' Prorating only applies to salaried pay, so the box is shown only while salary is chosen.
        chkProrateSalary.Visible = optSalary.Checked
    End Sub

    Private Sub cmdPickJob_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPickJob.Click
        Dim Dialog As New JobListDialog()
        Dialog.Model = Budget.Model
        Dialog.MultiSelect = False
        Dialog.StartPosition = FormStartPosition.CenterParent
        ' Preselects the current primary job, whose id lives in the Tag.
        If Not String.IsNullOrEmpty(txtPrimaryJob.Tag) Then
            Dialog.SelectedJobId = txtPrimaryJob.Tag
        End If
        Dim Result As DialogResult = Dialog.ShowDialog(Me)
        If Result = Windows.Forms.DialogResult.OK Then
            ' An OK with no job chosen clears the primary job; an id that no longer resolves to a
            ' job is cleared the same way.
            If String.IsNullOrEmpty(Dialog.SelectedJobId) Then
                txtPrimaryJob.Text = ""
                txtPrimaryJob.Tag = ""
            Else
                Dim job As Job = Budget.Model.Jobs.Find(Dialog.SelectedJobId)
                If job Is Nothing Then
                    txtPrimaryJob.Text = ""
                    txtPrimaryJob.Tag = ""
                Else
                    txtPrimaryJob.Text = job.FullName
                    txtPrimaryJob.Tag = job.id
                End If
            End If
        End If
    End Sub

    Private Sub txtPrimaryJob_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtPrimaryJob.Validating
        ' An empty box clears the job id. Otherwise the first job in the flattened list whose Name
        ' starts with the typed text, ignoring case, replaces the text with its FullName and sets
        ' the id.
        If String.IsNullOrEmpty(txtPrimaryJob.Text) Then
            txtPrimaryJob.Tag = ""
            Exit Sub
        Else
            For Each job As Job In Budget.Model.Jobs.Flatten
                If job.Name.StartsWith(txtPrimaryJob.Text, StringComparison.InvariantCultureIgnoreCase) Then
                    txtPrimaryJob.Text = job.FullName
                    txtPrimaryJob.Tag = job.id
                    Exit Sub
                End If
            Next
        End If
        ' With no match, validation is cancelled, so focus stays in the box until the text matches
        ' a job or is cleared.
        e.Cancel = True
    End Sub
End Class
