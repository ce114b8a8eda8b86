' Stand-in browser engine for Mono's WebBrowser (Mono has none here): the list types of the stand-in DOM
' (node, element and attribute lists, the empty frame list and stylesheet list).
Imports System.Collections
Imports Mono.WebBrowser.DOM

Namespace Mono.WebKit

    ''' <summary>A plain list behind the DOM's collection interfaces.</summary>
    Public Class ListBase
        Implements IList

        Protected ReadOnly Items As New ArrayList

        Public Sub New()
        End Sub

        Public Sub New(Values As IEnumerable)
            For Each V In Values
                Items.Add(V)
            Next
        End Sub

        Public Function Add(value As Object) As Integer Implements IList.Add
            Return Items.Add(value)
        End Function

        Public Sub Clear() Implements IList.Clear
            Items.Clear()
        End Sub

        Public Function Contains(value As Object) As Boolean Implements IList.Contains
            Return Items.Contains(value)
        End Function

        Public Function IndexOf(value As Object) As Integer Implements IList.IndexOf
            Return Items.IndexOf(value)
        End Function

        Public Sub Insert(index As Integer, value As Object) Implements IList.Insert
            Items.Insert(index, value)
        End Sub

        Public Sub Remove(value As Object) Implements IList.Remove
            Items.Remove(value)
        End Sub

        Public Sub RemoveAt(index As Integer) Implements IList.RemoveAt
            Items.RemoveAt(index)
        End Sub

        Public ReadOnly Property IsFixedSize As Boolean Implements IList.IsFixedSize
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property IsReadOnly As Boolean Implements IList.IsReadOnly
            Get
                Return False
            End Get
        End Property

        Public Property ListItem(index As Integer) As Object Implements IList.Item
            Get
                Return Items(index)
            End Get
            Set(value As Object)
                Items(index) = value
            End Set
        End Property

        Public Sub CopyTo(array As Array, index As Integer) Implements ICollection.CopyTo
            Items.CopyTo(array, index)
        End Sub

        Public ReadOnly Property Count As Integer Implements ICollection.Count
            Get
                Return Items.Count
            End Get
        End Property

        Public ReadOnly Property IsSynchronized As Boolean Implements ICollection.IsSynchronized
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property SyncRoot As Object Implements ICollection.SyncRoot
            Get
                Return Items
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function

    End Class

    ''' <summary>Node, element and attribute lists: a snapshot of the nodes when the list was asked for.</summary>
    Public Class NodeCollection
        Inherits ListBase
        Implements IElementCollection, IAttributeCollection

        ''' <summary>
        ''' The items are copied once here, so later changes to the document do not show in the
        ''' list, unlike the live collections the DOM returns for getElementsByTagName, forms,
        ''' images or links.
        ''' </summary>
        Public Sub New(Values As IEnumerable)
            MyBase.New(Values)
        End Sub

        Public Property Node(index As Integer) As INode Implements INodeList.Item
            Get
                ' An index outside the list throws ArgumentOutOfRangeException from the ArrayList,
                ' unlike the DOM's NodeList.item, which returns null for it.
                Return DirectCast(Items(index), INode)
            End Get
            Set(value As INode)
                Items(index) = value
            End Set
        End Property

        Public Property Element(index As Integer) As IElement Implements IElementCollection.Item
            Get
                Return TryCast(Items(index), IElement)
            End Get
            Set(value As IElement)
                Items(index) = value
            End Set
        End Property

        Public ReadOnly Property Attribute(name As String) As IAttribute Implements IAttributeCollection.Item
            Get
                For Each A As IAttribute In Items
                    If String.Equals(A.Name, name, StringComparison.OrdinalIgnoreCase) Then Return A
                Next
                Return Nothing
            End Get
        End Property

        Public Function Exists(name As String) As Boolean Implements IAttributeCollection.Exists
            Return Attribute(name) IsNot Nothing
        End Function

        Public Overrides Function GetHashCode() As Integer Implements INodeList.GetHashCode, IElementCollection.GetHashCode, IAttributeCollection.GetHashCode
            Return MyBase.GetHashCode()
        End Function
    End Class

    ''' <summary>The stylesheet list: stylesheets are not read, so it is always empty.</summary>
    Public Class StylesheetList
        Implements IStylesheetList

        Public ReadOnly Property Count As Integer Implements IStylesheetList.Count
            Get
                Return 0
            End Get
        End Property

        Public Property Item(index As Integer) As IStylesheet Implements IStylesheetList.Item
            Get
                ' Reading any index throws, unlike the DOM's StyleSheetList.item, which returns
                ' null for an index out of range.
                Throw New ArgumentOutOfRangeException(NameOf(index))
            End Get
            Set(value As IStylesheet)
                Throw New NotSupportedException()
            End Set
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return New ArrayList().GetEnumerator()
        End Function
    End Class

    ''' <summary>The frame list: this engine has no frames, so it is always empty.</summary>
    Public Class WindowCollection
        Inherits ListBase
        Implements IWindowCollection

        Public Property Window(index As Integer) As IWindow Implements IWindowCollection.Item
            Get
                Return DirectCast(Items(index), IWindow)
            End Get
            Set(value As IWindow)
                Items(index) = value
            End Set
        End Property
    End Class

End Namespace
