''' <summary>
''' Looks up one account by FullName, returning only ListID, EditSequence and IsActive. These are
''' the values SetAccountInactiveQuery sends to deactivate an account.
''' </summary>
Public Class SingleAccountQuery
    Inherits Query

#Region " Properties "

    Public Property FullName As String

#End Region

    Public Overrides Function OnBuildRequest() As Boolean

        _Request.PushElement("AccountQueryRq")
        _Request.Element("FullName", FullName)
        _Request.Element("IncludeRetElement", "ListID")
        _Request.Element("IncludeRetElement", "EditSequence")
        _Request.Element("IncludeRetElement", "IsActive")
        _Request.PopElement()
        Return True

    End Function

End Class
