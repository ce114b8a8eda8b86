''' <summary>
''' Orders jobs by full name and, where full names compare equal, by ascending Sequence through
''' subtraction; a Nothing x sorts before y.
''' </summary>
Public Class JobSorter
    Implements IComparer(Of Job)

    Public Function Compare(ByVal x As Job, ByVal y As Job) As Integer Implements System.Collections.Generic.IComparer(Of Job).Compare
        If x Is Nothing Then Return -1
        If y Is Nothing Then Return 1
        Dim fullNameComp As Integer = String.Compare(x.FullName, y.FullName)
        If Not fullNameComp = 0 Then
            Return fullNameComp
        Else
            Return x.Sequence - y.Sequence
        End If
    End Function
End Class
