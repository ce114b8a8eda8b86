''' <summary>
''' Time by job detail for one job, with one column per employee.
''' </summary>
Public Class JobTimeQuery
    Inherits Query


#Region "Properties"

    '--------------------------------------------------------
    Public Property DateRange As DateRange
    '--------------------------------------------------------
    Public Property JobId As String
    '--------------------------------------------------------

#End Region

    Public Overrides Function OnBuildRequest() As Boolean

        ' Assigns the default to the property itself, so it stays for later builds.
        If DateRange Is Nothing Then DateRange = New DateRange(DateMacroEnum.LastMonth)

        With Request
            .PushElement("TimeReportQueryRq")
            .Element("TimeReportType", "TimeByJobDetail")

            ' Unspecified means explicit From and To dates. Otherwise only the macro name is sent.
            If DateRange.Macro = DateMacroEnum.Unspecified Then
                .PushElement("ReportPeriod")
                .Element("FromReportDate", DateRange.FromReportDate)
                .Element("ToReportDate", DateRange.ToReportDate)
                .PopElement()
            Else
                .Element("ReportDateMacro", DateRange.MacroName)
            End If

            .PushElement("ReportEntityFilter")
            ' The layout below allows up to 100 ListIDs per filter. Only the one job is sent here.
            .Element("ListID", JobId)
            .PopElement()
            ' One column per employee, so each job's hours are split by who worked them.
            .Element("SummarizeColumnsBy", "Employee")
        End With

        Return True

    End Function

End Class

'From QBXML Docs
'<TimeReportQueryRq>
'    <TimeReportType> ANY ENUMERATION below [1] </TimeReportType>
'    <ReportDateMacro> ANY DATE MACRO [0..1] </ReportDateMacro>
'    <ReportPeriod> [0..1]
'        <FromReportDate>DATETYPE</FromReportDate> [0..1]
'        <ToReportDate>DATETYPE</ToReportDate> [0..1]
'    </ReportPeriod>
'    <ReportAccountFilter> [0..1]
'        ListID [0..100] </ReportAccountFilter>
'    <ReportEntityFilter> [0..1]
'        ListID [0..100] </ReportEntityFilter>
'    <ReportEmployeeFilter> [0..1]
'        ListID [0..100] </ReportEmployeeFilter>
'    <ReportItemFilter> [0..1]
'        ListID [0..100] </ReportItemFilter>
'    <ReportClassFilter> [0..1]
'        ListID [0..100] </ReportClassFilter>
'    <ReportBillableStatus>
'        <BillableStatus>BillableStatusTypeEnum</BillableStatus>
'        [0..1]
'    </ReportBillableStatus>
'    <SummarizeColumnsBy>ReportWeeks
'        or
'        <DateMacro>ANY DATE MACRO
'            </DateMacro>
'        or
'        Day
'        or
'        Week
'        or
'        BiWeek
'        or
'        SemiMonth
'        or
'        Month
'        or
'        Quarter
'        or
'        HalfYear
'        or
'        Year
'        or
'        ParentName
'        or
'        Employee
'        or
'        Item </SummarizeColumnsBy>
'</TimeReportQueryRq>
