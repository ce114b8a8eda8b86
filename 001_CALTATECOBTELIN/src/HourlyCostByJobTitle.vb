' Builds a worksheet of hourly billing rates for each job title and labor account in a budget.
' Calculate runs the budget into a DataSet, finds the labor accounts and the overhead pools each
' one feeds directly, and sets each title's base rate to its employees' hours-weighted hourly
' rate. OnBuildReport writes a header with each overhead pool's actual rate, then one row per
' title and account, with formulas that apply each pool's rate and a summed extended rate.
' ReportData, LaborAccountPools and HideLaborAccountCol carry results from Calculate to
' OnBuildReport, so Calculate must run first.
Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinSchedule
Imports SpreadsheetGear
Imports CALTATEC.OBTELIN.Query
Imports CALTATEC.OBTELIN.Budgeting.Allocations
Imports CALTATEC.OBTELIN.Query.Accounts

Public Class HourlyCostByJobTitle
    Inherits Report

    Public Property Budget As Budget
    Dim ws As IWorksheet
    Dim ReportData As DataTable
    ''' <summary>
    ''' Maps each labor account id to the RefNames of overhead pools whose base components come from
    ''' that account or its pool and are not allocated onward.
    ''' </summary>
    Dim LaborAccountPools As Dictionary(Of String, List(Of String))
    ''' <summary>
    ''' Set when fewer than two labor accounts exist, which removes the Labor Account column and
    ''' moves the base rate to column 2.
    ''' </summary>
    Dim HideLaborAccountCol As Boolean = False

    Public Sub New(ByVal Budget As Budget)
        Me.Budget = Budget
    End Sub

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

    Public Overrides Sub OnInitParameters()
        _Model = Budget.Model
        _Title = "Billing Rates by Job Title"
        SubTitle = Budget.Name
    End Sub

    Public Overrides Function Calculate() As Boolean

        Dim ds As New DataSet
        Budget.CalculateAll(ds)

        Dim LaborAccounts As New Dictionary(Of String, Account)
        LaborAccountPools = New Dictionary(Of String, List(Of String))
        For Each Acct In Model.Accounts.FindAllFlag(ReportingCategoryFlags.Labor)
            ' Only labor-flagged accounts whose pool is a labor pool take part; all others are
            ' ignored.
            If Acct.Pool IsNot Nothing AndAlso Acct.Pool.PoolType = PoolTypeEnum.Labor Then
                ' Dictionary.Add throws on a duplicate key, so each account id must appear only
                ' once in FindAllFlag's results.
                LaborAccounts.Add(Acct.id, Acct)
                LaborAccountPools.Add(Acct.id, New List(Of String))
                For Each Pool As CostPool In Budget.Model.CostPools
                    If Pool.PoolClass = PoolClassEnum.Overhead Then
                        For Each c As CostComponent In Pool.BaseComponents
                            If c.OriginalAccount() IsNot Nothing AndAlso (c.OriginalAccount Is Acct OrElse c.OriginalAccount Is Acct.Pool) Then
                                ' Components that are allocated to further targets are skipped;
                                ' only pools that take the labor cost directly are recorded.
                                If c.GetAllocatedTo.Count = 0 Then
                                    LaborAccountPools(Acct.id).Add(Pool.RefName)
                                End If
                            End If
                        Next
                    End If
                Next
            End If
        Next

        If LaborAccounts.Count < 2 Then
            HideLaborAccountCol = True
        End If

        ' Totals are kept per title across all labor accounts, so a title gets the same base rate
        ' on every account row.
        Dim TitleRates As New DataTable
        TitleRates.Columns.Add("Title", GetType(String))
        TitleRates.Columns.Add("TotalHours", GetType(Decimal))
        TitleRates.Columns.Add("TotalDollars", GetType(Decimal))

        ReportData = New DataTable
        ReportData.Columns.Add("Title", GetType(String))
        ReportData.Columns.Add("AccountId", GetType(String))
        ReportData.Columns.Add("AccountName", GetType(String))
        ReportData.Columns.Add("BaseRate", GetType(Decimal))

        For Each dr As DataRow In ds.Tables("Entries").Rows
            Dim AccountId As String = GetRowValue(Of String)(dr, "AccountId", "")
            If LaborAccounts.ContainsKey(AccountId) Then
                Dim Quantity As Decimal = GetRowValue(Of Decimal)(dr, "Quantity", 0)
                Dim EmployeeId As String = GetRowValue(Of String)(dr, "EmployeeId", "")
                ' Entries with zero hours or no employee are skipped.
                If Quantity <> 0 AndAlso Not String.IsNullOrEmpty(EmployeeId) Then
                    Dim Employee As DataRow = GetRow(ds.Tables("Employees"), "EmployeeId='{0}'", EmployeeId)
                    ' Excluded employees are skipped; a missing Excluded value counts as not
                    ' excluded.
                    If Employee IsNot Nothing AndAlso Not GetRowValue(Of Boolean)(Employee, "Excluded", False) Then
                        Dim Title As String = GetRowValue(Of String)(Employee, "Title", "")
                        If Not String.IsNullOrEmpty(Title) Then
                            Dim RateRow As DataRow = GetRow(ReportData, "Title='{0}' and AccountId='{1}'", Title, AccountId)
                            If RateRow Is Nothing Then
                                ' Added with a base rate of 0; the real rate is filled in after
                                ' all entries are totalled.
                                ReportData.Rows.Add(Title, AccountId, LaborAccounts(AccountId).Name, 0)
                            End If

                            Dim TotalRow As DataRow = GetRow(TitleRates, "Title='{0}'", Title)
                            If TotalRow Is Nothing Then TotalRow = TitleRates.Rows.Add(Title, 0, 0)
                            TotalRow("TotalHours") += Quantity
                            ' For example, 10 hours at 40 and 30 hours at 60 give 40 hours and
                            ' 2200 dollars, so the base rate below is 2200 / 40 = 55.
                            TotalRow("TotalDollars") += Quantity * GetRowValue(Of Decimal)(Employee, "HourlyRate", 0)
                        End If
                    End If
                End If
            End If
        Next

        For Each dr As DataRow In ReportData.Rows
            Dim TitleRow As DataRow = GetRow(TitleRates, "Title='{0}'", dr("Title"))
            If TitleRow IsNot Nothing Then
                ' Per-entry quantities are non-zero, but they can still sum to zero (for example
                ' +5 and -5), so the division is guarded.
                If GetRowValue(Of Decimal)(TitleRow, "TotalHours", 0) <> 0 Then
                    dr("BaseRate") = TitleRow("TotalDollars") / TitleRow("TotalHours")
                Else
                    dr("BaseRate") = 0
                End If
            End If
        Next

        Return True
    End Function

    Public Overrides Sub OnBuildReport()

        ws = Workbook.Worksheets(0)

        HeaderRows = 2
        HeaderCols = 0
        DataCols = 5

        r = FirstHeaderRow
        Dim c As Integer = 0
        Dim pc As Integer = 0
        ' Column 1 holds the title and column 2 the labor account; the base rate sits in column 3,
        ' or in column 2 when the account column is hidden. Overhead pools follow, and the
        ' extended rate comes last.
        Dim pc_rate As Integer = 3
        If HideLaborAccountCol Then
            pc_rate = 2
        End If

        Dim PoolCol As New Dictionary(Of String, Integer)
        Dim PoolAllocCol As New Dictionary(Of String, List(Of Integer))
        ws.Cells(r + 1, 1).Value = "Job Title"
        If Not HideLaborAccountCol Then
            ws.Cells(r + 1, 2).Value = "Labor Account"
        End If
        ws.Cells(r, pc_rate).Value = "Base Rate"
        ws.Cells(r + 1, pc_rate).Value = "per hour"
        c = pc_rate + 1
        For Each Pool As CostPool In Budget.Model.CostPools
            If Pool.PoolClass = PoolClassEnum.Overhead Then
                ws.Cells(r, c).Value = Pool.ShortName
                ' Every pool's rate is written to the second header row; pc keeps that row for the
                ' formulas below.
                pc = r + 1
                ws.Cells(pc, c).Value = Pool.GetRate(Budget.DateKey, RateTypeEnum.Actual)
                SetStyle(ws.Cells(pc, c), "percent")
                PoolCol.Add(Pool.id, c)
                PoolAllocCol.Add(Pool.id, New List(Of Integer))
                ' Each pool's list of base columns starts with the base rate column, so its charge
                ' applies at least to the base rate.
                PoolAllocCol(Pool.id).Add(pc_rate)
                c += 1
            End If
        Next
        ws.Cells(r, c).Value = "Extended Rate"
        ws.Cells(r + 1, c).Value = "per hour"
        LastDataCol = c

        'Style Header rows
        SetStyle(ws.Cells(r, 1, r + 1, c), "bold")
        SetStyle(ws.Cells(r, pc_rate, r + 1, c), "right")


        r += 2

        ' When a base component of pool A is included in pool B, A's column is added to B's list.
        ' For example, B's list [base, A] makes B's cell equal (base + A) times B's rate, which
        ' stacks overhead on overhead.
        For Each Pool As CostPool In Budget.Model.CostPools
            If PoolCol.ContainsKey(Pool.id) Then
                Dim colPool As Integer = PoolCol(Pool.id)
                For Each comp As CostComponent In Pool.BaseComponents
                    For Each inc As CostComponent In comp.GetIncludedIn
                        If PoolAllocCol.ContainsKey(inc.Pool.id) AndAlso PoolAllocCol(inc.Pool.id).Contains(colPool) = False Then
                            PoolAllocCol(inc.Pool.id).Add(colPool)
                        End If
                    Next
                Next
            End If
        Next
        ' Rows are sorted by title, then by account name.
        For Each dr As DataRow In ReportData.Select("", "Title,AccountName")
            ws.Cells(r, 1).Value = GetRowValue(Of String)(dr, "Title", "")
            If Not HideLaborAccountCol Then
                ws.Cells(r, 2).Value = GetRowValue(Of String)(dr, "AccountName", "")
            End If
            ws.Cells(r, pc_rate).Value = GetRowValue(Of Decimal)(dr, "BaseRate", 0)

            c = pc_rate + 1
            For Each Pool As CostPool In Budget.Model.CostPools
                If Pool.PoolClass = PoolClassEnum.Overhead Then

                    ' A pool applies to a row only if that row's labor account feeds the pool
                    ' directly; otherwise the cell is 0.
                    If LaborAccountPools(dr("AccountId")).Contains(Pool.RefName) AndAlso PoolAllocCol.ContainsKey(Pool.id) Then
                        ' With only the base rate column, the cell is simply the base rate times
                        ' the pool rate.
                        If PoolAllocCol(Pool.id).Count < 2 Then
                            ws.Cells(r, c).Formula = fMult(r, pc_rate, pc, c)
                        Else
                            ' This builds "=(sum of the listed columns)*rate cell", dropping the
                            ' first character of fSum's result before wrapping it in parentheses.
                            ws.Cells(r, c).Formula = "=(" + fSum(r, PoolAllocCol(Pool.id)).Substring(1) + ")*" + ws.Cells(pc, c).Address
                        End If
                    Else
                        ws.Cells(r, c).Value = 0
                    End If

                    c += 1
                End If
            Next
            ' The extended rate sums the base rate and every overhead pool column in the row.
            ws.Cells(r, c).Formula = fSum(r, pc_rate, r, c - 1)
            SetStyle(ws.Cells(r, pc_rate, r, LastDataCol), "currency")

            r += 1
        Next

        ' DataCols is set to one past the last column written.
        DataCols = c + 1
    End Sub

    Public Overrides Sub FinishFormat()
        MyBase.FinishFormat()
        ' Autofits the job title column, which is written at column index 1.
        ws.Cells(0, 1).EntireColumn.AutoFit()
    End Sub

End Class
