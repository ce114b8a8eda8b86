''' <summary>
''' Produces a worksheet of labor cost by employee, listing each employee's budget entries under
''' that employee with a subtotal per employee and a grand total. Calculate loads every employee row
''' and prepares one parameterized entry query. OnBuildReport then gives a root "Employees" item to
''' a RowWriter, whose handlers in this class supply children, labels, detail rows and totals.
''' OnGetChildren expands two levels, from employees to entries. On the way down it works out each
''' employee's effective hourly rate and copies it into that employee's entry rows, so OnDetail can
''' price hours from the entry row alone. The worksheet, column indexes and current row are fields
''' shared by all handlers.
''' </summary>
Public Class BudgetLaborDistribution
    Inherits Report

    Private _Budget As Budget
    ''' <summary>
    ''' Assigned in OnBuildReport, so the handlers and FinishFormat must only run after it.
    ''' </summary>
    Private ws As SpreadsheetGear.IWorksheet
    ''' <summary>
    ''' Column indexes are set in OnBuildReport as consecutive offsets from FirstHeaderCol.
    ''' </summary>
    Private NameCol As Integer
    Private AccountCol As Integer
    Private JobCol As Integer
    Private HoursCol As Integer
    Private AmountCol As Integer
    ''' <summary>
    ''' Filled by Calculate, with an in-memory HourlyRate column that OnGetChildren fills for each
    ''' employee.
    ''' </summary>
    Private EmployeeTable As DataTable
    ''' <summary>
    ''' Prepared once in Calculate and reused for every employee by changing only its EmployeeId
    ''' parameter.
    ''' </summary>
    Private EmployeeQuery As SQLite.SQLiteCommand

    Property Budget() As Budget
        Get
            Return _Budget
        End Get
        Set(ByVal value As Budget)
            _Budget = value
        End Set
    End Property

    Public Sub New(ByVal Budget As Budget)
        Me.Budget = Budget
    End Sub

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

    ''' <summary>
    ''' Must run before the tree is expanded, because OnGetChildren reads EmployeeTable and
    ''' GetEmployeeEntries runs EmployeeQuery. Both are created only here.
    ''' </summary>
    Public Overrides Function Calculate() As Boolean
        EmployeeTable = DBUtil.GetTable(Budget.Connection, "select * from Employees;")
        EmployeeTable.Columns.Add("HourlyRate", GetType(Decimal))

        Dim sql As New System.Text.StringBuilder()
        ' Jobs is outer-joined, so an entry with no job still appears and IfNull gives it an empty
        ' job name. Accounts is inner-joined, so an entry whose AccountId has no Accounts row is
        ' dropped.
        sql.Append("select a.Name, IfNull(j.Name,'') as 'Job', t.AccountId, t.Quantity, t.Rate, t.Unit ")
        sql.Append("    from Entries t ")
        sql.Append("        inner join Accounts a on t.AccountId = a.AccountId ")
        sql.Append("        left outer join Jobs j on t.JobId = j.JobId")
        sql.Append("   where EmployeeId=@EmployeeId order by a.Name;")

        EmployeeQuery = New SQLite.SQLiteCommand(sql.ToString, Budget.Connection)
        EmployeeQuery.Parameters.Add("EmployeeId", DbType.String)
        ' Preparing once lets GetEmployeeEntries rerun the same statement for each employee with a
        ' new parameter value.
        EmployeeQuery.Prepare()
        Return True
    End Function

    ''' <summary>
    ''' Each call fills a fresh DataTable, so one employee's rows, and the HourlyRate column added
    ''' to them, never mix with another's.
    ''' </summary>
    Private Function GetEmployeeEntries(ByVal EmployeeId As String) As DataTable

        Dim DT As New DataTable()
        EmployeeQuery.Parameters("EmployeeId").Value = EmployeeId
        Using DA As New SQLite.SQLiteDataAdapter(EmployeeQuery)
            DA.Fill(DT)
        End Using
        Return DT
    End Function

    Public Overrides Sub OnBuildReport()
        ws = Workbook.Worksheets(0)

        HeaderCols = 1

        DataCols = 3

        ' Example: with FirstHeaderCol 0, the name is in column 0, account 1, job 2, hours 3 and
        ' amount 4.
        NameCol = FirstHeaderCol
        AccountCol = NameCol + 1
        JobCol = NameCol + 2
        HoursCol = NameCol + 3
        AmountCol = NameCol + 4
        r = FirstHeaderRow
        Dim RW As New RowWriter()
        RW.ChildItemsHandler = AddressOf OnGetChildren
        RW.LabelHandler = AddressOf OnLabel
        RW.DetailHandler = AddressOf OnDetail
        RW.TotalHandler = AddressOf OnTotal

        ' r starts at FirstHeaderRow and is moved past the whole tree by adding the count that
        ' Write returns.
        r += RW.Write(New CellInfo("Employees", "Employee"), r, 0)

        LastDataRow = r
    End Sub

    Public Overrides Sub OnInitParameters()
        _Model = Budget.Model
        _Title = "Labor and Benefits by Employee"
        SubTitle = Budget.Name
    End Sub

    Public Overrides Sub FinishFormat()
        MyBase.FinishFormat()
        ' The name column is narrowed to 2, so the indented labels written there spill across into
        ' the following columns. Amount is autofit here because its values exist only after the
        ' build.
        ws.Cells(0, NameCol).EntireColumn.ColumnWidth = 2
        ws.Cells(0, AmountCol).EntireColumn.AutoFit()
    End Sub

    ''' <summary>
    ''' Returns one "Employee" item per row of EmployeeTable for the root, and one "Entry" item per
    ''' entry row for an employee. Any other item type gets an empty list.
    ''' </summary>
    Public Overridable Function OnGetChildren(ByVal Item As CellInfo) As List(Of CellInfo)
        Dim l As New List(Of CellInfo)

        Select Case Item.ValueType
            Case "Employees"
                For Each row In EmployeeTable.Rows
                    ' A missing BasePay or Hourly value is passed as 0. The rate is stored back in
                    ' the employee row so the "Employee" branch can read it later.
                    row("HourlyRate") = Budget.GetEffectiveHourlyRate(DBUtil.GetRowValue(row, "EmployeeId", ""), DBUtil.GetRowValue(row, "BasePay", CDec(0)), DBUtil.GetRowValue(row, "Hourly", 0))
                    l.Add(New CellInfo("Employee", row))
                Next
            Case "Employee"
                Dim dt As DataTable = GetEmployeeEntries(CType(Item.Value, DataRow)("EmployeeId"))
                Dim HourlyRate = DBUtil.GetRowValue(Of Decimal)(Item.Value, "HourlyRate", 0)
                ' The entry table comes without a rate, so the employee's rate is copied into each
                ' entry row for OnDetail.
                dt.Columns.Add("HourlyRate", GetType(Decimal))
                For Each row In dt.Rows
                    row("HourlyRate") = HourlyRate
                    l.Add(New CellInfo("Entry", row))
                Next
        End Select
        Return l
    End Function

    ''' <summary>
    ''' Writes the label one row below the row passed in, leaving that row blank. It returns 2,
    ''' covering the blank row and the label row.
    ''' </summary>
    Public Overridable Function OnLabel(ByVal Item As CellInfo, ByVal Row As Integer, ByVal Level As Integer) As Integer
        Select Case Item.ValueType
            Case "Employees"
                Row += 1
                ws.Cells(Row, NameCol).Value = Indent(Item.Value, Level)
                ws.Cells(Row, HoursCol).Value = "Hours"
                ws.Cells(Row, HoursCol).HorizontalAlignment = SpreadsheetGear.HAlign.Right
                ws.Cells(Row, AmountCol).Value = "Amount"
                ws.Cells(Row, AmountCol).HorizontalAlignment = SpreadsheetGear.HAlign.Right
                ws.Cells(Row, NameCol, Row, AmountCol).Font.Bold = True
                Return 2

            Case "Employee"
                Row += 1
                ws.Cells(Row, NameCol).Value = Indent(DBUtil.GetRowValue(Of String)(Item.Value, "Name", ""), Level)
                ws.Cells(Row, NameCol, Row, AmountCol).Font.Bold = True
                Return 2
        End Select
    End Function


    ''' <summary>
    ''' Writes one entry into the account, job, hours and amount columns and returns 1. It returns 0
    ''' and writes nothing when the entry has no AccountId or the model has no such account.
    ''' </summary>
    Public Overridable Function OnDetail(ByVal Item As CellInfo, ByVal Row As Integer, ByVal Level As Integer, ByVal IsOther As Boolean) As Integer
        Select Case Item.ValueType
            Case "Entry"
                Dim EntryRow As DataRow = Item.Value
                Dim AccountId = DBUtil.GetRowValue(Of String)(EntryRow, "AccountId", "")
                Dim Job = DBUtil.GetRowValue(Of String)(EntryRow, "Job", "")
                Dim Unit = DBUtil.GetRowValue(Of Integer)(EntryRow, "Unit", 0)
                If String.IsNullOrEmpty(AccountId) Then Return 0
                Dim Account = Model.Accounts.Find(AccountId)
                If Account Is Nothing Then Return 0
                ws.Cells(Row, AccountCol).Value = Account.Name
                ws.Cells(Row, JobCol).Value = Job
                ' Hours entries are priced at the employee's rate, for example 40 hours at 25.00
                ' gives 1000.00. Other units use the entry's own Rate with the hours cell blank,
                ' for example 3 at 150 gives 450 with no hours.
                If Unit = BudgetUnitEnum.Hours Then
                    ws.Cells(Row, HoursCol).Value = DBUtil.GetRowValue(Of Decimal)(EntryRow, "Quantity", 0)
                    ws.Cells(Row, AmountCol).Value = DBUtil.GetRowValue(Of Decimal)(EntryRow, "Quantity", 0) * DBUtil.GetRowValue(Of Decimal)(EntryRow, "HourlyRate", 0)
                Else
                    ws.Cells(Row, HoursCol).Value = ""
                    ws.Cells(Row, AmountCol).Value = DBUtil.GetRowValue(Of Decimal)(EntryRow, "Quantity", 0) * DBUtil.GetRowValue(Of Decimal)(EntryRow, "Rate", 0)
                End If
                ws.Cells(Row, AmountCol).NumberFormat = FormatStrings.Currency

                Return 1
        End Select
    End Function

    ''' <summary>
    ''' Labels the total row and puts SUM formulas over the rows in Refs in the hours and amount
    ''' columns.
    ''' </summary>
    Public Overridable Function OnTotal(ByVal Item As CellInfo, ByVal Row As Integer, ByVal Level As Integer, ByVal Refs As List(Of Integer)) As Object
        ' Start is one row above Row, so the result is always 1: with Row 20, Start is 19 and 20 −
        ' 19 = 1.
        Dim Start As Integer = Row - 1
        Dim sb As New System.Text.StringBuilder()
        sb.Append("Total ")

        Select Case Item.ValueType
            Case "Employees"
                sb.Append("Employee Labor")
            Case "Employee"
                Dim Name = DBUtil.GetRowValue(Of String)(Item.Value, "Name", "")
                sb.Append(Name)
                Dim ID = "TOTAL:" & Name
        End Select

        ws.Cells(Row, NameCol, Row, AmountCol).Font.Bold = True
        ' Level 0 is the grand total over all employees and gets a double bottom border. Nested
        ' employee totals get a single top border instead.
        If Level = 0 Then
            ws.Cells(Row, HoursCol).Borders(SpreadsheetGear.BordersIndex.EdgeBottom).LineStyle = SpreadsheetGear.LineStyle.Double
            ws.Cells(Row, AmountCol).Borders(SpreadsheetGear.BordersIndex.EdgeBottom).LineStyle = SpreadsheetGear.LineStyle.Double
        Else
            ws.Cells(Row, HoursCol).Borders(SpreadsheetGear.BordersIndex.EdgeTop).LineStyle = SpreadsheetGear.LineStyle.Continuous
            ws.Cells(Row, AmountCol).Borders(SpreadsheetGear.BordersIndex.EdgeTop).LineStyle = SpreadsheetGear.LineStyle.Continuous
        End If
        ws.Cells(Row, NameCol).Value = Indent(sb.ToString, Level)
        ws.Cells(Row, HoursCol).Formula = fSum(Refs, HoursCol)
        ws.Cells(Row, AmountCol).Formula = fSum(Refs, AmountCol)
        ws.Cells(Row, AmountCol).NumberFormat = FormatStrings.Currency
        Return Row - Start
    End Function

    ''' <summary>
    ''' Stays Nothing until the first AddRef, which is why the lookups below check for Nothing
    ''' first.
    ''' </summary>
    Dim CellRefs As Dictionary(Of String, String)

    ''' <summary>
    ''' Stores the cell address under Name. A name that is already present is overwritten, not
    ''' duplicated.
    ''' </summary>
    Public Sub AddRef(ByVal Name As String, ByVal Row As Integer, ByVal Col As Integer)
        If CellRefs Is Nothing Then CellRefs = New Dictionary(Of String, String)
        If CellRefs.ContainsKey(Name) Then
            CellRefs(Name) = adr(Row, Col)
        Else
            CellRefs.Add(Name, adr(Row, Col))
        End If


    End Sub

    ''' <summary>
    ''' Returns the addresses of every name that begins with Pattern, in the dictionary's
    ''' enumeration order. The list is empty when nothing has been added.
    ''' </summary>
    Public Function GetRefs(ByVal Pattern As String) As List(Of String)
        Dim s As New List(Of String)
        If CellRefs IsNot Nothing Then
            For Each K In CellRefs.Keys
                If K.StartsWith(Pattern) Then
                    s.Add(CellRefs(K))
                End If
            Next
        End If

        Return s
    End Function

    ''' <summary>
    ''' Gives String.Empty when the name is unknown or no reference has been added yet.
    ''' </summary>
    Public Function GetRef(ByVal Name As String) As String
        If CellRefs IsNot Nothing AndAlso CellRefs.ContainsKey(Name) Then
            Return CellRefs(Name)
        End If
        Return String.Empty
    End Function
End Class
