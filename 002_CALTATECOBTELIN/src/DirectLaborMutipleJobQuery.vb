''' <summary>
''' Builds an accrual-basis custom transaction detail request limited to accounts flagged
''' DirectLabor in Model.Accounts and to the given jobs, with rows summarised by customer. Jobs has
''' no default, so it must be assigned before the request is built.
''' </summary>
Public Class DirectLaborMutipleJobQuery
    Inherits Query

    Private _DateRange As DateRange
    Private _Jobs As List(Of Job)

    Property DateRange() As DateRange
        Get
            ' A last-month range is created on first read when none was assigned.
            If _DateRange Is Nothing Then _DateRange = New DateRange(DateMacroEnum.LastMonth)
            Return _DateRange
        End Get
        Set(ByVal Value As DateRange)
            _DateRange = Value
        End Set
    End Property
    Property Jobs() As List(Of Job)
        Get
            Return _Jobs
        End Get
        Set(ByVal value As List(Of Job))
            _Jobs = value
        End Set
    End Property

    Public Overrides Function OnBuildRequest() As Boolean
        Request.PushElement("CustomDetailReportQueryRq")
        Request.Element("CustomDetailReportType", "CustomTxnDetail")
        If DateRange.Macro = DateMacroEnum.Custom Then
            Request.PushElement("ReportPeriod")
            Request.Element("FromReportDate", DateRange.FromReportDate)
            Request.Element("ToReportDate", DateRange.ToReportDate)
            Request.PopElement()
        Else
            Request.Element("ReportDateMacro", DateRange.MacroName)
        End If
        ' Counts the flagged accounts while writing them, so an empty selection can be detected
        ' once the filters are written.
        Dim AccountCount As Integer = 0
        Request.PushElement("ReportAccountFilter")
        For Each Account As Account In Model.Accounts.FindAllFlag(ReportingCategoryFlags.DirectLabor)
            Request.Element("ListID", Account.id)
            AccountCount += 1
        Next
        Request.PopElement()
        Request.PushElement("ReportEntityFilter")
        ' An empty job list writes an empty entity filter.
        For Each nextJob As Job In Jobs
            Request.Element("ListID", nextJob.id)
        Next
        Request.PopElement()
        ' With no DirectLabor accounts this returns False before the summary, column and basis
        ' elements are added.
        If AccountCount = 0 Then Return False

        Request.Element("SummarizeRowsBy", "Customer")
        Request.Element("IncludeColumn", "TxnType")
        Request.Element("IncludeColumn", "Date")
        Request.Element("IncludeColumn", "SourceName")
        Request.Element("IncludeColumn", "Item")
        Request.Element("IncludeColumn", "Quantity")
        Request.Element("IncludeColumn", "Amount")
        Request.Element("ReportBasis", "Accrual")

        Return True
    End Function

End Class
