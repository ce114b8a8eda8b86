''' <summary>
''' Combinable cell styles for schedules. Schedule names a workbook style after Flags.ToString
''' (e.g. "Bold, Currency"), so each member is its own bit.
''' </summary>
<Flags()>
Public Enum StyleFlags As Integer
    Bold = 1
    Italic = 2
    Underline = 4
    Left = 8
    Center = 16
    Right = 32
    Top = 64
    Middle = 128
    Bottom = 256
    Currency = 512
    Percentage = 1024
    [Date] = 2048
    Subtotal = 4096
    Total = 8192
End Enum
