' Supplies several helper types. SubtotalStack tracks nested groups of row numbers. DateRange can
' hold fixed dates or compute them from a named period relative to the current clock. DataCache
' stores numeric amounts keyed by cache type, date range and identifiers. DateRange.DateKey links
' the last two: DataCache builds each entry key from it and clears entries by matching it.
' ListIndex only holds the action passed to its constructor.
Imports System
Imports System.Web
Imports System.Collections
Imports System.Collections.Generic

Imports System.Math
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Windows.Forms
Imports System.ComponentModel



''' <summary>
''' Keeps the Resolver passed to the constructor and exposes it read-only.
''' </summary>
Public Class ListIndex(Of KeyType, ItemType)
    Private _Key As New Dictionary(Of KeyType, Integer)
    Private _List As ListBase(Of ItemType)
    Private _Resolver As Action(Of ItemType)

    Public Sub New(ByVal List As ListBase(Of ItemType), Resolver As System.Action(Of ItemType))
        _Resolver = Resolver
    End Sub

    Public ReadOnly Property Resolver As Action(Of ItemType)
        Get
            Return _Resolver
        End Get
    End Property

    Public Sub test()
    End Sub
End Class

#Region "Compound Lists"

''' <summary>
''' Current is the innermost open group, and Stack holds the groups enclosing it, with the outermost
''' at the bottom.
''' </summary>
Public Class SubtotalStack
    Private Current As IntegerRange

    Private Stack As New Stack(Of IntegerRange)

    ''' <summary>
    ''' Opening a group while another is open pushes the open one, so groups nest. This overload
    ''' also adds Row to the new group.
    ''' </summary>
    Public Sub BeginGroup(Name As String, Row As Integer)
        If Current IsNot Nothing Then Stack.Push(Current)
        Current = New IntegerRange(Name)
        Current.Add(Row)
    End Sub

    Public Sub BeginGroup(Name As String)
        If Current IsNot Nothing Then Stack.Push(Current)
        Current = New IntegerRange(Name)
    End Sub

    ''' <summary>
    ''' Rows that arrive while no group is open are dropped.
    ''' </summary>
    Public Sub ContinueGroup(Row As Integer)
        If Current IsNot Nothing Then Current.Add(Row)
    End Sub

    ''' <summary>
    ''' Requires an open group: with Current at Nothing, the Clone call throws
    ''' NullReferenceException. The closed group's clone is returned, and Row goes to the enclosing
    ''' group, not the closed one. Take BeginGroup("A", 1), BeginGroup("B", 2), ContinueGroup(3),
    ''' EndGroup(4): the result is B, which received 2 and 3, and A becomes current again and
    ''' receives 4. Closing the outermost group leaves nothing open.
    ''' </summary>
    Public Function EndGroup(Row As Integer) As IntegerRange
        Dim R As IntegerRange = Current.Clone
        If Stack.Count > 0 Then
            Current = Stack.Pop()
            Current.Add(Row)
            Return R
        Else
            Current = Nothing
            Return R
        End If
    End Function
End Class

#End Region

#Region "Date ranges"

''' <summary>
''' Holds a start and end plus the macro they came from. A named macro recomputes the dates, while
''' assigning Start or End directly switches the macro to Custom. Every constructor and setter ends
''' by refreshing _DateKey, so DateKey matches the stored dates.
''' </summary>
Public Class DateRange
    Private _Start As Date
    Private _End As Date
    Private _Macro As DateMacroEnum
    Private _DateKey As String

    ''' <summary>
    ''' With Custom the dates stay at Date.MinValue, so IsEmpty is true and the key becomes "none".
    ''' </summary>
    Public Sub New(Macro As DateMacroEnum)
        Me.Macro = Macro
        SetDateKey()
    End Sub

    Public Sub New(Start As Date, [End] As Date)
        ' Arguments are accepted in either order: a start on the 10th and an end on the 1st are
        ' swapped, giving Start the 1st and End the 10th. Setting Macro to Custom afterwards keeps
        ' these dates.
        If [End] < Start Then
            Me._Start = [End]
            Me._End = Start
        Else
            Me._Start = Start
            Me._End = [End]
        End If
        Macro = DateMacroEnum.Custom
        SetDateKey()
    End Sub

    Public Sub New(MacroName As String)
        ' Parses MacroName through EnumUtil.ParseDescription, passing Custom as the fallback
        ' argument, then applies the result through the Macro setter.
        Me.Macro = EnumUtil.ParseDescription(GetType(DateMacroEnum), MacroName, DateMacroEnum.Custom)
        SetDateKey()
    End Sub

    Public Property Macro As DateMacroEnum
        Get
            Return _Macro
        End Get
        Set(value As DateMacroEnum)
            ' A named macro recomputes the dates from the current clock; Custom keeps whatever
            ' dates are already stored.
            _Macro = value
            If value <> DateMacroEnum.Custom Then SetFromMacro()
            SetDateKey()
        End Set
    End Property

    Public Property Start As Date
        Get
            Return _Start
        End Get
        Set(value As Date)
            ' The bounds are not reordered here, unlike in the two-date constructor, so End can be
            ' left before Start.
            _Start = value
            _Macro = DateMacroEnum.Custom
            SetDateKey()
        End Set
    End Property

    Public Property [End] As Date
        Get
            Return _End
        End Get
        Set(value As Date)
            _End = value
            _Macro = DateMacroEnum.Custom
            SetDateKey()
        End Set
    End Property

    Public ReadOnly Property IsEmpty As Boolean
        Get
            ' Both bounds at Date.MinValue is the state of a range that was never given dates.
            ' IsAll instead detects the open range that the All macro sets.
            Return _Start = Date.MinValue AndAlso _End = Date.MinValue
        End Get
    End Property

    Public ReadOnly Property IsAll As Boolean
        Get
            Return _Start = Date.MinValue AndAlso _End = Date.MaxValue
        End Get
    End Property

    Private Sub SetFromMacro()
        ' Macros with no case, Custom among them, leave the dates as they were. Cases built from
        ' Now keep the time of day, while those built with New Date are at midnight.
        Select Case _Macro
            Case DateMacroEnum.All
                _Start = Date.MinValue
                _End = Date.MaxValue
            Case DateMacroEnum.Today
                _Start = Now
                _End = Now
            Case DateMacroEnum.Yesterday
                _Start = Now.AddDays(-1)
                _End = _Start
            Case DateMacroEnum.ThisYear
                _Start = New Date(Now.Year, 1, 1)
                _End = New Date(Now.Year, 12, 31)
            Case DateMacroEnum.ThisYearToDate
                _Start = New Date(Now.Year, 1, 1)
                _End = Now
            Case DateMacroEnum.ThisMonth
                _Start = New Date(Now.Year, Now.Month, 1)
                _End = New Date(Now.Year, Now.Month, Date.DaysInMonth(Now.Year, Now.Month))
            Case DateMacroEnum.ThisMonthToDate
                _Start = New Date(Now.Year, Now.Month, 1)
                _End = Now
            Case DateMacroEnum.ThisWeek
                ' DayOfWeek counts Sunday as 0, so weeks run Sunday to Saturday. On a Wednesday
                ' (3), Start is three days back and End three days ahead.
                _Start = Now.AddDays(-1 * Now.DayOfWeek)
                _End = Now.AddDays(6 - Now.DayOfWeek)
            Case DateMacroEnum.ThisWeekToDate
                _Start = Now.AddDays(-1 * Now.DayOfWeek)
                _End = Now
            Case DateMacroEnum.LastYear
                _Start = New Date(Now.Year - 1, 1, 1)
                _End = New Date(Now.Year - 1, 12, 31)
            Case DateMacroEnum.LastYearToDate
                Dim d As Integer = Now.Day
                ' Clamps the day for leap years: on February 29, the previous year's February has
                ' 28 days, so d drops to 28.
                If d > Date.DaysInMonth(Now.Year - 1, Now.Month) Then d -= 1
                _Start = New Date(Now.Year - 1, 1, 1)
                _End = New Date(Now.Year - 1, Now.Month, d)
            Case DateMacroEnum.ThisQuarter
                ' On an August date, (8 - 1) \ 3 = 2, so StartMonth is 7 and the quarter runs July
                ' through September.
                Dim StartMonth As Integer = ((Now.Month - 1) \ 3) * 3 + 1
                Dim EndMonth As Integer = StartMonth + 2
                _Start = New Date(Now.Year, StartMonth, 1)
                _End = New Date(Now.Year, EndMonth, Date.DaysInMonth(Now.Year, EndMonth))
            Case DateMacroEnum.ThisQuarterToDate
                Dim StartMonth As Integer = ((Now.Month - 1) \ 3) * 3 + 1
                _Start = New Date(Now.Year, StartMonth, 1)
                _End = Now
            Case DateMacroEnum.LastMonth
                ' Stepping back by the day of the month lands on the previous month's last day
                ' whatever its length; for example, March 15 minus 15 days gives February's last
                ' day.
                _End = Now.AddDays(-1 * Now.Day) ' last day of last month
                _Start = New Date(_End.Year, _End.Month, 1)
            Case DateMacroEnum.LastMonthToDate
                ' End is the same day one month back, and Start is the first of that month.
                _End = Now.AddMonths(-1)
                _Start = New Date(_End.Year, _End.Month, 1)
            Case DateMacroEnum.LastWeek
                ' T is the same weekday a week ago, and the range is that Sunday-to-Saturday week.
                Dim T As Date = Now.AddDays(-7)
                _Start = T.AddDays(-1 * T.DayOfWeek)
                _End = T.AddDays(6 - T.DayOfWeek)
            Case DateMacroEnum.LastWeekToDate
                _End = Now.AddDays(-7)
                _Start = _End.AddDays(-1 * _End.DayOfWeek)
            Case DateMacroEnum.LastQuarter
                ' In May, StartQuarter is 1 and StartMonth 4, so t is March 31 and s is January 1.
                ' In February, t is December 31 and s is October 1, both of the prior year. t
                ' always falls in a quarter's last month, so t.Month - 2 stays at least 1.
                Dim StartQuarter As Integer = (Now.Month - 1) \ 3
                Dim StartMonth As Integer = StartQuarter * 3 + 1
                Dim t As Date = New Date(Now.Year, StartMonth, 1).AddDays(-1) ' last day of last quarter
                Dim s As Date = New Date(t.Year, t.Month - 2, 1) ' start of last quarter
                _Start = s
                _End = t
            Case DateMacroEnum.LastQuarterToDate
                Dim StartQuarter As Integer = (Now.Month - 1) \ 3
                Dim StartMonth As Integer = StartQuarter * 3 + 1
                Dim t As Date = New Date(Now.Year, StartMonth, 1).AddDays(-1) ' last day of last quarter
                Dim s As Date = New Date(t.Year, t.Month - 2, 1) ' start of last quarter
                _Start = s
                ' End here is the current moment moved back three months, not t.
                _End = Now.AddMonths(-3)
            Case DateMacroEnum.CurrentMonth, DateMacroEnum.CurrentFiscalMonth
                _Start = New Date(Now.Year, Now.Month, 1)
                _End = New Date(Now.Year, Now.Month, Date.DaysInMonth(Now.Year, Now.Month))
            Case DateMacroEnum.ReportTaxYear, DateMacroEnum.LastTaxYear
                _Start = New Date(Now.Year - 1, 1, 1)
                _End = New Date(Now.Year - 1, 12, 31)
            Case DateMacroEnum.TwelveMonth
                ' End is the previous month's last day, and Start is the first day of the month
                ' eleven months before that, giving twelve whole months.
                _End = Now.AddDays(-1 * Now.Day) ' last day of last month
                _Start = New Date(_End.Year, _End.Month, 1).AddMonths(-11)
            Case DateMacroEnum.LastBillingBalance
                _End = Now.AddDays(-1 * Now.Day)
                _Start = New Date(_End.Year, _End.Month, 1)
            Case DateMacroEnum.SlidingLast30Days
                _Start = Now.AddDays(-30)
                _End = Now
            Case DateMacroEnum.BudgetYear
                ' The calendar year after the current one.
                _Start = New Date(Now.Year + 1, 1, 1)
                _End = New Date(Now.Year + 1, 12, 31)
        End Select
    End Sub

    Public Overrides Function ToString() As String
        ' All gets fixed text. Any other range with an open bound (Start at MinValue or End at
        ' MaxValue) gives an empty string. A single-day range prints one date, and the year
        ' appears once when both bounds share it.
        If Macro = DateMacroEnum.All Then
            Return "All Transactions"
        End If

        If _Start = Date.MinValue Then Return String.Empty
        If _End = Date.MaxValue Then Return String.Empty

        If _Start = _End Then Return _Start.ToString("MMMMM d, yyyy")

        If _Start.Year = _End.Year Then
            Return _Start.ToString("MMMMM d") & " to " & _End.ToString("MMMMM d, yyyy")
        Else
            Return _Start.ToString("MMMMM d, yyyy") & " to " & _End.ToString("MMMMM d, yyyy")
        End If
    End Function

    Public ReadOnly Property DateKey As String
        Get
            Return _DateKey
        End Get
    End Property

    Private Sub SetDateKey()
        ' Empty is checked before All. Otherwise both bounds are written as eight-digit
        ' year-month-day text joined by "_", with the time of day dropped, so ranges covering the
        ' same days at different times share a key.
        If IsEmpty Then
            _DateKey = "none"
        ElseIf Macro = DateMacroEnum.All Then
            _DateKey = "all"
        Else
            _DateKey = _Start.ToString("yyyyMMdd") & "_" & _End.ToString("yyyyMMdd")
        End If
    End Sub

    Public ReadOnly Property FromReportDate As String
        Get
            ' Both report dates are year-month-day text without the time of day.
            Return _Start.ToString("yyyy-MM-dd")

        End Get
    End Property

    Public ReadOnly Property ToReportDate As String
        Get
            Return _End.ToString("yyyy-MM-dd")
        End Get
    End Property

    Public ReadOnly Property MacroName() As String
        Get
            Return System.Enum.GetName(GetType(DateMacroEnum), _Macro)
        End Get
    End Property

    Public ReadOnly Property MacroDescription() As String
        Get
            Return EnumUtil.ToDescription(GetType(DateMacroEnum), _Macro)
        End Get
    End Property

    Public Overrides Function Equals(obj As Object) As Boolean
        ' Compares only the bounds, including their time of day, and ignores the macro; a
        ' ThisMonth range therefore equals a Custom range with the same dates and times.
        If obj Is Nothing Then Return False
        If TypeOf (obj) IsNot DateRange Then Return False

        Dim d As DateRange = CType(obj, DateRange)
        Return Start = d.Start AndAlso [End] = d.End
    End Function

    Public Function ToStorageString() As String
        ' Custom ranges store their dates as "!" plus the date key. Named macros store only the
        ' enum name, so their dates are recomputed from the clock when read back.
        If Macro = DateMacroEnum.Custom Then
            Return "!" & DateKey
        Else
            Return MacroName
        End If
    End Function

    Public Shared Function FromStorageString(Value As String, DefaultValue As DateRange) As DateRange
        If String.IsNullOrEmpty(Value) Then
            Return DefaultValue
        End If

        If Value.StartsWith("!") Then       ' Custom
            ' Expects eight digits on each side of the underscore. A Custom empty range stored as
            ' "!none" splits into one part and yields DefaultValue.
            Dim S() As String = Value.Substring(1).Split("_")
            If S.Length <> 2 Then Return DefaultValue

            ' A short segment, a non-numeric part or an invalid date such as month 13 throws here,
            ' and the catch returns DefaultValue.
            Try
                Dim YS As Integer = Integer.Parse(S(0).Substring(0, 4))
                Dim MS As Integer = Integer.Parse(S(0).Substring(4, 2))
                Dim DS As Integer = Integer.Parse(S(0).Substring(6, 2))
                Dim D1 As New Date(YS, MS, DS)

                Dim YE As Integer = Integer.Parse(S(1).Substring(0, 4))
                Dim [ME] As Integer = Integer.Parse(S(1).Substring(4, 2))
                Dim DE As Integer = Integer.Parse(S(1).Substring(6, 2))
                Dim D2 As New Date(YE, [ME], DE)

                ' Goes through the two-date constructor, so reversed dates are reordered and the
                ' macro becomes Custom.
                Return New DateRange(D1, D2)


            Catch ex As Exception
                Return DefaultValue
            End Try

        Else                            ' Non-Custom
            Try
                ' Enum.Parse matches the member name, which is the form ToStorageString writes
                ' through MacroName. An unknown name throws and returns DefaultValue.
                Dim Macro As DateMacroEnum = [Enum].Parse(GetType(DateMacroEnum), Value)
                Return New DateRange(Macro)
            Catch ex As Exception
                Return DefaultValue
            End Try
        End If

    End Function

End Class

#End Region

''' <summary>
''' Caches doubles under string keys built from a cache type code, a DateKey and identifiers. It
''' also keeps a separate sorted record of query keys.
''' </summary>
Public Class DataCache
    ''' <summary>
    ''' _Keys and _Values are parallel: the value at each position belongs to the key at the same
    ''' position. _Keys stays sorted for BinarySearch.
    ''' </summary>
    Private _Keys As New List(Of String)
    Private _Values As New List(Of Double)
    ''' <summary>
    ''' Sorted set of recorded query keys, with no duplicates.
    ''' </summary>
    Private _QueryKeys As New List(Of String)

    Private _AccountNameIndex As New AccountNameIndex
    Private _JobNameIndex As New JobNameIndex

    Public ReadOnly Property AccountNameIndex() As AccountNameIndex
        Get
            Return _AccountNameIndex
        End Get
    End Property

    Public ReadOnly Property JobNameIndex As JobNameIndex
        Get
            Return _JobNameIndex
        End Get
    End Property

    Default Public Property AccountAmount(DateRange As DateRange, AccountId As String) As Double
        Get
            ' The key combines the AccountAmount type code, the range's DateKey and the account
            ' id, so the same account in two ranges is cached twice.
            Return GetValue(CacheKey(CInt(CacheTypeEnum.AccountAmount), DateRange.DateKey, AccountId))
        End Get
        Set(value As Double)
            SetValue(CacheKey(CInt(CacheTypeEnum.AccountAmount), DateRange.DateKey, AccountId), value)
        End Set
    End Property

    Public Property Rate(DateRange As DateRange, PoolId As String) As Double
        Get
            Return GetValue(CacheKey(CInt(CacheTypeEnum.IndirectRate), DateRange.DateKey, PoolId))
        End Get
        Set(value As Double)
            SetValue(CacheKey(CInt(CacheTypeEnum.IndirectRate), DateRange.DateKey, PoolId), value)
        End Set
    End Property

    Public Property JobAccountAmount(DateRange As DateRange, JobId As String, AccountId As String) As Double
        Get
            ' Job and account ids are separate key parts, so the argument order must match between
            ' setting and reading.
            Return GetValue(CacheKey(CInt(CacheTypeEnum.JobAccount), DateRange.DateKey, JobId, AccountId))

        End Get
        Set(value As Double)
            SetValue(CacheKey(CInt(CacheTypeEnum.JobAccount), DateRange.DateKey, JobId, AccountId), value)
        End Set
    End Property

    Public Sub SetAccountAmount(DateRange As DateRange, AccountId As String, Amount As Double)
        Me(DateRange, AccountId) = Amount
    End Sub

    Public Sub SetJobAccountAmount(DateRange As DateRange, JobId As String, AccountId As String, Amount As Double)
        JobAccountAmount(DateRange, JobId, AccountId) = Amount
    End Sub

    Public Sub RecordQuery(ParamArray KeyValues() As String)
        ' A negative BinarySearch result is the complement of the insertion point, so Insert(Not
        ' i) keeps the list sorted. A key already present is not added again.
        Dim k As String = CacheKey(KeyValues)
        Dim i As Integer
        i = _QueryKeys.BinarySearch(k)
        If i < 0 Then
            _QueryKeys.Insert(Not i, k)
        End If
    End Sub

    Public Sub ClearQuery(ParamArray KeyValues() As String)
        Dim k As String = CacheKey(KeyValues)
        Dim i As Integer

        i = _QueryKeys.BinarySearch(k)
        If i >= 0 Then
            _QueryKeys.RemoveAt(i)
        End If
    End Sub

    Public Function QueryExecuted(ParamArray KeyValues() As String)
        ' Queries match on the exact joined key, so argument order matters: ("a", "b") and ("b",
        ' "a") are different queries.
        Dim k As String = CacheKey(KeyValues)
        Return _QueryKeys.BinarySearch(k) >= 0
    End Function

    Private Function GetValue(Key As String) As Double
        ' A missing key reads as 0.0, which cannot be told apart from a stored zero.
        Dim I As Integer = _Keys.BinarySearch(Key)

        If I >= 0 Then
            Return _Values(I)
        Else
            Return 0.0
        End If
    End Function

    Private Sub SetValue(Key As String, Value As Double)
        ' Replaces the value of an existing key. Otherwise it inserts key and value at the same
        ' sorted position, keeping the two lists aligned.
        Dim I As Integer = _Keys.BinarySearch(Key)

        If I >= 0 Then
            _Values(I) = Value
        Else
            I = Not I
            _Keys.Insert(I, Key)
            _Values.Insert(I, Value)
        End If
    End Sub

    Private Function CacheKey(ParamArray Values() As String) As String
        ' Joins the parts with "!"; for example, "a", "b", "c" becomes "a!b!c".
        Return String.Join("!", Values)
    End Function

    Public Sub ClearDateRange(Range As DateRange)
        ' Removes every cache and query entry whose key contains the range's DateKey as a
        ' substring.
        Dim K As String = Range.DateKey
        Dim L As New List(Of Integer)

        Dim I As Integer

        For I = 0 To _Keys.Count - 1
            If _Keys(I).Contains(K) Then L.Add(I)
        Next
        ' Indexes were gathered in ascending order and are removed from the highest down, so each
        ' removal leaves the indexes still waiting unchanged. Removing entries keeps the remaining
        ' keys sorted.
        For I = L.Count - 1 To 0 Step -1
            _Keys.RemoveAt(L(I))
            _Values.RemoveAt(L(I))
        Next

        Dim Q As New List(Of Integer)
        For I = 0 To _QueryKeys.Count - 1
            If _QueryKeys(I).Contains(K) Then Q.Add(I)
        Next
        For I = Q.Count - 1 To 0 Step -1
            _QueryKeys.RemoveAt(Q(I))
        Next
    End Sub

    Public Sub ClearAll()
        _Keys.Clear()
        _Values.Clear()
        _QueryKeys.Clear()
        ' The name indexes are kept: only the model's load (CostModel.LoadAccounts) fills them, so
        ' emptying them here left every later query's amounts unmatched (zero).
    End Sub

End Class
