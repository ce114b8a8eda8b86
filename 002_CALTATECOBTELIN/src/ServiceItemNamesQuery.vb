''' <summary>
''' Requests every service item, returning only Name, and ends the request with Close instead of
''' PopElement.
''' </summary>
Public Class ServiceItemNamesQuery
    Inherits Query

    Public Overrides Function OnBuildRequest() As Boolean

        _Request.PushElement("ItemServiceQueryRq")
        _Request.Element("IncludeRetElement", "Name")
        _Request.Close()
        Return True

    End Function

End Class
