''' <summary>
''' Builds the contract profit and loss report. Revenue is written first, so WritePL can subtract
''' the cost total from the revenue total.
''' </summary>
<ReportAttribute(Name:="ContractPL", Title:="Contract Profit and Loss", FeatureLevel:=ToolSecurity.FeatureLevelEnum.Normal, Group:=1, Sequence:=1)> _
Public Class ContractPLReport
  Inherits CostReport

  Public Overrides Sub OnInitParameters()
    MyBase.OnInitParameters()
    _Title = "Contract Profit and Loss"

  End Sub


  Public Overrides Sub WriteData()

    WriteRevenue()
    WriteDirectCosts()

    WriteIndirectCostsHeader()
    WriteIndirectCosts()

    WriteTotalCostHeader()
    WriteTotalCosts()
    WritePL()
    r -= 2

  End Sub

  Protected Overrides Sub WriteTotalCosts()
    MyBase.WriteTotalCosts()
    ' Restyles the cost total row as a subtotal, so only the profit/loss row keeps the total
    ' style.
    RowTypes(CostTotalRow) = "subtotal"
  End Sub
End Class
