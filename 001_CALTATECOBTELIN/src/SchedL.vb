' Lists the accounts flagged NOTCAPI or NOTCAPI2 with their general ledger amounts, links each one
' to the schedule for its pool, and adds a block for payroll tax figures. Calculate must run
' before BuildWorksheet because it fills Accounts and RefScheds, which the RowWriter callbacks
' read. BuildWorksheet writes the account list through a RowWriter and then the tax block, and the
' shared row counter r carries the position from one step to the next.
Partial Public Class SchedL
    Inherits Schedule

    Public Sub New()
        MyBase.New("")
    End Sub

#Region "Declarations"

    ' The list of qualifying accounts, sorted by account number.
    Dim Accounts As List(Of Account)

    ''' <summary>
    ''' Maps an account id to the schedule built for that account's pool; an account with no pool or
    ''' no schedule has no entry and gets no link.
    ''' </summary>
    Dim RefScheds As Dictionary(Of String, Schedule)

#End Region

#Region "Calculation"

    ' Do necessary calculations.
    Public Overrides Sub Calculate()

        ' Compile a list of qualifying accounts.
        Accounts = New List(Of Account)

        Dim c As Account    ' accounting item
        For Each c In Model.Accounts.FindAllFlag(ReportingCategoryFlags.NOTCAPI)
            ' An account that carries both flags is listed once because Contains is checked before
            ' each add.
            If Not Accounts.Contains(c) Then
                Accounts.Add(c)
            End If
        Next

        ' Compile a list of qualifying accounts.
        For Each c In Model.Accounts.FindAllFlag(ReportingCategoryFlags.NOTCAPI2)
            If Not Accounts.Contains(c) Then
                Accounts.Add(c)
            End If
        Next

        ' Sort account list by account number.
        Accounts.Sort(New AccountSorter)

        RefScheds = New Dictionary(Of String, Schedule)

        For Each a In Accounts

            Dim pool = a.Pool

            If pool IsNot Nothing Then

                Dim sched = Builder.GetScheduleForPool(pool, "")

                If sched IsNot Nothing Then
                    ' Dictionary.Add throws if the id is already a key, so account ids in Accounts
                    ' must be distinct.
                    RefScheds.Add(a.id, sched)
                End If

            End If
        Next

    End Sub

#End Region

#Region "Worksheet generation"

    ' Write titles and column headings
    Public Overrides Sub WriteHeader()

        Dim r As Integer = HeaderRow

        ws.Cells(r, 1).Value = "Account"
        ws.Cells(r, 2).Value = "Description"
        ws.Cells(r, 3).Value = "Per General Ledger"
        ws.Cells(r, 4).Value = "Reference"

        ws.Cells(r, 1, r, 4).Font.Bold = True
        ws.Cells(r, 1, r, 4).HorizontalAlignment = SpreadsheetGear.HAlign.Center

    End Sub

    ' Write detail area of schedule
    Public Overrides Sub BuildWorksheet()

        r = FirstDataRow
        WriteGL()

        ' Skips three rows past the end of the account block before the tax heading.
        r += 3

        WriteTaxLines()

    End Sub

    Private Sub WriteTaxLines()

        ws.Cells(r, 3).Value = "Per IRS Form 941"
        ws.Cells(r, 3).Font.Bold = True
        ws.Cells(r, 3).HorizontalAlignment = SpreadsheetGear.HAlign.Center

        r += 1
        ' r1 and r2 bracket the seven amount rows, so the total sums exactly those rows. Starting
        ' from r = 20, the amounts fill rows 21 to 27 and the total lands on row 29 after one
        ' blank row.
        Dim r1 As Integer = r

        Dim sl As New List(Of String)
        sl.Add("First Quarter")
        sl.Add("Second Quarter")
        sl.Add("Third Quarter")
        sl.Add("Fourth Quarter")
        sl.Add("Plus Current Year Accrual")
        sl.Add("Minus Prior Year Accrual")
        sl.Add("Other Adjustments")

        For Each Row In sl
            ws.Cells(r, 2).Value = Row
            ws.Cells(r, 3).Value = 0
            ws.Cells(r, 3).NumberFormat = FormatStrings.Currency
            r += 1
        Next
        Dim r2 As Integer = r - 1

        r += 1

        ws.Cells(r, 2).Value = "Total Payroll"
        ws.Cells(r, 2).Font.Bold = True      'Bold
        ws.Cells(r, 3).Value = fSum(r1, 3, r2, 3)
        ws.Cells(r, 3).Font.Bold = True
        ws.Cells(r, 3).NumberFormat = FormatStrings.Currency
        ws.Cells(r, 3).Borders(SpreadsheetGear.BordersIndex.EdgeBottom).LineStyle = SpreadsheetGear.LineStyle.Double

    End Sub

    Private Sub WriteGL()

        Dim rw As New RowWriter
        rw.ChildItemsHandler = AddressOf GetChildItems
        rw.LabelHandler = AddressOf OnLabel
        rw.DetailHandler = AddressOf OnDetail
        rw.TotalHandler = AddressOf OnTotal

        ' Write's return value moves r past the whole account block.
        r += rw.Write(r)

    End Sub

