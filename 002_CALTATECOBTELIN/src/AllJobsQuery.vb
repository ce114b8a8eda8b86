''' <summary>
''' Builds a customer list request returning ID, name, full name, active flag and parent reference,
''' limited to active records unless IncludeInactive is set.
''' </summary>
Public Class AllJobsQuery
    Inherits Query 

    Private _IncludeInactive As Boolean

    Property IncludeInactive As Boolean
        Get
            Return _IncludeInactive
        End Get
        Set(value As Boolean)
            _IncludeInactive = value
        End Set
    End Property


    Public Overrides Function OnBuildRequest() As Boolean
        With _Request
            .PushElement("CustomerQueryRq")
            ' The flag only chooses the ActiveStatus value; leaving it False, its default, sends
            ' ActiveOnly.
            If IncludeInactive Then
                .Element("ActiveStatus", "All")
            Else
                .Element("ActiveStatus", "ActiveOnly")
            End If
            .Element("IncludeRetElement", "ListID")
            .Element("IncludeRetElement", "Name")
            .Element("IncludeRetElement", "FullName")
            .Element("IncludeRetElement", "IsActive")
            .Element("IncludeRetElement", "ParentRef")
            .PopElement()

        End With
        Return True
    End Function
End Class
