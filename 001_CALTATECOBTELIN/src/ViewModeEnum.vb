''' <summary>
''' How a report view shows its workbook: Report hides gridlines, headings and the formula bar;
''' Worksheet shows them.
''' </summary>
Public Enum ViewModeEnum
    Report
    Worksheet
End Enum
