''' <summary>
''' Requests custom transaction detail for one job, limited to every account the model flags as
''' direct labor, grouped by customer with a fixed column set on accrual basis. When no direct-labor
''' account exists, OnBuildRequest returns False. That happens after the filters are written but
''' before row grouping and columns are added.
''' </summary>
Public Class DirectLaborSingleJobQuery
    Inherits Query

#Region " Properties "

    '--------------------------------------------------------
    Private _DateRange As DateRange
    Public Property DateRange As DateRange
        Get
            ' Creates a last-month range on first read, so the getter never returns Nothing.
            ' Assigning Nothing just resets it to last month on the next read.
            If _DateRange Is Nothing Then _DateRange = New DateRange(DateMacroEnum.LastMonth)
            Return _DateRange
        End Get
        Set(ByVal value As DateRange)
            _DateRange = value
        End Set
    End Property
    '--------------------------------------------------------
    Public Property JobId As String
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

        ' Counts the accounts written into the filter, so an empty direct-labor set can be
        ' detected after the loop.
        Dim qty As Integer = 0
        Request.PushElement("ReportAccountFilter")
        For Each acct As Account In Model.Accounts.FindAllFlag(ReportingCategoryFlags.DirectLabor)
            Request.Element("ListID", acct.id)
            qty += 1
        Next
        Request.PopElement()

        Request.PushElement("ReportEntityFilter")
        Request.Element("ListID", JobId)
        Request.PopElement()

        ' Zero means the account filter came out empty. The method returns False before any
        ' grouping, columns or basis are written.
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
        Request.Element("ReportBasis", "Accrual")
        Return True

    End Function
End Class
