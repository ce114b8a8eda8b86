''' <summary>
''' Requests custom transaction detail for exactly one account and one job, passing AccountId and
''' JobId as single ListID filters. Rows are grouped by customer with a fixed column set on accrual
''' basis. The date window falls back to last month when unset.
''' </summary>
Public Class JobAccountDetailQuery
    Inherits Query

#Region " Properties "

    '--------------------------------------------------------

    Private _DateRange As DateRange
    Public Property AccountId As String
    Public Property JobId As String

    Public Property DateRange As DateRange
        Get
            ' Lazily creates a last-month range, so OnBuildRequest can read Macro without a null
            ' check.
            If _DateRange Is Nothing Then _DateRange = New DateRange(DateMacroEnum.LastMonth)
            Return _DateRange
        End Get
        Set(ByVal value As DateRange)
            _DateRange = value
        End Set
    End Property

    '--------------------------------------------------------

#End Region

    Public Overrides Function OnBuildRequest() As Boolean
        Request.PushElement("CustomDetailReportQueryRq")
        Request.Element("CustomDetailReportType", "CustomTxnDetail")

        If DateRange.Macro = DateMacroEnum.Unspecified Then
            Request.PushElement("ReportPeriod")
            Request.Element("FromReportDate", DateRange.FromReportDate)
            Request.Element("ToReportDate", DateRange.ToReportDate)
            Request.PopElement()
        Else
            Request.Element("ReportDateMacro", DateRange.MacroName)
        End If

        ' Both filter blocks are written unconditionally, whatever AccountId and JobId hold.
        Request.PushElement("ReportAccountFilter")
        Request.Element("ListID", AccountId)
        Request.PopElement()

        Request.PushElement("ReportEntityFilter")
        Request.Element("ListID", JobId)
        Request.PopElement()

        ' Rows are grouped by customer; the six IncludeColumn entries that follow fix the report's
        ' column set.
        Request.Element("SummarizeRowsBy", "Customer")

        Request.Element("IncludeColumn", "TxnType")
        Request.Element("IncludeColumn", "Date")
        Request.Element("IncludeColumn", "SourceName")
        Request.Element("IncludeColumn", "Item")
        Request.Element("IncludeColumn", "Quantity")
        Request.Element("IncludeColumn", "Amount")

        _Request.Element("ReportBasis", "Accrual")
        Return True
    End Function
End Class
