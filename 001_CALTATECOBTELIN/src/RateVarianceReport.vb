''' <summary>
''' Reports indirect rate variance per job column. It writes the inherited direct-cost section, then
''' the indirect-cost section twice, once with actual and once with budget rates. It then adds one
''' row per indirect cost pool holding actual minus budget allocation for each job, and a net row
''' that sums those pool rows.
''' </summary>
<ReportAttribute(Name:="RateVariance", Title:="Indirect Rate Variance", FeatureLevel:=10, Group:=1, Sequence:=2)> _
Public Class RateVarianceReport
    Inherits CostReport

    Public Overrides Sub OnInitParameters()
        MyBase.OnInitParameters()
        _Title = "Indirect Rate Variance"
    End Sub

    Public Overrides ReadOnly Property SupportsRateType() As Boolean
        Get
            ' Rate type is not offered as a choice because the report writes both the actual and
            ' the budget sections itself.
            Return False
        End Get
    End Property

    Public Overrides Sub WriteData()
        WriteDirectCosts()
        WriteIndirectCostsHeader(RateTypeEnum.Actual)
        WriteIndirectCosts(RateTypeEnum.Actual)
        WriteIndirectCostsHeader(RateTypeEnum.Budget)
        WriteIndirectCosts(RateTypeEnum.Budget)

        WriteVariance()
        ' Steps back over the two-row gap WriteVariance leaves after its net row.
        r -= 2
    End Sub

    Private Sub WriteVariance()
        ws.Cells(r, FirstHeaderCol).Value = "Indirect Rate Variance"
        ws.Cells(r, FirstHeaderCol).Font.Bold = True
        r += 1
        Dim firstvarianceRow As Integer = r
        'write variance by allocation
        For Each cp As CostPool In Services.Model.CostPools
            If cp.PoolClass = PoolClassEnum.Indirect Then
                ShowVarianceAllocation(cp)
            End If
        Next
        r += 1
        ws.Cells(r, FirstHeaderCol).Value = "Net Variance - Under Billed/(Over Billed)"
        ws.Cells(r, FirstHeaderCol).Font.Bold = True
        For c As Integer = 0 To JobCols.Count - 1
            ' The sum runs from the first pool row down to r - 1, the blank row just above, which
            ' holds nothing.
            ws.Cells(r, FirstJobCol + c).Formula = String.Format("=SUM({0})", ws.Cells(firstvarianceRow, FirstJobCol + c, r - 1, FirstJobCol + c).Address)
        Next
        RowTypes.Add(r, "TOTAL")
        r += 2
    End Sub

    Protected Overridable Sub ShowVarianceAllocation(ByVal Pool As CostPool)
        Dim ActualRate As Double = Pool.GetRate(Me.DateRange, RateTypeEnum.Actual)
        Dim BudgetRate As Double = Pool.GetRate(Me.DateRange, RateTypeEnum.Budget)
        ws.Cells(r, NameCol).Value = Pool.ShortName

        Dim Components As New List(Of CostComponent)
        ' Only base components that are not themselves allocated are counted.
        For Each c As CostComponent In Pool.BaseComponents
            If Not c.IsAllocated Then Components.Add(c)
        Next

        ' Job columns without a job stay blank. With an actual allocation of 1200 and a budget
        ' allocation of 1000, the cell holds 200, which is under billed per the net row's label.
        For c As Integer = 0 To JobCols.Count - 1
            If Not JobCols(c).Job Is Nothing Then
                Dim Alloc As Double = 0.0
                For Each comp As CostComponent In Components
                    Alloc += comp.GetAllocation(Me.DateRange, RateTypeEnum.Actual, JobCols(c).Job.id)
                    Alloc -= comp.GetAllocation(Me.DateRange, RateTypeEnum.Budget, JobCols(c).Job.id)
                Next
                ws.Cells(r, FirstJobCol + c).Value = Alloc
            End If
        Next
        r += 1
    End Sub

End Class
