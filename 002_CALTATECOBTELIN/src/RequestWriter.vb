' Writes a qbXML request as indented text into an in-memory buffer. A stack of open element names
' sets the indentation and the closing tags. The constructor writes the XML and qbxml
' declarations, then opens QBXML and QBXMLMsgsRq with onError="stopOnError", so callers push their
' own elements inside these. PushElement leaves its start tag without ">" so attributes can still
' be added; the next Element, Text, PushElement or PopElement finishes it. GetXML must come last:
' it closes every open element and the StringWriter, and writes after that throw.
Imports System.Text
Imports System.IO
Imports System.Web.HttpUtility

''' <summary>
''' This class creates XML requests that quickbooks understands
''' </summary>
Public Class RequestWriter
    'This version should be the oldest version that OBTELIN will work with. 
    Public Const DEFAULT_QB_VERSION As String = "4.0"
    ''' <summary>
    ''' Filled through _BaseWriter; GetXML returns its text.
    ''' </summary>
    Private _Buffer As StringBuilder
    Private _BaseWriter As TextWriter
    Private Const INDENT_STRING As String = "  "
    Private _Indent As Boolean = True
    ''' <summary>
    ''' True while a start tag still lacks its "&gt;". Only in that state do Attribute and
    ''' WriteAttributes write anything.
    ''' </summary>
    Private _InElement As Boolean
    ''' <summary>
    ''' The number of open elements is also the indentation depth.
    ''' </summary>
    Private _Elements As Generic.Stack(Of String)
    Private _QBVersion As String
    Private _IsClosed As Boolean = False
    Public Sub New()
        Me.New(DEFAULT_QB_VERSION)
    End Sub
    Public Sub New(ByVal QBVersion As String)
        _Buffer = New StringBuilder
        _BaseWriter = New StringWriter(_Buffer)
        _InElement = False
        _Elements = New Generic.Stack(Of String)
        _QBVersion = QBVersion
        ' Needs _QBVersion set first, since the qbxml declaration uses it.
        WriteDeclaration()
        _IsClosed = False
    End Sub
    Public ReadOnly Property IsClosed() As Boolean
        Get
            Return Me._IsClosed
        End Get
    End Property
    Public ReadOnly Property QBVersion() As String
        Get
            Return Me._QBVersion
        End Get
    End Property
    Public ReadOnly Property BaseWriter() As TextWriter
        Get
            Return Me._BaseWriter
        End Get
    End Property
    Public Function GetXML() As String
        ' Closes only on the first call, so repeated calls return the same text.
        If Not Me.IsClosed Then Me.close()
        Return _Buffer.ToString
    End Function
    ''' <summary>
    ''' If true indenting is used for output
    ''' </summary>
    Public Property Indent() As Boolean
        Get
            Return _Indent
        End Get
        Set(ByVal Value As Boolean)
            _Indent = Value
        End Set
    End Property
    Public Sub WriteDeclaration()
        _BaseWriter.WriteLine("<?xml version=""1.0"" ?>")
        ' The default constructor gives <?qbxml version="4.0" ?>.
        _BaseWriter.WriteLine("<?qbxml version=""{0}"" ?>", QBVersion)
        PushElement("QBXML")
        PushElement("QBXMLMsgsRq")
        ' This works because PushElement left the QBXMLMsgsRq start tag open.
        Attribute("onError", "stopOnError")
    End Sub
    Public Sub PushElement(ByVal Name As String)

        If _InElement Then
            _BaseWriter.WriteLine(">")
            _InElement = False
        End If
        WriteIndent()
        _BaseWriter.Write("<{0}", Name)
        _Elements.Push(Name) 'Keep track of the elements.
        _InElement = True

    End Sub
    Public Sub Element(ByVal Name As String, ByVal Value As String)

        If _InElement Then
            _BaseWriter.WriteLine(">")
            _InElement = False
        End If
        WriteIndent()
        ' The value is HTML-encoded, so "A & B" becomes "A &amp; B". Nothing is pushed, so the
        ' depth stays the same.
        _BaseWriter.WriteLine("<{0}>{1}</{0}>", Name, HtmlEncode(Value))

    End Sub
    Public Sub Attribute(ByVal Name As String, ByVal Value As String)

        If _InElement Then
            _BaseWriter.Write(" {0}=""{1}""", Name, HtmlEncode(Value))
        End If

    End Sub
    Public Sub Attribute(ByVal Name As String, ByVal Value As String, ByVal DefaultValue As String)
        If _InElement Then
            ' The attribute is left out when Value equals DefaultValue.
            If Value <> DefaultValue Then _BaseWriter.Write(" {0}=""{1}""", Name, HtmlEncode(Value))
        End If
    End Sub
    Public Sub [Text](ByVal Value As String)

        If _InElement Then
            _BaseWriter.WriteLine(">")
            _InElement = False
        End If
        WriteIndent()
        _BaseWriter.WriteLine(HtmlEncode(Value))

    End Sub
    Public Sub PopElement()

        If _Elements.Count > 0 Then
            Dim Name As String = _Elements.Pop
            ' An element that got no content is self-closed: PushElement("X") followed by
            ' PopElement writes "<X />".
            If _InElement Then
                _BaseWriter.WriteLine(" />")
            Else
                ' The indent comes after the pop, so the closing tag lines up with its start tag.
                WriteIndent()
                _BaseWriter.WriteLine("</{0}>", Name)
            End If
        End If
        _InElement = False

    End Sub
    ''' <summary>
    ''' If Name is on top, only that element is closed. Otherwise the elements above Name are closed
    ''' and Name stays open. If Name is not on the stack at all, every element is closed.
    ''' </summary>
    Public Sub PopElement(ByVal Name As String)

        If _Elements.Count > 0 Then
            If _Elements.Peek = Name Then
                PopElement()
                Exit Sub
            ElseIf _Elements.Count > 0 AndAlso _Elements.Peek <> Name Then
                Do
                    PopElement()
                Loop While _Elements.Count > 0 AndAlso _Elements.Peek <> Name
            End If
        End If

    End Sub
    Private Sub WriteIndent()
        If Not _Indent Then Exit Sub
        Dim i As Integer
        ' Two spaces per open element, so a depth of 3 gives six spaces.
        For i = 0 To _Elements.Count - 1
            _BaseWriter.Write(INDENT_STRING)
        Next
    End Sub
    Public Sub WriteAttributes(ByVal AttributeList As String)
        If Not _InElement Then Exit Sub
        _BaseWriter.Write(" ")
        ' Written as given, without encoding.
        _BaseWriter.Write(AttributeList)
    End Sub
    Public Sub Close()
        'End all elements
        While _Elements.Count > 0
            ' Closes the elements from the innermost outward.
            PopElement()
        End While

        _BaseWriter.Close()
        _IsClosed = True
    End Sub
End Class
