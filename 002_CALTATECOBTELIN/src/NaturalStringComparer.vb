''' <summary>
''' Compares strings in natural order: runs of digits compare by their numeric value, so
''' "Item 9" sorts before "Item 10". Letters compare without regard to case.
''' </summary>
Public Class NaturalStringComparer
    Implements IComparer(Of String), IComparer

    ''' <summary>
    ''' Nothing sorts before any string, and two Nothing values are equal.
    ''' </summary>
    Public Function Compare(x As String, y As String) As Integer Implements IComparer(Of String).Compare
        If x Is Nothing Then Return If(y Is Nothing, 0, -1)
        If y Is Nothing Then Return 1
        Dim i As Integer = 0, j As Integer = 0
        Do While i < x.Length AndAlso j < y.Length
            If Char.IsDigit(x(i)) AndAlso Char.IsDigit(y(j)) Then
                Dim si As Integer = i, sj As Integer = j
                Do While i < x.Length AndAlso Char.IsDigit(x(i)) : i += 1 : Loop
                Do While j < y.Length AndAlso Char.IsDigit(y(j)) : j += 1 : Loop
                ' Leading zeros are trimmed so that digit count gives magnitude without parsing,
                ' even for very long runs. "12" against "9" differs in length, so 12 sorts after
                ' 9. "007" against "7" ties, and the scan goes on.
                Dim a As String = x.Substring(si, i - si).TrimStart("0"c)
                Dim b As String = y.Substring(sj, j - sj).TrimStart("0"c)
                If a.Length <> b.Length Then Return a.Length.CompareTo(b.Length)
                Dim c As Integer = String.CompareOrdinal(a, b)
                If c <> 0 Then Return c
            Else
                Dim c As Integer = Char.ToUpperInvariant(x(i)).CompareTo(Char.ToUpperInvariant(y(j)))
                If c <> 0 Then Return c
                i += 1 : j += 1
            End If
        Loop
        ' When all compared characters match, the string with fewer characters left sorts first,
        ' so "Item" sorts before "Item 2".
        Return (x.Length - i).CompareTo(y.Length - j)
    End Function

    Private Function CompareObjects(x As Object, y As Object) As Integer Implements IComparer.Compare
        Return Compare(If(x Is Nothing, Nothing, x.ToString), If(y Is Nothing, Nothing, y.ToString))
    End Function
End Class
