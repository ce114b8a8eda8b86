' Builds a worksheet that, for each indirect cost pool, lists an amount per contract type plus an
' IR&D / B&P row and a Total row, with a percent-of-total column beside each pool column. Each
' amount divides a named total on another schedule's worksheet by that pool's rate. WriteHeader
' must run before BuildWorksheet, because it fills PoolCols, FirstIndirectCol and LastCol.
Imports CALTATEC.OBTELIN.Core.ApplicationExtensions.OBTELINApplicationExtensions
Imports SpreadsheetGear

Public Class SchedH1 : Inherits Schedule

  Public Sub New()
    MyBase.New("")
  End Sub

  Private ContractTypeCol As Integer
  Private FirstIndirectCol As Integer
  Private LastCol As Integer
  Private Class ContractTypeInfo
    Public ContractType As ContractTypeEnum
    Public Heading As String
    Public TotalRow As Integer = -1
    Public Sub New(ContractType As ContractTypeEnum, Heading As String)
      Me.ContractType = ContractType
      Me.Heading = Heading
    End Sub
  End Class
  Private ContractTypes As List(Of ContractTypeInfo)
  ''' <summary>
  ''' The list order sets the row order of the contract-type rows, starting at FirstDataRow.
  ''' </summary>
  Private Sub InitContractTypes()
    ContractTypes = New List(Of ContractTypeInfo)
    With ContractTypes
      .Add(New ContractTypeInfo(ContractTypeEnum.CostType, "Cost Type"))
      .Add(New ContractTypeInfo(ContractTypeEnum.OtherFlexiblyPriced, "Other Flexibly Priced"))
      .Add(New ContractTypeInfo(ContractTypeEnum.TimeAndMaterials, "Time And Materials"))
      .Add(New ContractTypeInfo(ContractTypeEnum.FirmFixedPrice, "Firm Fixed Price"))
      .Add(New ContractTypeInfo(ContractTypeEnum.Commercial, "Commercial"))
    End With
  End Sub

  ''' <summary>
  ''' Maps each indirect pool to its amount column; the percent column is always the next one.
  ''' </summary>
  Private PoolCols As Dictionary(Of CostPool, Integer)
  Public Overrides Sub WriteHeader()
    ContractTypeCol = FirstCol
    Dim c As Integer = FirstCol + 1
    FirstIndirectCol = c

    PoolCols = New Dictionary(Of CostPool, Integer)

    For Each p As CostPool In Model.CostPools
      If p.PoolClass = PoolClassEnum.Indirect Then
        ws.Cells(HeaderRow, c).Value = p.ShortName
        PoolCols.Add(p, c)
        c += 1
        ws.Cells(HeaderRow, c).Value = "%"
        c += 1
      End If
    Next
    ' With FirstCol 0 and two indirect pools, the pools take columns 1 and 3, their percents 2 and
    ' 4, and LastCol is 4.
    LastCol = c - 1

    ws.Cells(HeaderRow, ContractTypeCol).HorizontalAlignment = HAlign.Left
    ws.Cells(HeaderRow, FirstIndirectCol, HeaderRow, LastCol).HorizontalAlignment = HAlign.Right
    ws.Cells(HeaderRow, ContractTypeCol, HeaderRow, LastCol).Font.Bold = True

  End Sub

  Public Overrides Sub BuildWorksheet()
    InitContractTypes()

    Dim sSchedA As Schedule = Builder.GetSchedule("SchedH", 0)

    r = FirstDataRow

    Dim c As Integer = ContractTypeCol
    For Each ct As ContractTypeInfo In ContractTypes
      ws.Cells(r, c).Value = ct.Heading
      r += 1
    Next
    ws.Cells(r, c).Value = "IR&D / B&P"
    ' Leaves one blank row, so with five contract types Total sits at FirstDataRow + 7.
    r += 2

    ws.Cells(r, c).Value = "Total"
    Dim tr As Integer = r

    For Each p As CostPool In PoolCols.Keys
      r = FirstDataRow
      c = PoolCols(p)

      ' Rate reference on the sheet named 'Sched A', built from the pool's RefName.
      Dim dRate As String = $"'Sched A'!{p.RefName}Rate"
      For Each ct As ContractTypeInfo In ContractTypes
        ' A contract type without a matching named total gets 0 and an empty percent instead of a
        ' reference.
        If SheetHasName(sSchedA.Worksheet, "Total{0}{1}", ct.ContractType, p.RefName) Then
          ws.Cells(r, c).Value = fNamedRef(sSchedA.Worksheet, RefKey("Total{0}{1}", ct.ContractType, p.RefName)) & "/" & dRate
          ' Left blank when the column total is zero, so no division by zero occurs.
          ws.Cells(r, c + 1).Formula = $"=if({adr(tr, c)}=0,"""",{adr(r, c)}/{adr(tr, c)})"
        Else
          ws.Cells(r, c).Value = 0
          ws.Cells(r, c + 1).Value = ""
        End If

        ws.Cells(r, c).NumberFormat = FormatStrings.Currency
        ws.Cells(r, c + 1).NumberFormat = FormatStrings.Percentage
        r += 1
      Next

      If SheetHasName(sSchedA.Worksheet, "TotalRDBP{0}", p.RefName) Then
        ws.Cells(r, c).Value = fNamedRef(sSchedA.Worksheet, RefKey("TotalRDBP{0}", p.RefName)) & "/" & dRate
        ws.Cells(r, c + 1).Formula = $"=if({adr(tr, c)}=0,"""",{adr(r, c)}/{adr(tr, c)})"
      Else
        ws.Cells(r, c).Value = 0
        ws.Cells(r, c + 1).Value = ""
      End If
      ws.Cells(r, c).NumberFormat = FormatStrings.Currency
      ws.Cells(r, c + 1).NumberFormat = FormatStrings.Percentage

      ' Skips the blank row and lands on tr; the sums cover every row from FirstDataRow down to
      ' the blank row.
      r += 2
      ws.Cells(r, c).Formula = fSum(FirstDataRow, c, r - 1, c)
      ws.Cells(r, c + 1).Formula = fSum(FirstDataRow, c + 1, r - 1, c + 1)
      ws.Cells(r, c).NumberFormat = FormatStrings.Currency
      ws.Cells(r, c + 1).NumberFormat = FormatStrings.Percentage
    Next


    ' r - 2 is the IR&D / B&P row, so the double line separates it from the blank row above Total.
    ws.Cells(r - 2, FirstIndirectCol, r - 2, LastCol).Borders(BordersIndex.EdgeBottom).LineStyle = LineStyle.Double
    ws.Cells(tr, 0, tr, LastCol).Font.Bold = True
    ws.Cells(tr, FirstIndirectCol, tr, LastCol).Borders(BordersIndex.EdgeBottom).LineStyle = LineStyle.Continuous

  End Sub

  ''' <summary>
  ''' Names are compared case-insensitively in sheet-qualified form ('Sheet'!Name), and any
  ''' exception during the lookup yields False.
  ''' </summary>
  Public Function SheetHasName(Sheet As IWorksheet, Format As String, ParamArray Parms() As Object) As Boolean
    Try
      Dim Ref As String = "'" & Sheet.Name & "'!" & String.Format(Format, Parms)
      For Each Name As IName In Sheet.Names
        If String.Compare(Name.Name, Ref, True) = 0 Then Return True
      Next
      Return False
    Catch ex As Exception
      Return False
    End Try
  End Function
End Class
