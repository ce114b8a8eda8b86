''' <summary>
''' A view that BudgetView's Print, Print Preview and Page Setup commands hand on to when it is
''' shown in the selected tab.
''' </summary>
Public Interface IPrintableView
    Sub Print()
    Sub PrintPreview()
    Sub PageSetup()
End Interface
