''' <summary>
''' Summary Supplemental Schedule A
''' </summary>
Public MustInherit Class SupplA
    Inherits Schedule
    ''' <summary>
    ''' The constructor is protected, so only the SupplA1–SupplA4 variants are built; they differ
    ''' only in which pool type they list.
    ''' </summary>
    Protected Sub New()
        MyBase.New("")
    End Sub

    ''' <summary>
    ''' CurrentYear and PriorYear are filled by Calculate, which must run before WritePool because
    ''' every amount is read for these two ranges.
    ''' </summary>
    Private _CurrentYear As DateRange

    Public Property CurrentYear() As DateRange
        Get
            Return _CurrentYear
        End Get
        Set(ByVal value As DateRange)
            _CurrentYear = value
        End Set
    End Property

    Private _PriorYear As DateRange

    Public Property PriorYear() As DateRange
        Get
            Return _PriorYear
        End Get
        Set(ByVal value As DateRange)
            _PriorYear = value
        End Set
    End Property


    Public Overrides Sub Calculate()
        _CurrentYear = Builder.DateRange
        ' The prior range is the current one shifted back a year. AddYears turns Feb 29 into Feb
        ' 28.
        _PriorYear = New DateRange(_CurrentYear.Start.AddYears(-1), _CurrentYear.End.AddYears(-1))
    End Sub

    ''' <summary>
    ''' The layout is eight columns from FirstCol. Only the first seven are centred, so Reference
    ''' keeps its default alignment.
    ''' </summary>
    Public Overrides Sub WriteHeader()
        Dim rHeader = CInt(HeaderRow)
        Dim cStart = FirstCol

        ws.Cells(rHeader, cStart).Value = "Account"
        ws.Cells(rHeader, cStart + 1).Value = "Description"
        ws.Cells(rHeader, cStart + 2).Value = "Prior Year"
        ws.Cells(rHeader, cStart + 3).Value = "Current Year"
        ws.Cells(rHeader, cStart + 4).Value = "$ Change"
        ws.Cells(rHeader, cStart + 5).Value = "% Change"
        ws.Cells(rHeader, cStart + 6).Value = "% of Total"
        ws.Cells(rHeader, cStart + 7).Value = "Reference"
        ws.Cells(rHeader, cStart, rHeader, cStart + 7).Font.Bold = True
        ws.Cells(rHeader, cStart, rHeader, cStart + 6).HorizontalAlignment = SpreadsheetGear.HAlign.Center

        ' Number formats are set on whole columns here; the detail and total writers set the same
        ' formats again cell by cell.
        ws.Cells(0, cStart + 2, 0, cStart + 4).Columns.NumberFormat = FormatStrings.Currency
        ws.Cells(0, cStart + 5, 0, cStart + 6).Columns.NumberFormat = FormatStrings.Percentage

        FirstDataRow = rHeader + 1
    End Sub

    ''' <summary>
    ''' Writes a pool block: title row, account detail rows and pool total. Pools whose class is not
    ''' Allocation also get an allocation section with its own total and a grand total. Example with
    ''' the title at 10, three account rows and two allocations: accounts 11–13, subtotal 14,
    ''' allocation header 15, allocations 16–17, allocation total 18, grand total 19, then r is 20.
    ''' </summary>
    Protected Sub WritePool(ByVal Pool As CostPool)
        ' Pool Title
        ws.Cells(r, 2).Value = Pool.ShortName
        ws.Cells(r, 2).Font.Bold = True

        'Link to Schedule
        Dim PoolSchedule = Builder.GetScheduleForPool(Pool, "SchedB SchedC SchedD SchedG")

        If PoolSchedule IsNot Nothing Then
            ws.Hyperlinks.Add(ws.Cells(r, FirstCol + 7), "", adr(PoolSchedule), "", PoolSchedule.FullCaption)
        End If

        ' Account Detail
        Dim PoolTotalName = String.Format("{0}PoolSubtotal", Pool.RefName)
        Dim AllocTotalName = String.Format("{0}AllocationSubtotal", Pool.RefName)
        r += 1
        Dim rAcctStart = r
        WriteAccountDetail(Pool.Account, 0, PoolTotalName)
        Dim rAcctEnd = r - 1
        Dim rTotalPool = rAcctEnd + 1
        r += 1


        Dim rTotalAlloc As Integer
        Dim rAllocStart As Integer, rAllocEnd As Integer
        Dim rAllocHeader = r
        rAllocStart = 0
        rAllocEnd = 0
        Dim HasAllos = False
        ' Pools of the Allocation class skip this section, so HasAllos stays False and only the
        ' single total line is written.
        If Pool.PoolClass <> PoolClassEnum.Allocation Then
            r += 1
            rAllocStart = r
            HasAllos = WriteAllocations(Pool, AllocTotalName)
            rAllocEnd = r - 1
        End If

        If HasAllos Then
            ws.Cells(rAllocHeader, FirstCol + 1).Value = "Intermediate Allocations"
            ws.Cells(rAllocHeader, FirstCol + 1).Font.Bold = True
            rTotalAlloc = rAllocEnd + 1
            ' With allocations, the pool line becomes a subtotal with a single top border; % of
            ' Total for the accounts is measured against that subtotal.
            WriteTotalLine("Subtotal " + Pool.ShortName, rTotalPool, rAcctStart, rAcctEnd, PoolTotalName, False)
            WriteTotalLine("Total Intermediate Allocations", rTotalAlloc, rAllocStart, rAllocEnd, AllocTotalName, False)
            WriteGrandTotalLine("Total " + Pool.ShortName, rTotalAlloc + 1, rTotalPool, rTotalAlloc)
            r = rTotalAlloc + 2
        Else
            ' WriteAccountDetail always writes at least the pool's own account row, so this range
            ' is never empty here.
            If rAcctEnd >= rAcctStart Then
                WriteTotalLine("Total " + Pool.ShortName, rTotalPool, rAcctStart, rAcctEnd, PoolTotalName, True)
                r = rTotalPool + 1
            End If
        End If

    End Sub

    ''' <summary>
    ''' Walks depth-first: each account's row is written before its children, and each level is
    ''' indented one step more. Every row shares the pool's TotalName, so % of Total is against the
    ''' pool subtotal.
    ''' </summary>
    Private Sub WriteAccountDetail(ByVal Account As Account, Optional ByVal Level As Integer = 0, Optional ByVal TotalName As String = "")

        Dim PriorAmount As Double = Account.GetAmount(PriorYear)
        Dim CurrentAmount As Double = Account.GetAmount(CurrentYear)
        WriteDetailRow(Account.AccountNumber, Account.NameWithoutNumber, PriorAmount, CurrentAmount, Level, TotalName)
        For Each Acct As Account In Account.Accounts
            WriteAccountDetail(Acct, Level + 1, TotalName)
        Next
    End Sub

    ''' <summary>
    ''' Makes two passes. The first lists components of every other Indirect pool whose SourceId is
    ''' this pool's id. The second lists this pool's own components through GetAllocation. It
    ''' returns True if either pass wrote a row.
    ''' </summary>
    Private Function WriteAllocations(ByVal Pool As CostPool, ByVal AllocTotalName As String) As Boolean
        Dim HasAllos = False
        ' Write the allocations out of pools generated from this one
        ' and then out of this pool
        For Each APool As CostPool In Model.CostPools
            If APool IsNot Pool AndAlso APool.PoolType = PoolTypeEnum.Indirect Then
                For Each AComp As ValueBasedComponent In APool.BaseComponents
                    If AComp.SourceId = Pool.id Then
                        ' NOTE: make sure to ask for the original input value not allocated
                        Dim CurrentAmount = AComp.GetAmount(CurrentYear, RateType)
                        Dim PriorAmount = AComp.GetAmount(PriorYear, RateType)
                        WriteDetailRow("", AComp.Name, PriorAmount, CurrentAmount, 1, AllocTotalName)
                        HasAllos = True
                    End If
                Next
            End If
        Next
        For Each Comp As CostComponent In Pool.PoolComponents
            Dim CurrentAmount = Comp.GetAllocation(CurrentYear, RateType)
            Dim PriorAmount = Comp.GetAllocation(PriorYear, RateType)
            WriteDetailRow("", Comp.Name, PriorAmount, CurrentAmount, 1, AllocTotalName)
            HasAllos = True
        Next
        Return HasAllos
    End Function

    ''' <summary>
    ''' Writes one row and advances r. $ Change is current minus prior. % Change divides that by
    ''' prior, with 0 when prior is 0: prior 200 and current 250 give 50 and 0.25. % of Total is
    ''' current over the named total and is left blank when TotalName is empty.
    ''' </summary>
    Private Sub WriteDetailRow(ByVal AccountNumber As String, ByVal Name As String, ByVal Prior As Double, ByVal Current As Double,
                               Optional ByVal Level As Integer = 0, Optional ByVal TotalName As String = "")
        Dim cStart = FirstCol
        ws.Cells(r, cStart).Value = AccountNumber
        ws.Cells(r, cStart + 1).Value = Indent(Name, Level)
        ws.Cells(r, cStart + 2).Value = Prior
        ws.Cells(r, cStart + 3).Value = Current
        ws.Cells(r, cStart + 4).Formula = String.Format("={0}-{1}", adr(r, cStart + 3), adr(r, cStart + 2))
        ws.Cells(r, cStart + 5).Formula = String.Format("=if({0}<>0,{1}/{0},0)", adr(r, cStart + 2), adr(r, cStart + 4))
        If Not String.IsNullOrEmpty(TotalName) Then
            ws.Cells(r, cStart + 6).Formula = String.Format("=if({0}<>0,{1}/{0},0)", TotalName, adr(r, cStart + 3))
        End If
        ws.Cells(r, cStart + 2, r, cStart + 4).NumberFormat = FormatStrings.Currency
        ws.Cells(r, cStart + 5, r, cStart + 6).NumberFormat = FormatStrings.Percentage
        r += 1
    End Sub

    ''' <summary>
    ''' Sums the amount columns and % of Total over rStart..rEnd. % Change is recomputed from the
    ''' summed figures rather than summed. The current-year total cell is then registered under
    ''' TotalName. IsGrandTotal chooses a double bottom border instead of a single top border.
    ''' </summary>
    Private Sub WriteTotalLine(ByVal Label As String, ByVal rLine As Integer, ByVal rStart As Integer, ByVal rEnd As Integer,
                               ByVal TotalName As String, ByVal IsGrandTotal As Boolean)
        Dim cStart = FirstCol
        ws.Cells(rLine, cStart + 1).Value = Label
        ws.Cells(rLine, cStart + 2).Value = fSum(rStart, cStart + 2, rEnd, cStart + 2)
        ws.Cells(rLine, cStart + 3).Value = fSum(rStart, cStart + 3, rEnd, cStart + 3)
        ws.Cells(rLine, cStart + 4).Value = fSum(rStart, cStart + 4, rEnd, cStart + 4)
        ws.Cells(rLine, cStart + 5).Formula = String.Format("=if({0}<>0,{1}/{0},0)", adr(rLine, cStart + 2), adr(rLine, cStart + 4))
        ws.Cells(rLine, cStart + 6).Formula = fSum(rStart, cStart + 6, rEnd, cStart + 6)

        ws.Names.Add(TotalName, fRef(rLine, cStart + 3))

        ws.Cells(rLine, cStart, rLine, cStart + 6).Font.Bold = True
        If IsGrandTotal Then
            ws.Cells(rLine, cStart + 2, rLine, cStart + 6).Borders(SpreadsheetGear.BordersIndex.EdgeBottom).LineStyle = SpreadsheetGear.LineStyle.Double
        Else
            ws.Cells(rLine, cStart + 2, rLine, cStart + 6).Borders(SpreadsheetGear.BordersIndex.EdgeTop).LineStyle = SpreadsheetGear.LineStyle.Continuous
        End If
        ws.Cells(rLine, cStart + 2, rLine, cStart + 4).NumberFormat = FormatStrings.Currency
        ws.Cells(rLine, cStart + 5, rLine, cStart + 6).NumberFormat = FormatStrings.Percentage
    End Sub

    ''' <summary>
    ''' Adds the pool subtotal row and the allocation total row column by column. No % of Total is
    ''' written on this line, so its border stops at the % Change column.
    ''' </summary>
    Private Sub WriteGrandTotalLine(ByVal Label As String, ByVal rLine As Integer, ByVal rPoolTotal As Integer, ByVal rAllocationTotal As Integer)
        Dim cStart = FirstCol
        ws.Cells(rLine, cStart + 1).Value = Label
        ws.Cells(rLine, cStart + 2).Formula = fAdd(rPoolTotal, cStart + 2, rAllocationTotal, cStart + 2)
        ws.Cells(rLine, cStart + 3).Formula = fAdd(rPoolTotal, cStart + 3, rAllocationTotal, cStart + 3)
        ws.Cells(rLine, cStart + 4).Formula = fAdd(rPoolTotal, cStart + 4, rAllocationTotal, cStart + 4)
        ws.Cells(rLine, cStart + 5).Formula = String.Format("=if({0}<>0,{1}/{0},0)", adr(rLine, cStart + 2), adr(rLine, cStart + 4))


        ws.Cells(rLine, cStart, rLine, cStart + 6).Font.Bold = True
        ws.Cells(rLine, cStart + 2, rLine, cStart + 5).Borders(SpreadsheetGear.BordersIndex.EdgeBottom).LineStyle = SpreadsheetGear.LineStyle.Double
        ws.Cells(rLine, cStart + 2, rLine, cStart + 4).NumberFormat = FormatStrings.Currency
        ws.Cells(rLine, cStart + 5, rLine, cStart + 6).NumberFormat = FormatStrings.Percentage
    End Sub

End Class

''' <summary>
''' Lists Driver and Locations pools in model order. WritePool leaves r on the next free row, so
''' adding 3 puts three blank rows between blocks.
''' </summary>
Public Class SupplA1
    Inherits SupplA
    Public Sub New()
        MyBase.New()
    End Sub
    Public Overrides Sub BuildWorksheet()
        r = FirstDataRow
        ' Pools first
        For Each Pool As CostPool In Model.CostPools
            If Pool.PoolType = PoolTypeEnum.Driver OrElse _
               Pool.PoolType = PoolTypeEnum.Locations Then
                WritePool(Pool)
                r += 3
            End If
        Next
    End Sub
End Class

''' <summary>
''' Same pattern as SupplA1, but only for pools of the Allocation type.
''' </summary>
Public Class SupplA2
    Inherits SupplA
    Public Sub New()
        MyBase.New()
    End Sub
    Public Overrides Sub BuildWorksheet()
        r = FirstDataRow
        ' Pools first
        For Each Pool As CostPool In Model.CostPools
            'Allocations
            If Pool.PoolType = PoolTypeEnum.Allocation Then
                WritePool(Pool)
                r += 3
            End If
        Next
    End Sub
End Class

''' <summary>
''' Same pattern, but only for pools of the Indirect type.
''' </summary>
Public Class SupplA3
    Inherits SupplA
    Public Sub New()
        MyBase.New()
    End Sub
    Public Overrides Sub BuildWorksheet()
        r = FirstDataRow
        ' Pools first
        For Each Pool As CostPool In Model.CostPools
            'Intermediate Pools
            If Pool.PoolType = PoolTypeEnum.Indirect Then
                WritePool(Pool)
                r += 3
            End If
        Next
    End Sub
End Class

''' <summary>
''' Same pattern, but only for pools of the General type.
''' </summary>
Public Class SupplA4
    Inherits SupplA
    Public Sub New()
        MyBase.New()
    End Sub
    Public Overrides Sub BuildWorksheet()
        r = FirstDataRow
        ' Pools first
        For Each Pool As CostPool In Model.CostPools
            'General Expenses
            If Pool.PoolType = PoolTypeEnum.General Then
                WritePool(Pool)
                r += 3
            End If
        Next
    End Sub
End Class
