Imports System.IO
Imports System.Reflection
Imports System.Xml
Imports SpreadsheetGear

''' <summary>
''' Jobs H1-H5: the incurred-cost proposal and its schedule chooser and operations, the cost
''' allocation workbook and the labor rate calculator, on the sample company.
''' </summary>
Public Class WorkbookTests
    Implements IDisposable

    ''' <summary>
    ''' The program is stopped after every test, so each test starts it anew.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        AppHost.Stop()
    End Sub

    ''' <summary>
    ''' The fiscal year used by most tests; GL includes both of its end dates.
    ''' </summary>
    Private Shared ReadOnly FY2026 As New DateRange(#1/1/2026#, #12/31/2026#)

    Private Shared Function Acct(FullName As String) As Account
        ' Flatten walks the whole account tree; First throws when no account has that full name,
        ' so a renamed sample account fails the test at once.
        Return Services.Model.Accounts.Flatten.First(Function(X) X.FullName = FullName)
    End Function

    Private Shared Function Pool(Type As PoolTypeEnum) As CostPool
        ' Returns the first pool of the given type. SetUpModel retypes the pools, so after it runs
        ' the tests look pools up by their schedule types.
        Return Services.Model.CostPools.Cast(Of CostPool).First(Function(P) P.PoolType = Type)
    End Function

    Private Shared Function Field(Target As Object, Name As String) As Object
        ' Reads a field by reflection, public or not. A field that is not found gives Nothing from
        ' GetField, so the call fails there.
        Return Target.GetType.GetField(Name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(Target)
    End Function

    ''' <summary>The general ledger by hand: postings of the account (and its sub-accounts) in the range.</summary>
    Private Shared Function GL(Account As String, Range As DateRange, Optional Job As String = Nothing) As Double
        ' The company file is loaded fresh on every call, so the figures come straight from the
        ' stored ledger and not from the program's model.
        Dim Doc As New XmlDocument
        Doc.Load(AppHost.CompanyFile)
        Dim Total As Double = 0
        For Each P As XmlElement In Doc.SelectNodes("//Posting")
            Dim D As Date = Date.Parse(P.GetAttribute("date"))
            Dim A As String = P.GetAttribute("account")
            ' The job filter runs first: with a job given, postings for any other job, or with no
            ' job attribute, are skipped.
            If Job IsNot Nothing AndAlso P.GetAttribute("job") <> Job Then Continue For
            ' An account matches by exact name or as a colon-separated sub-account, so a posting
            ' to "Direct Costs:Travel" counts toward GL("Direct Costs") but not toward GL("Direct
            ' Costs:Direct Labor"). Amounts are parsed with the invariant culture, so the decimal
            ' point is read the same in any locale.
            If D >= Range.Start AndAlso D <= Range.End AndAlso (A = Account OrElse A.StartsWith(Account & ":")) Then Total += Double.Parse(P.GetAttribute("amount"), Globalization.CultureInfo.InvariantCulture)
        Next
        Return Total
    End Function

    ''' <summary>
    ''' The cost model as the Setup screens leave it: direct and labor accounts flagged, the
    ''' fringe, overhead and G&amp;A pools typed for proposal schedules B, C and G with labor and
    ''' direct-cost bases, and the contract types of three contracts.
    ''' </summary>
    Private Shared Sub SetUpModel()
        Acct("Direct Costs:Direct Labor").ReportingCategory = ReportingCategoryFlags.DirectLabor
        Acct("Direct Costs:Subcontractors").ReportingCategory = ReportingCategoryFlags.DirectSubcontractors
        Acct("Direct Costs:Materials").ReportingCategory = ReportingCategoryFlags.DirectMaterials
        Acct("Direct Costs:Travel").ReportingCategory = ReportingCategoryFlags.DirectTravel
        Acct("Direct Costs:Other Direct Costs").ReportingCategory = ReportingCategoryFlags.Direct
        Acct("Labor and Fringe:Indirect Labor").ReportingCategory = ReportingCategoryFlags.IndirectLabor
        ' The pools are found by their original types before being retyped; once retyped, they are
        ' found by the schedule types.
        Dim Fringe = Pool(PoolTypeEnum.Fringe), Overhead = Pool(PoolTypeEnum.Overhead), GA = Pool(PoolTypeEnum.GA)
        Fringe.PoolType = PoolTypeEnum.SchedB
        Overhead.PoolType = PoolTypeEnum.SchedCS
        GA.PoolType = PoolTypeEnum.SchedG
        ' Fringe and overhead are based on Direct Labor and G&A on the whole Direct Costs account.
        ' The Schedule A, allocation and labor-rate checks all divide by exactly these bases.
        Fringe.AddBaseComponentFrom(Acct("Direct Costs:Direct Labor"))
        Overhead.AddBaseComponentFrom(Acct("Direct Costs:Direct Labor"))
        GA.AddBaseComponentFrom(Acct("Direct Costs"))
        Dim Jobs = Services.Model.Jobs.Flatten
        ' The Schedule H-1 cost-type check sums Direct Labor for N00024-25-C-4101, so it relies on
        ' that contract being typed cost-type here.
        Jobs.First(Function(J) J.FullName = "Navy:N00024-25-C-4101").ContractType = ContractTypeEnum.CostType
        Jobs.First(Function(J) J.FullName = "Navy:N00024-25-F-0207").ContractType = ContractTypeEnum.TimeAndMaterials
        Jobs.First(Function(J) J.FullName = "Army Corps of Engineers:W912DY-25-F-0012").ContractType = ContractTypeEnum.FirmFixedPrice
    End Sub

    Private Shared Function Workbook(View As Form) As IWorkbook
        ' Finds the control named wv at any depth and returns its active workbook; First throws
        ' when the form has none.
        Return View.Controls.Find("wv", True).Cast(Of Windows.Forms.WorkbookView).First.ActiveWorkbook
    End Function

    Private Shared Function Sheet(Wb As IWorkbook, Name As String) As IWorksheet
        ' Returns Nothing for a missing sheet, which H2 uses to check that a removed schedule is
        ' gone.
        Return Wb.Worksheets.Cast(Of IWorksheet).FirstOrDefault(Function(W) W.Name = Name)
    End Function

    ''' <summary>The row of a label in a column (Nothing when absent).</summary>
    Private Shared Function RowOf(Ws As IWorksheet, Col As Integer, Label As String) As Integer
        ' Scans from row 0 to one row past the used range's last row and returns the first row
        ' whose cell text equals the label; -1 means not found. A used range starting at row 2
        ' with 10 rows is scanned over rows 0 to 12.
        For R As Integer = 0 To Ws.UsedRange.Row + Ws.UsedRange.RowCount
            If CStr(Ws.Cells(R, Col).Value) = Label Then Return R
        Next
        Return -1
    End Function

    Private Shared Function OpenProposal() As CostProposalView
        ' Opens the view through the program's SetView command; First throws if no proposal view
        ' was opened.
        AppHost.Run("SetView?Name=CostProposalView&Type=CostProposalView&Title=Incurred Cost Proposal")
        Return AppHost.Main.MdiChildren.OfType(Of CostProposalView).First
    End Function

    Private Shared Sub ChangeYearEnd(View As CostProposalView, YearEnd As Date)
        Dim Cal As Control = View.Controls.Find("calFYE", True)(0)
        ' The calendar's Value is set late-bound because its type is not referenced here.
        ' Validated normally runs only when focus leaves the control, so its handler is called
        ' directly to apply the new year end.
        CType(Cal, Object).Value = YearEnd
        AppHost.CallPrivate(View, "calFYE_Validated", Cal, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Starting the program, then setting up the model, then opening the view means the proposal is
    ''' built from the retyped pools and flagged accounts.
    ''' </summary>
    Private Shared Function ProposalFor2026() As CostProposalView
        AppHost.Start()
        SetUpModel()
        Dim View As CostProposalView = OpenProposal()
        ChangeYearEnd(View, #12/31/2026#)
        Return View
    End Function

    <Fact>
    Public Sub H1_ProposalComputesTheSchedulesForTheFiscalYearAndRemembersTheYearEnd()
        Dim View As CostProposalView = ProposalFor2026()
        Dim Builder As CostProposalBuilder = Field(View, "Builder")
        Assert.Equal(FY2026.End, Builder.DateRange.End)
        Dim Wb As IWorkbook = Workbook(View)
        Assert.Equal({"TOC", "Sched A", "Sched B", "Sched C", "Sched E", "Sched G", "Sched H", "Sched H-1", "Sched I", "Sched K", "Sched L", "Sched N"},
                     Wb.Worksheets.Cast(Of IWorksheet).Select(Function(W) W.Name).ToArray)
        ' Cells are zero-based, so this is the seventh row, second column of the TOC sheet.
        Assert.Equal("Fiscal Year Ending 12/31/2026", Sheet(Wb, "TOC").Cells(6, 1).Text)

        ' Schedule B: the fringe pool's G/L total; Schedule A: that pool over its Direct Labor base.
        Dim Fringe As Double = GL("Labor and Fringe", FY2026), Labor As Double = GL("Direct Costs:Direct Labor", FY2026)
        ' Both figures must be nonzero, or the rate check below would compare a meaningless ratio.
        Assert.True(Fringe > 0 AndAlso Labor > 0)
        Dim B As IWorksheet = Sheet(Wb, "Sched B")
        Assert.Equal(Fringe, CDbl(B.Cells(RowOf(B, 2, "Total Labor and Fringe"), 5).Value), 2)
        Dim A As IWorksheet = Sheet(Wb, "Sched A")
        ' For each pool, Schedule A puts a label row, then the pool, the base and the rate in the
        ' next three rows of column 2. A pool of 300 over a base of 1000 would show 0.3 on the
        ' rate row.
        Dim R As Integer = RowOf(A, 1, "Labor and Fringe")
        Assert.Equal(Fringe, CDbl(A.Cells(R + 1, 2).Value), 2)
        Assert.Equal(Labor, CDbl(A.Cells(R + 2, 2).Value), 2)
        Assert.Equal(Fringe / Labor, CDbl(A.Cells(R + 3, 2).Value), 6)
        ' G&A follows the same layout; its base at G+2 is the whole Direct Costs account.
        Dim G As Integer = RowOf(A, 1, "General and Administrative")
        Assert.Equal(GL("Direct Costs", FY2026), CDbl(A.Cells(G + 2, 2).Value), 2)

        ' Schedule H: the contracts' direct costs add up to the ledger's, and the G&A column is the
        ' claimed G&A; Schedule H-1: the cost-type contract's share of the fringe base is its labor.
        Dim H As IWorksheet = Sheet(Wb, "Sched H")
        Dim T As Integer = RowOf(H, 1, "Total Contracts")
        ' Header row 8 is read across the first 30 columns, so columns are found by caption rather
        ' than by position.
        Dim Cols As List(Of String) = Enumerable.Range(0, 30).Select(Function(C) H.Cells(8, C).Text).ToList
        Assert.Equal(GL("Direct Costs", FY2026), CDbl(H.Cells(T, Cols.IndexOf("Total Direct Costs")).Value), 2)
        Assert.Equal(GL("General and Administrative", FY2026), CDbl(H.Cells(T, Cols.IndexOf("General and Administrative")).Value), 2)
        Dim H1 As IWorksheet = Sheet(Wb, "Sched H-1")
        Assert.Equal(GL("Direct Costs:Direct Labor", FY2026, "Navy:N00024-25-C-4101"), CDbl(H1.Cells(RowOf(H1, 1, "Cost Type"), 2).Value), 2)
        ' Only accounts flagged B&P or R&D count as IR&D / B&P (the sample has none): the fringe pool
        ' is claimed once, and the IR&D / B&P line of Schedule H-1 takes none of its base.
        Assert.Equal(GL("Labor and Fringe", FY2026), CDbl(H.Cells(RowOf(H, 1, "Total Costs"), Cols.IndexOf("Labor and Fringe")).Value), 2)
        Assert.Equal(0.0, CDbl(H1.Cells(RowOf(H1, 1, "IR&D / B&P"), 2).Value))

        ' The year end is remembered: a proposal opened again starts from it.
        View.Close()
        ' The reopened view must pick up the stored year end, not a default one.
        Dim Again As CostProposalView = OpenProposal()
        Assert.Equal(FY2026.End, CType(Field(Again, "Builder"), CostProposalBuilder).DateRange.End)
    End Sub
    Private Shared Sub Pick(Dlg As ScheduleChooserDialog, Name As String)
        ' The selection is cleared first so only the picked item is selected. Items are found by
        ' the Name attribute of their XmlElement tag rather than by their display text, and
        ' DoEvents lets the selection handlers update the links before the test checks them.
        Dim Lv As ListView = Dlg.Controls.Find("lv", True)(0)
        Lv.SelectedItems.Clear()
        Lv.Items.Cast(Of ListViewItem).First(Function(I) CType(I.Tag, XmlElement).GetAttribute("Name") = Name).Selected = True
        Application.DoEvents()
    End Sub

    Private Shared Function Shown(Dlg As ScheduleChooserDialog, Link As String) As Boolean
        Return Dlg.Controls.Find(Link, True)(0).Visible
    End Function

    Private Shared Sub Click(Dlg As ScheduleChooserDialog, Link As String)
        ' Calls the link's click handler directly, with no event arguments.
        AppHost.CallPrivate(Dlg, Link & "_LinkClicked", Dlg.Controls.Find(Link, True)(0), Nothing)
    End Sub

    <Fact>
    Public Sub H2_ChooserAddsAndRemovesSchedulesByTheirRules()
        Dim View As CostProposalView = ProposalFor2026()
        Dim Builder As CostProposalBuilder = Field(View, "Builder")
        ' The lambda rereads the workbook on each call, since the view may hold a new workbook
        ' after schedules change.
        Dim Names = Function() Workbook(View).Worksheets.Cast(Of IWorksheet).Select(Function(W) W.Name).ToList
        Dim Seen As New List(Of String), Failure As Exception = Nothing
        ' All checks inside the dialog are caught and stored, so the dialog is always closed and
        ' the modal loop ends. The failure is reported by Assert.Null after WithDialog returns.
        Dim Count = AppHost.WithDialog(Of ScheduleChooserDialog)(
            Sub(Dlg)
              Try
                Dim Lv As ListView = Dlg.Controls.Find("lv", True)(0)
                ' Pool schedules and the TOC are not offered; a required schedule can be neither added nor removed.
                Assert.DoesNotContain(Lv.Items.Cast(Of ListViewItem), Function(I) I.Text = "Schedule B" OrElse I.Text = "TOC")
                Pick(Dlg, "SchedA")
                Assert.False(Shown(Dlg, "lnkAdd") OrElse Shown(Dlg, "lnkRemove"))
                ' DependsOn: Schedule F brings Schedule F-1 first.
                Pick(Dlg, "SchedF")
                Assert.True(Shown(Dlg, "lnkAdd") And Not Shown(Dlg, "lnkRemove"))
                Click(Dlg, "lnkAdd")
                ' An ImageIndex of 1 marks an added schedule; 0, checked after the removal, marks
                ' one not added.
                Assert.Equal(1, Lv.SelectedItems(0).ImageIndex)
                Assert.True(Builder.HasAnySchedule("SchedF1") AndAlso Builder.HasAnySchedule("SchedF"))
                Assert.True(Not Shown(Dlg, "lnkAdd") And Shown(Dlg, "lnkRemove"))
                ' CanAddMultiple: Schedule O twice, numbered.
                Pick(Dlg, "SchedO")
                Click(Dlg, "lnkAdd")
                Assert.True(Shown(Dlg, "lnkAdd"))
                Click(Dlg, "lnkAdd")
                ' The sheet names are captured while F and both O sheets exist, before F is
                ' removed.
                Seen.AddRange(Names())
                ' Removing F leaves F-1 and the TOC no longer lists F.
                Pick(Dlg, "SchedF")
                Click(Dlg, "lnkRemove")
                Assert.Equal(0, Lv.SelectedItems(0).ImageIndex)
              Catch ex As Exception
                Failure = ex
              End Try
              Dlg.Close()
            End Sub, Sub() AppHost.Run("view:ChooseSchedules"))
        Assert.Equal(1, Count)
        Assert.Null(Failure)
        Assert.Contains("Sched F-1", Seen)
        Assert.Contains("Sched F", Seen)
        ' Adding F inserts its sheet ahead of F-1.
        Assert.True(Seen.IndexOf("Sched F") < Seen.IndexOf("Sched F-1"))
        Assert.Contains("Sched O", Seen)
        Assert.Contains("Sched O (2)", Seen)
        Assert.DoesNotContain("Sched F", Names())
        Assert.Contains("Sched F-1", Names())
        Dim Toc As IWorksheet = Sheet(Workbook(View), "TOC")
        ' TOC entries are read from column 1 over 40 rows starting at row 9.
        Dim Listed = Enumerable.Range(9, 40).Select(Function(R) Toc.Cells(R, 1).Text).ToList
        Assert.Contains("Schedule F-1", Listed)
        Assert.DoesNotContain("Schedule F", Listed)
        Assert.Contains("Schedule O (2)", Listed)
    End Sub
    Private Shared Function Tool(View As Form, Key As String) As Object
        ' ToolbarManager is read by reflection whether public or not, and its Tools collection is
        ' used late-bound by key.
        Dim Manager As Object = View.GetType.GetProperty("ToolbarManager", BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(View)
        Return Manager.Tools(Key)
    End Function

    <Fact>
    Public Sub H3_ProposalRefreshesHighlightsFreezesExportsAndPreviews()
        Dim View As CostProposalView = ProposalFor2026()
        Dim Wb As IWorkbook = Workbook(View)
        Dim B As IWorksheet = Sheet(Wb, "Sched B"), A As IWorksheet = Sheet(Wb, "Sched A")
        Dim Total As Integer = RowOf(B, 2, "Total Labor and Fringe"), Fringe As Double = GL("Labor and Fringe", FY2026)
        ' An adjustment flows into the claimed total; Refresh rebuilds from the ledger.
        B.Cells(Total - 5, 4).Value = 1000
        Assert.Equal(Fringe + 1000, CDbl(B.Cells(Total, 5).Value), 2)
        ' Refresh rebuilds the sheets from the ledger, so the typed value is dropped.
        AppHost.Run("view:RefreshReport")
        Assert.Equal(Fringe, CDbl(B.Cells(Total, 5).Value), 2)

        ' Highlight: references and computed cells get their colours, and lose them again.
        Dim R As Integer = RowOf(A, 1, "Labor and Fringe")
        ' The command acts on the tool's checked state, so the test sets that state first, as a
        ' click would.
        Tool(View, "pvHighlight").Checked = True
        AppHost.Run("view:ToggleHighlight")
        Assert.Equal(Drawing.Color.FromArgb(255, 235, 156), A.Cells(R + 1, 2).Interior.Color)
        Assert.Equal(Drawing.Color.FromArgb(149, 196, 201), A.Cells(R + 3, 2).Interior.Color)
        Tool(View, "pvHighlight").Checked = False
        AppHost.Run("view:ToggleHighlight")
        Assert.NotEqual(Drawing.Color.FromArgb(149, 196, 201), A.Cells(R + 3, 2).Interior.Color)

        ' Freeze panes on the active schedule only.
        Dim Wv As Windows.Forms.WorkbookView = View.Controls.Find("wv", True)(0)
        ' Freezing applies to the active sheet, so Schedule A is made active first.
        Wv.ActiveWorksheet = A
        Tool(View, "pvFreeze").Checked = True
        AppHost.Run("view:ToggleFreezePanes")
        Assert.True(A.WindowInfo.FreezePanes)
        Assert.False(B.WindowInfo.FreezePanes)

        ' Export under the suggested name; the file reopens with the same figures.
        Dim Suggested As New List(Of String)
        Dim Target As String = TempFile("Incurred Cost Proposal.xlsx")
        ' WithStockDialogs answers the save dialog with Target and records the file name the
        ' program suggested.
        StockDialogs.WithStockDialogs(Target, Sub() AppHost.Run("view:ExportToExcel"), Suggested:=Suggested)
        Assert.Equal("Incurred Cost Proposal.xlsx", Path.GetFileName(Suggested.Single))
        ' The export is opened in a separate workbook set, so the figures come from the saved file
        ' and not from the view's workbook.
        Dim Reopened As IWorkbook = Factory.GetWorkbookSet().Workbooks.Open(Target)
        Assert.Equal(Fringe / GL("Direct Costs:Direct Labor", FY2026), CDbl(Sheet(Reopened, "Sched A").Cells(R + 3, 2).Value), 6)
        Assert.Equal(Wb.Worksheets.Count, Reopened.Worksheets.Count)

        ' Print preview shows the active schedule's pages.
        Dim Previews As New List(Of String)
        AppHost.WithDialog(Of Form)(Sub(F)
                                        ' Only a modal form counts as the preview; closing it ends
                                        ' its modal loop so the command returns.
                                        If F.Modal Then Previews.Add(F.Text) : F.Close()
                                    End Sub, Sub() AppHost.Run("view:PrintPreview"))
        Assert.Single(Previews)
    End Sub
    <Fact>
    Public Sub H4_CostAllocationWorkbookAllocatesTheCentreChartsColoursAndExports()
        AppHost.Start()
        SetUpModel()
        ' Overhead as an allocation centre sharing its cost 1:3 between the fringe and G&A pools.
        Dim Overhead = Pool(PoolTypeEnum.SchedCS), Fringe = Pool(PoolTypeEnum.SchedB), GA = Pool(PoolTypeEnum.SchedG)
        ' The two value-based components weigh 1000 and 3000, so the centre's cost is split by
        ' 1000/4000 = 1/4 to fringe and 3000/4000 = 3/4 to G&A.
        Overhead.PoolType = PoolTypeEnum.AllocationCenter
        Overhead.AllocationUnits = "Square Feet"
        Overhead.BaseComponents.Add(New ValueBasedComponent With {.Source = Fringe, .Value = 1000})
        Overhead.BaseComponents.Add(New ValueBasedComponent With {.Source = GA, .Value = 3000})
        AppHost.Run("SetView?Name=CostAllocationWorkbook&Type=CostAllocationWorkbook&Title=Cost Allocation Workbook")
        Dim V As CostAllocationWorkbook = AppHost.Main.MdiChildren.OfType(Of CostAllocationWorkbook).First
        Dim Range As New DateRange(#1/1/2026#, #11/30/2026#)
        ' The range is set on the view before the refresh, so the rebuilt workbook covers it.
        V.DateRange = Range
        AppHost.Run("view:RefreshReport")
        Dim Wb As IWorkbook = Workbook(V)
        Assert.Equal({"Overhead", "Labor and Fringe", "General and Administrative", "Final Costs"}, Wb.Worksheets.Cast(Of IWorksheet).Select(Function(W) W.Name).ToArray)

        ' The centre's cost by hand, a quarter of it in the fringe pool, the fringe rate over Direct Labor.
        Dim OH As Double = GL("Overhead", Range), FringeTotal As Double = GL("Labor and Fringe", Range) + GL("Overhead", Range) / 4
        Dim C As IWorksheet = Sheet(Wb, "Overhead"), F As IWorksheet = Sheet(Wb, "Labor and Fringe"), Final As IWorksheet = Sheet(Wb, "Final Costs")
        Assert.Equal(OH, CDbl(C.Cells(RowOf(C, 1, "Total Pool Components"), 2).Value), 2)
        ' The label begins with two spaces and must match exactly, since RowOf compares whole cell
        ' text.
        Dim Share As Integer = RowOf(C, 1, "  Overhead allocated to Labor and Fringe")
        Assert.Equal(OH / 4, CDbl(C.Cells(Share, 4).Value), 2)
        Assert.Equal(FringeTotal, CDbl(F.Cells(RowOf(F, 1, "Total Pool Components"), 2).Value), 2)
        Assert.Equal(FringeTotal / GL("Direct Costs:Direct Labor", Range), CDbl(F.Cells(RowOf(F, 1, "Rate (Pool/Base)"), 2).Value), 6)
        Dim Direct As Double = GL("Direct Costs", Range), GATotal As Double = GL("General and Administrative", Range) + OH * 3 / 4
        ' The final total is the direct costs plus both pools after allocation, read from column
        ' 3.
        Assert.Equal(Direct + FringeTotal + GATotal, CDbl(Final.Cells(RowOf(Final, 1, "Total Contract Costs"), 3).Value), 2)

        ' Pie charts (the centre's base and the final costs) and component colours toggle off.
        Assert.Equal(1, C.Shapes.Count)
        Assert.Equal(1, Final.Shapes.Count)
        ' A nonzero alpha channel shows that a component colour is applied; after ToggleColors the
        ' alpha is 0.
        Assert.NotEqual(0, CInt(C.Cells(Share, 4).Interior.Color.A))
        AppHost.Run("view:TogglePieCharts")
        AppHost.Run("view:ToggleColors")
        ' The workbook is fetched again after the toggles instead of reusing Wb.
        Wb = Workbook(V)
        Assert.Equal(0, Sheet(Wb, "Overhead").Shapes.Count + Sheet(Wb, "Final Costs").Shapes.Count)
        Assert.Equal(0, CInt(Sheet(Wb, "Overhead").Cells(Share, 4).Interior.Color.A))

        ' Export under the suggested name; the file reopens with the sheets.
        Dim Suggested As New List(Of String)
        Dim Target As String = TempFile("Cost Allocation.xlsx")
        StockDialogs.WithStockDialogs(Target, Sub() AppHost.Run("view:ExportToExcel"), Suggested:=Suggested)
        Assert.Equal("Cost Allocation.xlsx", Path.GetFileName(Suggested.Single))
        Dim Reopened As IWorkbook = Factory.GetWorkbookSet().Workbooks.Open(Target)
        Assert.Equal(OH / 4, CDbl(Sheet(Reopened, "Overhead").Cells(Share, 4).Value), 2)
    End Sub
    Private Shared Function Ctl(Of T As Control)(Parent As Control, Name As String) As T
        Return CType(Parent.Controls.Find(Name, True)(0), T)
    End Function

    ''' <summary>A calculation cell of the rate table, by the key the calculator gives it.</summary>
    Private Shared Function Cell(Calc As LaborRateCalculator, Key As String) As Control
        ' Cells are found by their Tag, such as "Fee", "GrandTotal", "RATE:" or "ALLOC:" joined to
        ' a pool id; First throws when no cell has that key.
        Return Ctl(Of TableLayoutPanel)(Calc, "pnlRates").Controls.Cast(Of Control).First(Function(C) CStr(C.Tag) = Key)
    End Function

    <Fact>
    Public Sub H5_LaborRateCalculatorBurdensTheHourlyRateWithActualProvisionalAndTypedRates()
        AppHost.Start()
        SetUpModel()
        Dim Fringe = Pool(PoolTypeEnum.SchedB), Overhead = Pool(PoolTypeEnum.SchedCS), GA = Pool(PoolTypeEnum.SchedG)
        AppHost.Run("SetView?Name=LaborRateCalculator&Type=LaborRateCalculator&Title=Labor Rate Calculator")
        Dim Calc As LaborRateCalculator = AppHost.Main.MdiChildren.OfType(Of LaborRateCalculator).First
        Dim Combo As ComboBox = Ctl(Of ComboBox)(Calc, "cmbDirectAccount")
        ' Both labor-flagged accounts are offered, direct and indirect, and the direct one is
        ' selected first.
        Assert.Equal({"Direct Costs:Direct Labor", "Labor and Fringe:Indirect Labor"}, Combo.Items.Cast(Of Account).Select(Function(A) A.FullName).ToArray)
        Assert.Equal("Direct Costs:Direct Labor", CType(Combo.SelectedItem, Account).FullName)

        ' $104,000 a year over 2,080 hours, 10% fee, actual rates of 2026 to date.
        Ctl(Of TextBox)(Calc, "txtAnnual").Text = "104000"
        Cell(Calc, "Fee").Text = "10%"
        Dim Range As New DateRange(#1/1/2026#, #11/30/2026#)
        Dim Tool As DateRangeTool = Ctl(Of DateRangeTool)(Calc, "drActual")
        Tool.DateRange = Range
        ' The close handler is called directly so the calculator applies the new actual-rate
        ' range.
        AppHost.CallPrivate(Calc, "drActual_CloseClicked", Tool, EventArgs.Empty)
        Dim Labor As Double = GL("Direct Costs:Direct Labor", Range)
        ' Fringe and overhead are rated over Direct Labor and G&A over all Direct Costs, matching
        ' the bases set in SetUpModel.
        Dim Rates As Decimal() = {GL("Labor and Fringe", Range) / Labor, GL("Overhead", Range) / Labor, GL("General and Administrative", Range) / GL("Direct Costs", Range)}
        ' The expected total is 50 plus 50 times each rate rounded to four places, times 1.1 for
        ' the fee. With 0.35, 0.25 and 0.12 this gives (50 + 17.5 + 12.5 + 6) × 1.1 = 94.60.
        Dim Expected = Function(R As Decimal()) (50D + R.Sum(Function(X) 50D * Math.Round(X, 4))) * 1.1D
        Assert.Equal("50.00", Ctl(Of Label)(Calc, "lblHourlyBase").Text)
        ' The rate cell shows a percentage, so the test strips "%" and spaces and divides by 100
        ' before comparing to four places.
        Assert.Equal(Math.Round(Rates(0), 4), Math.Round(CDec(Cell(Calc, "RATE:" & Fringe.id).Text.TrimEnd("%"c, " "c)) / 100, 4))
        Assert.Equal(Expected(Rates).ToString("n2"), Cell(Calc, "GrandTotal").Text)

        ' Provisional rates from the pools.
        Fringe.ProvisionalRate = 0.35 : Overhead.ProvisionalRate = 0.25 : GA.ProvisionalRate = 0.12
        ' The pools' provisional rates are set before the option is checked, so choosing it picks
        ' them up.
        Ctl(Of RadioButton)(Calc, "optProvisional").Checked = True
        Assert.Equal(Expected({0.35D, 0.25D, 0.12D}).ToString("n2"), Cell(Calc, "GrandTotal").Text)
        ' The fringe allocation cell is the base times the rate: 50 × 0.35 = 17.50.
        Assert.Equal((50D * 0.35D).ToString("n2"), Cell(Calc, "ALLOC:" & Fringe.id).Text)

        ' Other: the typed rates.
        Cell(Calc, "RATE:" & Fringe.id).Text = "40%" : Cell(Calc, "RATE:" & Overhead.id).Text = "20%" : Cell(Calc, "RATE:" & GA.id).Text = "10%"
        Ctl(Of RadioButton)(Calc, "optOther").Checked = True
        ' Typed rates of 40%, 20% and 10% give (50 + 20 + 10 + 5) × 1.1 = 93.50.
        Assert.Equal(Expected({0.4D, 0.2D, 0.1D}).ToString("n2"), Cell(Calc, "GrandTotal").Text)
    End Sub

    <Fact>
    Public Sub H5_LaborRateCalculatorAlertsWithoutALaborAccountAndRetriesOnDropDown()
        AppHost.Start()
        Dim Alerts As New List(Of String)
        AppHost.WithDialog(Of AlertDialog)(Sub(D)
                                               ' All label texts of the alert are joined, so the
                                               ' resource message can be found wherever the dialog
                                               ' places it.
                                               Alerts.Add(String.Join(" ", StockDialogs.AllControls(D).OfType(Of Label).Select(Function(L) L.Text)))
                                               D.Close()
                                           End Sub, Sub() AppHost.Run("SetView?Name=LaborRateCalculator&Type=LaborRateCalculator&Title=Labor Rate Calculator"))
        ' The expected text comes from the program's own resources, so the check does not depend
        ' on the message wording.
        Dim Text As String = New Resources.ResourceManager("CALTATEC.OBTELIN.Resources", GetType(MainForm).Assembly).GetString("MissingDirectLabor")
        Assert.Contains(Text, Alerts.Single)
        Dim Calc As LaborRateCalculator = AppHost.Main.MdiChildren.OfType(Of LaborRateCalculator).First
        Dim Combo As ComboBox = Ctl(Of ComboBox)(Calc, "cmbDirectAccount")
        Assert.Empty(Combo.Items)
        ' Once an account is flagged, dropping the list down finds it.
        Acct("Direct Costs:Direct Labor").ReportingCategory = ReportingCategoryFlags.DirectLabor
        ' The DropDown handler is called directly; it reloads the list, which now finds the newly
        ' flagged account.
        AppHost.CallPrivate(Calc, "cmbDirectAccount_DropDown", Combo, EventArgs.Empty)
        Assert.Equal({"Direct Costs:Direct Labor"}, Combo.Items.Cast(Of Account).Select(Function(A) A.FullName).ToArray)
    End Sub

End Class
