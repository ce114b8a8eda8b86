' Builds a sheet comparing each selected job's contract ceiling, funded amount and net billings,
' with a trailing total column. Calculate sets the reporting window from the earliest job
' inception date to the end date and seeds a zero billed balance per job. It then adds invoice
' subtotals and subtracts credit memo totals found over that window. OnBuildReport writes label
' rows and per-job values and formulas, and CalculateTotalColumns fills the total columns row by
' row. ApplyStyles formats the same fixed row offsets, so WriteData, CalculateTotalColumns and
' ApplyStyles must agree on the layout.
Imports System.Text

''' <summary>Contract Backlog Report</summary>
<ReportAttribute(Name:="ContractBacklog", Title:="Contract Backlog", FeatureLevel:=10, Group:=1, Sequence:=4, ShowOnStartPage:=True, ShowOnMenu:=True)> _
Public Class ContractBacklogReport
	Inherits CostReport
	' Keyed by ModelElement.id
	Dim BilledAmounts As New Dictionary(Of String, Decimal)

	Public Overrides Property RateType As RateTypeEnum
		Get
			Return RateTypeEnum.None
		End Get
		Set(Value As RateTypeEnum)
			' not applicable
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

	''' <summary>
	''' Only the end date is offered as a parameter; the start of the range is derived in Calculate.
	''' </summary>
	Public Overrides ReadOnly Property SupportsEndDate As Boolean
		Get
			Return True
		End Get
	End Property

	Public Overrides Sub OnInitParameters()
		MyBase.OnInitParameters()
		_Title = "Contract Backlog"
	End Sub

	Public Overrides Function Calculate() As Boolean
		' An unset end date (Date's default value) falls back to today.
		If EndDate = Nothing Then EndDate = Date.Today
		' Override beginning date to go back to the earliest inception date
		Dim StartDate As Date = EndDate
		BilledAmounts = New Dictionary(Of String, Decimal)
		For Each Job As Job In SelectedJobs
			' Comparing with Nothing tests against Date.MinValue, so jobs without an inception
			' date don't pull the start back.
			If Job.InceptionDate > Nothing AndAlso Job.InceptionDate < StartDate Then
				StartDate = Job.InceptionDate
			End If
			' Dictionary.Add throws if SelectedJobs holds the same id twice.
			BilledAmounts.Add(Job.id, 0D) ' initialize
		Next
		' The range must be set before the loaders run, since both queries read DateRange.
		_DateRange = New DateRange(StartDate, EndDate)
		' Billed Amount
		LoadInvoices()
		LoadCreditMemos()
		Return True
	End Function

	Private Sub LoadInvoices()
		Dim q As New InvoicesQuery
		q.DateRange = DateRange
		q.Jobs = SelectedJobs
		q.Execute()

		Dim JobId As String = ""
		Dim Amount As Decimal = 0D

		For Each node As Xml.XmlElement In q.Response.SelectNodes("//InvoiceRet")
			JobId = XMLUtil.NodeValue(node, "CustomerRef/ListID", "")
			' Nodes without a job ListID, or with an unparsable Subtotal, are skipped; a missing
			' Subtotal reads as "0" and adds nothing.
			If Not String.IsNullOrEmpty(JobId) AndAlso Decimal.TryParse(XMLUtil.NodeValue(node, "Subtotal", "0"), Amount) Then
				BilledAmounts(JobId) += Amount
			End If
		Next
	End Sub

	Private Sub LoadCreditMemos()
		Dim q As New CreditMemosQuery
		q.DateRange = DateRange
		q.Jobs = SelectedJobs
		q.Execute()

		Dim JobId As String = ""
		Dim Amount As Decimal = 0D

		For Each node As Xml.XmlElement In q.Response.SelectNodes("//CreditMemoRet")
			JobId = XMLUtil.NodeValue(node, "CustomerRef/ListID", "")
			' Credit memos reduce the balance by TotalAmount rather than Subtotal.
			If Not String.IsNullOrEmpty(JobId) AndAlso Decimal.TryParse(XMLUtil.NodeValue(node, "TotalAmount", "0"), Amount) Then
				BilledAmounts(JobId) -= Amount
			End If
		Next
	End Sub

	Public Overrides Sub OnBuildReport()
		ws = Workbook.Worksheets(0)
		GetJobCols()

		HeaderCols = 1
		' One column per job plus the trailing total column.
		DataCols = JobCols.Count + 1 'total column at end
		r = FirstHeaderRow
		WriteHeader()
		WriteData()
		' WriteData leaves r on its last label row, so LastDataRow is the Funded Backlog Remaining
		' row.
		LastDataRow = r

		DeleteEmptyColumns()
		CalculateTotalColumns()
	End Sub

	Public Overrides Sub WriteData()
		ws.Cells(r + 0, FirstHeaderCol).Value = "Inception Date"
		ws.Cells(r + 1, FirstHeaderCol).Value = "Expiration Date"
		ws.Cells(r + 2, FirstHeaderCol).Value = "Days Remaining"

		ws.Cells(r + 4, FirstHeaderCol).Value = "Unfunded"
		ws.Cells(r + 4, FirstHeaderCol).Font.Bold = True
		ws.Cells(r + 5, FirstHeaderCol).Value = Indent("Contract Value", 1)
		ws.Cells(r + 6, FirstHeaderCol).Value = Indent("Funded Value", 1)
		ws.Cells(r + 7, FirstHeaderCol).Value = "Backlog"
		ws.Cells(r + 7, FirstHeaderCol).Font.Bold = True

		ws.Cells(r + 9, FirstHeaderCol).Value = "Funded"
		ws.Cells(r + 9, FirstHeaderCol).Font.Bold = True
		ws.Cells(r + 10, FirstHeaderCol).Value = Indent("Funded Value", 1)
		ws.Cells(r + 11, FirstHeaderCol).Value = Indent("Cumulative Amount Billed", 1)
		ws.Cells(r + 12, FirstHeaderCol).Value = "Backlog"
		ws.Cells(r + 12, FirstHeaderCol).Font.Bold = True

		ws.Cells(r + 14, FirstHeaderCol).Value = "Total Backlog"

		ws.Cells(r + 16, FirstHeaderCol).Value = "Funded Backlog Utilized"
		ws.Cells(r + 17, FirstHeaderCol).Value = "Funded Backlog Remaining"

		' Each JobCol maps to the next column; entries without a Job still advance c, so columns
		' stay aligned with JobCols.
		Dim c As Integer = FirstJobCol
		For Each JobCol As JobCol In JobCols
			Dim Job As Job = JobCol.Job
			If Job IsNot Nothing Then
				If Job.InceptionDate > Nothing Then
					ws.Cells(r, c).Value = Job.InceptionDate
				End If
				If Job.ExpirationDate > Nothing Then
					ws.Cells(r + 1, c).Value = Job.ExpirationDate
					' Days from the report end date to expiration, rounded: 45.6 days left shows
					' 46, and expired contracts leave the cell empty.
					Dim Days As Double = Math.Round(Job.ExpirationDate.Subtract(EndDate).TotalDays, 0)
					If Days > 0 Then
						ws.Cells(r + 2, c).Value = Days
					End If
				End If

				ws.Cells(r + 5, c).Value = Job.ContractCeiling
				ws.Cells(r + 6, c).Value = Job.TotalFundedAmount
				' Worked example: ceiling 100000, funded 60000 and billed 15000 give unfunded
				' backlog 40000, funded backlog 45000, total 85000, utilized 25% and remaining
				' 75%.
				ws.Cells(r + 7, c).Formula = fDiff(r + 5, c, r + 6, c)

				ws.Cells(r + 10, c).Value = Job.TotalFundedAmount
				ws.Cells(r + 11, c).Value = BilledAmounts(Job.id)
				ws.Cells(r + 12, c).Formula = fDiff(r + 10, c, r + 11, c)

				ws.Cells(r + 14, c).Formula = fAdd(r + 7, c, r + 12, c)

				ws.Cells(r + 16, c).Formula = fDiv(r + 11, c, r + 10, c)
				ws.Cells(r + 17, c).Formula = String.Format("=1-{0}", Worksheet.Cells(r + 16, c).Address)

				' A column counts as having data when ceiling, funding or net billing is nonzero.
				If Job.ContractCeiling <> 0 OrElse Job.TotalFundedAmount <> 0D OrElse BilledAmounts(Job.id) <> 0D Then
					JobCol.HasData = True
				End If
			End If
			c += 1
		Next
		r += 17
	End Sub

	Public Overrides Sub CalculateTotalColumns()
		' Money rows only; the two ratio rows are rebuilt from the total column's own billed and
		' funded cells, because a sum of percentages is not a ratio of totals.
		Dim ColOffsets As New List(Of Integer) From {5, 6, 7, 10, 11, 12, 14}
		For j As Integer = 0 To JobCols.Count - 1
			Dim JobCol As JobCol = JobCols(j)
			' Only TOTAL columns with at least one member are filled; Range holds offsets from
			' FirstJobCol.
			If JobCol.Type = "TOTAL" AndAlso JobCol.Range.Count <> 0 Then
				Dim d As Integer = FirstJobCol + j

				For Each ColOffset As Integer In ColOffsets
					Dim r As Integer = FirstDataRow + ColOffset
					Dim sb As New StringBuilder
					' Contiguous members give one SUM over first:last; otherwise cells are added
					' one by one, so offsets 0, 2 and 5 give three addresses joined with plus
					' signs.
					If JobCol.Range.IsContiguous Then
						sb.Append("=SUM(")
						sb.Append(ws.Cells(r, FirstJobCol + JobCol.Range.First).Address)
						sb.Append(":")
						sb.Append(ws.Cells(r, FirstJobCol + JobCol.Range.Last).Address)
						sb.Append(")")
					Else
						For i As Integer = 0 To JobCol.Range.Count - 1
							If i = 0 Then
								sb.Append("=")
							Else
								sb.Append("+")
							End If
							sb.Append(ws.Cells(r, FirstJobCol + JobCol.Range(i)).Address)
						Next
					End If
					ws.Cells(r, d).Formula = sb.ToString
				Next
				ws.Cells(FirstDataRow + 16, d).Formula = fDiv(FirstDataRow + 11, d, FirstDataRow + 10, d)
				ws.Cells(FirstDataRow + 17, d).Formula = String.Format("=1-{0}", Worksheet.Cells(FirstDataRow + 16, d).Address)
			End If
		Next
	End Sub

	Public Overrides Sub ApplyStyles()
		With Me
			SetStyle(.FirstDataRow + 0, .FirstDataCol, .FirstDataRow + 1, .LastCol, "RightAlignedDate") ' Dates
			SetStyle(.FirstDataRow + 2, .FirstDataCol, .FirstDataRow + 2, .LastCol, "integer") ' Days
			' Currency covers offsets 5 through 14, including the blank and heading rows between
			' them; the subtotal and total styles on rows 7, 12 and 14 are applied afterwards.
			SetStyle(.FirstDataRow + 5, .FirstDataCol, .FirstDataRow + 14, .LastCol, "currency") ' money fields
			SetStyle(.FirstDataRow + 16, .FirstDataCol, .FirstDataRow + 17, .LastCol, "percent") ' percents

			SetStyle(.FirstDataRow + 7, .FirstDataCol, .FirstDataRow + 7, .LastCol, "subtotal")
			SetStyle(.FirstDataRow + 12, .FirstDataCol, .FirstDataRow + 12, .LastCol, "subtotal")
			SetStyle(.FirstDataRow + 14, .FirstDataCol, .FirstDataRow + 14, .LastCol, "total")
		End With
	End Sub
End Class
