''' <summary>
''' Content type of a schedule cell. CellInfo.Type always stores Value; SchedH writes Text cells
''' as plain text with no formula.
''' </summary>
Public Enum CellType As Integer
    Value = 0
    Text = 1
End Enum
