' Stand-in for SpreadsheetGear: a replacement that hands the work on to ClosedXML.
' The enumerations the program uses. Numeric values matter: the program also assigns raw
' integers (HorizontalAlignment = 2 is Center, Borders(2) is EdgeBottom, Borders(5) is EdgeTop,
' LineStyle 6 is Continuous and 7 is Double).

Namespace SpreadsheetGear

    Public Enum BordersIndex
        DiagonalDown = 0
        DiagonalUp = 1
        EdgeBottom = 2
        EdgeLeft = 3
        EdgeRight = 4
        EdgeTop = 5
        InsideHorizontal = 6
        InsideVertical = 7
    End Enum

    Public Enum LineStyle
        None = 0
        Dash = 1
        DashDot = 2
        DashDotDot = 3
        Dot = 4
        SlantDashDot = 5
        Continuous = 6
        ''' <summary>The program's own misspelling of Continuous; the same value.</summary>
        Continous = 6
        [Double] = 7
        ''' <summary>A thick continuous line.</summary>
        Thick = 8
    End Enum

    Public Enum HAlign
        General = 0
        Left = 1
        Center = 2
        Right = 3
        Fill = 4
        Justify = 5
        CenterAcrossSelection = 6
        Distributed = 7
    End Enum

    Public Enum VAlign
        Top = 0
        Center = 1
        Bottom = 2
        Justify = 3
        Distributed = 4
    End Enum

    Public Enum FileFormat
        OpenXMLWorkbook = 0
        Excel8 = 1
        CSV = 2
        Text = 3
    End Enum

    Public Enum PageOrientation
        Portrait = 0
        Landscape = 1
    End Enum

    Public Enum PasteType
        PasteAll = 0
        PasteFormulas = 1
        PasteValues = 2
        PasteFormats = 3
    End Enum

    Public Enum PasteOperation
        PasteOperationNone = 0
        PasteOperationAdd = 1
        PasteOperationSubtract = 2
        PasteOperationMultiply = 3
        PasteOperationDivide = 4
    End Enum

    Public Enum RowCol
        Rows = 0
        Columns = 1
    End Enum

    Public Enum UnderlineStyle
        None = 0
        [Single] = 1
        [Double] = 2
        SingleAccounting = 3
        DoubleAccounting = 4
    End Enum

End Namespace

Namespace SpreadsheetGear.Charts
    Public Enum ChartType
        Pie = 0
        Pie2DExploded = 1
    End Enum
End Namespace

Namespace SpreadsheetGear.Data
    ''' <summary>Present so the namespace exists for the program's Imports; nothing in it is called.</summary>
    <Flags>
    Public Enum GetDataFlags
        None = 0
    End Enum
End Namespace

Namespace SpreadsheetGear.Advanced.Cells
    ''' <summary>Present so the namespace exists for the program's Imports; nothing in it is called.</summary>
    Public Enum ValueType
        Empty = 0
        Number = 1
        Text = 2
        Logical = 3
        [Error] = 4
    End Enum
End Namespace