#End Region

#Region "Row Writer callbacks"

    Private Function GetChildItems(ByVal Item As CellInfo) As List(Of CellInfo)

        Dim l As New List(Of CellInfo)

        Select Case Item.ValueType
            Case "ROOT"

                For Each a In Accounts
                    l.Add(New CellInfo("ACCOUNT", a))
                Next

        End Select

        Return l

    End Function

    Private Function OnLabel(ByVal Item As CellInfo, ByVal Row As Integer, ByVal Level As Integer) As Integer
        ' No group labels are written in this list, so no rows are used.
        Return 0
    End Function

    Private Function OnDetail(ByVal Item As CellInfo, ByVal Row As Integer, ByVal Level As Integer, ByVal IsOther As Boolean) As Integer

        Select Case Item.ValueType
            Case "ACCOUNT"

                Dim ci = DirectCast(Item.Value, Account)

                ws.Cells(Row, 1).Value = ci.AccountNumber
                ws.Cells(Row, 2).Value = ci.NameWithoutNumber

                ' The amount covers the report's date range.
                ws.Cells(Row, 3).Value = ci.GetAmount(Builder.DateRange)
                ws.Cells(Row, 3).NumberFormat = FormatStrings.Currency

                If RefScheds.ContainsKey(ci.id) Then
                    ' Column 4 links to the worksheet of the pool's schedule and shows that
                    ' schedule's full caption.
                    ws.Hyperlinks.Add(ws.Cells(Row, 4), "", adr(RefScheds(ci.id).Worksheet), "", RefScheds(ci.id).FullCaption)
                End If

                Return 1

        End Select

        ' Nothing converts to 0 for an Integer return, so other item types use no rows.
        Return Nothing

    End Function

    Private Function OnTotal(ByVal Item As CellInfo, ByVal Row As Integer, ByVal Level As Integer, ByVal Refs As List(Of Integer)) As Integer

        Select Case Item.ValueType
            Case "ROOT"

                ' Leaves a blank row above the total; returning 2 counts that row along with the
                ' total row.
                Row += 1

                ws.Cells(Row, 2).Value = "Total Labor Distribution"
                ws.Cells(Row, 3).Value = fSum(Refs, 3)
                ws.Cells(Row, 3).NumberFormat = FormatStrings.Currency
                ws.Cells(Row, 3, Row, 3).Borders(SpreadsheetGear.BordersIndex.EdgeBottom).LineStyle = SpreadsheetGear.LineStyle.Double
                ws.Cells(Row, 2, Row, 3).Font.Bold = True

                Return 2

        End Select

        Return Nothing

    End Function

    Public Overrides Sub FinishFormat()
        MyBase.FinishFormat()

    End Sub

#End Region

#Region "Helper Classes"

    Partial Private Class AccountSorter
        Implements IComparer(Of Account)

        Public Function Compare(ByVal x As Account, ByVal y As Account) As Integer Implements IComparer(Of Account).Compare
            ' The sort order comes from the namespace-level AccountSorter; this nested class only
            ' wraps it.
            Return New CALTATEC.OBTELIN.AccountSorter().Compare(x, y)
        End Function
    End Class

#End Region

End Class
