' Provides three collection types built on the framework collections. KeyedList wraps a
' Dictionary. Adding an existing key overwrites its value, and reading a missing key yields the
' type's default instead of throwing. StyleList fixes KeyedList to integer keys and string values.
' ListBase forwards each IList member to a protected List, so subclasses can override any one of
' them. UniqueList keeps two parallel lists, keys and items, sorted by a caller-supplied comparer;
' each key lookup is a binary search on the key list, and each insert or removal touches both
' lists at the same position.
Imports System.Collections.Generic
Imports System.Linq

Public Class KeyedList(Of KeyType, ItemType)
    Implements IDictionary(Of KeyType, ItemType)

    ''' <summary>
    ''' Backing store for every member, so the duplicate-key and missing-key behaviour changed by
    ''' Add and Item below is Dictionary's own everywhere else.
    ''' </summary>
    Private InnerList As New Dictionary(Of KeyType, ItemType)

    ''' <summary>
    ''' Adds or replaces: a key already present has its value overwritten instead of raising the
    ''' ArgumentException that Dictionary.Add would throw, so Add(1, "a") then Add(1, "b") leaves
    ''' one entry holding "b".
    ''' </summary>
    Public Sub Add(ByVal key As KeyType, ByVal value As ItemType) Implements System.Collections.Generic.IDictionary(Of KeyType, ItemType).Add
        If InnerList.ContainsKey(key) Then
            InnerList(key) = value
        Else
            InnerList.Add(key, value)
        End If
    End Sub

    ''' <summary>
    ''' Goes through the keyed Add, so a pair whose key already exists replaces that key's value.
    ''' </summary>
    Public Sub Add(ByVal item As System.Collections.Generic.KeyValuePair(Of KeyType, ItemType)) Implements System.Collections.Generic.ICollection(Of System.Collections.Generic.KeyValuePair(Of KeyType, ItemType)).Add
        Add(item.Key, item.Value)
    End Sub

    Public Sub Clear() Implements System.Collections.Generic.ICollection(Of System.Collections.Generic.KeyValuePair(Of KeyType, ItemType)).Clear
        InnerList.Clear()
    End Sub

    ''' <summary>
    ''' Matches on the key alone and does not compare the pair's value, so (1, "x") is reported as
    ''' contained whenever key 1 maps to any value.
    ''' </summary>
    Public Function Contains(ByVal item As System.Collections.Generic.KeyValuePair(Of KeyType, ItemType)) As Boolean Implements System.Collections.Generic.ICollection(Of System.Collections.Generic.KeyValuePair(Of KeyType, ItemType)).Contains
        Return ContainsKey(item.Key)
    End Function

    Public Sub CopyTo(ByVal array() As System.Collections.Generic.KeyValuePair(Of KeyType, ItemType), ByVal arrayIndex As Integer) Implements System.Collections.Generic.ICollection(Of System.Collections.Generic.KeyValuePair(Of KeyType, ItemType)).CopyTo
        ' Pairs are rebuilt into a temporary list in the dictionary's enumeration order.
        ' List.CopyTo then writes them from arrayIndex and raises its usual exceptions if the
        ' array is too short.
        Dim L = New List(Of KeyValuePair(Of KeyType, ItemType))

        For Each k In InnerList.Keys
            L.Add(New KeyValuePair(Of KeyType, ItemType)(k, InnerList(k)))
        Next

        L.CopyTo(array, arrayIndex)
    End Sub

    Public ReadOnly Property Count() As Integer Implements System.Collections.Generic.ICollection(Of System.Collections.Generic.KeyValuePair(Of KeyType, ItemType)).Count
        Get
            Return InnerList.Count
        End Get
    End Property

    Public ReadOnly Property IsReadOnly() As Boolean Implements System.Collections.Generic.ICollection(Of System.Collections.Generic.KeyValuePair(Of KeyType, ItemType)).IsReadOnly
        Get
            Return False
        End Get
    End Property

    Public Function Remove(ByVal item As System.Collections.Generic.KeyValuePair(Of KeyType, ItemType)) As Boolean Implements System.Collections.Generic.ICollection(Of System.Collections.Generic.KeyValuePair(Of KeyType, ItemType)).Remove
        InnerList.Remove(item.Key)
    End Function

    Public Function ContainsKey(ByVal key As KeyType) As Boolean Implements System.Collections.Generic.IDictionary(Of KeyType, ItemType).ContainsKey
        Return InnerList.ContainsKey(key)
    End Function

    ''' <summary>
    ''' Reading a missing key returns Nothing, which is the default of ItemType (0 for numeric
    ''' types), instead of throwing. Writing goes through Add, so it inserts or overwrites.
    ''' </summary>
    Default Public Property Item(ByVal key As KeyType) As ItemType Implements System.Collections.Generic.IDictionary(Of KeyType, ItemType).Item
        Get
            If InnerList.ContainsKey(key) Then
                Return InnerList(key)
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal value As ItemType)
            Add(key, value)
        End Set
    End Property

    ''' <summary>
    ''' Returns the dictionary's own key collection, which reflects later changes to this list;
    ''' Values does the same for values.
    ''' </summary>
    Public ReadOnly Property Keys() As System.Collections.Generic.ICollection(Of KeyType) Implements System.Collections.Generic.IDictionary(Of KeyType, ItemType).Keys
        Get
            Return InnerList.Keys
        End Get
    End Property

    Public Function Remove(ByVal key As KeyType) As Boolean Implements System.Collections.Generic.IDictionary(Of KeyType, ItemType).Remove
        InnerList.Remove(key)
    End Function

    ''' <summary>
    ''' A missing key makes the dictionary indexer throw KeyNotFoundException, and a Nothing key
    ''' throws ArgumentNullException. The catch turns either into False with value reset to the type
    ''' default.
    ''' </summary>
    Public Function TryGetValue(ByVal key As KeyType, ByRef value As ItemType) As Boolean Implements System.Collections.Generic.IDictionary(Of KeyType, ItemType).TryGetValue

        Try
            value = InnerList(key)
            Return True

        Catch ex As Exception
            value = Nothing
            Return False
        End Try
    End Function

    Public ReadOnly Property Values() As System.Collections.Generic.ICollection(Of ItemType) Implements System.Collections.Generic.IDictionary(Of KeyType, ItemType).Values
        Get
            Return InnerList.Values
        End Get
    End Property

    ''' <summary>
    ''' Both GetEnumerator members hand out the dictionary's enumerator, so changing the list while
    ''' enumerating fails just as it does for a Dictionary.
    ''' </summary>
    Public Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of System.Collections.Generic.KeyValuePair(Of KeyType, ItemType)) Implements System.Collections.Generic.IEnumerable(Of System.Collections.Generic.KeyValuePair(Of KeyType, ItemType)).GetEnumerator
        Return InnerList.GetEnumerator
    End Function

    Public Function GetEnumerator1() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return InnerList.GetEnumerator
    End Function
End Class
''' <summary>
''' KeyedList fixed to integer keys and string values, adding no members of its own.
''' </summary>
Public Class StyleList

    Inherits KeyedList(Of Integer, String)
