Public Class ServiceItemsQuery
    Inherits Query
    '-------------------------------------------------------------------
    Private _Items As List(Of String)
    ''' <summary>
    ''' Never returns Nothing. An empty list is created on first read.
    ''' </summary>
    Public Property Items As List(Of String)
        Get
            If _Items Is Nothing Then _Items = New List(Of String)
            Return _Items
        End Get
        Set(ByVal value As List(Of String))
            _Items = value
        End Set
    End Property
    '-------------------------------------------------------------------
    Public Overrides Function OnBuildRequest() As Boolean
        ' ItemQueryRq spans all item types, so the reply may hold items that are not services.
        Request.PushElement("ItemQueryRq")
        ' An empty Items list sends no FullName filter, so every item is returned.
        For Each itm As String In Items
            '    <ListID> IDTYPE </ListID>
            '    or
            '    <FullName> STRTYPE </FullName> [0..*]
            Request.Element("FullName", itm)
        Next
        Request.Element("IncludeRetElement", "Name")      '    <IncludeRetElement> [0..*]  The name of a field that can be returned. Default is all fields . STRTYPE </IncludeRetElement> [0..*]
        Request.Element("IncludeRetElement", "FullName")      '    <IncludeRetElement> [0..*]  The name of a field that can be returned. Default is all fields . STRTYPE </IncludeRetElement> [0..*]
        Request.Element("IncludeRetElement", "ParentRef")     '    <IncludeRetElement> [0..*]  The name of a field that can be returned. Default is all fields . STRTYPE </IncludeRetElement> [0..*]
        Request.Element("IncludeRetElement", "SalesOrPurchase")      '    <IncludeRetElement> [0..*]  The name of a field that can be returned. Default is all fields . STRTYPE </IncludeRetElement> [0..*]
        Return True
    End Function
End Class
