Public Class LicenseDefExistsQuery
    Inherits LicenseQueryBase

    ''' <summary>
    ''' Lists the definition names under OwnerId. An OBTELINLicense entry means the field is already
    ''' defined.
    ''' </summary>
    Public Overrides Function OnBuildRequest() As Boolean

        _Request.PushElement("DataExtDefQueryRq")
        _Request.Element("OwnerID", OwnerId)
        _Request.Element("IncludeRetElement", "DataExtName")
        _Request.PopElement()
        Return True

    End Function

End Class
