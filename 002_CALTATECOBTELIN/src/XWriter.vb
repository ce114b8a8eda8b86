' XWriter is a forward-only XML writer over a TextWriter. A start tag is left open after its name
' so attributes can be appended, and the tag is closed by the next child, text, CDATA or end call.
' A stack of open element names drives both indentation and closing. EndDocument and Close unwind
' whatever is still open, and Close also closes the underlying writer.
Option Explicit On
Option Compare Binary
Option Strict On

Imports System.IO
Imports System.Web.HttpUtility
Imports System.Collections.Generic

Public Class XWriter

    Private _BaseWriter As TextWriter
    Public ReadOnly Property BaseWriter() As TextWriter
        Get
            Return _BaseWriter
        End Get
    End Property

    Const INDENT_STRING As String = "  "

    Private _Indent As Boolean = True
    Public Property Indent() As Boolean
        Get
            Return _Indent
        End Get
        Set(ByVal value As Boolean)
            _Indent = value
        End Set
    End Property

    ''' <summary>
    ''' True while "&lt;name" has been written but not yet "&gt;" or " /&gt;"; attributes are
    ''' written only in this state.
    ''' </summary>
    Private _InElement As Boolean
    Private _Elements As Stack(Of String)

#Region " Constructors "

    Public Sub New(ByVal BaseWriter As TextWriter)
        _BaseWriter = BaseWriter
        _InElement = False
        _Elements = New Stack(Of String)
    End Sub

    Public Sub New(ByVal Filename As String)
        ' The StreamWriter opened here is closed by Close.
        Me.New(New StreamWriter(Filename))
    End Sub

