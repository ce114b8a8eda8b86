Public Class ScheduleSorter
    Implements IComparer(Of Schedule)
    ''' <summary>
    ''' Nothing sorts before any schedule, and two Nothings compare equal.
    ''' </summary>
    Public Function Compare(ByVal x As Schedule, ByVal y As Schedule) As Integer Implements System.Collections.Generic.IComparer(Of Schedule).Compare
        If x Is Nothing Then
            If y Is Nothing Then
                ' Both Nothing, so they are equal
                Return 0
            Else
                ' By Definition Nothing is less than something
                Return -1
            End If
        Else
            If y Is Nothing Then
                ' By Definition Nothing is less than something
                Return 1
            Else
                ' Compare the two schedule codes. 
                Return String.Compare(x.Key, y.Key)
            End If
        End If
    End Function
End Class
