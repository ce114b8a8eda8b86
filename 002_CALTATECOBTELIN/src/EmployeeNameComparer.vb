''' <summary>
''' Orders employee entries by their text using natural string comparison, placing every entry whose
''' text starts with "New Hire" after all others and ordering those among themselves the same way. A
''' null x ranks before y, and otherwise a null y ranks after x.
''' </summary>
Public Class EmployeeNameComparer
    Implements IComparer
    Private _Comparer As Object

    Public Sub New()
        _Comparer = New NaturalStringComparer
    End Sub
    Public Function Compare(x As Object, y As Object) As Integer Implements System.Collections.IComparer.Compare
        If x Is Nothing Then
            Return -1
        ElseIf y Is Nothing Then
            Return 1
        Else
            Dim X1 As String = x.ToString
            Dim Y1 As String = y.ToString

            If X1.StartsWith("New Hire") Then
                If Y1.StartsWith("New Hire") Then
                    Return _Comparer.Compare(X1, Y1)
                Else
                    Return 1
                End If
            ElseIf Y1.StartsWith("New Hire") Then
                Return -1
            Else
                Return _Comparer.Compare(X1, Y1)
            End If
        End If
    End Function
End Class
