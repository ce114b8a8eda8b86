' ModelElement is the base for named model objects: a lazily generated id, a parent link, XML
' value readers and derived display names. Equality is by id. ModelElementList is a collection
' owned by one element. Adding an item makes the owner its Parent and replaces any item already
' holding the same id, and removing it clears Parent again. Hook methods let subclasses react to
' additions and removals.
Option Explicit On
Option Compare Binary
Option Strict On

Imports System.Xml

<Serializable()> _
Public MustInherit Class ModelElement

#Region " Data Members "
    ''' <summary>
    ''' Assigned on first read of id if unset.
    ''' </summary>
    Protected _id As String
    Protected _Parent As ModelElement
#End Region

#Region " Properties "
    Public MustOverride Property Name() As String

    Public Overridable Property id() As String
        Get
            ' In VB a Nothing string equals "", so both unset cases get a new 32-character hex
            ' GUID. Once read, the id stays fixed unless set.
            If _id = "" Then _id = Guid.NewGuid.ToString("N")
            Return _id
        End Get
        Set(ByVal value As String)
            _id = value
        End Set
    End Property

    Public Overridable Property Parent() As ModelElement
        Get
            Return _Parent
        End Get
        Set(ByVal value As ModelElement)
            _Parent = value
        End Set
    End Property

    Public Overridable ReadOnly Property Model() As CostModel
        Get
            ' Walks up through parents; at a root with no override the result is Nothing.
            If _Parent Is Nothing Then Return Nothing
            Return _Parent.Model
        End Get
    End Property

    Public ReadOnly Property Cache() As DataCache
        Get
            ' Looked up from ServiceManager under "Data" on every read, not stored on the element.
            Return ServiceManager.GetService(Of DataCache)("Data")
        End Get
    End Property

#End Region

#Region " Load functions "

    ''' <summary>
    ''' Uses the first child's value when it is a text node. When the first child is any other node,
    ''' such as an element or CDATA, it uses the concatenated InnerText. A missing or empty node
    ''' gives an empty string.
    ''' </summary>
    Public Function NodeValue(ByVal Node As XmlElement) As String
        If Node Is Nothing Then
            Return String.Empty
        ElseIf Node.FirstChild Is Nothing Then
            Return String.Empty
        ElseIf Node.FirstChild.NodeType = XmlNodeType.Text Then
            Return Node.FirstChild.Value
        Else
            Return Node.InnerText
        End If
    End Function

    Public Function NodeValue(ByVal Parent As XmlElement, ByVal ChildName As String) As String
        ' ChildName is an XPath evaluated relative to Parent. A missing child yields an empty
        ' string, but Parent itself must not be Nothing.
        Return NodeValue(CType(Parent.SelectSingleNode(ChildName), XmlElement))
    End Function

    Public Function NodeValueToBoolean(ByVal Parent As XmlElement, ByVal ChildName As String) As Boolean

        ' Case-insensitive: "true", "t", "yes", "y" and "1" are True; anything else, including a
        ' missing child, is False.
        Dim BoolStr As String = NodeValue(Parent, ChildName).ToLower
        If BoolStr = "true" OrElse BoolStr = "t" OrElse BoolStr = "yes" OrElse BoolStr = "y" OrElse BoolStr = "1" Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Falls back to DefaultValue both for an empty or missing value and for text Enum.Parse
    ''' rejects. Parse is case-sensitive here and also accepts numeric strings.
    ''' </summary>
    Public Function NodeValueToEnum(ByVal Parent As XmlElement, ByVal ChildName As String, ByVal EnumType As Type, Optional ByVal DefaultValue As Object = Nothing) As Object
        Dim Str As String = NodeValue(Parent, ChildName)
        If Str = "" Then
            Return DefaultValue
        Else
            Try
                Return [Enum].Parse(EnumType, Str)
            Catch ex As Exception
                Return DefaultValue
            End Try
        End If

    End Function

#End Region

