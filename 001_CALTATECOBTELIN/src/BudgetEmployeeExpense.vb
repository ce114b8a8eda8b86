' Builds a spreadsheet report of each employee's labor, bonus, payroll tax and benefit amounts for
' one budget. Calculate runs the budget calculation into a DataSet and builds one quoted
' account-id list per reporting category. OnBuildReport then gives a RowWriter four handlers that
' walk a tree: Employees, then each Employee, then Gross Pay, Payroll Taxes and Benefits, then
' Labor and Bonus under Gross Pay, then the entry rows. OnGetChildren supplies each level's
' children, OnLabel writes headings, OnDetail writes entry rows, and OnTotal writes a total
' formula over the child rows. The handlers read ds and the account lists, so Calculate must have
' run before the report is built.
Imports SpreadsheetGear

Public Class BudgetEmployeeExpense
    Inherits Report

#Region "Private Members"

    Private _Budget As Budget
    Private ws As IWorksheet
    ''' <summary>
    ''' Column indexes are assigned in OnBuildReport as consecutive columns from FirstHeaderCol in
    ''' the order Name, Account, Job, Desc, Hours, Amount, which is not the order they are declared
    ''' in here.
    ''' </summary>
    Private NameCol, AccountCol, JobCol, HoursCol, AmountCol, DescCol As Integer
    Private ds As DataSet
    ''' <summary>
    ''' Each list has the form 'A1','B2' for use in a DataTable IN clause. It is an empty string
    ''' when no account has the flag, and OnGetChildren then leaves out the matching group.
    ''' </summary>
    Private LaborAccountList As String
    Private BonusAccountList As String
    Private TaxAccountList As String
    Private BenefitAccountList As String
    ''' <summary>
    ''' Maps a name to a cell address. AddRef creates it on first use, so the readers must handle
    ''' Nothing.
    ''' </summary>
    Private CellRefs As Dictionary(Of String, String)

#End Region

#Region "Public Properties"

    Public Property Budget() As Budget
        Get
            Return _Budget
        End Get
        Set(ByVal value As Budget)
            _Budget = value
        End Set
    End Property

#End Region

#Region "Constructors"

    Public Sub New(ByVal Budget As Budget)
        Me.Budget = Budget
    End Sub

#End Region

#Region "Overrides"

    ''' <summary>
    ''' The report's content comes only from the Budget passed in, so neither a budget year nor a
    ''' date range applies.
    ''' </summary>
    Public Overrides ReadOnly Property SupportsBudgetYear() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property SupportsDateRange() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides Function Calculate() As Boolean

        ds = New DataSet()
        ' CalculateAll fills ds. The later code reads its "Entries" and "Employees" tables.
        Budget.CalculateAll(ds)

        LaborAccountList = GetAccountIdList(Model.Accounts.FindAllFlag(ReportingCategoryFlags.Labor))
        BonusAccountList = GetAccountIdList(Model.Accounts.FindAllFlag(ReportingCategoryFlags.Bonus))
        TaxAccountList = GetAccountIdList(Model.Accounts.FindAllFlag(ReportingCategoryFlags.PayrollTax))
        BenefitAccountList = GetAccountIdList(Model.Accounts.FindAllFlag(ReportingCategoryFlags.Benefit))

        Return True

    End Function

    ''' <summary>
    ''' Joins the ids, each in single quotes, separated by commas; accounts with ids A1 and B2 give
    ''' 'A1','B2'. An empty list gives an empty string.
    ''' </summary>
    Private Function GetAccountIdList(ByVal Accounts As List(Of Account)) As String
        Dim Out As New Text.StringBuilder()
        For i As Integer = 0 To Accounts.Count - 1
            If i > 0 Then
                Out.Append(",")
            End If
            Out.AppendFormat("'{0}'", Accounts(i).id)
        Next
        Return Out.ToString()
    End Function

    Private Function GetEmployeeEntries(ByVal EmployeeId As String, ByVal AccountIds As String) As DataRow()
        ' Builds a filter such as EmployeeId='E7' and AccountId in ('A1','B2'). Callers only reach
        ' this through groups that OnGetChildren creates when the list is non-empty.
        Return ds.Tables("Entries").Select(String.Format("EmployeeId='{0}' and AccountId in ({1})", EmployeeId, AccountIds))
    End Function

    ''' <summary>
    ''' See <see cref="Report.OnBuildReport" /> spreadsheet 
    ''' </summary>
    ''' <remarks>To implement the <see cref="Report.OnBuildReport" /> method.</remarks>
    Public Overrides Sub OnBuildReport()

        'Define workesheet and Columns
        ws = Workbook.Worksheets(0)
        HeaderCols = 1
        DataCols = 3
        NameCol = FirstHeaderCol
        AccountCol = NameCol + 1
        JobCol = NameCol + 2
        DescCol = NameCol + 3
        HoursCol = NameCol + 4
        AmountCol = NameCol + 5
        ' r tracks the next free row while the report is written.
        r = FirstHeaderRow ' Defines the next content in the next available row on the spreadsheet


        Dim w As New RowWriter()
        w.ChildItemsHandler = AddressOf OnGetChildren
        w.LabelHandler = AddressOf OnLabel
        w.DetailHandler = AddressOf OnDetail
        w.TotalHandler = AddressOf OnTotal

        ' The root item's value "Employee" becomes the heading text in OnLabel. Write returns the
        ' number of rows used, so adding it keeps r on the next free row.
        r += w.Write(New CellInfo("Employees", "Employee"), r, 0)

        LastDataRow = r
    End Sub


    Public Overrides Sub OnInitParameters()
        ' Calculate and the detail handlers look up accounts and jobs through this Model, which is
        ' taken from the budget.
        _Model = Budget.Model
        _Title = "Labor and Benefits by Employee"
        SubTitle = Budget.Name
    End Sub

    Public Overrides Sub FinishFormat()
        MyBase.FinishFormat()
        ' The name column is kept narrow, so headings and total labels placed in it run over into
        ' the empty cells to their right.
        ws.Cells(0, NameCol).EntireColumn.ColumnWidth = 2.0
        ws.Cells(0, AmountCol).EntireColumn.AutoFit()
    End Sub

#End Region

#Region "Delegates"

    ''' <summary>
    '''  See <see cref="RowWriter.ChildItemsHandler" /> to implement <see cref="RowWriter" />
    ''' </summary>
    Public Overridable Function OnGetChildren(ByVal Item As CellInfo) As List(Of CellInfo)

        ' Entry item types match no case and get an empty list, which makes them leaves of the
        ' tree.
        Dim List As New List(Of CellInfo)

        Select Case Item.ValueType
            Case "Employees"
                Dim EmpRows As New List(Of DataRow)
                For Each EmpRow As DataRow In ds.Tables("Employees").Rows
                    ' A row with no Excluded value counts as included.
                    If DBUtil.GetRowValue(Of Boolean)(EmpRow, "Excluded", False) = False Then
                        EmpRows.Add(EmpRow)
                    End If
                Next
                ' Sorts employees by their Name column using EmployeeNameComparer.
                EmpRows.Sort(New EmpRowSorter())
                For Each Emp As DataRow In EmpRows
                    List.Add(New CellInfo("Employee", Emp))
                Next
            Case "Employee"
                ' Only the employee id is passed down. The Labor, Bonus, Payroll Taxes and
                ' Benefits cases hand it to GetEmployeeEntries.
                Dim EmpId As String = DBUtil.GetRowValue(Of String)(DirectCast(Item.Value, System.Data.DataRow), "EmployeeId", "")
                ' Gross Pay is always added, even when both the labor and bonus lists are empty.
                ' In that case it has no children.
                List.Add(New CellInfo("Gross Pay", EmpId))
                If Not String.IsNullOrEmpty(TaxAccountList) Then
                    List.Add(New CellInfo("Payroll Taxes", EmpId))
                End If
                If Not String.IsNullOrEmpty(BenefitAccountList) Then
                    List.Add(New CellInfo("Benefits", EmpId))
                End If
            Case "Gross Pay"
                If Not String.IsNullOrEmpty(LaborAccountList) Then
                    List.Add(New CellInfo("Labor", Item.Value))
                End If
                If Not String.IsNullOrEmpty(BonusAccountList) Then
                    List.Add(New CellInfo("Bonus", Item.Value))
                End If
            Case "Labor"
                For Each Row As DataRow In GetEmployeeEntries(CType(Item.Value, String), LaborAccountList)
                    List.Add(New CellInfo("LaborEntry", Row))
                Next
            Case "Bonus"
                For Each Row As DataRow In GetEmployeeEntries(CType(Item.Value, String), BonusAccountList)
                    List.Add(New CellInfo("BonusEntry", Row))
                Next
            Case "Payroll Taxes"
                For Each Row As DataRow In GetEmployeeEntries(CType(Item.Value, String), TaxAccountList)
                    List.Add(New CellInfo("TaxEntry", Row))
                Next
            Case "Benefits"
                For Each Row As DataRow In GetEmployeeEntries(CType(Item.Value, String), BenefitAccountList)
                    List.Add(New CellInfo("BenefitEntry", Row))
                Next


        End Select

        Return List
    End Function

    ''' <summary>
    ''' See <see cref="RowWriter.LabelHandler" /> to implement <see cref="RowWriter" />
    ''' </summary>
    Public Overridable Function OnLabel(ByVal Item As CellInfo, ByVal Row As Integer, ByVal Level As Integer) As Integer
        ' The return value is the number of rows used. For Employees and Employee, one row is
        ' skipped before the label is written, so a call at row 5 writes at row 6 and returns 2,
        ' and the next content starts at row 7. Any other type writes at Row itself and returns 1.
        Dim offset As Integer
        Select Case Item.ValueType
            Case "Employees"
                Row += 1
                ' The text shown is the CellInfo value, which is "Employee" for the root that
                ' OnBuildReport creates.
                ws.Cells(Row, NameCol).Value = Indent(CType(Item.Value, String), Level)
                ws.Cells(Row, HoursCol).Value = "Hours"
                ws.Cells(Row, HoursCol).HorizontalAlignment = HAlign.Right
                ws.Cells(Row, AmountCol).Value = "Amount"
                ws.Cells(Row, AmountCol).HorizontalAlignment = HAlign.Right
                ws.Cells(Row, NameCol, Row, AmountCol).Font.Bold = True
                offset = 2
            Case "Employee"
                Row += 1
                ' The employee name goes in the name column and the job title in the job column,
                ' on the same bold row.
                ws.Cells(Row, NameCol).Value = Indent(DBUtil.GetRowValue(Of String)(DirectCast(Item.Value, DataRow), "Name", ""), Level)
                ws.Cells(Row, JobCol).Value = DBUtil.GetRowValue(Of String)(DirectCast(Item.Value, DataRow), "Title", "")
                ws.Cells(Row, NameCol, Row, AmountCol).Font.Bold = True
                offset = 2
            Case Else
                ws.Cells(Row, NameCol).Value = Indent(Item.ValueType, Level)
                offset = 1
        End Select
        Return offset
    End Function

    ''' <summary>
    '''  See <see cref="RowWriter.DetailHandler" /> to implement <see cref="RowWriter" />
    ''' </summary>
    Public Overridable Function OnDetail(ByVal Item As CellInfo, ByVal Row As Integer, ByVal Level As Integer, ByVal IsOther As Boolean) As Integer
        ' Each known entry type writes exactly one row and returns 1. Other types write nothing
        ' and return 0.
        Dim offset As Integer
        Select Case Item.ValueType
            Case "LaborEntry"
                Dim EntryRow As DataRow = CType(Item.Value, DataRow)
                Dim id As String = DBUtil.GetRowValue(Of String)(EntryRow, "AccountId", "")
                Dim acct As Account = Model.Accounts.Find(id)
                Dim jobId As String = DBUtil.GetRowValue(Of String)(EntryRow, "JobId", "")

                Dim jobItem As Job
                Dim JobName As String = ""
                ' A blank JobId, or an id that Model.Jobs cannot find, leaves the job column
                ' empty.
                If Not String.IsNullOrEmpty(jobId) Then
                    jobItem = Model.Jobs.Find(jobId)
                    If jobItem IsNot Nothing Then JobName = jobItem.Name
                End If

                ws.Cells(Row, AccountCol).Value = Indent(acct.Name, Level)
                ws.Cells(Row, JobCol).Value = JobName
                ws.Cells(Row, DescCol).Value = DBUtil.GetRowValue(Of String)(EntryRow, "Description", "")
                ' Labor entries put their quantity in the Hours column, and that column is what
                ' the Labor total sums.
                ws.Cells(Row, HoursCol).Value = DBUtil.GetRowValue(Of Decimal)(EntryRow, "Quantity", 0)
                ws.Cells(Row, AmountCol).Value = DBUtil.GetRowValue(Of Decimal)(EntryRow, "Amount", 0D)
                ws.Cells(Row, AmountCol).NumberFormat = FormatStrings.Currency
                offset = 1
            Case "BonusEntry"
                Dim EntryRow As DataRow = CType(Item.Value, DataRow)
                Dim id As String = DBUtil.GetRowValue(Of String)(EntryRow, "AccountId", "")
                Dim acct As Account = Model.Accounts.Find(id)
                ws.Cells(Row, AccountCol).Value = Indent(acct.Name, Level)
                ws.Cells(Row, AmountCol).Value = DBUtil.GetRowValue(Of Decimal)(EntryRow, "Amount", 0D)
                ws.Cells(Row, AmountCol).NumberFormat = FormatStrings.Currency
                offset = 1
            Case "TaxEntry"
                Dim EntryRow As DataRow = CType(Item.Value, DataRow)
                Dim id As String = DBUtil.GetRowValue(Of String)(EntryRow, "AccountId", "")
                Dim descr As String = DBUtil.GetRowValue(Of String)(EntryRow, "Description", "")
                Dim acct As Account = Model.Accounts.Find(id)
                ws.Cells(Row, AccountCol).Value = Indent(acct.Name, Level)
                ws.Cells(Row, JobCol).Value = descr
                ' Tax rows put the Description in the job column and the Rate in the Hours column,
                ' formatted as a percentage instead of hours.
                ws.Cells(Row, HoursCol).Value = DBUtil.GetRowValue(Of Decimal)(EntryRow, "Rate", 0D)
                ws.Cells(Row, HoursCol).NumberFormat = FormatStrings.Percentage
                ws.Cells(Row, AmountCol).Value = DBUtil.GetRowValue(Of Decimal)(EntryRow, "Amount", 0D)
                ws.Cells(Row, AmountCol).NumberFormat = FormatStrings.Currency
                offset = 1
            Case "BenefitEntry"
                Dim EntryRow As DataRow = CType(Item.Value, DataRow)
                Dim id As String = DBUtil.GetRowValue(Of String)(EntryRow, "AccountId", "")
                Dim acct As Account = Model.Accounts.Find(id)
                ws.Cells(Row, AccountCol).Value = Indent(acct.Name, Level)
                ws.Cells(Row, AmountCol).Value = DBUtil.GetRowValue(Of Decimal)(EntryRow, "Amount", 0D)
                ws.Cells(Row, AmountCol).NumberFormat = FormatStrings.Currency
                offset = 1
            Case Else
                offset = 0
        End Select
        Return offset
    End Function

    ''' <summary>
    ''' See <see cref="RowWriter.TotalHandler" /> to implement <see cref="RowWriter" />
    ''' </summary>
    Public Overridable Function OnTotal(ByVal Item As CellInfo, ByVal Row As Integer, ByVal Level As Integer, ByVal Refs As List(Of Integer)) As Object
        ' Because DetailRow is Row - 1, the return value Row - DetailRow is always 1, so each
        ' total takes one row.
        Dim DetailRow As Integer = Row - 1
        Dim Litteral As New System.Text.StringBuilder()
        Litteral.Append("Total ")

        Select Case Item.ValueType
            Case "Employees"
                Litteral.Append("Employee Expense")
            Case "Employee"
                Dim Name As String = DBUtil.GetRowValue(Of String)(DirectCast(Item.Value, DataRow), "Name", "")
                Litteral.Append(Name)
            Case "Labor"
                Litteral.Append(Item.ValueType)
                ' Only the Labor group totals the Hours column. In other groups that column holds
                ' rates or nothing.
                ws.Cells(Row, HoursCol).Formula = fSum(Refs, HoursCol)
            Case Else
                Litteral.Append(Item.ValueType)
        End Select

        ' Level 0 is the grand total and level 1 is each employee's total, and both are bold. The
        ' grand total gets a double bottom border, while deeper totals get a single top border
        ' over the figures.
        If Level < 2 Then ws.Cells(Row, NameCol, Row, AmountCol).Font.Bold = True
        If Level = 0 Then
            ws.Cells(Row, HoursCol).Borders(BordersIndex.EdgeBottom).LineStyle = LineStyle.Double
            ws.Cells(Row, AmountCol).Borders(BordersIndex.EdgeBottom).LineStyle = LineStyle.Double
        Else
            ws.Cells(Row, HoursCol).Borders(BordersIndex.EdgeTop).LineStyle = LineStyle.Continuous
            ws.Cells(Row, AmountCol).Borders(BordersIndex.EdgeTop).LineStyle = LineStyle.Continuous
        End If
        ws.Cells(Row, NameCol).Value = Indent(Litteral.ToString(), Level)
        ' Refs holds the rows that RowWriter reports for this item's children, and fSum turns them
        ' into the formula for the column.
        ws.Cells(Row, AmountCol).Formula = fSum(Refs, AmountCol)
        ws.Cells(Row, AmountCol).NumberFormat = FormatStrings.Currency

        Return Row - DetailRow
    End Function

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Stores the address of (Row, Col) under Name. A later call with the same name replaces the
    ''' earlier address.
    ''' </summary>
    Public Sub AddRef(ByVal Name As String, ByVal Row As Integer, ByVal Col As Integer)
        If CellRefs Is Nothing Then CellRefs = New Dictionary(Of String, String)
        If CellRefs.ContainsKey(Name) Then
            CellRefs.Item(Name) = adr(Row, Col)
        Else
            CellRefs.Add(Name, adr(Row, Col))
        End If
    End Sub

    ''' <summary>
    ''' Returns the addresses of all keys that start with Pattern, in dictionary order. For keys
    ''' Tax1, Tax2 and Bonus, the pattern "Tax" returns two addresses. If nothing was recorded, the
    ''' list is empty.
    ''' </summary>
    Public Function GetRefs(ByVal Pattern As String) As List(Of String)
        Dim Out As New List(Of String)
        If CellRefs IsNot Nothing Then
            For Each Key As String In CellRefs.Keys
                If Key.StartsWith(Pattern) Then Out.Add(CellRefs(Key))
            Next
        End If
        Return Out
    End Function

    ''' <summary>
    ''' Returns an empty string both when nothing was recorded and when the name is unknown.
    ''' </summary>
    Public Function GetRef(ByVal Name As String) As String
        If CellRefs Is Nothing Then Return String.Empty
        If CellRefs.ContainsKey(Name) = False Then Return String.Empty
        Return CellRefs.Item(Name)
    End Function

#End Region

#Region "Comparer"

    ''' <summary>
    ''' Orders employee rows by Name using EmployeeNameComparer. A row without a name compares as an
    ''' empty string.
    ''' </summary>
    Private Class EmpRowSorter
        Implements IComparer(Of DataRow)
        Private _Comparer As New EmployeeNameComparer
        Public Function Compare(ByVal x As System.Data.DataRow, ByVal y As System.Data.DataRow) As Integer Implements System.Collections.Generic.IComparer(Of System.Data.DataRow).Compare
            Dim xName As String = DBUtil.GetRowValue(Of String)(x, "Name", "")
            Dim yName As String = DBUtil.GetRowValue(Of String)(y, "Name", "")
            Return _Comparer.Compare(xName, yName)
        End Function
    End Class

#End Region

End Class
