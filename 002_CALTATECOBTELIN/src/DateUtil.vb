''' <summary>
''' Provides date helpers for month names, fiscal years, budget years and counts of weekdays. The
''' fiscal-year functions build on CurrentFiscalYear, which reads the system clock, and they return
''' DateRange values. The GetWorkingDays overloads all funnel into the version that takes a pair of
''' dates.
''' </summary>
Public Class DateUtil

    ''' <summary>
    ''' Numbers count only from 1 to 12; otherwise the first three letters decide, ignoring case. So
    ''' "September", "Sept" and "9" all give 9, while "13", "3.0" or "Ma" give the default.
    ''' </summary>
    Public Shared Function ParseMonthName(Name As String, Optional DefaultValue As Integer = 0) As Integer
        If Name Is Nothing OrElse String.IsNullOrEmpty(Name) Then
            Return DefaultValue
        End If

        If IsNumeric(Name) Then
            Dim Val As Integer
            If Not Integer.TryParse(Name, Val) Then
                Return DefaultValue
            End If
            If Val >= 1 AndAlso Val <= 12 Then
                Return Val
            Else
                Return DefaultValue
            End If
        End If

        If Name.Length < 3 Then
            Return DefaultValue
        End If

        Select Case Name.Substring(0, 3).ToLower()
            Case "jan"
                Return 1
            Case "feb"
                Return 2
            Case "mar"
                Return 3
            Case "apr"
                Return 4
            Case "may"
                Return 5
            Case "jun"
                Return 6
            Case "jul"
                Return 7
            Case "aug"
                Return 8
            Case "sep"
                Return 9
            Case "oct"
                Return 10
            Case "nov"
                Return 11
            Case "dec"
                Return 12
            Case Else
                Return DefaultValue
        End Select
    End Function
    ''' <summary>
    ''' StartMonth must be 1 to 12, or the Date constructor throws. With StartMonth 10 and a current
    ''' month of 3, the range runs from October 1 of last year to September 30 of this year; from
    ''' month 10 onward, it starts this year.
    ''' </summary>
    Public Shared Function CurrentFiscalYear(StartMonth As Integer) As DateRange
        Dim Month As Integer = Now.Month
        Dim Year As Integer = Now.Year

        Dim StartDate As Date
        Dim EndDate As Date

        If Month < StartMonth Then
            StartDate = New Date(Year - 1, StartMonth, 1)
            EndDate = New Date(Year, StartMonth, 1).AddDays(-1)
        Else
            StartDate = New Date(Year, StartMonth, 1)
            EndDate = New Date(Year + 1, StartMonth, 1).AddDays(-1)
        End If

        Return New DateRange(StartDate, EndDate)
    End Function
    ''' <summary>
    ''' The range ends the day before the current fiscal year starts and begins one year before that
    ''' start.
    ''' </summary>
    Public Shared Function LastFiscalYear(StartMonth As Integer) As DateRange
        Dim Range As DateRange = CurrentFiscalYear(StartMonth)

        Dim StartDate As Date = Range.Start.AddYears(-1)
        Dim EndDate As Date = Range.Start.AddDays(-1)

        Return New DateRange(StartDate, EndDate)
    End Function
    Public Shared Function ShiftYear(Range As DateRange, Increment As Integer) As DateRange
        Return New DateRange(Range.Start.AddYears(Increment), Range.End.AddYears(Increment))
    End Function
    ''' <summary>
    ''' The year ending on EndDate starts on the day after that date one year back, so a June 30 end
    ''' gives a July 1 start.
    ''' </summary>
    Public Shared Function FiscalYear(EndDate As Date) As DateRange
        Return New DateRange(EndDate.AddDays(1).AddYears(-1), EndDate)
    End Function

    ''' <summary>
    ''' Values below 100 are taken as years after 2000, so "24" gives 2024. Text that is empty, not
    ''' numeric or not a whole number gives 0.
    ''' </summary>
    Public Shared Function ParseBudgetYear(Value As String) As Integer
        If String.IsNullOrEmpty(Value) Then
            Return 0
        End If

        If Not IsNumeric(Value) Then
            Return 0
        End If

        Try
            Dim I As Integer = Integer.Parse(Value)
            If I < 100 Then
                I = 2000 + I
            End If
            Return I
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Endpoints that fall on a weekend move to the nearest weekday inside the range. Only
    ''' Saturdays and Sundays are excluded, not holidays.
    ''' </summary>
    Public Shared Function GetWorkingDays(StartDate As Date, EndDate As Date) As Integer
        If StartDate.DayOfWeek = DayOfWeek.Saturday Then
            StartDate = StartDate.AddDays(2)
        ElseIf StartDate.DayOfWeek = DayOfWeek.Sunday Then
            StartDate = StartDate.AddDays(1)
        End If

        If EndDate.DayOfWeek = DayOfWeek.Saturday Then
            EndDate = EndDate.AddDays(-1)
        ElseIf EndDate.DayOfWeek = DayOfWeek.Sunday Then
            EndDate = EndDate.AddDays(-2)
        End If

        'find the number of days inclusive
        Dim Days As Integer = Math.Floor(EndDate.Subtract(StartDate).TotalDays) + 1

        'find number of full work weeks and remainder
        Dim WorkingDays As Integer
        Dim Remainder As Integer

        WorkingDays = (Days \ 7) * 5       'use integer divide
        Remainder = Days Mod 7

        'add in the remainder days
        If Remainder > 0 AndAlso EndDate.DayOfWeek < StartDate.DayOfWeek Then
            Return WorkingDays + (Remainder - 2)
        Else
            Return WorkingDays + Remainder
        End If
    End Function
    Public Shared Function GetWorkingDays(Range As DateRange) As Integer
        Return GetWorkingDays(Range.Start, Range.End)
    End Function
    Public Shared Function GetWorkingDays(Year As Integer) As Integer
        If Year < 1900 OrElse Year > 3000 Then
            'failsafe to avoid browser issues on web
            Year = Date.Today.Year
        End If
        Dim StartDate As New Date(Year, 1, 1)
        Dim EndDate As New Date(Year, 12, 31)

        Return GetWorkingDays(StartDate, EndDate)
    End Function
End Class
