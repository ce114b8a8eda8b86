' Builds a one-job spreadsheet that sets budgeted contract costs beside actual costs up to an end
' date, with a remaining column for each pair. OnInitParameters picks the end date and date range
' from the budget period. Calculate recomputes disbursement rates, loads job account data,
' collects actual labor per employee into ActualLaborDist and recalculates the budget.
' OnBuildReport then drives a RowWriter whose child, label, detail and total callbacks walk from
' Contract Costs through cost pools and accounts down to employee labor rows. The callbacks write
' into the worksheet and columns set there, so Calculate has to run before the report is built.
Imports CALTATEC.Core
Imports SpreadsheetGear
Imports System.Data.SQLite
Imports System.Text
Imports System.Xml
Imports System.Web

Public Class BudgetJobToActual
	Inherits Report

	''' <summary>
	''' The budget supplies the model, the period, the database connection and the rates that every
	''' later step reads, so it must be set before OnInitParameters runs.
	''' </summary>
	Public Sub New(ByVal Budget As Budget)
		Me.Budget = Budget
	End Sub

	Private _Budget As Budget
	Public Property Budget As Budget
		Get
			Return Me._Budget
		End Get
		Set(ByVal value As Budget)
			Me._Budget = value
		End Set
	End Property

	''' <summary>
	''' Tells the caller which parameters to offer: a single job and an end date, but no budget year
	''' or free date range.
	''' </summary>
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

	Public Overrides ReadOnly Property SupportsSingleJob As Boolean
		Get
			Return True
		End Get
	End Property

	Public Overrides ReadOnly Property SupportsEndDate As Boolean
		Get
			Return True
		End Get
	End Property

	Public Overrides Sub OnInitParameters()
		Me._Title = "Contract Budget v Actual"
		Me.ReportName = Me.Title
		Me._Model = Me.Budget.Model
		' Today becomes the end date only when it is strictly after the budget start and no later
		' than the budget end; on the start day itself, or outside the period, the whole budget
		' period is used instead.
		If DateTime.Today > Me.Budget.BudgetStart AndAlso DateTime.Today <= Me.Budget.BudgetEnd Then
			Me._EndDate = DateTime.Today
		Else
			Me._EndDate = Me.Budget.BudgetEnd
		End If
		Me._DateRange = New DateRange(Me.Budget.BudgetStart, Me._EndDate)
	End Sub

	Public Overrides Function Calculate() As Boolean
		' An end date chosen by the user replaces the range only when it falls inside the budget
		' period; otherwise the range set earlier is kept unchanged.
		If Me._EndDate >= Me.Budget.BudgetStart AndAlso Me._EndDate <= Me.Budget.BudgetEnd Then
			Me._DateRange = New DateRange(Me.Budget.BudgetStart, Me._EndDate)
		End If

		' Rates are computed for the same range that OnDetail later passes to GetRate and
		' GetJobAllocation for the actual columns.
		Services.Model.CalculateRates(Me.DateRange, RateTypeEnum.Disbursement)
		Dim Query As New JobAccountQuery
		Query.DateRange = Me.DateRange
		Query.LoadData()

		' The labor distribution must exist before the report is built, because GetLaborData
		' filters ActualLaborDist for every labor account.
		Me.LoadActualLaborDist()
		Me.Budget.CalculateAll(Nothing)

		Return True
	End Function

	''' <summary>
	''' Created and prepared on first use, then reused for each labor account with only its
	''' parameter values changed.
	''' </summary>
	Private LaborDataCommand As SQLiteCommand
	''' <summary>
	''' Merges budget and actual labor for one account: first one row per budgeted employee, with
	''' actuals matched by account and name, then one row per employee who has actuals but no budget
	''' entry. For example, with budget rows for Ann and Bob and actuals for Ann and Cy, the result
	''' is Ann with both, Bob with zero actuals, and Cy with zero budget.
	''' </summary>
	Private Function GetLaborData(ByVal AccountId As String, ByVal JobId As String) As DataTable
		Dim Result As New DataTable
		Result.Columns.Add("Name", GetType(String))
		Result.Columns.Add("BudgetHours", GetType(Decimal))
		Result.Columns.Add("BudgetAmount", GetType(Decimal))
		Result.Columns.Add("ActualHours", GetType(Decimal))
		Result.Columns.Add("ActualAmount", GetType(Decimal))

		Dim Emps As New HashSet(Of String)
		For Each r As DataRow In Me.GetBudgetLaborData(AccountId, JobId).Rows
			Dim dr = Result.Rows.Add(r("Name"), r("TotalHours"), r("TotalPay"), 0D, 0D)

			' Single quotes in the name are doubled so the DataTable.Select filter stays valid.
			' LoadActualAccountLaborData adds one row per distinct name each time it loads an
			' account, so the first match holds that employee's totals.
			Dim As1Rows = Me.ActualLaborDist.Select(String.Format("AccountId='{0}' and Name='{1}'", AccountId, r("Name").ToString.Replace("'", "''")))
			If As1Rows.Length > 0 Then
				' Only matched names are recorded, so the second pass can skip employees already
				' shown with their actuals.
				Emps.Add(r("Name"))
				dr("ActualHours") = As1Rows(0)("Quantity")
				dr("ActualAmount") = As1Rows(0)("Amount")
			End If
		Next

		' Actual rows are already limited to the selected job when they are loaded, so filtering
		' by account is enough here; rows with an empty name are dropped.
		For Each xr In Me.ActualLaborDist.Select(String.Format("AccountId='{0}'", AccountId))
			Dim Emp As String = DBUtil.GetRowValue(xr, "Name", "")
			If Not String.IsNullOrEmpty(Emp) AndAlso Not Emps.Contains(Emp) Then
				Result.Rows.Add(Emp, 0D, 0D, xr("Quantity"), xr("Amount"))
			End If
		Next
		Return Result
	End Function

	''' <summary>
	''' Sums the entry hours for each employee on this job and account, then prices them with the
	''' budget's effective hourly rate. For example, 40 hours at an effective rate of 50 gives a
	''' TotalPay of 2000.
	''' </summary>
	Private Function GetBudgetLaborData(ByVal AccountId As String, ByVal JobId As String) As DataTable
		If Me.LaborDataCommand Is Nothing Then
			Dim sql As New StringBuilder
			' BasePay and Hourly are grouped along with the id so that each employee yields one
			' row carrying the inputs needed for the rate.
			sql.Append("select e.EmployeeId, e.Name, e.BasePay, e.Hourly, sum(t.Quantity) as 'TotalHours'")
			sql.Append("  from Employees e inner join Entries t on e.EmployeeId = t.EmployeeId")
			sql.Append(" where t.JobId = @JobId and t.AccountId = @AccountId")
			sql.Append(" group by e.EmployeeId, e.Name, e.BasePay, e.Hourly")

			Me.LaborDataCommand = New SQLiteCommand(sql.ToString, Me.Budget.Connection)
			Me.LaborDataCommand.Parameters.Add("AccountId", DbType.String)
			Me.LaborDataCommand.Parameters.Add("JobId", DbType.String)
			Me.LaborDataCommand.Prepare()
		End If
		Dim Result As New DataTable
		Me.LaborDataCommand.Parameters("AccountId").Value = AccountId
		Me.LaborDataCommand.Parameters("JobId").Value = JobId
		Using a As New SQLiteDataAdapter(Me.LaborDataCommand)
			a.Fill(Result)
		End Using

		Dim fe As Decimal = 0

		Dim MaxBillableHours = Me.Budget.AnnualHours

		' TotalPay is added after the fill because it is computed in code from the rate, not in
		' SQL.
		Result.Columns.Add("TotalPay", GetType(Decimal))
		For Each r As DataRow In Result.Rows
			' Missing values fall back to an empty id, a zero base pay and an Hourly flag of 0
			' before the rate lookup.
			fe = Me.Budget.GetEffectiveHourlyRate(DBUtil.GetRowValue(Of String)(r, "EmployeeId", ""), DBUtil.GetRowValue(Of Decimal)(r, "BasePay", 0D), DBUtil.GetRowValue(Of Int32)(r, "Hourly", 0))
			r("TotalPay") = DBUtil.GetRowValue(Of Decimal)(r, "TotalHours", 0D) * fe
		Next
		Return Result
	End Function

	''' <summary>
	''' One row per account and employee name, holding summed hours and amounts for the selected job
	''' over DateRange; the table is rebuilt on each load.
	''' </summary>
	Private ActualLaborDist As DataTable
	Private Sub LoadActualLaborDist()
		Me.ActualLaborDist = New DataTable
		Me.ActualLaborDist.Columns.Add("AccountId", GetType(String))
		Me.ActualLaborDist.Columns.Add("Name", GetType(String))
		Me.ActualLaborDist.Columns.Add("Quantity", GetType(Decimal))
		Me.ActualLaborDist.Columns.Add("Amount", GetType(Decimal))
		' Accounts are chosen by the labor and enabled flags, the same pair that OnGetChildren
		' tests before expanding an account into labor rows.
		For Each Account As Account In Me.Budget.Model.Accounts.FindAllFlag(ReportingCategoryFlags.IsLabor Or ReportingCategoryFlags.IsEnabled)
			Me.LoadActualAccountLaborData(Account.id)
		Next
	End Sub

	''' <summary>
	''' Runs the detail query for one account on the selected job and adds up the XML rows per
	''' employee: the name comes from column 4, hours from column 6 and amount from column 7.
	''' </summary>
	Private Sub LoadActualAccountLaborData(ByVal AccountId As String)
		Dim Emps As New List(Of String)
		Dim q As New JobAccountDetailQuery
		q.DateRange = Me.DateRange
		q.AccountId = AccountId
		q.JobId = Me.SelectedJob.id
		Dim Hours As New Dictionary(Of String, Decimal)
		Dim Amounts As New Dictionary(Of String, Decimal)
		' When the query fails, this account gets no rows, so its employees show zero actuals in
		' the report.
		If q.Execute() Then
			For Each n As XmlElement In q.Response.SelectNodes("//DataRow")
				Dim n1 As String = XMLUtil.NodeValue(n, "ColData[@colID='4']/@value", "")
				If Not String.IsNullOrEmpty(n1) Then
					' A negative BinarySearch result is the bitwise complement of the insertion
					' index, which keeps Emps sorted. For example, searching [Ann, Cy] for Bob
					' returns -2, and Not -2 inserts at index 1, so the rows are added in name
					' order.
					Dim j = Emps.BinarySearch(n1)
					If j < 0 Then
						Emps.Insert(Not j, n1)
						Hours.Add(n1, 0)
						Amounts.Add(n1, 0)
					End If
					' Missing hours or amount values add 0 rather than failing.
					Hours(n1) += XMLUtil.NodeValue(Of Decimal)(n, "ColData[@colID='6']/@value", 0)
					Amounts(n1) += XMLUtil.NodeValue(Of Decimal)(n, "ColData[@colID='7']/@value", 0)
				End If
			Next
			For Each Emp In Emps
				Me.ActualLaborDist.Rows.Add(AccountId, Emp, Hours(Emp), Amounts(Emp))
			Next
		End If
	End Sub


	Public Overrides Sub OnBuildReport()
		Me._Title = Me.SelectedJob.Name

		Me.ws = Me.Workbook.Worksheets(0)

		' One header column and eight data columns. Budget, actual and remaining each take a
		' rate-or-hours column and an amount column at offsets 0/1, 3/4 and 6/7, leaving offsets 2
		' and 5 as spacers.
		Me.HeaderCols = 1
		Me.DataCols = 8

		Dim w As New RowWriter
		w.ChildItemsHandler = AddressOf Me.OnGetChildren
		w.LabelHandler = AddressOf Me.OnLabel
		w.DetailHandler = AddressOf Me.OnDetail
		w.TotalHandler = AddressOf Me.OnTotal

		Me.NameCol = Me.FirstHeaderCol
		Me.BudgetRateCol = Me.FirstDataCol
		Me.BudgetAmountCol = Me.FirstDataCol + 1
		Me.ActualRateCol = Me.FirstDataCol + 3
		Me.ActualAmountCol = Me.FirstDataCol + 4
		Me.DiffRateCol = Me.FirstDataCol + 6
		Me.DiffAmountCol = Me.FirstDataCol + 7

		' Each Write returns the number of rows it used, so r moves past each section; its final
		' value becomes LastDataRow.
		r = Me.FirstHeaderRow
		r += w.Write(New CellInfo("ContractCosts", "Contract Costs"), r, 0)
		r += w.Write(New CellInfo("Fee", "Fee"), r, 0)
		r += w.Write(New CellInfo("Revenue", "Revenue"), r, 0)

		Me.LastDataRow = r
	End Sub

	''' <summary>
	''' Supplies the tree that RowWriter walks. Contract costs split into direct and indirect; each
	''' of those lists the pools of its class. Direct pools list their accounts, and accounts
	''' recurse into their children. A leaf labor account becomes one LaborRow per employee.
	''' Indirect pools and non-labor leaf accounts get no children, so OnDetail writes them as
	''' single rows.
	''' </summary>
	Public Overridable Function OnGetChildren(ByVal Item As CellInfo) As List(Of CellInfo)
		Dim Result As New List(Of CellInfo)
		Select Case Item.ValueType
			Case "ContractCosts"
				Result.Add(New CellInfo("DirectCosts", "Direct Costs"))
				Result.Add(New CellInfo("IndirectCosts", "Indirect Costs"))
			Case "DirectCosts"
				For Each p As CostPool In Me.Model.CostPools
					If p.PoolClass = PoolClassEnum.Direct Then
						Result.Add(New CellInfo("DirectPool", p))
					End If
				Next
			Case "IndirectCosts"
				For Each p As CostPool In Me.Model.CostPools
					If p.PoolClass = PoolClassEnum.Indirect Then
						Result.Add(New CellInfo("IndirectPool", p))
					End If
				Next
			Case "DirectPool"
				For Each a As Account In CType(Item.Value, CostPool).Account.Accounts
					Result.Add(New CellInfo(a))
				Next
			Case "Account"
				Dim Account As Account = CType(Item.Value, Account)
				If Account.HasChildren Then
					For Each childAccount As Account In Account.Accounts
						Result.Add(New CellInfo(childAccount))
					Next
				ElseIf (Account.ReportingCategory And (ReportingCategoryFlags.IsLabor Or ReportingCategoryFlags.IsEnabled)) = (ReportingCategoryFlags.IsLabor Or ReportingCategoryFlags.IsEnabled) Then
					Dim Rows = Me.GetLaborData(Account.id, Me.SelectedJob.id)
					For Each dr In Rows.Rows
						Result.Add(New CellInfo("LaborRow", dr))
					Next
				End If
		End Select
		Return Result
	End Function

	''' <summary>
	''' Returns how many rows the label used. IndirectCosts leaves a blank row before its heading
	''' and returns 2, while DirectPool writes no label and returns 0.
	''' </summary>
	Public Overridable Function OnLabel(ByVal Item As CellInfo, ByVal Row As Int32, ByVal Level As Int32) As Int32
		Select Case Item.ValueType
			Case "ContractCosts"
				Me.ws.Cells(Row, Me.NameCol).Value = Me.Indent(Item.Value, Level)
				Me.ws.Cells(Row, Me.FirstCol, Row, Me.LastCol).Font.Bold = True
				Me.ws.Cells(Row, Me.BudgetRateCol).Value = "Budget"
				' Each group heading spans its rate and amount columns so that one centred caption
				' covers the pair.
				Me.ws.Cells(Row, Me.BudgetRateCol, Row, Me.BudgetAmountCol).Merge()
				Me.ws.Cells(Row, Me.BudgetRateCol, Row, Me.BudgetAmountCol).HorizontalAlignment = HAlign.Center
				Me.ws.Cells(Row, Me.ActualRateCol).Value = "Actual"
				Me.ws.Cells(Row, Me.ActualRateCol, Row, Me.ActualAmountCol).Merge()
				Me.ws.Cells(Row, Me.ActualRateCol, Row, Me.ActualAmountCol).HorizontalAlignment = HAlign.Center
				Me.ws.Cells(Row, Me.DiffRateCol).Value = "Remaining"
				Me.ws.Cells(Row, Me.DiffRateCol, Row, Me.DiffAmountCol).Merge()
				Me.ws.Cells(Row, Me.DiffRateCol, Row, Me.DiffRateCol).HorizontalAlignment = HAlign.Center
				Return 1
			Case "DirectCosts"
				Me.ws.Cells(Row, Me.NameCol).Value = Me.Indent(Item.Value, Level)
				Me.ws.Cells(Row, Me.BudgetRateCol).Value = "Hours"
				Me.ws.Cells(Row, Me.BudgetAmountCol).Value = "Amount"
				Me.ws.Cells(Row, Me.ActualRateCol).Value = "Hours"
				Me.ws.Cells(Row, Me.ActualAmountCol).Value = "Amount"
				Me.ws.Cells(Row, Me.DiffRateCol).Value = "Hours"
				Me.ws.Cells(Row, Me.DiffAmountCol).Value = "Amount"
				Me.ws.Cells(Row, Me.FirstCol, Row, Me.LastCol).Font.Bold = True
				Me.ws.Cells(Row, Me.BudgetRateCol, Row, Me.DiffAmountCol).HorizontalAlignment = HAlign.Right
				Return 1
			Case "IndirectCosts"
				Row += 1
				Me.ws.Cells(Row, Me.NameCol).Value = Me.Indent(Item.Value, Level)
				Me.ws.Cells(Row, Me.BudgetRateCol).Value = "Rate "
				Me.ws.Cells(Row, Me.BudgetAmountCol).Value = "Amount"
				Me.ws.Cells(Row, Me.ActualRateCol).Value = "Rate "
				Me.ws.Cells(Row, Me.ActualAmountCol).Value = "Amount"
				Me.ws.Cells(Row, Me.DiffAmountCol).Value = "Amount"
				Me.ws.Cells(Row, Me.FirstCol, Row, Me.LastCol).Font.Bold = True
				Me.ws.Cells(Row, Me.BudgetRateCol, Row, Me.DiffAmountCol).HorizontalAlignment = HAlign.Right
				Return 2
			Case "Fee", "Revenue"
				Me.ws.Cells(Row, Me.FirstCol, Row, Me.LastCol).Font.Bold = True
				Return 1
			Case "DirectPool"
				Return 0
			Case "IndirectPool"
				Me.ws.Cells(Row, Me.NameCol).Value = Me.Indent(CType(Item.Value, CostPool).ShortName, Level)
				Return 1
			Case "Account"
				Dim Account As Account = CType(Item.Value, Account)
				Me.ws.Cells(Row, Me.NameCol).Value = Me.Indent(Account.Name, Level)
				Return 1
		End Select
		Return 0
	End Function

	''' <summary>
	''' Writes one data row and returns the number of rows it used; 0 means nothing was written for
	''' that item.
	''' </summary>
	Public Overridable Function OnDetail(ByVal Item As CellInfo, ByVal Row As Int32, ByVal Level As Int32, ByVal IsOther As Boolean) As Int32
		Select Case Item.ValueType
			Case "LaborRow"
				Dim Emp As DataRow = CType(Item.Value, DataRow)
				Me.ws.Cells(Row, Me.NameCol).Value = Me.Indent(DBUtil.GetRowValue(Of String)(Emp, "Name", ""), Level)

				Me.ws.Cells(Row, Me.BudgetRateCol).Value = DBUtil.GetRowValue(Of Decimal)(Emp, "BudgetHours", 0)
				Me.ws.Cells(Row, Me.BudgetRateCol).NumberFormat = FormatStrings.LaborHours
				Me.ws.Cells(Row, Me.BudgetAmountCol).Value = DBUtil.GetRowValue(Of Decimal)(Emp, "BudgetAmount", 0)
				Me.ws.Cells(Row, Me.BudgetAmountCol).NumberFormat = FormatStrings.Currency

				Me.ws.Cells(Row, Me.ActualRateCol).Value = DBUtil.GetRowValue(Of Decimal)(Emp, "ActualHours", 0)
				Me.ws.Cells(Row, Me.ActualRateCol).NumberFormat = FormatStrings.LaborHours
				Me.ws.Cells(Row, Me.ActualAmountCol).Value = DBUtil.GetRowValue(Of Decimal)(Emp, "ActualAmount", 0)
				Me.ws.Cells(Row, Me.ActualAmountCol).NumberFormat = FormatStrings.Currency

				' Remaining values are formulas built by fDiff on the budget and actual cells, so
				' they follow any edits made in the sheet.
				Me.ws.Cells(Row, Me.DiffRateCol).Formula = Me.fDiff(Row, Me.BudgetRateCol, Row, Me.ActualRateCol)
				Me.ws.Cells(Row, Me.DiffRateCol).NumberFormat = FormatStrings.LaborHours
				Me.ws.Cells(Row, Me.DiffAmountCol).Formula = Me.fDiff(Row, Me.BudgetAmountCol, Row, Me.ActualAmountCol)
				Me.ws.Cells(Row, Me.DiffAmountCol).NumberFormat = FormatStrings.Currency
				Return 1
			Case "IndirectPool"
				Dim Accounts As CostPool = CType(Item.Value, CostPool)
				Me.ws.Cells(Row, Me.NameCol).Value = Me.Indent(Accounts.ShortName, Level)
				' Budget figures use the budget's date key, while actual figures use the report's
				' DateRange; a pool row has no remaining rate, only a remaining amount.
				Me.ws.Cells(Row, Me.BudgetRateCol).Value = Accounts.GetRate(Me.Budget.DateKey, RateTypeEnum.Disbursement)
				Me.ws.Cells(Row, Me.BudgetRateCol).NumberFormat = FormatStrings.Percentage
				Me.ws.Cells(Row, Me.BudgetAmountCol).Value = Accounts.GetJobAllocation(Me.Budget.DateKey, RateTypeEnum.Disbursement, Me.SelectedJob.id)
				Me.ws.Cells(Row, Me.BudgetAmountCol).NumberFormat = FormatStrings.Currency
				Me.ws.Cells(Row, Me.ActualRateCol).Value = Accounts.GetRate(Me.DateRange, RateTypeEnum.Disbursement)
				Me.ws.Cells(Row, Me.ActualRateCol).NumberFormat = FormatStrings.Percentage
				Me.ws.Cells(Row, Me.ActualAmountCol).Value = Accounts.GetJobAllocation(Me.DateRange, RateTypeEnum.Disbursement, Me.SelectedJob.id)
				Me.ws.Cells(Row, Me.ActualAmountCol).NumberFormat = FormatStrings.Currency
				Me.ws.Cells(Row, Me.DiffAmountCol).Formula = Me.fDiff(Row, Me.BudgetAmountCol, Row, Me.ActualAmountCol)
				Me.ws.Cells(Row, Me.DiffAmountCol).NumberFormat = FormatStrings.Currency
				Return 1
			Case "Account"
				Dim Account As Account = CType(Item.Value, Account)
				' Labor accounts write no row of their own, because their LaborRow children carry
				' the figures.
				If (Account.ReportingCategory And (ReportingCategoryFlags.IsLabor Or ReportingCategoryFlags.IsEnabled)) = (ReportingCategoryFlags.IsLabor Or ReportingCategoryFlags.IsEnabled) Then
					Return 0
				Else
					Me.ws.Cells(Row, Me.NameCol).Value = Me.Indent(Account.Name, Level)
					Me.ws.Cells(Row, Me.BudgetAmountCol).Value = Account.GetJobAmount(Me.Budget.DateKey, Me.SelectedJob.id)
					' Records each cell under a key built from the account id, so other code can
					' find it later through GetRef or GetRefs.
					Me.AddRef("BUDGET:" & Account.id, Row, Me.BudgetAmountCol)
					Me.ws.Cells(Row, Me.BudgetAmountCol).NumberFormat = FormatStrings.Currency

					Me.ws.Cells(Row, Me.ActualAmountCol).Value = Account.GetJobAmount(Me.DateRange, Me.SelectedJob.id)
					Me.AddRef("ACTUAL:" & Account.id, Row, Me.ActualAmountCol)
					Me.ws.Cells(Row, Me.ActualAmountCol).NumberFormat = FormatStrings.Currency

					Me.ws.Cells(Row, Me.DiffAmountCol).Formula = Me.fDiff(Row, Me.BudgetAmountCol, Row, Me.ActualAmountCol)
					Me.AddRef("DIFF:" & Account.id, Row, Me.DiffAmountCol)
					Me.ws.Cells(Row, Me.DiffAmountCol).NumberFormat = FormatStrings.Currency
					Return 1
				End If
			Case Else
				Return 0
		End Select
	End Function

	''' <summary>
	''' Writes a "Total ..." row whose amount cells use fSum over the rows passed in Refs. At level
	''' 0 the total drops one row, leaving a blank, and gets a double top border. Deeper levels get
	''' a bottom border and are bold only at level 1. It returns the rows used, 1 or 2 at level 0,
	''' and returns 0 for any type without a total.
	''' </summary>
	Public Overridable Function OnTotal(ByVal Item As CellInfo, ByVal Row As Int32, ByVal Level As Int32, ByVal Refs As List(Of Int32)) As Object
		Dim EndRow As Int32 = Row - 1

		Dim Name As New StringBuilder
		Name.Append("Total ")

		Select Case Item.ValueType
			Case "DirectPool"
				Dim Account As CostPool = CType(Item.Value, CostPool)
				Name.Append(Account.ShortName)
				Dim Key As String = "TOTAL:POOL:" & Account.id
			Case "Account"
				Dim Account As Account = CType(Item.Value, Account)
				Name.Append(Account.NameWithoutNumber)
				Dim Key As String = "TOTAL:ACCOUNT:" & Account.id
			Case "DirectCosts"
				Name.Append("Direct Costs")
			Case "IndirectCosts"
				Name.Append("Indirect Costs")
			Case "ContractCosts"
				Name.Append("Contract Costs")
			Case Else
				Return 0
		End Select

		If Level = 0 Then
			Row += 1
			Me.ws.Cells(Row, Me.BudgetAmountCol).Borders(BordersIndex.EdgeTop).LineStyle = LineStyle.Double
			Me.ws.Cells(Row, Me.ActualAmountCol).Borders(BordersIndex.EdgeTop).LineStyle = LineStyle.Double
			Me.ws.Cells(Row, Me.DiffAmountCol).Borders(BordersIndex.EdgeTop).LineStyle = LineStyle.Double
			Me.ws.Cells(Row, Me.FirstCol, Row, Me.LastCol).Font.Bold = True
		Else
			If Level < 2 Then Me.ws.Cells(Row, Me.FirstCol, Row, Me.LastCol).Font.Bold = True
			Me.ws.Cells(Row, Me.BudgetAmountCol).Borders(BordersIndex.EdgeBottom).LineStyle = LineStyle.Continous
			Me.ws.Cells(Row, Me.ActualAmountCol).Borders(BordersIndex.EdgeBottom).LineStyle = LineStyle.Continous
			Me.ws.Cells(Row, Me.DiffAmountCol).Borders(BordersIndex.EdgeBottom).LineStyle = LineStyle.Continous
		End If

		Me.ws.Cells(Row, Me.NameCol).Value = Me.Indent(Name.ToString, Level)

		Me.ws.Cells(Row, Me.BudgetAmountCol).Formula = Me.fSum(Refs, Me.BudgetAmountCol)
		Me.ws.Cells(Row, Me.BudgetAmountCol).NumberFormat = FormatStrings.Currency
		Me.ws.Cells(Row, Me.ActualAmountCol).Formula = Me.fSum(Refs, Me.ActualAmountCol)
		Me.ws.Cells(Row, Me.ActualAmountCol).NumberFormat = FormatStrings.Currency
		Me.ws.Cells(Row, Me.DiffAmountCol).Formula = Me.fSum(Refs, Me.DiffAmountCol)
		Me.ws.Cells(Row, Me.DiffAmountCol).NumberFormat = FormatStrings.Currency

		Return Row - EndRow
	End Function

	''' <summary>
	''' The dictionary is created on first use, and recording the same name again replaces the
	''' earlier address.
	''' </summary>
	Public Sub AddRef(ByVal Name As String, ByVal Row As Int32, ByVal Col As Int32)
		If Me.CellRefs Is Nothing Then Me.CellRefs = New Dictionary(Of String, String)
		If Me.CellRefs.ContainsKey(Name) Then
			Me.CellRefs(Name) = Me.adr(Row, Col)
		Else
			Me.CellRefs.Add(Name, Me.adr(Row, Col))
		End If
	End Sub

	''' <summary>
	''' Returns every recorded address whose key starts with the pattern, in dictionary order, or an
	''' empty list when nothing has been recorded. For example, "DIFF:" returns every
	''' remaining-amount cell.
	''' </summary>
	Public Function GetRefs(ByVal Pattern As String) As List(Of String)
		Dim Result As New List(Of String)
		If Me.CellRefs IsNot Nothing Then
			For Each k In Me.CellRefs.Keys
				If k.StartsWith(Pattern) Then
					Result.Add(Me.CellRefs(k))
				End If
			Next
		End If
		Return Result
	End Function

	''' <summary>
	''' Returns an empty string when the name was never recorded.
	''' </summary>
	Public Function GetRef(ByVal Name As String) As String
		If Me.CellRefs Is Nothing OrElse Not Me.CellRefs.ContainsKey(Name) Then
			Return String.Empty
		Else
			Return Me.CellRefs(Name)
		End If

	End Function


	''' <summary>
	''' The worksheet is set in OnBuildReport and written by every RowWriter callback.
	''' </summary>
	Private ws As IWorksheet

	Private NameCol As Int32
	Private BudgetRateCol As Int32
	Private BudgetAmountCol As Int32
	Private ActualRateCol As Int32
	Private ActualAmountCol As Int32
	Private DiffRateCol As Int32
	Private DiffAmountCol As Int32

	''' <summary>
	''' Maps names such as "ACTUAL:" plus an account id to cell addresses produced by adr.
	''' </summary>
	Private CellRefs As Dictionary(Of String, String)
End Class
