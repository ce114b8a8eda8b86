' Stand-in for QuickBooks (a host program that cannot run here), answering from a company data
' file: the reports, computed from the file's <Posting> lines only (ProfitAndLossStandard, by
' customer/job, BalanceSheetPrevYearComp/Standard, CustomTxnDetail, TimeByJobSummary/Detail).
' Layout rules the program's readers rely on: every P&L DataRow has ColData colID 2; custom-detail
' DataRows never carry colID 1; TextRow opens a group and SubtotalRow closes it; RowData/@value is
' the customer:job full name or the account display name ("6000 · Payroll Expenses:6010 · ...").
Imports System.Globalization
Imports System.Xml.Linq

Friend Class Cells
    Inherits List(Of KeyValuePair(Of Integer, String))
    Public Overloads Sub Add(colId As Integer, value As String)
        If Not String.IsNullOrEmpty(value) Then MyBase.Add(New KeyValuePair(Of Integer, String)(colId, value))
    End Sub
End Class

Friend Class ReportBuilder
    Private ReadOnly _Ret As New XElement("ReportRet")
    Private ReadOnly _Data As New XElement("ReportData")
    Private _Rows, _Cols, _TitleRows As Integer

    Public Sub New(title As String, subtitle As String, basis As String)
        _Ret.Add(New XElement("ReportTitle", title), New XElement("ReportSubtitle", subtitle))
        If Not String.IsNullOrEmpty(basis) Then _Ret.Add(New XElement("ReportBasis", basis))
        _TitleRows = 1
    End Sub

    ''' <summary>Adds a ColDesc; returns its colID.</summary>
    Public Function Col(dataType As String, colType As String, ParamArray titles As String()) As Integer
        _Cols += 1
        Dim cd As New XElement("ColDesc", New XAttribute("colID", _Cols), New XAttribute("dataType", dataType))
        If titles.Length = 0 Then titles = {""}
        For i As Integer = 0 To titles.Length - 1
            Dim t As New XElement("ColTitle", New XAttribute("titleRow", i + 1))
            If Not String.IsNullOrEmpty(titles(i)) Then t.Add(New XAttribute("value", titles(i)))
            cd.Add(t)
        Next
        _TitleRows = Math.Max(_TitleRows, titles.Length)
        cd.Add(New XElement("ColType", colType))
        _Ret.Add(cd)
        Return _Cols
    End Function

    Private Function NewRow(kind As String) As XElement
        _Rows += 1
        Dim r As New XElement(kind, New XAttribute("rowNumber", _Rows))
        _Data.Add(r)
        Return r
    End Function

    Public Sub TextRow(value As String)
        NewRow("TextRow").Add(New XAttribute("value", value))
    End Sub

    ''' <summary>A DataRow; rowType Nothing writes no RowData.</summary>
    Public Sub DataRow(rowType As String, rowValue As String, cells As Cells)
        Dim r As XElement = NewRow("DataRow")
        If rowType IsNot Nothing Then r.Add(New XElement("RowData", New XAttribute("rowType", rowType), New XAttribute("value", rowValue)))
        AddCells(r, cells)
    End Sub

    ''' <summary>SubtotalRow or TotalRow.</summary>
    Public Sub SumRow(kind As String, cells As Cells)
        AddCells(NewRow(kind), cells)
    End Sub

    Private Shared Sub AddCells(r As XElement, cells As Cells)
        For Each c As KeyValuePair(Of Integer, String) In cells.OrderBy(Function(x) x.Key)
            r.Add(New XElement("ColData", New XAttribute("colID", c.Key), New XAttribute("value", c.Value)))
        Next
    End Sub

    Public Function Finish() As RqResult
        Dim head As XElement = _Ret.Element("ColDesc")
        Dim counts As Object() = {New XElement("NumRows", _Rows), New XElement("NumColumns", _Cols), New XElement("NumColTitleRows", _TitleRows)}
        If head IsNot Nothing Then head.AddBeforeSelf(counts) Else _Ret.Add(counts)
        _Ret.Add(_Data)
        Dim r As New RqResult
        r.Items.Add(_Ret)
        Return r
    End Function
End Class

Friend Module QbReports
    Private ReadOnly PlTypes As String() = {"Income", "OtherIncome", "CostOfGoodsSold", "Expense", "OtherExpense"}
    Private ReadOnly BsTypes As String() = {"Bank", "AccountsReceivable", "OtherCurrentAsset", "FixedAsset", "OtherAsset",
        "AccountsPayable", "CreditCard", "OtherCurrentLiability", "LongTermLiability", "Equity"}
    Private ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture

    Public Function Report(cf As CompanyFile, rq As XElement) As RqResult
        Select Case rq.Name.LocalName
            Case "GeneralSummaryReportQueryRq"
                Dim type As String = CStr(rq.Element("GeneralSummaryReportType"))
                Dim cols As String = If(CStr(rq.Element("SummarizeColumnsBy")), "TotalOnly")
                Select Case type
                    Case "ProfitAndLossStandard", "ProfitAndLossByJob"
                        If type = "ProfitAndLossByJob" Then cols = "Customer"
                        If cols = "Customer" OrElse cols = "TotalOnly" Then Return ProfitAndLoss(cf, rq, cols = "Customer")
                    Case "BalanceSheetPrevYearComp", "BalanceSheetStandard"
                        If cols = "TotalOnly" Then Return BalanceSheet(cf, rq, type = "BalanceSheetPrevYearComp")
                End Select
                ' Only these report types and column summaries are answered; others, such as
                ' SummarizeColumnsBy Month or Class, get an unsupported answer from this stub,
                ' though QuickBooks itself produces them.
                Return QbxmlAnswer.Unsupported(rq.Name.LocalName & " " & type & " by " & cols)
            Case "CustomDetailReportQueryRq"
                Return CustomDetail(cf, rq)
            Case Else
                Return TimeReport(cf, rq)
        End Select
    End Function

    ''' <summary>The basic account types an AccountTypeFilter value stands for.</summary>
    Private Function TypesOf(filter As String) As String()
        Select Case filter
            Case "CostOfSales" : Return {"CostOfGoodsSold"}
            Case "AllowedFor1099" : Return {"CostOfGoodsSold", "Expense", "OtherExpense"}
            Case "APAndSalesTax" : Return {"AccountsPayable", "OtherCurrentLiability"}
            Case "APOrCreditCard" : Return {"AccountsPayable", "CreditCard"}
            Case "ARAndAP" : Return {"AccountsReceivable", "AccountsPayable"}
            Case "Asset" : Return {"Bank", "AccountsReceivable", "OtherCurrentAsset", "FixedAsset", "OtherAsset"}
            Case "BalanceSheet" : Return BsTypes
            Case "BankAndARAndAPAndUF" : Return {"Bank", "AccountsReceivable", "AccountsPayable", "OtherCurrentAsset"}
            Case "BankAndUF" : Return {"Bank", "OtherCurrentAsset"}
            Case "CurrentAsset" : Return {"Bank", "AccountsReceivable", "OtherCurrentAsset"}
            Case "CurrentAssetAndExpense" : Return {"Bank", "AccountsReceivable", "OtherCurrentAsset", "CostOfGoodsSold", "Expense", "OtherExpense"}
            Case "CurrentLiability" : Return {"AccountsPayable", "CreditCard", "OtherCurrentLiability"}
            Case "EquityAndIncomeAndExpense" : Return PlTypes.Concat({"Equity"}).ToArray
            Case "ExpenseAndOtherExpense" : Return {"Expense", "OtherExpense"}
            Case "IncomeAndExpense" : Return PlTypes
            Case "IncomeAndOtherIncome" : Return {"Income", "OtherIncome"}
            Case "Liability" : Return {"AccountsPayable", "CreditCard", "OtherCurrentLiability", "LongTermLiability"}
            Case "LiabilityAndEquity" : Return {"AccountsPayable", "CreditCard", "OtherCurrentLiability", "LongTermLiability", "Equity"}
            Case "OrdinaryExpense" : Return {"CostOfGoodsSold", "Expense"}
            Case "OrdinaryIncome" : Return {"Income"}
            Case "OrdinaryIncomeAndCOGS" : Return {"Income", "CostOfGoodsSold"}
            Case "OrdinaryIncomeAndExpense" : Return {"Income", "CostOfGoodsSold", "Expense"}
            Case "OtherIncomeOrExpense" : Return {"OtherIncome", "OtherExpense"}
        End Select
        Return {filter}
    End Function

    ''' <summary>Posting lines passing ReportAccountFilter, ReportEntityFilter and (optionally) the period, by date then file order.</summary>
    Private Function Filtered(cf As CompanyFile, rq As XElement, usePeriod As Boolean) As List(Of PostingLine)
        Dim p As Period = If(usePeriod, QbDates.RequestPeriod(cf, rq), Period.All)
        Dim accounts As HashSet(Of ListNode) = Nothing
        Dim types As HashSet(Of String) = Nothing
        Dim raf As XElement = rq.Element("ReportAccountFilter")
        If raf IsNot Nothing Then
            For Each e As XElement In raf.Elements
                Dim n As String = e.Name.LocalName
                If n = "AccountTypeFilter" Then
                    If types Is Nothing Then types = New HashSet(Of String)
                    types.UnionWith(TypesOf(e.Value.Trim))
                Else
                    If accounts Is Nothing Then accounts = New HashSet(Of ListNode)
                    Dim a As ListNode = CompanyFile.Find(cf.Accounts, e.Value.Trim)
                    If a Is Nothing Then Continue For
                    If n.EndsWith("WithChildren") Then accounts.UnionWith(cf.Accounts.Where(Function(x) x.IsUnder(a))) Else accounts.Add(a)
                End If
            Next
        End If
        Dim jobs As HashSet(Of ListNode) = Nothing
        Dim names As HashSet(Of String) = Nothing
        Dim ref As XElement = rq.Element("ReportEntityFilter")
        If ref IsNot Nothing Then
            jobs = QbxmlAnswer.EntitySet(cf.Customers, ref)
            names = New HashSet(Of String)(jobs.Select(Function(j) j.FullName), StringComparer.OrdinalIgnoreCase)
            For Each e As XElement In ref.Elements.Where(Function(x) x.Name.LocalName <> "EntityTypeFilter")
                Dim emp As ListNode = CompanyFile.Find(cf.Employees, e.Value.Trim)
                If emp IsNot Nothing Then
                    names.Add(emp.Name)
                ElseIf e.Name.LocalName.StartsWith("FullName") Then
                    names.Add(e.Value.Trim)
                End If
            Next
        End If
        Return cf.Lines.Where(Function(l) p.Contains(l.TxnDate) AndAlso
                                  (accounts Is Nothing OrElse accounts.Contains(l.Account)) AndAlso
                                  (types Is Nothing OrElse types.Contains(l.Account.AccountType)) AndAlso
                                  (jobs Is Nothing OrElse (l.Job IsNot Nothing AndAlso jobs.Contains(l.Job)) OrElse names.Contains(If(l.Name, "")))) _
                       .OrderBy(Function(l) l.TxnDate).ThenBy(Function(l) l.Order).ToList
    End Function

    Private Function Subtitle(p As Period) As String
        If p.From = Date.MinValue AndAlso p.To = Date.MaxValue.Date Then Return "All Transactions"
        Dim f As String = If(p.From = Date.MinValue, "", p.From.ToString("MMMM d, yyyy", Inv))
        Dim t As String = If(p.To = Date.MaxValue.Date, "", p.To.ToString("MMMM d, yyyy", Inv))
        Return (f & " through " & t).Trim
    End Function

    Private Function Basis(rq As XElement) As String
        Return If(CStr(rq.Element("ReportBasis")), "Accrual")
    End Function

    ''' <summary>ProfitAndLossStandard, optionally with one column per customer/job that has lines.</summary>
    Private Function ProfitAndLoss(cf As CompanyFile, rq As XElement, byCustomer As Boolean) As RqResult
        Dim lines As List(Of PostingLine) = Filtered(cf, rq, True).Where(Function(l) PlTypes.Contains(l.Account.AccountType)).ToList
        Dim b As New ReportBuilder(If(byCustomer, "Profit & Loss by Job", "Profit & Loss"), Subtitle(QbDates.RequestPeriod(cf, rq)), Basis(rq))
        b.Col("STRTYPE", "Label")
        Dim jobCols As New List(Of KeyValuePair(Of ListNode, Integer))
        If byCustomer Then
            Dim withLines As New HashSet(Of ListNode)(lines.Where(Function(l) l.Job IsNot Nothing).Select(Function(l) l.Job))
            For Each root As ListNode In cf.Customers.Where(Function(c) c.Parent Is Nothing)
                AddJobColumns(b, root, withLines, jobCols)
            Next
        End If
        Dim totalCol As Integer = b.Col("AMTTYPE", "Total", "TOTAL")
        ' Each account with lines becomes one flat DataRow, and Net Income is the only summary
        ' row; QuickBooks' own Profit & Loss also groups accounts under Ordinary Income/Expense
        ' headings, with Total Income, Gross Profit and Net Ordinary Income subtotal rows.
        For Each a As ListNode In cf.Accounts
            Dim own As List(Of PostingLine) = lines.Where(Function(l) l.Account Is a).ToList
            If own.Count = 0 Then Continue For
            Dim cells As New Cells From {{1, a.Segment}}
            For Each jc As KeyValuePair(Of ListNode, Integer) In jobCols
                Dim v As Decimal = own.Where(Function(l) l.Job Is jc.Key).Sum(Function(l) l.Amount)
                If v <> 0 Then cells.Add(jc.Value, QbxmlAnswer.Money(v))
            Next
            cells.Add(totalCol, QbxmlAnswer.Money(own.Sum(Function(l) l.Amount)))
            b.DataRow("account", a.Display, cells)
        Next
        Dim net As Func(Of PostingLine, Decimal) = Function(l) If(l.Account.AccountType.EndsWith("Income"), l.Amount, -l.Amount)
        Dim totals As New Cells From {{1, "Net Income"}}
        For Each jc As KeyValuePair(Of ListNode, Integer) In jobCols
            Dim v As Decimal = lines.Where(Function(l) l.Job Is jc.Key).Sum(net)
            If v <> 0 Then totals.Add(jc.Value, QbxmlAnswer.Money(v))
        Next
        totals.Add(totalCol, QbxmlAnswer.Money(lines.Sum(net)))
        b.SumRow("TotalRow", totals)
        Return b.Finish
    End Function

    ''' <summary>Sub-jobs first, then the job's own column. Titles: the name, "(Parent)", "(Grandparent)", ...;
    ''' when sub-jobs have lines too: "Name - Other", "(Name)", "(Parent)", ...</summary>
    Private Sub AddJobColumns(b As ReportBuilder, n As ListNode, withLines As HashSet(Of ListNode), cols As List(Of KeyValuePair(Of ListNode, Integer)))
        If Not withLines.Any(Function(j) j.IsUnder(n)) Then Return
        Dim childHas As Boolean = False
        For Each c As ListNode In n.Children
            If withLines.Any(Function(j) j.IsUnder(c)) Then childHas = True
            AddJobColumns(b, c, withLines, cols)
        Next
        If Not withLines.Contains(n) Then Return
        ' An "Other" column sits under its own job's heading, so that heading comes first.
        Dim titles As New List(Of String) From {If(childHas, n.Name & " - Other", n.Name)}
        Dim p As ListNode = If(childHas, n, n.Parent)
        While p IsNot Nothing
            titles.Add("(" & p.Name & ")")
            p = p.Parent
        End While
        cols.Add(New KeyValuePair(Of ListNode, Integer)(n, b.Col("AMTTYPE", "Amount", titles.ToArray)))
    End Sub

    ''' <summary>Balances as of the period end (today if none) and, for the comparison, one year earlier.</summary>
    Private Function BalanceSheet(cf As CompanyFile, rq As XElement, comparison As Boolean) As RqResult
        Dim p As Period = QbDates.RequestPeriod(cf, rq)
        Dim asOf As Date = If(p.To = Date.MaxValue.Date, cf.Today, p.To)
        Dim prior As Date = asOf.AddYears(-1)
        Dim lines As List(Of PostingLine) = Filtered(cf, rq, False).Where(Function(l) BsTypes.Contains(l.Account.AccountType)).ToList
        Dim b As New ReportBuilder(If(comparison, "Balance Sheet Prev Year Comparison", "Balance Sheet"), "As of " & asOf.ToString("MMMM d, yyyy", Inv), Basis(rq))
        b.Col("STRTYPE", "Label")
        b.Col("AMTTYPE", "Amount", asOf.ToString("MMM d, yy", Inv))
        If comparison Then
            b.Col("AMTTYPE", "Amount", prior.ToString("MMM d, yy", Inv))
            b.Col("AMTTYPE", "Amount", "$ Change")
        End If
        Dim tc, tp As Decimal
        ' Assets, liabilities and equity are summed into one TOTAL and no Net Income line is
        ' derived from income and expense accounts, unlike QuickBooks' Balance Sheet, which has
        ' separate TOTAL ASSETS and TOTAL LIABILITIES & EQUITY sections and a Net Income row under
        ' equity.
        For Each a As ListNode In cf.Accounts
            Dim own As List(Of PostingLine) = lines.Where(Function(l) l.Account Is a).ToList
            Dim cur As Decimal = own.Where(Function(l) l.TxnDate <= asOf).Sum(Function(l) l.Amount)
            Dim pri As Decimal = own.Where(Function(l) l.TxnDate <= prior).Sum(Function(l) l.Amount)
            If cur = 0 AndAlso (pri = 0 OrElse Not comparison) Then Continue For
            tc += cur : tp += pri
            b.DataRow("account", a.Display, BsCells(a.Segment, cur, pri, comparison))
        Next
        b.SumRow("TotalRow", BsCells("TOTAL", tc, tp, comparison))
        Return b.Finish
    End Function

    Private Function BsCells(label As String, cur As Decimal, pri As Decimal, comparison As Boolean) As Cells
        Dim c As New Cells From {{1, label}, {2, QbxmlAnswer.Money(cur)}}
        If comparison Then c.Add(3, QbxmlAnswer.Money(pri)) : c.Add(4, QbxmlAnswer.Money(cur - pri))
        Return c
    End Function

    Private Function ColumnTitle(col As String) As String
        Select Case col
            Case "TxnType" : Return "Type"
            Case "SourceName" : Return "Name"
            Case "Quantity" : Return "Qty"
        End Select
        Return col
    End Function

    Private Function ColumnType(col As String) As String
        Select Case col
            Case "Date" : Return "DATETYPE"
            Case "Quantity" : Return "QUANTYPE"
            Case "Amount" : Return "AMTTYPE"
        End Select
        Return "STRTYPE"
    End Function

    Private Function Cell(l As PostingLine, col As String) As String
        Select Case col
            Case "TxnType" : Return l.TxnType
            Case "Date" : Return l.TxnDate.ToString("yyyy-MM-dd", Inv)
            Case "SourceName", "Name" : Return l.Name
            Case "Item", "PayrollItem" : Return l.Item
            Case "Quantity" : Return If(l.Qty.HasValue, QbxmlAnswer.Qty(l.Qty.Value), Nothing)
            Case "Amount" : Return QbxmlAnswer.Money(l.Amount)
            Case "Account" : Return l.Account.Display
        End Select
        Return Nothing
    End Function

    ''' <summary>Grouped row layout shared by the detail reports: TextRow, rows, sub-groups, SubtotalRow.</summary>
    Private Class GroupWriter
        Public B As ReportBuilder
        Public Lines As List(Of PostingLine)
        Public RowType As String
        Public KeyOf As Func(Of PostingLine, ListNode)
        Public RowValue As Func(Of ListNode, String)
        Public Label As Func(Of ListNode, String)
        Public RowCells As Func(Of PostingLine, Cells)
        Public SumCells As Func(Of String, IEnumerable(Of PostingLine), Cells)

        Public Sub Emit(n As ListNode)
            Dim mine As List(Of PostingLine) = Lines.Where(Function(l) KeyOf(l) IsNot Nothing AndAlso KeyOf(l).IsUnder(n)).ToList
            If mine.Count = 0 Then Return
            B.TextRow(Label(n))
            For Each l As PostingLine In mine.Where(Function(x) KeyOf(x) Is n)
                B.DataRow(RowType, RowValue(n), RowCells(l))
            Next
            For Each c As ListNode In n.Children
                Emit(c)
            Next
            B.SumRow("SubtotalRow", SumCells("Total " & Label(n), mine))
        End Sub
    End Class

    ''' <summary>CustomTxnDetail: IncludeColumn i is colID i+1; SummarizeRowsBy Customer or Account groups, anything else is flat.</summary>
    Private Function CustomDetail(cf As CompanyFile, rq As XElement) As RqResult
        Dim cols As List(Of String) = rq.Elements("IncludeColumn").Select(Function(e) e.Value.Trim).ToList
        If cols.Count = 0 Then cols = New List(Of String) From {"TxnType", "Date", "SourceName", "Account", "Amount"}
        Dim b As New ReportBuilder("Custom Transaction Detail Report", Subtitle(QbDates.RequestPeriod(cf, rq)), Basis(rq))
        b.Col("STRTYPE", "Blank")
        For Each c As String In cols
            b.Col(ColumnType(c), c, ColumnTitle(c))
        Next
        Dim lines As List(Of PostingLine) = Filtered(cf, rq, True)
        Dim rowCells As Func(Of PostingLine, Cells) =
            Function(l)
                Dim r As New Cells
                For i As Integer = 0 To cols.Count - 1
                    r.Add(i + 2, Cell(l, cols(i)))
                Next
                Return r
            End Function
        Dim sumCells As Func(Of String, IEnumerable(Of PostingLine), Cells) =
            Function(label, ls)
                Dim r As New Cells From {{1, label}}
                Dim qi As Integer = cols.IndexOf("Quantity"), ai As Integer = cols.IndexOf("Amount")
                If qi >= 0 Then r.Add(qi + 2, QbxmlAnswer.Qty(ls.Where(Function(l) l.Qty.HasValue).Sum(Function(l) l.Qty.Value)))
                If ai >= 0 Then r.Add(ai + 2, QbxmlAnswer.Money(ls.Sum(Function(l) l.Amount)))
                Return r
            End Function
        Dim g As New GroupWriter With {.B = b, .Lines = lines, .RowCells = rowCells, .SumCells = sumCells}
        Select Case CStr(rq.Element("SummarizeRowsBy"))
            Case "Customer"
                For Each l As PostingLine In lines.Where(Function(x) x.Job Is Nothing)
                    b.DataRow(Nothing, Nothing, rowCells(l))
                Next
                g.RowType = "customer" : g.KeyOf = Function(l) l.Job
                g.RowValue = Function(n) n.FullName : g.Label = Function(n) n.Name
                For Each root As ListNode In cf.Customers.Where(Function(c) c.Parent Is Nothing)
                    g.Emit(root)
                Next
            Case "Account"
                g.RowType = "account" : g.KeyOf = Function(l) l.Account
                g.RowValue = Function(n) n.Display : g.Label = Function(n) n.Segment
                For Each root As ListNode In cf.Accounts.Where(Function(c) c.Parent Is Nothing)
                    g.Emit(root)
                Next
            ' SummarizeRowsBy values other than Customer and Account, such as Class or Month, give
            ' an ungrouped list in this stub, whereas QuickBooks groups the rows by them.
            Case Else
                For Each l As PostingLine In lines
                    b.DataRow(Nothing, Nothing, rowCells(l))
                Next
        End Select
        b.SumRow("TotalRow", sumCells("TOTAL", lines))
        Return b.Finish
    End Function

    Private Function Duration(hours As Decimal) As String
        Dim minutes As Long = CLng(Math.Round(hours * 60D))
        Return "PT" & (minutes \ 60).ToString(Inv) & "H" & (minutes Mod 60).ToString(Inv) & "M"
    End Function

    ''' <summary>Time by job: posting lines with a job whose name is an employee and that carry a quantity (hours).</summary>
    Private Function TimeReport(cf As CompanyFile, rq As XElement) As RqResult
        Dim type As String = CStr(rq.Element("TimeReportType"))
        Dim empNames As New HashSet(Of String)(cf.Employees.Select(Function(e) e.Name), StringComparer.OrdinalIgnoreCase)
        Dim lines As List(Of PostingLine) = Filtered(cf, rq, True).Where(Function(l) l.Qty.HasValue AndAlso l.Job IsNot Nothing AndAlso empNames.Contains(If(l.Name, ""))).ToList
        ' TimeByItem and TimeByName get an unsupported answer from this stub, though QuickBooks
        ' produces those time reports as well.
        If type <> "TimeByJobSummary" AndAlso type <> "TimeByJobDetail" Then Return QbxmlAnswer.Unsupported(rq.Name.LocalName & " " & type)
        Dim b As New ReportBuilder(If(type = "TimeByJobDetail", "Time by Job Detail", "Time by Job Summary"), Subtitle(QbDates.RequestPeriod(cf, rq)), Nothing)
        b.Col("STRTYPE", "Label")
        Dim hours As Func(Of IEnumerable(Of PostingLine), String) = Function(ls) Duration(ls.Sum(Function(l) l.Qty.Value))
        If type = "TimeByJobDetail" Then
            b.Col("DATETYPE", "Date", "Date") : b.Col("STRTYPE", "Name", "Name") : b.Col("STRTYPE", "Item", "Service Item") : b.Col("DURATIONTYPE", "Duration", "Duration")
            Dim g As New GroupWriter With {.B = b, .Lines = lines, .RowType = "customer", .KeyOf = Function(l) l.Job,
                .RowValue = Function(n) n.FullName, .Label = Function(n) n.Name,
                .RowCells = Function(l) New Cells From {{2, l.TxnDate.ToString("yyyy-MM-dd", Inv)}, {3, l.Name}, {4, l.Item}, {5, hours({l})}},
                .SumCells = Function(label, ls) New Cells From {{1, label}, {5, hours(ls)}}}
            For Each root As ListNode In cf.Customers.Where(Function(c) c.Parent Is Nothing)
                g.Emit(root)
            Next
            b.SumRow("TotalRow", New Cells From {{1, "TOTAL"}, {5, hours(lines)}})
            Return b.Finish
        End If
        ' TimeByJobSummary: one row per customer:job with time, then the total.
        Dim totalCol As Integer = b.Col("DURATIONTYPE", "Duration", "TOTAL")
        For Each j As ListNode In cf.Customers
            Dim own As List(Of PostingLine) = lines.Where(Function(l) l.Job Is j).ToList
            If own.Count > 0 Then b.DataRow("customer", j.FullName, New Cells From {{1, j.FullName}, {totalCol, hours(own)}})
        Next
        b.SumRow("TotalRow", New Cells From {{1, "TOTAL"}, {totalCol, hours(lines)}})
        Return b.Finish
    End Function
End Module
