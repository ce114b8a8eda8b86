' Builds a single-job contract budget worksheet that lists direct and indirect contract costs with
' subtotals, followed by fee and revenue rows. OnBuildReport lays out the columns and passes three
' top-level items to a RowWriter. The writer then calls back into OnGetChildren to expand the item
' tree, OnLabel for heading rows, OnDetail for leaf rows and OnTotal for subtotal rows that carry
' SUM formulas. Labor accounts expand into one row per employee, using a prepared SQLite query
' whose command is cached on the instance. Account amount cells are recorded by key so they can be
' looked up through GetRef and GetRefs.
Imports SpreadsheetGear
Imports SpreadsheetGear.Advanced.Cells
Imports System.Data.SQLite

Public Class BudgetJobSummary
    Inherits Report

    ''' <summary>
    ''' Supplies the connection, model, date key and hourly rates used by every query and amount in
    ''' the report.
    ''' </summary>
    Public Property Budget As Budget

    ''' <summary>
    ''' The report works on one selected job only, so the budget-year and date-range parameters are
    ''' not offered.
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

    Public Sub New(Budget As Budget)
        Me.Budget = Budget
    End Sub

    Public Overrides Sub OnInitParameters()
        _Title = "Budget Contract Status"
        SubTitle = Budget.Name
        _Model = Budget.Model
    End Sub

    ''' <summary>
    ''' Recalculates the whole budget so pool rates, allocations and account amounts are current,
    ''' and always reports success.
    ''' </summary>
    Public Overrides Function Calculate() As Boolean
        Budget.CalculateAll()
        Return True
    End Function

    ''' <summary>
    ''' Assigned in OnBuildReport; every callback writes through it, so the callbacks depend on
    ''' OnBuildReport having run first.
    ''' </summary>
    Private ws As IWorksheet

    ''' <summary>
    ''' Returns one row per employee who has entries for this job and account, with summed hours. A
    ''' TotalPay column is computed as hours times the effective rate, so 40 hours at a rate of 25
    ''' gives 1000.
    ''' </summary>
    Private Function GetLaborData(AccountId As Object, JobId As Object) As DataTable
        ' The command is built and prepared once against Budget.Connection, then reused with fresh
        ' parameter values on each later call.
        If LaborDataCommand Is Nothing Then
            Dim SQL As New Text.StringBuilder
            SQL.Append("select e.EmployeeId, e.Name, e.BasePay, e.Hourly, sum(t.Quantity) as 'TotalHours'")
            SQL.Append("  from Employees e inner join Entries t on e.EmployeeId = t.EmployeeId")
            SQL.Append(" where t.JobId = @JobId and t.AccountId = @AccountId")
            SQL.Append(" group by e.EmployeeId, e.Name, e.BasePay, e.Hourly")
            LaborDataCommand = New SQLiteCommand(SQL.ToString(), Budget.Connection)
            LaborDataCommand.Parameters.Add("AccountId", DbType.String)
            LaborDataCommand.Parameters.Add("JobId", DbType.String)
            LaborDataCommand.Prepare()
        End If
        Dim Result = New DataTable
        LaborDataCommand.Parameters("AccountId").Value = AccountId
        LaborDataCommand.Parameters("JobId").Value = JobId
        Using DA As New SQLiteDataAdapter(LaborDataCommand)
            DA.Fill(Result)
        End Using
        Dim EmployeeRate As Decimal

        EmployeeRate = 0

        ' TotalPay is computed in code rather than SQL because the rate comes from the budget, so
        ' the column is added only after Fill.
        Result.Columns.Add("TotalPay", GetType(Decimal))

        For Each rRow In Result.Rows
            ' Missing values fall back to an empty id or zero before the budget resolves the
            ' employee's effective hourly rate.
            EmployeeRate = Budget.GetEffectiveHourlyRate(DBUtil.GetRowValue(Of String)(rRow, "EmployeeId", ""), DBUtil.GetRowValue(Of Decimal)(rRow, "BasePay", 0), DBUtil.GetRowValue(Of Integer)(rRow, "Hourly", 0))
            rRow("TotalPay") = DBUtil.GetRowValue(Of Decimal)(rRow, "TotalHours", 0) * EmployeeRate
        Next

        Return Result
    End Function

    Private LaborDataCommand As System.Data.SQLite.SQLiteCommand

    Public Overrides Sub OnBuildReport()

        ReportName = "Contract Budget"
        _Title = SelectedJob.Name
        ' Only the first worksheet is used.
        ws = Workbook.Worksheets(0)
        HeaderCols = 1
        DataCols = 3

        Dim RW As New RowWriter
        RW.ChildItemsHandler = AddressOf OnGetChildren
        RW.LabelHandler = AddressOf OnLabel
        RW.DetailHandler = AddressOf OnDetail
        RW.TotalHandler = AddressOf OnTotal

        ' The name sits in the single header column, hours or rate in the first data column, and
        ' the amount in the column after it.
        NameCol = FirstHeaderCol
        RateCol = FirstDataCol
        AmountCol = RateCol + 1

        ws.Cells(0, NameCol).ColumnWidth = 50.0
        ws.Cells(0, RateCol).ColumnWidth = 12.0
        ws.Cells(0, AmountCol).ColumnWidth = 20.0

        With RW

            ' Each Write returns the number of rows it used, so r always points at the next free
            ' row; LastDataRow ends up one past the last written row.
            r = FirstHeaderRow

            r += .Write(New CellInfo("ContractCosts", "Contract Costs"), r, 0)

            r += .Write(New CellInfo("Fee", "Fee"), r, 0)
            r += .Write(New CellInfo("Revenue", "Revenue"), r, 0)

            LastDataRow = r

        End With

    End Sub

    ''' <summary>
    ''' Expands the tree as follows: ContractCosts splits into direct and indirect costs, and each
    ''' of those lists the model's pools of that class. A direct pool lists its account's child
    ''' accounts. An account lists its children, or employee labor rows when it is a leaf labor
    ''' account. Indirect pools and labor rows get no children.
    ''' </summary>
    Public Overridable Function OnGetChildren(Item As CellInfo) As List(Of CellInfo)
        Dim Result As New List(Of CellInfo)

        Select Case Item.ValueType

            Case "ContractCosts"
                Result.Add(New CellInfo("DirectCosts", "Direct Costs"))
                Result.Add(New CellInfo("IndirectCosts", "Indirect Costs"))

            Case "DirectCosts"
                For Each pool As CostPool In Model.CostPools
                    If pool.PoolClass = PoolClassEnum.Direct Then
                        Result.Add(New CellInfo("DirectPool", pool))
                    End If
                Next

            Case "IndirectCosts"
                For Each pool As CostPool In Model.CostPools
                    If pool.PoolClass = PoolClassEnum.Indirect Then
                        Result.Add(New CellInfo("IndirectPool", pool))
                    End If
                Next

            Case "DirectPool"

                For Each poolAccount As Account In DirectCast(Item.Value, CostPool).Account.Accounts
                    Result.Add(New CellInfo(poolAccount))
                Next

            Case "Account"

                Dim acct = CType(Item.Value, Account)
                If acct.HasChildren Then
                    For Each child As Account In acct.Accounts
                        Result.Add(New CellInfo(child))
                    Next
                ElseIf (acct.ReportingCategory And ReportingCategoryEnum.LaborCategories) = ReportingCategoryEnum.LaborCategories Then
                    For Each rLaborData In GetLaborData(acct.id, SelectedJob.id).Rows
                        Result.Add(New CellInfo("LaborRow", rLaborData))
                    Next
                End If

            Case Else

        End Select

        Return Result

    End Function

    Private NameCol, RateCol, AmountCol As Integer

    ''' <summary>
    ''' Returns how many rows the label used. Zero means no label row is written, as for direct
    ''' pools, whose accounts appear directly under the Direct Costs heading.
    ''' </summary>
    Public Overridable Function OnLabel(Item As CellInfo, Row As Integer, Level As Integer) As Integer
        Select Case Item.ValueType
            Case "ContractCosts"
                ws.Cells(Row, NameCol).Value = Indent(Item.Value, Level)
                ws.Cells(Row, NameCol, Row, AmountCol).Font.Bold = True
                Return 1
            Case "DirectCosts"
                ' One blank row is left above this heading, which is why the method returns 2
                ' rather than 1.
                Row += 1
                ws.Cells(Row, NameCol).Value = Indent(Item.Value, Level)
                ws.Cells(Row, RateCol).Value = "Hours"
                ws.Cells(Row, AmountCol).Value = "Amount"
                ws.Cells(Row, NameCol, Row, AmountCol).Font.Bold = True
                ws.Cells(Row, RateCol, Row, AmountCol).HorizontalAlignment = HAlign.Right
                Return 2
            Case "IndirectCosts"
                Row += 1
                ws.Cells(Row, NameCol).Value = Indent(Item.Value, Level)
                ws.Cells(Row, RateCol).Value = "Rate  "
                ws.Cells(Row, AmountCol).Value = "Amount"
                ws.Cells(Row, NameCol, Row, AmountCol).Font.Bold = True
                ws.Cells(Row, RateCol, Row, AmountCol).HorizontalAlignment = HAlign.Right
                Return 2
            ' Only bold formatting is applied to these rows; no label text is written here.
            Case "Fee", "Revenue"
                ws.Cells(Row, NameCol, Row, AmountCol).Font.Bold = True
                Return 1
            Case "DirectPool"
                Return 0
            Case "IndirectPool"
                ws.Cells(Row, NameCol).Value = Indent(CType(Item.Value, CostPool).ShortName, Level)
                Return 1
            Case "Account"
                Dim Acct = CType(Item.Value, Account)
                ws.Cells(Row, NameCol).Value = Indent(Acct.Name, Level)
                Return 1
            Case Else
                Return 0
        End Select
    End Function

    ''' <summary>
    ''' Returns 1 when a detail row is written and 0 otherwise.
    ''' </summary>
    Public Overridable Function OnDetail(Item As CellInfo, Row As Integer, Level As Integer, IsOther As Boolean) As Integer

        Select Case Item.ValueType

            ' Labor rows come from GetLaborData and show the employee's name, total hours and
            ' computed pay.
            Case "LaborRow"

                Dim Labor = CType(Item.Value, System.Data.DataRow)
                ws.Cells(Row, NameCol).Value = Indent(DBUtil.GetRowValue(Of String)(Labor, "Name", ""), Level)
                ws.Cells(Row, RateCol).Value = DBUtil.GetRowValue(Of Decimal)(Labor, "TotalHours", 0)
                ws.Cells(Row, RateCol).NumberFormat = FormatStrings.LaborHours
                ws.Cells(Row, AmountCol).Value = DBUtil.GetRowValue(Of Decimal)(Labor, "TotalPay", 0)
                ws.Cells(Row, AmountCol).NumberFormat = FormatStrings.Currency

                Return 1

            Case "IndirectPool"

                With CType(Item.Value, CostPool)

                    ws.Cells(Row, NameCol).Value = Indent(.ShortName, Level)
                    ' Both the billing rate and the job's allocation are read at the budget's date
                    ' key, and the rate is shown as a percentage.
                    ws.Cells(Row, RateCol).Value = .GetRate(Budget.DateKey, RateTypeEnum.Billing)
                    ws.Cells(Row, RateCol).NumberFormat = FormatStrings.Percentage
                    ws.Cells(Row, AmountCol).Value = .GetJobAllocation(Budget.DateKey, RateTypeEnum.Billing, SelectedJob.id)
                    ws.Cells(Row, AmountCol).NumberFormat = FormatStrings.Currency

                End With

                Return 1

            Case "Account"

                With CType(Item.Value, Account)

                    ' Labor accounts write no detail line of their own, because their employees
                    ' already appear as LaborRow children.
                    If (.ReportingCategory And ReportingCategoryEnum.LaborCategories) = ReportingCategoryEnum.LaborCategories Then
                        Return 0
                    Else
                        ws.Cells(Row, NameCol).Value = Indent(.Name, Level)
                        ws.Cells(Row, AmountCol).Value = .GetJobAmount(Budget.DateKey, SelectedJob.id)
                        ' Records this amount cell under "ACCOUNT:" plus the account id so it can
                        ' be found later with GetRef or GetRefs.
                        AddRef("ACCOUNT:" & .id, Row, AmountCol)
                        ws.Cells(Row, AmountCol).NumberFormat = FormatStrings.Currency
                    End If

                End With

                Return 1

            Case Else
                Return 0

        End Select

    End Function

    ''' <summary>
    ''' Writes a "Total ..." row for container items and returns how many rows it used, counted from
    ''' the row just above the one passed in. Item types it does not handle return 0 and write
    ''' nothing.
    ''' </summary>
    Public Overridable Function OnTotal(Item As CellInfo, Row As Integer, Level As Integer, Refs As List(Of Integer)) As Object
        Dim SubtotalRow = Row - 1

        Dim S As New Text.StringBuilder
        S.Append("Total ")

        Select Case Item.ValueType
            Case "DirectPool"
                Dim Pool = CType(Item.Value, CostPool)
                S.Append(Pool.ShortName)
            Case "Account"
                Dim Acct = DirectCast(Item.Value, Account)
                S.Append(Acct.NameWithoutNumber)
            Case "DirectCosts"
                S.Append("Direct Costs")
            Case "IndirectCosts"
                S.Append("Indirect Costs")
            Case "ContractCosts"
                S.Append("Contract Costs")
            Case Else
                Return 0
        End Select

        ' A top-level total skips a row and gets a double underline. For example, when called with
        ' Row 20 it writes row 21 and returns 2. Level 1 totals are bold with a top rule, and
        ' deeper totals get only the top rule; both return 1.
        If Level = 0 Then
            Row += 1

            ws.Cells(Row, NameCol, Row, AmountCol).Font.Bold = True
            ws.Cells(Row, AmountCol).Borders(BordersIndex.EdgeBottom).LineStyle = LineStyle.Double
        ElseIf Level < 2 Then
            ws.Cells(Row, NameCol, Row, AmountCol).Font.Bold = True
            ws.Cells(Row, AmountCol).Borders(BordersIndex.EdgeTop).LineStyle = LineStyle.Continuous
        Else
            ws.Cells(Row, AmountCol).Borders(BordersIndex.EdgeTop).LineStyle = LineStyle.Continuous
        End If

        ws.Cells(Row, NameCol).Value = Indent(S.ToString, Level)
        ' The amount is a SUM formula over the rows listed in Refs within the amount column.
        ws.Cells(Row, AmountCol).Formula = fSum(Refs, AmountCol)
        ws.Cells(Row, AmountCol).NumberFormat = FormatStrings.Currency

        Return Row - SubtotalRow

    End Function

    ''' <summary>
    ''' Created on the first AddRef call, so the lookups treat a Nothing dictionary as empty.
    ''' </summary>
    Private CellRefs As Dictionary(Of String, String)

    ''' <summary>
    ''' A name that is already present has its address replaced, so only the last cell recorded for
    ''' a key is kept.
    ''' </summary>
    Public Sub AddRef(Name As String, Row As Integer, Col As Integer)
        If CellRefs Is Nothing Then CellRefs = New Dictionary(Of String, String)
        If CellRefs.ContainsKey(Name) Then
            CellRefs(Name) = adr(Row, Col)
        Else
            CellRefs.Add(Name, adr(Row, Col))
        End If
    End Sub

    ''' <summary>
    ''' Returns the addresses of all keys that begin with Pattern, in the dictionary's enumeration
    ''' order, or an empty list when nothing has been recorded.
    ''' </summary>
    Public Function GetRefs(Pattern As String) As List(Of String)
        Dim Result As New List(Of String)

        If Not CellRefs Is Nothing Then
            For Each Name In CellRefs.Keys
                If Name.StartsWith(Pattern) Then
                    Result.Add(CellRefs(Name))
                End If
            Next
        End If

        Return Result
    End Function

    ''' <summary>
    ''' Returns an empty string when the name has never been recorded.
    ''' </summary>
    Public Function GetRef(Name As String) As String
        If CellRefs Is Nothing OrElse Not CellRefs.ContainsKey(Name) Then
            Return String.Empty
        Else
            Return CellRefs(Name)
        End If
    End Function

End Class
