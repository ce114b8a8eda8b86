''' <summary>
''' Builds an account list request with no filter elements that returns only the ID, name, number,
''' type, active flag, parent reference and full name of each account.
''' </summary>
Public Class AllAccountsQuery
    Inherits Query


    Public Overrides Function OnBuildRequest() As Boolean
        With _Request
            .PushElement("AccountQueryRq")
            .Element("IncludeRetElement", "ListID")
            .Element("IncludeRetElement", "Name")
            .Element("IncludeRetElement", "AccountNumber")
            .Element("IncludeRetElement", "AccountType")
            .Element("IncludeRetElement", "IsActive")
            .Element("IncludeRetElement", "ParentRef")
            .Element("IncludeRetElement", "FullName")
            .PopElement()

        End With
        Return True
    End Function
End Class
