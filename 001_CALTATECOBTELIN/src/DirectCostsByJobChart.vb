' Draws a pie chart with one slice per selected job, sized by the sum of that job's totals across
' all direct cost pool accounts for the date range. Calculate only loads job-account data; it does
' no rate calculation, since direct costs need none.
Imports CALTATEC.OBTELIN.Query
Imports Infragistics.UltraChart
Imports Infragistics.UltraChart.Shared.Styles

<Chart(Name:="DirectCostsByJobChart", Title:="Direct Costs by Job Chart", FeatureLevel:=99, ImageKey:="pie_chart")>
Public Class DirectCostsByJobChart
    Inherits ChartBuilder

    Public Overrides Function BuildChart() As Boolean
        Chart.ResetChartType()
        Chart.ResetData()
        Chart.ResetDataSource()

        Chart.ChartType = ChartType.PieChart

        Dim dt As New DataTable
        dt.Columns.Add("Contract", GetType(String))
        dt.Columns.Add("Cost", GetType(Double))
        For Each Job In SelectedJobs
            Dim Cost As Double = 0
            For Each Pool As CostPool In Services.Model.CostPools
                If Pool.PoolClass = PoolClassEnum.Direct Then
                    ' Totals are not clamped here, so a job with net credits adds a negative value
                    ' to the data table.
                    Cost += Pool.Account.GetJobTotal(DateRange, Job.id)
                End If
            Next
            dt.Rows.Add(Job.Name, Cost)
        Next

        ' With no selected jobs the data source stays reset and the pie is empty.
        If dt.Rows.Count > 0 Then
            Chart.DataSource = dt
        End If

        Chart.TitleTop.FontSizeBestFit = True
        ' The label format is applied only when the pie has a chart text entry to hold it.
        If Chart.PieChart.ChartText.Count > 0 Then
            Chart.PieChart.ChartText(0).ItemFormatString = FormatStrings.ChartDecimal
            Chart.PieChart.ChartText(0).Visible = True
            Chart.PieChart.Labels.Visible = True
        End If


        Return True
    End Function

    Public Overrides Function Calculate() As Boolean
        Dim q As New JobAccountQuery
        q.DateRange = DateRange
        q.LoadData()

        Return True
    End Function

    Public Overrides Sub OnInitParameters()
        _Title = "Direct Costs by Contract"
    End Sub
End Class
