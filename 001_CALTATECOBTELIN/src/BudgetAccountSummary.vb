' Builds a spreadsheet comparing budgeted and actual amounts for expense accounts, over a date
' range that starts at the budget start and ends either today or at the budget end.
' OnInitParameters fixes the range, Calculate runs the budget and account-total calculations, and
' OnBuildReport sets up four columns and hands a RowWriter four callbacks. The writer starts from
' a root "Accounts" item and asks OnGetChildren for the expense tree. It then calls OnLabel,
' OnDetail and OnTotal to write the rows, and each callback returns how many rows it used. The ws
' and column-index fields are set in OnBuildReport and read by every callback.
Imports SpreadsheetGear
Imports SpreadsheetGear.Drawing
Imports System.Drawing

Public Class BudgetAccountSummary
    Inherits Report

    Private ws As IWorksheet

    Public Property Budget() As Budget

    Public Sub New(ByVal Budget As Budget)
        ' Model is read from the budget, so the constructor needs a non-null Budget.
        Me.Budget = Budget
        Me._Model = Budget.Model
    End Sub

    Public Overrides Sub OnInitParameters()
        Title = "Budget to Actual Summary"
        ' The range ends today only while today is strictly after BudgetStart and on or before
        ' BudgetEnd. On the start day, before it, or after the end, the range covers the whole
        ' budget period, so a finished budget reports its full period and a running one reports to
        ' date.
        If Date.Today > Budget.BudgetStart AndAlso Date.Today <= Budget.BudgetEnd Then
            _EndDate = Date.Today
        Else
            _EndDate = Budget.BudgetEnd
        End If
        Me.DateRange = New DateRange(Budget.BudgetStart, _EndDate)

    End Sub
    ''' <summary>
    ''' The report runs on an explicit date range rather than a budget year; OnInitParameters
    ''' supplies the default range.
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

#Region "Overrides"
    Private NameCol As Integer
    Private BudgetAmountCol As Integer
    Private ActualAmountCol As Integer
    Private VarianceCol As Integer

    Public Overrides Sub OnBuildReport()
        ' ws must be set here before the writer runs, because every callback writes through it.
        ws = Workbook.Worksheets(0)
        HeaderCols = 1
        DataCols = 3

        ' One header column holds the names, followed by three adjacent data columns in this
        ' order: budget, actual, remaining balance.
        NameCol = FirstHeaderCol
        BudgetAmountCol = FirstDataCol
        ActualAmountCol = BudgetAmountCol + 1
        VarianceCol = BudgetAmountCol + 2

        ' The currency style is applied to whole columns, so it covers detail rows; total rows
        ' also set the number format on each cell.
        SetStyle(ws.Range(0, BudgetAmountCol).EntireColumn, "currency")
        SetStyle(ws.Range(0, ActualAmountCol).EntireColumn, "currency")
        SetStyle(ws.Range(0, VarianceCol).EntireColumn, "currency")

        r = FirstDataRow
        Dim writer As New RowWriter
        writer.ChildItemsHandler = AddressOf OnGetChildren
        writer.LabelHandler = AddressOf OnLabel
        writer.DetailHandler = AddressOf OnDetail
        writer.TotalHandler = AddressOf OnTotal
        ' Write returns the number of rows it used starting at r, so r moves past them and that
        ' position becomes LastDataRow.
        r += writer.Write(New CellInfo("Accounts", "Account"), r, 0)
        LastDataRow = r
    End Sub


    ''' <summary>
    ''' Builds the tree the RowWriter walks. Only accounts of the Expense class become top-level
    ''' rows, and accounts without children return an empty list.
    ''' </summary>
    Public Overridable Function OnGetChildren(ByVal Item As CellInfo) As List(Of CellInfo)
        Dim list As New List(Of CellInfo)

        Dim Key As String = Item.ValueType
        Select Case Key

            ' Only Expense-class accounts are taken from the model and tagged "TopAccount";
            ' accounts of other classes never appear.
            Case "Accounts"
                For Each a As Account In Budget.Model.Accounts
                    If a.AccountClass = AccountClassEnum.Expense Then
                        list.Add(New CellInfo("TopAccount", a))
                    End If
                Next
            Case "TopAccount"
                Dim a As Account = Item.Value
                If a.HasChildren Then
                    For Each child As Account In a.Accounts
                        list.Add(New CellInfo("Account", child))
                    Next
                End If
            ' Every descendant below the second level is tagged "Account", so depth is unlimited
            ' and all levels share the same label, detail and total handling.
            Case "Account"
                Dim taccount As Account = CType(Item.Value, Account)
                If taccount.HasChildren Then
                    For Each account As Account In taccount.Accounts
                        list.Add(New CellInfo("Account", account))
                    Next
                End If
        End Select
        Return list
    End Function

    Public Overridable Function OnLabel(ByVal Item As CellInfo, ByVal Row As Integer, ByVal Level As Integer) As Integer
        Dim Key As String = Item.ValueType
        Select Case Key
            ' The root label is the column header row and writes nothing in the name column.
            Case "Accounts"
                ws.Cells(Row, BudgetAmountCol).Value = "Budgeted Amount"
                ws.Cells(Row, BudgetAmountCol).HorizontalAlignment = HAlign.right
                ws.Cells(Row, BudgetAmountCol).Font.Bold = True

                ws.Cells(Row, ActualAmountCol).Value = "Actual Amount"
                ws.Cells(Row, ActualAmountCol).HorizontalAlignment = HAlign.right
                ws.Cells(Row, ActualAmountCol).Font.Bold = True

                ws.Cells(Row, VarianceCol).Value = "Remaining Balance"
                ws.Cells(Row, VarianceCol).HorizontalAlignment = HAlign.right
                ws.Cells(Row, VarianceCol).Font.Bold = True

                Return 1

            ' A top account leaves a blank spacer row above its bold name. Called with Row 10, it
            ' writes the name on row 11 and returns 2.
            Case "TopAccount"
                Row += 1
                Dim account As Account = CType(Item.Value, Account)
                ws.Cells(Row, NameCol).Value = Indent(account.NameWithNumber, Level)
                ws.Cells(Row, NameCol).Font.Bold = True

                Return 2

            Case "Account"
                Dim account As Account = CType(Item.Value, Account)
                ws.Cells(Row, NameCol).Value = Indent(account.NameWithNumber, Level)
                Return 1
        End Select
        ' Unknown item types write nothing and use no rows.
        Return 0
    End Function

    Public Overridable Function OnDetail(ByVal Item As CellInfo, ByVal Row As Integer, ByVal Level As Integer, ByVal IsOther As Boolean) As Integer
        Dim Key As String = Item.ValueType
        Select Case Key
            Case "Account"
                Dim account As Account = CType(Item.Value, Account)
                ' The budget figure is looked up by Budget.DateKey, while the actual figure uses
                ' the report's DateRange.
                Dim BudgetAmount As Double = account.GetAmount(Budget.DateKey)
                Dim ActualAmount As Double = Services.Data.AccountAmount(DateRange, account.id)

                ' Other rows are labelled "Other " plus the plain name and are skipped, using no
                ' row, when both amounts are zero. Normal rows always print, even when zero.
                If IsOther Then
                    If BudgetAmount = 0 AndAlso ActualAmount = 0 Then Return 0
                    ws.Cells(Row, NameCol).Value = Indent("Other " & account.Name, Level)
                Else
                    ws.Cells(Row, NameCol).Value = Indent(account.NameWithNumber, Level)
                End If

                ws.Cells(Row, BudgetAmountCol).Value = BudgetAmount
                ws.Cells(Row, ActualAmountCol).Value = ActualAmount
                ' Remaining balance is a live formula that fDiff builds from this row's budget and
                ' actual cells, so it follows any edit to either cell.
                ws.Cells(Row, VarianceCol).Formula = fDiff(Row, BudgetAmountCol, Row, ActualAmountCol)
                Return 1
            Case "TopAccount"
                Dim account As Account = CType(Item.Value, Account)
                Dim BudgetAmount As Double = account.GetAmount(Budget.DateKey)
                Dim ActualAmount As Double = Services.Data.AccountAmount(DateRange, account.id)

                If IsOther Then
                    If BudgetAmount = 0 AndAlso ActualAmount = 0 Then Return 0
                    ws.Cells(Row, NameCol).Value = Indent("Other " & account.Name, Level)
                Else
                    ws.Cells(Row, NameCol).Value = Indent(account.NameWithNumber, Level)
                End If

                ws.Cells(Row, BudgetAmountCol).Value = BudgetAmount
                ws.Cells(Row, ActualAmountCol).Value = ActualAmount
                ws.Cells(Row, VarianceCol).Formula = fDiff(Row, BudgetAmountCol, Row, ActualAmountCol)
                Return 1
        End Select
        Return 0
    End Function

    Public Overridable Function OnTotal(ByVal Item As CellInfo, ByVal Row As Integer, ByVal Level As Integer, ByVal Refs As List(Of Integer)) As Object
        ' srow sits one row above the incoming row, so the return value counts the rows used: 1
        ' normally, 2 at level 0. For example, at Row 40 and level 0 the grand total goes on row
        ' 41, row 40 stays blank, and 2 is returned.
        Dim srow As Integer = Row - 1

        Dim sb As New System.Text.StringBuilder
        sb.Append("Total ")

        Dim Key As String = Item.ValueType
        Select Case Key
            Case "Accounts"
                sb.Append("Expenses")
            Case "Account", "TopAccount"
                Dim account As Account = CType(Item.Value, Account)
                sb.Append(account.NameWithNumber)
                Dim name As String = "TOTAL:ACCOUNT:" & account.id
            ' Other item types get no total row and report zero rows.
            Case Else
                Return 0
        End Select

        ' Level 0 is the level the root is written at, so only "Total Expenses" gets the gap row,
        ' the fully bold row and the double underline. Lower totals get a single line above, and
        ' are bold only for top accounts.
        If Level = 0 Then
            Row += 1
            ws.Cells(Row, BudgetAmountCol).Borders(BordersIndex.EdgeBottom).LineStyle = LineStyle.Double
            ws.Cells(Row, ActualAmountCol).Borders(BordersIndex.EdgeBottom).LineStyle = LineStyle.Double
            ws.Cells(Row, VarianceCol).Borders(BordersIndex.EdgeBottom).LineStyle = LineStyle.Double

            ws.Cells(Row, FirstCol, Row, LastCol).Font.Bold = True

        Else
            If Item.ValueType = "TopAccount" Then ws.Cells(Row, FirstCol, Row, LastCol).Font.Bold = True
            ws.Cells(Row, BudgetAmountCol).Borders(BordersIndex.EdgeTop).LineStyle = LineStyle.Continous
            ws.Cells(Row, ActualAmountCol).Borders(BordersIndex.EdgeTop).LineStyle = LineStyle.Continous
            ws.Cells(Row, VarianceCol).Borders(BordersIndex.EdgeTop).LineStyle = LineStyle.Continous

        End If

        ws.Cells(Row, NameCol).Value = Indent(sb.ToString, Level)

        ' Each total sums the Refs rows of its own column. The remaining-balance total therefore
        ' adds up the child balances rather than subtracting total actual from total budget.
        ws.Cells(Row, BudgetAmountCol).Formula = fSum(Refs, BudgetAmountCol)
        ws.Cells(Row, BudgetAmountCol).NumberFormat = FormatStrings.Currency

        ws.Cells(Row, ActualAmountCol).Formula = fSum(Refs, ActualAmountCol)
        ws.Cells(Row, ActualAmountCol).NumberFormat = FormatStrings.Currency

        ws.Cells(Row, VarianceCol).Formula = fSum(Refs, VarianceCol)
        ws.Cells(Row, VarianceCol).NumberFormat = FormatStrings.Currency

        Return Row - srow

    End Function
#End Region

    Public Overrides Sub SetPageOrientation()
        Me.WorkSheet.PageSetup.Orientation = SpreadsheetGear.PageOrientation.Landscape
    End Sub


    Public Overrides Function Calculate() As Boolean
        Budget.CalculateAll(Nothing) ' this will calculate my employee costs
        ' Account totals are calculated for DateRange, the same range OnDetail passes when reading
        ' actual amounts.
        Services.Model.CalculateAccountTotals(DateRange)
        Return True
    End Function

End Class
