Imports System.IO
Imports SpreadsheetGear

''' <summary>
''' The reports F1 to F12 and the report window's operations F13 to F18, each started with its
''' command on the sample company. Expected figures are worked by hand from the Posting lines of
''' stubs/QuickBooks/QBStubCompany.xml for January to November 2026 (for example direct labor
''' 213,400.00; the Labor and Fringe pool 221,092.96 = 160,336 + 28,812.96 + 920 + 29,040 + 1,984).
''' </summary>
Public Class ReportTests
    Implements IDisposable

    ''' <summary>
    ''' Fringe rate as the reports compute it: the Labor and Fringe pool over the direct labor base,
    ''' 221,092.96 / 213,400 ≈ 1.03605, so each direct labor dollar carries about 1.036 of fringe.
    ''' </summary>
    Const FringeRate As Double = 221092.96 / 213400
    ''' <summary>
    ''' Overhead pool over the same direct labor base, 64,702 / 213,400 ≈ 0.30320; the overhead pool
    ''' takes account 5010 as its base in SetUpModel too.
    ''' </summary>
    Const OverheadRate As Double = 64702.0 / 213400
    ''' <summary>
    ''' G&amp;A pool over total direct costs, 20,600 / 324,815 ≈ 0.06342; its base is account 5000,
    ''' the same 324,815 that F2 shows as Total Direct Costs.
    ''' </summary>
    Const GARate As Double = 20600.0 / 324815

    ''' <summary>
    ''' Each test starts the host afresh and reapplies the setup, so one test's changes to flags,
    ''' pools or dates never reach the next.
    ''' </summary>
    Public Sub New()
        AppHost.Start()
        SetUpModel()
    End Sub

    ''' <summary>
    ''' Stopping the host after each test lets the next constructor start from the unmodified
    ''' company file.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        AppHost.Stop()
    End Sub

    ''' <summary>
    ''' Matches the colon-separated full name exactly; First throws when no job has that name, so a
    ''' mistyped name fails the test at once.
    ''' </summary>
    Friend Shared Function Job(FullName As String) As Job
        Return Services.Model.Jobs.Flatten.First(Function(J) J.FullName = FullName)
    End Function

    ''' <summary>
    ''' The trailing space in the match keeps a number such as 5010 from also matching a longer
    ''' account number that starts with the same digits.
    ''' </summary>
    Friend Shared Function Acct(Number As String) As Account
        Return Services.Model.Accounts.Flatten.First(Function(A) A.Name.StartsWith(Number & " "))
    End Function

    ''' <summary>
    ''' The setup the reports rest on, as the Setup screens leave it: labor accounts flagged, pool
    ''' bases, two contracts' data; January to November 2026 as the report dates.
    ''' </summary>
    Friend Shared Sub SetUpModel()
        ' Account 5010 is flagged as direct labor here, which makes it the base of the Fringe and
        ' Overhead pools below and the direct labor row the reports read.
        Acct("5010").ReportingCategory = ReportingCategoryFlags.DirectLabor
        Acct("5040").ReportingCategory = ReportingCategoryFlags.DirectTravel
        ' The two flags are combined with Or; the last test sets this account back to
        ' IndirectLabor alone, and the multiple-job labor report then alerts that no labor
        ' accounts are set up.
        Acct("6010").ReportingCategory = ReportingCategoryFlags.IndirectLabor Or ReportingCategoryFlags.IRDLaborPlace
        Acct("6030").ReportingCategory = ReportingCategoryFlags.UnallowableLabor
        ' Pool types not named in the Select Case are left untouched; the provisional rates set
        ' here are what F13 reads once the rate type is switched to Provisional.
        For Each P As CostPool In Services.Model.CostPools
            Select Case P.PoolType
                Case PoolTypeEnum.Fringe
                    P.AddBaseComponentFrom(Acct("5010"))
                    P.ProvisionalRate = 0.9
                Case PoolTypeEnum.Overhead
                    P.AddBaseComponentFrom(Acct("5010"))
                    P.ProvisionalRate = 0.35
                Case PoolTypeEnum.GA
                    P.AddBaseComponentFrom(Acct("5000"))
                    P.ProvisionalRate = 0.05
            End Select
        Next
        ' The T&M contract's ceiling and funding feed F5 (backlog = 400,000 − 150,000 billed) and
        ' F9 (billed share of the 150,000 funding).
        With Job("Navy:N00024-25-F-0207")
            .ContractType = ContractTypeEnum.TM
            .InceptionDate = #12/1/2025#
            .ExpirationDate = #11/30/2027#
            .ContractCeiling = 400000
            .TotalFundedAmount = 150000
        End With
        ' The cost-plus contract is the one F10 reports on, with costs split by year from its
        ' inception.
        With Job("Navy:N00024-25-C-4101")
            .ContractType = ContractTypeEnum.CostPlus
            .InceptionDate = #12/1/2025#
            .ExpirationDate = #12/31/2026#
            .ContractCeiling = 600000
            .TotalFundedAmount = 300000
        End With
        ' The reports open on this range; OpenForJob overwrites it before opening, so a test that
        ' needs other dates sets them there and not here.
        Services.Main.LastReportDate = New DateRange(#1/1/2026#, #11/30/2026#)
    End Sub

    ''' <summary>Runs the command as the menu does and returns the report window it opened.</summary>
    Friend Shared Function Open(Name As String) As ReportView
        ' The report is opened through its command and not built directly, so the feature-level
        ' check and any alerts the command shows are exercised too.
        AppHost.Run("ShowReport?Name=" & Name)
        ' Returns Nothing when the command opened no window, for example when the feature level
        ' does not offer the report; FeatureLevelDecidesWhichReportsAreOffered relies on this.
        Return AppHost.Main.MdiChildren.OfType(Of ReportView).FirstOrDefault(Function(V) V.Name = Name)
    End Function

    ''' <summary>Row and column of the first cell (from row From) whose trimmed text is Text.</summary>
    Friend Shared Function Find(Ws As IWorksheet, Text As String, Optional From As Integer = 0) As Integer()
        ' The scan starts at row From and column 0 rather than at the used range's start, and runs
        ' one row and column past its end; the first hit in row-major order wins, so the topmost,
        ' then leftmost, matching cell is returned.
        Dim U As IRange = Ws.UsedRange
        For R As Integer = From To U.Row + U.RowCount
            For C As Integer = 0 To U.Column + U.ColumnCount
                Dim V As Object = Ws.Cells(R, C).Value
                ' CStr also turns numbers into text, so a label equal to a number's text could
                ' match; the comparison ignores surrounding spaces, so indented labels are found.
                If V IsNot Nothing AndAlso CStr(V).Trim = Text Then Return {R, C}
            Next
        Next
        ' Tests assert that something is absent by expecting this exception from Assert.Throws, as
        ' F13 does after narrowing the jobs.
        Throw New Xunit.Sdk.XunitException("'" & Text & "' is not on the sheet")
    End Function

    ''' <summary>The number in the row labelled RowText (from row From) and the column headed ColText.</summary>
    Friend Shared Function Fig(Ws As IWorksheet, RowText As String, ColText As String, Optional From As Integer = 0) As Double
        ' Only the row search honours From; the column header is always searched from the top, so
        ' the first cell with that header anywhere on the sheet fixes the column.
        Return CDbl(Ws.Cells(Find(Ws, RowText, From)(0), Find(Ws, ColText)(1)).Value)
    End Function

    ''' <summary>The number RightBy columns right of the label RowText.</summary>
    Friend Shared Function Beside(Ws As IWorksheet, RowText As String, Optional RightBy As Integer = 1, Optional From As Integer = 0) As Double
        ' RightBy counts columns from the label cell, so the figure's position depends on the
        ' report's column layout; F6 reads hours at 5 and amounts at 6.
        Dim At As Integer() = Find(Ws, RowText, From)
        Return CDbl(Ws.Cells(At(0), At(1) + RightBy).Value)
    End Function

    ''' <summary>Runs Body, answering the alerts it shows; returns their messages.</summary>
    Friend Shared Function Alerts(Body As Action) As List(Of String)
        ' Each alert's text is every control's text joined by spaces; the dialog is closed at once
        ' so Body can run on without waiting for the user.
        Dim Seen As New List(Of String)
        AppHost.WithDialog(Of AlertDialog)(Sub(D)
                                               Seen.Add(String.Join(" ", D.Controls.Cast(Of Control).Select(Function(C) C.Text)))
                                               D.Close()
                                           End Sub, Body)
        Return Seen
    End Function

    <Fact>
    Public Sub F1_IndirectRateSummaryGivesEachPoolItsBaseAndRate()
        ' F1 checks the summary block by block: each pool's rows are found below its own title, so
        ' the Labor and Fringe figures are never mistaken for another pool's.
        Dim Ws As IWorksheet = Open("IndirectRateSummary").Builder.Worksheet
        Dim Fringe As Integer = Find(Ws, "Labor and Fringe")(0)
        Assert.Equal(221092.96, Beside(Ws, "Pool", 1, Fringe), 2)
        Assert.Equal(213400.0, Beside(Ws, "Base", 1, Fringe), 2)
        ' The rate is the pool over its base; six decimals compares it against FringeRate, about
        ' 1.036050.
        Assert.Equal(FringeRate, Beside(Ws, "Rate", 1, Fringe), 6)
        Dim GA As Integer = Find(Ws, "General and Administrative")(0)
        Assert.Equal(324815.0, Beside(Ws, "Base", 1, GA), 2)
    End Sub

    <Fact>
    Public Sub F2_ContractCostsGivesDirectAndIndirectCostsPerJob()
        Dim Ws As IWorksheet = Open("ContractCosts").Builder.Worksheet
        ' 50,600 is this job's direct labor; its fringe below is 50,600 × 1.03605 ≈ 52,424.
        Assert.Equal(50600.0, Fig(Ws, "5010 · Direct Labor", "N00024-25-F-0207"), 2)
        ' The search starts at the Indirect Costs heading because Labor and Fringe may also appear
        ' above it.
        Assert.Equal(50600 * FringeRate, Fig(Ws, "Labor and Fringe", "N00024-25-F-0207", Find(Ws, "Indirect Costs")(0)), 2)
        Assert.Equal(324815.0, Fig(Ws, "Total Direct Costs", "Total"), 2)
        ' 324,815 + 221,092.96 + 64,702 + 20,600 = 631,209.96, the same total costs F3 subtracts
        ' from revenue.
        Assert.Equal(324815 + 221092.96 + 64702 + 20600, Fig(Ws, "Total Contract Costs", "Total"), 2)
    End Sub

    <Fact>
    Public Sub F3_ContractPLGivesRevenueLessCosts()
        Dim Ws As IWorksheet = Open("ContractPL").Builder.Worksheet
        Assert.Equal(137500.0, Fig(Ws, "4020 · Time and Materials Revenue", "N00024-25-F-0207"), 2)
        ' 51,165 is the job's direct costs (G&A base); 137,500 − 51,165 − 50,600 × (1.03605 +
        ' 0.30320) − 51,165 × 0.06342 ≈ 137,500 − 51,165 − 67,766 − 3,245 ≈ 15,324.
        Assert.Equal(137500 - 51165 - 50600 * (FringeRate + OverheadRate) - 51165 * GARate, Fig(Ws, "Contract Profit/Loss", "N00024-25-F-0207"), 2)
        ' Total revenue 720,670 less total costs 631,209.96 gives 89,460.04.
        Assert.Equal(720670 - 631209.96, Fig(Ws, "Contract Profit/Loss", "Total"), 2)
    End Sub

    <Fact>
    Public Sub F4_RateVarianceComparesActualWithBudgetRates()
        Dim Ws As IWorksheet = Open("RateVariance").Builder.Worksheet
        Dim Budget As Integer = Find(Ws, "Indirect Costs at Budget Rates")(0)
        Dim Variance As Integer = Find(Ws, "Indirect Rate Variance")(0)
        ' The actual-rate fringe is read from the section below Total Direct Costs, the
        ' budget-rate figure from below its own heading; the variance row must equal actual minus
        ' budget.
        Assert.Equal(50600 * FringeRate, Fig(Ws, "Labor and Fringe", "N00024-25-F-0207", Find(Ws, "Total Direct Costs")(0)), 2)
        Dim AtBudget As Double = Fig(Ws, "Labor and Fringe", "N00024-25-F-0207", Budget)
        Assert.Equal(50600 * FringeRate - AtBudget, Fig(Ws, "Labor and Fringe", "N00024-25-F-0207", Variance), 2)
    End Sub

    <Fact>
    Public Sub F5_ContractBacklogGivesBilledAndBacklogToTheEndDate()
        Dim Ws As IWorksheet = Open("ContractBacklog").Builder.Worksheet
        ' Contract Value is the ceiling set in SetUpModel.
        Assert.Equal(400000.0, Fig(Ws, "Contract Value", "N00024-25-F-0207"), 2)
        ' Twelve monthly invoices of 12,500.00 from December 2025 to November 2026.
        Assert.Equal(150000.0, Fig(Ws, "Cumulative Amount Billed", "N00024-25-F-0207"), 2)
        ' Backlog is value less billed: 400,000 − 150,000 = 250,000.
        Assert.Equal(250000.0, Fig(Ws, "Total Backlog", "N00024-25-F-0207"), 2)
        ' Billed over funding, 150,000 / 150,000 = 1.0, so the whole funded amount is used.
        Assert.Equal(1.0, Fig(Ws, "Funded Backlog Utilized", "N00024-25-F-0207"), 4)
    End Sub

    <Fact>
    Public Sub F6_LaborDistributionListsPayrollForTheChosenMonth()
        ' A range chosen once is kept for the rest of the run: an earlier build on January 2025,
        ' a month without payroll, makes the window open on it with empty sections; March is
        ' then chosen and the report rebuilt.
        Dim Earlier As New LaborDistributionReport
        ' InitParameters runs before the range is set so the defaults do not overwrite the chosen
        ' range.
        Earlier.InitParameters()
        Earlier.DateRange = New DateRange(#1/1/2025#, #1/31/2025#)
        ' This build stores its range for the run, so the window opened next starts on a range
        ' without payroll and its total reads 0.
        Assert.True(Earlier.Build())
        Dim V As ReportView = Open("LaborDistribution")
        Assert.Equal(0.0, Beside(V.Builder.Worksheet, "Total Gross Payroll", 6))
        ' Setting the range alone does not fill the sheet here; the refresh command after it
        ' rebuilds the report on the new month.
        V.Builder.DateRange = New DateRange(#3/1/2026#, #3/31/2026#)
        AppHost.Run("view:RefreshReport")
        Dim Ws As IWorksheet = V.Builder.Worksheet
        ' The date caption stands two rows below the title, in column 1.
        Assert.Equal("March 1 to March 31, 2026", Ws.Cells(Find(Ws, "Labor Distribution")(0) + 2, 1).Value)
        ' March 2026: direct 19,400 (7,440 + 840 + 4,600 + 1,840 + 2,160 + 2,520), indirect
        ' 14,840, no unallowable labor (its total refers to its own cell and reads 0); hours 402 + 238.
        Assert.Equal(19400.0, Beside(Ws, "Total Direct Labor", 6), 2)
        Assert.Equal(640.0, Beside(Ws, "Total Gross Payroll", 5), 2)
        ' 19,400 direct plus 14,840 indirect gives 34,240; hours 402 + 238 = 640 are one column to
        ' the left.
        Assert.Equal(34240.0, Beside(Ws, "Total Gross Payroll", 6), 2)
        Dim Total As Integer() = Find(Ws, "Total Gross Payroll")
        ' Checks the shown text as well as the value, so the cell carries a number format with
        ' thousands separators and two decimals.
        Assert.Equal("34,240.00", Ws.Cells(Total(0), Total(1) + 6).Text.Trim)
    End Sub

    <Fact>
    Public Sub F7_ContractLaborDetailTotalsLaborPerJob()
        Dim V As ReportView = Open("LaborDistMultipleJob")
        ' The range is widened to twelve months before the worksheet is read, so the figures cover
        ' every month of payroll on the job.
        V.Builder.DateRange = New DateRange(#12/1/2025#, #11/30/2026#)
        Dim Ws As IWorksheet = V.Builder.Worksheet
        Assert.Equal(1200.0, Beside(Ws, "Total N00024-25-F-0207", 5), 2)
        ' 55,200 over 1,200 hours is 46.00 an hour.
        Assert.Equal(55200.0, Beside(Ws, "Total N00024-25-F-0207", 6), 2)
        ' The job's own lines and its Option 1 (three months of 132 hours).
        Assert.Equal(1188.0 + 396, Beside(Ws, "Total N00024-25-C-4101", 5), 2)
    End Sub

    ''' <summary>
    ''' The dates are stored before opening so the report is first built on them; the job is chosen
    ''' after, which rebuilds it for that job.
    ''' </summary>
    Private Shared Function OpenForJob(Name As String, FullName As String, Dates As DateRange) As ReportView
        Services.Main.LastReportDate = Dates
        Dim V As ReportView = Open(Name)
        V.Builder.SelectedJob = Job(FullName)
        Return V
    End Function

    <Fact>
    Public Sub F8_ContractStatusLaborGivesPriorCurrentAndBudgetByCategory()
        Dim V As ReportView = OpenForJob("ContractStatusLabor", "Navy:N00024-25-F-0207", New DateRange(#10/1/2026#, #10/31/2026#))
        Dim Ws As IWorksheet = V.Builder.Worksheet
        ' Bob Jones, Engineer: 100 hours a month at 46.00 since December; the estimate holds
        ' 1,400 hours at 125.00.
        Assert.Equal({1000.0, 46000, 100, 4600, 1100}, Enumerable.Range(1, 5).Select(Function(I) Beside(Ws, "Engineer", I + 1)).ToArray)
        ' Offsets 2 to 6 hold hours and amounts before the period, in it and to date: 1,000 h and
        ' 46,000, 100 h and 4,600, 1,100 h; offset 11 is the estimate, 1,400 × 125.00 = 175,000.
        Assert.Equal(175000.0, Beside(Ws, "Engineer", 11), 2)
        ' The grand Total row is looked for below Travel so an earlier Total row is skipped; its
        ' estimate is 230,500.
        Assert.Equal(230500.0, Beside(Ws, "Total", 11, Find(Ws, "Travel")(0)), 2)
        ' The grand total's hours to date and their share of all 1,700 budgeted hours.
        Assert.Equal({1100.0, Math.Round(1100.0 / 1700, 6)}, {6, 7}.Select(Function(I) Math.Round(Beside(Ws, "Total", I, Find(Ws, "Travel")(0)), 6)))
        ' A job with no labor lines gives an empty report with its total row, not an error in A1.
        V.Builder.SelectedJob = Job("Acme Aerospace:Proposal Support")
        ' The worksheet is fetched again after changing the job before it is checked.
        Ws = V.Builder.Worksheet
        ' A1 must stay empty, the cell an error would otherwise be written to.
        Assert.Null(Ws.Cells(0, 0).Value)
        Assert.NotNull(Find(Ws, "Total"))
    End Sub

    <Fact>
    Public Sub F9_ContractStatusTMGivesBilledLaborAgainstFunding()
        Dim V As ReportView = OpenForJob("ContractStatusTM", "Navy:N00024-25-F-0207", New DateRange(#10/1/2026#, #10/31/2026#))
        Dim Ws As IWorksheet = V.Builder.Worksheet
        ' Invoiced Engineer hours at 125.00: 1,000 before October, 100 in October.
        Assert.Equal(125000.0, Beside(Ws, "Engineer", 3), 2)
        Assert.Equal(12500.0, Beside(Ws, "Engineer", 5), 2)
        ' Searching from the row after Total Labor reaches the Total row below it, whose figure
        ' 137,500 is 1,100 hours × 125.00.
        Assert.Equal(137500.0, Beside(Ws, "Total", 7, Find(Ws, "Total Labor")(0) + 1), 2)
        ' Billed over funded, 137,500 / 150,000 ≈ 0.916667, stands two columns right of the label.
        Assert.Equal(137500.0 / 150000, Beside(Ws, "Funded Amount", 2), 6)
    End Sub

    <Fact>
    Public Sub F10_ContractStatusCPFFGivesCostsPerYearSinceInception()
        Dim V As ReportView = OpenForJob("ContractStatusCPFF", "Navy:N00024-25-C-4101", New DateRange(#1/1/2026#, #11/30/2026#))
        Dim Ws As IWorksheet = V.Builder.Worksheet
        ' The figure sits one column right of the year header, not under it.
        Assert.Equal(8280.0, CDbl(Ws.Cells(Find(Ws, "5010 · Direct Labor")(0), Find(Ws, "2025")(1) + 1).Value), 2)
        ' Inception to date adds the years: 8,280 + 66,240 = 74,520.
        Assert.Equal(8280.0 + 66240, Fig(Ws, "5010 · Direct Labor", "ITD"), 2)
        ' Revenue: December 2025 30,520 and 2026 247,160 on the job itself.
        Assert.Equal(277680.0, Fig(Ws, "Revenue", "ITD"), 2)
    End Sub

    <Fact>
    Public Sub F11_RateCalcListsPoolComponentsAndTheRate()
        Dim Ws As IWorksheet = Open("RateCalc").Builder.Worksheet
        ' The first pool component; with the others it sums to the 221,092.96 pool total on the
        ' next line.
        Assert.Equal(160336.0, Fig(Ws, "6010 · Indirect Labor", "Amount"), 2)
        Assert.Equal(221092.96, Fig(Ws, "Total 6000 · Labor and Fringe", "Amount"), 2)
        Assert.Equal(FringeRate, Beside(Ws, "Labor and Fringe Rate"), 6)
    End Sub

    <Fact>
    Public Sub F12_LaborRateWorksheetTurnsASalaryIntoABillingRate()
        Dim Ws As IWorksheet = Open("LaborRateWorksheet").Builder.Worksheet
        ' Writing the named input cell makes the sheet recalculate its named hourly base at once.
        Ws.Range("AnnualBase").Value = 104000.0
        Assert.Equal(50.0, CDbl(Ws.Range("HourlyBase").Value), 2)
        ' 50.00 an hour plus the fringe and overhead allocated to direct labor, no fee.
        Assert.Equal(50 * (1 + FringeRate + OverheadRate), Beside(Ws, "Hourly Billing Rate", 3), 2)
    End Sub

    <Fact>
    Public Sub FeatureLevelDecidesWhichReportsAreOffered()
        ' At level 10 the list drops LaborRateWorksheet, and opening it returns Nothing because
        ' its command opens no window.
        AppHost.Start(10)
        Dim Names As List(Of String) = CType(Services.GetService("ReportManager"), ReportManager).ReportList.Select(Function(A) A.Name).ToList
        Assert.Contains("ContractCosts", Names)
        Assert.DoesNotContain("LaborRateWorksheet", Names)
        Assert.Null(Open("LaborRateWorksheet"))
        ' At level 0 only the two rate reports remain, in this order.
        AppHost.Start(0)
        Names = CType(Services.GetService("ReportManager"), ReportManager).ReportList.Select(Function(A) A.Name).ToList
        Assert.Equal({"IndirectRateSummary", "RateCalc"}, Names.ToArray)
        Assert.Null(Open("ContractCosts"))
    End Sub

    <Fact>
    Public Sub F13_RateTypeDatesJobsAndEmployeeDetailRebuildTheReport()
        Dim V As ReportView = Open("ContractCosts")
        Dim Ws As IWorksheet = V.Builder.Worksheet
        ' Changing the rate type rebuilds the sheet in place, so Ws, fetched earlier, shows the
        ' provisional figures.
        AppHost.Run("view:SetRateType?Value=Provisional")
        Assert.Equal(RateTypeEnum.Provisional, V.Builder.RateType)
        ' At the provisional rate 0.9 from SetUpModel, fringe is 50,600 × 0.9 = 45,540.
        Assert.Equal(50600 * 0.9, Fig(Ws, "Labor and Fringe", "N00024-25-F-0207", Find(Ws, "Indirect Costs")(0)), 2)
        V.Builder.DateRange = New DateRange(#10/1/2026#, #10/31/2026#)
        ' A one-month range gives 100 hours × 46.00 = 4,600.
        Assert.Equal(4600.0, Fig(Ws, "5010 · Direct Labor", "N00024-25-F-0207"), 2)
        V.Builder.SelectedJobs = New List(Of Job) From {Job("Navy:N00024-25-F-0207")}
        ' With one job chosen, the other contract's column is gone and Find throws.
        Assert.Throws(Of Xunit.Sdk.XunitException)(Function() Find(Ws, "W912DY-25-F-0012"))

        Dim S As ReportView = OpenForJob("ContractStatusLabor", "Navy:N00024-25-F-0207", New DateRange(#10/1/2026#, #10/31/2026#))
        ' Employee rows are hidden until the toggle; afterwards the employee's in-period hours,
        ' 100, stand four columns to the right of the name.
        Assert.Throws(Of Xunit.Sdk.XunitException)(Function() Find(S.Builder.Worksheet, "Bob Jones"))
        AppHost.Run("view:ToggleEmployeeDetail")
        Assert.Equal(100.0, Beside(S.Builder.Worksheet, "Bob Jones", 4), 2)
    End Sub

    <Fact>
    Public Sub F13_BudgetYearToolTakesOnlyYearsFrom1981To2049()
        Dim V As ReportView = Open("ContractBacklog")
        Dim Tool As Infragistics.Win.UltraWinToolbars.TextBoxTool = AppHost.CallPrivate(V, "GetTool", "rvBudgetYear")
        ' Only the first entry is in range; each later one is rejected when editing ends, so the
        ' year stays at the first.
        For Each Entry As String In {"2026", "1980", "2050", "next"}
            Tool.Text = Entry
            ' The private handler is called directly with a built event argument, as if the user
            ' had left the box.
            AppHost.CallPrivate(V, "ToolbarManager_AfterToolExitEditMode", Nothing, New Infragistics.Win.UltraWinToolbars.AfterToolExitEditModeEventArgs(Tool))
        Next
        Assert.Equal("2026", V.Builder.BudgetYear)
    End Sub

    <Fact>
    Public Sub F14_ViewModeWorksheetOptionsAndFreezePanes()
        Dim V As ReportView = Open("ContractPL")
        Dim Ws As IWorksheet = V.Builder.Worksheet
        AppHost.Run("view:SetViewMode?Mode=Worksheet")
        Assert.Equal(ViewModeEnum.Worksheet, V.ViewMode)
        ' Worksheet mode turns gridlines and headings on; the options command then hides zeros and
        ' headings separately.
        Assert.True(Ws.WindowInfo.DisplayGridlines AndAlso Ws.WindowInfo.DisplayHeadings)
        AppHost.Run("view:SetWorksheetOptions?ZeroValues=False&Headers=False")
        Assert.False(Ws.WindowInfo.DisplayZeros)
        Assert.False(Ws.WindowInfo.DisplayHeadings)
        AppHost.Run("view:SetViewMode?Mode=Report")
        ' Going back to Report mode hides the gridlines again.
        Assert.False(Ws.WindowInfo.DisplayGridlines)
        ' The freeze toggle flips state each time, so two calls undo each other.
        AppHost.Run("view:ToggleFreezePanes")
        Assert.True(Ws.WindowInfo.FreezePanes)
        AppHost.Run("view:ToggleFreezePanes")
        Assert.False(Ws.WindowInfo.FreezePanes)
    End Sub

    <Fact>
    Public Sub F15_RefreshReportQueriesQuickBooksAgain()
        Dim V As ReportView = Open("ContractCosts")
        Dim Doc As New XmlDocument
        Doc.Load(AppHost.CompanyFile)
        ' The new Posting goes straight into the company file the stub reads; only the refresh
        ' command makes the report read it again.
        Dim P As XmlElement = Doc.DocumentElement.AppendChild(Doc.CreateElement("Posting"))
        For Each KV In {({"date", "2026-03-15"}), ({"type", "Bill"}), ({"name", "FedEx"}), ({"account", "Direct Costs:Other Direct Costs"}), ({"job", "Navy:N00024-25-F-0207"}), ({"amount", "1000.00"})}
            P.SetAttribute(KV(0), KV(1))
        Next
        Doc.Save(AppHost.CompanyFile)
        AppHost.Run("view:RefreshReport")
        ' The job's other direct costs were 565, so the 1,000 bill makes 1,565.
        Assert.Equal(1565.0, Fig(V.Builder.Worksheet, "5050 · Other Direct Costs", "N00024-25-F-0207"), 2)
    End Sub

    <Fact>
    Public Sub F16_ExportSavesXlsxXlsCsvAndTxt()
        Dim V As ReportView = Open("ContractCosts")
        Dim Suggested As New List(Of String)
        Dim Mode As ViewModeEnum = V.ViewMode
        Dim Xlsx As String = StockDialogs.TempFile("costs.xlsx")
        ' The save dialog is answered with the temp file; the name it suggested is recorded and
        ' must be the report title with .xlsx.
        StockDialogs.WithStockDialogs(Xlsx, Sub() AppHost.Run("view:ExportToExcel"), Suggested:=Suggested)
        Assert.Equal("Contract Costs.xlsx", Suggested.Single)
        Dim Back As IWorksheet = Factory.GetWorkbookSet().Workbooks.Open(Xlsx).Worksheets(0)
        Assert.Equal(50600.0, Fig(Back, "5010 · Direct Labor", "N00024-25-F-0207"), 2)
        ' Exporting must leave the view mode as it was before.
        Assert.Equal(Mode, V.ViewMode)
        For Each Ext As String In {"xls", "csv", "txt"}
            ' ExportToExcelFile picks the format from the extension, giving binary xls,
            ' comma-separated csv and tab-separated txt.
            V.ExportToExcelFile(StockDialogs.TempFile("costs." & Ext))
        Next
        ' The leading bytes are compared as hex text, the same check the single-job export
        ' applies.
        Assert.Equal("D0CF11E0", BitConverter.ToString(File.ReadAllBytes(StockDialogs.TempFile("costs.xls")), 0, 4).Replace("-", ""))
        ' The csv row carries the label and the figure in the same line.
        Assert.Matches("5010 · Direct Labor,[^\r\n]*50,600", File.ReadAllText(StockDialogs.TempFile("costs.csv")))
        Assert.Contains(vbTab, File.ReadAllText(StockDialogs.TempFile("costs.txt")))
    End Sub

    <Fact>
    Public Sub F16_SingleJobReportExportsOneSheetPerChosenJob()
        Dim V As ReportView = OpenForJob("ContractStatusTM", "Navy:N00024-25-F-0207", New DateRange(#10/1/2026#, #10/31/2026#))
        Dim Xls As String = StockDialogs.TempFile("status.xls")
        AppHost.WithDialog(Of JobListDialog)(Sub(D)
                                                 ' The handler picks two jobs and confirms, so the
                                                 ' save writes one sheet per job in this order.
                                                 D.SelectedJobIds = New List(Of String) From {Job("Navy:N00024-25-F-0207").id, Job("Army Corps of Engineers:W912DY-25-F-0012").id}
                                                 D.DialogResult = DialogResult.OK
                                             End Sub, Sub() StockDialogs.WithStockDialogs(Xls, Sub() AppHost.Run("view:FileSave")))
        ' Saved as Excel 97-2003 whatever the name; the sheet names stand in the file as text.
        Dim Bytes As String = Text.Encoding.ASCII.GetString(File.ReadAllBytes(Xls))
        Assert.StartsWith("D0CF11E0", BitConverter.ToString(File.ReadAllBytes(Xls), 0, 4).Replace("-", ""))
        ' The sheet names appear without hyphens and colons, and the second job's name comes after
        ' the first's in the file.
        Assert.True(Bytes.IndexOf("N0002425F0207") >= 0 AndAlso Bytes.IndexOf("W912DY25F0012") > Bytes.IndexOf("N0002425F0207"))
    End Sub

    <Fact>
    Public Sub F17_PrintPreviewPrintAndPageSetupOnAMachineWithoutPrinters()
        Dim Ws As IWorksheet = Open("ContractCosts").Builder.Worksheet
        Dim Shown As New List(Of String)
        Dim CloseDialog As Action(Of Form) = Sub(F)
                                                 ' Only the forms the command raised are recorded and
                                                 ' closed; the main window, report windows and error
                                                 ' dialogs are left alone.
                                                 If F IsNot AppHost.Main AndAlso Not F.IsMdiChild AndAlso Not TypeOf F Is ErrorDialog Then
                                                     Shown.Add(F.GetType.Name)
                                                     F.Close()
                                                 End If
                                             End Sub
        AppHost.WithDialog(Of Form)(CloseDialog, Sub() AppHost.Run("view:PrintPreview"))
        Assert.Equal({"PagePreviewForm"}, Shown.ToArray)
        ' Print shows only the stock message box, which the stock dialog helper returns.
        Assert.Equal({"No printer is installed."}, StockDialogs.WithStockDialogs("", Sub() AppHost.Run("view:Print")).ToArray)
        ' The page setup dialog needs a printer: the user is told, and the sheet keeps its setup.
        AppHost.WithDialog(Of Form)(CloseDialog, Sub() AppHost.Run("view:PageSetup"))
        ' The page setup command reports through the error dialog, which the filter above never
        ' closes, and leaves the orientation landscape.
        Assert.StartsWith("No printers are installed", AppHost.Errors.Single)
        Assert.Equal(PageOrientation.Landscape, Ws.PageSetup.Orientation)
    End Sub

    <Fact>
    Public Sub F18_DumpReportWritesTheFileWithTheSameFigures()
        Dim Target As String = StockDialogs.TempFile("pl.xlsx")
        ' The dump builds the report without a window and writes the same figures F3 shows.
        AppHost.Run("DumpReport?ReportName=ContractPL&FileName=" & Target)
        Dim Back As IWorksheet = Factory.GetWorkbookSet().Workbooks.Open(Target).Worksheets(0)
        Assert.Equal(720670 - 631209.96, Fig(Back, "Contract Profit/Loss", "Total"), 2)
        ' An empty file name makes the dump write no file; the call must not fail.
        AppHost.Run("DumpReport?ReportName=ContractPL&FileName=")
        AppHost.Start(10)
        AppHost.Run("DumpReport?ReportName=LaborRateWorksheet&FileName=" & StockDialogs.TempFile("lrw.xlsx"))
        ' At level 10 this report is not offered, so the dump writes no file.
        Assert.False(File.Exists(StockDialogs.TempFile("lrw.xlsx")))
    End Sub

    <Fact>
    Public Sub ContractReportsAskForCustomersAndLaborReportsForLaborAccounts()
        Acct("6010").ReportingCategory = ReportingCategoryFlags.IndirectLabor
        ' Without the place flag no account qualifies for this report, so it alerts; the
        ' single-month labor report needs no such flag and shows none.
        Assert.Contains(Alerts(Sub() Open("LaborDistMultipleJob")), Function(M) M.Contains("No labor accounts are set up"))
        Assert.Empty(Alerts(Sub() Open("LaborDistribution")))
        ' With no jobs the contract reports ask for customers to be created first.
        Services.Model.Jobs.Clear()
        Assert.Contains(Alerts(Sub() Open("ContractCosts")), Function(M) M.Contains("You will need to create a Customer in QuickBooks for each of your Contracts"))
    End Sub
End Class
