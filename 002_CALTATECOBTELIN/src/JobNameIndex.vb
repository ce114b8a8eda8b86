Public Class JobNameIndex
    Inherits NameIndex

    Private _FullNameIndex As New NameIndex
    Private _ShortNameIndex As New NameIndex
    Private _IdIndex As New NameIndex

    Public Sub New()
        MyBase.new()
    End Sub

    ''' <summary>
    ''' Only the three private indexes are filled. The inherited lists stay empty.
    ''' </summary>
    Public Overloads Sub Add(ByVal Job As Job)
        _FullNameIndex.Add(Job.FullName, Job.id)
        _ShortNameIndex.Add(Job.Name, Job.id)
        _IdIndex.Add(Job.id, Job.id)
    End Sub

    Public Overloads Sub Remove(ByVal Job As Job)
        _FullNameIndex.Remove(Job.FullName)
        _ShortNameIndex.Remove(Job.Name)
        _IdIndex.Remove(Job.id)
    End Sub

    ''' <summary>
    ''' Exact matches beat tail matches, and full names beat short names. Tail matches return the
    ''' first hit in sorted order, not the closest one.
    ''' </summary>
    Public Function Find(ByVal Name As String) As String
        ' First, try to find in full name index names
        Dim i As Integer = 0
        i = _FullNameIndex.IndexOf(Name)
        If i >= 0 Then Return _FullNameIndex.Item(i)
        ' Then, try to find in short names
        i = _ShortNameIndex.IndexOf(Name)
        If i >= 0 Then Return _ShortNameIndex.Item(i)
        ' Last, try to find in full names with partial name
        i = _FullNameIndex.IndexOfTail(Name)
        If i >= 0 Then Return _FullNameIndex.Item(i)
        ' And finally, try to find short name with partial name
        i = _ShortNameIndex.IndexOfTail(Name)
        If i >= 0 Then Return _ShortNameIndex.Item(i)
        ' No name found
        Return String.Empty
    End Function

    Public Function FindByPartialName(ByVal PartialName As String) As String
        Dim partName As String = PartialName.ToLower
        For i As Integer = 0 To Me._Names.Count - 1
            If Me._Names(i).EndsWith(partName.ToLower) Then
                Return Me._Ids(i)
            End If
        Next
        ' No name found
        Return String.Empty
    End Function

End Class
