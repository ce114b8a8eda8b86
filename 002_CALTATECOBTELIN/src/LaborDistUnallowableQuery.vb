''' <summary>
''' Builds an accrual-basis custom transaction detail request covering the accounts flagged
''' UnallowableLabor in Model.Accounts, over a date range that defaults to last month, with rows
''' summarised by account.
''' </summary>
Public Class LaborDistUnallowableQuery
    Inherits Query

    Private _DateRange As DateRange

    Property DateRange() As DateRange
        Get
            If _DateRange Is Nothing Then _DateRange = New DateRange(DateMacroEnum.LastMonth)
            Return _DateRange
        End Get
        Set(ByVal Value As DateRange)
            _DateRange = Value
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
        ' Tracks how many flagged accounts were written into the filter.
        Dim AccountCount As Integer = 0
        Request.PushElement("ReportAccountFilter")
        For Each Account As Account In Model.Accounts.FindAllFlag(ReportingCategoryFlags.UnallowableLabor)
            Request.Element("ListID", Account.id)
            AccountCount += 1
        Next
        Request.PopElement()
        ' No flagged accounts means an empty account filter, so this returns False before the
        ' summary, column and basis elements are added.
        If AccountCount = 0 Then Return False

        ' Unlike the direct labor requests, rows group by account rather than by customer.
        Request.Element("SummarizeRowsBy", "Account")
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
