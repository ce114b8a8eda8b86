Public Class MathUtil
    ''' <summary>
    ''' Clamps Value to the range Min..Max. Example: MinMax(0, 120, 100) is 100.
    ''' </summary>
    Public Shared Function MinMax(ByVal Min As Integer, ByVal Value As Integer, ByVal Max As Integer) As Integer
        If Value < Min Then Return Min
        If Value > Max Then Return Max
        Return Value
    End Function
End Class