#End Region

    Public Sub Declaration()
        _BaseWriter.WriteLine("<?xml version=" & ControlChars.Quote & "1.0" & ControlChars.Quote & "?>")
    End Sub

    Public Sub Root(ByVal ElementName As String, ByVal NamespaceURI As String)
        Element(ElementName)
        ' The namespace is written as a plain xmlns attribute on the first element.
        Attribute("xmlns", NamespaceURI)
    End Sub

    ''' <summary>
    ''' Any pending start tag is closed first. Indentation is written before the push, so the depth
    ''' equals the number of open ancestors.
    ''' </summary>
    Public Sub Element(ByVal Name As String)
        If _InElement Then
            _BaseWriter.WriteLine(">")
            _InElement = False
        End If
        WriteIndent()
        _BaseWriter.Write("<{0}", Name)
        _Elements.Push(Name)
        _InElement = True
    End Sub

    Public Sub Attribute(ByVal Name As String, ByVal Value As String)
        If _InElement Then
            ' Silently dropped once the start tag has been closed; the value is HTML-encoded,
            ' which escapes quotes, ampersands and angle brackets.
            _BaseWriter.Write(" {0}=""{1}""", Name, HtmlEncode(Value))
        End If
    End Sub

    Public Sub Attribute(ByVal Name As String, ByVal Value As String, ByVal DefaultValue As String)
        ' Omitted when the value equals the default, compared case-sensitively.
        If _InElement AndAlso Value <> DefaultValue Then
            _BaseWriter.Write(" {0}=""{1}""", Name, HtmlEncode(Value))
        End If
    End Sub


    Public Sub BooleanAttribute(ByVal Name As String, ByVal Value As Boolean)
        Attribute(Name, Value.ToString.ToLower)
    End Sub

    Public Sub BooleanAttribute(ByVal Name As String, ByVal Value As Boolean, ByVal DefaultValue As Boolean)
        If Value <> DefaultValue Then Attribute(Name, Value.ToString.ToLower)
    End Sub

    ''' <summary>
    ''' The "s" format gives yyyy-MM-ddTHH:mm:ss with no time zone.
    ''' </summary>
    Public Sub DateTimeAttribute(ByVal Name As String, ByVal Value As DateTime)
        Attribute(Name, Value.ToString("s"))
    End Sub

    Public Sub DataAttribute(ByVal Name As String, ByVal Value As Object, Optional ByVal DefaultValue As String = "", Optional ByVal StringFormat As String = "", Optional ByVal TrimValue As Boolean = True)
        ' Nothing and DBNull write no attribute. Trimming happens before the default check, so " x
        ' " with default "x" is omitted.
        If Not Value Is Nothing AndAlso Value IsNot DBNull.Value Then
            Dim Val As String
            If StringFormat <> "" Then
                Val = Format(Value, StringFormat)
            Else
                Val = Value.ToString
            End If
            If TrimValue Then
                Attribute(Name, Val.Trim, DefaultValue)
            Else
                Attribute(Name, Val, DefaultValue)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Encoded text goes on its own line, indented at the depth of the open elements.
    ''' </summary>
    Public Sub Text(ByVal Value As String)
        If _InElement Then
            _BaseWriter.WriteLine(">")
            _InElement = False
        End If
        WriteIndent()
        _BaseWriter.WriteLine(HtmlEncode(Value))
    End Sub

    Public Sub Raw(ByVal Value As String)
        ' Writes straight through without closing a pending start tag, so raw text written then
        ' lands inside the tag.
        _BaseWriter.Write(Value)
    End Sub

    ''' <summary>
    ''' CDATA is written unindented and its value unencoded.
    ''' </summary>
    Public Sub CData(ByVal Value As String)
        If _InElement Then
            _BaseWriter.WriteLine(">")
            _InElement = False
        End If
        _BaseWriter.WriteLine("<![CDATA[")
        _BaseWriter.WriteLine(Value)
        _BaseWriter.WriteLine("]]>")
    End Sub

    Public Sub EndElement()
        Dim Name As String
        If _Elements.Count > 0 Then
            Name = _Elements.Pop

            ' Nothing has followed the start tag, so it self-closes. Otherwise the closing tag is
            ' indented at the depth after the pop, matching its start tag.
            If _InElement Then
                _BaseWriter.WriteLine(" />")
            Else

                WriteIndent()
                _BaseWriter.WriteLine("</{0}>", Name)
            End If
        End If
        _InElement = False
    End Sub

    ''' <summary>
    ''' Closes open elements down to and including Name. E.g. with Error &gt; InnerException &gt;
    ''' InnerException open, EndElement("Error") closes both InnerException elements and then Error.
    ''' If Name is not open at all, every element is closed.
    ''' </summary>
    Public Sub EndElement(ByVal Name As String)

        If _Elements.Count > 0 AndAlso _Elements.Peek = Name Then
            EndElement()
        Else
            Do While _Elements.Count > 0 AndAlso _Elements.Peek <> Name
                EndElement()
            Loop
            If _Elements.Count > 0 Then EndElement()
        End If
    End Sub

    Public Sub EndDocument()
        Do While _Elements.Count > 0
            EndElement()
        Loop
    End Sub

    Private Sub WriteIndent()
        If _Indent Then
            For i As Integer = 0 To _Elements.Count - 1
                _BaseWriter.Write(INDENT_STRING)
            Next
        End If
    End Sub

    ''' <summary>
    ''' The preformatted attribute string is written as given, with no encoding.
    ''' </summary>
    Public Sub WriteAttributes(ByVal AttributeList As String)
        If _InElement Then
            _BaseWriter.Write(" ")
            _BaseWriter.Write(AttributeList)
        End If
    End Sub

    Public Sub WriteError(ByVal MessageFormat As String, ByVal ParamArray Parameters() As Object)
        Element("Error")
        Attribute("Message", String.Format(MessageFormat, Parameters))
        EndElement("Error")
    End Sub

    ''' <summary>
    ''' Each inner exception becomes an element nested inside the previous one. The stack trace goes
    ''' in as text, and the final EndElement("Error") unwinds the whole nested chain.
    ''' </summary>
    Public Sub WriteError(ByVal Ex As Exception)
        Dim IEx As Exception
        Element("Error")
        Attribute("Message", Ex.Message)
        Attribute("Type", Ex.GetType.Name)
        IEx = Ex.InnerException
        Do While Not IEx Is Nothing
            Element("InnerException")
            Attribute("Message", IEx.Message)
            Attribute("Type", IEx.GetType.Name)
            IEx = IEx.InnerException
        Loop

        Element("StackTrace")
        Text(Ex.StackTrace)
        EndElement("StackTrace")
        EndElement("Error")
    End Sub

    Public Sub Close()
        ' All open elements are closed before the underlying writer is closed.
        EndDocument()
        Me.BaseWriter.Close()
    End Sub

End Class
