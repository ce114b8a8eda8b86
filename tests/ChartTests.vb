Imports System.Data

''' <summary>
''' The contract cost charts G1 to G3, started with ShowChart on the sample company set up as in
''' ReportTests (January to November 2026). The series values are read from the table the
''' builder gives the chart.
''' </summary>
Public Class ChartTests
    Implements IDisposable

    ''' <summary>
    ''' Multiplier that the tests expect between direct labor and the Labor and Fringe value under
    ''' the default rate type; G1 applies it to 50,600 of labor.
    ''' </summary>
    Const FringeRate As Double = 221092.96 / 213400

    ''' <summary>
    ''' Each test gets a fresh host at feature level 99, with the sample model loaded after the host
    ''' starts; Dispose stops the host again.
    ''' </summary>
    Public Sub New()
        AppHost.Start(99)
        ReportTests.SetUpModel()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        AppHost.Stop()
    End Sub

    ''' <summary>
    ''' Runs the ShowChart command, then finds the opened MDI child by name; returns Nothing when no
    ''' view opened, which ChartsNeedFeatureLevel99 relies on.
    ''' </summary>
    Private Shared Function Open(Name As String) As ChartView
        AppHost.Run("ShowChart?Name=" & Name)
        Return AppHost.Main.MdiChildren.OfType(Of ChartView).FirstOrDefault(Function(V) V.Name = Name)
    End Function

    Private Shared Function Series(V As ChartView) As DataTable
        Return CType(V.UltraChart.DataSource, DataTable)
    End Function

    ''' <summary>
    ''' Single throws if the contract has no row or more than one, so each lookup also checks that
    ''' there is one row per job.
    ''' </summary>
    Private Shared Function Value(V As ChartView, JobName As String, Column As String) As Double
        Return CDbl(Series(V).Rows.Cast(Of DataRow).Single(Function(R) CStr(R("Contract")) = JobName)(Column))
    End Function

    <Fact>
    Public Sub G1_ContractCostsChartGivesDirectCostsAndAllocationsPerJob()
        Dim V As ChartView = Open("ContractCostsChart")
        Assert.Equal(Infragistics.UltraChart.Shared.Styles.ChartType.ColumnChart3D, V.UltraChart.ChartType)
        ' N00024-25-F-0207: direct labor 50,600 and other direct costs 565.
        Assert.Equal(51165.0, Value(V, "N00024-25-F-0207", "Direct Costs"), 2)
        Assert.Equal(50600 * FringeRate, Value(V, "N00024-25-F-0207", "Labor and Fringe"), 2)
        Assert.Equal(52400.0, Value(V, "W912DY-25-F-0012", "Direct Costs"), 2)
        Assert.Empty(AppHost.Errors)
    End Sub

    <Fact>
    Public Sub G2_DirectCostsByJobChartGivesOneSlicePerJob()
        Dim V As ChartView = Open("DirectCostsByJobChart")
        Assert.Equal("Direct Costs by Contract", V.Text)
        Assert.Equal(Infragistics.UltraChart.Shared.Styles.ChartType.PieChart, V.UltraChart.ChartType)
        Assert.Equal(51165.0, Value(V, "N00024-25-F-0207", "Cost"), 2)
        Assert.Equal(31530.0, Value(V, "Subcontract 2025-07", "Cost"), 2)
    End Sub

    <Fact>
    Public Sub G3_RateTypeDatesAndJobsRebuildTheChart()
        Dim V As ChartView = Open("ContractCostsChart")
        ' The view is never reopened, so each assertion below passes only if the builder rebuilds
        ' the chart's DataSource after every change; the Provisional rate gives labor times 0.9 in
        ' place of FringeRate.
        AppHost.Run("view:SetRateType?Value=Provisional")
        Assert.Equal(50600 * 0.9, Value(V, "N00024-25-F-0207", "Labor and Fringe"), 2)
        V.Builder.DateRange = New DateRange(#10/1/2026#, #10/31/2026#)
        ' October alone gives 4,725 of direct costs for this job, against 51,165 over the full
        ' period.
        Assert.Equal(4725.0, Value(V, "N00024-25-F-0207", "Direct Costs"), 2)
        V.Builder.SelectedJobs = New List(Of Job) From {ReportTests.Job("Army Corps of Engineers:W912DY-25-F-0012")}
        ' After selecting one job, the table holds exactly that job's row.
        Assert.Equal({"W912DY-25-F-0012"}, Series(V).Rows.Cast(Of DataRow).Select(Function(R) CStr(R("Contract"))).ToArray)
        Assert.Equal(4000.0, Value(V, "W912DY-25-F-0012", "Direct Costs"), 2)
    End Sub

    <Fact>
    Public Sub ChartsNeedFeatureLevel99()
        Dim Charts As ChartManager = Services.GetService("ChartManager")
        Assert.Equal({"column_chart", "pie_chart"}, Charts.ChartList.Select(Function(C) C.ImageKey).OrderBy(Function(K) K).ToArray)
        Dim Images As New Resources.ResourceManager("CALTATEC.OBTELIN.Resources", GetType(MainForm).Assembly)
        ' Every chart's image key needs a matching "_32" resource in the main assembly.
        Assert.All(Charts.ChartList, Sub(C) Assert.NotNull(Images.GetObject(C.ImageKey & "_32")))
        ' At level 98 the list is empty and ShowChart opens no view.
        AppHost.Start(98)
        Assert.Empty(CType(Services.GetService("ChartManager"), ChartManager).ChartList)
        Assert.Null(Open("ContractCostsChart"))
    End Sub
End Class
