Imports System.IO
Imports System.Reflection
Imports System.Data.SQLite
Imports Infragistics.Win.UltraWinToolbars

''' <summary>
''' The budget module (jobs I1-I25): budgets beside the company copy, created, opened,
''' copied and deleted from LaunchBudget, edited in BudgetView's sub-views and reported on.
''' </summary>
Public Class BudgetTests
    Implements IDisposable

    Const Year2027Hours As Integer = 261 * 8

    Public Sub Dispose() Implements IDisposable.Dispose
        AppHost.Stop()
    End Sub

    Shared Function Ctl(Of T As Control)(Parent As Control, Name As String) As T
        Return DirectCast(Parent.Controls.Find(Name, True)(0), T)
    End Function

    Shared Function Field(Target As Object, Name As String) As Object
        Return Target.GetType.GetField(Name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Target)
    End Function

    Shared Function Acct(Number As String) As Account
        Return Services.Model.Accounts.Flatten.First(Function(A) A.AccountNumber = Number)
    End Function

    ''' <summary>
    ''' The sample company with the labor, payroll-tax and benefit accounts flagged and the pool
    ''' bases set, saved as the setup screens leave the model; then a budget for the year created.
    ''' </summary>
    Shared Function StartWithBudget(Optional Year As String = "2027") As BudgetView
        AppHost.Start()
        Acct("5010").ReportingCategory = ReportingCategoryFlags.DirectLabor
        Acct("6010").ReportingCategory = ReportingCategoryFlags.IndirectLabor
        Acct("6030").ReportingCategory = ReportingCategoryFlags.UnallowableLabor
        Acct("6020").ReportingCategory = ReportingCategoryFlags.PayrollTax
        Acct("6040").ReportingCategory = ReportingCategoryFlags.GroupBenefit
        Acct("5030").ReportingCategory = ReportingCategoryFlags.DirectMaterials
        For Each P As CostPool In Services.Model.CostPools
            P.AddBaseComponentFrom(Acct(If(P.PoolType = PoolTypeEnum.GA, "5000", "5010")))
        Next
        Services.Model.Save()
        Return Launch(Sub(D) Choose(D, "optNew", Year))
    End Function

    ''' <summary>
    ''' LaunchBudget with its dialog answered by Answer; the budget window it leaves open.
    ''' </summary>
    Shared Function Launch(Answer As Action(Of LaunchBudgetDialog)) As BudgetView
        AppHost.WithDialog(Of LaunchBudgetDialog)(Sub(D)
                                                      Answer(D)
                                                      If D.Visible Then D.Close()
                                                  End Sub, Sub() AppHost.Run("LaunchBudget"))
        Return AppHost.Main.MdiChildren.OfType(Of BudgetView).FirstOrDefault
    End Function

    Shared Sub Choose(D As LaunchBudgetDialog, [Option] As String, Optional Year As String = Nothing, Optional Item As String = Nothing)
        If Item IsNot Nothing Then Ctl(Of ListView)(D, "lvBudgets").Items.Cast(Of ListViewItem).First(Function(I) I.Text = Item).Selected = True
        Ctl(Of RadioButton)(D, [Option]).Checked = True
        If Year IsNot Nothing Then Ctl(Of TextBox)(D, "txtBudgetYear").Text = Year
        Ctl(Of Button)(D, "cmdOK").PerformClick()
    End Sub

    Shared Function Db() As String
        Return AppHost.CompanyFile & ".OBTELINBudget_2027.db"
    End Function

    Shared Function Scalar(Sql As String, ParamArray Args() As Object) As Object
        Using Cn As SQLiteConnection = DBUtil.OpenConnection(Db, True)
            Using Cmd As New SQLiteCommand(Sql, Cn)
                For I As Integer = 0 To Args.Length - 1
                    Cmd.Parameters.AddWithValue("p" & I, Args(I))
                Next
                Return DBUtil.GetScalar(Cmd, Nothing)
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Clicks a tool of a sub-view's toolbar as the mouse does.
    ''' </summary>
    Shared Sub ClickTool(View As Form, Key As String)
        Dim Manager As UltraToolbarsManager = Field(View, "_ToolbarManager")
        Manager.GetType.GetMethod("RaiseToolClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Manager, {Manager.Tools(Key)})
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' The form hosted in the budget window's tab with that key.
    ''' </summary>
    Shared Function TabForm(View As BudgetView, Key As String) As Form
        Dim Tabs As Object = Field(View, "_tbc").Tabs
        Return Tabs(Key).TabPage.Controls(0)
    End Function

    ''' <summary>
    ''' Opens a report from the budget start page and returns its first worksheet's cells by row.
    ''' </summary>
    Shared Function Report(View As BudgetView, Name As String) As BudgetReportView
        AppHost.Run("view:OpenReport?Name=" & Name)
        Return TabForm(View, Name)
    End Function

    ''' <summary>
    ''' The first report row holding all the labels; labels before a "&gt;" find a row above it.
    ''' </summary>
    Shared Function Row(Rv As BudgetReportView, ParamArray Labels() As String) As Object()
        Dim Ws As SpreadsheetGear.IWorksheet = Rv.Builder.Workbook.Worksheets(0)
        Dim U As SpreadsheetGear.IRange = Ws.UsedRange
        Dim Wanted As New List(Of String)
        Dim Rest As New Queue(Of String)(Labels)
        For R As Integer = 0 To U.Row + U.RowCount
            If Wanted.Count = 0 Then
                Do While Rest.Count > 0 AndAlso Rest.Peek <> ">"
                    Wanted.Add(Rest.Dequeue)
                Loop
                If Rest.Count > 0 Then Rest.Dequeue()
            End If
            Dim Cells As Object() = Enumerable.Range(0, U.Column + U.ColumnCount + 1).Select(Function(C) Ws.Cells(R, C).Value).ToArray
            Dim Texts As String() = Cells.Select(Function(V) If(V Is Nothing, "", CStr(V).Trim)).ToArray
            If Wanted.All(Function(L) Texts.Contains(L)) Then
                If Rest.Count = 0 Then Return Cells
                Wanted.Clear()
            End If
        Next
        Throw New Xunit.Sdk.XunitException("No row " & String.Join(", ", Labels) & " in " & Rv.Builder.ReportName)
    End Function

    <Fact>
    Public Sub CreatesABudgetWithBasePeriodPayFromTheSampleCompany()
        Dim View As BudgetView = StartWithBudget()
        Assert.Equal("", String.Join(vbLf, AppHost.Errors))
        Assert.Equal("Budget for 2027", View.Text)
        Assert.True(File.Exists(Db))
        ' Tom Lee: 2026 paychecks at 70.00 an hour (840.00 for 12 h direct, 10,360.00 for 148 h
        ' indirect), scaled to the 261 working days of 2027; his title is the service item he bills.
        Assert.Equal(70.0 * Year2027Hours, CDbl(Scalar("select BasePay from Employees where Name='Tom Lee'")))
        Assert.Equal("Program Manager", Scalar("select Title from Employees where Name='Tom Lee'"))
        ' His 12 h a month Jan-Nov 2026: 8 months on N00024-25-C-4101 (96 h), 3 on its Option 1.
        Assert.Equal(96.0, CDbl(Scalar("select Quantity from Entries e join Jobs j on e.JobId=j.JobId where e.EmployeeId='80000204-1735689600' and j.Name='N00024-25-C-4101'")))
        ' Inactive Old Timer gets no row; no employee is budgeted above the year's hours.
        Assert.Equal(4L, Scalar("select count(*) from Employees"))
        Assert.Equal(0L, Scalar("select count(*) from (select sum(Quantity) h from Entries where Unit=1 group by EmployeeId) where h > @p0", Year2027Hours))
        ' Base data: 2026 rent, 11 postings of 5,200.00.
        Assert.Equal(57200.0, CDbl(Scalar("select Value from BaseData where DataKey=@p0", Acct("6510").id)))
    End Sub

    <Fact>
    Public Sub OpensCopiesAndDeletesBudgetsAndChecksTheYear()
        StartWithBudget().Close()
        Dim Enabled As New List(Of Boolean)
        Dim View As BudgetView = Launch(Sub(D)
                                            Ctl(Of RadioButton)(D, "optNew").Checked = True
                                            For Each Y In {"1899", "3001", "20x7", "2028"}
                                                Ctl(Of TextBox)(D, "txtBudgetYear").Text = Y
                                                Enabled.Add(Ctl(Of Button)(D, "cmdOK").Enabled)
                                            Next
                                            Choose(D, "optCopy", Item:="Budget for 2027")
                                        End Sub)
        Assert.Equal({False, False, False, True}, Enabled.ToArray)
        Dim CopyFile As String = AppHost.CompanyFile & ".OBTELINBudget_2027 - Copy.db"
        Assert.Equal("Budget for 2027 - Copy", View.Text)
        Assert.Equal(CopyFile, View.BudgetFile)
        View.Close()
        View = Launch(Sub(D) Choose(D, "optCopy", Item:="Budget for 2027"))
        Assert.Equal("Budget for 2027 - Copy (2)", View.Text)
        View.Close()
        Dim Listed As New List(Of String)
        Dim Prompts As Integer = 0
        View = Launch(Sub(D)
                          AppHost.WithDialog(Of Form)(Sub(M)
                                                          If M.Text <> "Delete Budget" Then Return
                                                          Prompts += 1
                                                          M.DialogResult = DialogResult.Yes
                                                      End Sub, Sub() Choose(D, "optDelete", Item:="Budget for 2027 - Copy (2)"))
                          Listed.AddRange(Ctl(Of ListView)(D, "lvBudgets").Items.Cast(Of ListViewItem).Select(Function(I) I.Text))
                          Choose(D, "optExisting", Item:="Budget for 2027")
                      End Sub)
        Assert.Equal(1, Prompts)
        Assert.False(File.Exists(AppHost.CompanyFile & ".OBTELINBudget_2027 - Copy (2).db"))
        Assert.Equal({"Budget for 2027", "Budget for 2027 - Copy"}, Listed.OrderBy(Function(N) N).ToArray)
        Assert.Equal(Db, View.BudgetFile)
        Assert.Equal("Budget for 2027", View.Budget.Name)
        Assert.Empty(AppHost.Errors)
    End Sub

    Shared Function Node(Nodes As TreeNodeCollection, Text As String) As TreeNode
        For Each N As TreeNode In Nodes
            If N.Text = Text Then Return N
            N.Expand()
            Dim Found As TreeNode = Node(N.Nodes, Text)
            If Found IsNot Nothing Then Return Found
        Next
        Return Nothing
    End Function

    <Fact>
    Public Sub SubViewEditsAreSavedAndKeptWhenTheBudgetIsReopened()
        Dim View As BudgetView = StartWithBudget()
        ' I9: a new hire on a salary (Personnel applies when another tab is chosen).
        AppHost.Run("view:OpenView?Name=Personnel")
        Dim Emp As Form = TabForm(View, "Personnel")
        ' Tom Lee's total hours count his direct labor from the rows the entry grid shows, a
        ' quarter hour on each entry too.
        DBUtil.ExecNonQuery(View.Budget.Connection, "update Entries set Quantity=Quantity+0.25 where EmployeeId='80000204-1735689600' and Unit=1")
        Ctl(Of ListView)(Emp, "lv").Items.Cast(Of ListViewItem).First(Function(I) I.Text = "Tom Lee").Selected = True
        Application.DoEvents()
        Assert.Equal(CDbl(Scalar("select sum(Quantity) from Entries where EmployeeId='80000204-1735689600' and Unit=1")), CDbl(Ctl(Of Label)(Emp, "lblTotalHours").Text))
        ClickTool(Emp, "add")
        Ctl(Of TextBox)(Emp, "txtBasePay").Text = "52,000.00"
        ' I8: federal FICA at 6.2% on the payroll-tax account.
        AppHost.Run("view:OpenView?Name=TaxRates")
        View.Budget.TaxRates.Add(New TaxRate With {.id = StringUtil.NewId, .AccountId = Acct("6020").id, .Authority = TaxAuthorityEnum.Federal, .Name = "FICA", .Rate = 0.062})
        ' I12: a fee, the billing method and a materials entry for N00024-25-C-4101.
        AppHost.Run("view:OpenView?Name=Contracts")
        Dim Con As Form = TabForm(View, "Contracts")
        Dim Tree As TreeView = Ctl(Of TreeView)(Con, "tv")
        Tree.SelectedNode = Node(Tree.Nodes, "N00024-25-C-4101")
        Ctl(Of TextBox)(Con, "txtFee").Text = "7%"
        Ctl(Of RadioButton)(Con, "optCostPlus").Checked = True
        Dim Tabs As Infragistics.Win.UltraWinTabControl.UltraTabControl = Field(Con, "_EntryTabs")
        Tabs.SelectedTab = Tabs.Tabs("materials")
        Dim Grid As BudgetEntryGrid = Field(Con, "_EntryGrid")
        Dim Dgv As DataGridView = DirectCast(Field(Grid, "_Grid"), Control).Controls.OfType(Of DataGridView).First
        ' The empty grid's blank row entered and left for the blank row below it goes, and the user
        ' is in the new one.
        ClickCell(Dgv, "Description", 0)
        ClickCell(Dgv, "Rate", 1)
        Assert.Equal({2, 0}, {Dgv.Rows.Count, Dgv.CurrentCellAddress.Y})
        Dgv.EditingControl.Text = "1000"
        ClickCell(Dgv, "Description", 0)
        Dgv.EditingControl.Text = "Test kits"
        ' I13: rent budgeted as a fixed amount; I14: a proposed contract.
        AppHost.Run("view:OpenView?Name=Accounts")
        Dim Accts As Form = TabForm(View, "Accounts")
        Dim AcctTree As TreeView = Ctl(Of TreeView)(Accts, "tvAccounts")
        AcctTree.SelectedNode = Node(AcctTree.Nodes, "6510 · Rent")
        Ctl(Of RadioButton)(Accts, "optBMFixed").PerformClick()
        AppHost.Run("view:OpenView?Name=Proposals")
        ClickTool(TabForm(View, "Proposals"), "add")
        ' I5: closing the window applies every open sub-view.
        View.Close()
        Assert.Empty(AppHost.Errors)
        View = Launch(Sub(D) Choose(D, "optExisting", Item:="Budget for 2027"))
        Assert.Equal(52000.0, CDbl(Scalar("select BasePay from Employees where Name='New Hire 1'")))
        Assert.Equal(0.062, CDbl(Scalar("select Rate from TaxRates where Name='FICA' and AccountId=@p0", Acct("6020").id)))
        Dim C4101 As String = Services.Model.Jobs.Flatten.First(Function(J) J.Name = "N00024-25-C-4101").id
        Assert.Equal(0.07, CDbl(Scalar("select Fee from Jobs where JobId=@p0", C4101)), 6)
        Assert.Equal(CLng(ContractBillingMethodEnum.CostPlus), Scalar("select BillingMethod from Jobs where JobId=@p0", C4101))
        Assert.Equal(1000.0, CDbl(Scalar("select Quantity * Rate from Entries where JobId=@p0 and AccountId=@p1", C4101, Acct("5030").id)))
        Assert.Equal(CLng(BudgetingMethodEnum.FixedAmount), Scalar("select BudgetingMethod from Accounts where AccountId=@p0", Acct("6510").id))
        Assert.Equal(1L, Scalar("select count(*) from Jobs where Name='Proposal 1' and IsProvisional=1"))
        Assert.NotNull(View)
        Assert.Contains(View.Budget.Model.Jobs.Cast(Of Job), Function(J) J.Name = "Proposal 1")
        Assert.Empty(AppHost.Errors)
    End Sub

    ''' <summary>
    ''' Clicks a cell of a grid as the mouse does, the grid scrolled back to its first column when
    ''' that cell is out of sight.
    ''' </summary>
    Shared Sub ClickCell(Dgv As DataGridView, Col As String, RowIndex As Integer)
        Dim Index As Integer = Dgv.Columns(Col).Index
        If Dgv.GetCellDisplayRectangle(Index, RowIndex, False).Width = 0 Then
            Dim Bar As HScrollBar = Dgv.Controls.OfType(Of HScrollBar).First
            Bar.Value = 0
            GetType(DataGridView).GetMethod("OnHScrollBarScroll", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Dgv, {Bar, New ScrollEventArgs(ScrollEventType.ThumbPosition, 0)})
        End If
        Dim Rect As Rectangle = Dgv.GetCellDisplayRectangle(Index, RowIndex, False)
        Dim Click As New MouseEventArgs(MouseButtons.Left, 1, Rect.X + Rect.Width \ 2, Rect.Y + Rect.Height \ 2, 0)
        For Each Name In {"OnMouseDown", "OnMouseUp"}
            GetType(DataGridView).GetMethod(Name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Dgv, {Click})
        Next
        Application.DoEvents()
    End Sub

    <Fact>
    Public Sub HoursInANewPersonnelRowAreBudgetedAsHours()
        Dim View As BudgetView = StartWithBudget()
        ' I9: Bob Jones's direct labor grid. A click into its blank last row and away adds nothing;
        ' hours, then a contract, then a description typed into that row make one entry, and a second
        ' row typed straight after makes another. The budget is closed and opened again.
        AppHost.Run("view:OpenView?Name=Personnel")
        Dim Emp As Form = TabForm(View, "Personnel")
        Ctl(Of ListView)(Emp, "lv").Items.Cast(Of ListViewItem).First(Function(I) I.Text = "Bob Jones").Selected = True
        Application.DoEvents()
        Dim Grid As BudgetEntryGrid = Field(Emp, "_EntryGrid")
        Dim Dgv As DataGridView = DirectCast(Field(Grid, "_Grid"), Control).Controls.OfType(Of DataGridView).First
        Dim Entries As Func(Of BudgetEntryGrid, String()) = Function(G) G.EntryTable.Select().Select(Function(R) $"{CDbl(R("Quantity"))} {R("JobId")} {R("Description")}").OrderBy(Function(S) S).ToArray
        Dim Expected As New List(Of String)(Entries(Grid))
        Dim Blank As Integer = Dgv.Rows.Count - 1
        ClickCell(Dgv, "Description", Blank)
        ClickCell(Dgv, "Quantity", 0)
        Assert.Equal(Blank + 1, Dgv.Rows.Count)
        For Each Typed In {({"400", "N00024-25-C-4101", "Design"}), ({"120", "W912DY-25-F-0012", "Survey"})}
            Blank = Dgv.Rows.Count - 1
            ClickCell(Dgv, "Quantity", Blank)
            Dgv.EditingControl.Text = Typed(0)
            ClickCell(Dgv, "JobId", Blank)
            Dim Combo As ComboBox = Dgv.Controls.OfType(Of ComboBox).First
            Combo.SelectedItem = Combo.Items.Cast(Of Infragistics.Win.ValueListItem).First(Function(I) I.DisplayText = Typed(1))
            GetType(ComboBox).GetMethod("OnSelectionChangeCommitted", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Combo, {EventArgs.Empty})
            Application.DoEvents()
            ClickCell(Dgv, "Description", Blank)
            Dgv.EditingControl.Text = Typed(2)
            ClickCell(Dgv, "Quantity", 0)
            ' Each commit leaves the entries and one blank row.
            Assert.Equal(Blank + 2, Dgv.Rows.Count)
            Expected.Add($"{CDbl(Typed(0))} {Services.Model.Jobs.Flatten.First(Function(J) J.Name = Typed(1)).id} {Typed(2)}")
        Next
        View.Close()
        View = Launch(Sub(D) Choose(D, "optExisting", Item:="Budget for 2027"))
        ' I20 counts hours entries only; I21 shows the same hours and amount. Bob Jones's 2026
        ' rate of 46.00 an hour, scaled to 2027, over 2,080 hours.
        Dim BobRate As Double = 46.0 * Year2027Hours / 2080
        For Each Name In {"LaborDistribution", "BudgetEmployeeExpense"}
            Dim Cells As Object() = Row(Report(View, Name), "Bob Jones", ">", "5010 · Direct Labor", "N00024-25-C-4101")
            Assert.Equal(400.0, Cells.OfType(Of Double).First)
            Assert.Equal(400 * BobRate, Amount(Cells), 6)
        Next
        ' Both new entries and every earlier one, with their hours.
        AppHost.Run("view:OpenView?Name=Personnel")
        Emp = TabForm(View, "Personnel")
        Ctl(Of ListView)(Emp, "lv").Items.Cast(Of ListViewItem).First(Function(I) I.Text = "Bob Jones").Selected = True
        Application.DoEvents()
        Assert.Equal(Expected.OrderBy(Function(S) S), Entries(Field(Emp, "_EntryGrid")))
        Assert.Empty(AppHost.Errors)
    End Sub

    ''' <summary>
    ''' The amount in a report row's last filled cell (or the given column).
    ''' </summary>
    Shared Function Amount(Cells As Object(), Optional Col As Integer = -1) As Double
        If Col < 0 Then Return CDbl(Cells.Last(Function(V) V IsNot Nothing AndAlso TypeOf V Is Double))
        Return CDbl(Cells(Col))
    End Function

    <Fact>
    Public Sub BudgetReportsShowFiguresFromTheBudgetAndTheCompany()
        Dim View As BudgetView = StartWithBudget()
        Dim TomRate As Double = 70.0 * Year2027Hours / 2080
        ' I16: overhead pool escalated from 2026 (rent 11 x 5,200.00, utilities, depreciation).
        Dim Rates As BudgetReportView = Report(View, "IndirectRates")
        Assert.Equal("Provisional Rate Calculation", Rates.Builder.ReportName)
        Assert.Equal(57200.0, Amount(Row(Rates, "6510 · Rent")))
        Assert.Equal(64702.0, Amount(Row(Rates, "Total 6500 · Overhead")))
        Dim DirectLabor As Double = Row(Rates, "Total Base Components").OfType(Of Double).First
        Dim FringeRate As Double = Row(Rates, "Labor and Fringe Rate").OfType(Of Double).First
        ' I20, I21: Tom Lee's 96 budgeted hours on N00024-25-C-4101 at his salary over 2,080 hours.
        Assert.Equal(96 * TomRate, Amount(Row(Report(View, "LaborDistribution"), "Tom Lee", ">", "5010 · Direct Labor", "N00024-25-C-4101")), 6)
        Assert.Equal(96 * TomRate, Amount(Row(Report(View, "BudgetEmployeeExpense"), "Tom Lee", ">", "5010 · Direct Labor", "N00024-25-C-4101")), 6)
        ' I17: every contract's budgeted direct labor adds up to the rate base.
        Assert.Equal(DirectLabor, Amount(Row(Report(View, "ContractCosts"), "5010 · Direct Labor")), 6)
        ' I24: the burden rates by pool are the provisional rates; each job title of the direct
        ' labor account gets its base rate and the burden of each pool on it.
        Dim Titles As BudgetReportView = Report(View, "HourlyCostByJobTitle")
        Assert.Equal(FringeRate, Row(Titles, "Job Title", "per hour").OfType(Of Double).First, 6)
        Dim Manager As Double() = Row(Titles, "Program Manager").OfType(Of Double).ToArray
        Assert.Equal(TomRate, Manager(0), 6)
        Assert.Equal(TomRate * FringeRate, Manager(1), 6)
        ' I22 with its dates: 2026 actual rent from the company against the budget.
        Dim Summary As BudgetReportView = Report(View, "BudgetAccountSummary")
        Summary.Builder.DateRange = New DateRange(#1/1/2026#, #12/31/2026#)
        AppHost.Run("view:RefreshReport")
        Assert.Equal({57200.0, 57200.0}, Row(Summary, "6510 · Rent").OfType(Of Double).Take(2).ToArray)
        ' I23 for one account; I18 and I19 for one contract.
        Dim Detail As BudgetReportView = Report(View, "BudgetAccountDetail")
        Detail.Builder.SelectedAccount = Acct("6500")
        AppHost.Run("view:RefreshReport")
        Assert.Equal(57200.0, Row(Detail, "6510 · Rent").OfType(Of Double).First)
        Dim Navy As Job = Services.Model.Jobs.Flatten.First(Function(J) J.Name = "N00024-25-C-4101")
        For Each Name In {"BudgetJobSummary", "BudgetJobToActual"}
            Dim Rv As BudgetReportView = Report(View, Name)
            Rv.Builder.SelectedJob = View.Budget.Model.Jobs.Find(Navy.id)
            AppHost.Run("view:RefreshReport")
            Assert.Equal("N00024-25-C-4101", CStr(Rv.Builder.Workbook.Worksheets(0).Cells(3, 1).Value))
        Next
        ' I18: each indirect pool at the rate the budget computes, on the job's budgeted labor.
        Dim JobSummary As BudgetReportView = TabForm(View, "BudgetJobSummary")
        Dim JobFringe As Double() = Row(JobSummary, "Labor and Fringe").OfType(Of Double).ToArray
        Assert.Equal(FringeRate, JobFringe(0), 6)
        Assert.Equal(FringeRate * Amount(Row(JobSummary, "Total Direct Labor")), JobFringe(1), 2)
        ' I25: export, view mode, freeze panes and refresh go to the selected report tab.
        Dim Xlsx As String = StockDialogs.TempFile("job.xlsx")
        StockDialogs.WithStockDialogs(Xlsx, Sub() AppHost.Run("view:ExportToExcel"))
        Assert.Equal("N00024-25-C-4101", CStr(SpreadsheetGear.Factory.GetWorkbookSet().Workbooks.Open(Xlsx).Worksheets(0).Cells(3, 1).Value))
        AppHost.Run("view:SetViewMode?Mode=Worksheet")
        Assert.Equal(ViewModeEnum.Worksheet, CType(TabForm(View, "BudgetJobToActual"), BudgetReportView).ViewMode)
        AppHost.Run("view:SetViewMode?Mode=Report")
        Assert.Equal(ViewModeEnum.Report, CType(TabForm(View, "BudgetJobToActual"), BudgetReportView).ViewMode)
        Assert.Empty(AppHost.Errors)
    End Sub

    <Fact>
    Public Sub BudgetVersusActualListsTheCompanysLaborHoursForTheJob()
        ' I19 on a 2026 budget to 06/30/2026: the paychecks' hours on N00024-25-C-4101 beside the budget.
        Dim View As BudgetView = StartWithBudget("2026")
        Dim Rv As BudgetReportView = Report(View, "BudgetJobToActual")
        Rv.Builder.SelectedJob = View.Budget.Model.Jobs.Flatten.First(Function(J) J.Name = "N00024-25-C-4101")
        Rv.Builder.EndDate = #6/30/2026#
        AppHost.Run("view:RefreshReport")
        ' Actual hours: Jane Smith 120 h a month, Tom Lee 12 h, January to June.
        Assert.Equal(720.0, Amount(Row(Rv, "Jane Smith"), 6))
        Assert.Equal(72.0, Amount(Row(Rv, "Tom Lee"), 6))
        Assert.Empty(AppHost.Errors)
    End Sub

    Shared Sub Validate(Box As Control)
        GetType(Control).GetMethod("OnValidating", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Box, {New ComponentModel.CancelEventArgs})
    End Sub

    <Fact>
    Public Sub SettingsChecksCopiesBetweenEmployeesAndTheOrgChart()
        Dim View As BudgetView = StartWithBudget()
        ' I6: the start page's links are the budget's commands.
        Dim Links As String() = TabForm(View, "Start").Controls.Find("FlowPanel1", True)(0).Controls.OfType(Of ImageLink).Select(Function(L) L.Command).ToArray
        Assert.Equal({"view:OpenView?Name=Settings", "view:OpenView?Name=TaxRates", "view:OpenView?Name=Personnel", "view:OpenView?Name=Contracts", "view:OpenView?Name=Accounts", "view:OpenView?Name=Proposals"}, Links)
        ' I7: an escalation beyond 500% and a year outside 1900-3000 are replaced, then saved.
        AppHost.Run("view:OpenView?Name=Settings")
        Dim Setup As Form = TabForm(View, "Settings")
        Dim Escalation As TextBox = Ctl(Of TextBox)(Setup, "txtDefaultEscalation")
        Escalation.Text = "600"
        Validate(Escalation)
        Assert.Equal("0", Escalation.Text)
        Escalation.Text = "3"
        Validate(Escalation)
        Dim Year As TextBox = Ctl(Of TextBox)(Setup, "txtYear")
        Year.Text = "1850"
        Validate(Year)
        Assert.Equal(CStr(Today.Year + 1), Year.Text)
        ' Escalated accounts at the old default follow the new one; a rate the user set stays.
        View.Budget.EnsureEscalation(Acct("6510").id)
        View.Budget.EnsureEscalation(Acct("6520").id)
        Using Cmd As New SQLiteCommand("update Entries set Rate=0.005 where Unit=5 and AccountId=@p0", View.Budget.Connection)
            Cmd.Parameters.AddWithValue("p0", Acct("6520").id)
            Cmd.ExecuteNonQuery()
        End Using
        ' I9, I10: Jane reports to Tom; her title, pay and supervisor go to Bob.
        AppHost.Run("view:OpenView?Name=Personnel")
        Dim Emp As Form = TabForm(View, "Personnel")
        Assert.Equal("3", Scalar("select Value from Settings where Name='DefaultEscalation'"))
        Assert.Equal({0.03, 0.005}, {"6510", "6520"}.Select(Function(N) CDbl(Scalar("select Rate from Entries where Unit=5 and AccountId=@p0", Acct(N).id))))
        Dim List As ListView = Ctl(Of ListView)(Emp, "lv")
        List.Items.Cast(Of ListViewItem).First(Function(I) I.Text = "Jane Smith").Selected = True
        Ctl(Of ComboBox)(Emp, "cmbSupervisor").SelectedValue = "80000204-1735689600"
        Dim OkEnabled As New List(Of Boolean)
        AppHost.WithDialog(Of CopyEmployeeSettingsDialog)(Sub(D)
                                                              OkEnabled.Add(Ctl(Of Button)(D, "cmdOK").Enabled)
                                                              Ctl(Of CheckBox)(D, "chkTitle").Checked = True
                                                              Ctl(Of CheckBox)(D, "chkPayRate").Checked = True
                                                              Ctl(Of CheckBox)(D, "chkSupervisor").Checked = True
                                                              OkEnabled.Add(Ctl(Of Button)(D, "cmdOK").Enabled)
                                                              For Each I As ListViewItem In Ctl(Of ListView)(D, "lv").Items
                                                                  I.Checked = (I.Text = "Bob Jones" OrElse I.Text = "Tom Lee")
                                                              Next
                                                              OkEnabled.Add(Ctl(Of Button)(D, "cmdOK").Enabled)
                                                              Ctl(Of Button)(D, "cmdOK").PerformClick()
                                                          End Sub, Sub() ClickTool(Emp, "copySettings"))
        Assert.Equal({False, False, True}, OkEnabled.ToArray)
        Assert.Equal("Senior Engineer", Scalar("select Title from Employees where Name='Bob Jones'"))
        Assert.Equal(62.0 * Year2027Hours, CDbl(Scalar("select BasePay from Employees where Name='Bob Jones'")))
        Assert.Equal("80000204-1735689600", Scalar("select SupervisorId from Employees where Name='Bob Jones'"))
        ' Tom, Jane's supervisor, was unticked.
        Assert.Equal("Program Manager", Scalar("select Title from Employees where Name='Tom Lee'"))
        ' I11: Jane's N00024-25-C-4101 hours copied to Maria.
        List.Items.Cast(Of ListViewItem).First(Function(I) I.Text = "Jane Smith").Selected = True
        Dim Entries As BudgetEntryGrid = Field(Emp, "_EntryGrid")
        Dim Source As DataRow = Entries.EntryTable.Select("JobId='80000102-1735689600'")(0)
        Dim Hours As Double = CDbl(Source("Quantity"))
        Using Copy As New CopyEmployeeTransactionDialog With {.Budget = View.Budget, .SourceEmployeeRow = View.Budget.EmployeeTable.Select("Name='Jane Smith'")(0), .SourceEntryRow = Source}
            AppHost.WithDialog(Of CopyEmployeeTransactionDialog)(Sub(D)
                                                                     Ctl(Of ListView)(D, "lv").Items.Cast(Of ListViewItem).First(Function(I) I.Text = "Maria Garcia").Checked = True
                                                                     Ctl(Of Button)(D, "cmdOK").PerformClick()
                                                                 End Sub, Sub() Copy.ShowDialog(Emp))
        End Using
        Assert.Equal(Hours, CDbl(Scalar("select Quantity from Entries where EmployeeId='80000203-1735689600' and JobId='80000102-1735689600'")))
        ' I13: 6520's escalation of 0.5% entered and left unchanged stays 0.5%, and a save that the
        ' database refuses is shown.
        AppHost.Run("view:OpenView?Name=Accounts")
        Dim Accts As Form = TabForm(View, "Accounts")
        Dim AcctTree As TreeView = Ctl(Of TreeView)(Accts, "tvAccounts")
        AcctTree.SelectedNode = Node(AcctTree.Nodes, "6520 · Utilities")
        Ctl(Of RadioButton)(Accts, "optBMEscalation").PerformClick()
        Dim Grid As BudgetEntryGrid = Field(Accts, "_EntryGrid")
        Dim Dgv As DataGridView = DirectCast(Field(Grid, "_Grid"), Control).Controls.OfType(Of DataGridView).First
        ClickCell(Dgv, "Rate", 0)
        ClickCell(Dgv, "Description", 0)
        Assert.Equal(0.005, CDbl(Grid.EntryTable.Rows(0)("Rate")))
        ClickCell(Dgv, "Rate", 0)
        Dgv.EditingControl.Text = "4"
        ClickCell(Dgv, "Description", 0)
        ' The grid gives up its row when the tree takes the focus.
        CType(Field(Grid, "_Grid"), Infragistics.Win.UltraWinGrid.UltraGrid).UpdateData()
        DBUtil.ExecNonQuery(View.Budget.Connection, "create temp trigger Refuse before update on Entries begin select raise(abort, 'refused'); end")
        AcctTree.SelectedNode = Node(AcctTree.Nodes, "6510 · Rent")
        DBUtil.ExecNonQuery(View.Budget.Connection, "drop trigger Refuse")
        Assert.Equal({"Error saving budget entries"}, AppHost.Errors.Select(Function(E) E.Split(vbLf)(0)).Distinct)
        Assert.Equal(0.005, CDbl(Scalar("select Rate from Entries where Unit=5 and AccountId=@p0", Acct("6520").id)))
        AppHost.Errors.Clear()
        ' I15: the org chart is drawn, zoomed to 50% and redrawn with page lines.
        AppHost.Run("view:OpenView?Name=OrgChart")
        Dim Chart As Form = TabForm(View, "OrgChart")
        Assert.NotNull(CType(Field(Chart, "_pic"), PictureBox).Image)
        Dim Zoom As TrackBar = Field(Chart, "_sZoom")
        Zoom.Value = 50
        Chart.GetType.GetMethod("sZoom_Scroll", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Chart, {Zoom, EventArgs.Empty})
        Dim Tools As UltraToolbarsManager = Field(Chart, "_ToolbarManager")
        Assert.Equal("50%", Tools.Tools("slider").SharedProps.Caption)
        ClickTool(Chart, "pages")
        Assert.Empty(AppHost.Errors)
    End Sub
End Class
