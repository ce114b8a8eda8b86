' PoolSorter orders cost pools by one comparison chain: a pool-class rank combined with
' calculation order, then a pool-type rank, then short name, then name. Each later key is used
' only when all earlier keys tie.
Option Explicit On
Option Compare Binary
Option Strict On


Public Class PoolSorter
    Implements IComparer(Of CostPool)

    ''' <summary>
    ''' Rank tables indexed by the integer value of PoolType and PoolClass; values sharing a rank
    ''' tie at that step, and an enum value past a table's end throws.
    ''' </summary>
    Private PoolTypeSequence() As Integer = {0, 2, 3, 1, 4, 5, 2, 3, 3, 1, 4, 1, 1, 4, 4, 3, 0}
    Private PoolClassSequence() As Integer = {0, 1, 3, 4, 2}

    Public Function Compare(ByVal x As CostPool, ByVal y As CostPool) As Integer Implements System.Collections.Generic.IComparer(Of CostPool).Compare
        ' Nothing sorts before any pool.
        If x Is Nothing Then Return -1
        If y Is Nothing Then Return 1
        If x Is y Then Return 0

        Dim Result As Integer = 0

        'Sort by PoolClass and CalcOrder
        Result = 100 * PoolClassSequence(CInt(x.PoolClass)) + x.CalcOrder - (100 * PoolClassSequence(CInt(y.PoolClass)) + y.CalcOrder)
        If Result <> 0 Then Return Result

        'Sort by PoolType
        Result = PoolTypeSequence(CInt(x.PoolType)) - PoolTypeSequence(CInt(y.PoolType))
        If Result <> 0 Then Return Result

        'Sort by ShortName
        If Not String.IsNullOrEmpty(x.ShortName) AndAlso Not String.IsNullOrEmpty(y.ShortName) Then
            Result = String.Compare(x.ShortName, y.ShortName)
            If Result <> 0 Then Return Result
        End If

        'Sort by Name
        Return String.Compare(x.Name, y.Name)
    End Function
End Class
