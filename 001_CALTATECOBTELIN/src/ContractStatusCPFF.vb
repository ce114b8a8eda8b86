' Builds a contract cost summary worksheet for one job, with a rate and amount column pair per
' calendar year from inception, an inception-to-date (ITD) total, a budget pair and a balance.
' Calculate loads each year's job data, computes actual rates, stores the job's cost estimates and
' contract ceiling under a separate budget range, and fills a LineItem tree of costs, fee and
' revenue keyed by each range's DateKey. OnBuildReport then reads that tree and the Ranges list to
' lay out columns and write rows, so Calculate must run first. WriteItems records each item's
' TotalRow, and WriteFee and WriteFundedAmount later use those rows to build formulas.
Imports SpreadsheetGear

' Contract Status - Cost Summary
<Report(Name:="ContractStatusCPFF", Title:="Contract Status - Cost Summary", FeatureLevel:=10, Group:=3, Sequence:=3, ShowOnStartPage:=True, ShowOnMenu:=True)> _
Public Class ContractStatusCPFF
	Inherits ContractStatusBase

	''' <summary>
	''' Recalculates and rebuilds only when the value changes and parses to a nonzero year, so an
	''' unparseable entry is stored without refreshing the sheet.
	''' </summary>
	Public Overrides Property BudgetYear As String
		Get
			Return MyBase.BudgetYear
		End Get
		Set(value As String)
			If value <> _BudgetYear Then
				_BudgetYear = value
				If DateUtil.ParseBudgetYear(_BudgetYear) <> 0 Then
					Calculate()
					ReBuild()
				End If
			End If
		End Set
	End Property

	''' <summary>
	''' BudgetRange stays Nothing until Calculate assigns it, so HaveBudget is false before the
	''' first calculation and true afterwards.
	''' </summary>
	Private PriorRange As DateRange
	Private BudgetRange As DateRange

	Private ReadOnly Property HaveBudget As Boolean
		Get
			Return BudgetRange IsNot Nothing
		End Get
	End Property

	Private _RevenueAccount As Account

	''' <summary>
	''' Caches the first income account in the flattened account tree; if there is none, the field
	''' stays Nothing and the search repeats on each read.
	''' </summary>
	Private ReadOnly Property RevenueAccount As Account
		Get
			If _RevenueAccount Is Nothing Then
				_RevenueAccount = Model.Accounts.Flatten().Where(Function(x) x.AccountType = AccountTypeEnum.Income).FirstOrDefault()
			End If
			Return _RevenueAccount
		End Get
	End Property

	''' <summary>
	''' Worksheet column positions. With N ranges the layout is Name, N Rate/Amount pairs, ITD,
	''' budget Rate, budget Amount, Balance. For example, with 3 ranges FirstYear = Name+1, ITD =
	''' Name+7, Budget = Name+8 and Balance = Name+10.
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

	Private ColIndex As ColumnIndexes

	''' <summary>
	''' Node of the report's row tree; values and rates are keyed by a range's DateKey, and a key
	''' that was never set reads as 0.
	''' </summary>
	Private Class LineItem
		Public Property id As String
		Public Property Parent As LineItem
		Public Property IsIndirect As Boolean

		Public Property Name As String
		Public Property FullName As String

		Private _Values As New Dictionary(Of String, Double)
		Private _Rates As New Dictionary(Of String, Double)

		''' <summary>
		''' Row holding this item's total (or its single value row for a leaf), set while writing
		''' and read by parent totals, WriteFee and WriteFundedAmount.
		''' </summary>
		Public Property TotalRow As Integer

		Public ReadOnly Property Items As LineItemList
			Get
				If _Items Is Nothing Then
					_Items = New LineItemList(Me)
				End If
				Return _Items
			End Get
		End Property
		Private _Items As LineItemList

		''' <summary>
		''' Depth in the tree: items whose parent is Nothing (those in the root list) are level 0,
		''' and each nesting step adds 1; used for name indentation.
		''' </summary>
		Public ReadOnly Property Level As Integer
			Get
				If _Parent Is Nothing Then
					Return 0
				Else
					Return _Parent.Level + 1
				End If
			End Get
		End Property

		''' <summary>
		''' True when any stored value is nonzero; a parent with children uses this to decide
		''' whether to write an extra "Other" row for its own amounts.
		''' </summary>
		Public ReadOnly Property HasValue As Boolean
			Get
				For Each Value As Double In _Values.Values
					If Value <> 0.0# Then
						Return True
					End If
				Next
				Return False
			End Get
		End Property

		Public Sub SetValue(Key As String, Value As Double)
			If _Values.ContainsKey(Key) Then
				_Values(Key) = Value
			Else
				_Values.Add(Key, Value)
			End If
		End Sub

		''' <summary>
		''' Unlike SetValue, this accumulates, so several allocations or accounts can be summed
		''' under one range key.
		''' </summary>
		Public Sub AddValue(Key As String, Value As Double)
			If _Values.ContainsKey(Key) Then
				_Values(Key) += Value
			Else
				_Values.Add(Key, Value)
			End If
		End Sub

		Public Function GetValue(Key As String) As Double
			If _Values.ContainsKey(Key) Then
				Return _Values(Key)
			End If
			Return 0.0#
		End Function

		Public Sub SetRate(Key As String, Value As Double)
			If _Rates.ContainsKey(Key) Then
				_Rates(Key) = Value
			Else
				_Rates.Add(Key, Value)
			End If
		End Sub

		Public Function GetRate(Key As String) As Double
			If _Rates.ContainsKey(Key) Then
				Return _Rates(Key)
			End If
			Return 0.0#
		End Function

	End Class

	Private Class LineItemList
		Inherits List(Of LineItem)

		Private _Owner As LineItem

		Public Sub New(Owner As LineItem)
			_Owner = Owner
		End Sub

		''' <summary>
		''' Walks a colon-separated path, matching each segment case-insensitively and creating any
		''' missing node. For example, "A:B:C" finds or adds A, then B under A, and returns C under
		''' B. Only the returned leaf is handed back, so callers set flags such as IsIndirect on the
		''' leaf only.
		''' </summary>
		Public Function AddItem(FullName As String) As LineItem
			Dim Names() As String = FullName.Split(":"c)
			Dim _Index As Integer = IndexOfName(Names(0))
			If Names.Length > 1 Then
				If _Index >= 0 Then
					' Strips the first segment plus its colon and recurses into the matching
					' child's list.
					Return Me(_Index).Items.AddItem(FullName.Substring(Names(0).Length + 1))
				Else
					Dim Item As New LineItem
					Item.Name = Names(0)
					Item.Parent = _Owner
					Me.Add(Item)
					Return Item.Items.AddItem(FullName.Substring(Names(0).Length + 1))
				End If
			Else
				If _Index >= 0 Then
					Return Me(_Index)
				Else
					Dim Item As New LineItem
					Item.Name = Names(0)
					Item.Parent = _Owner
					Me.Add(Item)
					Return Item
				End If
			End If
		End Function

		''' <summary>
		''' Same path walk as AddItem but read-only; returns Nothing as soon as any segment is not
		''' found.
		''' </summary>
		Public Function FindItem(FullName As String) As LineItem
			Dim Names() As String = FullName.Split(":"c)
			Dim _Index As Integer = IndexOfName(Names(0))
			If _Index < 0 Then
				Return Nothing
			End If
			If Names.Length > 1 Then
				Return Me(_Index).Items.FindItem(FullName.Substring(Names(0).Length + 1))
			Else
				Return Me(_Index)
			End If
		End Function

		''' <summary>
		''' Linear, case-insensitive search by Name; returns -1 when absent.
		''' </summary>
		Public Function IndexOfName(Name As String) As Integer
			For _Index As Integer = 0 To Count - 1
				If String.Compare(Me(_Index).Name, Name, True) = 0 Then
					Return _Index
				End If
			Next
			Return -1
		End Function

	End Class

	Private LineItems As LineItemList

	''' <summary>
	''' Always reports actual rates and ignores assignments, in line with SupportsRateType being
	''' False.
	''' </summary>
	Public Overrides Property RateType As RateTypeEnum
		Get
			Return RateTypeEnum.Actual
		End Get
		Set(value As RateTypeEnum)
		End Set
	End Property

	Public Overrides ReadOnly Property SupportsRateType As Boolean
		Get
			Return False
		End Get
	End Property

	Public Overrides ReadOnly Property SupportsBudgetYear As Boolean
		Get
			Return False
		End Get
	End Property

	Public Overrides ReadOnly Property SupportsDateRange As Boolean
		Get
			Return False
		End Get
	End Property

	Public Overrides ReadOnly Property SupportsEndDate As Boolean
		Get
			Return True
		End Get
	End Property

	Private Function DateRangeFromYear(Year As Integer) As DateRange
		Return New DateRange(New DateTime(Year, 1, 1), New DateTime(Year, 12, 31))
	End Function

	Private Ranges As List(Of DateRange)

	''' <summary>
	''' Returns False without touching prior results when no job is selected; otherwise rebuilds
	''' Ranges, budget data and the whole LineItem tree from scratch.
	''' </summary>
	Public Overrides Function Calculate() As Boolean
		If SelectedJob Is Nothing Then Return False

		RowTypes.Clear()
		LineItems = New LineItemList(Nothing)

		BudgetRange = New DateRange(New Date(2500, 1, 1), New Date(2500, 12, 31))

		Dim LastYear As Integer = EndDate.Year

		Ranges = New List(Of DateRange)
		' Full calendar years run from the inception year up to the year before EndDate's year.
		' For a span of 50 years or more, only the final partial year is kept.
		If LastYear - SelectedJob.InceptionDate.Year < 50 Then
			For _Year As Integer = SelectedJob.InceptionDate.Year To LastYear - 1
				Ranges.Add(DateRangeFromYear(_Year))
			Next
		End If
		' The last range runs from January 1 of EndDate's year to EndDate itself. For example,
		' inception year Y and end year Y+2 give ranges Y, Y+1 and Y+2 (partial).
		Ranges.Add(New DateRange(New DateTime(LastYear, 1, 1), EndDate))

		' Data must be loaded and actual rates calculated for every range before LoadDetail and
		' LoadAllocation read amounts and rates below.
		For Each Range As DateRange In Ranges
			Dim Query As New SingleJobAccountQuery
			Query.DateRange = Range
			Query.JobId = SelectedJob.id
			Query.LoadData()
			Services.Model.CalculateRates(Query.DateRange, RateTypeEnum.Actual)
		Next

		' Writes each estimated direct cost into the data store under BudgetRange, keyed by
		' account id, so GetJobAmount(BudgetRange, ...) returns it as the budget amount.
		For Each Item As KeyValuePair(Of String, Decimal) In SelectedJob.DirectCostEstimate
			Services.Data.JobAccountAmount(BudgetRange, SelectedJob.id, Item.Key) = Item.Value
		Next

		' The contract ceiling becomes budgeted revenue only when an income account exists and the
		' ceiling is nonzero.
		If RevenueAccount IsNot Nothing AndAlso SelectedJob.ContractCeiling <> 0.0# Then
			Services.Data.JobAccountAmount(BudgetRange, SelectedJob.id, RevenueAccount.id) = SelectedJob.ContractCeiling
		End If

		' Insertion order fixes row order: Contract Costs (Direct, then Indirect), Fee, Revenue.
		' Fee has no values of its own; WriteFee overwrites its row with formulas.
		LineItems.AddItem("Contract Costs")
		Dim CostItem As LineItem = LineItems.AddItem("Contract Costs:Direct Costs")
		LineItems.AddItem("Contract Costs:Indirect Costs").IsIndirect = True

		LineItems.AddItem("Fee")
		Dim RevenueItem As LineItem = LineItems.AddItem("Revenue")

		' Direct pools add their account subtree under Direct Costs; indirect pools each become
		' one line under Indirect Costs. Other pool classes are ignored.
		For Each Pool As CostPool In Services.Model.CostPools
			If Pool.PoolClass = PoolClassEnum.Direct Then
				LoadDetail(CostItem, Pool.Account)
			ElseIf Pool.PoolClass = PoolClassEnum.Indirect Then
				LoadAllocation(Pool)
			End If
		Next

		' Every top-level income account and its descendants are summed into the single Revenue
		' item, so revenue appears as one row with no detail.
		For Each Account As Account In Services.Model.Accounts
			If Account.AccountType = AccountTypeEnum.Income Then
				RollupDetail(RevenueItem, Account)
			End If
		Next

		Return True

	End Function

	''' <summary>
	''' Adds a new child for each account without checking for an existing name, then recurses so
	''' the line tree mirrors the account tree.
	''' </summary>
	Private Sub LoadDetail(ParentItem As LineItem, Account As Account)
		Dim Item As New LineItem
		Item.Name = Account.Name
		Item.Parent = ParentItem
		For Each Range As DateRange In Ranges
			Item.SetValue(Range.DateKey, Account.GetJobAmount(Range, SelectedJob.id))
		Next
		If HaveBudget Then
			Item.SetValue(BudgetRange.DateKey, Account.GetJobAmount(BudgetRange, SelectedJob.id))
		End If
		ParentItem.Items.Add(Item)

		For Each Child As Account In Account.Accounts
			LoadDetail(Item, Child)
		Next

	End Sub

	''' <summary>
	''' One line per pool, holding the pool's rate and the summed allocation for each range. Actual
	''' ranges use actual rates; the budget column uses the Budget rate type, as the sheet's
	''' footnote states.
	''' </summary>
	Protected Sub LoadAllocation(Pool As CostPool)
		Dim Item As LineItem = LineItems.AddItem($"Contract Costs:Indirect Costs:{Pool.ShortName}")
		Item.IsIndirect = True

		' Components flagged IsAllocated are left out of the sum.
		Dim Components As New List(Of CostComponent)
		For Each BaseComponent As CostComponent In Pool.BaseComponents
			If Not BaseComponent.IsAllocated Then
				Components.Add(BaseComponent)
			End If
		Next

		For Each Range As DateRange In Ranges
			Item.SetRate(Range.DateKey, Pool.GetRate(Range, RateTypeEnum.Actual))
			For Each Component As CostComponent In Components
				Item.AddValue(Range.DateKey, Component.GetAllocation(Range, RateTypeEnum.Actual, SelectedJob.id))
			Next
		Next

		If HaveBudget Then
			Item.SetRate(BudgetRange.DateKey, Pool.GetRate(BudgetRange, RateTypeEnum.Budget))
			For Each Component As CostComponent In Components
				Item.AddValue(BudgetRange.DateKey, Component.GetAllocation(BudgetRange, RateTypeEnum.Budget, SelectedJob.id))
			Next
		End If

	End Sub

	''' <summary>
	''' Unlike LoadDetail, this adds every account's amounts into the same item instead of creating
	''' child lines.
	''' </summary>
	Private Sub RollupDetail(Item As LineItem, Account As Account)

		For Each Range As DateRange In Ranges
			Item.AddValue(Range.DateKey, Account.GetJobAmount(Range, SelectedJob.id))
		Next
		If HaveBudget Then
			Item.AddValue(BudgetRange.DateKey, Account.GetJobAmount(BudgetRange, SelectedJob.id))
		End If

		For Each Child As Account In Account.Accounts
			RollupDetail(Item, Child)
		Next

	End Sub

	Public Overrides Sub OnInitParameters()
		_Title = "Contract Status - Cost Summary"
	End Sub

	Private ws As IWorksheet

	Private FundedRow As Integer

	''' <summary>
	''' Order matters: columns depend on Ranges.Count from Calculate, and WriteFee and
	''' WriteFundedAmount depend on TotalRow values set by WriteItems.
	''' </summary>
	Public Overrides Sub OnBuildReport()
		ws = Worksheet

		HeaderCols = 2
		DataCols = 10

		ColIndex = New ColumnIndexes
		ColIndex.Name = FirstHeaderCol
		ColIndex.FirstYear = FirstHeaderCol + 1
		' Each range takes two columns (rate, amount) ahead of ITD.
		ColIndex.ITD = ColIndex.FirstYear + 2 * Ranges.Count
		ColIndex.Budget = ColIndex.ITD + 1
		ColIndex.Balance = ColIndex.Budget + 2

		ColIndex.RateColumns = New List(Of Integer)
		ColIndex.AmountColumns = New List(Of Integer)
		For _col As Integer = 0 To Ranges.Count - 1
			ColIndex.RateColumns.Add(ColIndex.FirstYear + 2 * _col)
			ColIndex.AmountColumns.Add(ColIndex.FirstYear + 2 * _col + 1)
		Next
		' Amount columns cover every range amount, ITD, Balance and the budget amount; totals and
		' fee formulas are written only in these columns, and rate columns are never summed.
		ColIndex.AmountColumns.Add(ColIndex.ITD)
		ColIndex.AmountColumns.Add(ColIndex.Balance)
		ColIndex.RateColumns.Add(ColIndex.Budget)
		ColIndex.AmountColumns.Add(ColIndex.Budget + 1)

		WriteHeader()

		r = LastHeaderRow + 1

		WriteItems()
		WriteFee()
		WriteFundedAmount()

		LastDataCol = ColIndex.Balance
		LastDataRow = r
	End Sub

	''' <summary>
	''' Styles each recorded total row from FirstYear to Balance, then formats rate columns as
	''' percentages and amount columns as currency over the data rows.
	''' </summary>
	Public Overrides Sub ApplyStyles()
		For Each _row As Integer In RowTypes.Keys
			SetStyle(_row, ColIndex.FirstYear, _row, ColIndex.Balance, RowTypes(_row))
		Next
		For Each _col As Integer In ColIndex.RateColumns
			ws.Cells(FirstDataRow, _col, LastDataRow, _col).NumberFormat = FormatStrings.Percentage
		Next
		For Each _col As Integer In ColIndex.AmountColumns
			ws.Cells(FirstDataRow, _col, LastDataRow, _col).NumberFormat = FormatStrings.Currency
		Next
	End Sub

	''' <summary>
	''' Writes the job name and the period line above FirstHeaderRow, optionally reserves rows for
	''' the funding block, then writes the two column-heading rows. HeaderRows is derived from where
	''' writing stops.
	''' </summary>
	Private Sub WriteHeader()
		Dim RowIndex As Integer = FirstHeaderRow - 1

		ws.Cells(RowIndex, ColIndex.Name).Value = StringUtil.ReportText(SelectedJob.Name, False)
		ws.Cells(RowIndex, ColIndex.Name).Font.Bold = True
		ws.Cells(RowIndex, ColIndex.Name, RowIndex, ColIndex.Balance).Merge()
		ws.Cells(RowIndex, ColIndex.Name, RowIndex, ColIndex.Balance).HorizontalAlignment = HAlign.Center

		ws.Cells(RowIndex + 1, ColIndex.Name).Value = $"Contract Inception through {EndDate:MMMMM d, yyyy}"
		ws.Cells(RowIndex + 1, ColIndex.Name, RowIndex + 1, ColIndex.Balance).Merge()
		ws.Cells(RowIndex + 1, ColIndex.Name, RowIndex + 1, ColIndex.Balance).HorizontalAlignment = HAlign.Center

		RowIndex += 3

		' FundedRow is set only when a funded amount or ceiling is nonzero; WriteFundedAmount
		' later writes into these reserved rows.
		If SelectedJob.TotalFundedAmount <> 0.0# OrElse SelectedJob.ContractCeiling <> 0.0# Then

			FundedRow = RowIndex
			RowIndex += 4 ' Leave room for the funded amount block
		End If

		' Each year heading is merged across its Rate/Amount pair, with those two labels on the
		' next row.
		For _col As Integer = 0 To Ranges.Count - 1
			ws.Cells(RowIndex, ColIndex.FirstYear + 2 * _col).Value = Ranges(_col).End.Year
			ws.Cells(RowIndex, ColIndex.FirstYear + 2 * _col, RowIndex, ColIndex.FirstYear + 2 * _col + 1).Merge()
			ws.Cells(RowIndex + 1, ColIndex.FirstYear + 2 * _col).Value = "Rate"
			ws.Cells(RowIndex + 1, ColIndex.FirstYear + 2 * _col + 1).Value = "Amount"
		Next

		ws.Cells(RowIndex, ColIndex.Budget).Value = "Budget"
		ws.Cells(RowIndex, ColIndex.Budget, RowIndex, ColIndex.Budget + 1).Merge()
		ws.Cells(RowIndex + 1, ColIndex.Budget).Value = "Rate"
		ws.Cells(RowIndex + 1, ColIndex.Budget + 1).Value = "Amount"

		' The "Account", "ITD" and "Balance" labels share the Rate/Amount row, and that row is
		' underlined.
		RowIndex += 1

		ws.Cells(RowIndex, ColIndex.Name).Value = "Account"
		ws.Cells(RowIndex, ColIndex.ITD).Value = "ITD"
		ws.Cells(RowIndex, ColIndex.Balance).Value = "Balance"
		ws.Cells(RowIndex, ColIndex.Name, RowIndex, ColIndex.Balance).Font.Underline = UnderlineStyle.Single
		ws.Cells(RowIndex - 1, ColIndex.Name, RowIndex, ColIndex.Balance).HorizontalAlignment = HAlign.Center
		RowIndex += 1

		HeaderRows = RowIndex - FirstHeaderRow

	End Sub

	''' <summary>
	''' Writes each top-level item in tree order, then leaves one blank row after the last.
	''' </summary>
	Private Sub WriteItems()
		Dim RowList As New IntegerRange
		For Each Item As LineItem In LineItems
			WriteItem(Item)
			RowList.Add(Item.TotalRow)
		Next
		' The final position of r becomes LastDataRow in OnBuildReport.
		r += 1
	End Sub

	''' <summary>
	''' A parent writes a heading row, then its children, then an optional "Other" row for its own
	''' values, then a total row summing those rows. A leaf writes one value row that also serves as
	''' its TotalRow.
	''' </summary>
	Private Sub WriteItem(Item As LineItem)
		If Item.Items.Count > 0 Then
			ws.Cells(r, ColIndex.Name).Value = Indent(Item.Name, Item.Level)
			r += 1
			Dim RowList As New IntegerRange
			For Each Child As LineItem In Item.Items
				WriteItem(Child)
				If Child.TotalRow > 0 Then
					RowList.Add(Child.TotalRow)
				End If
			Next
			' Only DirectCost account lines can hold values and children at once, since LoadDetail
			' sets amounts on every account node; the "Other" row keeps those amounts inside the
			' parent total.
			If Item.HasValue Then
				WriteValues(Item, Indent(Item.Name & " - Other", 1))
				RowList.Add(r)
				r += 1
			End If
			' TotalRow is set before WriteTotal because WriteTotal writes at the current r.
			' WriteTotal advances r, and the extra step below leaves a blank row after each total.
			Item.TotalRow = r
			WriteTotal(Indent("Total " & Item.Name, Item.Level), RowList)
			r += 1
		Else
			WriteValues(Item)
			Item.TotalRow = r
			r += 1
		End If
	End Sub
	''' <summary>
	''' Writes one data row: a rate cell (indirect items only) and an amount cell per range, an ITD
	''' formula summing those amount cells, such as "=C9+E9+G9", then the budget cells and Balance.
	''' </summary>
	Private Sub WriteValues(Item As LineItem, Optional Rename As String = "")

		If String.IsNullOrEmpty(Rename) Then
			ws.Cells(r, ColIndex.Name).Value = Indent(Item.Name, Item.Level)
		Else
			ws.Cells(r, ColIndex.Name).Value = Indent(Rename, Item.Level)
		End If

		Dim ITDFormula As New System.Text.StringBuilder
		For ColNumber As Integer = 0 To Ranges.Count - 1
			Dim Key As String = Ranges(ColNumber).DateKey
			If Item.IsIndirect Then
				ws.Cells(r, ColIndex.FirstYear + 2 * ColNumber).Value = Item.GetRate(Key)
			End If
			ws.Cells(r, ColIndex.FirstYear + 2 * ColNumber + 1).Value = Item.GetValue(Key)
			If ColNumber = 0 Then
				ITDFormula.Append("=")
			Else
				ITDFormula.Append("+")
			End If
			ITDFormula.Append(ws.Cells(r, ColIndex.FirstYear + 2 * ColNumber + 1).Address)
		Next
		ws.Cells(r, ColIndex.ITD).Formula = ITDFormula.ToString

		' Budget cells are skipped until Calculate has set BudgetRange; the budget rate is written
		' only for indirect lines.
		If Item.IsIndirect AndAlso HaveBudget Then
			ws.Cells(r, ColIndex.Budget).Value = Item.GetRate(BudgetRange.DateKey)
		End If
		If HaveBudget Then
			ws.Cells(r, ColIndex.Budget + 1).Value = Item.GetValue(BudgetRange.DateKey)
		End If

		' Balance is budget amount minus ITD. For example, budget 100,000 and ITD 60,000 give
		' 40,000.
		ws.Cells(r, ColIndex.Balance).Formula = $"={ws.Cells(r, ColIndex.Budget + 1).Address}-{ws.Cells(r, ColIndex.ITD).Address}"

	End Sub

	''' <summary>
	''' Writes a total row over the given rows in each amount column and records the row's type for
	''' ApplyStyles, then advances r.
	''' </summary>
	Private Sub WriteTotal(Name As String, RowList As IntegerRange, Optional TotalType As String = "subtotal")
		ws.Cells(r, ColIndex.Name).Value = Name
		For Each Column As Integer In ColIndex.AmountColumns
			' Contiguous rows use one SUM range; otherwise the cells are chained with "+", such as
			' "=D12+D15+D20".
			If RowList.IsContiguous Then
				ws.Cells(r, Column).Formula = $"=SUM({ws.Cells(RowList.First, Column).Address}:{ws.Cells(RowList.Last, Column).Address})"
			Else
				Dim Formula As New System.Text.StringBuilder
				For _index As Integer = 0 To RowList.Count - 1
					If _index > 0 Then
						Formula.Append("+")
					Else
						Formula.Append("=")
					End If
					Formula.Append(ws.Cells(RowList(_index), Column).Address)
				Next
				ws.Cells(r, Column).Formula = Formula.ToString
			End If
		Next
		RowTypes.Add(r, TotalType)
		r += 1
	End Sub

	''' <summary>
	''' Overwrites the Fee row's amount columns with Revenue total minus Contract Costs total, so it
	''' must run after WriteItems has set those TotalRow values.
	''' </summary>
	Private Sub WriteFee()
		Dim FeeRow As Integer = LineItems.FindItem("Fee").TotalRow
		Dim RevenueRow As Integer = LineItems.FindItem("Revenue").TotalRow
		Dim CostRow As Integer = LineItems.FindItem("Contract Costs").TotalRow
		For Each Column As Integer In ColIndex.AmountColumns
			ws.Cells(FeeRow, Column).Formula = $"={ws.Cells(RevenueRow, Column).Address}-{ws.Cells(CostRow, Column).Address}"
		Next
	End Sub

	''' <summary>
	''' Fills the rows reserved at FundedRow, starting in the ITD column: a heading row, a Funded
	''' Amount row and a Contract Value row. Utilized is Revenue ITD divided by the amount, and
	''' Remaining is 1 minus that. For example, ITD revenue of 250,000 against 1,000,000 gives 25%
	''' and 75%.
	''' </summary>
	Private Sub WriteFundedAmount()
		If SelectedJob.TotalFundedAmount > 0.0# OrElse SelectedJob.ContractCeiling > 0.0# Then
			Dim RevenueRow As Integer = LineItems.FindItem("Revenue").TotalRow
			Dim RowIndex As Integer = FundedRow
			Dim FundedCol As Integer = ColIndex.ITD

			ws.Cells(RowIndex, FundedCol + 1).Value = "Amount"
			ws.Cells(RowIndex, FundedCol + 2).Value = "Utilized"
			ws.Cells(RowIndex, FundedCol + 3).Value = "Remaining"
			ws.Cells(RowIndex, FundedCol, RowIndex, FundedCol + 3).Font.Bold = True
			ws.Cells(RowIndex, FundedCol, RowIndex, FundedCol + 3).HorizontalAlignment = HAlign.Center
			ws.Cells(RowIndex + 1, FundedCol, RowIndex + 2, FundedCol + 3).HorizontalAlignment = HAlign.Right
			RowIndex += 1

			ws.Cells(RowIndex, FundedCol).Value = "Funded Amount"
			ws.Cells(RowIndex, FundedCol + 1).Value = SelectedJob.TotalFundedAmount

			' A funded amount that is not positive gets zeros instead of a formula, which avoids
			' dividing by zero.
			If SelectedJob.TotalFundedAmount > 0.0# Then
				ws.Cells(RowIndex, FundedCol + 2).Formula = $"={ws.Cells(RevenueRow, ColIndex.ITD).Address}/{ws.Cells(RowIndex, FundedCol + 1).Address}"
				ws.Cells(RowIndex, FundedCol + 3).Formula = $"=1-{ws.Cells(RowIndex, FundedCol + 2).Address}"
			Else
				ws.Cells(RowIndex, FundedCol + 2).Value = 0
				ws.Cells(RowIndex, FundedCol + 3).Value = 0
			End If

			ws.Cells(RowIndex, FundedCol).Font.Bold = True
			ws.Cells(RowIndex, FundedCol + 1).NumberFormat = FormatStrings.Currency
			ws.Cells(RowIndex, FundedCol + 2).NumberFormat = FormatStrings.Percentage
			ws.Cells(RowIndex, FundedCol + 3).NumberFormat = FormatStrings.Percentage

			RowIndex += 1

			' Same Utilized/Remaining calculation, measured against the contract ceiling instead
			' of the funded amount.
			ws.Cells(RowIndex, FundedCol).Value = "Contract Value"
			ws.Cells(RowIndex, FundedCol + 1).Value = SelectedJob.ContractCeiling
			If SelectedJob.ContractCeiling > 0.0# Then
				ws.Cells(RowIndex, FundedCol + 2).Formula = $"={ws.Cells(RevenueRow, ColIndex.ITD).Address}/{ws.Cells(RowIndex, FundedCol + 1).Address}"
				ws.Cells(RowIndex, FundedCol + 3).Formula = $"=1-{ws.Cells(RowIndex, FundedCol + 2).Address}"
			Else
				ws.Cells(RowIndex, FundedCol + 2).Value = 0
				ws.Cells(RowIndex, FundedCol + 3).Value = 0
			End If
			ws.Cells(RowIndex, FundedCol).Font.Bold = True

			ws.Cells(RowIndex, FundedCol + 1).NumberFormat = FormatStrings.Currency
			ws.Cells(RowIndex, FundedCol + 2).NumberFormat = FormatStrings.Percentage
			ws.Cells(RowIndex, FundedCol + 3).NumberFormat = FormatStrings.Percentage

		End If

	End Sub

	Private Sub WriteFundedAmount_ORIG()
		If SelectedJob.TotalFundedAmount > 0.0# Then
			Dim RowIndex As Integer = FundedRow
			Dim RevenueRow As Integer = LineItems.FindItem("Revenue").TotalRow
			Dim FirstFundedCol As Integer = ColIndex.ITD
			Dim LastFundedCol As Integer = ColIndex.Balance - 1
			Dim FundedAmountCol As Integer = ColIndex.Balance

			ws.Cells(RowIndex, FirstFundedCol).Value = "Funded Amount:"
			ws.Cells(RowIndex, FirstFundedCol, RowIndex, LastFundedCol).Merge()
			ws.Cells(RowIndex, FirstFundedCol, RowIndex, LastFundedCol).HorizontalAlignment = HAlign.Right
			ws.Cells(RowIndex, FundedAmountCol).Value = SelectedJob.TotalFundedAmount
			ws.Cells(RowIndex, FundedAmountCol).NumberFormat = FormatStrings.Currency
			ws.Cells(RowIndex, FirstFundedCol, RowIndex, FundedAmountCol).Font.Bold = True

			ws.Cells(RowIndex + 1, FirstFundedCol).Value = "Funded Amount Utilized:"
			ws.Cells(RowIndex + 1, FirstFundedCol, RowIndex + 1, LastFundedCol).Merge()
			ws.Cells(RowIndex + 1, FirstFundedCol, RowIndex + 1, LastFundedCol).HorizontalAlignment = HAlign.Right
			ws.Cells(RowIndex + 1, FundedAmountCol).Formula = $"={ws.Cells(RevenueRow, ColIndex.ITD).Address}/{ws.Cells(RowIndex, ColIndex.Balance).Address}"
			ws.Cells(RowIndex + 1, FundedAmountCol).NumberFormat = FormatStrings.Percentage
			ws.Cells(RowIndex + 1, FirstFundedCol, RowIndex + 1, FundedAmountCol).Font.Bold = True


			ws.Cells(RowIndex + 2, FirstFundedCol).Value = "Funded Amount Remaining:"
			ws.Cells(RowIndex + 2, FirstFundedCol, RowIndex + 2, LastFundedCol).Merge()
			ws.Cells(RowIndex + 2, FirstFundedCol, RowIndex + 2, LastFundedCol).HorizontalAlignment = HAlign.Right
			ws.Cells(RowIndex + 2, FundedAmountCol).Formula = $"=1-{ws.Cells(RowIndex + 1, FundedAmountCol).Address}"
			ws.Cells(RowIndex + 2, FundedAmountCol).NumberFormat = FormatStrings.Percentage
			ws.Cells(RowIndex + 2, FirstFundedCol, RowIndex + 2, FundedAmountCol).Font.Bold = True
		End If
	End Sub

	''' <summary>
	''' Writes the two-line footnote three rows below the report's last row.
	''' </summary>
	Public Overrides Sub WriteNote()
		Dim RowIndex As Integer = LastRow + 3
		ws.Cells(RowIndex, FirstCol).Value = "* Budget indirect costs are calculated using the provisional rates"
		ws.Cells(RowIndex + 1, FirstCol).Value = "  all other indirect costs are calculated using the actual rates"

	End Sub

	''' <summary>
	''' The leading apostrophe makes the spreadsheet keep the date as text. The rate type label is
	''' skipped here because SupportsRateType is False.
	''' </summary>
	Public Overrides Sub WriteTitle(ByVal Worksheet As SpreadsheetGear.IWorksheet, ByVal Title As String)

		'Write the date
		Worksheet.Cells(FirstRow, FirstCol).Value = "'" & Me.ReportDate.ToString("MM/dd/yyyy")

		'Left justify the date
		Worksheet.Cells(FirstRow, FirstCol).HorizontalAlignment = SpreadsheetGear.HAlign.Left

		'Basis
		If Not String.IsNullOrEmpty(Me.ReportBasis) Then
			Worksheet.Cells(FirstRow + 1, FirstCol).Value = Me.ReportBasis & " Basis"
		End If

		'Rate type
		If SupportsRateType Then

			If TotalCols > 3 Then
				Worksheet.Cells(FirstRow, LastCol).Value = Me.RateType.ToString() & " Rates"
			End If
		End If

		'Title
		Worksheet.Cells(FirstTitleRow, FirstCol).Value = Title
		Worksheet.Cells(FirstTitleRow, FirstCol).Font.Size = Worksheet.WorkbookSet.DefaultFontSize * 1.2 '1.2 times larger
		'Write the organization
		Worksheet.Cells(FirstTitleRow + 1, FirstCol).Value = Services.Model.Company.Name

		'Center the titles
		For RowCount As Integer = 0 To 2
			' Three title rows, starting at FirstTitleRow, are merged across the sheet only when
			' it spans more than two columns; all three are bolded and centered either way.
			If LastCol > FirstCol + 1 Then
				Worksheet.Cells(FirstTitleRow + RowCount, FirstCol, FirstTitleRow + RowCount, LastCol).Merge()
			End If
			Worksheet.Cells(FirstTitleRow + RowCount, FirstCol).Font.Bold = True
			Worksheet.Cells(FirstTitleRow + RowCount, FirstCol).HorizontalAlignment = SpreadsheetGear.HAlign.Center
		Next

	End Sub

End Class
