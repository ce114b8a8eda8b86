''' <summary>
''' Builds a custom transaction detail report request whose date window, account and job filters,
''' row grouping and column list all come from settable properties. OnBuildRequest opens a
''' CustomDetailReportQueryRq element on the inherited Request writer. It then writes either
''' explicit dates or a date macro, adds the optional filter blocks, and closes the element it
''' opened. OnBuildRequest reads every property directly, so callers set them before the request is
''' built.
''' </summary>
Public Class CustomDetailQuery
    Inherits Query

#Region " Properties "

    '--------------------------------------------------------
    Private _DateRange As New DateRange(DateMacroEnum.LastYear)

    Public Property DateRange As DateRange
        Get
            Return _DateRange
        End Get
        Set(ByVal value As DateRange)
            _DateRange = value
        End Set
    End Property
    '--------------------------------------------------------
    Private _Accounts As List(Of Account)
    Public Property Accounts As List(Of Account)
        Get
            Return _Accounts
        End Get
        Set(ByVal value As List(Of Account))
            _Accounts = value
        End Set
    End Property
    '--------------------------------------------------------
    Private _Jobs As List(Of Job)
    Public Property Jobs As List(Of Job)
        Get
            Return _Jobs
        End Get
        Set(ByVal value As List(Of Job))
            _Jobs = value
        End Set
    End Property
    '--------------------------------------------------------
    Private _IncludeColumns As String() = New String() {"Account", "TxnType", "Date", "SourceName", "Item", "Quantity", "Amount"}
    Public Property IncludeColumns As String()
        Get
            Return _IncludeColumns
        End Get
        Set(ByVal value As String())
            _IncludeColumns = value
        End Set
    End Property
    '--------------------------------------------------------
    Private _SummarizeRowsBy As String
    Public Property SummarizeRowsBy As String
        Get
            Return _SummarizeRowsBy
        End Get
        Set(ByVal value As String)
            _SummarizeRowsBy = value
        End Set
    End Property
    '--------------------------------------------------------

#End Region

    Public Overrides Function OnBuildRequest() As Boolean
        Request.PushElement("CustomDetailReportQueryRq")
        Request.Element("CustomDetailReportType", "CustomTxnDetail")

        ' An Unspecified macro means the explicit From/To dates are sent. Any other macro is sent
        ' by name only, and the dates are left out.
        If DateRange.Macro = DateMacroEnum.Unspecified Then
            Request.PushElement("ReportPeriod")
            Request.Element("FromReportDate", DateRange.FromReportDate)
            Request.Element("ToReportDate", DateRange.ToReportDate)
            Request.PopElement()
        Else
            Request.Element("ReportDateMacro", DateRange.MacroName)
        End If

        ' When the list is Nothing or empty, the whole filter block is left out rather than sent
        ' empty. Jobs are handled the same way below.
        If _Accounts IsNot Nothing AndAlso _Accounts.Count > 0 Then
            Request.PushElement("ReportAccountFilter")
            For Each acct As Account In _Accounts
                Request.Element("ListID", acct.id)
            Next
            Request.PopElement()
        End If

        If _Jobs IsNot Nothing AndAlso _Jobs.Count > 0 Then
            Request.PushElement("ReportEntityFilter")
            For Each job As Job In _Jobs
                Request.Element("ListID", job.id)
            Next
            Request.PopElement()
        End If

        Request.Element("SummarizeRowsBy", SummarizeRowsBy)

        For Each col As String In IncludeColumns
            Request.Element("IncludeColumn", col)
        Next

        ' Closes CustomDetailReportQueryRq. Every PushElement above has a matching PopElement
        ' before this, so the nesting stays balanced.
        Request.PopElement()
        Return True

    End Function
End Class
