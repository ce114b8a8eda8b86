Namespace WSMatrix
''' <summary>
''' Kind of a LineNode in a worksheet matrix: a detail line, a subtotal over its Nodes, or a
''' total line.
''' </summary>
Public Enum NodeType As Integer
    Detail = 0
    Subtotal = 1
    Total = 2
End Enum
End Namespace
