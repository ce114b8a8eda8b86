''' <summary>
''' Requests a balance sheet compared with the prior year, optionally limited to chosen account
''' types, and totals its rows into a table of current and prior balances keyed by account name.
''' OnBuildRequest writes the date range and type filter. LoadData runs Execute and then
''' ParseResults, which reads Response and adds each mapped account's balances into AccountData.
''' </summary>
Public Class BalanceSheetComparisonQuery
    Inherits Query

    Private _DateRange As DateRange
    Private _AccountTypes As List(Of AccountTypeEnum)
    Private _AccountData As DataTable

    Public Sub New()

        _AccountData = New DataTable
        _AccountData.Columns.Add("id", GetType(String))
        _AccountData.Columns.Add("Current", GetType(Double))
        _AccountData.Columns.Add("Prior", GetType(Double))
        ' The primary key on id lets ParseResults locate an existing row with Rows.Find and add to
        ' it instead of inserting a duplicate.
        _AccountData.PrimaryKey = New DataColumn() {_AccountData.Columns("id")}
    End Sub

    Property DateRange() As DateRange
        Get
            Return _DateRange
        End Get
        Set(ByVal Value As DateRange)
            _DateRange = Value
        End Set
    End Property
    ReadOnly Property AccountTypes() As List(Of AccountTypeEnum)
        Get
            ' Created on first read so callers can add types without assigning a list; an empty
            ' list sends no account filter.
            If _AccountTypes Is Nothing Then _AccountTypes = New List(Of AccountTypeEnum)
            Return _AccountTypes
        End Get
    End Property


    Public Overrides Function OnBuildRequest() As Boolean
        ' An unset range defaults to this year.
        If _DateRange Is Nothing Then _DateRange = New DateRange(DateMacroEnum.ThisYear)
        _Request.PushElement("GeneralSummaryReportQueryRq")
        _Request.Element("GeneralSummaryReportType", "BalanceSheetPrevYearComp")
        If _DateRange.Macro = DateMacroEnum.Custom Then
            _Request.PushElement("ReportPeriod")
            _Request.Element("FromReportDate", _DateRange.FromReportDate)
            _Request.Element("ToReportDate", DateRange.ToReportDate)
            _Request.PopElement()
        Else
            _Request.Element("ReportDateMacro", _DateRange.MacroName)
        End If
        If AccountTypes.Count > 0 Then
            _Request.PushElement("ReportAccountFilter")
            For Each AccountType As AccountTypeEnum In AccountTypes
                ' Each type is sent by its enum member name.
                _Request.Element("AccountTypeFilter", [Enum].GetName(GetType(AccountTypeEnum), AccountType))
            Next
            _Request.PopElement()
        End If
        _Request.Element("ReportDetailLevelFilter", "All")
        _Request.Element("ReportBasis", "Accrual")
        _Request.PopElement()
        Return True
    End Function
    Public ReadOnly Property AccountData() As DataTable
        Get
            Return _AccountData
        End Get
    End Property



    Public Sub LoadData()
        Execute()
        ParseResults()
    End Sub


    Private Sub ParseResults()
        If Response Is Nothing Then Exit Sub
        ' The absolute path selects only DataRow elements directly under ReportData, so subtotal,
        ' total and text rows are never read.
        For Each DataRow As Xml.XmlElement In Response.SelectNodes("/QBXML/QBXMLMsgsRs/GeneralSummaryReportQueryRs/ReportRet/ReportData/DataRow")
            Dim FullName As String = XMLUtil.NodeValue(DataRow, "RowData/@value", "")
            If Not String.IsNullOrEmpty(FullName) Then
                Dim AccountName As String = DataCache.AccountNameIndex.Find(FullName)
                If Not String.IsNullOrEmpty(AccountName) Then
                    ' Column 2 holds the current balance and column 3 the prior one; a missing
                    ' value counts as 0.
                    Dim CurrentBalance As Double = XMLUtil.NodeValue(Of Double)(DataRow, "ColData[@colID='2']/@value", 0)
                    Dim PriorBalance As Double = XMLUtil.NodeValue(Of Double)(DataRow, "ColData[@colID='3']/@value", 0)
                    ' Rows accumulate, because the table is never cleared: when Find returns a
                    ' name already in the table, or LoadData runs again, balances are added, e.g.
                    ' 100/80 then 50/20 gives Current 150 and Prior 100.
                    Dim CachedAccountRow As DataRow = _AccountData.Rows.Find(AccountName)
                    If CachedAccountRow Is Nothing Then
                        _AccountData.Rows.Add(AccountName, CurrentBalance, PriorBalance)
                    Else
                        CachedAccountRow("Current") += CurrentBalance
                        CachedAccountRow("Prior") += PriorBalance
                    End If
                End If
            End If
        Next
    End Sub

End Class
