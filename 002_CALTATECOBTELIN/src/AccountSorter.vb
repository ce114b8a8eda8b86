''' <summary>
''' Orders accounts by full name, using a culture-sensitive comparison, and then by id, so accounts
''' with equal full names still get a defined order; a Nothing x sorts before y.
''' </summary>
Public Class AccountSorter
    Implements IComparer(Of Account)

    Public Function Compare(ByVal x As Account, ByVal y As Account) As Integer Implements System.Collections.Generic.IComparer(Of Account).Compare
        If x Is Nothing Then Return -1
        If y Is Nothing Then Return 1
        Dim fullNameComp As Integer = String.Compare(x.FullName, y.FullName)
        If Not fullNameComp = 0 Then
            Return fullNameComp
        Else
            Return String.Compare(x.id, y.id)
        End If
    End Function
End Class
