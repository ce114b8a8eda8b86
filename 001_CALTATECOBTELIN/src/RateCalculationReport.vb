' Builds a landscape worksheet that shows how each indirect rate is derived from account balances
' and cost components, then combines those rates into wrap rates. OnBuildReport fixes the column
' layout and walks the model's cost pools twice, writing allocation centers first and rate pools
' second. Every writer advances the shared row cursor r. WritePoolDetail registers worksheet names
' for each rate pool's totals and rate, and base-component rows and wrap-rate formulas refer to
' those names, so WriteWrapRates must run after all rate pools are written. Calculate refreshes
' the model's rates, and ClearCache drops cached account totals and rates for the current date
' range.
Imports SpreadsheetGear
Imports SpreadsheetGear.Drawing
Imports Infragistics.Win.UltraWinGrid


<ReportAttribute(Name:="RateCalc", Title:="Indirect Rate Detail", FeatureLevel:=0, Group:=ReportGroupEnum.Budget, Sequence:=1)> _
Public Class RateCalculationReport
    Inherits CALTATEC.OBTELIN.Report

    ''' <summary>
    ''' The first worksheet of the report workbook. OnBuildReport assigns it at its start, and every
    ''' writer method depends on it being set first.
    ''' </summary>
    Protected ws As IWorksheet

    Public Overrides Sub OnInitParameters()
        _Title = "Indirect Rate Detail"
    End Sub

    ' What do we need to print?
    '
    ' For each Cost Pool (Indirect and Support)
    '
    '   1. Cost Pool Detail Expense (Existing Account) or Account mapped in (And all its children)
    '   2. Cost Pool Detail Costs (CostComps) sourced from other Indrect pools (recursing)
    '   3. Rate (for output account)
    '   4. Cost Pool Detail Costs (CostComps) Mapped to this Cost Pool
    '
    '   Pool Rate = sum of 1 + 2 / sum of cost comps mapped to this cost pool.


    Protected NameCol As Integer
    ''' <summary>
    ''' Column positions are derived in OnBuildReport from the base class's first header and data
    ''' columns. Amount, rate and allocation sit side by side, so with FirstDataCol 1 they are
    ''' columns 1, 2 and 3.
    ''' </summary>
    Protected AmountCol As Integer
    Protected RateCol As Integer
    Protected AllocationCol As Integer

    Public Overrides Sub OnBuildReport()
        Me.ws = Me.Workbook.Worksheets(0)

        Me.HeaderCols = 1
        Me.DataCols = 3

        Me.NameCol = FirstHeaderCol
        Me.AmountCol = FirstDataCol
        Me.RateCol = Me.AmountCol + 1
        Me.AllocationCol = Me.AmountCol + 2
        ' Whole-column styles are applied before any value is written, so every later amount and
        ' allocation cell shows as currency and every rate cell as a percentage.
        Me.SetStyle(ws.Range(0, AmountCol).EntireColumn, "currency")
        Me.SetStyle(ws.Range(0, RateCol).EntireColumn, "percent")
        Me.SetStyle(ws.Range(0, AllocationCol).EntireColumn, "currency")


        ' Write header
        WriteHeader()

        ' r is the cursor that all writer methods read and advance, and each one leaves it on the
        ' next free row.
        Me.r = Me.FirstDataRow

        ' Begin with allocation centers. (Not based on rates, but this
        ' section needs to show important information about where the 
        ' numbers come from for the rate centers.

        For Each Pool As CostPool In Services.Model.CostPools
            If Pool.PoolClass = PoolClassEnum.AllocationCenter Then
                WriteAllocationCenterDetail(Pool)
                r += 1
                ' After each pool block one row is skipped and a horizontal page break is placed
                ' there, so the next pool starts on a new printed page.
                Me.ws.HPageBreaks.Add(ws.Cells(r, 1))
            End If
        Next

        ' Then move on to rate-centers.

        For Each Pool As CostPool In Services.Model.CostPools
            If Pool.PoolClass = PoolClassEnum.Rate Then
                WritePoolDetail(Pool)
                r += 1
                Me.ws.HPageBreaks.Add(ws.Cells(r, 1))
            End If
        Next

        ' This call must follow the rate-pool loop because its formulas refer to the
        ' RefName-plus-Rate names that only WritePoolDetail defines.
        WriteWrapRates()


        ' r now points one row past the last written row.
        Me.LastDataRow = r - 1

    End Sub

    Public Overrides Sub SetPageOrientation()
        Worksheet.PageSetup.Orientation = PageOrientation.Landscape
    End Sub

    Private Sub WriteHeader()
        Me.ws.Cells(FirstHeaderRow, NameCol).Value = ""
        Me.ws.Cells(FirstHeaderRow, AmountCol).Value = "Amount"
        Me.ws.Cells(FirstHeaderRow, RateCol).Value = "Rate"
        Me.ws.Cells(FirstHeaderRow, AllocationCol).Value = "Allocation"
        SetStyle(FirstHeaderRow, NameCol, FirstHeaderRow, AllocationCol, "center", "underline")

    End Sub

    ''' <summary>
    ''' Writes one allocation center: its account tree and subtotal, the components other pools
    ''' source from it, and its own pool components. It also writes a base-component section that
    ''' splits the pool total by each component's percent rather than by a rate.
    ''' </summary>
    Private Sub WriteAllocationCenterDetail(ByVal Pool As CostPool)
        ws.Cells(r, NameCol).Value = Pool.ShortName
        ws.Cells(r, NameCol).Font.Bold = True
        r += 1
        ws.Cells(r, NameCol).Value = "Pool Components"
        r += 1

        Dim StartRow As Integer
        StartRow = r

        WritePoolAccountDetail(Pool.Account)
        ws.Cells(r, NameCol).Value = Indent("Total " & Pool.Account.Name, 1)
        ws.Cells(r, AmountCol).Formula = fSum(StartRow, AmountCol, r - 1, AmountCol)
        SetStyle(r, AmountCol, "subtotal")

        ' Cost Comps derived from sources not in this pool with this as their
        ' target. (these become total pool components)
        StartRow = r
        ' StartRow was left on the account subtotal row, so the Total Pool Components sum covers
        ' that subtotal plus the component rows but not the account rows above it. For example, a
        ' subtotal on row 10 and components on rows 11 and 12 give a total on row 13 that sums
        ' rows 10 to 12.
        r += 1
        For Each AnyPool As CostPool In Services.Model.CostPools
            ' Only pools whose PoolType is Rate are scanned, and only their base components whose
            ' SourceId equals this pool's id are listed, each valued with GetAmount for the
            ' report's date range and rate type.
            If AnyPool IsNot Pool AndAlso AnyPool.PoolType = PoolTypeEnum.Rate Then
                For Each Comp As ValueBasedComponent In AnyPool.BaseComponents
                    If Comp.SourceId = Pool.id Then
                        ws.Cells(r, NameCol).Value = Comp.Name
                        ws.Cells(r, AmountCol).Value = CType(Comp, CostComponent).GetAmount(Me.DateRange, Me.RateType)
                        r += 1
                    End If
                Next
            End If
        Next

        ' Cost Comps that are actually allocated to this pool. (Not sure this happens, but anyway.)

        For Each Comp As CostComponent In Pool.PoolComponents
            ws.Cells(r, NameCol).Value = Comp.Name
            ws.Cells(r, AmountCol).Value = Comp.GetAllocation(Me.DateRange, Me.RateType)
            r += 1
        Next

        ws.Cells(r, NameCol).Value = "Total Pool Components"
        ws.Cells(r, AmountCol).Formula = fSum(StartRow, AmountCol, r - 1, AmountCol)
        SetStyle(r, AmountCol, "subtotal")
        Dim PoolTotalRow As Integer
        ' This row is remembered so each base component's allocation can be written as this total
        ' times the component's percent.
        PoolTotalRow = r
        r += 2

        ' Base components get allocated to the pools, and units put into rate total.
        ws.Cells(r, NameCol).Value = "Base Components"
        ws.Cells(r, AmountCol).Value = Pool.AllocationUnits
        ws.Cells(r, AmountCol).Font.Italic = True
        ws.Cells(r, AmountCol).HorizontalAlignment = HAlign.Right
        r += 1

        StartRow = r

        For Each Comp As ValueBasedComponent In Pool.BaseComponents
            ws.Cells(r, NameCol).Value = Indent(Comp.Name, 1)
            ws.Cells(r, AmountCol).Value = Comp.Value
            ws.Cells(r, RateCol).Value = Comp.Percent
            ' Allocation is the pool total times the percent; for example, a pool total of 10,000
            ' and a percent of 0.3 give 3,000.
            ws.Cells(r, AllocationCol).Formula = fMult(PoolTotalRow, AmountCol, r, RateCol)
            r += 1
        Next

        ws.Cells(r, NameCol).Value = "Total Base Components"
        ws.Cells(r, AmountCol).Formula = fSum(StartRow, AmountCol, r - 1, AmountCol)
        SetStyle(r, AmountCol, "subtotal")
        ws.Cells(r, AllocationCol).Formula = fSum(StartRow, AllocationCol, r - 1, AllocationCol)
        SetStyle(r, AllocationCol, "subtotal")
        r += 2

    End Sub

    ''' <summary>
    ''' Writes one rate pool with the same component layout as an allocation center. It also
    ''' registers the names PoolTotal, BaseTotal and Rate, each prefixed with the pool's RefName,
    ''' and prices its base components with that rate.
    ''' </summary>
    Private Sub WritePoolDetail(ByVal Pool As CostPool)

        ws.Cells(r, NameCol).Value = Pool.ShortName
        ws.Cells(r, NameCol).Font.Bold = True
        r += 1
        ws.Cells(r, NameCol).Value = "Pool Components"
        r += 1

        Dim StartRow As Integer
        StartRow = r

        WritePoolAccountDetail(Pool.Account)
        ws.Cells(r, NameCol).Value = Indent("Total " & Pool.Account.Name, 1)
        ws.Cells(r, AmountCol).Formula = fSum(StartRow, AmountCol, r - 1, AmountCol)
        SetStyle(r, AmountCol, "subtotal")

        ' Cost Comps derived from sources not in this pool with this as their
        ' target. (these become total pool components)
        StartRow = r
        r += 1
        For Each AnyPool As CostPool In Services.Model.CostPools
            If AnyPool IsNot Pool AndAlso AnyPool.PoolType = PoolTypeEnum.Rate Then
                For Each Comp As ValueBasedComponent In AnyPool.BaseComponents
                    If Comp.SourceId = Pool.id Then
                        ws.Cells(r, NameCol).Value = Indent(Comp.Name, 1)
                        ws.Cells(r, AmountCol).Value = CType(Comp, CostComponent).GetAmount(Me.DateRange, Me.RateType)
                        r += 1
                    End If
                Next
            End If
        Next

        ' Cost Comps that are actually allocated to this pool.
        For Each Comp As CostComponent In Pool.PoolComponents
            ws.Cells(r, NameCol).Value = Indent(Comp.Name, 1)
            ws.Cells(r, AmountCol).Value = Comp.GetAllocation(Me.DateRange, Me.RateType)
            r += 1
        Next

        ws.Cells(r, NameCol).Value = "Total Pool Components"
        ws.Cells(r, AmountCol).Formula = fSum(StartRow, AmountCol, r - 1, AmountCol)
        SetStyle(r, AmountCol, "subtotal")
        ' The name lets the rate formula below refer to this total without depending on its row
        ' number.
        ws.Names.Add(Pool.RefName & "PoolTotal", fRef(r, AmountCol))
        r += 2

        ' Base components get allocated to the pools, and units put into rate total.
        ws.Cells(r, NameCol).Value = "Base Components"
        r += 1

        StartRow = r

        For Each Comp As CostComponent In Pool.BaseComponents
            ws.Cells(r, NameCol).Value = Indent(Comp.Name, 1)
            ws.Cells(r, AmountCol).Value = Comp.GetAmount(Me.DateRange, Me.RateType)
            ' Rate and allocation cells refer to the Rate name defined further down, so they
            ' follow the computed rate rather than a copied value.
            ws.Cells(r, RateCol).Formula = "=" & Pool.RefName & "Rate"
            ws.Cells(r, AllocationCol).Formula = "=" & adr(r, AmountCol) & "*" & Pool.RefName & "Rate"
            r += 1
        Next
        ' With no base components, one blank row is skipped so the total's sum range ends at or
        ' after StartRow instead of ending above where it starts.
        If Pool.BaseComponents.Count = 0 Then
            r += 1
        End If
        ws.Cells(r, NameCol).Value = "Total Base Components"
        ws.Cells(r, AmountCol).Formula = fSum(StartRow, AmountCol, r - 1, AmountCol)
        ws.Names.Add(Pool.RefName & "BaseTotal", fRef(r, AmountCol))
        SetStyle(r, AmountCol, "subtotal")
        ws.Cells(r, AllocationCol).Formula = fSum(StartRow, AllocationCol, r - 1, AllocationCol)
        SetStyle(r, AllocationCol, "subtotal")
        r += 2
        ws.Cells(r, NameCol).Value = String.Format("{0} Rate", Pool.ShortName)
        ' The rate is the pool total divided by the base total, or 0 when the base total is 0; for
        ' example, 50,000 over 200,000 gives 0.25, shown as 25%.
        ws.Cells(r, AmountCol).Value = String.Format("=if({0}BaseTotal=0,0,{0}PoolTotal/{0}BaseTotal)", Pool.RefName)
        ws.Names.Add(String.Format("{0}Rate", Pool.RefName), fRef(r, AmountCol))
        SetStyle(r, AmountCol, "percent")
        r += 2

    End Sub

    ''' <summary>
    ''' Writes an account and then its child accounts depth-first, one row each, indented by Level +
    ''' 1. A zero amount leaves the amount cell empty, and the caller's sum still spans every row
    ''' written here.
    ''' </summary>
    Private Sub WritePoolAccountDetail(ByVal Account As Account)
        ws.Cells(r, NameCol).Value = Indent(Account.Name, Account.Level + 1)
        Dim Amount As Double = Services.Data.AccountAmount(Me.DateRange, Account.id)
        If Amount <> 0 Then
            ws.Cells(r, AmountCol).Value = Amount
        End If
        r += 1
        For Each childAccount As Account In Account.Accounts
            WritePoolAccountDetail(childAccount)
        Next
    End Sub

    ''' <summary>
    ''' For each account flagged as direct labor, writes a wrap rate that compounds every rate pool
    ''' whose base includes that account.
    ''' </summary>
    Protected Sub WriteWrapRates()


        Dim WrapAccounts As List(Of Account) = Services.Model.Accounts.FindAllFlag(ReportingCategoryFlags.DirectLabor)

        If WrapAccounts.Count > 0 Then
            Me.ws.Cells(r, NameCol).Value = "Wrap Rates"
            Me.ws.Cells(r, NameCol).Font.Bold = True
            r += 1
        End If
        For Each WrapAccount As Account In WrapAccounts
            Dim list As New List(Of String)
            For Each Pool As CostPool In Services.Model.CostPools
                If Pool.PoolClass = PoolClassEnum.Rate Then
                    For Each Comp As CostComponent In Pool.BaseComponents
                        ' A pool qualifies when one of its base components comes from the wrap
                        ' account or that account's pool and is not allocated onward. Each RefName
                        ' is kept once even if several components match.
                        If Comp.OriginalAccount IsNot Nothing _
                            AndAlso (Comp.OriginalAccount() Is WrapAccount OrElse Comp.OriginalAccount Is WrapAccount.Pool) _
                            AndAlso Comp.GetAllocatedTo.Count = 0 AndAlso Not list.Contains(Pool.RefName) Then
                            list.Add(Pool.RefName)
                        End If
                    Next
                End If
            Next
            If list.Count > 0 Then
                Dim b As New System.Text.StringBuilder
                ' The formula multiplies one plus each rate; for example, rates 0.25 and 0.10 give
                ' 1.25 × 1.10 = 1.375.
                b.Append("=PRODUCT(")
                For i As Integer = 0 To list.Count - 1
                    If i > 0 Then
                        b.Append(", ")
                    End If
                    b.AppendFormat("1 + {0}Rate", list(i))
                Next
                b.Append(")")
                If WrapAccounts.Count > 0 Then
                    ws.Cells(r, NameCol).Value = Indent(WrapAccount.Name, 1)
                Else
                    ws.Cells(r, NameCol).Value = "Wrap Rate " & WrapAccount.Name
                End If

                Me.ws.Cells(r, AmountCol).Formula = b.ToString()
            End If
            ' The cursor advances even when no pool matched, leaving a blank row for that account.
            r += 1
        Next

    End Sub

    ''' <summary>
    ''' Recomputes the model's rates for the report's date range with the Generic rate type and
    ''' always returns True.
    ''' </summary>
    Public Overrides Function Calculate() As Boolean
        Services.Model.CalculateRates(Me.DateRange, RateTypeEnum.Generic)

        Return True
    End Function

    ''' <summary>
    ''' Drops the cached account totals for this date range, and the cached rates for this date
    ''' range and the report's rate type.
    ''' </summary>
    Public Overrides Sub ClearCache()
        Me.Model.Cache.ClearQuery(Me.DateRange.DateKey, "AccountTotals")
        Me.Model.Cache.ClearQuery("Rates", Me.DateRange.DateKey, Me.RateType)
    End Sub

End Class