End Class

''' <summary>
''' Thin wrapper whose members are all Overridable and forward to InnerList, so a subclass can
''' intercept one operation and inherit the rest.
''' </summary>
Public Class ListBase(Of T)
    Implements IList(Of T)

    ''' <summary>
    ''' Protected so subclasses can reach the raw list directly, bypassing their own overrides.
    ''' </summary>
    Protected InnerList As New List(Of T)

    Public Overridable Sub Add(ByVal item As T) Implements System.Collections.Generic.ICollection(Of T).Add
        InnerList.Add(item)
    End Sub

    Public Overridable Sub Clear() Implements System.Collections.Generic.ICollection(Of T).Clear
        InnerList.Clear()
    End Sub

    Public Overridable Function Contains(ByVal item As T) As Boolean Implements System.Collections.Generic.ICollection(Of T).Contains
        Return InnerList.Contains(item)
    End Function

    Public Overridable Sub CopyTo(ByVal array() As T, ByVal arrayIndex As Integer) Implements System.Collections.Generic.ICollection(Of T).CopyTo
        InnerList.CopyTo(array, arrayIndex)
    End Sub

    Public Overridable ReadOnly Property Count() As Integer Implements System.Collections.Generic.ICollection(Of T).Count
        Get
            Return InnerList.Count
        End Get
    End Property

    Public Overridable ReadOnly Property IsReadOnly() As Boolean Implements System.Collections.Generic.ICollection(Of T).IsReadOnly
        Get
            Return False
        End Get
    End Property

    Public Overridable Function Remove(ByVal item As T) As Boolean Implements System.Collections.Generic.ICollection(Of T).Remove
        InnerList.Remove(item)
    End Function

    Public Overridable Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of T) Implements System.Collections.Generic.IEnumerable(Of T).GetEnumerator
        Return InnerList.GetEnumerator
    End Function

    Public Overridable Function IndexOf(ByVal item As T) As Integer Implements System.Collections.Generic.IList(Of T).IndexOf
        Return InnerList.IndexOf(item)
    End Function

    Public Overridable Sub Insert(ByVal index As Integer, ByVal item As T) Implements System.Collections.Generic.IList(Of T).Insert
        InnerList.Insert(index, item)
    End Sub

    Public Overridable Property Item(ByVal index As Integer) As T Implements System.Collections.Generic.IList(Of T).Item
        Get
            Return InnerList(index)
        End Get
        Set(ByVal value As T)
            InnerList(index) = value
        End Set
    End Property

    Public Overridable Sub RemoveAt(ByVal index As Integer) Implements System.Collections.Generic.IList(Of T).RemoveAt
        InnerList.RemoveAt(index)
    End Sub

    Public Overridable Function GetEnumerator1() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return InnerList.GetEnumerator
    End Function
End Class

''' <summary>
''' Items are ordered by a key that each subclass derives in GetKeyForItem. _KeyList and _ItemList
''' stay the same length, with the key at position i belonging to the item at position i.
''' </summary>
Public MustInherit Class UniqueList(Of KeyType, ItemType)
    Implements IList(Of ItemType)

    Private _KeyList As New List(Of KeyType)
    Private _ItemList As New List(Of ItemType)
    ''' <summary>
    ''' Orders the key list, and every BinarySearch uses it, so it must give the same order the
    ''' lists were built in. A Nothing comparer makes List.BinarySearch fall back to the default
    ''' comparer for KeyType.
    ''' </summary>
    Private _Comparer As IComparer(Of KeyType)

    ''' <summary>
    ''' Must return the same key for an item every time, because the key is computed on insertion
    ''' and again on each lookup by item.
    ''' </summary>
    Public MustOverride Function GetKeyForItem(ByVal Item As ItemType) As KeyType

    Public Sub New(ByVal Comparer As IComparer(Of KeyType))
        _Comparer = Comparer
    End Sub

    ''' <summary>
    ''' Keys and Values return fresh arrays, so changing them does not affect the list.
    ''' </summary>
    Public ReadOnly Property Keys() As KeyType()
        Get
            Return _KeyList.ToArray()
        End Get
    End Property

    Public ReadOnly Property Values() As ItemType()
        Get
            Return _ItemList.ToArray()
        End Get
    End Property

    ''' <summary>
    ''' BinarySearch returns the index of an equal key, or the bitwise complement of the insertion
    ''' point when there is none. For keys 2, 5, 9 and a new key 7 it returns Not 2, which is -3;
    ''' Not -3 gives 2, and inserting there yields 2, 5, 7, 9. An item whose key is already present
    ''' replaces the stored item, so Add keeps each key once.
    ''' </summary>
    Public Sub Add(ByVal item As ItemType) Implements System.Collections.Generic.ICollection(Of ItemType).Add
        Dim I As Integer = IndexOf(item)
        If I >= 0 Then
            _ItemList(I) = item
        Else
            I = Not I
            _KeyList.Insert(I, GetKeyForItem(item))
            _ItemList.Insert(I, item)
        End If
    End Sub

    Public Sub Clear() Implements System.Collections.Generic.ICollection(Of ItemType).Clear
        _KeyList.Clear()
        _ItemList.Clear()
    End Sub

    Public Function Contains(ByVal item As ItemType) As Boolean Implements System.Collections.Generic.ICollection(Of ItemType).Contains
        Return IndexOf(item) >= 0
    End Function

    Public Function ContainsKey(ByVal Key As KeyType) As Boolean
        Return IndexOf(Key) >= 0
    End Function

    Public Sub CopyTo(ByVal array() As ItemType, ByVal arrayIndex As Integer) Implements System.Collections.Generic.ICollection(Of ItemType).CopyTo
        _ItemList.CopyTo(array, arrayIndex)
    End Sub

    ''' <summary>
    ''' Counts the key list, which Add, RemoveAt and Clear keep equal in length to the item list.
    ''' </summary>
    Public ReadOnly Property Count() As Integer Implements System.Collections.Generic.ICollection(Of ItemType).Count
        Get
            Return _KeyList.Count
        End Get
    End Property

    Public ReadOnly Property IsReadOnly() As Boolean Implements System.Collections.Generic.ICollection(Of ItemType).IsReadOnly
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' An absent item gives a negative index, which RemoveAt ignores, so removing something not in
    ''' the list changes nothing.
    ''' </summary>
    Public Function Remove(ByVal item As ItemType) As Boolean Implements System.Collections.Generic.ICollection(Of ItemType).Remove
        RemoveAt(IndexOf(item))
    End Function

    Public Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of ItemType) Implements System.Collections.Generic.IEnumerable(Of ItemType).GetEnumerator
        Return _ItemList.GetEnumerator
    End Function

    ''' <summary>
    ''' Looks up by the item's key, not by item equality, so a different item with the same key is
    ''' found at the stored item's position.
    ''' </summary>
    Public Function IndexOf(ByVal item As ItemType) As Integer Implements System.Collections.Generic.IList(Of ItemType).IndexOf
        Return IndexOf(GetKeyForItem(item))
    End Function

    ''' <summary>
    ''' Returns a negative value when the key is absent, not necessarily -1: it is the complement of
    ''' where the key would be inserted.
    ''' </summary>
    Public Function IndexOf(ByVal Key As KeyType) As Integer
        Return _KeyList.BinarySearch(Key, _Comparer)
    End Function

    ''' <summary>
    ''' Places the item at the given position without consulting the comparer, so the key order
    ''' BinarySearch depends on holds only if index is the key's sorted position. Being private, it
    ''' is reached only through the IList(Of ItemType) interface.
    ''' </summary>
    Private Sub Insert(ByVal index As Integer, ByVal item As ItemType) Implements System.Collections.Generic.IList(Of ItemType).Insert
        _KeyList.Insert(index, GetKeyForItem(item))
        _ItemList.Insert(index, item)
    End Sub

    ''' <summary>
    ''' A missing key yields a negative index, which the positional getter turns into Nothing.
    ''' Setting goes through the positional setter, which stores value only when value's own key
    ''' sits at that position, so a value whose key differs from Key is ignored.
    ''' </summary>
    Default Public Property Item(ByVal Key As KeyType) As ItemType
        Get
            Return Item(IndexOf(Key))
        End Get
        Set(ByVal value As ItemType)
            Item(IndexOf(Key)) = value
        End Set
    End Property

    Default Public Property Item(ByVal index As Integer) As ItemType Implements System.Collections.Generic.IList(Of ItemType).Item
        Get
            ' Out-of-range positions return Nothing instead of throwing.
            If index >= 0 AndAlso index < _ItemList.Count Then
                Return _ItemList(index)
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal value As ItemType)
            ' The new value must carry the key already stored at index; otherwise nothing is
            ' written, so this setter never changes the key list or its order.
            Dim I As Integer = IndexOf(value)
            If I = index Then
                _ItemList(I) = value
            End If
        End Set
    End Property

    Public Sub RemoveAt(ByVal index As Integer) Implements System.Collections.Generic.IList(Of ItemType).RemoveAt
        ' Out-of-range indexes, including the negative result of a failed IndexOf, are ignored.
        ' Both lists lose the same position together.
        If index >= 0 AndAlso index < _KeyList.Count Then
            _KeyList.RemoveAt(index)
            _ItemList.RemoveAt(index)
        End If
    End Sub

    Public Function GetEnumerator1() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return _ItemList.GetEnumerator
    End Function

    ''' <summary>
    ''' Copy of the items in key order, the same contents as Values.
    ''' </summary>
    Public Function ToArray() As ItemType()
        Return _ItemList.ToArray()
    End Function
End Class