#Region " Overrides "
    Public Overrides Function ToString() As String
        Return Name
    End Function

    ''' <summary>
    ''' Two elements are equal when their ids match case-sensitively. Reading id on either side may
    ''' assign a fresh GUID.
    ''' </summary>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If obj Is Nothing Then
            Return False
        ElseIf obj.GetType.IsSubclassOf(GetType(ModelElement)) Then
            Return String.Compare(id, CType(obj, ModelElement).id) = 0
        Else
            Return False
        End If
    End Function

    Protected _ShortName As String
    ''' <summary>
    ''' Falls back to Name when no short name is assigned.
    ''' </summary>
    Public Overridable Property ShortName() As String
        Get
            If String.IsNullOrEmpty(_ShortName) Then
                Return Name
            Else
                Return _ShortName
            End If
        End Get
        Set(ByVal value As String)
            _ShortName = value
        End Set
    End Property

    Public Overridable ReadOnly Property HasChildren() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overridable ReadOnly Property Children() As ModelElement()
        Get
            Return Nothing
        End Get
    End Property

#End Region

#Region " Custom Properties "
    Protected _RefName As String
    Public ReadOnly Property RefName() As String
        Get
            ' Computed once from ShortName and cached, so later changes to ShortName or Name do
            ' not change it.
            If String.IsNullOrEmpty(_RefName) Then
                _RefName = StringUtil.RefName(ShortName)
            End If
            Return _RefName
        End Get
    End Property

    Public ReadOnly Property WorksheetName() As String
        Get
            ' Strips the characters [ ] * / : ? \ and the apostrophe from ShortName.
            Dim Regex As New System.Text.RegularExpressions.Regex("[\[\]\*\/\:\?\\']")
            Return Regex.Replace(ShortName, "")
        End Get
    End Property

#End Region

End Class

<Serializable()> _
Public Class ModelElementList(Of T As ModelElement)
    Implements ICollection
#Region " Data Members "
    Protected _Owner As ModelElement
    Protected _List As List(Of T)

#End Region

#Region " Constructors "
    Public Sub New(ByVal Owner As ModelElement)
        _Owner = Owner
        _List = New List(Of T)
        _SynchRoot = New Object
    End Sub
#End Region

#Region " Properties "

    ''' <summary>
    ''' An unknown id gives an index of -1, which the integer indexer turns into Nothing.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal id As String) As T
        Get
            Return Item(IndexOf(id))
        End Get
    End Property

    ''' <summary>
    ''' Out-of-range indexes return Nothing instead of throwing.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Index As Integer) As T
        Get
            If Index >= 0 AndAlso Index < _List.Count Then
                Return _List(Index)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property Owner() As ModelElement
        Get
            Return _Owner
        End Get
    End Property

#End Region

#Region " Methods "

    ''' <summary>
    ''' An item whose id is already present replaces the old entry at the same position, so order
    ''' and count are kept. In every case the list owner becomes the item's Parent before
    ''' OnItemAdded runs.
    ''' </summary>
    Public Overridable Function Add(ByVal Item As T) As T
        Dim Index As Integer = IndexOf(Item.id)
        Item.Parent = _Owner
        If Index < 0 Then
            _List.Add(Item)
        Else
            _List(Index) = Item
        End If
        OnItemAdded(Item)
        Return Item
    End Function

    Public Overridable Sub OnItemAdded(ByVal Item As T)
    End Sub

    Public Overridable Sub OnItemRemoved(ByVal Item As T)
    End Sub

    ''' <summary>
    ''' Items whose id is not in the list are ignored, leaving their Parent untouched.
    ''' </summary>
    Public Sub Remove(ByVal Item As T)
        Dim Index As Integer = IndexOf(Item.id)
        If Index >= 0 Then
            Item.Parent = Nothing
            _List.RemoveAt(Index)
            OnItemRemoved(Item)
        End If
    End Sub

    ''' <summary>
    ''' Linear scan with a case-sensitive id comparison, unlike the case-insensitive JobList.Find.
    ''' </summary>
    Public Function IndexOf(ByVal id As String) As Integer
        For i As Integer = 0 To _List.Count - 1
            If _List(i).id = id Then Return i
        Next
        Return -1
    End Function

    Public Sub CopyTo(ByVal array As Array, ByVal index As Integer) Implements System.Collections.ICollection.CopyTo
        ' The target must really be a T() array, or the cast throws.
        _List.CopyTo(CType(array, T()), index)
    End Sub

    ReadOnly Property Count() As Integer Implements System.Collections.ICollection.Count
        Get
            Return _List.Count
        End Get
    End Property

    ReadOnly Property IsSynchronized() As Boolean Implements System.Collections.ICollection.IsSynchronized
        Get
            Return False
        End Get
    End Property

    Protected _SynchRoot As New Object
    ReadOnly Property SyncRoot() As Object Implements System.Collections.ICollection.SyncRoot
        Get
            Return _SynchRoot
        End Get
    End Property

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        ' Enumerates the underlying list directly, so adding or removing during a For Each throws.
        Return _List.GetEnumerator
    End Function

    Public Sub Clear()
        ' Removes all items under the SyncRoot lock, without clearing their Parent or calling
        ' OnItemRemoved.
        SyncLock _SynchRoot
            _List.Clear()
        End SyncLock
    End Sub


    ''' <summary>
    ''' Upcasts to ModelElement so typed lists can serve as a Children array.
    ''' </summary>
    Public Function ToArray() As ModelElement()
        Dim Result As New List(Of ModelElement)
        For Each Item As T In Me
            Result.Add(Item)
        Next
        Return Result.ToArray
    End Function

#End Region

End Class
