''' <summary>
''' Requests custom transaction detail for every account flagged as indirect labor or employee
''' bonus, grouped by account on accrual basis. Both account sets go into a single
''' ReportAccountFilter. OnBuildRequest returns False when neither flag matches any account, before
''' grouping and columns are written.
''' </summary>
Public Class LaborDistIndirectQuery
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

        Dim qty As Integer = 0
        Request.PushElement("ReportAccountFilter")
        For Each acct As Account In Model.Accounts.FindAllFlag(ReportingCategoryFlags.IndirectLabor)
            Request.Element("ListID", acct.id)
            qty += 1
        Next
        ' Bonus accounts are appended to the same filter block as indirect labor, and qty keeps
        ' counting across both loops.
        For Each acct As Account In Model.Accounts.FindAllFlag(ReportingCategoryFlags.EmployeeBonus)
            Request.Element("ListID", acct.id)
            qty += 1
        Next
        Request.PopElement()

        ' qty spans both loops, so this returns False only when no account carries either flag.
        If (qty = 0) Then
            Return False
        End If

        ' Grouping by account keeps indirect labor and bonus amounts on separate rows.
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
