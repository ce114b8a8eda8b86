''' <summary>
''' Builds the contract cost report: direct costs, then indirect costs, then their grand total. It
''' then moves r back two rows so the report ends on the total row.
''' </summary>
<ReportAttribute(Name:="ContractCosts", Title:="Contract Costs", FeatureLevel:=ToolSecurity.FeatureLevelEnum.Normal, Group:=1, Sequence:=0, ShowOnStartPage:=False, ShowOnMenu:=True)> _
Public Class ContractCostReport
  Inherits CostReport

  Public Overrides Sub OnInitParameters()
    MyBase.OnInitParameters()
    _Title = "Contract Costs"

  End Sub


  Public Overrides Sub WriteData()

    WriteDirectCosts()

    WriteIndirectCostsHeader()
    WriteIndirectCosts()

    WriteTotalCostHeader()
    WriteTotalCosts()
    r -= 2

  End Sub

End Class
