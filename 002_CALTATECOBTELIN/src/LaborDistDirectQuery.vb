''' <summary>
''' Requests custom transaction detail for all direct-labor accounts across every job in the date
''' window, grouped by customer on accrual basis. OnBuildRequest returns False when the model has no
''' direct-labor account; that happens after the account filter is written but before grouping and
''' columns.
''' </summary>
Public Class LaborDistDirectQuery
    Inherits Query

#Region " Properties "

    '--------------------------------------------------------

    Private _DateRange As DateRange

    Public Property DateRange As DateRange
        Get
            ' Creates a last-month range on first read, so the getter never returns Nothing.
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

        ' Counts the flagged accounts written into the filter, so an empty set can be reported as
        ' False.
        Dim qty As Integer = 0
        Request.PushElement("ReportAccountFilter")
        For Each acct As Account In Model.Accounts.FindAllFlag(ReportingCategoryFlags.DirectLabor)
            Request.Element("ListID", acct.id)
            qty += 1
        Next
        Request.PopElement()

        ' With no direct-labor accounts the method stops here, before SummarizeRowsBy, columns or
        ' ReportBasis are added.
        If (qty = 0) Then
            Return False
        End If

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
