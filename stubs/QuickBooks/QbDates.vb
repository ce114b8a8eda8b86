' Stand-in for QuickBooks (a host program that cannot run here), answering from a company data
' file: qbXML date macros and report periods. Weeks run Sunday to Saturday; fiscal macros start at
' CompanyRet/FirstMonthFiscalYear; "All" has no limits (Date.MinValue .. Date.MaxValue).
Imports System.Globalization
Imports System.Xml.Linq

Friend Structure Period
    Public From As Date
    Public [To] As Date
    Public Sub New(f As Date, t As Date)
        From = f.Date
        [To] = t.Date
    End Sub
    Public Function Contains(d As Date) As Boolean
        Return d >= From AndAlso d <= [To]
    End Function
    Public Shared ReadOnly All As New Period(Date.MinValue, Date.MaxValue)
End Structure

Friend Module QbDates
    Public ReadOnly Macros As String() = {
        "All", "Today", "ThisWeek", "ThisWeekToDate", "ThisMonth", "ThisMonthToDate",
        "ThisCalendarQuarter", "ThisCalendarQuarterToDate", "ThisFiscalQuarter", "ThisFiscalQuarterToDate",
        "ThisCalendarYear", "ThisCalendarYearToDate", "ThisFiscalYear", "ThisFiscalYearToDate",
        "Yesterday", "LastWeek", "LastWeekToDate", "LastMonth", "LastMonthToDate",
        "LastCalendarQuarter", "LastCalendarQuarterToDate", "LastFiscalQuarter", "LastFiscalQuarterToDate",
        "LastCalendarYear", "LastCalendarYearToDate", "LastFiscalYear", "LastFiscalYearToDate",
        "NextWeek", "NextFourWeeks", "NextMonth", "NextCalendarQuarter", "NextCalendarYear",
        "NextFiscalQuarter", "NextFiscalYear"}

    ''' <summary>QBSTUB_LENIENT_MACROS=1: the project's own macro names mapped to qbXML ones
    ''' ("~" names are computed here only; QuickBooks has no such macro).</summary>
    Public ReadOnly LenientMacros As New Dictionary(Of String, String) From {
        {"ThisQuarter", "ThisCalendarQuarter"}, {"ThisQuarterToDate", "ThisCalendarQuarterToDate"},
        {"ThisYear", "ThisCalendarYear"}, {"ThisYearToDate", "ThisCalendarYearToDate"},
        {"LastQuarter", "LastCalendarQuarter"}, {"LastQuarterToDate", "LastCalendarQuarterToDate"},
        {"LastYear", "LastCalendarYear"}, {"LastYearToDate", "LastCalendarYearToDate"},
        {"ReportTaxYear", "LastCalendarYear"}, {"LastTaxYear", "LastCalendarYear"},
        {"CurrentMonth", "ThisMonth"}, {"CurrentFiscalMonth", "ThisMonth"}, {"LastBillingBalance", "LastMonth"},
        {"BudgetYear", "NextCalendarYear"}, {"TwelveMonth", "~TwelveMonth"}, {"SlidingLast30Days", "~SlidingLast30Days"}}

    Private Function MonthStart(d As Date) As Date
        Return New Date(d.Year, d.Month, 1)
    End Function

    ''' <summary>Start of the 3-month or 12-month block holding d, blocks starting at firstMonth.</summary>
    Private Function BlockStart(d As Date, firstMonth As Integer, months As Integer) As Date
        Dim offset As Integer = ((d.Month - firstMonth) Mod 12 + 12) Mod 12
        Return MonthStart(d).AddMonths(-(offset Mod months))
    End Function

    Public Function MacroPeriod(macro As String, today As Date, fiscalMonth As Integer) As Period
        Dim t As Date = today.Date
        Dim sunday As Date = t.AddDays(-CInt(t.DayOfWeek))
        Dim scope As String = "Calendar"
        Dim m As String = macro
        If m.Contains("Fiscal") Then scope = "Fiscal" : m = m.Replace("Fiscal", "Calendar")
        Dim fm As Integer = If(scope = "Fiscal", fiscalMonth, 1)
        Dim q As Date = BlockStart(t, fm, 3)
        Dim y As Date = BlockStart(t, fm, 12)
        Select Case m
            Case "All" : Return Period.All
            Case "Today" : Return New Period(t, t)
            Case "Yesterday" : Return New Period(t.AddDays(-1), t.AddDays(-1))
            Case "ThisWeek" : Return New Period(sunday, sunday.AddDays(6))
            Case "ThisWeekToDate" : Return New Period(sunday, t)
            Case "ThisMonth" : Return New Period(MonthStart(t), MonthStart(t).AddMonths(1).AddDays(-1))
            Case "ThisMonthToDate" : Return New Period(MonthStart(t), t)
            Case "ThisCalendarQuarter" : Return New Period(q, q.AddMonths(3).AddDays(-1))
            Case "ThisCalendarQuarterToDate" : Return New Period(q, t)
            Case "ThisCalendarYear" : Return New Period(y, y.AddYears(1).AddDays(-1))
            Case "ThisCalendarYearToDate" : Return New Period(y, t)
            Case "LastWeek" : Return New Period(sunday.AddDays(-7), sunday.AddDays(-1))
            Case "LastWeekToDate" : Return New Period(sunday.AddDays(-7), t.AddDays(-7))
            Case "LastMonth" : Return New Period(MonthStart(t).AddMonths(-1), MonthStart(t).AddDays(-1))
            Case "LastMonthToDate" : Return New Period(MonthStart(t).AddMonths(-1), t.AddMonths(-1))
            Case "LastCalendarQuarter" : Return New Period(q.AddMonths(-3), q.AddDays(-1))
            Case "LastCalendarQuarterToDate" : Return New Period(q.AddMonths(-3), t.AddMonths(-3))
            Case "LastCalendarYear" : Return New Period(y.AddYears(-1), y.AddDays(-1))
            Case "LastCalendarYearToDate" : Return New Period(y.AddYears(-1), t.AddYears(-1))
            Case "NextWeek" : Return New Period(sunday.AddDays(7), sunday.AddDays(13))
            Case "NextFourWeeks" : Return New Period(sunday.AddDays(7), sunday.AddDays(34))
            Case "NextMonth" : Return New Period(MonthStart(t).AddMonths(1), MonthStart(t).AddMonths(2).AddDays(-1))
            Case "NextCalendarQuarter" : Return New Period(q.AddMonths(3), q.AddMonths(6).AddDays(-1))
            Case "NextCalendarYear" : Return New Period(y.AddYears(1), y.AddYears(2).AddDays(-1))
            Case "~TwelveMonth" : Return New Period(MonthStart(t).AddMonths(-12), MonthStart(t).AddDays(-1))
            Case "~SlidingLast30Days" : Return New Period(t.AddDays(-30), t)
        End Select
        ' A macro this stub does not recognise yields the unlimited All period, whereas QuickBooks
        ' rejects a ReportDateMacro value outside its enumeration with an error status instead of
        ' running the report.
        Return Period.All
    End Function

    Private Function ParseDate(el As XElement, open As Date) As Date
        If el Is Nothing OrElse String.IsNullOrEmpty(el.Value) Then Return open
        Return Date.ParseExact(el.Value.Trim, "yyyy-MM-dd", CultureInfo.InvariantCulture)
    End Function

    ''' <summary>ReportPeriod / TxnDateRangeFilter (explicit, open-ended allowed) or a macro; All when none.</summary>
    Public Function RequestPeriod(cf As CompanyFile, rq As XElement) As Period
        Dim rp As XElement = If(rq.Element("ReportPeriod"), rq.Element("TxnDateRangeFilter"))
        Dim macro As String = CStr(rq.Element("ReportDateMacro"))
        If rp IsNot Nothing Then
            If rp.Element("DateMacro") IsNot Nothing Then
                macro = CStr(rp.Element("DateMacro"))
            Else
                Return New Period(ParseDate(If(rp.Element("FromReportDate"), rp.Element("FromTxnDate")), Date.MinValue),
                                  ParseDate(If(rp.Element("ToReportDate"), rp.Element("ToTxnDate")), Date.MaxValue))
            End If
        End If
        If String.IsNullOrEmpty(macro) Then Return Period.All
        Return MacroPeriod(macro, cf.Today, cf.FirstFiscalMonth)
    End Function
End Module
