' Builds the fixed-asset cost-of-money worksheet. Calculate loads prior and current balances for
' fixed-asset accounts over the builder's date range and keeps the indirect pools flagged
' UseForCOM. BuildWorksheet then writes three blocks: a summary, the net book value detail in
' columns 1 to 3 below it, and an allocation table to the right of that detail. The summary's
' formulas refer only to workbook names such as RecordedPrior, LeasedCurrent and
' <pool>AllocationPercent, which are defined later by WriteAssetTotalRow, WriteAssetLine and
' WriteAllocation. Calculate must run before BuildWorksheet, because the query and Pools are set
' only there.
Imports System.Data.SQLite
Imports SpreadsheetGear

Public Class SchedF1
    Inherits Schedule

    ''' <summary>
    ''' Indirect-class pools used for cost of money, in Model.CostPools order. Each gets one
    ''' Distributed column and one Allocation column in WriteTop, and an empty list makes
    ''' BuildWorksheet write nothing.
    ''' </summary>
    Dim Pools As List(Of CostPool)
    ''' <summary>
    ''' Fixed-asset balances keyed by account id, with Current and Prior columns read by the lookups
    ''' below.
    ''' </summary>
    Dim BalanceSheetQuery As BalanceSheetComparisonQuery

    Public Sub New()
        MyBase.New("")
    End Sub

    Public Overrides ReadOnly Property AffectsSchedules() As String()
        Get
            Return {"SchedF"}
        End Get
    End Property


    ''' <summary>
    ''' Both the query and the pool list are rebuilt on every call, so recalculating replaces them
    ''' rather than appending to them.
    ''' </summary>
    Public Overrides Sub Calculate()
        BalanceSheetQuery = New BalanceSheetComparisonQuery
        BalanceSheetQuery.DateRange = Builder.DateRange
        BalanceSheetQuery.AccountTypes.Add(AccountTypeEnum.FixedAsset)
        BalanceSheetQuery.LoadData()

        Pools = New List(Of CostPool)
        For Each P As CostPool In Model.CostPools
            If P.PoolClass = PoolClassEnum.ClassIndirect AndAlso P.UseForCOM Then
                Pools.Add(P)
            End If
        Next
    End Sub

    Public Overrides Sub BuildWorksheet()
        If Pools.Count = 0 Then Exit Sub

        ' r is the shared row cursor, and each block leaves it past its last row. WriteTop's r +=
        ' 7 plus the increment below puts the asset title at FirstDataRow + 8, the row that
        ' WriteAllocation hardcodes.
        r = FirstDataRow

        WriteTop()
        r += 1

        WriteAssets()
        r += 1

        WriteAllocation()
        r += 1
    End Sub

    ''' <summary>
    ''' Rows.Find looks up by account id and needs a primary key on AccountData. An account with no
    ''' row counts as 0 rather than failing.
    ''' </summary>
    Private Function GetCurrentValue(ByVal Account As Account) As Double
        Dim Found As DataRow = BalanceSheetQuery.AccountData.Rows.Find(Account.id)
        If Found Is Nothing Then Return 0
        Return Found("Current")
    End Function

    Private Function GetPriorValue(ByVal Account As Account) As Double
        Dim Found As DataRow = BalanceSheetQuery.AccountData.Rows.Find(Account.id)
        If Found Is Nothing Then Return 0
        Return Found("Prior")
    End Function


    Private Sub WriteTop()
        Dim i As Integer
        Dim FirstFixedCol As Integer = 0

        Dim c As Integer = FirstCol
        Dim Types() As String = {"Recorded", "Leased", "Corporate"}
        Dim Labels() As String = {"Recorded", "Leased", "Corporate/Group"}
        ' Layout: headers on r and r + 1, one row per type from r + 2 (r + 2 to r + 4 for the
        ' three types), and the Total row at r + 5.
        Dim FirstCoreRow As Integer = r + 2
        Dim LastCoreRow As Integer = FirstCoreRow + Labels.Length - 1

        Dim TotalColAvg, TotalColDist, TotalColTotalDist, TotalColTotal As Integer

        'left side names
        ws.Cells(r + 0, c).Value = ""
        ws.Cells(r + 1, c).Value = ""
        For i = 0 To Labels.Length - 1
            ws.Cells(FirstCoreRow + i, c).Value = Labels(i)
        Next
        ws.Cells(LastCoreRow + 1, c).Value = "Total"

        c += 1
        TotalColAvg = c
        'average
        ws.Cells(r + 0, c).Value = "Average"
        ws.Cells(r + 1, c).Value = "Net Book Value"
        For i = 0 To Labels.Length - 1
            ' Averages the prior and current year-end balances through names that WriteAssets
            ' creates later; for example, Prior 100,000 and Current 80,000 give 90,000. Types and
            ' Labels must stay index-aligned for these names to match.
            ws.Cells(FirstCoreRow + i, c).Value = $"=({Types(i)}Prior + {Types(i)}Current)/2"
            ws.Names.Add("AvgNBV" & Types(i), fRef(FirstCoreRow + i, c))
        Next
        ws.Cells(LastCoreRow + 1, c).Formula = fSum(FirstCoreRow, c, LastCoreRow, c)

        c += 1
        TotalColDist = c

        'distributed by pool
        ws.Cells(r, c).Value = "Distributed"
        For Each Pool As CostPool In Pools
            ws.Cells(r + 1, c).Value = Pool.ShortName
            For i = 0 To Labels.Length - 1
                ' Distributed amounts start at zero, and the total row of each pool column is
                ' named Dist<RefName>.
                ws.Cells(FirstCoreRow + i, c).Value = 0
            Next
            ws.Cells(LastCoreRow + 1, c).Formula = fSum(FirstCoreRow, c, LastCoreRow, c)
            ws.Names.Add("Dist" & Pool.RefName, fRef(LastCoreRow + 1, c))
            c += 1
        Next
        ' The header is merged only when there are two or more pools. With a single pool the cell
        ' stays unmerged, but the bottom border still spans it.
        If c - 1 > TotalColDist Then
            ws.Cells(r, TotalColDist, r, c - 1).Merge()
        End If
        ws.Cells(r, TotalColDist, r, c - 1).Borders(BordersIndex.EdgeBottom).LineStyle = LineStyle.Thick

        'total distributed
        TotalColTotalDist = c
        ws.Cells(r + 0, c).Value = "Total"
        ws.Cells(r + 1, c).Value = "Distributed"
        For i = 0 To Labels.Length - 1
            ' For each row, sums the columns from TotalColDist through c - 1, which are exactly
            ' the Distributed columns just written.
            ws.Cells(FirstCoreRow + i, c).Formula = fSum(FirstCoreRow + i, TotalColDist, FirstCoreRow + i, c - 1)
        Next
        ws.Cells(LastCoreRow + 1, c).Formula = fSum(FirstCoreRow, c, LastCoreRow, c)
        ws.Names.Add("TotalDistributed", fRef(LastCoreRow + 1, c))

        'total
        c += 1
        TotalColTotal = c
        ws.Cells(r + 0, c).Value = "Total"
        ws.Cells(r + 1, c).Value = "Undistributed"
        For i = 0 To Labels.Length - 1
            ' Undistributed is average NBV minus total distributed, for example 90,000 - 15,000 =
            ' 75,000.
            ws.Cells(FirstCoreRow + i, c).Formula = $"={adr(FirstCoreRow + i, TotalColAvg)}-{adr(FirstCoreRow + i, TotalColTotalDist)}"
        Next
        ws.Cells(LastCoreRow + 1, c).Formula = fSum(FirstCoreRow, c, LastCoreRow, c)
        ws.Names.Add("TotalUndistributed", fRef(LastCoreRow + 1, c))

        'allocations
        c += 1
        ' TotalColDist is reused here to mark the first Allocation column, since the Distributed
        ' block no longer needs it.
        TotalColDist = c
        ws.Cells(r, c).Value = "Allocation of Undistributed"
        For Each Pool As CostPool In Pools
            ws.Cells(r + 1, c).Value = Pool.ShortName
            For i = 0 To Labels.Length - 1
                ' Spreads each row's undistributed amount by the pool's share from
                ' WriteAllocation, for example 75,000 * 40% = 30,000. The formula resolves only if
                ' WriteAllocation names a percent cell with this same RefName.
                ws.Cells(FirstCoreRow + i, c).Formula = $"={adr(FirstCoreRow + i, TotalColTotal)}*{Pool.RefName}AllocationPercent"
            Next
            ws.Cells(LastCoreRow + 1, c).Formula = fSum(FirstCoreRow, c, LastCoreRow, c)
            ws.Names.Add("Undist" & Pool.RefName, fRef(LastCoreRow + 1, c))
            c += 1
        Next
        If c - 1 > TotalColDist Then
            ws.Cells(r, TotalColDist, r, c - 1).Merge()
        End If
        ws.Cells(r, TotalColDist, r, c - 1).Borders(BordersIndex.EdgeBottom).LineStyle = LineStyle.Thick

        'Do formatting
        ws.Cells(r, FirstCol, r + 1, c - 1).Font.Bold = True
        ws.Cells(FirstCoreRow, 1, LastCoreRow + 1, c - 1).NumberFormat = FormatStrings.Currency
        ws.Cells(LastCoreRow + 1, 1, LastCoreRow + 1, c - 1).Font.Bold = True
        ws.Cells(LastCoreRow + 1, 1, LastCoreRow + 1, c - 1).Borders(BordersIndex.EdgeTop).LineStyle = LineStyle.Thick
        ws.Cells(LastCoreRow + 1, 1, LastCoreRow + 1, c - 1).Borders(BordersIndex.EdgeBottom).LineStyle = LineStyle.Double
        ws.Cells(r, FirstCol, r + 1, c).HorizontalAlignment = HAlign.Center

        ws.Cells(FirstCoreRow, 1, LastCoreRow, c - 1).NumberFormat = FormatStrings.Currency

        ' The block uses r to r + 5. Ending at r + 7 leaves one blank row, and BuildWorksheet's
        ' increment adds another, so the asset title lands at FirstDataRow + 8.
        r += 7
    End Sub

    Private Sub WriteAllocation()
        ' Uses a local r, not the shared cursor, fixed at FirstDataRow + 8 where WriteAssets
        ' starts. This places the table beside the asset block from FirstCol + 4 instead of below
        ' it, so changing WriteTop's height means changing this offset too.
        Dim r As Integer = FirstDataRow + 8
        Dim c As Integer = FirstCol + 4

        Dim Pool As CostPool = PickAllocationCenter()

        ' If there is no allocation pool, or its units are "percentage" in any letter case, the
        ' units column stays blank and only percentages are shown.
        Dim IsPercentage As Boolean = (Pool Is Nothing OrElse Pool.AllocationUnits.ToLower = "percentage")

        ws.Cells(r, c).Value = "Allocation to Indirect Cost Pools"
        ws.Cells(r, c, r, c + 2).Merge()
        ws.Cells(r, c, r, c + 2).HorizontalAlignment = HAlign.Center
        ws.Cells(r, c, r, c + 2).Font.Bold = True

        r += 1

        ws.Cells(r, c + 0).Value = "Cost Pool"
        If IsPercentage = False Then
            ws.Cells(r, c + 1).Value = Pool.AllocationUnits
        End If
        ws.Cells(r, c + 2).Value = "Percentage"
        ws.Cells(r, c, r, c + 2).Font.Bold = True

        r += 1
        Dim FirstRow As Integer = r

        If Pool Is Nothing Then
            ' Fallback when no allocation pool exists: every indirect pool gets 0% except the
            ' last, which takes 100%, so three pools get 0%, 0% and 100%.
            For i As Integer = 0 To Pools.Count - 1
                ws.Cells(r, c + 0).Value = Pools(i).ShortName
                ws.Cells(r, c + 1).Value = ""
                If i = Pools.Count - 1 Then
                    ws.Cells(r, c + 2).Value = 1
                Else
                    ws.Cells(r, c + 2).Value = 0
                End If
                ws.Cells(r, c + 2).NumberFormat = FormatStrings.Percentage
                ws.Names.Add(Pools(i).RefName & "AllocationPercent", fRef(r, c + 2))
                r += 1
            Next
        Else
            ' Rows follow the allocation pool's base components, not Pools. Each component's
            ' source RefName names its percent cell, and that name is what WriteTop's allocation
            ' formulas look up.
            For Each CC As ValueBasedComponent In Pool.BaseComponents
                ws.Cells(r, c + 0).Value = CC.Source.ShortName
                If IsPercentage = False Then
                    ws.Cells(r, c + 1).Value = CC.Value
                End If
                ws.Cells(r, c + 2).Value = CC.Percent
                ws.Cells(r, c + 2).NumberFormat = FormatStrings.Percentage
                ws.Names.Add(CC.Source.RefName & "AllocationPercent", fRef(r, c + 2))
                r += 1
            Next
        End If

        'total
        ws.Cells(r, c + 0).Value = "Total"
        If IsPercentage = False Then
            ws.Cells(r, c + 1).Formula = fSum(FirstRow, c + 1, r - 1, c + 1)
        End If
        ' Sums the percentages as written, so the total is whatever the components supply and is
        ' not forced to 100%.
        ws.Cells(r, c + 2).Formula = fSum(FirstRow, c + 2, r - 1, c + 2)
        ws.Cells(r, c + 2).NumberFormat = FormatStrings.Percentage
        ws.Cells(r, c, r, c + 2).Font.Bold = True
        ws.Cells(r, c + 1, r, c + 2).Borders(BordersIndex.EdgeTop).LineStyle = LineStyle.Thick
        ws.Cells(r, c + 1, r, c + 2).Borders(BordersIndex.EdgeBottom).LineStyle = LineStyle.Double

        r += 1

    End Sub

    Private Function PickAllocationCenter() As CostPool
        For Each P As CostPool In Model.CostPools
            ' The first Allocation-type pool flagged UseForCOM, in Model.CostPools order, is
            ' chosen, and any later ones are ignored.
            If P.PoolType = PoolTypeEnum.Allocation AndAlso P.UseForCOM Then Return P
        Next
        Return Nothing
    End Function

    Private Sub WriteAssets()
        ws.Cells(r, 1, r, 3).Value = "Calculation of Net Book Values"
        ws.Cells(r, 1, r, 3).Merge()
        ws.Cells(r + 1, 2).Value = "FYE"
        ' The prior year end is the day before the range start and the current one is the range
        ' end, both written as MM/dd/yyyy text.
        ws.Cells(r + 2, 2).Value = String.Format("{0:MM/dd/yyyy}", Builder.DateRange.Start.AddDays(-1))
        ws.Cells(r + 1, 3).Value = "FYE"
        ws.Cells(r + 2, 3).Value = String.Format("{0:MM/dd/yyyy}", Builder.DateRange.End)
        ws.Cells(r, 1, r + 2, 3).Font.Bold = True
        ws.Cells(r, 1, r + 2, 3).HorizontalAlignment = HAlign.Center

        r += 3
        WriteRecordedAssets()
        r += 1

        ' Leased and corporate balances are not read from the ledger. WriteAssetLine writes zero
        ' placeholders, which the summary still averages.
        WriteAssetLine("Leased", "Leased Assets")
        r += 1

        WriteAssetLine("Corporate", "Corporate/Group Assets")
    End Sub

    Private Sub WriteAssetLine(ByVal Key As String, ByVal Label As String)
        ws.Cells(r, 1).Value = Label
        ws.Cells(r, 2).Value = 0
        ws.Cells(r, 3).Value = 0
        ' WriteTop's average formulas read these names, so Key must match an entry in its Types
        ' array.
        ws.Names.Add(Key & "Prior", fRef(r, 2))
        ws.Names.Add(Key & "Current", fRef(r, 3))
        ws.Cells(r, 2, r, 3).NumberFormat = FormatStrings.Currency
        ws.Cells(r, 1, r, 3).Font.Bold = True
        ws.Cells(r, 2, r, 3).Borders(BordersIndex.EdgeBottom).LineStyle = LineStyle.Double
        r += 1
    End Sub


    Private Sub WriteRecordedAssets()
        Dim RW As New RowWriter
        RW.ChildItemsHandler = AddressOf GetAssetChildren
        RW.LabelHandler = AddressOf WriteAssetLabelRow
        RW.DetailHandler = AddressOf WriteAssetDetailRow
        RW.TotalHandler = AddressOf WriteAssetTotalRow

        ' Write returns the number of rows it used, which moves the shared cursor past the
        ' recorded-asset tree.
        r += RW.Write(New CellInfo("ROOT", "Recorded Assets"), r, 0)
    End Sub

    ''' <summary>
    ''' Only fixed-asset accounts are expanded. ROOT yields those in Model.Accounts, an Account
    ''' yields its fixed-asset subaccounts, and any other item type gets an empty list.
    ''' </summary>
    Private Function GetAssetChildren(ByVal Item As CellInfo) As List(Of CellInfo)
        Dim L As New List(Of CellInfo)

        Select Case Item.ValueType
            Case "ROOT"
                For Each A As Account In Model.Accounts
                    If A.AccountType = AccountTypeEnum.FixedAsset Then
                        L.Add(New CellInfo(A))
                    End If
                Next
            Case "Account"
                Dim A As Account = Item.Value
                For Each A2 As Account In A.Accounts
                    If A2.AccountType = AccountTypeEnum.FixedAsset Then
                        L.Add(New CellInfo(A2))
                    End If
                Next
        End Select

        Return L
    End Function

    Private Function WriteAssetLabelRow(ByVal Item As CellInfo, ByVal Row As Integer, ByVal Level As Integer) As Integer
        Select Case Item.ValueType
            Case "ROOT"
                ws.Cells(Row, 1).Value = Item.Value
                ws.Cells(Row, 1).Font.Bold = True
            Case "Account"
                Dim A As Account = Item.Value
                ws.Cells(Row, 1).Value = Indent(A.NameWithNumber, Level)
        End Select

        ' Reports one row used, whether or not a label was written.
        Return 1
    End Function

    Private Function WriteAssetDetailRow(ByVal Item As CellInfo, ByVal Row As Integer, ByVal Level As Integer, ByVal IsOther As Boolean) As Integer
        Select Case Item.ValueType
            Case "Account"
                Dim A As Account = Item.Value
                Dim Current As Double = 0
                Dim Prior As Double = 0

                Dim Found As DataRow = BalanceSheetQuery.AccountData.Rows.Find(A.id)
                If Found IsNot Nothing Then
                    Current = Found("Current")
                    Prior = Found("Prior")
                End If

                ' An "Other" row with both balances at zero is skipped and reports 0 rows, so
                ' empty remainder lines do not appear.
                If IsOther AndAlso Current = 0 AndAlso Prior = 0 Then
                    Return 0
                End If

                If IsOther = True Then
                    ws.Cells(Row, 1).Value = Indent(A.NameWithNumber & " Other", Level)
                Else
                    ws.Cells(Row, 1).Value = Indent(A.NameWithNumber, Level)
                End If

                ' Prior goes in column 2 and Current in column 3, matching the FYE headers that
                ' WriteAssets writes.
                ws.Cells(Row, 2).Value = Prior
                ws.Cells(Row, 3).Value = Current

                ws.Cells(Row, 2, Row, 3).NumberFormat = FormatStrings.Currency

                Return 1
        End Select

        ' Items other than accounts write nothing and use no row.
        Return 0
    End Function

    Private Function WriteAssetTotalRow(ByVal Item As CellInfo, ByVal Row As Integer, ByVal Level As Integer, ByVal References As List(Of Integer)) As Integer
        Dim Format As Integer = 0

        Select Case Item.ValueType
            Case "ROOT"
                ' For ROOT the passed row carries only the top border. The total is written one
                ' row lower, which is why 2 rows are reported.
                ws.Cells(Row, 2, Row, 3).Borders(BordersIndex.EdgeTop).LineStyle = LineStyle.Thick
                Row += 1
                ws.Cells(Row, 1).Value = Indent($"Total {Item.Value}", Level)
                ws.Cells(Row, 2, Row, 3).Borders(BordersIndex.EdgeBottom).LineStyle = LineStyle.Double
                ws.Cells(Row, 1, Row, 3).Font.Bold = True
                ' These names feed WriteTop's Recorded average.
                ws.Names.Add("RecordedPrior", fRef(Row, 2))
                ws.Names.Add("RecordedCurrent", fRef(Row, 3))
                Format = 2
            Case "Account"
                Dim A As Account = Item.Value
                ws.Cells(Row, 1).Value = Indent("Total " & A.NameWithNumber, Level)
                ws.Cells(Row, 2, Row, 3).Borders(BordersIndex.EdgeTop).LineStyle = LineStyle.Thick
                Format = 1
        End Select

        ' Totals are live sums over the rows listed in References, so edits to detail cells flow
        ' through to the total.
        ws.Cells(Row, 2).Formula = fSum(References, 2)
        ws.Cells(Row, 3).Formula = fSum(References, 3)
        ws.Cells(Row, 2, Row, 3).NumberFormat = FormatStrings.Currency

        Return Format
    End Function
End Class
