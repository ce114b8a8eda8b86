' Builds a tax reconciliation sheet from the cost pool schedules. BuildWorksheet walks every cost
' pool, finds its SchedB/C/D/G schedule, and has CopySchedule append that pool's lines. Each pool
' gets a title row, formula references to its non-blank detail lines and a total row. The shared
' row cursor r moves down block by block. The source worksheets must already be built, because the
' total row is found from their references or TotalRow.
Imports SpreadsheetGear

''' <summary>
''' Federal and State Tax Reconciliation
''' </summary>
Public Class SchedR
    Inherits Schedule
    Public Sub New()
        MyBase.New("")
    End Sub

    Public Overrides Sub BuildWorksheet()
        ' r starts at FirstDataRow, and each pool block is appended below the previous one.
        r = FirstDataRow
        For Each Pool As CostPool In Model.CostPools
            ' Copy over the ending balance
            Dim PoolSched = Builder.GetScheduleForPool(Pool, "SchedB SchedC SchedD SchedG")
            If PoolSched IsNot Nothing Then
                CopySchedule(PoolSched)
            End If
        Next
    End Sub

    Public Overrides Sub WriteHeader()
        ws.Cells(HeaderRow, 1).Value = "Account"
        ws.Cells(HeaderRow, 2).Value = "Description"
        ws.Cells(HeaderRow, 3).Value = "Amounts Claimed"
        ws.Cells(HeaderRow, 4).Value = "Federal Tax Return"
        ws.Cells(HeaderRow, 5).Value = "Difference"
        ws.Cells(HeaderRow, 6).Value = "Notes"
        ws.Cells(HeaderRow, 7).Value = "Reference"
        ws.Cells(HeaderRow, 1, HeaderRow, 7).Font.Bold = True
        ws.Cells(HeaderRow, 1, HeaderRow, 7).HorizontalAlignment = SpreadsheetGear.HAlign.Center
    End Sub

    Private Sub CopySchedule(ByVal PoolSched As PoolBasedSchedule)
        ' copy just the totals line over
        ' The finds the total line number using the pool reference
        ' This needs to be done after the ending balance row is created. 
        ' In some cases this row may not exist. If it does not then use the total row
        Dim wss = PoolSched.Worksheet
        Dim rTotal As Integer = 0
        ' The pool's account total reference is preferred; an empty result falls back to the
        ' schedule's TotalRow.
        Dim TotalRef = PoolSched.GetRef("TOTAL:ACCOUNT:" + PoolSched.Pool.Account.id, True)
        If Not String.IsNullOrEmpty(TotalRef) Then
            rTotal = wss.Cells(TotalRef).Row
        Else
            rTotal = PoolSched.TotalRow
        End If

        ' An rTotal of zero means no total row was found, so the whole block is skipped and r is
        ' left as it was.
        If rTotal > 0 Then
            ws.Cells(r, 1).Value = PoolSched.Title
            ws.Cells(r, 1, r, 2).Merge()
            ws.Cells(r, 1, r, 2).Font.Bold = True
            ws.Hyperlinks.Add(ws.Cells(r, 7), "", adr(wss), "", PoolSched.FullCaption)

            r += 1
            Dim rDetailStartRow = r
            ' Source rows are read from this sheet's FirstDataRow up to the row before the total.
            ' Blank source rows still advance r, so the rows line up one-for-one: a source
            ' starting at 6 with its total at 10 copies rows 6–9 to r..r+3.
            For n = CInt(FirstDataRow) To rTotal - 1
                Dim wsr = wss.Cells(n, 2)
                If wsr.Text <> "" Then
                    If wss.Cells(n, 1).Text <> "" Then
                        ws.Cells(r, 1).Value = fRef(wss, n, 1)
                    End If
                    ws.Cells(r, 2).Value = fRef(wss, n, 2)
                    ' The claimed amount is source column 5.
                    ws.Cells(r, 3).Value = fRef(wss, n, 5)
                    ' Federal Tax Return starts at 0, so Difference shows the full claimed amount
                    ' until that cell changes.
                    ws.Cells(r, 4).Value = 0
                    ws.Cells(r, 5).Value = fDiff(r, 3, r, 4)
                    ws.Cells(r, 3, r, 5).NumberFormat = FormatStrings.Currency
                End If
                r += 1
            Next
            ws.Cells(r, 1).Value = "Total " + PoolSched.Title
            ws.Cells(r, 1, r, 2).Merge()
            ws.Cells(r, 1, r, 7).Font.Bold = True
            ws.Cells(r, 3).Value = fRef(wss, rTotal, 5)
            ws.Cells(r, 4).Value = 0
            ws.Cells(r, 5).Value = fDiff(r, 3, r, 4)
            ws.Cells(r, 3, r, 5).NumberFormat = FormatStrings.Currency
            ' Skipping two rows leaves one blank row between pool blocks.
            r += 2
        End If
    End Sub

    Public Overrides Sub FinishFormat()
        AutoFitAll()
        ' Setting the width after AutoFitAll stops the autofit from overriding the fixed Notes
        ' width.
        ws.Cells(0, 6).ColumnWidth = 30
        ws.Cells(0, 7).Columns.HorizontalAlignment = SpreadsheetGear.HAlign.Center
    End Sub
End Class
