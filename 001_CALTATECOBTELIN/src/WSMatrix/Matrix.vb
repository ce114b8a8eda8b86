' Describes a report matrix whose rows and columns are each a tree of LineNode objects, with Rows
' and Cols holding the two roots. Every node carries a key, a node type, display text, an
' arbitrary value and its child list. Build runs the stages in a fixed order: gather values, then
' collapse, then calculate. Render takes a SpreadsheetGear worksheet as its output target.
Namespace WSMatrix
Public Class LineNode
    Private _Key As String
    Private _Type As NodeType
    Private _Text As String
    Private _Parent As LineNode
    Private _Value As Object
    Private _Nodes As List(Of LineNode)

    Public Sub New()
    End Sub
    Public Sub New(ByVal Key As String)
        _Key = Key
    End Sub

    Public Property Key As String
        Get
            Return _Key
        End Get
        Set(ByVal value As String)
            _Key = value
        End Set
    End Property
    Public Property Type As NodeType
        Get
            Return _Type
        End Get
        Set(ByVal value As NodeType)
            _Type = value
        End Set
    End Property
    Public Property Text As String
        Get
            Return _Text
        End Get
        Set(ByVal value As String)
            _Text = value
        End Set
    End Property
    Public Property Value As Object
        Get
            Return _Value
        End Get
        Set(ByVal value As Object)
            _Value = value
        End Set
    End Property
    ''' <summary>
    ''' Created on first read, so Nodes never returns Nothing and callers can add children without
    ''' checking first.
    ''' </summary>
    Public ReadOnly Property Nodes As List(Of LineNode)
        Get
            If _Nodes Is Nothing Then
                _Nodes = New List(Of LineNode)()
            End If
            Return _Nodes
        End Get
    End Property
End Class

Public Class Matrix
    Private _Rows As LineNode
    Private _Cols As LineNode

    Public Property Rows As LineNode
        Get
            Return _Rows
        End Get
        Set(ByVal value As LineNode)
            _Rows = value
        End Set
    End Property
    Public Property Cols As LineNode
        Get
            Return _Cols
        End Get
        Set(ByVal value As LineNode)
            _Cols = value
        End Set
    End Property
    ''' <summary>
    ''' Each stage relies on the previous one: values are gathered before collapsing, and
    ''' calculation comes last.
    ''' </summary>
    Public Sub Build()
        GetValues()
        Collapse()
        Calculate()
    End Sub
    Public Sub Expand()

    End Sub
    Public Sub GetValues()

    End Sub
    Public Sub Collapse()

    End Sub
    Public Sub Calculate()

    End Sub
    Public Sub Render(ByVal Sheet As SpreadsheetGear.IWorksheet)

    End Sub
End Class
End Namespace
