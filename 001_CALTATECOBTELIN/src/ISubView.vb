''' <summary>
''' A hosted view that is initialised once and refreshed on demand.
''' </summary>
Public Interface ISubView
    Sub InitView()
    Sub UpdateDisplay()
End Interface
