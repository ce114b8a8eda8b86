' Stand-in browser engine for Mono's WebBrowser (Mono has none here): the document (IDocument) of one page,
' with Write/Open/Close, element lookup by id and tag, element creation and the page's title and colours.
'
' Kept trivial (nothing in System.Windows.Forms or the program reaches them for real): GetElement(x, y) and
' Active (Nothing: there is no layout or focus), Implementation (Nothing), InvokeScript (no script engine,
' returns Nothing), Stylesheets (always empty); LoadStopped is never raised.
Imports System.Text
Imports Mono.WebBrowser.DOM

Namespace Mono.WebKit

    Public Class Document
        Inherits Node
        Implements IDocument

        Friend ReadOnly Browser As Engine
        Friend ReadOnly Address As String
        Private ReadOnly WriteBuffer As New StringBuilder
        Private IsOpen As Boolean
        Private _Charset As String = "UTF-8"
        Private _Cookie As String = ""

        Public Sub New(Browser As Engine, Address As String, Html As String)
            Me.Browser = Browser
            Me.Address = Address
            Doc = Me
            LoadHtml(Html)
        End Sub

        Friend Sub OnChanged()
            If Browser IsNot Nothing Then Browser.ScheduleRender(Me)
        End Sub

        ''' <summary>Replaces the whole tree with the parsed Html, always as html(head, body).</summary>
        Friend Sub LoadHtml(Html As String)
            Dim Nodes = HtmlParser.Parse(If(Html, ""), Nothing)
            ' When the markup has its own html element, that tree is used as parsed and no missing
            ' head or body is added, unlike a browser's HTML parser, which always creates both.
            Dim Root = Nodes.OfType(Of Element).FirstOrDefault(Function(E) E.Name = "html")
            If Root Is Nothing Then
                Root = New Element("html")
                Dim Head As New Element("head"), Body As New Element("body")
                Root.Kids.Add(Head) : Head.ParentNode = Root
                Root.Kids.Add(Body) : Body.ParentNode = Root
                For Each N In Nodes
                    Dim E = TryCast(N, Element)
                    If E IsNot Nothing AndAlso E.Name = "head" Then
                        Head.ReplaceKids(E.Kids.ToList)
                    ElseIf E IsNot Nothing AndAlso E.Name = "body" Then
                        For Each A In E.Attrs
                            Body.SetAttribute(A.AttrName, A.AttrValue)
                        Next
                        For Each K In E.Kids.ToList
                            Body.InsertAt(Body.Kids.Count, K)
                        Next
                    ElseIf E IsNot Nothing AndAlso HtmlParser.HeadElements.Contains(E.Name) AndAlso Body.Kids.Count = 0 Then
                        Head.InsertAt(Head.Kids.Count, N)
                    ElseIf TypeOf N Is TextNode AndAlso String.IsNullOrWhiteSpace(DirectCast(N, TextNode).Text) AndAlso Body.Kids.Count = 0 Then
                        ' Leading white space before the body is dropped.
                    Else
                        Body.InsertAt(Body.Kids.Count, N)
                    End If
                Next
            End If
            ReplaceKids({Root})
        End Sub

        ''' <summary>Starts a new written document (document.open).</summary>
        Public Sub Open()
            WriteBuffer.Clear()
            IsOpen = True
            LoadHtml("")
        End Sub

        ''' <summary>Ends the written document (document.close): the next Write starts a new one.</summary>
        Public Sub Close()
            IsOpen = False
        End Sub

        ''' <summary>Adds text to the written document; a Write on a closed document opens a new one first.</summary>
        Public Sub Write(text As String) Implements IDocument.Write
            If Not IsOpen Then
                WriteBuffer.Clear()
                IsOpen = True
            End If
            WriteBuffer.Append(text)
            LoadHtml(WriteBuffer.ToString)
        End Sub

        Friend Overrides Sub WriteHtml(sb As StringBuilder)
            For Each K In Kids
                K.WriteHtml(sb)
            Next
        End Sub

        Private Function BodyElement() As Element
            Return Descendants.FirstOrDefault(Function(E) E.Name = "body")
        End Function

        Private Function BodyAttr(Name As String) As String
            Dim B = BodyElement()
            Return If(B Is Nothing, "", B.GetAttribute(Name))
        End Function

        Private Sub SetBodyAttr(Name As String, Value As String)
            Dim B = BodyElement()
            If B IsNot Nothing Then B.SetAttribute(Name, Value)
        End Sub

        Public Function CreateAttribute(name As String) As IAttribute Implements IDocument.CreateAttribute
            Return New AttributeNode(name, "") With {.Doc = Me}
        End Function

        Public Function CreateElement(tagName As String) As IElement Implements IDocument.CreateElement
            Return New Element(tagName) With {.Doc = Me}
        End Function

        Public Function GetElement(x As Integer, y As Integer) As IElement Implements IDocument.GetElement
            Return Nothing
        End Function

        Public Function GetElementById(id As String) As IElement Implements IDocument.GetElementById
            Return Descendants.FirstOrDefault(Function(E) E.HasAttribute("id") AndAlso E.GetAttribute("id") = id)
        End Function

        Public Function GetElementsByTagName(id As String) As IElementCollection Implements IDocument.GetElementsByTagName
            Return ElementsByTag(id)
        End Function

        Public Overloads Function GetHashCode1() As Integer Implements IDocument.GetHashCode
            Return GetHashCode()
        End Function

        Public Function InvokeScript(script As String) As String Implements IDocument.InvokeScript
            Return Nothing
        End Function

        Public ReadOnly Property Active As IElement Implements IDocument.Active
            Get
                Return Nothing
            End Get
        End Property

        Public Property ActiveLinkColor As String Implements IDocument.ActiveLinkColor
            Get
                Return BodyAttr("alink")
            End Get
            Set(value As String)
                SetBodyAttr("alink", value)
            End Set
        End Property

        Public ReadOnly Property Anchors As IElementCollection Implements IDocument.Anchors
            Get
                Return New NodeCollection(Descendants.Where(Function(E) E.Name = "a" AndAlso E.HasAttribute("name")))
            End Get
        End Property

        Public ReadOnly Property Applets As IElementCollection Implements IDocument.Applets
            Get
                Return ElementsByTag("applet")
            End Get
        End Property

        Public Property BackColor As String Implements IDocument.BackColor
            Get
                Return BodyAttr("bgcolor")
            End Get
            Set(value As String)
                SetBodyAttr("bgcolor", value)
            End Set
        End Property

        Public Property Background As String Implements IDocument.Background
            Get
                Return BodyAttr("background")
            End Get
            Set(value As String)
                SetBodyAttr("background", value)
            End Set
        End Property

        Public ReadOnly Property Body As IElement Implements IDocument.Body
            Get
                Return BodyElement()
            End Get
        End Property

        Public Property Charset As String Implements IDocument.Charset
            Get
                Return _Charset
            End Get
            Set(value As String)
                _Charset = value
            End Set
        End Property

        ''' <summary>
        ''' The cookie text is only stored and returned as written, unlike a browser, where each
        ''' assignment sets one cookie and reading gives all of them joined by semicolons.
        ''' </summary>
        Public Property Cookie As String Implements IDocument.Cookie
            Get
                Return _Cookie
            End Get
            Set(value As String)
                _Cookie = value
            End Set
        End Property

        Public ReadOnly Property DocType As IDocumentType Implements IDocument.DocType
            Get
                ' A new doctype node comes back even when the page declared none, unlike the DOM,
                ' where doctype is null in that case.
                Return New DocumentTypeNode With {.Doc = Me}
            End Get
        End Property

        Public ReadOnly Property DocumentElement As IElement Implements IDocument.DocumentElement
            Get
                Return Kids.OfType(Of Element).FirstOrDefault
            End Get
        End Property

        Public ReadOnly Property Domain As String Implements IDocument.Domain
            Get
                Dim U As Uri = Nothing
                Return If(Uri.TryCreate(Address, UriKind.Absolute, U) AndAlso Not U.IsFile, U.Host, "")
            End Get
        End Property

        Public Property ForeColor As String Implements IDocument.ForeColor
            Get
                Return BodyAttr("text")
            End Get
            Set(value As String)
                SetBodyAttr("text", value)
            End Set
        End Property

        Public ReadOnly Property Forms As IElementCollection Implements IDocument.Forms
            Get
                Return ElementsByTag("form")
            End Get
        End Property

        Public ReadOnly Property Images As IElementCollection Implements IDocument.Images
            Get
                Return ElementsByTag("img")
            End Get
        End Property

        Public ReadOnly Property Implementation As IDOMImplementation Implements IDocument.Implementation
            Get
                Return Nothing
            End Get
        End Property

        Public Property LinkColor As String Implements IDocument.LinkColor
            Get
                Return BodyAttr("link")
            End Get
            Set(value As String)
                SetBodyAttr("link", value)
            End Set
        End Property

        Public ReadOnly Property Links As IElementCollection Implements IDocument.Links
            Get
                Return New NodeCollection(Descendants.Where(Function(E) (E.Name = "a" OrElse E.Name = "area") AndAlso E.HasAttribute("href")))
            End Get
        End Property

        Public ReadOnly Property Stylesheets As IStylesheetList Implements IDocument.Stylesheets
            Get
                Return New StylesheetList
            End Get
        End Property

        Public Property Title As String Implements IDocument.Title
            Get
                Dim T = Descendants.FirstOrDefault(Function(E) E.Name = "title")
                ' Only the white space around the title is trimmed, unlike the DOM title getter,
                ' which also collapses each run of white space inside it into one space.
                Return If(T Is Nothing, "", String.Concat(T.Kids.OfType(Of TextNode).Select(Function(N) N.Text)).Trim)
            End Get
            Set(value As String)
                Dim T = Descendants.FirstOrDefault(Function(E) E.Name = "title")
                If T Is Nothing Then
                    Dim Head = Descendants.FirstOrDefault(Function(E) E.Name = "head")
                    If Head Is Nothing Then Return
                    T = New Element("title")
                    Head.AppendChild(T)
                End If
                T.ReplaceKids({New TextNode(If(value, ""))})
            End Set
        End Property

        Public ReadOnly Property Url As String Implements IDocument.Url
            Get
                Return Address
            End Get
        End Property

        Public Property VisitedLinkColor As String Implements IDocument.VisitedLinkColor
            Get
                Return BodyAttr("vlink")
            End Get
            Set(value As String)
                SetBodyAttr("vlink", value)
            End Set
        End Property

        Public ReadOnly Property Window As IWindow Implements IDocument.Window
            Get
                Return If(Browser Is Nothing, Nothing, Browser.Window)
            End Get
        End Property

        Public Overrides ReadOnly Property Owner As IDocument
            Get
                Return Me
            End Get
        End Property

        Public Overrides ReadOnly Property LocalName As String
            Get
                Return "#document"
            End Get
        End Property

        Public Overrides ReadOnly Property Type As NodeType
            Get
                Return NodeType.Document
            End Get
        End Property

        Public Event LoadStopped As EventHandler Implements IDocument.LoadStopped
    End Class

End Namespace
