' Stand-in browser engine for Mono's WebBrowser (Mono has none here): a small DOM of elements, attributes and
' text nodes behind Mono.WebBrowser.DOM's interfaces (INode, IElement, IAttribute, IDocument, IDocumentType).
'
' Kept trivial (nothing in System.Windows.Forms or the program reaches them for real): node events
' (AttachEventHandler/DetachEventHandler/FireEvent and the Click, Mouse*, Key*, OnBlur, OnFocus events are
' accepted and never raised), AccessibleObject, layout figures (Client*, Offset*, Scroll* are 0), Focus/Blur/
' ScrollIntoView, IDocument.GetElement(x, y), Active, Implementation and InvokeScript (there is no script engine).
' FirstChild, LastChild, Next and Previous step over text nodes (as Internet Explorer's do), because
' System.Windows.Forms.HtmlElement casts what they return to IElement; ChildNodes holds every node.
Imports System.IO
Imports System.Text
Imports Mono.WebBrowser.DOM

Namespace Mono.WebKit

    Public MustInherit Class Node
        Implements INode

        Friend Doc As Document
        Friend ParentNode As Node
        Friend ReadOnly Kids As New List(Of Node)

        Friend MustOverride Sub WriteHtml(sb As StringBuilder)

        ''' <summary>Tells the document that its tree changed, so the view is drawn again.</summary>
        Friend Sub Changed()
            If Doc IsNot Nothing Then Doc.OnChanged()
        End Sub

        Friend Sub Adopt(Owner As Document)
            Doc = Owner
            For Each K In Kids
                K.Adopt(Owner)
            Next
        End Sub

        Friend Sub Detach()
            If ParentNode IsNot Nothing Then
                ParentNode.Kids.Remove(Me)
                ParentNode = Nothing
            End If
        End Sub

        Friend Sub InsertAt(Index As Integer, Child As Node)
            Dim P As Node = Me
            While P IsNot Nothing
                If P Is Child Then Throw New InvalidOperationException("A node cannot be put inside itself.")
                P = P.ParentNode
            End While
            Child.Detach()
            If Index < 0 OrElse Index > Kids.Count Then Index = Kids.Count
            Kids.Insert(Index, Child)
            Child.ParentNode = Me
            Child.Adopt(If(TypeOf Me Is Document, DirectCast(Me, Document), Doc))
            Changed()
        End Sub

        Friend Sub ReplaceKids(NewKids As IEnumerable(Of Node))
            For Each K In Kids
                K.ParentNode = Nothing
            Next
            Kids.Clear()
            For Each K In NewKids.ToList
                K.Detach()
                Kids.Add(K)
                K.ParentNode = Me
                K.Adopt(If(TypeOf Me Is Document, DirectCast(Me, Document), Doc))
            Next
            Changed()
        End Sub

        Friend Iterator Function Descendants() As IEnumerable(Of Element)
            For Each K In Kids
                Dim E = TryCast(K, Element)
                If E IsNot Nothing Then
                    Yield E
                    For Each D In E.Descendants
                        Yield D
                    Next
                End If
            Next
        End Function

        Friend Function ElementsByTag(Name As String) As NodeCollection
            Return New NodeCollection(Descendants.Where(Function(E) Name = "*" OrElse String.Equals(E.Name, Name, StringComparison.OrdinalIgnoreCase)))
        End Function

        Private Function ElementSibling(Steps As Integer) As INode
            If ParentNode Is Nothing Then Return Nothing
            Dim I As Integer = ParentNode.Kids.IndexOf(Me) + Steps
            While I >= 0 AndAlso I < ParentNode.Kids.Count
                If TypeOf ParentNode.Kids(I) Is Element Then Return ParentNode.Kids(I)
                I += Steps
            End While
            Return Nothing
        End Function

        Public Function AppendChild(child As INode) As INode Implements INode.AppendChild
            InsertAt(Kids.Count, DirectCast(child, Node))
            Return child
        End Function

        Public Function InsertBefore(newChild As INode, refChild As INode) As INode Implements INode.InsertBefore
            Dim I As Integer = If(refChild Is Nothing, Kids.Count, Kids.IndexOf(DirectCast(refChild, Node)))
            ' A refChild that is not a child of this node puts newChild at the end here, with no
            ' error; the DOM's insertBefore throws a NotFoundError for such a refChild.
            InsertAt(If(I < 0, Kids.Count, I), DirectCast(newChild, Node))
            Return newChild
        End Function

        Public Function RemoveChild(child As INode) As INode Implements INode.RemoveChild
            Dim C = DirectCast(child, Node)
            ' A node whose parent is some other node is returned untouched, with no error; the
            ' DOM's removeChild throws a NotFoundError for it.
            If C.ParentNode Is Me Then
                C.Detach()
                Changed()
            End If
            Return child
        End Function

        Public Function ReplaceChild(newChild As INode, oldChild As INode) As INode Implements INode.ReplaceChild
            Dim I As Integer = Kids.IndexOf(DirectCast(oldChild, Node))
            ' An oldChild that is not a child of this node gives Nothing here, with no error; the
            ' DOM's replaceChild throws a NotFoundError instead.
            If I < 0 Then Return Nothing
            DirectCast(oldChild, Node).Detach()
            InsertAt(I, DirectCast(newChild, Node))
            Return oldChild
        End Function

        Public Sub AttachEventHandler(eventName As String, handler As [Delegate]) Implements INode.AttachEventHandler
        End Sub

        Public Sub AttachEventHandler(eventName As String, handler As EventHandler) Implements INode.AttachEventHandler
        End Sub

        Public Sub DetachEventHandler(eventName As String, handler As [Delegate]) Implements INode.DetachEventHandler
        End Sub

        Public Sub DetachEventHandler(eventName As String, handler As EventHandler) Implements INode.DetachEventHandler
        End Sub

        Public Sub FireEvent(eventName As String) Implements INode.FireEvent
        End Sub

        Public Overrides Function Equals(obj As Object) As Boolean Implements INode.Equals
            Return obj Is Me
        End Function

        Public Overrides Function GetHashCode() As Integer Implements INode.GetHashCode
            Return Runtime.CompilerServices.RuntimeHelpers.GetHashCode(Me)
        End Function

        Public ReadOnly Property AccessibleObject As IntPtr Implements INode.AccessibleObject
            Get
                Return IntPtr.Zero
            End Get
        End Property

        Public Overridable ReadOnly Property Attributes As IAttributeCollection Implements INode.Attributes
            Get
                ' Text, attribute and doctype nodes get an empty collection here, while the DOM
                ' gives null for the attributes of any node that is not an element.
                Return New NodeCollection(New Object() {})
            End Get
        End Property

        Public ReadOnly Property ChildNodes As INodeList Implements INode.ChildNodes
            Get
                Return New NodeCollection(Kids)
            End Get
        End Property

        Public ReadOnly Property FirstChild As INode Implements INode.FirstChild
            Get
                Return Kids.OfType(Of Element).FirstOrDefault
            End Get
        End Property

        Public ReadOnly Property LastChild As INode Implements INode.LastChild
            Get
                Return Kids.OfType(Of Element).LastOrDefault
            End Get
        End Property

        Public MustOverride ReadOnly Property LocalName As String Implements INode.LocalName

        Public ReadOnly Property [Next] As INode Implements INode.Next
            Get
                Return ElementSibling(1)
            End Get
        End Property

        Public ReadOnly Property Previous As INode Implements INode.Previous
            Get
                Return ElementSibling(-1)
            End Get
        End Property

        Public Overridable ReadOnly Property Owner As IDocument Implements INode.Owner
            Get
                Return Doc
            End Get
        End Property

        Public ReadOnly Property Parent As INode Implements INode.Parent
            Get
                Return ParentNode
            End Get
        End Property

        Public MustOverride ReadOnly Property Type As NodeType Implements INode.Type

        Public Overridable Property Value As String Implements INode.Value
            Get
                Return Nothing
            End Get
            Set(value As String)
            End Set
        End Property

        Public Event Click As NodeEventHandler Implements INode.Click
        Public Event DoubleClick As NodeEventHandler Implements INode.DoubleClick
        Public Event KeyDown As NodeEventHandler Implements INode.KeyDown
        Public Event KeyPress As NodeEventHandler Implements INode.KeyPress
        Public Event KeyUp As NodeEventHandler Implements INode.KeyUp
        Public Event MouseDown As NodeEventHandler Implements INode.MouseDown
        Public Event MouseEnter As NodeEventHandler Implements INode.MouseEnter
        Public Event MouseLeave As NodeEventHandler Implements INode.MouseLeave
        Public Event MouseMove As NodeEventHandler Implements INode.MouseMove
        Public Event MouseOver As NodeEventHandler Implements INode.MouseOver
        Public Event MouseUp As NodeEventHandler Implements INode.MouseUp
        Public Event OnBlur As NodeEventHandler Implements INode.OnBlur
        Public Event OnFocus As NodeEventHandler Implements INode.OnFocus
    End Class

    Public Class TextNode
        Inherits Node

        Friend Text As String

        Public Sub New(Text As String)
            Me.Text = Text
        End Sub

        Friend Overrides Sub WriteHtml(sb As StringBuilder)
            Dim P = TryCast(ParentNode, Element)
            If P IsNot Nothing AndAlso HtmlParser.RawText.Contains(P.Name) Then
                sb.Append(Text)
            Else
                sb.Append(HtmlParser.Escape(Text, False))
            End If
        End Sub

        Public Overrides ReadOnly Property LocalName As String
            Get
                Return "#text"
            End Get
        End Property

        Public Overrides ReadOnly Property Type As NodeType
            Get
                Return NodeType.Text
            End Get
        End Property

        Public Overrides Property Value As String
            Get
                Return Text
            End Get
            Set(value As String)
                Text = value
                Changed()
            End Set
        End Property
    End Class

    Public Class AttributeNode
        Inherits Node
        Implements IAttribute

        Friend ReadOnly AttrName As String
        Friend AttrValue As String
        Friend OwnerElement As Element

        Public Sub New(Name As String, Value As String)
            AttrName = Name.ToLowerInvariant
            AttrValue = If(Value, "")
        End Sub

        Friend Overrides Sub WriteHtml(sb As StringBuilder)
            sb.Append(AttrName).Append("=""").Append(HtmlParser.Escape(AttrValue, True)).Append(""""c)
        End Sub

        Public ReadOnly Property Name As String Implements IAttribute.Name
            Get
                Return AttrName
            End Get
        End Property

        Public Overrides ReadOnly Property LocalName As String
            Get
                Return AttrName
            End Get
        End Property

        Public Overrides ReadOnly Property Type As NodeType
            Get
                Return NodeType.Attribute
            End Get
        End Property

        Public Overrides Property Value As String
            Get
                Return AttrValue
            End Get
            Set(value As String)
                AttrValue = If(value, "")
                If OwnerElement IsNot Nothing Then OwnerElement.Changed()
            End Set
        End Property

        Public Overloads Function GetHashCode1() As Integer Implements IAttribute.GetHashCode
            Return GetHashCode()
        End Function
    End Class

    Public Class DocumentTypeNode
        Inherits Node
        Implements IDocumentType

        Friend Overrides Sub WriteHtml(sb As StringBuilder)
            ' The doctype is always written as this one line, and its name and ids below are fixed
            ' too, whatever the page declared; a browser keeps the declared name, public id and
            ' system id.
            sb.Append("<!DOCTYPE html>")
        End Sub

        Public ReadOnly Property Entities As INamedNodeMap Implements IDocumentType.Entities
            Get
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property InternalSubset As String Implements IDocumentType.InternalSubset
            Get
                Return ""
            End Get
        End Property

        Public ReadOnly Property Name As String Implements IDocumentType.Name
            Get
                Return "html"
            End Get
        End Property

        Public ReadOnly Property Notations As INamedNodeMap Implements IDocumentType.Notations
            Get
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property PublicId As String Implements IDocumentType.PublicId
            Get
                Return ""
            End Get
        End Property

        Public ReadOnly Property SystemId As String Implements IDocumentType.SystemId
            Get
                Return ""
            End Get
        End Property

        Public Overrides ReadOnly Property LocalName As String
            Get
                Return "html"
            End Get
        End Property

        Public Overrides ReadOnly Property Type As NodeType
            Get
                Return NodeType.DocumentType
            End Get
        End Property
    End Class

    Public Class Element
        Inherits Node
        Implements IElement

        Friend ReadOnly Name As String
        Friend ReadOnly Attrs As New List(Of AttributeNode)
        Private _ScrollLeft, _ScrollTop As Integer

        Public Sub New(Name As String)
            Me.Name = Name.ToLowerInvariant
        End Sub

        Friend Function FindAttr(AttrName As String) As AttributeNode
            Return Attrs.FirstOrDefault(Function(A) String.Equals(A.AttrName, AttrName, StringComparison.OrdinalIgnoreCase))
        End Function

        Friend Overrides Sub WriteHtml(sb As StringBuilder)
            sb.Append("<"c).Append(Name)
            For Each A In Attrs
                sb.Append(" "c)
                A.WriteHtml(sb)
            Next
            sb.Append(">"c)
            If HtmlParser.VoidElements.Contains(Name) Then Return
            WriteInner(sb)
            sb.Append("</").Append(Name).Append(">"c)
        End Sub

        Friend Sub WriteInner(sb As StringBuilder)
            For Each K In Kids
                K.WriteHtml(sb)
            Next
        End Sub

        ''' <summary>Puts Nodes where this element stands, and takes it out.</summary>
        Private Sub ReplaceSelf(Nodes As List(Of Node))
            Dim P = ParentNode
            If P Is Nothing Then Return
            Dim I As Integer = P.Kids.IndexOf(Me)
            Detach()
            For Each N In Nodes
                P.InsertAt(I, N)
                I += 1
            Next
            P.Changed()
        End Sub

        Public Function AppendElement(child As IElement) As IElement Implements IElement.AppendChild
            AppendChild(child)
            Return child
        End Function

        Public Sub Blur() Implements IElement.Blur
        End Sub

        Public Sub Focus() Implements IElement.Focus
        End Sub

        Public Function GetAttribute(name As String) As String Implements IElement.GetAttribute
            Dim A = FindAttr(name)
            Return If(A Is Nothing, "", A.AttrValue)
        End Function

        Public Function GetElementsByTagName(id As String) As IElementCollection Implements IElement.GetElementsByTagName
            Return ElementsByTag(id)
        End Function

        Public Overloads Function GetHashCode1() As Integer Implements IElement.GetHashCode
            Return GetHashCode()
        End Function

        Public Function HasAttribute(name As String) As Boolean Implements IElement.HasAttribute
            Return FindAttr(name) IsNot Nothing
        End Function

        Public Sub ScrollIntoView(alignWithTop As Boolean) Implements IElement.ScrollIntoView
        End Sub

        Public Sub SetAttribute(name As String, value As String) Implements IElement.SetAttribute
            Dim A = FindAttr(name)
            If A Is Nothing Then
                A = New AttributeNode(name, value) With {.OwnerElement = Me, .Doc = Doc}
                Attrs.Add(A)
            Else
                A.AttrValue = If(value, "")
            End If
            Changed()
        End Sub

        Friend Sub RemoveAttribute(name As String)
            Attrs.RemoveAll(Function(A) String.Equals(A.AttrName, name, StringComparison.OrdinalIgnoreCase))
            Changed()
        End Sub

        Public Overrides ReadOnly Property Attributes As IAttributeCollection
            Get
                Return New NodeCollection(Attrs)
            End Get
        End Property

        Public ReadOnly Property All As IElementCollection Implements IElement.All
            Get
                Return New NodeCollection(Descendants)
            End Get
        End Property

        Public ReadOnly Property Children As IElementCollection Implements IElement.Children
            Get
                Return New NodeCollection(Kids.OfType(Of Element))
            End Get
        End Property

        Public ReadOnly Property ClientHeight As Integer Implements IElement.ClientHeight
            Get
                Return 0
            End Get
        End Property

        Public ReadOnly Property ClientWidth As Integer Implements IElement.ClientWidth
            Get
                Return 0
            End Get
        End Property

        Public ReadOnly Property ContentStream As Stream Implements IElement.ContentStream
            Get
                Return New MemoryStream(Encoding.UTF8.GetBytes(OuterHTML))
            End Get
        End Property

        Public Property Disabled As Boolean Implements IElement.Disabled
            Get
                Return HasAttribute("disabled")
            End Get
            Set(value As Boolean)
                If value Then SetAttribute("disabled", "disabled") Else RemoveAttribute("disabled")
            End Set
        End Property

        Public Property InnerHTML As String Implements IElement.InnerHTML
            Get
                Dim sb As New StringBuilder
                WriteInner(sb)
                Return sb.ToString
            End Get
            Set(value As String)
                ReplaceKids(HtmlParser.Parse(If(value, ""), Name))
            End Set
        End Property

        Public Property InnerText As String Implements IElement.InnerText
            Get
                Return TextRender.Render(Me).Trim
            End Get
            Set(value As String)
                ReplaceKids(TextNodes(value))
            End Set
        End Property

        ''' <summary>Text as nodes, each line break a &lt;br&gt; (as Internet Explorer's innerText does).</summary>
        Friend Shared Function TextNodes(Text As String) As List(Of Node)
            Dim L As New List(Of Node)
            Dim Lines = If(Text, "").Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).Split(ChrW(10))
            For I As Integer = 0 To Lines.Length - 1
                If I > 0 Then L.Add(New Element("br"))
                If Lines(I).Length > 0 Then L.Add(New TextNode(Lines(I)))
            Next
            Return L
        End Function

        Public ReadOnly Property OffsetHeight As Integer Implements IElement.OffsetHeight
            Get
                Return 0
            End Get
        End Property

        Public ReadOnly Property OffsetLeft As Integer Implements IElement.OffsetLeft
            Get
                Return 0
            End Get
        End Property

        Public ReadOnly Property OffsetParent As IElement Implements IElement.OffsetParent
            Get
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property OffsetTop As Integer Implements IElement.OffsetTop
            Get
                Return 0
            End Get
        End Property

        Public ReadOnly Property OffsetWidth As Integer Implements IElement.OffsetWidth
            Get
                Return 0
            End Get
        End Property

        Public Property OuterHTML As String Implements IElement.OuterHTML
            Get
                Dim sb As New StringBuilder
                WriteHtml(sb)
                Return sb.ToString
            End Get
            Set(value As String)
                ' Here the whole document is reloaded, while a browser throws a
                ' NoModificationAllowedError when outerHTML is set on an element whose parent is
                ' the document.
                If TypeOf ParentNode Is Document Then
                    ' The document element: the whole document is replaced (WebBrowser.DocumentText does this).
                    Doc.LoadHtml(value)
                Else
                    ReplaceSelf(HtmlParser.Parse(If(value, ""), If(TypeOf ParentNode Is Element, DirectCast(ParentNode, Element).Name, "body")))
                End If
            End Set
        End Property

        Public Property OuterText As String Implements IElement.OuterText
            Get
                Return InnerText
            End Get
            Set(value As String)
                ReplaceSelf(TextNodes(value))
            End Set
        End Property

        Public ReadOnly Property ScrollHeight As Integer Implements IElement.ScrollHeight
            Get
                Return 0
            End Get
        End Property

        Public Property ScrollLeft As Integer Implements IElement.ScrollLeft
            Get
                Return _ScrollLeft
            End Get
            Set(value As Integer)
                ' Any value is kept as given; a browser clamps scroll offsets to the range the
                ' content allows, which with a ScrollWidth and ScrollHeight of 0 would hold them
                ' at 0.
                _ScrollLeft = value
            End Set
        End Property

        Public Property ScrollTop As Integer Implements IElement.ScrollTop
            Get
                Return _ScrollTop
            End Get
            Set(value As Integer)
                _ScrollTop = value
            End Set
        End Property

        Public ReadOnly Property ScrollWidth As Integer Implements IElement.ScrollWidth
            Get
                Return 0
            End Get
        End Property

        Public Property Style As String Implements IElement.Style
            Get
                Return GetAttribute("style")
            End Get
            Set(value As String)
                SetAttribute("style", value)
            End Set
        End Property

        Public Property TabIndex As Integer Implements IElement.TabIndex
            Get
                Dim I As Integer
                Return If(Integer.TryParse(GetAttribute("tabindex"), I), I, 0)
            End Get
            Set(value As Integer)
                SetAttribute("tabindex", value.ToString)
            End Set
        End Property

        Public ReadOnly Property TagName As String Implements IElement.TagName
            Get
                Return Name.ToUpperInvariant
            End Get
        End Property

        Public Overrides ReadOnly Property LocalName As String
            Get
                Return Name
            End Get
        End Property

        Public Overrides ReadOnly Property Type As NodeType
            Get
                Return NodeType.Element
            End Get
        End Property
    End Class

End Namespace
