' Builds two cost-accounting worksheets with SpreadsheetGear. SchedE writes one block per indirect
' cost pool: a row linked to the pool schedule's totals, the pool's base components with amount,
' adjustment and claimed columns, a base total, and a pool-over-base rate. While doing so it
' registers a reference for each base component's claimed cell and a ClaimedBase name per pool.
' SchedF reads those through Builder.GetSchedule and fills fixed cells with half-year rate rows,
' SchedF1 net book values and COMRate names per pool. Its Build runs Calculate first, because
' BuildWorksheet depends on the pool list Calculate fills.
Option Explicit On

Imports SpreadsheetGear

Public Class SchedE
    Inherits Schedule

    ''' <summary>
    ''' Column indexes are consecutive offsets from FirstCol, so with FirstCol = 1 the label is
    ''' column 1 and the references column 6; TotalRow keeps -1 until a grand-total row is written.
    ''' </summary>
    Public LabelCol, AmountCol, AdjustmentCol, ClaimedCol, NotesCol, RefsCol, TotalRow As Integer
    Public Sub New()
        MyBase.New("")
        LabelCol = FirstCol
        AmountCol = FirstCol + 1
        AdjustmentCol = FirstCol + 2
        ClaimedCol = FirstCol + 3
        NotesCol = FirstCol + 4
        RefsCol = FirstCol + 5

        TotalRow = -1
    End Sub

    ''' <summary>
    ''' The cursor r starts at FirstDataRow and each indirect pool's block advances it; pools of any
    ''' other class produce no rows.
    ''' </summary>
    Public Overrides Sub BuildWorksheet()
        r = FirstDataRow
        For Each Pool As CostPool In Builder.Model.CostPools
            If Pool.PoolClass = PoolClassEnum.Indirect Then
                WriteIndirect(Pool)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Trace with the name at row 5 and two components: pool row 6, r jumps to 8 for the Base
    ''' label, components at 9 and 10, total at 11, rate at 13, and r ends at 16 for the next pool.
    ''' </summary>
    Private Sub WriteIndirect(ByVal Pool As CostPool)
        ws.Cells(r, LabelCol).Value = Pool.ShortName
        ws.Cells(r, LabelCol).Font.Bold = True
        r += 1
        Dim PoolRow As PoolBasedSchedule = Builder.GetScheduleForPool(Pool, "")
        ' Stays 0 when the pool schedule is missing or has no positive TotalRow, in which case no
        ' pool row is written.
        Dim PoolTotalRow As Integer
        If PoolRow IsNot Nothing AndAlso PoolRow.TotalRow > 0 Then
            ws.Cells(r, LabelCol).Value = Indent("Pool", 1)
            ws.Cells(r, AmountCol).Formula = fRef(PoolRow.Worksheet, PoolRow.TotalRow, PoolRow.AmountCol)
            ws.Cells(r, AdjustmentCol).Formula = fRef(PoolRow.Worksheet, PoolRow.TotalRow, PoolRow.AdjustmentCol)
            ws.Cells(r, ClaimedCol).Formula = fRef(PoolRow.Worksheet, PoolRow.TotalRow, PoolRow.ClaimedCol)
            ws.Cells(r, AmountCol, r, ClaimedCol).NumberFormat = FormatStrings.Currency
            ws.Cells(r, AmountCol, r, ClaimedCol).Borders(BordersIndex.EdgeBottom).LineStyle = LineStyle.Double
            ' The reference cell becomes a hyperlink to the pool schedule, shown with its
            ' FullCaption.
            ws.Hyperlinks.Add(ws.Cells(r, RefsCol), "", adr(PoolRow), "", PoolRow.FullCaption)
            PoolTotalRow = r
            r += 2
        End If
        ws.Cells(r, LabelCol).Value = Indent("Base", 1)
        r += 1
        Dim BaseFirstRow = r
        For Each CostComp As CostComponent In Pool.BaseComponents
            ws.Cells(r, LabelCol).Value = CostComp.Name
            ' Registered before WriteDetailRow because that call advances r; SchedF.GetTotalBPBase
            ' finds this claimed cell again through the same key.
            AddRef("BaseComponent:" & CostComp.id, r, ClaimedCol)
            ' WriteDetailRow rewrites the label cell with the name indented two levels; the amount
            ' is the component's actual amount over the builder's date range.
            WriteDetailRow(CostComp.Name, CostComp.GetAmount(Builder.DateRange, RateTypeEnum.Actual), 2, "")
        Next
        ' WriteTotalRow writes nothing with fewer than two components, so r - 1 then points at the
        ' single component's row, or at the Base label row when there are none, and the name and
        ' rate below use that row.
        WriteTotalRow(Indent("Total Base", 1), BaseFirstRow, r - 1, True, "")
        ws.Names.Add(RefKey("ClaimedBase{0}", Pool.RefName), fRef(r - 1, ClaimedCol))
        Dim BaseTotalRow = r - 1
        r += 1
        ws.Cells(r, LabelCol).Value = Indent(Pool.ShortName & " Rate", 1)
        ' The rate is pool over base, with 0 when the base is zero; a pool of 50,000 over a base
        ' of 200,000 shows 25%.
        ws.Cells(r, AmountCol).Formula = "=if(" & adr(BaseTotalRow, AmountCol) & "<>0," & adr(PoolTotalRow, AmountCol) & "/" & adr(BaseTotalRow, AmountCol) & ",0)"
        ws.Cells(r, AmountCol).NumberFormat = FormatStrings.Percentage
        ws.Cells(r, ClaimedCol).Formula = "=if(" & adr(BaseTotalRow, ClaimedCol) & "<>0," & adr(PoolTotalRow, ClaimedCol) & "/" & adr(BaseTotalRow, ClaimedCol) & ",0)"
        ws.Cells(r, ClaimedCol).NumberFormat = FormatStrings.Percentage
        r += 3
    End Sub

    Public Overrides Sub WriteHeader()
        ws.Cells(HeaderRow, LabelCol).Value = "Cost Pool"
        ws.Cells(HeaderRow, AmountCol).Value = "Amounts per G/L"
        ws.Cells(HeaderRow, AdjustmentCol).Value = "Adjustments"
        ws.Cells(HeaderRow, ClaimedCol).Value = "Amounts Claimed"
        ws.Cells(HeaderRow, NotesCol).Value = "Notes"
        ws.Cells(HeaderRow, RefsCol).Value = "References"
        ws.Cells(HeaderRow, LabelCol, HeaderRow, RefsCol).Font.Bold = True
        ws.Cells(HeaderRow, LabelCol, HeaderRow, RefsCol).HorizontalAlignment = SpreadsheetGear.HAlign.Center
    End Sub

    ''' <summary>
    ''' The adjustment starts at 0 and Claimed is a formula adding Amount and Adjustment, so an
    ''' edited adjustment flows into every total above it; an empty format means currency.
    ''' </summary>
    Public Sub WriteDetailRow(ByVal Name As String, ByVal Amount As Double,
       Optional ByVal Level As Integer = 0,
       Optional ByVal ValueFormat As String = "")
        If String.IsNullOrEmpty(ValueFormat) Then ValueFormat = FormatStrings.Currency
        ws.Cells(r, LabelCol).Value = Indent(Name, Level)
        ws.Cells(r, AmountCol).Value = Amount
        ws.Cells(r, AdjustmentCol).Value = 0
        ws.Cells(r, ClaimedCol).Formula = fAdd(r, AmountCol, r, AdjustmentCol)
        ws.Cells(r, AmountCol, r, ClaimedCol).NumberFormat = ValueFormat
        r += 1
    End Sub

    Public Sub WriteTotalRow(ByVal Label As String, ByVal FirstRow As Integer, ByVal LastRow As Integer,
      Optional ByVal IsGrandTotal As Boolean = False, Optional ByVal ValueFormat As String = "")
        ' Needs at least two detail rows; otherwise nothing is written and r does not move.
        If LastRow <= FirstRow Then Exit Sub
        If String.IsNullOrEmpty(ValueFormat) Then ValueFormat = FormatStrings.Currency
        ws.Cells(r, LabelCol).Value = Label
        ws.Cells(r, AmountCol).Formula = fSum(FirstRow, AmountCol, LastRow, AmountCol)
        ws.Cells(r, AdjustmentCol).Formula = fSum(FirstRow, AdjustmentCol, LastRow, AdjustmentCol)
        ws.Cells(r, ClaimedCol).Formula = fSum(FirstRow, ClaimedCol, LastRow, ClaimedCol)
        ws.Cells(r, AmountCol, r, ClaimedCol).NumberFormat = ValueFormat
        ' The last detail row gets a single rule; a grand total also gets a double rule and
        ' becomes TotalRow.
        ws.Cells(LastRow, AmountCol).Borders(BordersIndex.EdgeBottom).LineStyle = LineStyle.Continuous
        ws.Cells(LastRow, AdjustmentCol).Borders(BordersIndex.EdgeBottom).LineStyle = LineStyle.Continuous
        ws.Cells(LastRow, ClaimedCol).Borders(BordersIndex.EdgeBottom).LineStyle = LineStyle.Continuous
        If IsGrandTotal Then
            ws.Cells(r, AmountCol).Borders(BordersIndex.EdgeBottom).LineStyle = LineStyle.Double
            ws.Cells(r, AdjustmentCol).Borders(BordersIndex.EdgeBottom).LineStyle = LineStyle.Double
            ws.Cells(r, ClaimedCol).Borders(BordersIndex.EdgeBottom).LineStyle = LineStyle.Double
            TotalRow = r
        End If
        r += 1
    End Sub

    Public Overrides Sub FinishFormat()
        ' Row 0 with Columns applies the alignment to the whole references column, before
        ' AutoFitAll and the fixed 30-wide notes column.
        ws.Cells(0, RefsCol).Columns.HorizontalAlignment = HAlign.Center
        AutoFitAll()
        ws.Cells(0, NotesCol).ColumnWidth = 30
    End Sub
