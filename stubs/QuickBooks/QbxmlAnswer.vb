' Stand-in for QuickBooks (a host program that cannot run here), answering from a company data
' file: the qbXML envelope, request checks, status codes, and the list, company, preferences and
' transaction queries. Element order and the qbXML version are not validated (QuickBooks does).
Imports System.Globalization
Imports System.Runtime.InteropServices
Imports System.Xml.Linq

Friend Class RqResult
    Public Code As Integer
    Public Message As String
    Public ReadOnly Items As New List(Of XElement)
    Public Sub New(Optional code As Integer = 0, Optional message As String = Nothing)
        Me.Code = code
        Me.Message = message
    End Sub
End Class

Friend Module QbxmlAnswer
    Private Const ParseErrorText As String = "QuickBooks found an error when parsing the provided XML text stream."

    Private ReadOnly AccountTypes As String() = {"AccountsPayable", "AccountsReceivable", "Bank", "CostOfGoodsSold", "CreditCard",
        "Equity", "Expense", "FixedAsset", "Income", "LongTermLiability", "NonPosting", "OtherAsset", "OtherCurrentAsset",
        "OtherCurrentLiability", "OtherExpense", "OtherIncome"}
    Private ReadOnly SummarizeBy As String() = {"Account", "BalanceSheet", "Class", "Customer", "CustomerType", "Day", "Employee",
        "FourWeek", "HalfMonth", "IncomeStatement", "ItemDetail", "ItemType", "Month", "Payee", "PaymentMethod", "PayrollItem",
        "PayrollItemDetail", "PayrollYtdDetail", "Quarter", "SalesRep", "SalesTaxCode", "ShipVia", "Terms", "TotalOnly", "TwoWeek",
        "Vendor", "VendorType", "Week", "Year"}
    Private ReadOnly Bools As String() = {"true", "false"}

    ''' <summary>Elements whose value must be one of a qbXML enumeration.</summary>
    Private ReadOnly Enums As New Dictionary(Of String, String()) From {
        {"ActiveStatus", {"ActiveOnly", "InactiveOnly", "All"}},
        {"DateMacro", QbDates.Macros}, {"ReportDateMacro", QbDates.Macros},
        {"GeneralSummaryReportType", {"BalanceSheetByClass", "BalanceSheetPrevYearComp", "BalanceSheetStandard", "BalanceSheetSummary",
            "CustomerBalanceSummary", "ExpenseByVendorSummary", "IncomeByCustomerSummary", "IncomeTaxSummary", "InventoryStockStatusByItem",
            "InventoryStockStatusByVendor", "InventoryValuationSummary", "PhysicalInventoryWorksheet", "ProfitAndLossByClass",
            "ProfitAndLossByJob", "ProfitAndLossPrevYearComp", "ProfitAndLossStandard", "ProfitAndLossYTDComp", "PurchaseByItemSummary",
            "PurchaseByVendorSummary", "SalesByCustomerSummary", "SalesByItemSummary", "SalesByRepSummary", "SalesTaxLiability",
            "SalesTaxRevenueSummary", "TrialBalance", "VendorBalanceSummary"}},
        {"CustomDetailReportType", {"CustomTxnDetail"}},
        {"TimeReportType", {"TimeByItem", "TimeByJobDetail", "TimeByJobSummary", "TimeByName"}},
        {"ReportDetailLevelFilter", {"All", "AllExceptSummary", "SummaryOnly"}},
        {"ReportBasis", {"Accrual", "Cash", "None"}},
        {"SummarizeColumnsBy", SummarizeBy}, {"SummarizeRowsBy", SummarizeBy},
        {"AccountType", AccountTypes},
        {"AccountTypeFilter", AccountTypes.Concat({"AllowedFor1099", "APAndSalesTax", "APOrCreditCard", "ARAndAP", "Asset", "BalanceSheet",
            "BankAndARAndAPAndUF", "BankAndUF", "CostOfSales", "CurrentAsset", "CurrentAssetAndExpense", "CurrentLiability",
            "EquityAndIncomeAndExpense", "ExpenseAndOtherExpense", "IncomeAndExpense", "IncomeAndOtherIncome", "Liability",
            "LiabilityAndEquity", "OrdinaryExpense", "OrdinaryIncome", "OrdinaryIncomeAndCOGS", "OrdinaryIncomeAndExpense",
            "OtherIncomeOrExpense"}).ToArray},
        {"IncludeColumn", {"Account", "Aging", "Amount", "AmountDifference", "AverageCost", "BilledDate", "BillingStatus", "CalculatedAmount",
            "Class", "ClearedStatus", "CostPrice", "Credit", "Currency", "Date", "Debit", "DeliveryDate", "DueDate", "EstimateActive",
            "ExchangeRate", "FOB", "IncomeSubjectToTax", "Invoiced", "Item", "ItemDesc", "LastModifiedBy", "LatestOrPriorState", "Memo",
            "ModifiedTime", "Name", "NameAccountNumber", "NameAddress", "NameCity", "NameContact", "NameEmail", "NameFax", "NamePhone",
            "NameState", "NameZip", "OpenBalance", "OriginalAmount", "PaidAmount", "PaidStatus", "PaidThroughDate", "PaymentMethod",
            "PayrollItem", "PONumber", "PrintStatus", "ProgressAmount", "ProgressPercent", "Quantity", "QuantityAvailable",
            "QuantityOnHand", "QuantityOnSalesOrder", "ReceivedQuantity", "RefNumber", "RunningBalance", "SalesRep", "SalesTaxCode",
            "SerialOrLotNumber", "ShipDate", "ShipMethod", "SourceName", "SplitAccount", "SSNOrTaxID", "TaxLine", "TaxTableVersion",
            "Terms", "TxnID", "TxnNumber", "TxnType", "UnitPrice", "UserEdit", "ValueOnHand", "WageBase", "WageBaseTips"}},
        {"DataExtType", {"AMTTYPE", "DATETIMETYPE", "INTTYPE", "PERCENTTYPE", "PRICETYPE", "QUANTYPE", "STR1024TYPE", "STR255TYPE"}},
        {"OtherDataExtType", {"Company"}},
        {"IncludeLineItems", Bools}, {"IncludeLinkedTxns", Bools}, {"IncludeSubcolumns", Bools}, {"IsActive", Bools}}

    Private ReadOnly DateElements As String() = {"FromReportDate", "ToReportDate", "FromTxnDate", "ToTxnDate"}

    Friend Function ParseError(Optional detail As String = Nothing) As COMException
        Return New COMException(ParseErrorText & If(detail Is Nothing, "", " " & detail))
    End Function

    Private Function Lenient() As Boolean
        Return Environment.GetEnvironmentVariable("QBSTUB_LENIENT_MACROS") = "1"
    End Function

    ''' <summary>Answers one qbXML message (every request in it, in order).</summary>
    Public Function Answer(cf As CompanyFile, requestXml As String) As String
        Dim doc As XDocument
        Try
            doc = XDocument.Parse(If(requestXml, ""))
        Catch ex As Xml.XmlException
            Throw ParseError(ex.Message)
        End Try
        Dim msgs As XElement = If(doc.Root?.Name.LocalName = "QBXML", doc.Root.Element("QBXMLMsgsRq"), Nothing)
        If msgs Is Nothing Then Throw ParseError("The message has no QBXML/QBXMLMsgsRq.")
        Check(msgs)
        Dim continueOnError As Boolean = CStr(msgs.Attribute("onError")) = "continueOnError"
        Dim rsList As New XElement("QBXMLMsgsRs")
        For Each rq As XElement In msgs.Elements
            Dim name As String = rq.Name.LocalName
            Dim res As RqResult = AnswerOne(cf, rq)
            Dim rs As New XElement(If(name.EndsWith("Rq"), name.Substring(0, name.Length - 2), name) & "Rs")
            If rq.Attribute("requestID") IsNot Nothing Then rs.Add(New XAttribute("requestID", rq.Attribute("requestID").Value))
            Dim sev As String = If(res.Code <= 1, "Info", If(res.Code < 1000, "Warn", "Error"))
            rs.Add(New XAttribute("statusCode", res.Code), New XAttribute("statusSeverity", sev),
                   New XAttribute("statusMessage", If(res.Message, If(res.Code = 0, "Status OK", "A query request did not find a matching object in QuickBooks"))))
            rs.Add(res.Items)
            rsList.Add(rs)
            If sev = "Error" AndAlso Not continueOnError Then Exit For
        Next
        Return "<?xml version=""1.0"" ?>" & vbCrLf & New XElement("QBXML", rsList).ToString
    End Function

    ''' <summary>Unknown or empty enum values, bad dates and empty entity filters are parse errors, as in QuickBooks.</summary>
    Private Sub Check(msgs As XElement)
        For Each e As XElement In msgs.Descendants.ToList
            Dim n As String = e.Name.LocalName
            Dim allowed As String() = Nothing
            If Enums.TryGetValue(n, allowed) Then
                Dim v As String = e.Value.Trim
                ' When QBSTUB_LENIENT_MACROS is 1, macro values listed in QbDates.LenientMacros
                ' are rewritten, and so are the account types Fixed and Revenue, instead of
                ' failing. QuickBooks rejects values outside its enumerations as parse errors.
                If Lenient() Then
                    Dim mapped As String = Nothing
                    If (n = "DateMacro" OrElse n = "ReportDateMacro") AndAlso QbDates.LenientMacros.TryGetValue(v, mapped) Then
                        e.Value = mapped : Continue For
                    End If
                    If (n = "AccountTypeFilter" OrElse n = "AccountType") AndAlso (v = "Fixed" OrElse v = "Revenue") Then
                        e.Value = If(v = "Fixed", "FixedAsset", "Income") : Continue For
                    End If
                End If
                If Not allowed.Contains(v) Then Throw ParseError("""" & v & """ is not a valid value for " & n & ".")
            ElseIf DateElements.Contains(n) Then
                Dim d As Date
                If Not Date.TryParseExact(e.Value.Trim, "yyyy-MM-dd", CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then
                    Throw ParseError("""" & e.Value & """ is not a valid date for " & n & ".")
                End If
            ElseIf (n = "EntityFilter" OrElse n = "ReportEntityFilter") AndAlso Not e.HasElements Then
                Throw ParseError("The element " & n & " is empty.")
            End If
        Next
    End Sub

    Private Function AnswerOne(cf As CompanyFile, rq As XElement) As RqResult
        Select Case rq.Name.LocalName
            Case "CompanyQueryRq" : Return CompanyQuery(cf, rq)
            Case "PreferencesQueryRq"
                Dim r As New RqResult
                Dim p As XElement = cf.Root.Element("PreferencesRet")
                If p IsNot Nothing Then r.Items.Add(Shape(Clean(p), rq))
                Return r
            Case "AccountQueryRq" : Return ListQuery(rq, cf.Accounts, True)
            Case "CustomerQueryRq" : Return ListQuery(rq, cf.Customers, True)
            Case "EmployeeQueryRq" : Return ListQuery(rq, cf.Employees, False)
            Case "ItemQueryRq" : Return ListQuery(rq, cf.Items, True)
            Case "ItemServiceQueryRq" : Return ListQuery(rq, cf.Items.Where(Function(i) i.El.Name.LocalName = "ItemServiceRet").ToList, True)
            Case "ItemOtherChargeQueryRq" : Return ListQuery(rq, cf.Items.Where(Function(i) i.El.Name.LocalName = "ItemOtherChargeRet").ToList, True)
            Case "PayrollItemWageQueryRq" : Return ListQuery(rq, cf.PayrollItems, False)
            Case "DataExtDefQueryRq" : Return DataExtDefQuery(cf, rq)
            Case "InvoiceQueryRq" : Return TxnQuery(cf, rq, "Invoice")
            Case "CreditMemoQueryRq" : Return TxnQuery(cf, rq, "CreditMemo")
            Case "EstimateQueryRq" : Return TxnQuery(cf, rq, "Estimate")
            Case "GeneralSummaryReportQueryRq", "CustomDetailReportQueryRq", "TimeReportQueryRq" : Return QbReports.Report(cf, rq)
            Case "AccountAddRq" : Return QbWrites.AccountAdd(cf, rq)
            Case "AccountModRq" : Return QbWrites.AccountMod(cf, rq)
            Case "DataExtDefAddRq" : Return QbWrites.DataExtDefAdd(cf, rq)
            Case "DataExtAddRq", "DataExtModRq", "DataExtDelRq" : Return QbWrites.DataExt(cf, rq)
        End Select
        ' Requests that this stub does not handle get a status 1030 with Error severity, even when
        ' QuickBooks itself would answer them.
        Return Unsupported(rq.Name.LocalName)
    End Function

    Friend Function Unsupported(what As String) As RqResult
        Return New RqResult(1030, "The request " & what & " is not supported by the QuickBooks stand-in.")
    End Function

    Friend Function Missing(key As String) As String
        Return "The query request has not been fully completed. There was a required element (""" & key & """) that could not be found in QuickBooks."
    End Function

    ''' <summary>Trims a *Ret copy to the IncludeRetElement names and keeps DataExtRet only for a requested OwnerID.</summary>
    Friend Function Shape(ret As XElement, rq As XElement) As XElement
        Dim owners As New HashSet(Of String)(rq.Elements("OwnerID").Select(Function(o) o.Value.Trim), StringComparer.OrdinalIgnoreCase)
        For Each d As XElement In ret.Elements("DataExtRet").ToList
            If Not owners.Contains(CStr(d.Element("OwnerID"))) Then d.Remove()
        Next
        Dim keep As New HashSet(Of String)(rq.Elements("IncludeRetElement").Select(Function(i) i.Value.Trim))
        If keep.Count > 0 Then
            For Each c As XElement In ret.Elements.ToList
                Dim n As String = c.Name.LocalName
                If n <> "DataExtRet" AndAlso Not keep.Contains(n) AndAlso Not (n.EndsWith("Ret") AndAlso keep.Contains(n.Substring(0, n.Length - 3))) Then c.Remove()
            Next
        End If
        Return ret
    End Function

    ''' <summary>A copy of a list record with FullName, ParentRef/FullName and Sublevel filled in.</summary>
    Friend Function RetOf(n As ListNode, derive As Boolean) As XElement
        Dim ret As XElement = Clean(n.El)
        If Not derive Then Return ret
        If ret.Element("FullName") Is Nothing Then
            Dim after As XElement = ret.Element("Name")
            If after IsNot Nothing Then after.AddAfterSelf(New XElement("FullName", n.FullName)) Else ret.AddFirst(New XElement("FullName", n.FullName))
        End If
        Dim pr As XElement = ret.Element("ParentRef")
        If n.Parent IsNot Nothing Then
            If pr Is Nothing Then pr = New XElement("ParentRef") : ret.Element("FullName").AddAfterSelf(pr)
            pr.RemoveNodes()
            pr.Add(New XElement("ListID", n.Parent.ListID), New XElement("FullName", n.Parent.FullName))
        End If
        If ret.Element("Sublevel") Is Nothing Then
            Dim s As New XElement("Sublevel", n.Sublevel)
            If pr IsNot Nothing Then pr.AddAfterSelf(s) Else ret.Element("FullName").AddAfterSelf(s)
        End If
        Return ret
    End Function

    ''' <summary>Lists: ListID/FullName select records whatever their status; otherwise ActiveStatus (default ActiveOnly).</summary>
    Private Function ListQuery(rq As XElement, nodes As List(Of ListNode), derive As Boolean) As RqResult
        ' Only ListID, FullName, ActiveStatus and AccountType are read. List filters that
        ' QuickBooks honours, such as MaxReturned, NameFilter and FromModifiedDate, are ignored,
        ' so every record that matches is returned.
        Dim r As New RqResult
        Dim ids As List(Of String) = rq.Elements("ListID").Select(Function(e) e.Value.Trim).ToList
        Dim names As List(Of String) = rq.Elements("FullName").Select(Function(e) e.Value.Trim).ToList
        Dim chosen As IEnumerable(Of ListNode)
        If ids.Count > 0 OrElse names.Count > 0 Then
            Dim missingKey As String = ids.FirstOrDefault(Function(id) Not nodes.Any(Function(n) n.ListID = id))
            If missingKey Is Nothing Then missingKey = names.FirstOrDefault(Function(fn) Not nodes.Any(Function(n) String.Equals(n.FullName, fn, StringComparison.OrdinalIgnoreCase)))
            chosen = nodes.Where(Function(n) ids.Contains(n.ListID) OrElse names.Any(Function(fn) String.Equals(n.FullName, fn, StringComparison.OrdinalIgnoreCase)))
            If missingKey IsNot Nothing Then
                r.Code = 500 : r.Message = Missing(missingKey)
            End If
        Else
            Dim status As String = If(CStr(rq.Element("ActiveStatus")), "ActiveOnly")
            chosen = nodes.Where(Function(n) status = "All" OrElse n.IsActive = (status = "ActiveOnly"))
            Dim types As List(Of String) = rq.Elements("AccountType").Select(Function(e) e.Value.Trim).ToList
            If types.Count > 0 Then chosen = chosen.Where(Function(n) types.Contains(n.AccountType))
        End If
        For Each n As ListNode In chosen
            r.Items.Add(Shape(RetOf(n, derive), rq))
        Next
        If r.Items.Count = 0 AndAlso r.Code = 0 Then r.Code = 1
        Return r
    End Function

    Private Function CompanyQuery(cf As CompanyFile, rq As XElement) As RqResult
        Dim r As New RqResult
        Dim c As XElement = cf.Root.Element("CompanyRet")
        If c IsNot Nothing Then
            r.Items.Add(Shape(Clean(c), rq))
        End If
        Return r
    End Function

    Private Function DataExtDefQuery(cf As CompanyFile, rq As XElement) As RqResult
        Dim r As New RqResult
        Dim owners As List(Of String) = rq.Elements("OwnerID").Select(Function(o) o.Value.Trim).ToList
        For Each d As XElement In cf.Root.Elements("DataExtDefRet")
            If owners.Count = 0 OrElse owners.Contains(CStr(d.Element("OwnerID")), StringComparer.OrdinalIgnoreCase) Then
                r.Items.Add(Shape(Clean(d), rq))
            End If
        Next
        If r.Items.Count = 0 Then r.Code = 1
        Return r
    End Function

    ''' <summary>Invoices, credit memos, estimates: TxnDateRangeFilter, EntityFilter (exact CustomerRef), IncludeLineItems.</summary>
    Private Function TxnQuery(cf As CompanyFile, rq As XElement, kind As String) As RqResult
        ' Only TxnID, the period from QbDates.RequestPeriod, EntityFilter and IncludeLineItems
        ' shape the answer. QuickBooks filters such as RefNumber, ModifiedDateRangeFilter and
        ' MaxReturned are ignored here. IncludeLinkedTxns is checked against its enumeration but
        ' has no effect, so linked transactions are never added.
        Dim r As New RqResult
        Dim period As Period = QbDates.RequestPeriod(cf, rq)
        Dim ef As XElement = rq.Element("EntityFilter")
        Dim entities As HashSet(Of ListNode) = Nothing
        If ef IsNot Nothing Then entities = EntitySet(cf.Customers, ef)
        Dim txnIds As List(Of String) = rq.Elements("TxnID").Select(Function(e) e.Value.Trim).ToList
        Dim lines As Boolean = CStr(rq.Element("IncludeLineItems")) = "true"
        For Each t As XElement In cf.Root.Elements(kind & "Ret")
            If txnIds.Count > 0 AndAlso Not txnIds.Contains(CStr(t.Element("TxnID"))) Then Continue For
            Dim d As Date = Date.ParseExact(CStr(t.Element("TxnDate")), "yyyy-MM-dd", CultureInfo.InvariantCulture)
            If txnIds.Count = 0 AndAlso Not period.Contains(d) Then Continue For
            Dim cust As ListNode = CompanyFile.FindRef(cf.Customers, t.Element("CustomerRef"))
            If entities IsNot Nothing AndAlso (cust Is Nothing OrElse Not entities.Contains(cust)) Then Continue For
            r.Items.Add(Shape(TxnRet(cf, t, kind, cust, lines), rq))
        Next
        If r.Items.Count = 0 Then r.Code = 1
        Return r
    End Function

    ''' <summary>ListID/FullName (exact) and ListIDWithChildren/FullNameWithChildren of an entity filter.</summary>
    Friend Function EntitySet(list As List(Of ListNode), filter As XElement) As HashSet(Of ListNode)
        Dim s As New HashSet(Of ListNode)
        For Each e As XElement In filter.Elements
            Dim n As ListNode = CompanyFile.Find(list, e.Value.Trim)
            If n Is Nothing Then Continue For
            If e.Name.LocalName.EndsWith("WithChildren") Then
                s.UnionWith(list.Where(Function(x) x.IsUnder(n)))
            Else
                s.Add(n)
            End If
        Next
        Return s
    End Function

    ''' <summary>A transaction copy: CustomerRef and ItemRef get ListID and FullName; Amount, Subtotal, TotalAmount and IsPending
    ''' are derived when the file leaves them out; line items are dropped unless IncludeLineItems is true.</summary>
    Private Function TxnRet(cf As CompanyFile, t As XElement, kind As String, cust As ListNode, withLines As Boolean) As XElement
        Dim ret As XElement = Clean(t)
        If cust IsNot Nothing Then
            ret.Element("CustomerRef").ReplaceNodes(New XElement("ListID", cust.ListID), New XElement("FullName", cust.FullName))
        End If
        Dim total As Decimal = 0
        For Each ln As XElement In ret.Descendants(kind & "LineRet")
            Dim item As ListNode = CompanyFile.FindRef(cf.Items, ln.Element("ItemRef"))
            If item IsNot Nothing Then ln.Element("ItemRef").ReplaceNodes(New XElement("ListID", item.ListID), New XElement("FullName", item.FullName))
            If ln.Element("Amount") Is Nothing Then
                Dim q As Decimal = Dec(ln.Element("Quantity")), rate As Decimal = Dec(ln.Element("Rate"))
                ln.Add(New XElement("Amount", Money(q * rate)))
            End If
            total += Dec(ln.Element("Amount"))
        Next
        Dim totalName As String = If(kind = "Invoice", "Subtotal", "TotalAmount")
        If ret.Element(totalName) Is Nothing Then
            Dim firstLine As XElement = ret.Elements.FirstOrDefault(Function(x) x.Name.LocalName.StartsWith(kind & "Line"))
            Dim te As New XElement(totalName, Money(total))
            If firstLine IsNot Nothing Then firstLine.AddBeforeSelf(te) Else ret.Add(te)
        End If
        ' When the data file lacks IsPending, this stub always writes false, whereas QuickBooks
        ' reports the transaction's actual pending state.
        If kind <> "Estimate" AndAlso ret.Element("IsPending") Is Nothing Then ret.Element(totalName).AddAfterSelf(New XElement("IsPending", "false"))
        If Not withLines Then
            ret.Elements.Where(Function(x) x.Name.LocalName = kind & "LineRet" OrElse x.Name.LocalName = kind & "LineGroupRet").Remove()
        End If
        Return ret
    End Function

    ''' <summary>A copy without the data file's layout whitespace and comments.</summary>
    Friend Function Clean(e As XElement) As XElement
        Dim c As New XElement(e)
        c.DescendantNodes.Where(Function(x) TypeOf x Is XComment OrElse (TypeOf x Is XText AndAlso String.IsNullOrWhiteSpace(CType(x, XText).Value))).ToList.ForEach(Sub(x) x.Remove())
        Return c
    End Function

    Friend Function Dec(e As XElement) As Decimal
        If e Is Nothing OrElse String.IsNullOrWhiteSpace(e.Value) Then Return 0
        Return Decimal.Parse(e.Value.Trim, NumberStyles.Number, CultureInfo.InvariantCulture)
    End Function

    Friend Function Money(v As Decimal) As String
        Return v.ToString("0.00", CultureInfo.InvariantCulture)
    End Function

    Friend Function Qty(v As Decimal) As String
        Return v.ToString("0.#####", CultureInfo.InvariantCulture)
    End Function
End Module
