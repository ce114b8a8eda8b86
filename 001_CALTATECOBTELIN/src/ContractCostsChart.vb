' Draws a 3D column chart with one row per selected job and one column per non-revenue cost pool.
' Direct pools take the pool account's job total for the date range. Overhead pools sum the
' allocations of their unallocated base components. Calculate first recalculates rates for the
' current date range and rate type and loads job-account data, and BuildChart then reads those
' results.
Imports CALTATEC.OBTELIN.Query
Imports Infragistics.UltraChart
Imports Infragistics.UltraChart.Resources.Appearance
Imports Infragistics.UltraChart.Shared.Styles

<Chart(Name:="ContractCostsChart", Title:="Contract Costs Chart", FeatureLevel:=99, ImageKey:="column_chart")>
Public Class ContractCostsChart
    Inherits ChartBuilder

    Public Overrides ReadOnly Property SupportsDateRange As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property SupportsMultipleJobs As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property SupportsRateType As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides Function Calculate() As Boolean

        ' Rates must be current before GetAllocation reads component allocations for the same
        ' range and rate type.
        Services.Model.CalculateRates(DateRange, RateType)

        Dim q As New JobAccountQuery
        q.DateRange = DateRange
        q.LoadData()

        Return True
    End Function

    Public Overrides Sub OnInitParameters()
        _Title = "Contract Costs"
    End Sub

    Public Overrides Function BuildChart() As Boolean
        Chart.ResetChartType()
        Chart.ResetData()
        Chart.ResetDataSource()

        Chart.ChartType = ChartType.ColumnChart3D

        Dim dt As New DataTable
        dt.Columns.Add("Contract", GetType(String))
        For Each Pool As CostPool In Services.Model.CostPools
            If Pool.PoolClass <> PoolClassEnum.Revenue Then
                ' Every pool class except Revenue gets a column, but only Direct and Overhead
                ' pools receive values below; any other class leaves its cell as DBNull.
                dt.Columns.Add(Pool.ShortName, GetType(Double))
            End If
        Next
        For Each Job In SelectedJobs
            Dim dr As DataRow = dt.NewRow
            dr("Contract") = Job.Name
            For Each Pool As CostPool In Services.Model.CostPools
                If Pool.PoolClass = PoolClassEnum.Direct Then
                    ' Negative totals are clamped to zero, so a net credit of -150 shows as 0
                    ' instead of a column below the axis.
                    dr(Pool.ShortName) = Math.Max(Pool.Account.GetJobTotal(DateRange, Job.id), 0)
                ElseIf Pool.PoolClass = PoolClassEnum.Overhead Then
                    dr(Pool.ShortName) = Math.Max(GetAllocation(Pool, Job.id), 0)
                End If
            Next
            dt.Rows.Add(dr)
        Next

        ' With no selected jobs the data source is not set, and the chart stays empty after the
        ' earlier ResetDataSource.
        If dt.Rows.Count > 0 Then
            Chart.DataSource = dt
        End If

        Chart.TitleTop.FontSizeBestFit = True
        Chart.Axis.Y.Labels.ItemFormatString = FormatStrings.ChartDecimal
        Chart.ColumnChart.ChartText(0).ItemFormatString = FormatStrings.ChartDecimal
        CType(Chart.ColumnChart, ColumnChart3DAppearance).ColumnSpacing = 1


        Return True
    End Function

    ''' <summary>
    ''' Sums, for one job, the allocations of the pool's base components that are not themselves
    ''' marked as allocated, using the builder's DateRange and RateType. A pool with no such
    ''' components returns 0.
    ''' </summary>
    Private Function GetAllocation(ByVal Pool As CostPool, ByVal JobId As String) As Double
        Dim l As New List(Of CostComponent)
        For Each c As CostComponent In Pool.BaseComponents
            If c.IsAllocated = False Then l.Add(c)
        Next

        Dim Amount As Double = 0
        For Each comp In l
            Amount += comp.GetAllocation(DateRange, RateType, JobId)
        Next

        Return Amount
    End Function

End Class
