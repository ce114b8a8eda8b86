' Holds an index, a type code, a key, an item and one linked node, all private.
Namespace MX
Public Class ReportNode
    Private _Index As Integer
    Private _Type As Integer
    Private _Key As String
    Private _Item As Object
    Private _Nodes As ReportNode
End Class
End Namespace
