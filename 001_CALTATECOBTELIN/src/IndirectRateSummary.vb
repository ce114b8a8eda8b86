''' <summary>
''' Lists each cost pool of the indirect-rate class as a bold name with Pool and Base totals for the
''' report's date range and rate type. A Rate row below them is computed in the sheet as pool
''' divided by base, and wrap rates follow all pools. Each rate cell gets a worksheet name made from
''' the pool's RefName plus "Rate". r advances by two between pools, leaving a blank row.
''' </summary>
<ReportAttribute(Name:="IndirectRateSummary" _
 , Title:="Indirect Rate Summary" _
 , FeatureLevel:=0 _
 , Group:=0 _
 , Sequence:=0 _
 , ShowOnStartPage:=True _
 , ShowOnMenu:=True _
 )> _
Public Class IndirectRateSummary
	Inherits RateCalculationReport

	Public Overrides Sub OnInitParameters()
		_Title = "Indirect Rate Summary"
	End Sub

	Public Overrides Sub OnBuildReport()

		r = FirstDataRow

		HeaderCols = 1
		DataCols = 2

		NameCol = FirstHeaderCol
		AmountCol = NameCol + 1

		ws = Workbook.Worksheets(0)

		SetStyle(ws.Range(0, AmountCol).EntireColumn, "currency")


		For Each _Pool As CostPool In Services.Model.CostPools
			If _Pool.PoolClass = PoolClassEnum.IndirectRate Then
				WritePool(_Pool)
				r += 2
			End If
		Next

		' increase r a bit
		r += 2

		WriteWrapRates()

		LastDataRow = r - 1
	End Sub

	Private Sub WritePool(Pool As CostPool)
		Dim PoolTotal As Double = Pool.PoolComponents.GetTotal(DateRange, RateType)
		Dim BaseTotal As Double = Pool.BaseComponents.GetTotal(DateRange, RateType)
		ws.Cells(r, NameCol).Value = Pool.ShortName : ws.Cells(r, NameCol).Font.Bold = True : r += 1
		ws.Cells(r, NameCol).Value = Indent("Pool", 1)
		ws.Cells(r, AmountCol).Value = PoolTotal : r += 1
		ws.Cells(r, NameCol).Value = Indent("Base", 1)
		ws.Cells(r, AmountCol).Value = BaseTotal

		If Pool.PoolType = PoolTypeEnum.UnitRate Then
			ws.Cells(r, AmountCol + 1).Value = Pool.AllocationUnits
		End If

		r += 1
		ws.Cells(r, NameCol).Value = Indent("Rate", 1)
		' With a zero base the rate cell is left empty, but the name is still defined for it.
		If BaseTotal <> 0 Then
			ws.Cells(r, AmountCol).Formula = fDiv(r - 2, AmountCol, r - 1, AmountCol)
		End If
		ws.Names.Add(String.Format("{0}Rate", Pool.RefName), fRef(r, AmountCol))
		SetStyle(ws.Range(r, AmountCol), "percent")
	End Sub

End Class
