' Builds a spreadsheet report of one job's costs, fee and revenue for each date range, compared
' with a budget. Calculate fills a tree of LineItem nodes keyed by date-range key: Contract Costs
' with Direct and Indirect children, then Fee and Revenue. Expense-pool accounts supply amounts,
' allocation pools supply rates, and income accounts are summed into Revenue. OnBuildReport then
' lays out the columns, writes the header, walks the tree writing value rows and total formulas,
' and then overwrites the Fee and Revenue cells with formulas. The row cursor r is advanced by
' every writer, and ColIndex, ws and RowTypes must be filled before ApplyStyles runs.
Imports SpreadsheetGear

Public Class ContractStatus2
    Inherits ContractStatusBase

    ''' <summary>
    ''' Source of the budget model, its year and the budget column's date key; the report reads it
    ''' in nearly every step.
    ''' </summary>
    Private _Budget As Budget
    Property Budget() As Budget
        Get
            Return _Budget
        End Get
        Set(ByVal value As Budget)
            _Budget = value
        End Set
    End Property

    Private PriorRange As DateRange
    ''' <summary>
    ''' Its DateKey selects the rate and amount written to the Budget column pair in WriteValues.
    ''' </summary>
    Private BudgetRange As DateRange
    ''' <summary>
    ''' Node of the report tree; values and rates are kept per date-range key, and a missing key
    ''' reads as 0.
    ''' </summary>
    Private Class LineItem
        Property id As String
        Property Parent As ContractStatus2.LineItem
        Property IsIndirect As Boolean
        Property Name As String
        ''' <summary>
        ''' Only the last path segment is stored in Name; this field is not set by the list's
        ''' AddItem.
        ''' </summary>
        Property FullName As String

        Private _Values As New Dictionary(Of String, Double)
        Private _Rates As New Dictionary(Of String, Double)

        ''' <summary>
        ''' Worksheet row that other formulas refer to: the total row for an aggregate item, or the
        ''' single value row for a leaf.
        ''' </summary>
        Property TotalRow As Integer

        ''' <summary>
        ''' Created on first access, so a leaf never allocates a child list until Items is read, and
        ''' the new list records this node as owner.
        ''' </summary>
        Private _Items As LineItemList
        ReadOnly Property Items() As LineItemList
            Get
                If _Items Is Nothing Then
                    _Items = New LineItemList(Me)
                End If
                Return _Items
            End Get
        End Property

        ''' <summary>
        ''' Depth in the tree, used for indenting: top-level items have no parent (level 0), so a
        ''' Contract Costs child is level 1 and an account under Direct Costs is level 2.
        ''' </summary>
        ReadOnly Property Level() As Integer
            Get
                If Parent Is Nothing Then
                    Return 0
                Else
                    Return Parent.Level + 1
                End If
            End Get

        End Property

        ''' <summary>
        ''' True when any stored value is non-zero; WriteItem uses it to decide whether an aggregate
        ''' also gets an "Other" row for its own amounts.
        ''' </summary>
        ReadOnly Property HasValue() As Boolean
            Get
                For Each v As Double In _Values.Values
                    If v <> 0 Then Return True
                Next
                Return False
            End Get
        End Property

        Sub SetValue(ByVal Key As String, ByVal Value As Double)
            If _Values.ContainsKey(Key) Then
                _Values.Item(Key) = Value
            Else
                _Values.Add(Key, Value)
            End If
        End Sub

        ''' <summary>
        ''' Accumulates rather than replaces, so RollupDetail can sum many accounts into one item
        ''' under the same key.
        ''' </summary>
        Sub AddValue(ByVal Key As String, ByVal Value As Double)
            If _Values.ContainsKey(Key) Then
                _Values.Item(Key) += Value
            Else
                _Values.Add(Key, Value)
            End If
        End Sub

        Function GetValue(ByVal Key As String) As Double
            If _Values.ContainsKey(Key) Then
                Return _Values.Item(Key)
            Else
                Return 0
            End If
        End Function

        Sub SetRate(ByVal Key As String, ByVal Value As Double)
            If _Rates.ContainsKey(Key) Then
                _Rates.Item(Key) = Value
            Else
                _Rates.Add(Key, Value)
            End If
        End Sub

        Function GetRate(ByVal Key As String) As Double
            If _Rates.ContainsKey(Key) Then
                Return _Rates.Item(Key)
            Else
                Return 0
            End If
        End Function
    End Class

    ''' <summary>
    ''' Child collection that knows its owning node, so items it creates get the right Parent and
    ''' Level.
    ''' </summary>
    Private Class LineItemList
        Inherits List(Of LineItem)

        Sub New(ByVal Owner As LineItem)
            MyBase.New()
            _Owner = Owner
        End Sub

        Private _Owner As LineItem

        ''' <summary>
        ''' Walks or creates a colon-separated path and returns the last node; e.g. "A:B" finds or
        ''' adds A at this level, then recurses with "B" into A's children. Existing names match
        ''' without regard to case, so repeated calls return the same node, and a name containing a
        ''' colon is always treated as a nested path.
        ''' </summary>
        Public Function AddItem(ByVal FullName As String) As LineItem

            Dim Elements() As String = FullName.Split(":"c)
            Dim i As Integer = IndexOfName(Elements(0))
            If Elements.Length > 1 Then
                If i >= 0 Then
                    ' Strips the first segment plus its colon, e.g. "Contract Costs:Fee" becomes
                    ' "Fee" for the child list.
                    Return Me.Item(i).Items.AddItem(FullName.Substring(Elements(0).Length + 1))
                Else
                    Dim x As New LineItem
                    x.Name = Elements(0)
                    x.Parent = _Owner
                    Me.Add(x)
                    Return x.Items.AddItem(FullName.Substring(Elements(0).Length + 1))
                End If
            Else
                If i >= 0 Then
                    Return Me.Item(i)
                Else
                    Dim x As New LineItem
                    x.Name = Elements(0)
                    x.Parent = _Owner
                    Me.Add(x)
                    Return x
                End If
            End If

        End Function

        ''' <summary>
        ''' Same path walk as AddItem, but returns Nothing as soon as any segment is not found
        ''' instead of creating it.
        ''' </summary>
        Public Function FindItem(ByVal FullName As String) As LineItem

            Dim Elements() As String = FullName.Split(":"c)
            Dim i As Integer = IndexOfName(Elements(0))
            If i < 0 Then
                Return Nothing
            ElseIf Elements.Length > 1 Then
                Return Me.Item(i).Items.FindItem(FullName.Substring(Elements(0).Length + 1))
            Else
                Return Me.Item(i)
            End If

        End Function

        ''' <summary>
        ''' Linear, case-insensitive search of direct children only; returns -1 when absent.
        ''' </summary>
        Public Function IndexOfName(ByVal Name As String) As Integer

            For i As Integer = 0 To Me.Count - 1
                If String.Compare(Me.Item(i).Name, Name, True) = 0 Then Return i
            Next
            Return -1

        End Function

    End Class


    ''' <summary>
    ''' Worksheet column numbers for one layout; rate and amount lists drive number formats and
    ''' which columns get total formulas.
    ''' </summary>
    Private Class ColumnIndexes
        Public Name As Integer
        Public FirstYear As Integer
        Public ITD As Integer
        Public Budget As Integer
        Public Balance As Integer

        Public RateColumns As List(Of Integer)
        Public AmountColumns As List(Of Integer)
    End Class
    ''' <summary>
    ''' Built in OnBuildReport and reused by every writer and by ApplyStyles, so those must run
    ''' after it.
    ''' </summary>
    Private ColIndex As ColumnIndexes

    Private LineItems As LineItemList


    ''' <summary>
    ''' Reports the budget's year; assignments are ignored because the year always follows the
    ''' Budget.
    ''' </summary>
    Public Overrides Property BudgetYear() As String
        Get
            If Budget Is Nothing Then
                Return String.Empty
            Else
                Return Budget.BudgetYear
            End If
        End Get
        Set(ByVal value As String)
            'do nothing
        End Set
    End Property

    Private ReadOnly Property HaveBudget() As Boolean
        Get
            Return Budget IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Backing store; stays Nothing until read or set, then defaults to the budget model's first
    ''' job.
    ''' </summary>
    Private _SelectedBudgetJob As Job
    ''' <summary>
    ''' Reading with no selection picks the first job of the budget model; assigning a job triggers
    ''' ReBuild so the report reflects it.
    ''' </summary>
    Public Overrides Property SelectedJob() As Job
        Get
            If _SelectedBudgetJob Is Nothing AndAlso Budget IsNot Nothing AndAlso Budget.Model.Jobs.Count > 0 Then
                _SelectedBudgetJob = Budget.Model.Jobs(0)
            End If
            Return _SelectedBudgetJob
        End Get
        Set(ByVal value As Job)
            _SelectedBudgetJob = value
            ReBuild()
        End Set
    End Property

    ''' <summary>
    ''' Rate type is not user-selectable here; Calculate always asks for fully burdened rates.
    ''' </summary>
    Public Overrides Property RateType() As RateTypeEnum
        Get
            Return Nothing
        End Get
        Set(ByVal value As RateTypeEnum)
            'do nothing
        End Set
    End Property

    Public Overrides ReadOnly Property SupportsRateType() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property SupportsBudgetYear() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property SupportsDateRange() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property SupportsEndDate() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property SupportsMultipleJobs() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property SupportsSingleJob() As Boolean
        Get
            Return True
        End Get
    End Property
    Public Sub New(ByVal Budget As Budget)
        Me.Budget = Budget
    End Sub

    ''' <summary>
    ''' Chooses a job if none is selected: the first active job, otherwise the first job. Returns
    ''' False only when the base check fails or the budget model has no jobs.
    ''' </summary>
    Public Overrides Function ValidateParameters() As Boolean

        'validate jobs
        If Not MyBase.ValidateParameters() Then Return False

        If SelectedJob Is Nothing Then
            If Me.Budget.Model.Jobs.Count = 0 Then Return False
            For i As Integer = 0 To Services.Model.Jobs.Count - 1
                If Me.Budget.Model.Jobs(i).IsActive Then
                    SelectedJob = Me.Budget.Model.Jobs(i)
                    Exit For
                End If
            Next
            If SelectedJob Is Nothing Then
                SelectedJob = Me.Budget.Model.Jobs(0)
            End If
        End If
        Return True

    End Function


    ''' <summary>
    ''' Calendar-year range from 1 January to 31 December of the given year.
    ''' </summary>
    Private Function DateRangeFromYear(ByVal Year As Integer) As DateRange
        Return New DateRange(New Date(Year, 1, 1), New Date(Year, 12, 31))
    End Function

    ''' <summary>
    ''' One entry per year column pair; each range's End.Year labels the header and its DateKey
    ''' selects the values shown.
    ''' </summary>
    Dim Ranges As List(Of DateRange)
    Public Overrides Function Calculate() As Boolean

        ' Budget and rate calculations must run before pools and accounts are read below,
        ' otherwise GetRate and GetJobAmount would see stale figures.
        Me.Budget.CalculateAll(Nothing)
        Services.Model.CalculateRates(Me.DateRange, RateTypeEnum.FullyBurdened)
        ' Cleared here because WriteTotal adds an entry per total row each time the report is
        ' rebuilt.
        RowTypes.Clear()

        LineItems = New LineItemList(Nothing)
        ' Creating the top-level items in this order fixes the order they are written: Contract
        ' Costs, Fee, Revenue.
        LineItems.AddItem("Contract Costs")

        Dim Detail As LineItem = LineItems.AddItem("Contract Costs:Direct Costs")
        Dim Indirect As LineItem = LineItems.AddItem("Contract Costs:Indirect Costs")
        ' Marks the indirect branch so its rows show rates as well as amounts.
        Indirect.IsIndirect = True
        LineItems.AddItem("Fee")
        Dim Rollup As LineItem = LineItems.AddItem("Revenue")

        '*** build item list ***
        For Each Pool As CostPool In Services.Model.CostPools
            ' Expense pools contribute account trees under Direct Costs; allocation pools become
            ' rate rows under Indirect Costs; other pool classes are skipped.
            If Pool.PoolClass = PoolClassEnum.Expense Then
                LoadDetail(Detail, Pool.Account)
            ElseIf Pool.PoolClass = PoolClassEnum.Allocation Then
                LoadAllocation(Pool)
            End If
        Next

        'rollup
        For Each Account As Account In Services.Model.Accounts
            If Account.AccountType = AccountTypeEnum.Income Then
                RollupDetail(Rollup, Account)
            End If
        Next

        Return True

    End Function

    ''' <summary>
    ''' Copies an account subtree into the item tree, storing the selected job's amount for the
    ''' report range and for the budget key. Items are added directly, not through AddItem, so two
    ''' accounts with the same name stay separate rows.
    ''' </summary>
    Private Sub LoadDetail( _
        ByVal ParentItem As LineItem, _
        ByVal Account As Account)

        Dim x As New LineItem
        x.Name = Account.Name
        x.Parent = ParentItem


        x.SetValue(DateRange.DateKey, Account.GetJobAmount(DateRange, SelectedJob.id))
        x.SetValue(Budget.DateKey.DateKey, Account.GetJobAmount(Budget.DateKey, SelectedJob.id))

        ParentItem.Items.Add(x)

        For Each Child As Account In Account.Accounts
            LoadDetail(x, Child)
        Next

    End Sub

    ''' <summary>
    ''' Adds one node per allocation pool under Indirect Costs, named by the pool's ShortName;
    ''' AddItem merges pools with the same short name into one node.
    ''' </summary>
    Protected Sub LoadAllocation(ByVal Pool As CostPool)

        Dim x As LineItem = LineItems.AddItem(String.Format("Contract Costs:Indirect Costs:{0}", Pool.ShortName))
        x.IsIndirect = True
        Dim lcomp As New List(Of CostComponent)
        For Each c As CostComponent In Pool.BaseComponents
            If Not c.IsAllocated() Then
                lcomp.Add(c)
            End If
        Next

        ' Only rates are stored, so this item's amount cells read 0 unless values are added
        ' elsewhere.
        x.SetRate(DateRange.DateKey, Pool.GetRate(DateRange, RateTypeEnum.FullyBurdened))
        x.SetRate(Budget.DateKey.DateKey, Pool.GetRate(Budget.DateKey, RateTypeEnum.FullyBurdened))

    End Sub
    
    
    ''' <summary>
    ''' Sums the selected job's amounts for the account and all its descendants into one item; e.g.
    ''' a parent of 100 with children 40 and 60 adds 200.
    ''' </summary>
    Private Sub RollupDetail( _
        ByVal Item As LineItem, _
        ByVal Account As Account)

        Item.AddValue(DateRange.DateKey, Account.GetJobAmount(DateRange, SelectedJob.id))
        Item.AddValue(Budget.DateKey.DateKey, Account.GetJobAmount(Budget.DateKey, SelectedJob.id))

        For Each Child As Account In Account.Accounts
            RollupDetail(Item, Child)
        Next

    End Sub

    ''' <summary>
    ''' The title is fixed, the subtitle is the budget's name, and the model comes from the budget
    ''' rather than the global service.
    ''' </summary>
    Public Overrides Sub OnInitParameters()
        Me._Title = "Budget Contract Status"
        Me.SubTitle = Budget.Name
        Me._Model = Budget.Model
    End Sub
    ''' <summary>
    ''' Target worksheet; set at the start of OnBuildReport and also used later by ApplyStyles.
    ''' </summary>
    Dim ws As IWorksheet
    ''' <summary>
    ''' Fixes the column layout, then writes the header, the item tree, the fee formulas and the
    ''' funded block in that order. Fee and funding both need TotalRow values that WriteItems sets.
    ''' </summary>
    Public Overrides Sub OnBuildReport()

        ws = Me.Worksheet

        HeaderCols = 2
        DataCols = 10

        ColIndex = New ColumnIndexes

        ColIndex.Name = FirstHeaderCol
        ColIndex.FirstYear = FirstHeaderCol + 1
        ' Each range takes a rate column and an amount column; e.g. FirstHeaderCol 1 and three
        ' ranges give FirstYear 2, ITD 8, Budget 9 (budget amount 10) and Balance 11.
        ColIndex.ITD = ColIndex.FirstYear + 2 * Ranges.Count
        ColIndex.Budget = ColIndex.ITD + 1
        ColIndex.Balance = ColIndex.Budget + 2

        ColIndex.RateColumns = New List(Of Integer)
        ColIndex.AmountColumns = New List(Of Integer)
        For i As Integer = 0 To Ranges.Count - 1
            ColIndex.RateColumns.Add(ColIndex.FirstYear + 2 * i)
            ColIndex.AmountColumns.Add(ColIndex.FirstYear + 2 * i + 1)
        Next i
        ' Amount columns include ITD, Balance and the budget amount, so totals and currency
        ' formatting cover them; rate columns get no totals.
        ColIndex.AmountColumns.Add(ColIndex.ITD)
        ColIndex.AmountColumns.Add(ColIndex.Balance)

        ColIndex.RateColumns.Add(ColIndex.Budget)
        ColIndex.AmountColumns.Add(ColIndex.Budget + 1)

        WriteHeader()
        ' Leaves the row cursor just below the header for WriteItems.
        r = LastHeaderRow + 1
        WriteItems()
        WriteFee()
        WriteFundedAmount()

        LastDataCol = ColIndex.Balance
        LastDataRow = r

    End Sub

    ''' <summary>
    ''' Styles every total row recorded by WriteTotal, then formats rate columns as percentages and
    ''' amount columns as currency over the data rows.
    ''' </summary>
    Public Overrides Sub ApplyStyles()

        For Each n As Integer In RowTypes.Keys
            SetStyle(n, ColIndex.FirstYear, n, ColIndex.Balance, RowTypes(n))
        Next

        For Each c As Integer In ColIndex.RateColumns
            ws.Cells(Me.FirstDataRow, c, Me.LastDataRow, c).NumberFormat = FormatStrings.Percentage
        Next

        For Each c As Integer In ColIndex.AmountColumns
            ws.Cells(Me.FirstDataRow, c, Me.LastDataRow, c).NumberFormat = FormatStrings.Currency
        Next

    End Sub

    ''' <summary>
    ''' Writes the job name and period lines, optionally reserves four rows for the funded block,
    ''' then writes the two-row column header. It works on a local row counter and records the
    ''' header height in HeaderRows; e.g. FirstHeaderRow 5 with funding puts FundedRow at 7, year
    ''' labels at 11 and column labels at 12, so HeaderRows is 8.
    ''' </summary>
    Private Sub WriteHeader()

        Dim r As Integer = FirstHeaderRow - 1
        Dim c As Integer = FirstCol


        'lead rows
        ws.Cells(r, ColIndex.Name).Value = StringUtil.ReportText(SelectedJob.Name, False)
        ws.Cells(r, ColIndex.Name).Font.Bold = True
        ws.Cells(r, ColIndex.Name, r, ColIndex.Balance).Merge()
        ws.Cells(r, ColIndex.Name, r, ColIndex.Balance).HorizontalAlignment = HAlign.Center

        ws.Cells(r + 1, ColIndex.Name).Value = String.Format("Contract Inception through {0:MMMMM d, yyyy}", EndDate)
        ws.Cells(r + 1, ColIndex.Name, r + 1, ColIndex.Balance).Merge()
        ws.Cells(r + 1, ColIndex.Name, r + 1, ColIndex.Balance).HorizontalAlignment = HAlign.Center
        r += 3


        ' Rows are only reserved here; WriteFundedAmount fills them after the revenue row is
        ' known.
        If SelectedJob.TotalFundedAmount <> 0 OrElse SelectedJob.ContractCeiling > 0 Then
            FundedRow = r
            r += 4
        End If

        For i As Integer = 0 To Ranges.Count - 1
            ws.Cells(r, ColIndex.FirstYear + 2 * i).Value = Ranges(i).End.Year
            ws.Cells(r, ColIndex.FirstYear + 2 * i, r, ColIndex.FirstYear + 2 * i + 1).Merge()
            ws.Cells(r + 1, ColIndex.FirstYear + 2 * i).Value = "Rate"
            ws.Cells(r + 1, ColIndex.FirstYear + 2 * i + 1).Value = "Amount"
        Next i

        ws.Cells(r, ColIndex.Budget).Value = "Budget"
        ws.Cells(r, ColIndex.Budget, r, ColIndex.Budget + 1).Merge()
        ws.Cells(r + 1, ColIndex.Budget).Value = "Rate"
        ws.Cells(r + 1, ColIndex.Budget + 1).Value = "Amount"
        r += 1
        ws.Cells(r, ColIndex.Name).Value = "Account"
        ws.Cells(r, ColIndex.ITD).Value = "ITD"
        ws.Cells(r, ColIndex.Balance).Value = "Balance"
        ws.Cells(r, ColIndex.Name, r, ColIndex.Balance).Font.Underline = UnderlineStyle.Single
        ' Centres both header rows, the year and Budget labels as well as the Rate and Amount
        ' labels.
        ws.Cells(r - 1, ColIndex.Name, r, ColIndex.Balance).HorizontalAlignment = HAlign.Center
        r += 1

        HeaderRows = r - FirstHeaderRow
    End Sub


    ''' <summary>
    ''' Writes all LineItems
    ''' </summary>
    Private Sub WriteItems()

        ' Writes each top-level item in tree order and leaves one blank row after the last.
        With New IntegerRange
            For Each x In LineItems
                WriteItem(x)
                .Add(x.TotalRow)
            Next
            r += 1
        End With

    End Sub

    ''' <summary>
    ''' Writes a LineItem (either aggregate or detail) and any children
    ''' </summary>
    ''' <remarks>Updates row after output</remarks>
    Private Sub WriteItem(ByVal Item As LineItem)

        ' Items with children become a heading, their child rows, an optional "Other" row for the
        ' node's own values, and a total; leaves become a single value row.
        If Item.Items.Count > 0 Then
            'aggregate item
            ws.Cells(r, ColIndex.Name).Value = Indent(Item.Name, Item.Level)
            r += 1
            Dim Rows As New IntegerRange
            For Each x As LineItem In Item.Items
                WriteItem(x)
                ' The total sums only the children's TotalRow cells, so grandchildren are counted
                ' once through their parent's total.
                If x.TotalRow > 0 Then Rows.Add(x.TotalRow)
            Next
            If Item.HasValue Then
                'write values
                WriteValues(Item, Indent(Item.Name & " - " & "Other", 1))
                ' Own values are included in the total along with the children.
                Rows.Add(r)
                r += 1
            End If
            Item.TotalRow = r
            ' WriteTotal advances r after writing, and the extra step below leaves a blank row
            ' after each total.
            WriteTotal(Indent("Total " & Item.Name, Item.Level), Rows, "subtotal")
            r += 1

        Else
            WriteValues(Item)
            Item.TotalRow = r
            r += 1
        End If

    End Sub
    ''' <summary>
    ''' Writes one value row at r without moving r; the caller advances. Rename replaces the item's
    ''' name in the label.
    ''' </summary>
    Private Sub WriteValues(ByVal Item As LineItem, Optional ByVal Rename As String = "")

        If String.IsNullOrEmpty(Rename) Then
            ws.Cells(r, ColIndex.Name).Value = Indent(Item.Name, Item.Level)
        Else
            ws.Cells(r, ColIndex.Name).Value = Indent(Rename, Item.Level)
        End If

        Dim sb As New Text.StringBuilder

        For i As Integer = 0 To Ranges.Count - 1
            Dim Key As String = Ranges(i).DateKey
            ' Rates appear only for indirect items; other rows leave rate cells empty.
            If Item.IsIndirect Then ws.Cells(r, ColIndex.FirstYear + 2 * i).Value = Item.GetRate(Key)

            ws.Cells(r, ColIndex.FirstYear + 2 * i + 1).Value = Item.GetValue(Key)
            If i = 0 Then
                sb.Append("=")
            Else
                sb.Append("+")
            End If
            ' Collects the amount cells into a formula; e.g. three ranges give "=C5+E5+G5" in the
            ' ITD column.
            sb.Append(ws.Cells(r, ColIndex.FirstYear + 2 * i + 1).Address)

        Next

        ws.Cells(r, ColIndex.ITD).Formula = sb.ToString


        If Item.IsIndirect AndAlso HaveBudget Then
            ws.Cells(r, ColIndex.Budget).Value = Item.GetRate(BudgetRange.DateKey)
        End If

        ' With no budget the budget amount cell stays empty, so Balance evaluates to minus ITD.
        If HaveBudget Then ws.Cells(r, ColIndex.Budget + 1).Value = Item.GetValue(BudgetRange.DateKey)

        ' Balance is budget amount minus ITD, kept as a formula so later edits recalculate.
        ws.Cells(r, ColIndex.Balance).Formula = String.Format("={0}-{1}", ws.Cells(r, ColIndex.Budget + 1).Address, ws.Cells(r, ColIndex.ITD).Address)

    End Sub

    ''' <summary>
    ''' Writes a total row at r over the given rows, one formula per amount column, records its
    ''' style in RowTypes, and advances r.
    ''' </summary>
    Private Sub WriteTotal( _
        ByVal Name As String, _
        ByVal RowList As IntegerRange, _
        Optional ByVal TotalType As String = "subtotal")

        ws.Cells(r, ColIndex.Name).Value = Name

        For Each x As Integer In ColIndex.AmountColumns

            ' A contiguous run becomes "=SUM(C7:C10)"; scattered rows become "=C7+C12+C15".
            If RowList.IsContiguous Then
                ws.Cells(r, x).Formula = String.Format("=SUM({0}:{1})", ws.Cells(RowList.First, x).Address, ws.Cells(RowList.Last, x).Address)
            Else
                Dim sb1 As New Text.StringBuilder
                For i As Integer = 0 To RowList.Count - 1
                    If i > 0 Then
                        sb1.Append("+")
                    Else
                        sb1.Append("=")
                    End If
                    sb1.Append(ws.Cells(RowList(i), x).Address)
                Next
                ws.Cells(r, x).Formula = sb1.ToString
            End If
        Next


        RowTypes.Add(r, TotalType)
        r += 1


    End Sub
    ''' <summary>
    ''' Set by WriteHeader; 0 when no funded block was reserved.
    ''' </summary>
    Dim FundedRow As Integer

    ''' <summary>
    ''' Overwrites the Fee row with formulas. In every amount column except the budget one, fee is
    ''' Revenue minus Contract Costs, including ITD and Balance. In the budget column the job's fee
    ''' rate is written, fee becomes costs times that rate and Revenue becomes costs plus fee; e.g.
    ''' costs 100,000 at 8% give fee 8,000 and revenue 108,000.
    ''' </summary>
    Private Sub WriteFee()

        ' These items always exist because Calculate creates them, and their TotalRow values come
        ' from WriteItems.
        Dim frowFee As Integer = LineItems.FindItem("Fee").TotalRow
        Dim frowRevenue As Integer = LineItems.FindItem("Revenue").TotalRow
        Dim frowContractCosts As Integer = LineItems.FindItem("Contract Costs").TotalRow

        For Each i As Integer In ColIndex.AmountColumns
            If i = ColIndex.Budget + 1 Then
                ws.Cells(frowFee, i - 1).Value = SelectedJob.Fee
                ws.Cells(frowFee, i - 1).NumberFormat = "#0.##%"
                ws.Cells(frowFee, i).Formula = String.Format("={0}*{1}", ws.Cells(frowContractCosts, i).Address, ws.Cells(frowFee, i - 1).Address)
                ws.Cells(frowRevenue, i).Formula = String.Format("={0}+{1}", ws.Cells(frowContractCosts, i).Address, ws.Cells(frowFee, i).Address)

            Else
                ws.Cells(frowFee, i).Formula = String.Format("={0}-{1}", ws.Cells(frowRevenue, i).Address, ws.Cells(frowContractCosts, i).Address)
            End If


        Next

    End Sub

    ''' <summary>
    ''' Fills the rows reserved at FundedRow: a heading row, then Funded Amount and Contract Value
    ''' rows, each with utilization as ITD revenue divided by the amount and the remainder as 1
    ''' minus that. E.g. revenue 250,000 against 1,000,000 shows 25% utilized and 75% remaining.
    ''' </summary>
    Private Sub WriteFundedAmount()

        Dim ff As Boolean = SelectedJob.TotalFundedAmount > 0
        Dim cc As Boolean = SelectedJob.ContractCeiling > 0

        If Not ff AndAlso Not cc Then Exit Sub

        Dim frowRevenue As Integer = LineItems.FindItem("Revenue").TotalRow

        Dim r1 As Integer = FundedRow
        ' The block spans ITD through ITD+3, which is the Balance column, so it stays within the
        ' report width.
        Dim c1 As Integer = ColIndex.ITD


        ws.Cells(r1, c1 + 1).Value = "Amount"
        ws.Cells(r1, c1 + 2).Value = "Utilized"
        ws.Cells(r1, c1 + 3).Value = "Remaining"

        ws.Cells(r1, c1, r1, c1 + 3).Font.Bold = True
        ws.Cells(r1, c1, r1, c1 + 3).HorizontalAlignment = HAlign.Center
        ws.Cells(r1 + 1, c1, r1 + 2, c1 + 3).HorizontalAlignment = HAlign.Right


        '*** subsequent +1 ***
        r1 += 1

        ws.Cells(r1, c1).Value = "Funded Amount"
        ws.Cells(r1, c1 + 1).Value = SelectedJob.TotalFundedAmount
        If SelectedJob.TotalFundedAmount > 0 Then
            ws.Cells(r1, c1 + 2).Formula = String.Format("={0}/{1}", ws.Cells(frowRevenue, ColIndex.ITD).Address, ws.Cells(r1, c1 + 1).Address)
            ws.Cells(r1, c1 + 3).Formula = String.Format("=1-{0}", ws.Cells(r1, c1 + 2).Address)
        Else
            ws.Cells(r1, c1 + 2).Value = 0
            ws.Cells(r1, c1 + 3).Value = 0
        End If

        ws.Cells(r1, c1).Font.Bold = True
        ws.Cells(r1, c1 + 1).NumberFormat = FormatStrings.Currency
        ws.Cells(r1, c1 + 2).NumberFormat = FormatStrings.Percentage
        ws.Cells(r1, c1 + 3).NumberFormat = FormatStrings.Percentage

        r1 += 1

        ws.Cells(r1, c1).Value = "Contract Value"
        ws.Cells(r1, c1 + 1).Value = SelectedJob.ContractCeiling
        If SelectedJob.ContractCeiling > 0 Then
            ws.Cells(r1, c1 + 2).Formula = String.Format("={0}/{1}", ws.Cells(frowRevenue, ColIndex.ITD).Address, ws.Cells(r1, c1 + 1).Address)
            ws.Cells(r1, c1 + 3).Formula = String.Format("=1-{0}", ws.Cells(r1, c1 + 2).Address)
        Else
            ws.Cells(r1, c1 + 2).Value = 0
            ws.Cells(r1, c1 + 3).Value = 0
        End If

        ws.Cells(r1, c1).Font.Bold = True
        ws.Cells(r1, c1 + 1).NumberFormat = FormatStrings.Currency
        ws.Cells(r1, c1 + 2).NumberFormat = FormatStrings.Percentage
        ws.Cells(r1, c1 + 3).NumberFormat = FormatStrings.Percentage

    End Sub

    ''' <summary>
    ''' Three-row variant with right-aligned merged labels and values in the Balance column; it
    ''' returns early unless the funded amount is positive.
    ''' </summary>
    Private Sub WriteFundedAmount_ORIG()

        If SelectedJob.TotalFundedAmount <= 0 Then Exit Sub

        Dim r As Integer = FundedRow
        Dim frowRevenue As Integer = LineItems.FindItem("Revenue").TotalRow

        Dim c1 As Integer = ColIndex.ITD
        Dim c2 As Integer = ColIndex.Balance - 1
        Dim c3 As Integer = ColIndex.Balance


        ws.Cells(r, c1).Value = "Funded Amount:"
        ws.Cells(r, c1, r, c2).Merge()
        ws.Cells(r, c1, r, c2).HorizontalAlignment = HAlign.Right
        ws.Cells(r, c3).Value = SelectedJob.TotalFundedAmount
        ws.Cells(r, c3).NumberFormat = FormatStrings.Currency
        ws.Cells(r, c1, r, c3).Font.Bold = True

        ws.Cells(r + 1, c1).Value = "Funded Amount Utilized:"
        ws.Cells(r + 1, c1, r + 1, c2).Merge()
        ws.Cells(r + 1, c1, r + 1, c2).HorizontalAlignment = HAlign.Right
        ws.Cells(r + 1, c3).Formula = String.Format("={0}/{1}", ws.Cells(frowRevenue, ColIndex.ITD).Address, ws.Cells(r, ColIndex.Balance).Address)
        ws.Cells(r + 1, c3).NumberFormat = FormatStrings.Percentage
        ws.Cells(r + 1, c1, r + 1, c3).Font.Bold = True

        ws.Cells(r + 2, c1).Value = "Funded Amount Remaining:"
        ws.Cells(r + 2, c1, r + 2, c2).Merge()
        ws.Cells(r + 2, c1, r + 2, c2).HorizontalAlignment = HAlign.Right
        ws.Cells(r + 2, c3).Formula = String.Format("=1-{0}", ws.Cells(r + 1, c3).Address)
        ws.Cells(r + 2, c3).NumberFormat = FormatStrings.Percentage
        ws.Cells(r + 2, c1, r + 2, c3).Font.Bold = True

    End Sub

    ''' <summary>
    ''' Footnote three rows below the report explaining which rates feed indirect costs.
    ''' </summary>
    Public Overrides Sub WriteNote()

        Dim r As Integer = LastRow + 3

        ws.Cells(r, FirstCol).Value = "* Budget indirect costs are calculated using the budget rates"
        ws.Cells(r + 1, FirstCol).Value = "  all other indirect costs are calculated using the actual rates"

    End Sub
    ''' <summary>
    ''' Writes the report date as text, the basis line, the title, the company name, and merges the
    ''' three title rows across the report width.
    ''' </summary>
    Public Overrides Sub WriteTitle(ByVal Worksheet As IWorksheet, ByVal Title As String)
        ' The leading apostrophe makes the spreadsheet keep the date as literal text rather than
        ' converting it to a date value.
        Worksheet.Cells(FirstRow, FirstCol).Value = "'" & ReportDate.ToString("MM/dd/yyyy")
        Worksheet.Cells(FirstRow, FirstCol).HorizontalAlignment = HAlign.Left
        If Not String.IsNullOrEmpty(ReportBasis) Then Worksheet.Cells(FirstRow + 1, FirstCol).Value = ReportBasis & " Basis"
        ' SupportsRateType is False in this class, so this label is skipped here.
        If SupportsRateType AndAlso TotalCols > 3 Then Worksheet.Cells(FirstRow, LastCol).Value = RateType.ToString & " Rates"

        Worksheet.Cells(FirstTitleRow, FirstCol).Value = Title

        Worksheet.Cells(FirstTitleRow, FirstCol).Font.Size = Worksheet.WorkbookSet.DefaultFontSize * 1.2
        Worksheet.Cells(FirstTitleRow + 1, FirstCol).Value = Model.Company.Name

        For i As Integer = 0 To 2
            ' Merging is skipped for reports two columns wide or narrower.
            If LastCol > FirstCol + 1 Then
                Worksheet.Cells(FirstTitleRow + i, FirstCol, FirstTitleRow + i, LastCol).Merge()
            End If
            Worksheet.Cells(FirstTitleRow + i, FirstCol).Font.Bold = True
            Worksheet.Cells(FirstTitleRow + i, FirstCol).HorizontalAlignment = HAlign.Center
        Next
    End Sub
End Class
