''' <summary>
''' Summary Supplemental Schedule B
''' </summary>
Public Class SupplB
    Inherits Schedule

    Public Sub New()
        MyBase.New("")
        _AutoFormat = False
    End Sub

    ''' <summary>
    ''' Replaces the usual build steps with fixed-cell writes. Fiscal year Y from the range end goes
    ''' to rows 30, 25 and 20 of column 1 as Y, Y-1 and Y-2, and to rows 16, 15 and 14 of column 8.
    ''' The title and gridlines follow.
    ''' </summary>
    Public Overrides Sub Build()
        Dim FY = Builder.DateRange.End.Year
        ws.Cells(30, 1).Value = FY
        ws.Cells(25, 1).Value = FY - 1
        ws.Cells(20, 1).Value = FY - 2
        ws.Cells(20, 1, 34, 1).HorizontalAlignment = SpreadsheetGear.HAlign.Left
        ws.Cells(16, 8).Value = FY
        ws.Cells(15, 8).Value = FY - 1
        ws.Cells(14, 8).Value = FY - 2
        ws.Cells(14, 8, 16, 8).HorizontalAlignment = SpreadsheetGear.HAlign.Left
        WriteTitle()
        SetGridlines()
        _Built = True
    End Sub
End Class
