''' <summary>
''' Retrieve all transactions for any given account, optionally for a limited date range.
''' The transactions are summarized by account, two rows for each item on each journal entry (debit and credit)
''' </summary>
''' <remarks>
''' </remarks>
Public Class AccountTransactionsQuery
    Inherits Query

    ''' <summary>
    ''' Builds an accrual-basis custom transaction detail request for one account, with rows
    ''' summarised by a configurable field and fixed columns for type, date, source, item, quantity
    ''' and amount. Callers set AccountId, and optionally DateRange and SummarizeRowsBy, before the
    ''' request is built, since OnBuildRequest reads them.
    ''' </summary>
    Private _DateRange As DateRange
    Private _AccountId As String
    Private _SummarizeRowsBy As String

    Public Sub New()
        ' Rows are summarised by item type unless the caller changes this.
        SummarizeRowsBy = "ItemType"
    End Sub

    Property DateRange() As DateRange
        Get
            ' The getter creates a last-month range on first read, so OnBuildRequest never sees
            ' Nothing.
            If _DateRange Is Nothing Then _DateRange = New DateRange(DateMacroEnum.LastMonth)
            Return _DateRange
        End Get
        Set(ByVal Value As DateRange)
            _DateRange = Value
        End Set
    End Property
    Property AccountId() As String
        Get
            Return _AccountId
        End Get
        Set(value As String)
            _AccountId = value
        End Set
    End Property
    Property SummarizeRowsBy As String
        Get
            Return _SummarizeRowsBy
        End Get
        Set(value As String)
            _SummarizeRowsBy = value
        End Set
    End Property


    Public Overrides Function OnBuildRequest() As Boolean

        Request.PushElement("CustomDetailReportQueryRq")
        Request.Element("CustomDetailReportType", "CustomTxnDetail")
        ' A custom range sends explicit dates in ReportPeriod; other macros send only their name.
        If DateRange.Macro = DateMacroEnum.Custom Then
            Request.PushElement("ReportPeriod")
            Request.Element("FromReportDate", DateRange.FromReportDate)
            Request.Element("ToReportDate", DateRange.ToReportDate)
            Request.PopElement()
        Else
            Request.Element("ReportDateMacro", DateRange.MacroName)
        End If
        Request.PushElement("ReportAccountFilter")
        Request.Element("ListID", AccountId)
        Request.PopElement()
        Request.Element("SummarizeRowsBy", SummarizeRowsBy)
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
