''' <summary>
''' Lays out a provisional rate worksheet. It writes one section for each allocation center pool,
''' then one for each regular pool, then wrap rates for accounts flagged as needing a rate. Every
''' writer advances the shared row field r, so sections stack in the order OnBuildReport calls them,
''' with a page break after each pool. Each regular pool section adds workbook names built from the
''' pool's RefName plus PoolTotal, BaseTotal and Rate. Later formulas, both within that section and
''' in the wrap-rate products, refer to these names instead of cell addresses. Calculate runs the
''' budget's rate calculation.
''' </summary>
Public Class BudgetRates2
    Inherits Report
    Private ws As SpreadsheetGear.IWorksheet

    ''' <summary>
    ''' Set in OnBuildReport: AmountCol is FirstDataCol, with the rate and allocation columns
    ''' directly after it.
    ''' </summary>
    Private NameCol, AmountCol, RateCol, AllocationCol As Integer

    Private _Budget As Budget
    Public Property Budget() As Budget
        Get
            Return _Budget
        End Get
        Set(ByVal value As Budget)
            _Budget = value
        End Set
    End Property

    ''' <summary>
    ''' Budget.Model is read here, so the constructor needs a budget that is not Nothing. The model
    ''' is kept in _Model.
    ''' </summary>
    Public Sub New(ByVal Budget As Budget)
        Me.Budget = Budget
        Me._Model = Budget.Model
    End Sub

    ''' <summary>
    ''' Amounts use the budget's DateKey. The BudgetYear macro range applies only when no budget is
    ''' set. Assigned values are ignored, so every figure in the sheet uses the budget's own period.
    ''' </summary>
    Public Overrides Property DateRange() As DateRange
        Get
            If Budget Is Nothing Then
                Return New DateRange(DateMacroEnum.BudgetYear)
            Else
                Return Budget.DateKey
            End If
        End Get
        Set(value As DateRange)
            'do nothing, can not change date range for budget
        End Set
    End Property

    Public Overrides Sub OnInitParameters()
        Title = "Provisional Rate Calculation"
        SubTitle = Budget.Name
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

    Public Overrides Sub OnBuildReport()
        ws = Workbook.Worksheets(0)

        HeaderCols = 1

        DataCols = 3

        NameCol = FirstHeaderCol
        AmountCol = FirstDataCol
        RateCol = AmountCol + 1
        AllocationCol = AmountCol + 2
        ' Whole columns are styled before anything is written, so later values and formulas in
        ' them take currency or percent formatting without per-cell calls.
        SetStyle(ws.Range(0, AmountCol).EntireColumn, "currency")
        SetStyle(ws.Range(0, RateCol).EntireColumn, "percent")
        SetStyle(ws.Range(0, AllocationCol).EntireColumn, "currency")

        WriteHeader()

        ' r is shared by all the writers, and each leaves it on the row after its last output.
        r = FirstDataRow
        For Each C As CostPool In Budget.Model.CostPools
            If C.PoolClass = PoolClassEnum.AllocationCenter Then
                WriteAllocationCenterDetail(C)
                ' Skips one row and puts the page break there, so each pool section starts a new
                ' printed page.
                r += 1
                ws.HPageBreaks.Add(ws.Cells(r, 1))
            End If
        Next

        For Each C As CostPool In Budget.Model.CostPools
            If C.PoolClass = PoolClassEnum.RegularPool Then
                WritePoolDetail(C)
                r += 1
                ws.HPageBreaks.Add(ws.Cells(r, 1))
            End If
        Next

        ' Runs after both pool loops because its formulas use the Rate names that WritePoolDetail
        ' defines.
        WriteWrapRates()

        ' r is one past the last row written, so the final data row is r − 1.
        LastDataRow = r - 1
    End Sub

    Public Overrides Sub SetPageOrientation()
        Me.Worksheet.PageSetup.Orientation = SpreadsheetGear.PageOrientation.Portrait
    End Sub

    Private Sub WriteHeader()
        ws.Cells(FirstHeaderRow, NameCol).Value = ""
        ws.Cells(FirstHeaderRow, AmountCol).Value = "Amount"
        ws.Cells(FirstHeaderRow, RateCol).Value = "Rate"
        ws.Cells(FirstHeaderRow, AllocationCol).Value = "Allocation"
        SetStyle(FirstHeaderRow, NameCol, FirstHeaderRow, AllocationCol, "center", "underline")
    End Sub

    ''' <summary>
    ''' Writes an allocation center section. The pool components are the account tree, other regular
    ''' pools' base components sourced from this pool, and this pool's own components. Their total
    ''' is then spread over base components by each base component's percent.
    ''' </summary>
    Private Sub WriteAllocationCenterDetail(ByVal Pool As CostPool)
        ws.Cells(r, NameCol).Value = Pool.ShortName
        ws.Cells(r, NameCol).Font.Bold = True
        r += 1
        ws.Cells(r, NameCol).Value = "Pool Components"
        r += 1
        Dim UsageStart As Integer = r
        WritePoolAccountDetail(Pool.Account)
        ws.Cells(r, NameCol).Value = Indent("Total " & Pool.Account.Name, 1)
        ws.Cells(r, AmountCol).Formula = fSum(UsageStart, AmountCol, r - 1, AmountCol)
        SetStyle(r, AmountCol, "subtotal")
        ' The next subtotal starts at the account total row, so detail rows are not counted twice.
        ' For example, accounts in rows 5–7 and a total in row 8 give UsageStart 8; components in
        ' rows 9–10 then make Total Pool Components in row 11 the SUM of rows 8 to 10.
        UsageStart = r
        r += 1
        For Each C As CostPool In Budget.Model.CostPools
            ' A base component of another regular pool appears here when its SourceId is this
            ' pool's id.
            If C IsNot Pool AndAlso C.PoolType = PoolTypeEnum.Regular Then
                For Each BaseC As CostComponent In C.BaseComponents
                    If BaseC.SourceId = Pool.id Then
                        ws.Cells(r, NameCol).Value = BaseC.Name
                        ws.Cells(r, AmountCol).Value = BaseC.GetAmount(DateRange, RateType)
                        r += 1
                    End If
                Next
            End If
        Next
        For Each UC As CostComponent In Pool.PoolComponents
            ws.Cells(r, NameCol).Value = UC.Name
            ws.Cells(r, AmountCol).Value = UC.GetAllocation(DateRange, RateType)
            r += 1
        Next
        ws.Cells(r, NameCol).Value = "Total Pool Components"
        ws.Cells(r, AmountCol).Formula = fSum(UsageStart, AmountCol, r - 1, AmountCol)
        SetStyle(r, AmountCol, "subtotal")

        ' PrevRow keeps the Total Pool Components row, which each base allocation formula
        ' multiplies.
        Dim PrevRow As Integer = r
        r += 2

        ws.Cells(r, NameCol).Value = "Base Components"

        ws.Cells(r, AmountCol).Value = Pool.AllocationUnits
        ws.Cells(r, AmountCol).Font.Italic = True
        ws.Cells(r, AmountCol).HorizontalAlignment = SpreadsheetGear.HAlign.Right
        r += 1
        UsageStart = r
        ' The typed loop variable casts each element, so every base component of an allocation
        ' center must be a ValueBasedComponent.
        For Each BaseC As ValueBasedComponent In Pool.BaseComponents
            ws.Cells(r, NameCol).Value = Indent(BaseC.Name, 1)
            ws.Cells(r, AmountCol).Value = BaseC.Value
            ws.Cells(r, RateCol).Value = BaseC.Percent
            ' Allocation is pool total × percent, for example 10,000 × 0.25 = 2,500.
            ws.Cells(r, AllocationCol).Formula = fMult(PrevRow, AmountCol, r, RateCol)
            r += 1
        Next
        ws.Cells(r, NameCol).Value = "Total Base Components"
        ws.Cells(r, AmountCol).Formula = fSum(UsageStart, AmountCol, r - 1, AmountCol)
        SetStyle(r, AmountCol, "subtotal")
        ws.Cells(r, AllocationCol).Formula = fSum(UsageStart, AllocationCol, r - 1, AllocationCol)
        SetStyle(r, AllocationCol, "subtotal")


        r += 2


    End Sub
    ''' <summary>
    ''' Writes a regular pool section. Pool components are gathered as for an allocation center.
    ''' Base amounts are priced at the pool's named Rate, and the Rate row itself is written last.
    ''' </summary>
    Private Sub WritePoolDetail(ByVal Pool As CostPool)
        ws.Cells(r, NameCol).Value = Pool.ShortName
        ws.Cells(r, NameCol).Font.Bold = True
        r += 1
        ws.Cells(r, NameCol).Value = "Pool Components"
        r += 1
        Dim UsageStart As Integer = r
        WritePoolAccountDetail(Pool.Account)
        ws.Cells(r, NameCol).Value = Indent("Total " & Pool.Account.Name, 1)
        ws.Cells(r, AmountCol).Formula = fSum(UsageStart, AmountCol, r - 1, AmountCol)
        SetStyle(r, AmountCol, "subtotal")
        UsageStart = r
        r += 1
        For Each C As CostPool In Budget.Model.CostPools
            If C IsNot Pool AndAlso C.PoolType = PoolTypeEnum.Regular Then
                For Each BaseC As CostComponent In C.BaseComponents
                    If BaseC.SourceId = Pool.id Then
                        ws.Cells(r, NameCol).Value = Indent(BaseC.Name, 1)
                        ws.Cells(r, AmountCol).Value = BaseC.GetAmount(DateRange, RateType)
                        r += 1
                    End If
                Next
            End If
        Next
        For Each UC As CostComponent In Pool.PoolComponents
            ws.Cells(r, NameCol).Value = Indent(UC.Name, 1)
            ws.Cells(r, AmountCol).Value = UC.GetAllocation(DateRange, RateType)
            r += 1
        Next
        ws.Cells(r, NameCol).Value = "Total Pool Components"
        ws.Cells(r, AmountCol).Formula = fSum(UsageStart, AmountCol, r - 1, AmountCol)
        SetStyle(r, AmountCol, "subtotal")
        ' Named so the Rate row below can use it without knowing its address. RefName must be
        ' unique per pool for these names to stay distinct.
        ws.Names.Add(Pool.RefName & "PoolTotal", fRef(r, AmountCol))
        r += 2

        ws.Cells(r, NameCol).Value = "Base Components"

        r += 1
        UsageStart = r
        For Each BaseC As CostComponent In Pool.BaseComponents
            ws.Cells(r, NameCol).Value = Indent(BaseC.Name, 1)
            ws.Cells(r, AmountCol).Value = BaseC.GetAmount(DateRange, RateType)
            ' Both cells refer to the pool's Rate name, which is only added after these rows are
            ' written.
            ws.Cells(r, RateCol).Formula = "=" & Pool.RefName & "Rate"
            ws.Cells(r, AllocationCol).Formula = "=" & adr(r, AmountCol) & "*" & Pool.RefName & "Rate"
            r += 1
        Next
        ' With no base rows, this keeps the SUM range from running backwards onto the heading row.
        ' For example, UsageStart 30 makes the total row 31, which sums the blank row 30 and gives
        ' 0.
        If Pool.BaseComponents.Count = 0 Then r += 1
        ws.Cells(r, NameCol).Value = "Total Base Components"
        ws.Cells(r, AmountCol).Formula = fSum(UsageStart, AmountCol, r - 1, AmountCol)
        ws.Names.Add(Pool.RefName & "BaseTotal", fRef(r, AmountCol))
        SetStyle(r, AmountCol, "subtotal")
        ws.Cells(r, AllocationCol).Formula = fSum(UsageStart, AllocationCol, r - 1, AllocationCol)
        SetStyle(r, AllocationCol, "subtotal")


        r += 2
        ws.Cells(r, NameCol).Value = Pool.ShortName & " Rate"
        ' Rate is PoolTotal / BaseTotal, or 0 when the base is 0. For example, 50,000 / 200,000 =
        ' 25%.
        ws.Cells(r, AmountCol).Value = "=if(" & Pool.RefName & "BaseTotal=0,0," & Pool.RefName & "PoolTotal/" & Pool.RefName & "BaseTotal)"
        ws.Names.Add(Pool.RefName & "Rate", fRef(r, AmountCol))
        SetStyle(r, AmountCol, "percent")
        r += 2


    End Sub

    ''' <summary>
    ''' Writes the account and then its subaccounts depth-first, one row each, indented by account
    ''' level. Zero amounts are left blank, not written as 0.
    ''' </summary>
    Private Sub WritePoolAccountDetail(ByVal Account As Account)
        ws.Cells(r, NameCol).Value = Indent(Account.Name, Account.Level + 1)
        Dim v As Double = Services.Data.AccountAmount(DateRange, Account.id)
        If Not v = 0 Then
            ws.Cells(r, AmountCol).Value = v
        End If
        r += 1
        For Each A In Account.Accounts
            WritePoolAccountDetail(A)
        Next
    End Sub

    Private Sub WriteWrapRates()
        'get list of laccounts with the NeedsRate flag set
        Dim accounts = Budget.Model.Accounts.FindAllFlag(ReportingCategoryFlags.NeedsRate)

        If accounts.Count > 0 Then
            ws.Cells(r, NameCol).Value = "Wrap Rates"
            ws.Cells(r, NameCol).Font.Bold = True
            r += 1
        End If

        ' For each flagged account, collects the distinct regular pools with a base component that
        ' comes from the account or from its Pool and is not allocated anywhere.
        For Each acct In accounts
            Dim Refs As New List(Of String)
            For Each Pool As CostPool In Budget.Model.CostPools
                If Pool.PoolClass = PoolClassEnum.RegularPool Then
                    For Each Component As CostComponent In Pool.BaseComponents
                        If Not Component.OriginalAccount Is Nothing Then
                            If Component.OriginalAccount Is acct OrElse Component.OriginalAccount Is acct.Pool Then
                                If Component.GetAllocatedTo.Count = 0 AndAlso Not Refs.Contains(Pool.RefName) Then Refs.Add(Pool.RefName)
                            End If
                        End If
                    Next
                End If
            Next
            If Refs.Count > 0 Then
                Dim formula As New System.Text.StringBuilder()
                formula.Append("=PRODUCT(")
                ' Builds a compounded factor, for example PRODUCT(1 + ARate, 1 + BRate); rates of
                ' 25% and 10% give 1.25 × 1.10 = 1.375.
                For i As Integer = 0 To Refs.Count - 1
                    If i > 0 Then formula.Append(", ")
                    formula.AppendFormat("1 + {0}Rate", Refs(i))
                Next
                formula.Append(")")
                If accounts.Count > 0 Then
                    ws.Cells(r, NameCol).Value = Indent(acct.Name, 1)
                Else
                    ws.Cells(r, NameCol).Value = "Wrap Rate " & acct.Name
                End If
                ws.Cells(r, AmountCol).Formula = formula.ToString
            End If
            ' r advances for every flagged account, so an account with no matching pool leaves a
            ' blank row.
            r += 1
        Next
    End Sub

    ''' <summary>
    ''' Runs the budget's rate calculation and always reports success.
    ''' </summary>
    Public Overrides Function Calculate() As Boolean
        Budget.CalcRates(Nothing)
        Return True
    End Function
End Class
