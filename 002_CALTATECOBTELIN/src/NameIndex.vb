''' <summary>
''' Keeps a case-insensitive map from names to ids in two parallel lists, with _Names held sorted
''' and lower-cased so IndexOf can binary search it. Add and Remove insert or delete at the same
''' position in both lists, which keeps each name aligned with its id. Lookups by name or by index
''' return an empty string when nothing matches.
''' </summary>
Public Class NameIndex

    Protected _Names As List(Of String)
    Protected _Ids As List(Of String)

    Public Sub New()
        _Names = New List(Of String)
        _Ids = New List(Of String)
    End Sub

    Public Overridable Sub Add(ByVal Name As String, ByVal Id As String)
        If Not String.IsNullOrEmpty(Name) Then
            Dim nameLowerCase As String = Name.ToLower
            Dim index As Integer = Me.IndexOf(nameLowerCase)
            If index < 0 Then
                ' On a miss, BinarySearch returns the bitwise complement of the insertion point,
                ' and Not turns it back, so -3 becomes 2 and the list stays sorted.
                index = Not index
                Me._Names.Insert(index, nameLowerCase)
                Me._Ids.Insert(index, Id)
            Else
                ' Adding a name that already exists replaces its id rather than creating a second
                ' entry.
                Me._Ids(index) = Id
            End If
        End If
    End Sub

    Public Overridable Sub Remove(ByVal Name As String)
        If Not String.IsNullOrEmpty(Name) Then
            Dim nameLowerCase As String = Name.ToLower
            Dim index As Integer = Me.IndexOf(nameLowerCase)
            If index >= 0 Then
                Me._Names.RemoveAt(index)
                Me._Ids.RemoveAt(index)
            End If
        End If
    End Sub

    Default Public ReadOnly Property Item(ByVal Name As String) As String
        Get
            ' A miss gives a negative index, which the integer overload turns into an empty
            ' string.
            Return Me.Item(Me.IndexOf(Name))
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal Index As Integer) As String
        Get
            If Index >= 0 AndAlso Index < Me._Ids.Count Then
                Return Me._Ids(Index)
            Else
                Return String.Empty
            End If
        End Get
    End Property

    Public Function Contains(ByVal Name As String) As Boolean
        Return Me.IndexOf(Name) >= 0
    End Function

    Public Function IndexOf(ByVal Name As String) As Integer
        Return Me._Names.BinarySearch(Name.ToLower)
    End Function

    Public Function IndexOfTail(ByVal PartialName As String) As Integer
        Dim partName As String = PartialName.ToLower
        ' A linear scan that returns the first name in sorted order ending with the given text, or
        ' -1.
        For i As Integer = 0 To Me._Names.Count - 1
            If Me._Names(i).EndsWith(partName.ToLower) Then
                Return i
            End If
        Next
        Return -1
    End Function

End Class
