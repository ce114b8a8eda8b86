''' <summary>
''' Copies contract rows from the SchedH schedule into two groups, cost-type/flexibly-priced and
''' time-and-materials, and writes a total for each group and a grand total. WriteHeader must run
''' first because it sets FirstDataRow. BuildWorksheet uses that value to place its output, and
''' GetRows uses it as the row where scanning of SchedH starts. BuildWorksheet passes a ROOT item to
''' a RowWriter, whose callbacks share the SchedH field. OnGetChildren expands ROOT into the groups
''' and each group into SchedH row numbers. OnLabel, OnDetail and OnTotal then write the headings,
''' contract rows and totals.
''' </summary>
Public Class SchedI
    Inherits Schedule

    Public Sub New()
        MyBase.New("")
    End Sub

    ' Write detail area of schedule
    Dim SchedH As SchedH

    Public Overrides Sub BuildWorksheet()

        ' If no SchedH is found, nothing is written below the header.
        SchedH = Builder.GetSchedule("SchedH", 0)

        If SchedH IsNot Nothing Then

            ' Data starts one row below FirstDataRow, which leaves a blank row under the headings.
            r = FirstDataRow + 1

            Dim rw As New RowWriter
            rw.ChildItemsHandler = AddressOf OnGetChildren
            rw.LabelHandler = AddressOf OnLabel
            rw.DetailHandler = AddressOf OnDetail
            rw.TotalHandler = AddressOf OnTotal

            rw.Write(New CellInfo("ROOT", ""), r, 0)

        End If

    End Sub


    ' Write titles and column headings
    Public Overrides Sub WriteHeader()

        Dim hr1 As Integer = HeaderRow
        Dim hr2 As Integer = HeaderRow + 1

        ws.Cells(hr2, 1).Value = ""
        ws.Cells(hr2, 2).Value = "Contract Number"
        ws.Cells(hr2, 3).Value = "Job Order"
        ws.Cells(hr2, 4).Value = "Subject to Penalty Clause"
        ws.Cells(hr2, 5).Value = "Prior Years Settled Total Costs"
        ' This heading is dated the day before the range starts, so a range beginning on the first
        ' of a month shows the last day of the previous month.
        ws.Cells(hr2, 6).Value = String.Format("Unsettled or Claimed FYE {0:MM/dd/yyyy}", Builder.DateRange.Start.AddDays(-1))
        ws.Cells(hr2, 7).Value = String.Format("Unsettled or Claimed FYE {0:MM/dd/yyyy}", Builder.DateRange.End)
        ws.Cells(hr2, 8).Value = "Total Cumulative Settled or Claimed"
        ws.Cells(hr2, 9).Value = "Less Limitations Rebates Credits"
        ws.Cells(hr2, 10).Value = "Net Cumulative Settled or Claimed"
        ws.Cells(hr2, 11).Value = "PV Number"
        ws.Cells(hr2, 12).Value = "Cumulative Billed Date"
        ws.Cells(hr2, 13).Value = "Cumulative Billed Amount"
        ws.Cells(hr2, 14).Value = "Over(Under) Billed"
        ws.Cells(hr2, 15).Value = "Physically Complete"

        ws.Cells(hr2, 1, hr2, 15).RowHeight = 30

        ws.Cells(hr1, 1, hr2, 15).WrapText = True
        ws.Cells(hr1, 1, hr2, 15).Font.Bold = True
        ws.Cells(hr1, 1, hr2, 15).HorizontalAlignment = SpreadsheetGear.HAlign.Center

        ' Two header rows are used, and only the second gets text here, so data can begin at
        ' HeaderRow + 2.
        FirstDataRow = HeaderRow + 2

    End Sub

    ' Group copied data into contract type categories
    Public Overridable Function OnGetChildren(ByVal Item As CellInfo) As List(Of CellInfo)

        Dim Children As New List(Of CellInfo)

        ' ROOT yields the two group items, and each group yields one item per matching SchedH row;
        ' any other type returns an empty list.
        Select Case Item.ValueType

            Case "ROOT"

                Children.Add(New CellInfo("CPFF", "Cost Type & Flexibly Priced"))
                Children.Add(New CellInfo("TM", "Time & Materials"))

            Case "CPFF"

                ' Each SchedH heading is looked up inside this string, so either "Cost Type" or
                ' "Other Flexibly Priced" matches.
                For Each r As Integer In GetRows("Cost Type|Other Flexibly Priced")
                    Children.Add(New CellInfo("COPYROW", r))
                Next

            Case "TM"

                For Each r As Integer In GetRows("Time And Materials")
                    ' Time-and-materials rows are copied as labels only, with no amounts.
                    Children.Add(New CellInfo("COPYLABELS", r))
                Next

        End Select

        Return Children

    End Function

    Public Overridable Function OnLabel(ByVal Item As CellInfo, ByVal Row As Integer, ByVal Level As Integer) As Integer

        Select Case Item.ValueType

            Case "CPFF", "TM"

                ' The label goes one row down, leaving a blank row above it; returning 2 counts
                ' both rows, while other types write nothing and return 0.
                Row += 1
                ws.Cells(Row, 1).Value = Item.Value
                ws.Cells(Row, 1, Row, 2).Merge()
                ws.Cells(Row, 1, Row, 2).Font.Bold = True

                Return 2

            Case Else

                Return 0

        End Select

    End Function

    ' Write a detail row
    Public Overridable Function OnDetail(ByVal Item As CellInfo, ByVal Row As Integer, ByVal Level As Integer, ByVal IsOther As Boolean) As Integer

        Dim Rw As Integer = Row

        Select Case Item.ValueType

            Case "COPYROW"

                Dim schRow As Integer = CInt(Item.Value)

                ' A SchedH row with no contract number in column 2 produces no output, so the
                ' function returns 0.
                If SchedH.Worksheet.Cells(schRow, 2).Text = "" Then
                    Exit Select
                End If

                ws.Cells(Row, 1).Value = ""
                ws.Cells(Row, 2).Value = fRef(SchedH.Worksheet, schRow, 2)
                If SchedH.Worksheet.Cells(schRow, 3).Text <> "" Then
                    ws.Cells(Row, 3).Value = fRef(SchedH.Worksheet, schRow, 3)
                End If
                ws.Cells(Row, 4).Value = ""
                ' Columns 5 and 6 start at zero, and only column 7 takes its amount from SchedH's
                ' total column.
                ws.Cells(Row, 5).Value = 0
                ws.Cells(Row, 6).Value = 0
                ws.Cells(Row, 7).Value = fRef(SchedH.Worksheet, schRow, SchedH.TotalColumn)
                ' Column 8 sums columns 5 to 7; with 0, 0 and 1000 it shows 1000.
                ws.Cells(Row, 8).Value = fSum(Row, 5, Row, 7)
                ws.Cells(Row, 9).Value = 0
                ws.Cells(Row, 10).Value = fDiff(Row, 8, Row, 9)
                ws.Cells(Row, 11).Value = ""
                ws.Cells(Row, 12).Value = ""
                ws.Cells(Row, 13).Value = 0
                ' Over(under) billed compares the billed amount in column 13 with the net in
                ' column 10.
                ws.Cells(Row, 14).Value = fDiff(Row, 13, Row, 10)
                ws.Cells(Row, 15).Value = ""

                ws.Cells(Row, 5, Row, 10).NumberFormat = FormatStrings.Currency
                ws.Cells(Row, 13, Row, 14).NumberFormat = FormatStrings.Currency

                Row += 1

            Case "COPYLABELS"

                Dim schRow As Integer = CInt(Item.Value)
                ' Only the contract number and job order are copied; the amount columns stay blank
                ' but still get currency format.
                If SchedH.Worksheet.Cells(schRow, 2).Text <> "" Then

                    ws.Cells(Row, 1).Value = ""
                    ws.Cells(Row, 2).Value = fRef(SchedH.Worksheet, schRow, 2)
                    If SchedH.Worksheet.Cells(schRow, 3).Text <> "" Then
                        ws.Cells(Row, 3).Value = fRef(SchedH.Worksheet, schRow, 3)
                    End If

                    ws.Cells(Row, 5, Row, 10).NumberFormat = FormatStrings.Currency
                    ws.Cells(Row, 13, Row, 14).NumberFormat = FormatStrings.Currency

                    Row += 1
                End If

        End Select

        ' Returns the rows written: 1 for a copied row, and 0 for a skipped row or an unknown
        ' type.
        Return Row - Rw

    End Function

    ' Write a total row
    Public Overridable Function OnTotal(ByVal Item As CellInfo, ByVal Row As Integer, ByVal Level As Integer, ByVal Refs As List(Of Integer)) As Object

        Dim rw = Row

        ' The grand total sits one row lower, leaving a blank row after the last group.
        If Item.ValueType = "ROOT" Then
            Row += 1
        End If

        ws.Cells(Row, 1).Value = "Total " & Item.Value
        ws.Cells(Row, 1, Row, 2).Merge()
        ws.Cells(Row, 3).Value = ""
        ws.Cells(Row, 4).Value = ""
        ' Each summed column adds that column across the rows listed in Refs.
        ws.Cells(Row, 5).Value = fSum(Refs, 5)
        ws.Cells(Row, 6).Value = fSum(Refs, 6)
        ws.Cells(Row, 7).Value = fSum(Refs, 7)
        ws.Cells(Row, 8).Value = fSum(Refs, 8)
        ws.Cells(Row, 9).Value = fSum(Refs, 9)
        ws.Cells(Row, 10).Value = fSum(Refs, 10)
        ws.Cells(Row, 11).Value = ""
        ws.Cells(Row, 12).Value = ""
        ws.Cells(Row, 13).Value = fSum(Refs, 13)
        ws.Cells(Row, 14).Value = fSum(Refs, 14)
        ws.Cells(Row, 15).Value = ""

        ws.Cells(Row, 5, Row, 10).NumberFormat = FormatStrings.Currency
        ws.Cells(Row, 13, Row, 14).NumberFormat = FormatStrings.Currency

        ' The grand total gets a double bottom rule, and group totals get a single top rule.
        If Item.ValueType = "ROOT" Then
            ws.Cells(Row, 5, Row, 15).Borders(SpreadsheetGear.BordersIndex.EdgeBottom).LineStyle = SpreadsheetGear.LineStyle.Double
        Else
            ws.Cells(Row, 5, Row, 15).Borders(SpreadsheetGear.BordersIndex.EdgeTop).LineStyle = SpreadsheetGear.LineStyle.Continuous
        End If

        ws.Cells(Row, 1, Row, 15).Font.Bold = True

        Row += 1

        ' Returns 1 for a group total and 2 for the grand total, which includes its blank row.
        Return Row - rw

    End Function

    ''' <summary>
    ''' Collects SchedH rows under column-1 headings that appear inside Headings. State 0 looks for
    ''' a match. State 1 takes each following row whose column 1 is empty and drops back to state 0
    ''' at the next non-empty row, which is not itself tested as a heading. For example, a heading
    ''' at row 10, blank rows 11 to 13 and another heading at 14 give rows 11, 12 and 13.
    ''' </summary>
    Private Function GetRows(ByVal Headings As String) As List(Of Integer)

        Dim Rows As New List(Of Integer)

        Dim iws = SchedH.Worksheet
        Dim State = 0

        For R As Integer = FirstDataRow To iws.UsedRange.RowCount

            Select Case State

                Case 0

                    If iws.Cells(R, 1).Text = "" OrElse Headings.IndexOf(iws.Cells(R, 1).Text) < 0 Then Continue For
                    State = 1

                Case 1

                    If iws.Cells(R, 1).Text <> "" Then
                        State = 0
                        Continue For
                    End If

                    Rows.Add(R)

            End Select

        Next

        Return Rows

    End Function

    Public Overrides Sub FinishFormat()
        MyBase.FinishFormat()

        ' Narrows the first column and widens columns 5 to 15 to at least 12, keeping any wider
        ' widths.
        ws.Cells(0, 1).ColumnWidth = 4

        For i = 5 To 15
            If ws.Cells(0, i).ColumnWidth < 12 Then
                ws.Cells(0, i).ColumnWidth = 12
            End If
        Next

    End Sub

    Protected Overrides Function GetSplitCol() As Integer
        Return 4
    End Function


End Class
