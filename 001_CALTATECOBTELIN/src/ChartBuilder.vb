' Base class for charts drawn into the UltraChart hosted by a ChartView. InitParameters resets the
' shared parameters from the application services, then lets the subclass adjust them in
' OnInitParameters. Build sets the title and tooltip format, then runs ValidateParameters,
' Calculate and BuildChart in that order, stopping at the first one that returns False. After a
' successful build, changing DateRange, SelectedJobs or RateType rebuilds the chart at once. The
' Supports* properties tell callers which of these parameters a subclass uses.
Imports Infragistics
Imports Infragistics.UltraChart
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinChart
Imports Infragistics.Win.UltraWinToolbars
Imports CALTATEC.OBTELIN.Query


Public MustInherit Class ChartBuilder

    Protected _Title As String
    Protected _ReportBasis As String = "Accrual"
    Protected _ReportDate As Date
    Protected _DateRange As DateRange
    Protected _SelectedJobs As List(Of Job)
    Protected _RateType As RateTypeEnum
    ''' <summary>
    ''' Set only after ValidateParameters, Calculate and BuildChart all succeed, and never reset in
    ''' this class; until then, parameter setters store values without rebuilding.
    ''' </summary>
    Protected _IsBuilt As Boolean
    Protected _FeatureLevel As Integer
    Protected _ChartView As ChartView
    Protected _Chart As UltraChart

    Public Property Title() As String
        Get
            Return _Title
        End Get
        Set(ByVal Value As String)
            _Title = Value
        End Set
    End Property

    Public Property ReportDate() As Date
        Get
            Return _ReportDate
        End Get
        Set(ByVal Value As Date)
            _ReportDate = Value
        End Set
    End Property

    Public Property ReportBasis() As String
        Get
            Return _ReportBasis
        End Get
        Set(ByVal Value As String)
            _ReportBasis = Value
        End Set
    End Property

    Public ReadOnly Property FeatureLevel() As Integer
        Get
            Return _FeatureLevel
        End Get
    End Property

    Public Property DateRange() As DateRange
        Get
            Return _DateRange
        End Get
        Set(ByVal Value As DateRange)
            ' Stored on every assignment, even an unchanged one, so the next InitParameters starts
            ' from the last range the user picked.
            Services.Main.LastReportDate = Value
            ' This compares references, so a different DateRange object with equal values still
            ' counts as a change and triggers a rebuild.
            If Value IsNot _DateRange Then
                _DateRange = Value
                If _IsBuilt Then
                    ReBuild()
                End If
            End If
        End Set
    End Property

    Public Property SelectedJobs() As List(Of Job)
        Get
            ' Created lazily, so the getter never returns Nothing, even after Nothing was
            ' assigned.
            If _SelectedJobs Is Nothing Then
                _SelectedJobs = New List(Of Job)
            End If
            Return _SelectedJobs
        End Get
        Set(ByVal Value As List(Of Job))
            ' There is no change check here, unlike DateRange and RateType, so assigning the same
            ' list again still rebuilds a built chart.
            _SelectedJobs = Value
            If _IsBuilt Then
                ReBuild()
            End If
        End Set
    End Property

    Public Property RateType() As RateTypeEnum
        Get
            Return _RateType
        End Get
        Set(ByVal Value As RateTypeEnum)
            If Value <> _RateType Then
                _RateType = Value
                If _IsBuilt Then
                    ReBuild()
                End If
            End If
        End Set
    End Property

    Public Overridable ReadOnly Property SupportsDateRange As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overridable ReadOnly Property SupportsRateType As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overridable ReadOnly Property SupportsMultipleJobs As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overridable ReadOnly Property SupportsSingleJob As Boolean
        Get
            Return False
        End Get
    End Property

    Public Property ChartView() As ChartView
        Get
            Return _ChartView
        End Get
        Set(ByVal Value As ChartView)
            _ChartView = Value
        End Set
    End Property

    Public ReadOnly Property Chart() As UltraChart
        Get
            ' Needs ChartView to be set; Build checks for this before it touches Chart.
            Return _ChartView.UltraChart
        End Get
    End Property

    Public MustOverride Sub OnInitParameters()

    Public Sub InitParameters()
        _Title = "Report"
        _ReportBasis = "Accrual"
        _ReportDate = Now
        _DateRange = Services.Main.LastReportDate
        _SelectedJobs = Services.Model.SelectedJobs
        _RateType = RateTypeEnum.Actual
        _FeatureLevel = 0

        ' The hook runs after the defaults are set, so a subclass can override them, for example
        ' to replace the "Report" title.
        OnInitParameters()

    End Sub

    Public MustOverride Function Calculate() As Boolean

    Public MustOverride Function BuildChart() As Boolean
    Public Function Build() As Boolean
        If _ChartView Is Nothing Then Return False

        ' The title is applied before validation, so it changes even when the build later fails.
        ' DateRange must be set, or ToString fails.
        Chart.TitleTop.Text = Title & " - " & DateRange.ToString
        Chart.TitleTop.HorizontalAlign = StringAlignment.Center
        Chart.TitleTop.FontSizeBestFit = True
        Chart.Tooltips.FormatString = "<DATA_VALUE:#,##0.00>"

        If Not ValidateParameters() Then Return False
        If Not Calculate() Then Return False
        If Not BuildChart() Then Return False
        _IsBuilt = True
        Return True
    End Function

    Public Overridable Function ValidateParameters() As Boolean

        Return True

    End Function

    ''' <summary>
    ''' The result of Build is ignored here, so a failed rebuild leaves _IsBuilt as it was.
    ''' </summary>
    Public Overridable Sub ReBuild()
        Build()
    End Sub


End Class