End Class

Public Class SchedF
    Inherits Schedule

    ''' <summary>
    ''' SchedF1 and SchedE are fetched in BuildWorksheet; Pools is filled by Calculate.
    ''' </summary>
    Dim SchedF1 As SchedF1
    Dim SchedE As SchedE
    Dim Pools As List(Of CostPool)

    Public Sub New()
        MyBase.New("")
    End Sub

    Public Overrides ReadOnly Property ShowGridlines() As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Keeps the model's order, taking only indirect pools flagged UseForCOM.
    ''' </summary>
    Public Overrides Sub Calculate()
        Pools = New List(Of CostPool)
        For Each Pool As CostPool In Model.CostPools
            If Pool.PoolClass = PoolClassEnum.Indirect AndAlso Pool.UseForCOM Then
                Pools.Add(Pool)
            End If
        Next
    End Sub
    Public Overrides ReadOnly Property AffectsSchedules() As String()
        Get
            Return {"SchedH"}
        End Get
    End Property
    Public Overrides Sub Build()
        Calculate()
        BuildWorksheet()
        WriteTitle()
        FinishFormat()
    End Sub

    ''' <summary>
    ''' Checks every pool in the model whatever its class; when none has UseForCOM the loop ends
    ''' without a Return and the function yields False.
    ''' </summary>
    Private Function AnyCOMPools() As Boolean
        For Each Pool As CostPool In Model.CostPools
            If Pool.UseForCOM Then Return True
        Next
    End Function

    Public Overrides Sub BuildWorksheet()
        ' Without SchedF1 or SchedE nothing is written to this sheet.
        SchedF1 = Builder.GetSchedule("SchedF1", 0)
        If SchedF1 Is Nothing Then Exit Sub
        SchedE = Builder.GetSchedule("SchedE", 0)
        If SchedE Is Nothing Then Exit Sub
        Dim OneSetpoint = AnyCOMPools()
        SetupRateCalc()
        If OneSetpoint Then
            ' With no COM pools, the fixed cells in rows 18 to 23 of column 5 and the per-pool
            ' value columns are left empty.
            ws.Cells(18, 5).Value = fNamedRef(SchedF1.Worksheet, "AvgNBVRecorded")
            ws.Cells(19, 5).Value = fNamedRef(SchedF1.Worksheet, "AvgNBVLeased")
            ws.Cells(20, 5).Value = fNamedRef(SchedF1.Worksheet, "AvgNBVCorporate")
            ws.Cells(21, 5).Value = fSum(18, 5, 20, 5)
            ws.Cells(22, 5).Value = fNamedRef(SchedF1.Worksheet, "TotalUndistributed")
            ws.Cells(23, 5).Value = fNamedRef(SchedF1.Worksheet, "TotalDistributed")
        End If
        ' Non-corporate pools fill rows from 25; each gets a COMRate name pointing at column 10 of
        ' its row, which the B&P formulas below use.
        Dim FirstTableRow = 25
        Dim r = FirstTableRow
        For Each Pool In Pools
            If Pool.PoolType = PoolTypeEnum.Corporate Then Continue For
            ws.Cells(r, 2).Value = Pool.ShortName
            If OneSetpoint Then
                ws.Cells(r, 5).Value = fNamedRef(SchedF1.Worksheet, "Dist{0}", Pool.RefName)
                ws.Cells(r, 6).Value = fNamedRef(SchedF1.Worksheet, "Undist{0}", Pool.RefName)
                ws.Cells(r, 9).Value = fNamedRef(SchedE.Worksheet, "ClaimedBase{0}", Pool.RefName)
            End If
            ws.Names.Add("COMRate" & Pool.RefName, fRef(r, 10))
            r += 1
        Next
        ' For each non-corporate pool with IR&D or B&P base components, column 9 holds the negated
        ' claimed base and column 8 multiplies it by the pool's COMRate; claimed cells 1,000 and
        ' 500 at a rate of 0.002 give -1,500 and -3.
        ws.Cells(r, 2).Value = "Less COM on IR&D / B&P"
        r += 1
        Dim FirstBPRow = r
        Dim BPRows = 0
        For Each Pool In Pools
            If Pool.PoolType = PoolTypeEnum.Corporate Then Continue For
            Dim TotalBPBase As String = GetTotalBPBase(Pool)
            If Not String.IsNullOrEmpty(TotalBPBase) Then
                ws.Cells(r, 2).Value = Indent(Pool.ShortName, 4)
                ws.Cells(r, 8).Formula = "=" & adr(r, 9) & "*COMRate" & Pool.RefName
                ws.Cells(r, 9).Formula = TotalBPBase
                r += 1
                BPRows += 1
            End If
        Next
        ws.Cells(r, 2).Value = "Subtotal"
        ' The subtotal spans from row 25, so it sums column 8 across both the pool rows and the
        ' B&P rows.
        ws.Cells(r, 8).Value = fSum(FirstTableRow, 8, r - 1, 8)
        r += 1

        Dim CorpPool As CostPool = Nothing
        ' The corporate section starts at row 32 whatever row the section above reached.
        Dim FirstCorpRow = 32
        r = FirstCorpRow
        For Each Pool In Pools
            If Pool.PoolType = PoolTypeEnum.Corporate Then
                ' Only the first corporate pool supplies the claimed base and COMRate name on the
                ' subtotal row.
                If CorpPool Is Nothing Then CorpPool = Pool
                ws.Cells(r, 2).Value = Pool.ShortName
                If OneSetpoint Then
                    ws.Cells(r, 5).Value = fNamedRef(SchedF1.Worksheet, "Dist{0}", Pool.RefName)
                    ws.Cells(r, 6).Value = fNamedRef(SchedF1.Worksheet, "Undist{0}", Pool.RefName)
                End If
                r += 1
            End If
        Next
        ws.Cells(r, 2).Value = "Add COM on IR&D / B&P"
        ' Multiplying the B&P sum by -1 adds the deducted COM back into the corporate section.
        ws.Cells(r, 8).Value = fSum(FirstBPRow, 8, FirstBPRow + BPRows - 1, 8) & "*-1"
        r += 1
        If CorpPool IsNot Nothing Then
            ws.Cells(r, 1).Value = "Subtotal"
            ws.Cells(r, 8).Value = fSum(FirstCorpRow, 8, r - 1, 8)
            ws.Cells(r, 9).Value = fNamedRef(SchedE.Worksheet, "ClaimedBase{0}", CorpPool.RefName)
            ws.Names.Add("COMRate" & CorpPool.RefName, fRef(r, 10))
        End If
    End Sub

    ''' <summary>
    ''' Returns "=-1*(" followed by the matching claimed-cell refs joined with "+" and a closing
    ''' bracket; components with no account, no matching flag or no registered ref are skipped, and
    ''' an empty string means none matched.
    ''' </summary>
    Private Function GetTotalBPBase(ByVal Pool As CostPool) As String
        Dim BPFlags As ReportingCategoryFlags = ReportingCategoryFlags.RD Or ReportingCategoryFlags.BP
        Dim s As New System.Text.StringBuilder
        For Each CostComp As CostComponent In Pool.BaseComponents
            Dim Acct As Account = CostComp.OriginalAccount()
            If Acct IsNot Nothing Then
                ' Either the IR&D or the B&P bit set on the account is enough to match.
                If (Acct.ReportingCategory And BPFlags) <> 0 Then
                    Dim Ref = SchedE.GetRef("BaseComponent:" & CostComp.id, False)
                    If Not String.IsNullOrEmpty(Ref) Then
                        If s.Length = 0 Then
                            s.Append("=-1*(")
                        Else
                            s.Append("+")
                        End If
                        s.Append(Ref)
                    End If
                End If
            End If
        Next
        Dim ret As String
        If s.Length > 0 Then
            s.Append(")")
            ret = s.ToString
        Else
            ret = String.Empty
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Splits the builder's date range into periods that close before each January or July,
    ''' starting on the 1st of the start month; a range from March 15 to December 31 gives March to
    ''' June (4 months) and July to December (6 months).
    ''' </summary>
    Private Sub SetupRateCalc()
        Dim months As New List(Of DateRange)
        Dim monthcounts As New List(Of Integer)
        'Break into six-month chunks
        Dim HalfYearStart = Builder.DateRange.Start
        Dim HalfYearEnd = New Date(HalfYearStart.Year, HalfYearStart.Month, 1)
        Dim End2 = HalfYearEnd.AddMonths(1)
        Dim Count = 1
        Do While End2 < Builder.DateRange.End
            If End2.Month = 1 OrElse End2.Month = 7 Then
                months.Add(New DateRange(HalfYearEnd, End2.AddDays(-1)))
                monthcounts.Add(Count)
                HalfYearEnd = End2
                Count = 1
            Else
                Count += 1
            End If
            End2 = End2.AddMonths(1)
        Loop
        months.Add(New DateRange(HalfYearEnd, End2.AddDays(-1)))
        monthcounts.Add(Count)

        Dim row, col As Integer
        row = 10
        col = 1
        ' Only the first three periods fill rows 10 to 12; missing ones are blanked, and the rate
        ' column starts as the text "0%".
        For x = 0 To 2
            If x < months.Count Then
                If months(x).Start.Month = months(x).End.Month Then
                    ws.Cells(row, col).Value = String.Format("{0:MMM dd} to {1:dd yy}", months(x).Start, months(x).End)
                Else
                    ws.Cells(row, col).Value = String.Format("{0:MMM yy} to {1:MMM yy}", months(x).Start, months(x).End)
                End If
                ws.Cells(row, col + 1).Value = "0%"
                ws.Cells(row, col + 2).Value = monthcounts(x)
            Else
                ws.Cells(row, col).Value = ""
                ws.Cells(row, col + 1).Value = ""
                ws.Cells(row, col + 2).Value = ""
            End If
            ' Column 4 is months / 12 × rate, or blank when the month count is blank; 6 months at
            ' 4% gives 2%.
            ws.Cells(row, col + 3).Formula = "=if(" & adr(row, col + 2) & "<>""""," & adr(row, col + 2) & "/12*" & adr(row, col + 1) & ",""""" & ")"
            row += 1
        Next
    End Sub

    ''' <summary>
    ''' These fixed ranges match the cell positions written above, and column 10 holds the COM rates
    ''' at five decimals.
    ''' </summary>
    Public Overrides Sub FinishFormat()
        ws.Cells(10, 2, 12, 2).NumberFormat = FormatStrings.Percentage
        ws.Cells(10, 4, 12, 4).NumberFormat = FormatStrings.Percentage
        ws.Cells(18, 5, 23, 5).NumberFormat = FormatStrings.Currency
        ws.Cells(25, 5, 34, 9).NumberFormat = FormatStrings.Currency
        ws.Cells(25, 10, 34, 10).NumberFormat = "##0.00000"
        ws.Cells(35, 5, 35, 8).NumberFormat = FormatStrings.Currency
        SetGridlines()
    End Sub
End Class
