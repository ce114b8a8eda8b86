''' <summary>
''' A tab page form inside BudgetView. BudgetView sets Budget and BudgetView, calls InitView,
''' calls UpdateDisplay when the tab is selected and ApplyChanges when the tab changes or closes.
''' </summary>
Public Interface IBudgetSubView
    Inherits ISubView

    Property Budget() As Budget
    Property BudgetView() As BudgetView
    Sub ApplyChanges()
End Interface
