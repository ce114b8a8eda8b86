''' <summary>
''' Named report menu groups. The reports pass plain numbers 0 to 3: 0 the indirect rate reports
''' from the rate model, 1 contract costs, 2 labor distribution, 3 contract status. Budget is
''' group 0, so the Indirect Rate Detail (Sequence 1) follows the Indirect Rate Summary
''' (Sequence 0).
''' </summary>
Public Enum ReportGroupEnum As Integer
    Budget = 0
End Enum
