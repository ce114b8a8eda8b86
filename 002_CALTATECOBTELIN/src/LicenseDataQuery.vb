''' <summary>
''' Queries the company record, returning only data extension values belonging to OwnerId.
''' </summary>
Public Class LicenseDataQuery
    Inherits LicenseQueryBase

    Public Overrides Function OnBuildRequest() As Boolean

        _Request.PushElement("CompanyQueryRq")
        _Request.Element("IncludeRetElement", "DataExtRet")
        _Request.Element("OwnerID", OwnerId)
        _Request.PopElement()
        Return True

    End Function

End Class
