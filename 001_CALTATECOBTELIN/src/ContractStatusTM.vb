' Builds a time-and-materials contract status worksheet for the selected job. Calculate runs
' several queries and walks their XML responses, adding each line's hours and amount to a tree of
' items keyed by colon-separated full names. Each item's values land in one of three buckets:
' prior (inception up to the report start), current (the report range) or budget (estimate). A
' last lookup gives each item its type and, for services, a price that becomes its rate.
' OnBuildReport then writes the header, item rows with ITD and balance formulas, nested subtotals,
' a grand total and an optional funding block, and ApplyStyles formats them. All of these share
' the item tree, the column layout and the row cursor r, so Calculate must run before
' OnBuildReport.
Imports System.Xml
Imports System.Text.RegularExpressions
Imports SpreadsheetGear
Imports CALTATEC.OBTELIN.QueryObjects

<ReportAttribute(Name:="ContractStatusTM", Title:="Contract Status - T&M", FeatureLevel:=10, Group:=3, Sequence:=2)> _
Public Class ContractStatusTM
    Inherits ContractStatusBase

    ''' <summary>
    ''' Root of the item tree. Its owner is Nothing, so top-level items get no Parent and Level 0.
    ''' Calculate replaces it with a fresh list on each run.
    ''' </summary>
    Private ServiceItems As New ServiceItemList(Nothing)
    ''' <summary>
    ''' Full names from invoice, credit memo, estimate and payroll lines, added only when not
    ''' already present. GetServiceItems sends this list to the item query, so only these names can
    ''' get a type and price.
    ''' </summary>
    Private ItemFullNames As New List(Of String)
    ''' <summary>
    ''' Span counted as prior: from the job's inception date up to, but not including, the report
    ''' start. When the report has no start, Calculate sets it to MinValue to MinValue, which no
    ''' date can fall inside.
    ''' </summary>
    Private PriorRange As DateRange
    ''' <summary>
    ''' Column layout for the sheet, built in OnBuildReport from the first header column.
    ''' </summary>
    Private ColIndex As ColumnIndexes
    ''' <summary>
    ''' Row of the grand total. WriteItems sets it and WriteFundedAmount reads its ITD dollars cell
    ''' for the utilized ratios.
    ''' </summary>
    Private GrandTotalRow As Integer
    ''' <summary>
    ''' First row of the four-row funding block that WriteHeader reserves.
    ''' </summary>
    Private FundedRow As Integer
    ''' <summary>
    ''' Top-level items whose type is exactly one of these words, in any case, are left out of the
    ''' body and the grand total. Items with an empty type pass.
    ''' </summary>
    Private ExcludedItemTypes As New Regex("^(subtotal|group|payment)$", RegexOptions.IgnoreCase)
    Private ws As IWorksheet

    Public Overrides Sub OnInitParameters()
        Me._Title = "Contract Status - T&M"
    End Sub

    Public Overrides ReadOnly Property SupportsRateType As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides Function Calculate() As Boolean
        ' Clears the row types that WriteTotal records, so ApplyStyles styles only the rows of the
        ' next build.
        Me.RowTypes.Clear()
        Me.ServiceItems = New ServiceItemList(Nothing)
        ' Example: with inception 1 Jan and a report from 1 Mar to 31 Mar, prior runs from 1 Jan
        ' up to 1 Mar. A 28 Feb invoice is prior and a 1 Mar invoice is current. With no start,
        ' every line up to the report end is current.
        If DateRange.Start > Date.MinValue Then
            Me.PriorRange = New DateRange(Me.SelectedJob.InceptionDate, DateRange.Start)
        Else
            Me.PriorRange = New DateRange(Date.MinValue, Date.MinValue)
        End If
        ' Invoices and credit memos run first, so their rates come before the estimate's, which
        ' only fills a zero rate. GetServiceItems runs last because it needs every collected name,
        ' and its nonzero service price overrides any rate set earlier.
        Me.GetInvoices()
        Me.GetCreditMemos()
        Me.GetEstimate()
        Me.GetServiceItems()
        Return True
    End Function

    ''' <summary>
    ''' Reads every invoice of the job and skips pending invoices and those dated after the report
    ''' end. For each line it adds hours and amount to the item's prior or current bucket, then
    ''' picks the item's rate.
    ''' </summary>
    Private Sub GetInvoices()
        Dim q As New JobInvoicesQuery
        q.JobId = Me.SelectedJob.id
        q.Execute()
        Dim TxnDate As Date
        Dim Rate As Double
        Dim Hours As Double
        Dim Amount As Double
        Dim ItemFullName As String
        ' LastTxnDates holds one date per item. A line's nonzero rate replaces the item rate
        ' only when its invoice date is later than every invoice seen so far for that item.
        ' A later line for the same item on that same invoice does not pass, because the
        ' test is strictly greater.
        Dim LastTxnDates As New Dictionary(Of ServiceItem, Date)
        Dim IsPending As Boolean = False
        For Each InvoiceNode As XmlElement In q.Response.SelectNodes("//InvoiceRet")
            TxnDate = Nothing
            Dim TxnDateNode As XmlElement = InvoiceNode.SelectSingleNode("TxnDate")
            ' Boolean.TryParse always writes its result, false when the text does not parse, so
            ' IsPending never keeps the previous invoice's value.
            Boolean.TryParse(XMLUtil.NodeValue(InvoiceNode, "IsPending", "false"), IsPending)
            If Not IsPending AndAlso TxnDateNode IsNot Nothing Then
                ' A date that fails to parse becomes Date.MinValue, which passes the end-date test
                ' below.
                Date.TryParse(TxnDateNode.InnerText, TxnDate)
                ' Invoices after the report end are ignored entirely, for the rate as well as for
                ' the amounts.
                If TxnDate <= Me.DateRange.End Then
                    Hours = 0
                    Amount = 0
                    ItemFullName = ""
                    For Each lineNode As XmlElement In InvoiceNode.SelectNodes(".//InvoiceLineRet")
                        'Get the item name
                        Dim ItemFNElem As XmlElement = lineNode.SelectSingleNode("ItemRef/FullName")
                        ' Lines with no item reference go to an item named Other. That name is not
                        ' added to ItemFullNames here, so unless some line names a real item
                        ' Other, it keeps an empty type and its hours are never written.
                        If ItemFNElem Is Nothing Then
                            ItemFullName = "Other"
                        Else
                            ItemFullName = ItemFNElem.InnerText
                            If Not Me.ItemFullNames.Contains(ItemFullName) Then
                                Me.ItemFullNames.Add(ItemFullName)
                            End If
                        End If
                        'Get the hours
                        Dim HoursElem As XmlElement = lineNode.SelectSingleNode("Quantity")
                        If HoursElem Is Nothing Then
                            Hours = 0
                        Else
                            ' Double.TryParse writes 0 when the text does not parse, so a bad
                            ' quantity counts as zero hours.
                            Double.TryParse(HoursElem.InnerText, Hours)
                        End If
                        'Get Rate
                        Dim RateElem As XmlElement = lineNode.SelectSingleNode("Rate")
                        If RateElem Is Nothing Then
                            Rate = 0
                        Else
                            Double.TryParse(RateElem.InnerText, Rate)
                        End If
                        'Get the dollar amunt
                        Dim AmountElem As XmlElement = lineNode.SelectSingleNode("Amount")
                        If AmountElem Is Nothing Then
                            Amount = 0
                        Else
                            Double.TryParse(AmountElem.InnerText, Amount)
                        End If
                        ' Lines whose hours, rate and amount are all zero are skipped, so they
                        ' create no empty items in the tree.
                        If Not String.IsNullOrEmpty(ItemFullName) AndAlso (Hours <> 0 OrElse Rate <> 0 OrElse Amount <> 0) Then
                            'Add a service item and attach the amounts to it
                            Dim item As ServiceItem = Me.ServiceItems.AddItem(ItemFullName)
                            ' An invoice in neither span, such as one dated before the inception
                            ' date, still creates the item and can still set its rate, but adds no
                            ' hours or amount.
                            If TxnDate >= Me.PriorRange.Start AndAlso TxnDate < Me.PriorRange.End Then
                                item.AddValues("prior", Hours, Amount)
                            ElseIf TxnDate >= Me.DateRange.Start AndAlso TxnDate <= Me.DateRange.End Then
                                item.AddValues("current", Hours, Amount)
                            End If
                            'set the rate for this item
                            If item.Rate = 0 Then
                                'This line has a rate, and the item may not have a rate yet
                                item.Rate = Rate
                            End If
                            Dim LastTxnDate As Date = Nothing
                            LastTxnDates.TryGetValue(item, LastTxnDate)
                            ' Example: lines for one item dated 5 Jan at 100, 1 Mar at 120 and
                            ' then 10 Feb at 110, read in that order, leave the rate at 120,
                            ' because 10 Feb is not later than 1 Mar. A line whose date did not
                            ' parse never passes, because a missing key leaves LastTxnDate at
                            ' MinValue too.
                            If TxnDate > LastTxnDate Then
                                'this is the most recent record for this item name so far, so make its rate the item's rate
                                LastTxnDates(item) = TxnDate
                                If Rate <> 0 Then
                                    item.Rate = Rate
                                End If
                            End If
                        End If
                    Next
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Handles credit memo lines the same way as GetInvoices handles invoice lines, but subtracts
    ''' their hours and amount. Its LastTxnDates is a separate dictionary, so the newest credit memo
    ''' with a nonzero rate replaces the item rate whatever the invoice dates, since this step runs
    ''' after invoices.
    ''' </summary>
    Private Sub GetCreditMemos()
        Dim q As New JobCreditMemosQuery
        q.JobId = Me.SelectedJob.id
        q.Execute()
        Dim TxnDate As Date
        Dim Rate As Double
        Dim Hours As Double
        Dim Amount As Double
        Dim ItemFullName As String
        Dim LastTxnDates As New Dictionary(Of ServiceItem, Date)
        Dim IsPending As Boolean = False
        For Each CreditMemoNode As XmlElement In q.Response.SelectNodes("//CreditMemoRet")
            TxnDate = Nothing
            Dim TxnDateNode As XmlElement = CreditMemoNode.SelectSingleNode("TxnDate")
            Boolean.TryParse(XMLUtil.NodeValue(CreditMemoNode, "IsPending", "false"), IsPending)
            If Not IsPending AndAlso TxnDateNode IsNot Nothing Then
                Date.TryParse(TxnDateNode.InnerText, TxnDate)
                If TxnDate <= Me.DateRange.End Then
                    Hours = 0
                    Amount = 0
                    ItemFullName = ""
                    For Each lineNode As XmlElement In CreditMemoNode.SelectNodes(".//CreditMemoLineRet")
                        'Get the item name
                        Dim ItemFNElem As XmlElement = lineNode.SelectSingleNode("ItemRef/FullName")
                        If ItemFNElem Is Nothing Then
                            ItemFullName = "Other"
                        Else
                            ItemFullName = ItemFNElem.InnerText
                            If Not Me.ItemFullNames.Contains(ItemFullName) Then
                                Me.ItemFullNames.Add(ItemFullName)
                            End If
                        End If
                        'Get the hours
                        Dim HoursElem As XmlElement = lineNode.SelectSingleNode("Quantity")
                        If HoursElem Is Nothing Then
                            Hours = 0
                        Else
                            Double.TryParse(HoursElem.InnerText, Hours)
                        End If
                        'Get Rate
                        Dim RateElem As XmlElement = lineNode.SelectSingleNode("Rate")
                        If RateElem Is Nothing Then
                            Rate = 0
                        Else
                            Double.TryParse(RateElem.InnerText, Rate)
                        End If
                        'Get the dollar amunt
                        Dim AmountElem As XmlElement = lineNode.SelectSingleNode("Amount")
                        If AmountElem Is Nothing Then
                            Amount = 0
                        Else
                            Double.TryParse(AmountElem.InnerText, Amount)
                        End If
                        If Not String.IsNullOrEmpty(ItemFullName) AndAlso (Hours <> 0 OrElse Rate <> 0 OrElse Amount <> 0) Then
                            'Add a service item and attach the amounts to it
                            Dim item As ServiceItem = Me.ServiceItems.AddItem(ItemFullName)
                            If TxnDate >= Me.PriorRange.Start AndAlso TxnDate < Me.PriorRange.End Then
                                ' Example: a memo for 2 hours and 300 in the prior span takes 2
                                ' off PriorHours and 300 off PriorAmount.
                                item.AddValues("prior", -Hours, -Amount)
                            ElseIf TxnDate >= Me.DateRange.Start AndAlso TxnDate <= Me.DateRange.End Then
                                item.AddValues("current", -Hours, -Amount)
                            End If
                            'set the rate for this item
                            If item.Rate = 0 Then
                                'This line has a rate, and the item may not have a rate yet
                                item.Rate = Rate
                            End If
                            Dim LastTxnDate As Date = Nothing
                            LastTxnDates.TryGetValue(item, LastTxnDate)
                            If TxnDate > LastTxnDate Then
                                'this is the most recent record for this item name so far, so make its rate the item's rate
                                LastTxnDates(item) = TxnDate
                                If Rate <> 0 Then
                                    item.Rate = Rate
                                End If
                            End If
                        End If
                    Next
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Runs a direct labor query for the job over the given range. Each data row's column 5 names
    ''' the item, column 6 holds hours and column 7 the amount, all read from value attributes. The
    ''' hours and amount are added to the bucket that ValueType names.
    ''' </summary>
    Private Sub GetPayrollItems(ByVal ValueType As String, ByVal DateRange As DateRange)
        Dim q As New DirectLaborSingleJobQuery
        q.DateRange = DateRange
        q.JobId = Me.SelectedJob.id
        q.Execute()
        For Each row As XmlElement In q.Response.SelectNodes("//DataRow")
            Dim ItemFullName As String
            Dim ItemCol As XmlElement = row.SelectSingleNode("ColData[@colID='5']")
            ' Rows without an item column are grouped under Non Payroll Items. That name is not
            ' sent to the item lookup, so it keeps an empty type.
            If ItemCol Is Nothing Then
                ItemFullName = "Non Payroll Items"
            Else
                ItemFullName = ItemCol.GetAttribute("value")
                If Not Me.ItemFullNames.Contains(ItemFullName) Then
                    Me.ItemFullNames.Add(ItemFullName)
                End If
            End If
            Dim item As ServiceItem = Me.ServiceItems.AddItem(ItemFullName)
            Dim Hours As Double = 0
            Dim Amount As Double = 0
            Dim ele As XmlElement = Nothing

            ele = row.SelectSingleNode("ColData[@colID='6']")
            If ele IsNot Nothing Then
                ' A missing or unparsable value leaves 0, because TryParse writes 0 on failure.
                If Double.TryParse(ele.GetAttribute("value"), Hours) Then
                End If
            End If

            ele = row.SelectSingleNode("ColData[@colID='7']")
            If ele IsNot Nothing Then
                If Double.TryParse(ele.GetAttribute("value"), Amount) Then
                End If
            End If
            ' ValueType must be prior, current or budget, in any case. AddValues ignores any other
            ' word.
            item.AddValues(ValueType, Hours, Amount)
        Next

    End Sub

    ''' <summary>
    ''' Adds every estimate line that has an item reference to that item's budget bucket. Unlike
    ''' invoices, lines without a reference are dropped rather than filed under Other. Each
    ''' referenced line creates its item even when all its values are zero.
    ''' </summary>
    Private Sub GetEstimate()
        Dim q As New EstimateQuery
        q.JobId = Me.SelectedJob.id
        q.Execute()
        For Each EstimateNode As XmlElement In q.Response.SelectNodes("//EstimateLineRet")
            Dim ItemFullNameNode As XmlElement = EstimateNode.SelectSingleNode("ItemRef/FullName")
            If ItemFullNameNode IsNot Nothing Then
                Dim ItemFullName As String = ItemFullNameNode.InnerText
                ItemFullName = ItemFullNameNode.InnerText
                If Not Me.ItemFullNames.Contains(ItemFullName) Then
                    Me.ItemFullNames.Add(ItemFullName)
                End If
                Dim Item As ServiceItem = Me.ServiceItems.AddItem(ItemFullName)
                Dim Hours As Double = 0
                Dim Amount As Double = 0
                Dim Rate As Double = 0
                Dim node As XmlElement = EstimateNode.SelectSingleNode("Quantity")
                If node IsNot Nothing Then
                    Double.TryParse(node.InnerText, Hours)
                End If
                node = EstimateNode.SelectSingleNode("Amount")
                If node IsNot Nothing Then
                    Double.TryParse(node.InnerText, Amount)
                End If
                node = EstimateNode.SelectSingleNode("Rate")
                If node IsNot Nothing Then
                    Double.TryParse(node.InnerText, Rate)
                End If
                Item.AddValues("budget", Hours, Amount)
                ' The estimate rate only fills a rate that is still zero after invoices and credit
                ' memos, so billed rates take priority.
                If Item.Rate = 0 Then
                    Item.Rate = Rate
                End If
            End If

        Next
    End Sub

    ''' <summary>
    ''' Looks up the collected names. For each returned item element, it finds the matching tree
    ''' node by FullName, falling back to Name. It takes the item type from the element name and,
    ''' for services, uses a nonzero sales price as the rate, overriding rates from the lines.
    ''' </summary>
    Private Sub GetServiceItems()
        Dim q As New ServiceItemsQuery
        q.Items = Me.ItemFullNames
        q.Execute()
        For Each node As XmlElement In q.Response.SelectNodes("//ItemQueryRs/*")
            Dim NameNode As XmlElement = node.SelectSingleNode("FullName")
            If NameNode Is Nothing Then
                NameNode = node.SelectSingleNode("Name")
            End If
            If NameNode IsNot Nothing Then
                ' FindItem returns Nothing when any part of the path is missing, so returned items
                ' that are not in the tree are ignored.
                Dim item As ServiceItem = Me.ServiceItems.FindItem(NameNode.InnerText)
                If item IsNot Nothing Then
                    ' Drops four leading and three trailing characters from the element name. For
                    ' example, ItemServiceRet has 14 characters, and Substring(4, 7) gives
                    ' Service.
                    item.ItemType = node.LocalName.Substring(4, node.LocalName.Length - 7)
                    If item.ItemType = "Service" Then
                        Dim SOPNode As XmlElement = node.SelectSingleNode("SalesOrPurchase/Price")
                        If SOPNode IsNot Nothing Then
                            Dim Rate As Double = 0
                            ' A zero or unparsable price keeps the rate taken from the lines.
                            If Double.TryParse(SOPNode.InnerText, Rate) AndAlso Rate <> 0 Then
                                item.Rate = Rate
                            End If
                        End If
                    End If
                End If
            End If

        Next
    End Sub

    ''' <summary>
    ''' Writes the header, then the items, then the funding block. This order is required:
    ''' WriteHeader sets FundedRow, and WriteItems sets GrandTotalRow, both of which
    ''' WriteFundedAmount reads. The items advance the shared row cursor r.
    ''' </summary>
    Public Overrides Sub OnBuildReport()
        Me.ws = Me.Worksheet
        Me.HeaderCols = 2
        ' Ten data columns follow the two header columns, Name and Rate, matching ColumnIndexes
        ' offsets 2 to 11.
        Me.DataCols = 10
        Me.ColIndex = New ColumnIndexes(Me.FirstHeaderCol)
        Me.WriteHeader()
        Me.r = Me.LastHeaderRow + 1
        Me.WriteItems()
        Me.WriteFundedAmount()
        ' WriteFundedAmount writes into rows above the body and leaves r unchanged, so r is one
        ' past the grand total row here.
        Me.LastDataRow = r
    End Sub

    ''' <summary>
    ''' Styles each recorded total row across the data columns with its recorded type. It then sets
    ''' number formats on the hours, dollars and Rate columns from FirstDataRow to LastDataRow.
    ''' </summary>
    Public Overrides Sub ApplyStyles()
        For Each row As Integer In Me.RowTypes.Keys
            Me.SetStyle(row, Me.ColIndex.PriorHours, row, Me.ColIndex.BalanceDollars, Me.RowTypes(row))
        Next
        Dim col As Integer
        For Each col In Me.ColIndex.HoursColumns
            Me.ws.Cells(Me.FirstDataRow, col, Me.LastDataRow, col).NumberFormat = FormatStrings.LaborHours
        Next
        For Each col2 As Integer In Me.ColIndex.DollarsColumns
            Me.ws.Cells(Me.FirstDataRow, col2, Me.LastDataRow, col2).NumberFormat = FormatStrings.Currency
        Next
        Me.ws.Cells(Me.FirstDataRow, Me.ColIndex.Rate, Me.LastDataRow, Me.ColIndex.Rate).NumberFormat = FormatStrings.Currency
    End Sub

#Region " header "
    ''' <summary>
    ''' Writes the job name centred across all columns, reserves the funding rows when needed, then
    ''' writes a caption row and a label row.
    ''' </summary>
    Private Sub WriteHeader()
        Dim row As Integer = Me.FirstHeaderRow
        Dim col As Integer = Me.FirstCol

        Me.ws.Cells(row, Me.ColIndex.Name).Value = StringUtil.ReportText(Me.SelectedJob.Name, False)
        Me.ws.Cells(row, Me.ColIndex.Name).Font.Bold = True
        Me.ws.Cells(row, Me.ColIndex.Name, row, Me.ColIndex.BalanceDollars).Merge()
        Me.ws.Cells(row, Me.ColIndex.Name, row, Me.ColIndex.BalanceDollars).HorizontalAlignment = HAlign.Center
        ' Leaves a blank row under the job name.
        row += 2

        ' Reserves four rows for WriteFundedAmount: a caption row, Funded Amount, Contract Value
        ' and one spacer row.
        If Me.SelectedJob.TotalFundedAmount <> 0 OrElse Me.SelectedJob.ContractCeiling > 0 Then
            Me.FundedRow = row
            row += 4
        End If

        ' Each caption is merged over its hours and amount pair below.
        Me.ws.Cells(row, Me.ColIndex.PriorHours).Value = "Prior"
        Me.ws.Cells(row, Me.ColIndex.CurrentHours).Value = "Current"
        Me.ws.Cells(row, Me.ColIndex.ITDHours).Value = "ITD"
        Me.ws.Cells(row, Me.ColIndex.BudgetHours).Value = "Budget"
        Me.ws.Cells(row, Me.ColIndex.BalanceHours).Value = "Balance"
        Me.ws.Cells(row, Me.ColIndex.PriorHours, row, Me.ColIndex.PriorDollars).Merge()
        Me.ws.Cells(row, Me.ColIndex.CurrentHours, row, Me.ColIndex.CurrentDollars).Merge()
        Me.ws.Cells(row, Me.ColIndex.ITDHours, row, Me.ColIndex.ITDDollars).Merge()
        Me.ws.Cells(row, Me.ColIndex.BudgetHours, row, Me.ColIndex.BudgetDollars).Merge()
        Me.ws.Cells(row, Me.ColIndex.BalanceHours, row, Me.ColIndex.BalanceDollars).Merge()
        Me.ws.Cells(row, Me.ColIndex.PriorHours, row, Me.ColIndex.BalanceDollars).Font.Bold = True
        row += 1

        Me.ws.Cells(row, Me.ColIndex.Name).Value = "Labor Category"
        Me.ws.Cells(row, Me.ColIndex.Rate).Value = "Rate"
        Dim col2 As Integer
        For Each col2 In Me.ColIndex.HoursColumns
            Me.ws.Cells(row, col2).Value = "Hours"
        Next
        For Each col3 As Integer In Me.ColIndex.DollarsColumns
            Me.ws.Cells(row, col3).Value = "Amount"
        Next
        Me.ws.Cells(row, Me.ColIndex.Name, row, Me.ColIndex.BalanceDollars).Font.Underline = UnderlineStyle.Single
        Me.ws.Cells(row - 1, Me.ColIndex.Name, row, Me.ColIndex.BalanceDollars).HorizontalAlignment = HAlign.Center

        ' Example: with FirstHeaderRow 1 and no funding block, the captions land on row 3 and the
        ' labels on row 4, so HeaderRows is 3.
        Me.HeaderRows = row - Me.FirstHeaderRow
    End Sub
#End Region

#Region " items "

    ''' <summary>
    ''' Writes every top-level item that passes the type filter, collecting each one's TotalRow,
    ''' then writes a grand total over those rows.
    ''' </summary>
    Private Sub WriteItems()
        Dim RowList As New IntegerRange
        For Each svc As ServiceItem In Me.ServiceItems
            ' The type filter applies only to top-level items. WriteItem writes every child
            ' regardless of its type.
            If String.IsNullOrEmpty(svc.ItemType) OrElse Not Me.ExcludedItemTypes.IsMatch(svc.ItemType) Then
                Me.WriteItem(svc)
                RowList.Add(svc.TotalRow)
            End If
        Next
        ' Leaves a blank row before the grand total.
        r += 1
        Me.GrandTotalRow = Me.r
        ' As a total type, the grand total gets formulas only in the dollar columns, so its hours
        ' cells stay empty.
        Me.WriteTotal("Total", RowList, "total")
    End Sub

    ''' <summary>
    ''' Writes one item and, recursively, its children, advancing r. It sets TotalRow to the row
    ''' that a parent's subtotal should add.
    ''' </summary>
    Private Sub WriteItem(ByVal Item As ServiceItem)
        ' Example: a parent Labor with children Senior and Junior and values of its own writes the
        ' rows Labor, Senior, Junior, Labor - Other, Total Labor and then a blank row. The total
        ' adds the Senior, Junior and Other rows.
        If Item.Items.Count > 0 Then
            Me.ws.Cells(r, Me.ColIndex.Name).Value = Me.Indent(Item.Name, Item.Level)
            r += 1
            Dim RowList As New IntegerRange
            For Each ChildItem As ServiceItem In Item.Items
                Me.WriteItem(ChildItem)
                If ChildItem.TotalRow > 0 Then
                    RowList.Add(ChildItem.TotalRow)
                End If
            Next
            If Item.HasValue Then
                Me.WriteValues(Item, Me.Indent(Item.Name & " - Other", 1))
                ' The Other row joins the subtotal, so the parent's own values are counted.
                RowList.Add(r)
                r += 1
            End If
            Item.TotalRow = r
            Me.WriteTotal(Me.Indent("Total " & Item.Name, Item.Level), RowList)
            ' This extra step leaves a blank row after each subtotal, beyond the row that
            ' WriteTotal already advances past.
            r += 1
        Else
            Me.WriteValues(Item)
            ' A leaf's TotalRow is its own row, so its parent's subtotal refers to it directly.
            Item.TotalRow = r
            r += 1
        End If
    End Sub

    ''' <summary>
    ''' Writes the name, rate and bucket values on row r. It adds formulas for inception-to-date
    ''' (prior plus current) and balance (budget minus ITD), for both hours and dollars.
    ''' </summary>
    Private Sub WriteValues(ByVal Item As ServiceItem, Optional ByVal Rename As String = "")
        If String.IsNullOrEmpty(Rename) Then
            Me.ws.Cells(r, Me.ColIndex.Name).Value = Me.Indent(Item.Name, Item.Level)
        Else
            Me.ws.Cells(r, Me.ColIndex.Name).Value = Me.Indent(Rename, Item.Level)
        End If
        Me.ws.Cells(r, Me.ColIndex.Rate).Value = Item.Rate
        ' Hours are written only for Service items. For any other type the hours cells stay empty,
        ' and the ITD and balance hours formulas then evaluate to 0.
        If Item.ItemType = "Service" Then
            Me.ws.Cells(r, Me.ColIndex.PriorHours).Value = Item.PriorHours
            Me.ws.Cells(r, Me.ColIndex.CurrentHours).Value = Item.CurrentHours
            Me.ws.Cells(r, Me.ColIndex.BudgetHours).Value = Item.BudgetHours
        End If
        Me.ws.Cells(r, Me.ColIndex.PriorDollars).Value = Item.PriorAmount
        Me.ws.Cells(r, Me.ColIndex.CurrentDollars).Value = Item.CurrentAmount
        Me.ws.Cells(r, Me.ColIndex.BudgetDollars).Value = Item.BudgetAmount
        ' Example: 10 prior hours, 5 current hours and 40 budget hours give 15 ITD hours and a
        ' balance of 25. The dollar columns work the same way.
        Me.ws.Cells(r, Me.ColIndex.ITDHours).Formula = String.Format("={0}+{1}", Me.ws.Cells(r, Me.ColIndex.PriorHours).Address, Me.ws.Cells(r, Me.ColIndex.CurrentHours).Address)
        Me.ws.Cells(r, Me.ColIndex.ITDDollars).Formula = String.Format("={0}+{1}", Me.ws.Cells(r, Me.ColIndex.PriorDollars).Address, Me.ws.Cells(r, Me.ColIndex.CurrentDollars).Address)
        Me.ws.Cells(r, Me.ColIndex.BalanceHours).Formula = String.Format("={0}-{1}", Me.ws.Cells(r, Me.ColIndex.BudgetHours).Address, Me.ws.Cells(r, Me.ColIndex.ITDHours).Address)
        Me.ws.Cells(r, Me.ColIndex.BalanceDollars).Formula = String.Format("={0}-{1}", Me.ws.Cells(r, Me.ColIndex.BudgetDollars).Address, Me.ws.Cells(r, Me.ColIndex.ITDDollars).Address)
    End Sub

    ''' <summary>
    ''' Writes a total row at r that adds the given rows in each data column. It records the row's
    ''' type for styling and advances r by one.
    ''' </summary>
    Private Sub WriteTotal(ByVal Name As String, ByVal RowList As IntegerRange, Optional ByVal TotalType As String = "subtotal")
        Dim totalOnly As Boolean = (TotalType = "total")
        Me.ws.Cells(r, Me.ColIndex.Name).Value = Name
        For col As Integer = Me.ColIndex.PriorHours To Me.ColIndex.BalanceDollars
            ' A subtotal fills all ten data columns. A grand total, with TotalType total, fills
            ' only the dollar columns.
            If Array.IndexOf(Me.ColIndex.DollarsColumns, col) >= 0 OrElse Not totalOnly Then
                ' Contiguous rows become one SUM range, such as =SUM(C5:C8) for rows 5 to 8.
                ' Otherwise the rows are chained, such as =C5+C9+C12 for rows 5, 9 and 12.
                If RowList.IsContiguous Then
                    Me.ws.Cells(r, col).Formula = String.Format("=SUM({0}:{1})", Me.ws.Cells(RowList.First, col).Address, Me.ws.Cells(RowList.Last, col).Address)
                Else
                    Dim sb As New System.Text.StringBuilder
                    For i As Integer = 0 To RowList.Count - 1
                        If i > 0 Then
                            sb.Append("+")
                        Else
                            sb.Append("=")
                        End If
                        sb.Append(Me.ws.Cells(RowList.Item(i), col).Address)
                    Next
                    Me.ws.Cells(r, col).Formula = sb.ToString()
                End If
            End If
        Next
        ' ApplyStyles later styles this row from PriorHours to BalanceDollars with this type.
        RowTypes.Add(r, TotalType)
        r += 1
    End Sub

    ''' <summary>
    ''' Fills the reserved rows with the funded amount and the contract value. Each sits beside the
    ''' share of grand-total ITD dollars it covers and the share remaining. Nothing is written
    ''' unless one of the two amounts is positive.
    ''' </summary>
    Private Sub WriteFundedAmount()
        If Me.SelectedJob.TotalFundedAmount <= 0 AndAlso Me.SelectedJob.ContractCeiling <= 0 Then
            Return
        End If

        Dim row As Integer = Me.FundedRow
        ' The block spans BudgetHours and the three columns after it, which are the budget and
        ' balance pairs.
        Dim col As Integer = Me.ColIndex.BudgetHours

        Me.ws.Cells(row, col + 1).Value = "Amount"
        Me.ws.Cells(row, col + 2).Value = "Utilized"
        Me.ws.Cells(row, col + 3).Value = "Remaining"
        Me.ws.Cells(row, col, row, col + 3).Font.Bold = True
        Me.ws.Cells(row, col, row, col + 3).HorizontalAlignment = HAlign.Center
        Me.ws.Cells(row + 1, col, row + 2, col + 3).HorizontalAlignment = HAlign.Right
        row += 1

        Me.ws.Cells(row, col).Value = "Funded Amount"
        Me.ws.Cells(row, col + 1).Value = Me.SelectedJob.TotalFundedAmount
        If Me.SelectedJob.TotalFundedAmount > 0 Then
            ' Example: ITD dollars of 30000 against a funded amount of 120000 give 25% utilized
            ' and 75% remaining.
            Me.ws.Cells(row, col + 2).Formula = String.Format("={0}/{1}", Me.ws.Cells(Me.GrandTotalRow, Me.ColIndex.ITDDollars).Address, Me.ws.Cells(row, col + 1).Address)
            Me.ws.Cells(row, col + 3).Formula = String.Format("=1-{0}", Me.ws.Cells(row, col + 2).Address)
        Else
            ' With no positive funded amount, zeros are written instead of a formula that would
            ' divide by zero.
            Me.ws.Cells(row, col + 2).Value = 0
            Me.ws.Cells(row, col + 3).Value = 0
        End If
        Me.ws.Cells(row, col).Font.Bold = True
        Me.ws.Cells(row, col + 1).NumberFormat = FormatStrings.Currency
        Me.ws.Cells(row, col + 2).NumberFormat = FormatStrings.Percentage
        Me.ws.Cells(row, col + 3).NumberFormat = FormatStrings.Percentage
        row += 1

        Me.ws.Cells(row, col).Value = "Contract Value"
        Me.ws.Cells(row, col + 1).Value = Me.SelectedJob.ContractCeiling
        ' The contract value follows the same rule: ratios only when it is positive, zeros
        ' otherwise.
        If Me.SelectedJob.ContractCeiling > 0 Then
            Me.ws.Cells(row, col + 2).Formula = String.Format("={0}/{1}", Me.ws.Cells(Me.GrandTotalRow, Me.ColIndex.ITDDollars).Address, Me.ws.Cells(row, col + 1).Address)
            Me.ws.Cells(row, col + 3).Formula = String.Format("=1-{0}", Me.ws.Cells(row, col + 2).Address)
        Else
            Me.ws.Cells(row, col + 2).Value = 0
            Me.ws.Cells(row, col + 3).Value = 0
        End If
        Me.ws.Cells(row, col).Font.Bold = True
        Me.ws.Cells(row, col + 1).NumberFormat = FormatStrings.Currency
        Me.ws.Cells(row, col + 2).NumberFormat = FormatStrings.Percentage
        Me.ws.Cells(row, col + 3).NumberFormat = FormatStrings.Percentage
    End Sub

    ''' <summary>
    ''' Writes the funded amount and its utilized and remaining ratios as three bold rows. Each
    ''' label is merged across CurrentDollars to BalanceHours and right-aligned, with its value in
    ''' BalanceDollars. It only writes when the funded amount is positive.
    ''' </summary>
    Private Sub WriteFundedAmount_ORIG()
        If Me.SelectedJob.TotalFundedAmount <= 0 Then
            Return
        End If

        Dim row As Integer = Me.FundedRow

        Me.ws.Cells(row, Me.ColIndex.CurrentDollars).Value = "Funded Amount:"
        Me.ws.Cells(row, Me.ColIndex.CurrentDollars, row, Me.ColIndex.BalanceHours).Merge()
        Me.ws.Cells(row, Me.ColIndex.CurrentDollars, row, Me.ColIndex.BalanceHours).HorizontalAlignment = HAlign.Right
        Me.ws.Cells(row, Me.ColIndex.BalanceDollars).Value = Me.SelectedJob.TotalFundedAmount
        Me.ws.Cells(row, Me.ColIndex.BalanceDollars).NumberFormat = FormatStrings.Currency
        Me.ws.Cells(row, Me.ColIndex.CurrentDollars, row, Me.ColIndex.BalanceDollars).Font.Bold = True

        Me.ws.Cells(row + 1, Me.ColIndex.CurrentDollars).Value = "Funded Amount Utilized:"
        Me.ws.Cells(row + 1, Me.ColIndex.CurrentDollars, row + 1, Me.ColIndex.BalanceHours).Merge()
        Me.ws.Cells(row + 1, Me.ColIndex.CurrentDollars, row + 1, Me.ColIndex.BalanceHours).HorizontalAlignment = HAlign.Right
        Me.ws.Cells(row + 1, Me.ColIndex.BalanceDollars).Formula = String.Format("={0}/{1}", Me.ws.Cells(Me.GrandTotalRow, Me.ColIndex.ITDDollars).Address, Me.ws.Cells(row, Me.ColIndex.BalanceDollars).Address)
        Me.ws.Cells(row + 1, Me.ColIndex.BalanceDollars).NumberFormat = FormatStrings.Percentage
        Me.ws.Cells(row + 1, Me.ColIndex.CurrentDollars, row + 1, Me.ColIndex.BalanceDollars).Font.Bold = True

        Me.ws.Cells(row + 2, Me.ColIndex.CurrentDollars).Value = "Funded Amount Remaining:"
        Me.ws.Cells(row + 2, Me.ColIndex.CurrentDollars, row + 2, Me.ColIndex.BalanceHours).Merge()
        Me.ws.Cells(row + 2, Me.ColIndex.CurrentDollars, row + 2, Me.ColIndex.BalanceHours).HorizontalAlignment = HAlign.Right
        Me.ws.Cells(row + 2, Me.ColIndex.BalanceDollars).Formula = String.Format("=1-{0}", Me.ws.Cells(row + 1, Me.ColIndex.BalanceDollars).Address)
        Me.ws.Cells(row + 2, Me.ColIndex.BalanceDollars).NumberFormat = FormatStrings.Percentage
        Me.ws.Cells(row + 2, Me.ColIndex.CurrentDollars, row + 2, Me.ColIndex.BalanceDollars).Font.Bold = True
    End Sub

#End Region

    ''' <summary>
    ''' Node of the item tree. It holds the accumulated hours and amounts per bucket, the chosen
    ''' rate and the type, plus TotalRow, which WriteItem assigns while writing.
    ''' </summary>
    Private Class ServiceItem
        Public Property id As String
        Public Property Parent As ServiceItem
        Public Property Name As String
        Public Property FullName As String
        Public Property Rate As Double
        Public Property PriorHours As Double
        Public Property PriorAmount As Double
        Public Property CurrentHours As Double
        Public Property CurrentAmount As Double
        Public Property BudgetHours As Double
        Public Property TotalRow As Integer
        Public Property BudgetAmount As Double

        Private _Items As ServiceItemList
        Public ReadOnly Property Items As ServiceItemList
            Get
                ' Created on first use with this item as owner, so children added through it get
                ' this item as Parent.
                If _Items Is Nothing Then
                    _Items = New ServiceItemList(Me)
                End If
                Return _Items
            End Get
        End Property

        ''' <summary>
        ''' Depth in the tree, used for indenting names: a top-level item is 0, and Senior under
        ''' Labor is 1.
        ''' </summary>
        ReadOnly Property Level As Integer
            Get
                If Me.Parent Is Nothing Then
                    Return 0
                Else
                    Return Me.Parent.Level + 1
                End If
            End Get
        End Property

        ''' <summary>
        ''' True when any of the six bucket values is nonzero. Rate is not considered. WriteItem
        ''' uses this to decide whether a parent needs its own Other row.
        ''' </summary>
        ReadOnly Property HasValue As Boolean
            Get
                If Me.PriorHours <> 0 Then
                    Return True
                End If
                If Me.PriorAmount <> 0 Then
                    Return True
                End If
                If Me.CurrentHours <> 0 Then
                    Return True
                End If
                If Me.CurrentAmount <> 0 Then
                    Return True
                End If
                If Me.BudgetHours <> 0 Then
                    Return True
                End If
                If Me.BudgetAmount <> 0 Then
                    Return True
                End If
                Return False
            End Get
        End Property

        Sub AddValues(ByVal ValueType As String, ByVal Hours As Double, ByVal Amount As Double)
            ' The bucket name is matched in any case, and an unknown name adds nothing.
            Select Case ValueType.ToLower
                Case "prior"
                    Me.PriorHours += Hours
                    Me.PriorAmount += Amount
                Case "current"
                    Me.CurrentHours += Hours
                    Me.CurrentAmount += Amount
                Case "budget"
                    Me.BudgetHours += Hours
                    Me.BudgetAmount += Amount
            End Select
        End Sub

        ''' <summary>
        ''' Set by GetServiceItems from the item element name. It stays empty when the lookup does
        ''' not return the item.
        ''' </summary>
        Public Property ItemType As String = ""

    End Class

    ''' <summary>
    ''' List of sibling items. Every item it creates gets the list's owner as Parent.
    ''' </summary>
    Private Class ServiceItemList
        Inherits List(Of ServiceItem)

        Private _Owner As ServiceItem

        Public Sub New(ByVal Owner As ServiceItem)
            MyBase.New()
            _Owner = Owner
        End Sub

        ''' <summary>
        ''' Splits on colons, finds or creates the first segment in this list, and hands the rest of
        ''' the path to that item's child list. It returns the leaf. For example, Labor:Senior:Lead
        ''' passes Senior:Lead to Labor's children, and then Lead to Senior's children.
        ''' </summary>
        Public Function AddItem(ByVal FullName As String) As ServiceItem
            Dim nm() As String = FullName.Split(":"c)
            Dim index As Integer = Me.IndexOfName(nm(0))
            If nm.Length > 1 Then
                If index >= 0 Then
                    Return Me.Item(index).Items.AddItem(FullName.Substring(nm(0).Length + 1))
                Else
                    Dim item As New ServiceItem
                    item.Name = nm(0)
                    item.Parent = _Owner
                    Me.Add(item)
                    Return item.Items.AddItem(FullName.Substring(nm(0).Length + 1))
                End If
            Else
                If index >= 0 Then
                    Return Me.Item(index)
                Else
                    Dim item As New ServiceItem
                    item.Name = nm(0)
                    item.Parent = _Owner
                    Me.Add(item)
                    Return item
                End If
            End If
        End Function

        ''' <summary>
        ''' Walks the same colon-separated path as AddItem but creates nothing, returning Nothing as
        ''' soon as a segment is missing.
        ''' </summary>
        Public Function FindItem(ByVal FullName As String) As ServiceItem
            Dim nm() As String = FullName.Split(":"c)
            Dim index As Integer = Me.IndexOfName(nm(0))
            If index < 0 Then
                Return Nothing
            Else
                If nm.Length > 1 Then
                    Return Me.Item(index).Items.FindItem(FullName.Substring(nm(0).Length + 1))
                Else
                    Return Me.Item(index)
                End If
            End If
        End Function

        Public Function IndexOfName(ByVal Name As String) As Integer
            For i As Integer = 0 To Me.Count - 1
                ' Names are compared without regard to case, and the first match wins. An item
                ' keeps the spelling it was first created with.
                If String.Compare(Me.Item(i).Name, Name, True) = 0 Then
                    Return i
                End If
            Next
            Return -1
        End Function
    End Class

    ''' <summary>
    ''' Fixed column positions relative to the first header column: Name, then Rate, then hours and
    ''' dollar pairs for prior, current, ITD, budget and balance.
    ''' </summary>
    Private Class ColumnIndexes
        Public Name As Integer
        Public Rate As Integer
        Public PriorHours As Integer
        Public PriorDollars As Integer
        Public CurrentHours As Integer
        Public CurrentDollars As Integer
        Public ITDHours As Integer
        Public ITDDollars As Integer
        Public BudgetHours As Integer
        Public BudgetDollars As Integer
        Public BalanceHours As Integer
        Public BalanceDollars As Integer
        Public HoursColumns() As Integer
        Public DollarsColumns() As Integer
        Public DataColumns() As Integer

        ''' <summary>
        ''' Example: with RefCol 1, Name is 1 and Rate is 2. The hours columns are 3, 5, 7, 9 and
        ''' 11, the dollar columns are 4, 6, 8, 10 and 12, and DataColumns is 3 to 12 in order.
        ''' </summary>
        Public Sub New(ByVal RefCol As Integer)
            Me.Name = RefCol
            Me.Rate = RefCol + 1
            Me.PriorHours = RefCol + 2
            Me.PriorDollars = RefCol + 3
            Me.CurrentHours = RefCol + 4
            Me.CurrentDollars = RefCol + 5
            Me.ITDHours = RefCol + 6
            Me.ITDDollars = RefCol + 7
            Me.BudgetHours = RefCol + 8
            Me.BudgetDollars = RefCol + 9
            Me.BalanceHours = RefCol + 10
            Me.BalanceDollars = RefCol + 11

            Me.HoursColumns = New Integer() {Me.PriorHours, Me.CurrentHours, Me.ITDHours, Me.BudgetHours, Me.BalanceHours}
            Me.DollarsColumns = New Integer() {Me.PriorDollars, Me.CurrentDollars, Me.ITDDollars, Me.BudgetDollars, Me.BalanceDollars}
            Dim l As New List(Of Integer)
            l.AddRange(Me.HoursColumns)
            l.AddRange(Me.DollarsColumns)
            l.Sort()
            Me.DataColumns = l.ToArray
        End Sub
    End Class

End Class
