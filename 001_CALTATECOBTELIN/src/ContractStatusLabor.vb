' Builds a worksheet report of one job's labor and other direct costs, showing prior-period,
' current-period, inception-to-date, budget and remaining hours and amounts for each employee or
' item. Calculate runs first. It splits the job's history at the selected range start, loads
' transaction rows from matching accounts and then adds estimate lines as budget, all into one
' ServiceItems tree keyed by colon-separated names. OnBuildReport then walks that tree
' depth-first, writing value rows, subtotal rows and a final total row through the shared row
' cursor r, and records each total row in RowTypes. ApplyStyles depends on ws, ColIndex, RowTypes
' and LastDataRow from that build, so it has to run after it.
Imports SpreadsheetGear
Imports System.Xml
Imports System.Text

<ReportAttribute(Name:="ContractStatusLabor", FeatureLevel:=10, Title:="Contract Status - Labor and Costs", Group:=3, Sequence:=1)> _
Public Class ContractStatusLabor
    Inherits ContractStatusBase

    Private _ShowEmployeeDetail As Boolean
    ''' <summary>
    ''' Root of the item tree. Its owner is Nothing, so top-level items report Level 0. Calculate
    ''' replaces it on every run, so totals never carry over between runs.
    ''' </summary>
    Private ServiceItems As New ServiceItemList(Nothing)
    ''' <summary>
    ''' Names sent to the item-type query in GetServiceItems.
    ''' </summary>
    Private ItemFullNames As New List(Of String)
    ''' <summary>
    ''' Half-open span from the job's inception up to, but not including, the selected range start.
    ''' Transactions inside it count as "prior".
    ''' </summary>
    Private PriorRange As DateRange

    ''' <summary>
    ''' Switches grouping keys between employee alone and employee:item.
    ''' </summary>
    Public Property ShowEmployeeDetail() As Boolean
        Get
            Return _ShowEmployeeDetail
        End Get
        Set(ByVal value As Boolean)
            ' The value is stored before ReBuild is called, so anything ReBuild triggers reads the
            ' new grouping mode.
            _ShowEmployeeDetail = value
            ReBuild()
        End Set
    End Property

    Public Overrides Sub OnInitParameters()
        _Title = "Contract Status - Labor and Costs"
    End Sub

    Public Overrides ReadOnly Property SupportsRateType() As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Order matters here. PriorRange must be set before the loaders run, and the actuals are
    ''' loaded before GetEstimate, so estimate lines merge into items that already exist wherever
    ''' the names match.
    ''' </summary>
    Public Overrides Function Calculate() As Boolean

        RowTypes.Clear()
        ServiceItems = New ServiceItemList(Nothing)

        ' With no range start, the prior range collapses to MinValue..MinValue. Its end is
        ' exclusive, so nothing falls into it and every dated row within DateRange is counted as
        ' current.
        If Date.Compare(DateRange.Start, Date.MinValue) > 0 Then
            PriorRange = New DateRange(SelectedJob.InceptionDate, DateRange.Start)
        Else
            PriorRange = New DateRange(Date.MinValue, Date.MinValue)
        End If

        GetLaborData()

        GetODCs()

        GetEstimate()

        Return True

    End Function

    Private Sub GetLaborData()
        ' Accounts returned for the Labor or OtherDirectCosts flags are keyed by employee (and
        ' item), not by account.
        For Each Account As Account In Model.Accounts.FindAllFlag( _
                ReportingCategoryFlags.Labor Or ReportingCategoryFlags.OtherDirectCosts)
            LoadLaborData(Account)
        Next
    End Sub

    ''' <summary>
    ''' Same loading path as GetLaborData, but for the Subcontract or OtherDirectCosts flags.
    ''' </summary>
    Private Sub GetSubcontractorData()
        For Each Account As Account In Model.Accounts.FindAllFlag( _
                ReportingCategoryFlags.Subcontract Or ReportingCategoryFlags.OtherDirectCosts)
            LoadLaborData(Account)
        Next
    End Sub

    Private Sub GetODCs()
        For Each Account As Account In Model.Accounts.FindAllFlag(ReportingCategoryFlags.OtherDirectCosts)
            ' Accounts that also carry the Labor flag are skipped here and go only through
            ' LoadLaborData, as labor.
            If (Account.ReportingCategory And ReportingCategoryFlags.Labor) = 0 Then
                LoadODCData(Account)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Fetches every transaction ever posted to the account for the job and files each one into the
    ''' item tree as prior or current. Rows dated after DateRange.End are dropped.
    ''' </summary>
    Private Sub LoadLaborData(ByVal Account As Account)
        Dim Query As New JobAccountDetailQuery()
        ' The query is not narrowed to the report range, because the prior buckets need history
        ' back to inception. Bucketing is done per row below.
        Query.DateRange = New DateRange(DateMacroEnum.All)
        Query.AccountId = Account.id

        Query.JobId = SelectedJob.id
        If Query.Execute Then

            For Each DataRowNode As XmlElement In Query.Response.SelectNodes("//DataRow")
                Dim TxnDate As Date = XMLUtil.NodeValue(Of Date)(DataRowNode, "ColData[@colID='3']/@value", Nothing)
                Dim Employee As String = XMLUtil.NodeValue(DataRowNode, "ColData[@colID='5']/@value", "")
                If String.IsNullOrEmpty(Employee) Then
                    ' Rows with no employee are grouped under the account's short name.
                    Employee = Account.ShortName
                End If
                Dim Item As String = XMLUtil.NodeValue(DataRowNode, "ColData[@colID='4']/@value", "")
                Dim Hours As Decimal = XMLUtil.NodeValue(Of Decimal)(DataRowNode, "ColData[@colID='6']/@value", 0)
                Dim Amount As Decimal = XMLUtil.NodeValue(Of Decimal)(DataRowNode, "ColData[@colID='7']/@value", 0)
                Dim key As String = ""
                If ShowEmployeeDetail Then
                    ' AddItem splits on ':', so this nests the item under the employee. For
                    ' example, employee "Smith" with item "Design:Drafting" gives a three-level
                    ' path Smith > Design > Drafting.
                    key = Employee & ":" & Item
                Else
                    key = Employee
                End If
                ' An unparseable or missing date falls back to Date's default value (MinValue) and
                ' fails this test, so such rows are ignored.
                If Not String.IsNullOrEmpty(key) AndAlso Date.Compare(TxnDate, Nothing) > 0 Then
                    ' The item is created before the date is tested, so a row outside both ranges
                    ' still leaves an item, with zero values.
                    Dim ServiceItem As ServiceItem = ServiceItems.AddItem(key)
                    ' Prior is half-open [Start, End) and current is closed [Start, End]. Because
                    ' the prior end equals DateRange.Start, a row dated exactly on the start
                    ' counts as current, not prior.
                    If Date.Compare(TxnDate, PriorRange.Start) >= 0 AndAlso Date.Compare(TxnDate, PriorRange.End) < 0 Then
                        ServiceItem.AddValues("prior", Hours, Amount)
                    ElseIf Date.Compare(TxnDate, DateRange.Start) >= 0 AndAlso Date.Compare(TxnDate, DateRange.End) <= 0 Then
                        ServiceItem.AddValues("current", Hours, Amount)
                    End If
                End If

            Next
        End If

    End Sub
    ''' <summary>
    ''' Loads other-direct-cost rows the same way as LoadLaborData, but groups every row of an
    ''' account under that account's short name and ignores the employee and item columns for
    ''' keying.
    ''' </summary>
    Private Sub LoadODCData(ByVal Account As Account)
        Dim Query As New JobAccountDetailQuery()
        Query.DateRange = New DateRange(DateMacroEnum.All)
        Query.AccountId = Account.id

        Query.JobId = SelectedJob.id
        If Query.Execute Then

            For Each DataRowNode As XmlElement In Query.Response.SelectNodes("//DataRow")
                Dim TxnDate As Date = XMLUtil.NodeValue(Of Date)(DataRowNode, "ColData[@colID='3']/@value", Nothing)
                Dim Employee As String = XMLUtil.NodeValue(DataRowNode, "ColData[@colID='5']/@value", "")
                Dim Item As String = XMLUtil.NodeValue(DataRowNode, "ColData[@colID='4']/@value", "")
                Dim Hours As Decimal = XMLUtil.NodeValue(Of Decimal)(DataRowNode, "ColData[@colID='6']/@value", 0)
                Dim Amount As Decimal = XMLUtil.NodeValue(Of Decimal)(DataRowNode, "ColData[@colID='7']/@value", 0)
                Dim key As String = Account.ShortName
                If Date.Compare(TxnDate, Nothing) > 0 Then
                    Dim ServiceItem As ServiceItem = ServiceItems.AddItem(key)
                    ' Marking the item "ODC" makes WriteValues leave its hours cells empty, so
                    ' only amounts appear for it.
                    ServiceItem.ItemType = "ODC"
                    If Date.Compare(TxnDate, PriorRange.Start) >= 0 AndAlso Date.Compare(TxnDate, PriorRange.End) < 0 Then
                        ServiceItem.AddValues("prior", Hours, Amount)
                    ElseIf Date.Compare(TxnDate, DateRange.Start) >= 0 AndAlso Date.Compare(TxnDate, DateRange.End) <= 0 Then
                        ServiceItem.AddValues("current", Hours, Amount)
                    End If
                End If

            Next
        End If

    End Sub
    ''' <summary>
    ''' Adds each estimate line's quantity and amount to the budget of the item named by the line's
    ''' full name, creating the item path if it is missing.
    ''' </summary>
    Private Sub GetEstimate()

        Dim Query As New EstimateQuery
        Query.JobId = SelectedJob.id
        Query.Execute()
        ' The Execute result is not checked. The nodes found in Response, whatever they are, are
        ' processed.
        For Each EstimateNode As XmlElement In Query.Response.SelectNodes("//EstimateLineRet")
            Dim FullNameNode As XmlElement = EstimateNode.SelectSingleNode("ItemRef/FullName")
            If FullNameNode IsNot Nothing Then
                Dim FullName As String = FullNameNode.InnerText
                ' Estimate names are item full names. They merge with actual rows only where the
                ' top-level segment matches an existing key, compared case-insensitively in
                ' IndexOfName.
                Dim Item As ServiceItem = ServiceItems.AddItem(FullName)
                Dim Hours As Double = 0.0
                Dim Amount As Double = 0.0

                Dim HoursNode As XmlElement = EstimateNode.SelectSingleNode("Quantity")
                ' On a failed parse TryParse sets Hours to 0, so a malformed quantity adds nothing
                ' to the budget.
                If HoursNode IsNot Nothing Then Double.TryParse(HoursNode.InnerText, Hours)
                Dim AmountNode As XmlElement = EstimateNode.SelectSingleNode("Amount")
                If AmountNode IsNot Nothing Then Double.TryParse(AmountNode.InnerText, Amount)

                Item.AddValues("budget", Hours, Amount)

            End If
        Next
    End Sub

    ''' <summary>
    ''' Sets ItemType on existing tree items from the element names in the item query's response.
    ''' Names that are not in the tree are ignored.
    ''' </summary>
    Private Sub GetServiceItems()
        Dim Query As New ServiceItemsQuery
        Query.Items = ItemFullNames
        Query.Execute()
        For Each ItemNode As XmlElement In Query.Response.SelectNodes("//ItemQueryRs/*")
            Dim FullName As XmlElement = ItemNode.SelectSingleNode("FullName")
            ' Some returned item elements are matched by Name when they carry no FullName.
            If FullName Is Nothing Then FullName = ItemNode.SelectSingleNode("Name")
            If FullName IsNot Nothing Then
                Dim Item As ServiceItem = ServiceItems.FindItem(FullName.InnerText)
                If Item IsNot Nothing Then
                    ' Strips four leading and three trailing characters of the element name. For
                    ' example, "ItemServiceRet" (14 chars) gives Substring(4, 7) = "Service".
                    Item.ItemType = ItemNode.LocalName.Substring(4, ItemNode.LocalName.Length - 7)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Build state shared by the write methods: the target sheet, the column map, and the grand
    ''' total row that WriteUtilization reads.
    ''' </summary>
    Private ws As IWorksheet
    Private ColIndex As ColumnIndexes
    Private GrandTotalRow As Integer
    Private FundedRow As Integer
    Public Overrides Sub OnBuildReport()

        ws = Worksheet

        HeaderCols = 1
        DataCols = 15

        ' All column positions are fixed offsets from the first header column. See ColumnIndexes.
        ColIndex = New ColumnIndexes(FirstHeaderCol)

        WriteHeader()

        ' r is the row cursor that every write method advances. Item rows start just below the
        ' header.
        r = LastHeaderRow + 1

        WriteItems()

        ' WriteGrandTotal does not advance r, so LastDataRow ends up on the grand total row
        ' itself.
        LastDataRow = r

    End Sub

    Public Overrides Sub ApplyStyles()

        ' Only total and subtotal rows are in RowTypes. Plain value rows keep the default style.
        For Each Row As Integer In RowTypes.Keys
            SetStyle(Row, ColIndex.PriorHours, Row, ColIndex.BalanceDollarsPct, RowTypes(Row))
        Next
        With ws
            ' The hours and amount formats go down to LastDataRow, so they include the grand
            ' total. Percentage columns are left alone because WriteTotal and WriteGrandTotal
            ' format their own cells.
            For Each col As Integer In ColIndex.HoursColumns
                ws.Cells(FirstDataRow, col, LastDataRow, col).NumberFormat = FormatStrings.LaborHours
            Next
            For Each col As Integer In ColIndex.DollarsColumns
                ws.Cells(FirstDataRow, col, LastDataRow, col).NumberFormat = FormatStrings.Currency
            Next

            ws.Cells(FirstDataRow, ColIndex.Employee, LastDataRow, ColIndex.Employee).NumberFormat = FormatStrings.Currency
        End With

    End Sub
    Private Sub WriteHeader()
        Dim hr As Integer = FirstHeaderRow
        Dim hc As Integer = FirstCol
        With ws
            .Cells(hr, ColIndex.ItemName).Value = StringUtil.ReportText(SelectedJob.Name, False)
            .Cells(hr, ColIndex.ItemName).Font.Bold = True
            ' The job name is centred across all 16 report columns.
            .Cells(hr, ColIndex.ItemName, hr, ColIndex.BalanceDollarsPct).Merge()
            .Cells(hr, ColIndex.ItemName, hr, ColIndex.BalanceDollarsPct).HorizontalAlignment = HAlign.Center

            ' Skipping two rows leaves a blank row between the title and the group headings.
            hr += 2

            .Cells(hr, ColIndex.PriorHours).Value = "Prior"
            .Cells(hr, ColIndex.CurrentHours).Value = "Current"
            .Cells(hr, ColIndex.ITDHours).Value = "ITD"
            .Cells(hr, ColIndex.BudgetHours).Value = "Budget"
            .Cells(hr, ColIndex.BalanceHours).Value = "Balance"

            .Cells(hr, ColIndex.PriorHours, hr, ColIndex.PriorDollars).Merge()
            .Cells(hr, ColIndex.CurrentHours, hr, ColIndex.CurrentDollars).Merge()

            ' The ITD and Balance groups each span four columns, covering hours, hours %, amount
            ' and amount %.
            .Cells(hr, ColIndex.ITDHours, hr, ColIndex.ITDDollarsPct).Merge()
            .Cells(hr, ColIndex.BudgetHours, hr, ColIndex.BudgetDollars).Merge()
            .Cells(hr, ColIndex.BalanceHours, hr, ColIndex.BalanceDollarsPct).Merge()

            .Cells(hr, ColIndex.PriorHours, hr, ColIndex.BalanceDollars).Font.Bold = True

            hr += 1

            For Each col As Integer In ColIndex.HoursColumns
                ws.Cells(hr, col).Value = "Hours"
            Next
            For Each col As Integer In ColIndex.DollarsColumns
                ws.Cells(hr, col).Value = "Amount"
            Next

            ' On the sub-header row, each percentage column is merged into the value cell before
            ' it, so "Hours" and "Amount" sit over both.
            .Cells(hr, ColIndex.ITDHours, hr, ColIndex.ITDHoursPct).Merge()
            .Cells(hr, ColIndex.ITDDollars, hr, ColIndex.ITDDollarsPct).Merge()
            .Cells(hr, ColIndex.BalanceHours, hr, ColIndex.BalanceHoursPct).Merge()
            .Cells(hr, ColIndex.BalanceDollars, hr, ColIndex.BalanceDollarsPct).Merge()

            .Cells(hr, ColIndex.ItemName, hr, ColIndex.BalanceDollars).Font.Bold = True
            .Cells(hr - 1, ColIndex.ItemName, hr, ColIndex.BalanceDollars).HorizontalAlignment = HAlign.Center
            ' hr is now FirstHeaderRow + 3, so HeaderRows is set to 3.
            HeaderRows = hr - FirstHeaderRow
        End With

    End Sub
    ''' <summary>
    ''' Writes every top-level item and then a grand total that adds up only their own total rows,
    ''' so nested values are not counted twice.
    ''' </summary>
    Private Sub WriteItems()
        Dim RowList As New IntegerRange
        For Each Item As ServiceItem In ServiceItems
            WriteItem(Item)
            RowList.Add(Item.TotalRow)
        Next
        ' Leaves one blank row above the grand total.
        r += 1
        GrandTotalRow = r
        WriteGrandTotal("Total", RowList)
    End Sub
    ''' <summary>
    ''' Writes an item depth-first. A leaf takes a single value row, and that row is its TotalRow. A
    ''' parent gets a heading row (with values only if it has its own), then its children, then a
    ''' subtotal row that becomes its TotalRow, followed by one blank row. For example, Smith with
    ''' leaves Design and Review gives row 5 Smith, rows 6–7 the leaves, row 8 "Total Smith" =
    ''' SUM(6:7), row 9 blank.
    ''' </summary>
    Private Sub WriteItem(ByVal Item As ServiceItem)
        If Item.Items.Count > 0 Then
            Dim RowList As New IntegerRange
            ' A parent's own values (such as a budget posted directly to the parent name) are
            ' written on its heading row and counted in its subtotal.
            If Item.HasValue Then
                WriteValues(Item)
                RowList.Add(r)
            Else
                ws.Cells(r, ColIndex.ItemName).Value = Indent(Item.Name, Item.Level)
            End If
            r += 1
            For Each SubItem In Item.Items
                WriteItem(SubItem)
                ' Only the child's total row is added, never the child's inner rows, which keeps
                ' each level's sum from double counting.
                If SubItem.TotalRow > 0 Then
                    RowList.Add(SubItem.TotalRow)
                End If
            Next
            Item.TotalRow = r
            WriteTotal(Indent("Total " & Item.Name, Item.Level), RowList)
            ' WriteTotal has already stepped past the subtotal row, so this extra step leaves a
            ' blank row.
            r += 1
        Else
            WriteValues(Item)
            Item.TotalRow = r
            r += 1
        End If
    End Sub

    ''' <summary>
    ''' ITD and Balance are live formulas, not stored values. For example, prior 1,000 and current
    ''' 250 against a budget of 2,000 give ITD 1,250 and Balance 750.
    ''' </summary>
    Private Sub WriteValues(ByVal Item As ServiceItem, Optional ByVal Rename As String = "")
        If String.IsNullOrEmpty(Rename) Then
            ws.Cells(r, ColIndex.ItemName).Value = Indent(Item.Name, Item.Level)
        Else
            ws.Cells(r, ColIndex.ItemName).Value = Indent(Rename, Item.Level)
        End If
        ws.Cells(r, ColIndex.PriorDollars).Value = Item.PriorAmount
        ws.Cells(r, ColIndex.CurrentDollars).Value = Item.CurrentAmount
        ws.Cells(r, ColIndex.BudgetDollars).Value = Item.BudgetAmount
        ws.Cells(r, ColIndex.ITDDollars).Formula = String.Format("={0}+{1}", _
                    ws.Cells(r, ColIndex.PriorDollars).Address, _
                    ws.Cells(r, ColIndex.CurrentDollars).Address)
        ws.Cells(r, ColIndex.BalanceDollars).Formula = String.Format("={0}-{1}", _
                    ws.Cells(r, ColIndex.BudgetDollars).Address, _
                    ws.Cells(r, ColIndex.ITDDollars).Address)

        ' ODC items get amounts only. Their hours cells stay empty, and the subtotals treat them
        ' as nothing.
        If Item.ItemType <> "ODC" Then
            ws.Cells(r, ColIndex.PriorHours).Value = Item.PriorHours
            ws.Cells(r, ColIndex.CurrentHours).Value = Item.CurrentHours
            ws.Cells(r, ColIndex.BudgetHours).Value = Item.BudgetHours
            ws.Cells(r, ColIndex.ITDHours).Formula = String.Format("={0}+{1}", _
                        ws.Cells(r, ColIndex.PriorHours).Address, _
                        ws.Cells(r, ColIndex.CurrentHours).Address)
            ws.Cells(r, ColIndex.BalanceHours).Formula = String.Format("={0}-{1}", _
                        ws.Cells(r, ColIndex.BudgetHours).Address, _
                        ws.Cells(r, ColIndex.ITDHours).Address)
        End If

    End Sub
    ''' <summary>
    ''' Writes a subtotal row that adds the given rows column by column, adds ratio columns guarded
    ''' against a zero budget, marks the row "subtotal" for styling and moves r past it.
    ''' </summary>
    Private Sub WriteTotal(ByVal Name As String, ByVal RowList As IntegerRange)
        ws.Cells(r, ColIndex.ItemName).Value = Name

        For c As Integer = ColIndex.PriorHours To ColIndex.BalanceDollars
            ' A contiguous row set becomes one SUM range. Any other set becomes an explicit sum,
            ' for example "=C8+C10+C14".
            If RowList.IsContiguous Then
                ws.Cells(r, c).Formula = String.Format("=SUM({0}:{1})", _
                            ws.Cells(RowList.First, c).Address, _
                            ws.Cells(RowList.Last, c).Address)
            Else
                Dim formula As New StringBuilder
                For i As Integer = 0 To RowList.Count - 1
                    If i > 0 Then
                        formula.Append("+")
                    Else
                        formula.Append("=")
                    End If
                    formula.Append(ws.Cells(RowList(i), c).Address)
                Next
                ws.Cells(r, c).Formula = formula.ToString
            End If
        Next

        ' Ratio against budget, with 0 when the budget is zero. For example, 30 ITD hours on a
        ' 120-hour budget shows 25%, and the balance of 90 shows 75%.
        ws.Cells(r, ColIndex.ITDHoursPct).Formula = String.Format("=if({1}<>0,{0}/{1},0)", _
                    ws.Cells(r, ColIndex.ITDHours).Address, _
                    ws.Cells(r, ColIndex.BudgetHours).Address)
        ws.Cells(r, ColIndex.ITDHoursPct).NumberFormat = FormatStrings.WholePercentage

        ws.Cells(r, ColIndex.ITDDollarsPct).Formula = String.Format("=if({1}<>0,{0}/{1},0)", _
                    ws.Cells(r, ColIndex.ITDDollars).Address, _
                    ws.Cells(r, ColIndex.BudgetDollars).Address)
        ws.Cells(r, ColIndex.ITDDollarsPct).NumberFormat = FormatStrings.WholePercentage

        ws.Cells(r, ColIndex.BalanceHoursPct).Formula = String.Format("=if({1}<>0,{0}/{1},0)", _
                    ws.Cells(r, ColIndex.BalanceHours).Address, _
                    ws.Cells(r, ColIndex.BudgetHours).Address)
        ws.Cells(r, ColIndex.BalanceHoursPct).NumberFormat = FormatStrings.WholePercentage

        ws.Cells(r, ColIndex.BalanceDollarsPct).Formula = String.Format("=if({1}<>0,{0}/{1},0)", _
            ws.Cells(r, ColIndex.BalanceDollars).Address, _
            ws.Cells(r, ColIndex.BudgetDollars).Address)
        ws.Cells(r, ColIndex.BalanceDollarsPct).NumberFormat = FormatStrings.WholePercentage

        RowTypes.Add(r, "subtotal")

        r += 1

    End Sub
    ''' <summary>
    ''' Same formulas as WriteTotal, but the row is marked "total" and r is not advanced, so the
    ''' caller's cursor stays on this row.
    ''' </summary>
    Private Sub WriteGrandTotal(ByVal Name As String, ByVal RowList As IntegerRange)
        ws.Cells(r, ColIndex.ItemName).Value = Name

        ' The hours and amount columns are summed on the grand total row; the percentage columns
        ' in the range are overwritten by the ratio formulas below.
        For c As Integer = ColIndex.PriorHours To ColIndex.BalanceDollars
            If RowList.IsContiguous Then
                ws.Cells(r, c).Formula = String.Format("=SUM({0}:{1})", _
                            ws.Cells(RowList.First, c).Address, _
                            ws.Cells(RowList.Last, c).Address)
            Else
                Dim formula As New StringBuilder
                For i As Integer = 0 To RowList.Count - 1
                    If i > 0 Then
                        formula.Append("+")
                    Else
                        formula.Append("=")
                    End If
                    formula.Append(ws.Cells(RowList(i), c).Address)
                Next
                ws.Cells(r, c).Formula = formula.ToString
            End If
        Next

        ws.Cells(r, ColIndex.ITDHoursPct).Formula = String.Format("=if({1}<>0,{0}/{1},0)", _
                    ws.Cells(r, ColIndex.ITDHours).Address, _
                    ws.Cells(r, ColIndex.BudgetHours).Address)
        ws.Cells(r, ColIndex.ITDHoursPct).NumberFormat = FormatStrings.WholePercentage

        ws.Cells(r, ColIndex.ITDDollarsPct).Formula = String.Format("=if({1}<>0,{0}/{1},0)", _
                    ws.Cells(r, ColIndex.ITDDollars).Address, _
                    ws.Cells(r, ColIndex.BudgetDollars).Address)
        ws.Cells(r, ColIndex.ITDDollarsPct).NumberFormat = FormatStrings.WholePercentage

        ws.Cells(r, ColIndex.BalanceHoursPct).Formula = String.Format("=if({1}<>0,{0}/{1},0)", _
                    ws.Cells(r, ColIndex.BalanceHours).Address, _
                    ws.Cells(r, ColIndex.BudgetHours).Address)
        ws.Cells(r, ColIndex.BalanceHoursPct).NumberFormat = FormatStrings.WholePercentage

        ws.Cells(r, ColIndex.BalanceDollarsPct).Formula = String.Format("=if({1}<>0,{0}/{1},0)", _
            ws.Cells(r, ColIndex.BalanceDollars).Address, _
            ws.Cells(r, ColIndex.BudgetDollars).Address)
        ws.Cells(r, ColIndex.BalanceDollarsPct).NumberFormat = FormatStrings.WholePercentage

        RowTypes.Add(r, "total")

    End Sub


    ''' <summary>
    ''' Writes a small block at FundedRow from the grand total's computed values: labels, then
    ''' utilized and remaining fractions for hours and amount. The block is written only when at
    ''' least one budget is nonzero.
    ''' </summary>
    Private Sub WriteUtilization()
        Dim ITD_Hours As Double = ws.Cells(GrandTotalRow, ColIndex.ITDHours).Value
        Dim Bgt_Hours As Double = ws.Cells(GrandTotalRow, ColIndex.BudgetHours).Value
        Dim ITD_Amount As Double = ws.Cells(GrandTotalRow, ColIndex.ITDDollars).Value
        Dim Bgt_Amount As Double = ws.Cells(GrandTotalRow, ColIndex.BudgetDollars).Value

        If Bgt_Amount <> 0 OrElse Bgt_Hours <> 0 Then
            Dim HoursUtil As Decimal = 0
            ' A ratio is taken only when both ITD and budget are positive, and is 0 otherwise. It
            ' is not capped, so 150 ITD hours on a 100-hour budget gives 150% utilized and -50%
            ' remaining.
            If ITD_Hours > 0 AndAlso Bgt_Hours > 0 Then HoursUtil = ITD_Hours / Bgt_Hours
            Dim AmountUtil As Decimal = 0
            If ITD_Amount > 0 AndAlso Bgt_Amount > 0 Then AmountUtil = ITD_Amount / Bgt_Amount

            With ws
                Dim r1 As Integer = FundedRow
                ' The block starts in the budget amount column and uses the two columns to its
                ' right.
                Dim c1 As Integer = ColIndex.BudgetDollars
                .Cells(r1, c1 + 1).Value = "Utilized"
                .Cells(r1, c1 + 2).Value = "Remaining"
                .Cells(r1, c1, r1, c1 + 2).Font.Bold = True
                .Cells(r1, c1, r1, c1 + 2).HorizontalAlignment = HAlign.Right

                r1 += 1
                .Cells(r1, c1).Value = "Hours"
                .Cells(r1, c1).HorizontalAlignment = HAlign.Right
                .Cells(r1, c1).Font.Bold = True
                .Cells(r1, c1 + 1).Value = HoursUtil
                .Cells(r1, c1 + 2).Value = Decimal.Subtract(1, HoursUtil)
                .Cells(r1, c1 + 1, r1, c1 + 2).NumberFormat = FormatStrings.Percentage

                r1 += 1
                .Cells(r1, c1).Value = "Amount"
                .Cells(r1, c1).HorizontalAlignment = HAlign.Right
                .Cells(r1, c1).Font.Bold = True
                .Cells(r1, c1 + 1).Value = AmountUtil
                .Cells(r1, c1 + 2).Value = Decimal.Subtract(1, AmountUtil)
                .Cells(r1, c1 + 1, r1, c1 + 2).NumberFormat = FormatStrings.Percentage
            End With
        End If
    End Sub

    ''' <summary>
    ''' Node in the report tree. It accumulates prior, current and budget totals for one name
    ''' segment, and its children hold the deeper segments.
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
        ''' <summary>
        ''' Row whose cells a parent's or grand total's formula adds up. It is set during WriteItem:
        ''' the leaf's value row, or the parent's subtotal row.
        ''' </summary>
        Public Property TotalRow As Integer
        Public Property BudgetAmount As Double
        Public ReadOnly Property Items() As ServiceItemList
            Get
                ' Children are created on first access and owned by this item, so each child's
                ' Parent points back here.
                If _Items Is Nothing Then
                    _Items = New ServiceItemList(Me)
                End If
                Return _Items
            End Get
        End Property
        ''' <summary>
        ''' Depth in the tree, used for indenting names. Top-level items are 0 and each nesting adds
        ''' 1.
        ''' </summary>
        Public ReadOnly Property Level() As Integer
            Get
                If _Parent Is Nothing Then
                    Return 0
                Else
                    Return _Parent.Level + 1
                End If
            End Get
        End Property
        ''' <summary>
        ''' True when any of the six accumulated values is nonzero. WriteItem uses it to decide
        ''' whether a parent's heading row carries figures.
        ''' </summary>
        Public ReadOnly Property HasValue() As Boolean
            Get
                If PriorHours <> 0 Then
                    Return True
                ElseIf PriorAmount <> 0D Then
                    Return True
                ElseIf CurrentHours <> 0D Then
                    Return True
                ElseIf CurrentAmount <> 0D Then
                    Return True
                ElseIf BudgetHours <> 0D Then
                    Return True
                ElseIf BudgetAmount <> 0D Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property


        ''' <summary>
        ''' ValueType is matched without case. Any value other than prior, current or budget is
        ''' silently ignored.
        ''' </summary>
        Public Sub AddValues(ByVal ValueType As String, ByVal Hours As Double, ByVal Amount As Double)
            Select Case ValueType.ToLower
                Case "prior"
                    PriorHours += Hours
                    PriorAmount += Amount
                Case "current"
                    CurrentHours += Hours
                    CurrentAmount += Amount
                Case "budget"
                    BudgetHours += Hours
                    BudgetAmount += Amount
            End Select
        End Sub
        Public Property ItemType As String
        Private _Items As ServiceItemList
    End Class
    ''' <summary>
    ''' A list of sibling items that resolves colon-separated paths, creating missing levels as it
    ''' descends.
    ''' </summary>
    Private Class ServiceItemList
        Inherits System.Collections.Generic.List(Of ServiceItem)
        Private _Owner As ServiceItem
        Public Sub New(ByVal Owner As ServiceItem)
            _Owner = Owner
        End Sub
        ''' <summary>
        ''' Resolves or creates the item for a colon path. For example, "Smith:Design" finds or adds
        ''' "Smith" at this level, then recurses with "Design" into Smith's children. It returns the
        ''' deepest item. An empty segment, as in "A::B", becomes an item with an empty name.
        ''' </summary>
        Public Function AddItem(ByVal FullName As String) As ServiceItem
            Dim SubNames() As String = FullName.Split(":")
            Dim i As Integer = IndexOfName(SubNames(0))
            If SubNames.Length > 1 Then
                If i >= 0 Then
                    ' The remainder after the first segment and its colon is passed down
                    ' unchanged, so deeper colons are handled by the child lists.
                    Return Item(i).Items.AddItem(FullName.Substring(SubNames(0).Length + 1))
                Else
                    Dim NewItem As New ServiceItem
                    NewItem.Name = SubNames(0)
                    NewItem.Parent = _Owner
                    Add(NewItem)
                    Return NewItem.Items.AddItem(FullName.Substring(SubNames(0).Length + 1))
                End If
            Else
                If i >= 0 Then
                    Return Item(i)
                Else
                    Dim NewItem As New ServiceItem
                    NewItem.Name = SubNames(0)
                    NewItem.Parent = _Owner
                    Add(NewItem)
                    Return NewItem

                End If
            End If
        End Function
        ''' <summary>
        ''' Lookup along the same path as AddItem, without creating anything. Returns Nothing as
        ''' soon as any segment is missing.
        ''' </summary>
        Public Function FindItem(ByVal FullName As String) As ServiceItem
            Dim SubNames() As String = FullName.Split(":")
            Dim i As Integer = IndexOfName(SubNames(0))
            If i < 0 Then
                Return Nothing
            ElseIf SubNames.Length > 1 Then
                Return Item(i).Items.FindItem(FullName.Substring(SubNames(0).Length + 1))
            Else
                Return Item(i)
            End If
        End Function
        Public Function IndexOfName(ByVal Name As String) As Integer
            For i As Integer = 0 To Count - 1
                ' The comparison ignores case, so "smith" and "Smith" resolve to one item, which
                ' keeps the casing it was first added with.
                If String.Compare(Item(i).Name, Name, True) = 0 Then
                    Return i
                End If
            Next
            Return -1
        End Function
    End Class

    ''' <summary>
    ''' Fixed layout of 16 consecutive columns from RefCol: the name, an employee column, then
    ''' hours/amount pairs for prior, current, ITD, budget and balance, with ITD and balance each
    ''' followed by a percentage column.
    ''' </summary>
    Private Class ColumnIndexes
        Public ItemName As Integer
        Public Employee As Integer
        Public PriorHours As Integer
        Public PriorDollars As Integer
        Public CurrentHours As Integer
        Public CurrentDollars As Integer
        Public ITDHours As Integer
        Public ITDHoursPct As Integer
        Public ITDDollars As Integer
        Public ITDDollarsPct As Integer
        Public BudgetHours As Integer
        Public BudgetDollars As Integer
        Public BalanceHours As Integer
        Public BalanceHoursPct As Integer
        Public BalanceDollars As Integer
        Public BalanceDollarsPct As Integer

        ''' <summary>
        ''' Value columns only. Percentage columns are excluded, so the bulk number formats and the
        ''' "Hours"/"Amount" headings skip them.
        ''' </summary>
        Public HoursColumns() As Integer
        Public DollarsColumns() As Integer

        Public Sub New(ByVal RefCol As Integer)
            ' For example, RefCol 1 puts the name in column 1 and BalanceDollarsPct in column 16,
            ' the 15 columns after the name matching DataCols in OnBuildReport.
            ItemName = RefCol
            Employee = RefCol + 1

            PriorHours = RefCol + 2
            PriorDollars = RefCol + 3
            CurrentHours = RefCol + 4
            CurrentDollars = RefCol + 5
            ITDHours = RefCol + 6
            ITDHoursPct = RefCol + 7
            ITDDollars = RefCol + 8
            ITDDollarsPct = RefCol + 9
            BudgetHours = RefCol + 10
            BudgetDollars = RefCol + 11
            BalanceHours = RefCol + 12
            BalanceHoursPct = RefCol + 13
            BalanceDollars = RefCol + 14
            BalanceDollarsPct = RefCol + 15

            HoursColumns = New Integer() {PriorHours, CurrentHours, ITDHours, BudgetHours, BalanceHours}
            DollarsColumns = New Integer() {PriorDollars, CurrentDollars, ITDDollars, BudgetDollars, BalanceDollars}
        End Sub
    End Class

End Class
