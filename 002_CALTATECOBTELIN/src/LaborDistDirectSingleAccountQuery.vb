''' <summary>
''' Builds an accrual-basis custom transaction detail request for a single account over a date
''' range, with rows summarised by customer and fixed type, date, source, item, quantity and amount
''' columns. Account must be assigned before building, because its id is read unconditionally.
''' </summary>
Public Class LaborDistDirectSingleAccountQuery
    Inherits Query

    Private _DateRange As DateRange
    Private _Account As Account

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
    Property Account() As Account
        Get
            Return _Account
        End Get
        Set(value As Account)
            _Account = value
        End Set
    End Property
    Public Overrides Function OnBuildRequest() As Boolean
        Request.PushElement("CustomDetailReportQueryRq")
        Request.Element("CustomDetailReportType", "CustomTxnDetail")
        ' Custom ranges send explicit dates in ReportPeriod; any other macro is sent by name.
        If DateRange.Macro = DateMacroEnum.Custom Then
            Request.PushElement("ReportPeriod")
            Request.Element("FromReportDate", DateRange.FromReportDate)
            Request.Element("ToReportDate", DateRange.ToReportDate)
            Request.PopElement()
        Else
            Request.Element("ReportDateMacro", DateRange.MacroName)
        End If
        Request.PushElement("ReportAccountFilter")
        Request.Element("ListID", Account.id)
        Request.PopElement()
        ' Summarising by customer splits the account's transactions per customer.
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
