' Builds a spreadsheet report that sets budgeted amounts against actual amounts for one account
' over a date range, with the remaining balance in a third column. Calculate fills a DataSet from
' the budget, then, for a leaf account, merges budget entries and actual transaction rows into an
' ItemList keyed by label. OnBuildReport then lays out the columns and the header, and drives a
' RowWriter through the OnGetChildren, OnLabel, OnDetail and OnTotal callbacks. Calculate must run
' before OnBuildReport, because the layout depends on the ShowHours flag and the Data list that
' Calculate sets.
Imports SpreadsheetGear
Imports System.Xml

Public Class BudgetAccountDetail
    Inherits Report

    Private _Budget As Budget
    Public Property Budget As Budget
        Get
            Return _Budget
        End Get
        Set(value As Budget)
            _Budget = value
        End Set
    End Property

    ''' <summary>
    ''' The budget must be supplied here, because OnInitParameters and Calculate read its dates,
    ''' model and entries without checking for Nothing.
    ''' </summary>
    Public Sub New(Budget As Budget)
        MyBase.New()
        Me.Budget = Budget
    End Sub
    ''' <summary>
    ''' The end date is today when today falls after the budget start and on or before the budget
    ''' end; otherwise it is the budget end. The date range itself always covers the whole budget
    ''' period. The default account is the first account in the model's order whose class is
    ''' Expense; if none exists, SelectedAccount is left as it was.
    ''' </summary>
    Public Overrides Sub OnInitParameters()
        Me.Title = "Budget Account Detail"
        If DateTime.Today() > Budget.BudgetStart AndAlso DateTime.Today() <= Budget.BudgetEnd() Then
            Me._EndDate = DateTime.Today()
        Else
            Me._EndDate = Budget.BudgetEnd
        End If
        Me.DateRange = New DateRange(Budget.BudgetStart, Budget.BudgetEnd)

        For Each acct As Account In Services.Model.Accounts
            If acct.AccountClass = AccountClassEnum.Expense Then
                Me.SelectedAccount = acct
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' These three flags tell the base report which parameters to offer: a date range and one
    ''' account, but no budget year.
    ''' </summary>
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
    Public Overrides ReadOnly Property SupportsSingleAccount() As Boolean
        Get
            Return True
        End Get
    End Property


    ''' <summary>
    ''' Both are filled by Calculate and used later, ds by the Load methods and ws by the layout and
    ''' callback methods.
    ''' </summary>
    Private ws As IWorksheet
    Private ds As DataSet
    ''' <summary>
    ''' A new DataSet is created on each call, so no entries from an earlier run remain. Data and
    ''' ShowHours are also reset here, and LoadData sets ShowHours again only for labor accounts. A
    ''' parent account loads nothing here, because OnBuildReport renders it from its child accounts
    ''' instead. The account is looked up by id in the budget's own model, so budget entries come
    ''' from that copy while the selected account is used for the actual transactions.
    ''' </summary>
    Public Overrides Function Calculate() As Boolean
        ds = New DataSet()
        Budget.CalculateAll(ds)
        Services.Model.CalculateAccountTotals(DateRange)

        Data = New ItemList()
        ShowHours = False

        If SelectedAccount IsNot Nothing AndAlso SelectedAccount.HasChildren = False Then
            Dim acct As Account = Budget.Model.Accounts.Find(SelectedAccount.id)
            If acct IsNot Nothing Then
                LoadData(acct, SelectedAccount)
            End If
        End If

        Return True
    End Function

#Region "Build Report Layout"

    ''' <summary>
    ''' Column indexes are assigned in OnBuildReport. The hours columns are set to 0 when hours are
    ''' not shown.
    ''' </summary>
    Private NameCol As Integer
    Private BudgetHoursCol As Integer
    Private BudgetAmountCol As Integer
    Private ActualHoursCol As Integer
    Private ActualAmountCol As Integer
    Private VarianceHoursCol As Integer
    Private VarianceAmountCol As Integer
    Private SpacerCol1 As Integer
    Private SpacerCol2 As Integer

    Private ShowHours As Boolean
    Private Data As New ItemList

    ''' <summary>
    ''' The order of the tests matters: an account in the Labor category takes the employee path
    ''' with hours even if its budgeting method is a detail list. ShowHours is set before loading,
    ''' because LoadActualData reads it to decide whether to parse hours. When nothing was loaded, a
    ''' zero placeholder row named after the account is added. IsEmpty then lets OnDetail print that
    ''' row instead of hiding it.
    ''' </summary>
    Private Sub LoadData(BudgetAccount As Account, ActualAccount As Account)
        If BudgetAccount.InReportingCategory(ReportingCategoryFlags.Labor) Then
            ShowHours = True
            LoadEmployeeBasedData(BudgetAccount, ActualAccount)
        ElseIf BudgetAccount.InReportingCategory(ReportingCategoryFlags.FixedAssetMaintenance Or ReportingCategoryFlags.Equipment Or ReportingCategoryFlags.BondCommissionFees) Then
            LoadEmployeeBasedData(BudgetAccount, ActualAccount)
        ElseIf BudgetAccount.InReportingCategory(ReportingCategoryFlags.PurchasedServices) Then
            LoadDirectData(BudgetAccount, ActualAccount)
        ElseIf BudgetAccount.BudgetingMethod = BudgetingMethodEnum.Detail_List Then
            LoadDetailData(BudgetAccount, ActualAccount)
        ElseIf BudgetAccount.BudgetingMethod = BudgetingMethodEnum.Detail_List_Totalled Then
            LoadDetailData(BudgetAccount, ActualAccount)
        Else
            LoadSimpleData(BudgetAccount, ActualAccount)
        End If

        If Data.Count = 0 Then
            Data.AddBudget(BudgetAccount.Name, 0)
            Data.IsEmpty = True
        End If
    End Sub
    ''' <summary>
    ''' Each employee's entries for this account are added under the employee's name, so several
    ''' entries for one employee sum into one row. Actual rows without a label fall back to the
    ''' account name.
    ''' </summary>
    Private Sub LoadEmployeeBasedData(BudgetAccount As Account, ActualAccount As Account)
        Data.HasEmployeeData = True

        For Each r As DataRow In ds.Tables("Employees").Rows
            Dim empId As String = DBUtil.GetRowValue(Of String)(r, "EmployeeId", "")
            Dim name As String = DBUtil.GetRowValue(Of String)(r, "Name", "")
            ' Ids are placed inside quotes in a DataTable filter expression, so the filter matches
            ' string columns.
            For Each row As DataRow In ds.Tables("Entries").Select(String.Format("EmployeeId='{0}' and AccountId = '{1}'", empId, BudgetAccount.id))
                Data.AddBudget(name, DBUtil.GetRowValue(Of Decimal)(row, "Amount", 0), DBUtil.GetRowValue(Of Decimal)(row, "Quantity", 0))
            Next
        Next

        LoadActualData(Data, ActualAccount, BudgetAccount.Name)
    End Sub
    ''' <summary>
    ''' Entries are labelled with the name of their job. An entry with no job id, with an id not
    ''' found in the budget model, or with a job whose name is empty goes to "Other". Unlabelled
    ''' actual rows also go to "Other", so both kinds of row merge into one line.
    ''' </summary>
    Private Sub LoadDirectData(BudgetAccount As Account, ActualAccount As Account)
        For Each row As DataRow In ds.Tables("Entries").Select(String.Format("AccountId='{0}'", BudgetAccount.id))
            Dim name As String = ""
            Dim JobId As String = DBUtil.GetRowValue(Of String)(row, "JobId", "")
            If Not String.IsNullOrEmpty(JobId) Then
                Dim foundJob As Job = Budget.Model.Jobs.Find(JobId)
                If foundJob IsNot Nothing Then
                    name = foundJob.Name
                End If
            End If
            If String.IsNullOrEmpty(name) Then
                name = "Other"
            End If
            Data.AddBudget(name, DBUtil.GetRowValue(Of Decimal)(row, "Amount", 0))
        Next
        LoadActualData(Data, ActualAccount, "Other")
    End Sub
    ''' <summary>
    ''' Entries are labelled by their description, or by the account name when the description is
    ''' empty.
    ''' </summary>
    Private Sub LoadDetailData(BudgetAccount As Account, ActualAccount As Account)
        For Each row As DataRow In ds.Tables("Entries").Select(String.Format("AccountId='{0}'", BudgetAccount.id))
            Dim desc As String = DBUtil.GetRowValue(Of String)(row, "Description", "")
            If String.IsNullOrEmpty(desc) Then
                desc = BudgetAccount.Name
            End If
            Data.AddBudget(desc, DBUtil.GetRowValue(Of Decimal)(row, "Amount", 0))
        Next

        ' When exactly one distinct label was loaded, unlabelled actual rows merge into it. For
        ' example, entries described only as "Rent" give a Count of 1, so actuals without a label
        ' also land on "Rent" rather than on a separate row named after the account.
        Dim defaultLabel As String = BudgetAccount.Name
        If Data.Count = 1 Then
            defaultLabel = Data.FirstLabel
        End If

        LoadActualData(Data, ActualAccount, defaultLabel)
    End Sub
    Private Sub LoadSimpleData(BudgetAccount As Account, ActualAccount As Account)
        For Each Row As DataRow In ds.Tables("Entries").Select(String.Format("AccountId='{0}'", BudgetAccount.id))
            Data.AddBudget(BudgetAccount.Name, DBUtil.GetRowValue(Of Decimal)(Row, "Amount", 0))
        Next
        LoadActualData(Data, ActualAccount, BudgetAccount.Name)
    End Sub
    ''' <summary>
    ''' Runs a transactions query for the account over the report's date range, with rows summarized
    ''' by account. It reads each DataRow of the response's ReportData node. The label comes from
    ''' column 4, the amount from column 7, and the hours from column 6, but only when ShowHours is
    ''' set. A failed query or a missing node adds nothing. A value that Decimal.Parse cannot read
    ''' raises an exception.
    ''' </summary>
    Private Sub LoadActualData(Data As ItemList, Account As Account, DefaultLabel As String)
        Dim q As New AccountTransactionsQuery()
        q.DateRange = Me.DateRange
        q.AccountId = Account.id
        q.SummarizeRowsBy = "Account"
        If q.Execute() Then
            Dim queryRows As XmlNode
            queryRows = q.Response.SelectSingleNode("/QBXML/QBXMLMsgsRs/CustomDetailReportQueryRs/ReportRet/ReportData")
            If queryRows IsNot Nothing Then
                For Each rowElement As XmlElement In queryRows.SelectNodes("DataRow")
                    Dim label As String = XMLUtil.NodeValue(rowElement, "ColData[@colID='4']/@value", "")
                    If String.IsNullOrEmpty(label) Then
                        label = DefaultLabel
                    End If
                    Dim amount As Decimal = Decimal.Parse(XMLUtil.NodeValue(rowElement, "ColData[@colID='7']/@value", "0"))
                    Dim hours As Integer = 0
                    If ShowHours Then
                        ' CInt rounds to the nearest whole number, taking the even one at .5, so
                        ' 7.5 hours becomes 8 and 6.5 becomes 6.
                        hours = CInt(Decimal.Parse(XMLUtil.NodeValue(rowElement, "ColData[@colID='6']/@value", "0")))
                    End If
                    Data.AddActual(label, amount, hours)
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Holds report rows keyed by exact label, so budget and actual figures that share a label
    ''' combine into one row. For example, AddBudget("A", 100, 5) followed by AddBudget("A", 50, 2)
    ''' gives 150 and 7. FirstLabel records the first label ever added, whether from a budget or an
    ''' actual row.
    ''' </summary>
    Private Class ItemList
        Private Data As New Dictionary(Of String, Item)

        Public Property IsEmpty As Boolean = False
        Public Property HasEmployeeData As Boolean = False
        Public Property FirstLabel As String = ""

        Public ReadOnly Property Count As Integer
            Get
                Return Data.Count
            End Get
        End Property

        ''' <summary>
        ''' A budget amount on any label clears IsActualOnly, so a row first created from actuals
        ''' counts as budgeted from then on.
        ''' </summary>
        Public Function AddBudget(Label As String, Amount As Decimal, Optional Hours As Decimal = 0) As Item
            Dim entry As Item = Nothing
            If String.IsNullOrEmpty(FirstLabel) Then
                FirstLabel = Label
            End If
            If Data.ContainsKey(Label) Then
                entry = Data(Label)
                entry.BudgetAmount += Amount
                entry.BudgetHours += Hours
                entry.IsActualOnly = False
                Return entry
            Else
                entry = New Item()
                entry.Label = Label
                entry.BudgetAmount = Amount
                entry.BudgetHours = Hours
                entry.IsActualOnly = False
                Data.Add(Label, entry)
                Return entry
            End If
        End Function
        ''' <summary>
        ''' An actual added to an existing label keeps that row's IsActualOnly value. Only a label
        ''' first seen here is marked actual-only.
        ''' </summary>
        Public Function AddActual(Label As String, Amount As Decimal, Optional Hours As Decimal = 0) As Item
            Dim entry As Item = Nothing
            If String.IsNullOrEmpty(FirstLabel) Then
                FirstLabel = Label
            End If
            If Data.ContainsKey(Label) Then
                entry = Data(Label)
                entry.ActualAmout += Amount
                entry.ActualHours += Hours
                Return entry
            Else
                entry = New Item()
                entry.Label = Label
                entry.ActualAmout = Amount
                entry.ActualHours = Hours
                entry.IsActualOnly = True
                Data.Add(Label, entry)
                Return entry
            End If
        End Function

        ''' <summary>
        ''' Returns a new list in display order. The dictionary itself is not reordered.
        ''' </summary>
        Public Function GetSortedItems() As List(Of Item)
            Dim result As New List(Of Item)
            result.AddRange(Data.Values)
            result.Sort(New ItemSorter(HasEmployeeData))
            Return result
        End Function
    End Class
    Private Class Item
        Public Property Label As String = ""
        Public Property BudgetAmount As Decimal = 0
        Public Property BudgetHours As Decimal = 0
        Public Property ActualAmout As Decimal = 0
        Public Property ActualHours As Decimal = 0
        Public Property IsActualOnly As Boolean = False
    End Class
    ''' <summary>
    ''' Places every budgeted item before every actual-only item. Within each group, items are
    ''' ordered by label, using employee-name ordering when the list holds employee data and
    ''' case-insensitive text ordering otherwise. Only the comparer that the constructor creates is
    ''' ever used.
    ''' </summary>
    Private Class ItemSorter
        Implements IComparer(Of Item)

        Private _StandardComparer As CaseInsensitiveStringComparer
        Private _EmpNameComparer As EmployeeNameComparer
        Private _UseEmpNameComparer As Boolean
        Public Sub New(UseEmpNameComparer As Boolean)
            _UseEmpNameComparer = UseEmpNameComparer
            If UseEmpNameComparer Then
                _EmpNameComparer = New EmployeeNameComparer()
            Else
                _StandardComparer = New CaseInsensitiveStringComparer()
            End If
        End Sub

        Public Function Compare(x As Item, y As Item) As Integer Implements IComparer(Of Item).Compare
            If x Is Nothing Then
                Return -1
            ElseIf y Is Nothing Then
                Return 1
            End If

            If x.IsActualOnly = True Then
                If y.IsActualOnly = True Then
                    If _UseEmpNameComparer Then
                        Return _EmpNameComparer.Compare(x.Label, y.Label)
                    Else
                        Return _StandardComparer.Compare(x.Label, y.Label)
                    End If
                Else
                    Return 1
                End If
            Else
                If y.IsActualOnly = True Then
                    Return -1
                Else
                    If _UseEmpNameComparer Then
                        Return _EmpNameComparer.Compare(x.Label, y.Label)
                    Else
                        Return _StandardComparer.Compare(x.Label, y.Label)
                    End If
                End If
            End If
        End Function
    End Class

    ''' <summary>
    ''' Lays out the columns from FirstDataCol. With hours shown, the eight data columns are: budget
    ''' hours, budget amount, a spacer, actual hours, actual amount, a spacer, remaining hours and
    ''' remaining amount. For example, FirstDataCol 1 gives budget hours in 1 and remaining amount
    ''' in 8. Without hours, the five columns are budget, spacer, actual, spacer and remaining.
    ''' HeaderRows follows the same choice, because WriteHeader writes two rows only when hours are
    ''' shown.
    ''' </summary>
    Public Overrides Sub OnBuildReport()
        ws = Workbook.Worksheets(0)
        Me.HeaderCols = 1

        NameCol = FirstHeaderCol
        Dim firstCol As Integer = FirstDataCol

        If ShowHours Then
            Me.HeaderRows = 2

            BudgetHoursCol = firstCol
            BudgetAmountCol = firstCol + 1
            SpacerCol1 = firstCol + 2
            ActualHoursCol = firstCol + 3
            ActualAmountCol = firstCol + 4
            SpacerCol2 = firstCol + 5
            VarianceHoursCol = firstCol + 6
            VarianceAmountCol = firstCol + 7

            ws.Range(FirstDataRow, BudgetHoursCol, LastDataRow, BudgetHoursCol).NumberFormat = FormatStrings.WholeNumber
            ws.Range(FirstDataRow, ActualHoursCol, LastDataRow, ActualHoursCol).NumberFormat = FormatStrings.WholeNumber
            ws.Range(FirstDataRow, VarianceHoursCol, LastDataRow, VarianceHoursCol).NumberFormat = FormatStrings.WholeNumber

            Me.DataCols = 8
        Else
            Me.HeaderRows = 1

            BudgetAmountCol = firstCol
            SpacerCol1 = firstCol + 1
            ActualAmountCol = firstCol + 2
            SpacerCol2 = firstCol + 3
            VarianceAmountCol = firstCol + 4
            BudgetHoursCol = 0
            ActualHoursCol = 0
            VarianceHoursCol = 0

            Me.DataCols = 5
        End If

        WriteHeader()

        ' The return value of Write is added to r, and the result becomes LastDataRow. A parent
        ' account is written as its account tree; a leaf account is written from the loaded Data.
        ' With no selected account, no rows are written.
        Me.r = FirstDataRow
        Dim w As New RowWriter()
        w.ChildItemsHandler = AddressOf OnGetChildren
        w.LabelHandler = AddressOf OnLabel
        w.DetailHandler = AddressOf OnDetail
        w.TotalHandler = AddressOf OnTotal
        If SelectedAccount IsNot Nothing Then
            If SelectedAccount.HasChildren Then
                r += w.Write(New CellInfo("Accounts", SelectedAccount), r, 0)
            Else
                r += w.Write(New CellInfo("ReportData", Data), r, 0)
            End If
        End If
        Me.LastDataRow = r

        ' The hours and amount formats are applied over the final FirstDataRow to LastDataRow
        ' range, which is known only after the rows are written.
        If ShowHours Then
            ws.Range(FirstDataRow, BudgetHoursCol, LastDataRow, BudgetHoursCol).NumberFormat = FormatStrings.WholeNumber
            ws.Range(FirstDataRow, ActualHoursCol, LastDataRow, ActualHoursCol).NumberFormat = FormatStrings.WholeNumber
            ws.Range(FirstDataRow, VarianceHoursCol, LastDataRow, VarianceHoursCol).NumberFormat = FormatStrings.WholeNumber
        End If
        SetStyle(ws.Range(FirstDataRow, BudgetAmountCol, LastDataRow, BudgetAmountCol), {"currency"})
        SetStyle(ws.Range(FirstDataRow, ActualAmountCol, LastDataRow, ActualAmountCol), {"currency"})
        SetStyle(ws.Range(FirstDataRow, VarianceAmountCol, LastDataRow, VarianceAmountCol), {"currency"})
    End Sub

    ''' <summary>
    ''' With hours shown, the first row merges a group title over each pair of hours and amount
    ''' columns. The second row labels each column as hours or amount. Without hours, a single row
    ''' holds the three amount titles.
    ''' </summary>
    Private Sub WriteHeader()
        Dim r As Integer = FirstHeaderRow

        If Me.ShowHours Then
            ws.Cells(r, NameCol).Value = ""
            ws.Cells(r, BudgetHoursCol).Value = "Budgeted"
            ws.Cells(r, BudgetHoursCol, r, BudgetAmountCol).Merge()
            ws.Cells(r, BudgetHoursCol, r, BudgetAmountCol).HorizontalAlignment = HAlign.Center
            ws.Cells(r, ActualHoursCol).Value = "Actual"
            ws.Cells(r, ActualHoursCol, r, ActualAmountCol).Merge()
            ws.Cells(r, ActualHoursCol, r, ActualAmountCol).HorizontalAlignment = HAlign.Center
            ws.Cells(r, VarianceHoursCol).Value = "Remaining"
            ws.Cells(r, VarianceHoursCol, r, VarianceAmountCol).Merge()
            ws.Cells(r, VarianceHoursCol, r, VarianceAmountCol).HorizontalAlignment = HAlign.Center
            ws.Cells(r, NameCol, r, VarianceAmountCol).Font.Bold = True

            r += 1
            ws.Cells(r, NameCol).Value = ""
            ws.Cells(r, BudgetHoursCol).Value = "Hours"
            ws.Cells(r, BudgetAmountCol).Value = "Amount "
            ws.Cells(r, ActualHoursCol).Value = "Hours"
            ws.Cells(r, ActualAmountCol).Value = "Amount "
            ws.Cells(r, VarianceHoursCol).Value = "Hours"
            ws.Cells(r, VarianceAmountCol).Value = "Amount "
            ws.Cells(r, BudgetHoursCol, r, VarianceAmountCol).HorizontalAlignment = HAlign.Right
            ws.Cells(r, NameCol, r, VarianceAmountCol).Font.Bold = True
        Else
            ws.Cells(r, NameCol).Value = ""
            ws.Cells(r, BudgetAmountCol).Value = "Budgeted Amount"
            ws.Cells(r, ActualAmountCol).Value = "Actual Amount"
            ws.Cells(r, VarianceAmountCol).Value = "Remaining Balance"
            ws.Cells(r, BudgetAmountCol, r, VarianceAmountCol).HorizontalAlignment = HAlign.Right
            ws.Cells(r, NameCol, r, VarianceAmountCol).Font.Bold = True
        End If
    End Sub
    ''' <summary>
    ''' Supplies the children that the RowWriter descends into. The root and each account yield
    ''' their child accounts. The report-data root yields its items in sorted order: budgeted items
    ''' first, then actual-only items.
    ''' </summary>
    Public Overridable Function OnGetChildren(Item As CellInfo) As List(Of CellInfo)
        Dim result As New List(Of CellInfo)
        Select Case Item.ValueType
            Case "Accounts"
                Dim acct As Account = Item.Value
                If acct.HasChildren Then
                    For Each a As Account In acct.Accounts
                        result.Add(New CellInfo("Account", a))
                    Next
                End If
            Case "Account"
                Dim acct As Account = Item.Value
                If acct.HasChildren Then
                    For Each a As Account In acct.Accounts
                        result.Add(New CellInfo("Account", a))
                    Next
                End If
            Case "ReportData"
                For Each dataItem As BudgetAccountDetail.Item In Me.Data.GetSortedItems()
                    result.Add(New CellInfo("ReportDataItem", dataItem))
                Next
        End Select
        Return result
    End Function
    ''' <summary>
    ''' Returns the number of rows used. Only an account writes a label row, with its name indented
    ''' to its depth in the tree.
    ''' </summary>
    Public Overridable Function OnLabel(Item As CellInfo, Row As Integer, Level As Integer) As Integer
        Select Case Item.ValueType
            Case "Accounts"
                Return 0
            Case "Account"
                Dim acct As Account = Item.Value
                ws.Cells(Row, NameCol).Value = Indent(acct.NameWithNumber, Level)
                Return 1
            Case Else
                Return 0
        End Select
    End Function
    ''' <summary>
    ''' Writes one detail row and returns 1, or returns 0 to skip it. An account row shows its
    ''' budget amount for the budget's date key and its actual amount over the date range. The
    ''' remaining column is an fDiff formula of those two cells, so it recalculates in the sheet.
    ''' </summary>
    Public Overridable Function OnDetail(Item As CellInfo, Row As Integer, Level As Integer, IsOther As Boolean) As Integer
        Select Case Item.ValueType
            Case "Account"
                Dim acct As Account = Item.Value
                Dim budgetAmount As Double = acct.GetAmount(Budget.DateKey)
                Dim actualAmount As Double = Services.Data.AccountAmount(DateRange, acct.id)

                ' An IsOther row is labelled "Other" plus the account name, and is omitted when
                ' both amounts are zero.
                If IsOther Then
                    If budgetAmount = 0 AndAlso actualAmount = 0 Then
                        Return 0
                    End If
                    ws.Cells(Row, NameCol).Value = Indent("Other " & acct.Name, Level)
                Else
                    ws.Cells(Row, NameCol).Value = Indent(acct.NameWithNumber, Level)
                End If

                ws.Cells(Row, BudgetAmountCol).Value = budgetAmount
                ws.Cells(Row, ActualAmountCol).Value = actualAmount
                ws.Cells(Row, VarianceAmountCol).Formula = fDiff(Row, BudgetAmountCol, Row, ActualAmountCol)

                Return 1
            Case "ReportDataItem"
                Dim dataItem As BudgetAccountDetail.Item = CType(Item.Value, BudgetAccountDetail.Item)
                ' Item rows with zero budget and zero actual are hidden, except the placeholder
                ' row that LoadData adds to an empty list. That exception keeps at least one line
                ' in the report.
                If dataItem.BudgetAmount = 0 AndAlso dataItem.ActualAmout = 0 AndAlso Data.IsEmpty = False Then
                    Return 0
                End If

                ws.Cells(Row, NameCol).Value = dataItem.Label
                If ShowHours Then
                    ws.Cells(Row, BudgetHoursCol).Value = dataItem.BudgetHours
                    ws.Cells(Row, ActualHoursCol).Value = dataItem.ActualHours
                    ws.Cells(Row, VarianceHoursCol).Formula = fDiff(Row, BudgetHoursCol, Row, ActualHoursCol)
                End If

                ws.Cells(Row, BudgetAmountCol).Value = dataItem.BudgetAmount
                ws.Cells(Row, ActualAmountCol).Value = dataItem.ActualAmout
                ws.Cells(Row, VarianceAmountCol).Formula = fDiff(Row, BudgetAmountCol, Row, ActualAmountCol)

                Return 1
            Case Else
                Return 0
        End Select
    End Function

    ''' <summary>
    ''' Returns the number of rows used by counting from the row above the starting row. A nested
    ''' total stays on its row and returns 1. A level 0 total moves down one row, leaving a blank
    ''' line, and returns 2. For example, Row 10 gives startRow 9; at level 0 the total goes on row
    ''' 11, and 11 - 9 = 2.
    ''' </summary>
    Public Overridable Function OnTotal(Item As CellInfo, Row As Integer, Level As Integer, Refs As List(Of Integer)) As Object
        Dim startRow As Integer = Row - 1

        Dim totalLabel As New Text.StringBuilder
        totalLabel.Append("Total ")

        ' Account totals are labelled "Total" plus the account's name and number. The report-data
        ' total is labelled "Total" alone. Other value types write nothing.
        Select Case Item.ValueType
            Case "Accounts"
                Dim acct As Account = Item.Value
                totalLabel.Append(acct.NameWithNumber)
                Dim totalKey As String = "TOTAL:ACCOUNT:" & acct.id
            Case "Account"
                Dim acct As Account = Item.Value
                totalLabel.Append(acct.NameWithNumber)
                Dim totalKey As String = "TOTAL:ACCOUNT:" & acct.id
            Case "ReportData"
                Dim totalKey As String = "TOTAL:REPORT"
            Case Else
                Return 0
        End Select

        If Level = 0 Then
            Row += 1
            ' this is a top level total. Just put a top border on the line (no double).
            ws.Cells(Row, BudgetAmountCol).Borders(BordersIndex.EdgeTop).LineStyle = LineStyle.Continous
            ws.Cells(Row, ActualAmountCol).Borders(BordersIndex.EdgeTop).LineStyle = LineStyle.Continous
            ws.Cells(Row, VarianceAmountCol).Borders(BordersIndex.EdgeTop).LineStyle = LineStyle.Continous
            ws.Cells(Row, FirstCol, Row, LastCol).Font.Bold = True
        Else
            If Item.ValueType = "TopAccount" Then
                ws.Cells(Row, FirstCol, Row, LastCol).Font.Bold = True
            End If
            ' Nested totals get a double bottom border on the three amount columns, where a
            ' top-level total gets a single top border.
            ws.Cells(Row, BudgetAmountCol).Borders(BordersIndex.EdgeBottom).LineStyle = LineStyle.Double
            ws.Cells(Row, ActualAmountCol).Borders(BordersIndex.EdgeBottom).LineStyle = LineStyle.Double
            ws.Cells(Row, VarianceAmountCol).Borders(BordersIndex.EdgeBottom).LineStyle = LineStyle.Double
        End If

        ws.Cells(Row, NameCol).Value = Indent(totalLabel.ToString, Level)
        ' Each total column is an fSum formula over the rows in Refs for that column, so the
        ' totals follow any edits to the detail cells.
        ws.Cells(Row, BudgetAmountCol).Formula = fSum(Refs, BudgetAmountCol)
        ws.Cells(Row, BudgetAmountCol).NumberFormat = FormatStrings.Currency
        ws.Cells(Row, ActualAmountCol).Formula = fSum(Refs, ActualAmountCol)
        ws.Cells(Row, ActualAmountCol).NumberFormat = FormatStrings.Currency
        ws.Cells(Row, VarianceAmountCol).Formula = fSum(Refs, VarianceAmountCol)
        ws.Cells(Row, VarianceAmountCol).NumberFormat = FormatStrings.Currency

        Return Row - startRow
    End Function

    ''' <summary>
    ''' Sets the width of both spacer columns to 5 after the base formatting runs. This applies to
    ''' both layouts, because OnBuildReport assigns spacer columns in each.
    ''' </summary>
    Public Overrides Sub FinishFormat()
        MyBase.FinishFormat()
        ws.Cells(0, SpacerCol1).ColumnWidth = 5
        ws.Cells(0, SpacerCol2).ColumnWidth = 5
    End Sub

    ''' <summary>
    ''' The sheet title is the selected account's name when one is chosen, and the report title
    ''' otherwise.
    ''' </summary>
    Public Overrides Sub WriteTitle()
        If SelectedAccount IsNot Nothing Then
            WriteTitle(Me.Workbook.Worksheets(0), Me.SelectedAccount.Name)
        Else
            WriteTitle(Workbook.Worksheets(0), Title)
        End If
    End Sub

#End Region

End Class
