''' <summary>
''' Builds the request for a time report summarised by job over a date range, which defaults to last
''' month. OnBuildRequest writes one TimeReportQueryRq element into the base class's _Request. Each
''' PushElement is matched by a PopElement so the element nesting stays balanced.
''' </summary>
Public Class TimeReportQuery
    Inherits Query

    Public Sub New()
        MyBase.New()
    End Sub

    Private _DateRange As DateRange

    Public Property DateRange As DateRange
        Get
            Return _DateRange
        End Get
        Set(value As DateRange)
            _DateRange = value
        End Set
    End Property

    Public Overrides Function OnBuildRequest() As Boolean
        If _DateRange Is Nothing Then
            _DateRange = New DateRange(DateMacroEnum.LastMonth)
        End If

        _Request.PushElement("TimeReportQueryRq")
        _Request.Element("TimeReportType", "TimeByJobSummary")

        ' A NONE macro means explicit from and to dates; any other macro is sent by name alone.
        If _DateRange.Macro = DateMacroEnum.NONE Then
            _Request.PushElement("ReportPeriod")
            _Request.Element("FromReportDate", _DateRange.FromReportDate)
            _Request.Element("ToReportDate", _DateRange.ToReportDate)
            _Request.PopElement()
        Else
            _Request.Element("ReportDateMacro", _DateRange.MacroName)
        End If

        _Request.Element("IncludeSubcolumns", "true")

        _Request.PopElement()
        Return True
    End Function
End Class
