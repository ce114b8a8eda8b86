' Adds an allocation section below the pool schedule that the base class builds, listing each base
' component that has a positive percent. Each listed component gets its G/L amount, a zero
' adjustment, the claimed amount, its allocation base and its percent. Where a component's source
' pool has its own schedule, the row also links to it. The shared row cursor r, inherited from the
' base, is advanced past every row written. A workbook name "ClaimedBase" plus the pool's RefName
' is pointed at the total base cell, or at the first component row when no total row is written.
Imports CALTATEC.Core.ExcelUtil
Imports SpreadsheetGear

Public Class SchedD
    Inherits PoolBasedSchedule

#Region "Excel"

    ''' <summary>
    ''' Runs the base layout first, because WriteAllocation continues from wherever the base left
    ''' the row cursor r.
    ''' </summary>
    Public Overrides Sub BuildWorksheet()
        MyBase.BuildWorksheet()
        WriteAllocation()
    End Sub

    Private Sub WriteAllocation()
        Dim AllocationCol As Integer = Me.AllocationCol
        Dim NotesCol As Integer = Me.NotesCol
        ' Leaves a gap after the base content and reserves the title row; the title is filled in
        ' only at the end.
        r += 3
        Dim TitleRow As Integer = r
        Dim SubtotalRow As Integer
        Dim TotalRow As Integer

        r += 2
        ws.Cells(r, AccountNumberCol).Value = ""
        ws.Cells(r, AccountNameCol).Value = "Cost Pool"
        ws.Cells(r, AmountCol).Value = "Amounts per G/L"
        ws.Cells(r, AdjustmentCol).Value = "Adjustments"
        ws.Cells(r, ClaimedCol).Value = "Amounts Claimed"
        ws.Cells(r, AllocationCol).Value = String.Format("Base ({0})", Pool.AllocationUnits)
        ws.Cells(r, NotesCol).Value = "Percent of Total"
        ws.Cells(r, AccountNumberCol, r, RefsCol).Font.Bold = True
        ws.Cells(r, AccountNumberCol, r, RefsCol).HorizontalAlignment = HAlign.Center

        r += 1
        SubtotalRow = r
        ' Components with a zero or negative percent are skipped entirely, so they take no row and
        ' add nothing to the totals.
        For Each b As ValueBasedComponent In Pool.BaseComponents
            If b.Percent > 0.0 Then
                ws.Cells(r, AccountNameCol).Value = b.Source.ShortName
                ws.Cells(r, AmountCol).Value = b.GetAmount(Builder.DateRange, RateTypeEnum.Actual)
                ws.Cells(r, AdjustmentCol).Value = 0
                ' Claimed is a live formula (amount plus adjustment), so editing the zero
                ' adjustment in the sheet updates the claimed value and the totals.
                ws.Cells(r, ClaimedCol).Formula = fAdd(r, AmountCol, r, AdjustmentCol)
                ws.Cells(r, AmountCol, r, ClaimedCol).NumberFormat = FormatStrings.Currency
                ws.Cells(r, AllocationCol).Value = b.Value
                ws.Cells(r, AllocationCol).NumberFormat = FormatStrings.Number
                ws.Cells(r, NotesCol).Value = b.Percent
                ws.Cells(r, NotesCol).NumberFormat = FormatStrings.Percentage
                Dim BaseSched As PoolBasedSchedule = Builder.GetScheduleForPool(b.Source, "")
                If BaseSched IsNot Nothing Then
                    ws.Hyperlinks.Add(ws.Cells(r, RefsCol), "", adr(BaseSched), "", BaseSched.FullCaption)
                End If
                r += 1
            End If
        Next
        ' r now points one past the last component row. For example, with SubtotalRow 11 and three
        ' rows written (11 to 13), r is 14 and TotalRow is 13.
        TotalRow = r - 1

        ' A total row is written only when at least two components were listed. With one row,
        ' TotalRow equals SubtotalRow, so no total row is written.
        If SubtotalRow < TotalRow Then
            ws.Cells(r, AccountNameCol).Value = "Total"
            ws.Cells(r, AmountCol).Formula = fSum(SubtotalRow, AmountCol, TotalRow, AmountCol)
            ws.Cells(r, AdjustmentCol).Formula = fSum(SubtotalRow, AdjustmentCol, TotalRow, AdjustmentCol)
            ws.Cells(r, ClaimedCol).Formula = fSum(SubtotalRow, ClaimedCol, TotalRow, ClaimedCol)
            ws.Cells(r, AmountCol, r, ClaimedCol).NumberFormat = FormatStrings.Currency
            ws.Cells(r, AllocationCol).Formula = fSum(SubtotalRow, AllocationCol, TotalRow, AllocationCol)
            ws.Cells(r, AllocationCol).NumberFormat = FormatStrings.Number
            ws.Names.Add(RefKey("ClaimedBase{0}", Pool.RefName), fRef(r, AllocationCol))
            ws.Cells(r, NotesCol).Formula = fSum(SubtotalRow, NotesCol, TotalRow, NotesCol)
            ws.Cells(r, NotesCol).NumberFormat = FormatStrings.Percentage
            ws.Cells(TotalRow, AmountCol, TotalRow, NotesCol).Borders(BordersIndex.EdgeBottom).LineStyle = LineStyle.Continuous
            ws.Cells(r, AmountCol, r, NotesCol).Borders(BordersIndex.EdgeBottom).LineStyle = LineStyle.Double
            r += 1
        Else
            ' Without a total, the name points at the single component's base cell, or at an
            ' unwritten cell when none qualified.
            ws.Names.Add(RefKey("ClaimedBase{0}", Pool.RefName), fRef(SubtotalRow, AllocationCol))
        End If

        AutoFitAll()

        ' The title is set after AutoFitAll, so its text is not part of whatever that fitting
        ' measures.
        ws.Cells(TitleRow, 1).Value = String.Format("Allocation of expenses based on {0}", Pool.AllocationUnits)
        ws.Cells(TitleRow, 1).Font.Bold = True
    End Sub
#End Region

    ''' <summary>
    ''' The empty override means the base class's finishing steps are not run for this schedule.
    ''' </summary>
    Public Overrides Sub FinishFormat()
        ' Don't need all this  
    End Sub
End Class
